#Region "XML Classes for the Speech/Grammar Database"
''' <summary>
''' Class represents a semantic like variable Grammar term.
''' </summary>
Public Class GrammarVariable
    ''' <summary>
    ''' Name and Value are both Nothing until set, and no code here checks or normalises them.
    ''' </summary>
    Public Property Name As String
    Public Property Value As String
End Class

''' <summary>
''' Class GrammarData represents one grammar job for One Interaction. 
''' </summary>
Public Class GrammarData

    ''' <summary>
    ''' This public list is the only stored record of which controller types the grammar applies to.
    ''' XmlSerializer writes public fields, while every Contains* property below is a derived view
    ''' marked XmlIgnore. The list starts empty and does not reject duplicates when items are added
    ''' directly.
    ''' </summary>
    Public AllowedControllerTypes As New List(Of ATCControllerType)

    ''' <summary>
    ''' Appends every one of the twelve listed controller types that is not already in
    ''' AllowedControllerTypes. Existing entries keep their position and come first. For example, a
    ''' list holding only Tower ends up as Tower followed by the other eleven in the order written
    ''' here. TerminalControlArea is not in this set, so it only appears through
    ''' ContainsTerminalControlArea or a direct add.
    ''' </summary>
    Public Sub AddAllControllerTypes()
        Dim all = New List(Of ATCControllerType) From _
                    {ATCControllerType.ClearanceDelivery,
                    ATCControllerType.Ground, ATCControllerType.Tower, ATCControllerType.Departure,
                    ATCControllerType.Center, ATCControllerType.Approach,
                    ATCControllerType.UNICOM,
                    ATCControllerType.FSS, ATCControllerType.CTAF, ATCControllerType.RadarControl,
                    ATCControllerType.RadarDirector, ATCControllerType.Information}
        ' With an empty list, nothing would be removed anyway, so this check only skips a
        ' pointless scan. Duplicates already present in the list are left untouched either way.
        If AllowedControllerTypes.Count > 0 Then
            all.RemoveAll(Function(ct) AllowedControllerTypes.Contains(ct))
        End If
        AllowedControllerTypes.AddRange(all)
    End Sub

    ''' <summary>
    ''' Holds the value behind Type. It defaults to the enum's zero value until assigned.
    ''' </summary>
    Private _type As SpeechInteractionType
    ''' <summary>
    ''' The interaction type this grammar is for.
    ''' </summary>
    Public Property Type() As SpeechInteractionType
        Get
            Return _type
        End Get
        Set(ByVal value As SpeechInteractionType)
            _type = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the value behind PhraseName, despite the shorter field name.
    ''' </summary>
    Private _name As String
    ''' <summary>
    ''' The interaction label of the specific interaction.
    ''' </summary>
    Public Property PhraseName() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property


    ''' <summary>
    ''' Holds the value behind LastChanged. It is a plain stored value: nothing in this class
    ''' updates it when the grammar's other properties change, so callers must set it themselves.
    ''' </summary>
    Private _lastChanged As DateTime
    Public Property LastChanged() As DateTime
        Get
            Return _lastChanged
        End Get
        Set(ByVal value As DateTime)
            _lastChanged = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor. The list fields are already created
    ''' by their initializers before this empty body runs.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each Contains* flag is computed from AllowedControllerTypes, so it is excluded from XML to
    ''' avoid writing the same information twice. The setter adds the type only when it is absent,
    ''' so setting true twice does not duplicate it. Setting false calls List.Remove, which drops
    ''' just the first occurrence. If a duplicate was added directly, one copy stays and the getter
    ''' still returns true.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsClrDel() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.ClearanceDelivery)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.ClearanceDelivery) Then
                    AllowedControllerTypes.Add(ATCControllerType.ClearanceDelivery)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.ClearanceDelivery) Then
                    AllowedControllerTypes.Remove(ATCControllerType.ClearanceDelivery)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Same add-if-missing and remove-first-occurrence pattern as ContainsClrDel, applied to
    ''' Ground. The empty Else branches do nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsGround() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.Ground)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.Ground) Then
                    AllowedControllerTypes.Add(ATCControllerType.Ground)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.Ground) Then
                    AllowedControllerTypes.Remove(ATCControllerType.Ground)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Tower flag, derived from and written back to AllowedControllerTypes in the same way.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsTower() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.Tower)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.Tower) Then
                    AllowedControllerTypes.Add(ATCControllerType.Tower)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.Tower) Then
                    AllowedControllerTypes.Remove(ATCControllerType.Tower)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Departure flag. Setting it changes the shared list, so it is immediately visible to
    ''' AddAllControllerTypes and the other flags.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsDeparture() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.Departure)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.Departure) Then
                    AllowedControllerTypes.Add(ATCControllerType.Departure)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.Departure) Then
                    AllowedControllerTypes.Remove(ATCControllerType.Departure)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Center flag using the same membership test. Removal affects only the first matching entry.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsCenter() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.Center)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.Center) Then
                    AllowedControllerTypes.Add(ATCControllerType.Center)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.Center) Then
                    AllowedControllerTypes.Remove(ATCControllerType.Center)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Approach flag. An empty list reports false here and for every other flag.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsApproach() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.Approach)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.Approach) Then
                    AllowedControllerTypes.Add(ATCControllerType.Approach)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.Approach) Then
                    AllowedControllerTypes.Remove(ATCControllerType.Approach)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' UNICOM flag, built on the same Contains check on the list.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsUnicom() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.UNICOM)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.UNICOM) Then
                    AllowedControllerTypes.Add(ATCControllerType.UNICOM)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.UNICOM) Then
                    AllowedControllerTypes.Remove(ATCControllerType.UNICOM)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' FSS flag. Setting true when FSS is already present leaves the list unchanged.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsFSS() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.FSS)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.FSS) Then
                    AllowedControllerTypes.Add(ATCControllerType.FSS)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.FSS) Then
                    AllowedControllerTypes.Remove(ATCControllerType.FSS)
                Else
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Information flag. Its position among the properties differs from its position in
    ''' AddAllControllerTypes, but order here has no effect on the list.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsInformation() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.Information)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.Information) Then
                    AllowedControllerTypes.Add(ATCControllerType.Information)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.Information) Then
                    AllowedControllerTypes.Remove(ATCControllerType.Information)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' RadarControl flag, toggled by adding or removing the enum value in AllowedControllerTypes.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsRadarControl() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.RadarControl)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.RadarControl) Then
                    AllowedControllerTypes.Add(ATCControllerType.RadarControl)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.RadarControl) Then
                    AllowedControllerTypes.Remove(ATCControllerType.RadarControl)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' RadarDirector flag, following the same pattern as the others.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsRadarDirector() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.RadarDirector)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.RadarDirector) Then
                    AllowedControllerTypes.Add(ATCControllerType.RadarDirector)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.RadarDirector) Then
                    AllowedControllerTypes.Remove(ATCControllerType.RadarDirector)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' TerminalControlArea flag. Unlike the other eleven types, AddAllControllerTypes never adds
    ''' this value, so setting this property true is how it enters the list through this class.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property ContainsTerminalControlArea() As Boolean
        Get
            Return AllowedControllerTypes.Contains(ATCControllerType.TerminalControlArea)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not AllowedControllerTypes.Contains(ATCControllerType.TerminalControlArea) Then
                    AllowedControllerTypes.Add(ATCControllerType.TerminalControlArea)
                Else
                End If
            Else
                If AllowedControllerTypes.Contains(ATCControllerType.TerminalControlArea) Then
                    AllowedControllerTypes.Remove(ATCControllerType.TerminalControlArea)
                Else
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Holds the value behind Phrase. It stays Nothing until assigned, and no validation is
    ''' applied.
    ''' </summary>
    Private _phrase As String
    Public Property Phrase() As String
        Get
            Return _phrase
        End Get
        Set(ByVal value As String)
            _phrase = value
        End Set
    End Property

    ''' <summary>
    ''' Public list serialized alongside AllowedControllerTypes. It starts empty, and this class
    ''' offers no helper or flag properties for it, so callers add and remove flight states
    ''' directly.
    ''' </summary>
    Public AllowedFlightStates As New List(Of FlightState)

End Class
#End Region

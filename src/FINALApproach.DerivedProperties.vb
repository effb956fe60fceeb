Imports System.ComponentModel.DataAnnotations.Schema

''' <summary>
''' Values of an instrument approach worked out from its stored columns and legs. None is stored.
''' </summary>
Partial Public Class FINALApproach

    <NotMapped>
    Public ReadOnly Property Type As ApproachType
        Get
            Return ApprType.GetValueOrDefault(ApproachType.Unknown)
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property ApproachType As ApproachType
        Get
            Return Type
        End Get
    End Property

    ''' <summary>
    ''' Name of the approach kind, as "ILS" or "RNAV".
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property TypeName As String
        Get
            Return [Enum].GetName(GetType(ApproachType), Type)
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property Runway_Name As String
        Get
            Return RunwayName
        End Get
    End Property

    ''' <summary>
    ''' The runway of an ILS approach ("" for other kinds).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property ILS_RWY_Name As String
        Get
            If Type = ApproachType.ILS OrElse Type = ApproachType.ILSorLOCTypeApproaches Then Return RunwayName
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Threshold number of the runway, as "27L".
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property ThrNumber As String
        Get
            If RunwayName Is Nothing Then Return ""
            Return RwyName.Replace("RW", "").Trim
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property ThrHeading As Single?
        Get
            If Runway Is Nothing Then Return Nothing
            Return Runway.Heading
        End Get
    End Property

    ''' <summary>
    ''' Letter that tells apart approaches of one kind to one runway (as the Z of "ILS Z"), ""
    ''' when there is none.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property FinalAPPRLetter As String
        Get
            If String.IsNullOrEmpty(ApprName) Then Return ""
            Dim t = ApprName.Trim
            Dim c = t.Chars(t.Length - 1)
            If Char.IsLetter(c) AndAlso (t.Length = 1 OrElse Not Char.IsLetter(t.Chars(t.Length - 2))) Then Return c.ToString.ToUpper
            Return ""
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property ApprChar As String
        Get
            Return FinalAPPRLetter
        End Get
    End Property

    ''' <summary>
    ''' Position of the approach's initial fix (its first leg with a position).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property InitialFixPos As GeoPoint
        Get
            If InitialFix IsNot Nothing AndAlso InitialFix.Position IsNot Nothing Then Return InitialFix.Position
            If TERP_Legs Is Nothing Then Return Nothing
            Dim first = TERP_Legs.OrderBy(Function(l) l.Id).FirstOrDefault(Function(l) l.Position IsNot Nothing)
            If first Is Nothing Then Return Nothing
            Return first.Position
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property FullIdentifier As String
        Get
            Return FullName
        End Get
    End Property

    ''' <summary>
    ''' An approach without legs can't be flown.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property Disabled As Boolean
        Get
            Return TERP_Legs Is Nothing OrElse TERP_Legs.Count = 0
        End Get
    End Property

    ''' <summary>
    ''' Visual approaches and traffic patterns.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property IsVFR As Boolean
        Get
            Return {ApproachType.VFRPattern, ApproachType.VFROverheadPattern, ApproachType.VisualStraightIn,
                    ApproachType.ChartedVisualFlightProcedure}.Contains(Type)
        End Get
    End Property

    ''' <summary>
    ''' An approach with a glide path to the runway (ILS kinds).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property IsSiTiBlueRedCapable As Boolean
        Get
            Return {ApproachType.ILS, ApproachType.ILSorLOCTypeApproaches, ApproachType.GLS, ApproachType.IGS}.Contains(Type)
        End Get
    End Property

End Class

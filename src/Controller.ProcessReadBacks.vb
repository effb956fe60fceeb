' Checks the pilot's spoken read backs of altitude, speed, altimeter and heading against what ATC
' assigned, and appends corrective ATC phrases to a caller-owned buffer when they differ. The
' methods share two dictionaries: one marks subjects awaiting a read back, and the other holds the
' value that was last issued for a subject, stored as text. A correction records the issued value
' and marks the subject as needing a read back, so a later call can compare the next reply with
' it. GetCurrentAltimeter stores the altimeter it reports, and ProcessFlightLevel later checks the
' spoken setting against that stored value.
Option Strict Off
Option Explicit On

Imports System.Data.Entity
Imports System.Speech
Imports FSUIPC
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports P2A2021.P2ACustFunctions

Partial Public Class Controller

    ''' <summary>
    ''' A key here marks a subject whose read back is expected; the read-back methods test it before
    ''' deciding whether a mismatch should trigger a correction.
    ''' </summary>
    Private _SubjectsRead As New Dictionary(Of String, String)
    ''' <summary>
    ''' Holds the value last issued for a subject as text, such as an altitude or an
    ''' invariant-culture altimeter. It is parsed back with CInt, CDbl or Val.
    ''' </summary>
    Private _SubjectsConverted As New Dictionary(Of String, String)
    ''' <summary>
    ''' When this is non-empty and no subjects are left awaiting a read back, a matching read back
    ''' resets the callsign and clears this field.
    ''' </summary>
    Private _LastReadBack As String

#Region "First Read Back Handling"
    ''' <summary>
    ''' Corrects a spoken altitude that matches none of three targets: the SID constraint, the
    ''' altitude last issued or assigned, and the spoken assigned altitude. Each target has a 100 ft
    ''' tolerance. If no altitude was spoken, processAll makes it issue the altitude anyway.
    ''' </summary>
    Private Sub ProcessFirstReadBack(ByRef buffer As String, ByVal reqResp As SpeechInteraction, ByVal processAll As Boolean)
        Trace.WriteLine(My.Resources.msgCheckingFirstReadBack & Now.ToLongTimeString)

        If Not {ATCControllerType.Tower,
            ATCControllerType.Info_Twr,
            ATCControllerType.Twr_Apr,
            ATCControllerType.Twr_FSS,
            ATCControllerType.Twr_Uni,
            ATCControllerType.Departure,
            ATCControllerType.ClearanceDelivery,
            ATCControllerType.Approach,
            ATCControllerType.Center,
            ATCControllerType.RadarControl,
            ATCControllerType.RadarDirector,
            ATCControllerType.Twr_Dep,
            ATCControllerType.App_Dep,
            ATCControllerType.Clr_Gnd_Twr,
            ATCControllerType.Clr_Twr,
            ATCControllerType.Gnd_Twr,
            ATCControllerType.Clr_Gnd}.Contains(Me.ATC.Type.Value) Then Exit Sub

        Dim subj As PhraseSubject

        '------------------- ALTITUDE
        'Report an altitude read back mismatch
        subj = reqResp.GetSubject(PhraseSubject.Altitude)
        Dim read As Boolean = False
        ' The read flag gates the correction below, so a mismatch is only challenged when a read
        ' back was expected.
        If _SubjectsRead.ContainsKey(PhraseSubject.Altitude) Then
            RemoveNeedsReadback(PhraseSubject.Altitude)
            read = True
        End If

        Dim saa As Integer = gATC.AssignedAltitude

        ' A previously issued altitude overrides the assigned one for this check. The entry is
        ' removed here and re-added only if a new correction is issued, so it lasts one exchange.
        If _SubjectsConverted.ContainsKey(PhraseSubject.Altitude) Then
            Dim origValue As String = _SubjectsConverted.Item(PhraseSubject.Altitude)
            RemoveSubjectConverted(PhraseSubject.Altitude)
            saa = CInt(origValue)
        End If

        ' With nothing assigned or issued there is nothing to check.
        If saa = 0 Then Exit Sub

        ' Stays 0 unless the next waypoint belongs to the assigned SID. In that case it becomes
        ' the first altitude of the next at-or-below constrained waypoint, searched from the
        ' waypoint before the next one.
        Dim assignedAlt As Integer = 0
        If Not gATCFlt.NextWaypoint Is Nothing Then
            If gATCFlt.NextWaypoint.OwnerType = FPWptOwnerType.SID Then
                If Not gATC.AssignedSID Is Nothing Then
                    Dim wpt As FPWpt = gATC.AssignedSID.GetNextAtOrBelowAltConstrainedWpt(gATCFlt.NextWaypoint.PreviousWaypoint)
                    If Not wpt Is Nothing Then
                        assignedAlt = wpt.FirstAltitude
                    End If
                End If
            End If
        End If

        If Not subj Is Nothing Then
            If Not String.IsNullOrEmpty(subj.Value) Then
                Dim altitude As Integer = modGlobalSpeech.SpokenAltitudeToInteger(subj.Value)
                ' Example: with 5000 ft issued and no SID constraint, a spoken 4000 differs by
                ' 4000 from 0 and by 1000 from 5000, so the correction is issued. A spoken 5050
                ' falls within 100 ft of 5000 and is accepted.
                If read AndAlso Math.Abs(altitude - assignedAlt) > 100 Then
                    If Math.Abs(altitude - saa) > 100 Then
                        If Not Math.Abs(altitude - modGlobalSpeech.SpokenAltitudeToInteger(SpokenAssignedAltitude)) <= 100 Then
                            ' The correction uses TransitionAltitude, while SpokenAssignedAltitude
                            ' uses TransitionFlightLevelAltitude.
                            Dim newRead As String = My.Resources.AtcCallsign & GenerateAltitudePhonetic(saa, TransitionAltitude)
                            AddSubjectConverted(PhraseSubject.Altitude, saa)
                            AddNeedsReadBack(PhraseSubject.Altitude, newRead)
                            buffer = buffer & newRead
                            Exit Sub
                        End If
                    End If
                End If
                ' A correct read back that clears the last outstanding subject resets the
                ' callsign.
                If read AndAlso Not String.IsNullOrEmpty(_LastReadBack) AndAlso _SubjectsRead.Count = 0 Then
                    ResetCallSign(buffer, "")
                    _LastReadBack = ""
                End If
                Exit Sub
            End If
        End If

        ' No altitude was heard, so the altitude is issued as a fresh read-back request when
        ' processAll is set.
        If processAll Then
            Dim newRead2 As String = My.Resources.AtcCallsign & GenerateAltitudePhonetic(saa, TransitionAltitude)
            AddSubjectConverted(PhraseSubject.Altitude, saa)
            AddNeedsReadBack(PhraseSubject.Altitude, newRead2)
            Dim x As Integer = _SubjectsRead.Count
            buffer = buffer & newRead2
        End If

    End Sub

    ''' <summary>
    ''' Compares a spoken altitude or flight level with the assigned altitude, but only when an
    ''' issued altitude is still stored. firstReadBack receives a "maintain" phrase for the caller.
    ''' </summary>
    Private Sub ProcessMaintainReadBack(ByRef buffer As String, ByVal reqResp As SpeechInteraction, ByRef firstReadBack As String)
        Trace.WriteLine(My.Resources.MaintainCheckingMaintainReadBack & Now.ToLongTimeString)
        If Not {ATCControllerType.Center,
            ATCControllerType.RadarControl,
            ATCControllerType.RadarDirector,
            ATCControllerType.Tower,
            ATCControllerType.Info_Twr,
            ATCControllerType.Twr_Apr,
            ATCControllerType.Twr_Uni,
            ATCControllerType.Twr_Dep,
            ATCControllerType.Departure,
            ATCControllerType.ClearanceDelivery,
            ATCControllerType.Approach,
            ATCControllerType.App_Dep,
            ATCControllerType.Clr_Gnd,
            ATCControllerType.Twr_FSS,
            ATCControllerType.Clr_Gnd_Twr,
            ATCControllerType.Clr_Twr,
            ATCControllerType.Gnd_Twr}.Contains(Me.ATC.Type.Value) Then
            ' An unlisted controller type answers that it is the wrong unit and checks nothing.
            buffer = buffer & My.Resources.msgAtcObjDelm & ATC.FullName & My.Resources.msgAtcNotCorrectUnit
            Exit Sub
        End If

        'Try to find the altitude
        Dim subj As PhraseSubject = reqResp.GetSubject(PhraseSubject.Altitude)
        ' A flight level is accepted when no altitude subject was spoken.
        If subj Is Nothing Then
            subj = reqResp.GetSubject(PhraseSubject.FlightLevel)
        End If

        If Not subj Is Nothing Then
            If Not String.IsNullOrEmpty(subj.Value) Then
                RemoveNeedsReadback(PhraseSubject.Altitude)
                If _SubjectsConverted.ContainsKey(PhraseSubject.Altitude) Then
                    ' This is an exact integer match, unlike the 100 ft tolerance in
                    ' ProcessFirstReadBack. On a match the stored issued altitude is discarded.
                    If modGlobalSpeech.SpokenAltitudeToInteger(subj.Value) = modGlobalSpeech.SpokenAltitudeToInteger(SpokenAssignedAltitude) Then
                        RemoveSubjectConverted(PhraseSubject.Altitude)
                        Exit Sub
                    Else
                        ' The stored value is kept on a mismatch, so the next reply is compared
                        ' again. Val reads the text with a period decimal separator, whatever the
                        ' culture.
                        Dim reply As String = My.Resources.AtcCallsign & GenerateAltitudePhonetic(CInt(Val(_SubjectsConverted(PhraseSubject.Altitude))), TransitionFlightLevelAltitude)
                        firstReadBack = My.Resources.msgAtcMaintainFL & GenerateAltitudePhonetic(CInt(Val(_SubjectsConverted(PhraseSubject.Altitude))), TransitionFlightLevelAltitude)
                        AddNeedsReadBack(PhraseSubject.Altitude, reply)
                        buffer = buffer & reply
                        Exit Sub
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "Speed Restrictions"
    ''' <summary>
    ''' Runs only while a speed restriction is active. A spoken speed must equal the restriction
    ''' exactly, so 240 against a 250 restriction produces a correction.
    ''' </summary>
    Private Sub ProcessSpeedRestriction(ByRef buffer As String, reqResp As SpeechInteraction, ByVal processAll As Boolean)
        If Not gATCFlt.ActiveSpeedRestriction = 0 Then
            Dim subj As PhraseSubject = reqResp.GetSubject(PhraseSubject.Speed)
            Dim read2 As Boolean = False
            If _SubjectsRead.ContainsKey(PhraseSubject.Speed) Then
                RemoveNeedsReadback(PhraseSubject.Speed)
                read2 = True
            End If
            ' A stored speed of 0 ends the check after the entry is removed.
            If _SubjectsConverted.ContainsKey(PhraseSubject.Speed) Then
                Dim origValue As String = _SubjectsConverted.Item(PhraseSubject.Speed)
                RemoveSubjectConverted(PhraseSubject.Speed)
                If CDbl(origValue) = 0 Then Exit Sub
            End If

            If Not subj Is Nothing AndAlso Not String.IsNullOrEmpty(subj.Value) Then
                ' The correction records the restriction as issued and marks speed as needing a
                ' read back before it is appended.
                If Not modGlobalSpeech.SpokenNumberToInteger(subj.Value) = gATCFlt.ActiveSpeedRestriction Then
                    Dim reply As String = My.Resources.AtcCallsign & gATCFlt.ActiveSpeedRestriction & My.Resources.SPPhraseIsTrafficFasterSlowerThanSent
                    AddSubjectConverted(PhraseSubject.Speed, gATCFlt.ActiveSpeedRestriction)
                    AddNeedsReadBack(PhraseSubject.Speed, reply)
                    Dim x As Integer = _SubjectsRead.Count
                    buffer = buffer & reply
                    Exit Sub
                End If
                ' As with altitude, a correct expected read back that leaves nothing outstanding
                ' resets the callsign.
                If read2 Then
                    If Not String.IsNullOrEmpty(_LastReadBack) Then
                        If _SubjectsRead.Count = 0 Then
                            ResetCallSign(buffer, "")
                            _LastReadBack = ""
                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "Flight Level"

    ''' <summary>
    ''' Checks the spoken altimeter setting, not a flight level. The setting is compared with the
    ''' stored value after TruncateDecimal is applied with 2 decimals.
    ''' </summary>
    Private Sub ProcessFlightLevel(ByRef buffer As String, ByVal reqResp As SpeechInteraction, ByRef firstReadBack As String)
        Trace.WriteLine(My.Resources.msgAtcChkFl & Now.ToLongTimeString)

        Dim subj As PhraseSubject = reqResp.GetSubject(PhraseSubject.Altimeter)
        If Not subj Is Nothing Then
            If Not String.IsNullOrEmpty(subj.Value) Then
                If _SubjectsConverted.ContainsKey(PhraseSubject.Altimeter) Then
                    Dim alt As Decimal = modGlobalSpeech.SpokenAltimeterToDecimal(subj.Value)
                    ' If TruncateDecimal returns Nothing, the comparison below yields Nothing and
                    ' evaluates as False, so the entries are cleared.
                    Dim truncVal As Decimal? = modMath.TruncateDecimal(CDec(Val(_SubjectsConverted(PhraseSubject.Altimeter))), 2)
                    ' On a mismatch the altimeter phrase is repeated, and the stored value is kept
                    ' for the next comparison.
                    If Not alt = truncVal Then
                        Dim reply As String = My.Resources.msgAtcAltimeter & GenerateAltimeterPhonetic(CSng(truncVal))
                        firstReadBack = My.Resources.SayAlternate & GenerateAltimeterPhonetic(CSng(truncVal))
                        AddNeedsReadBack(PhraseSubject.Altimeter, reply)
                        buffer = buffer & reply
                        Exit Sub
                    Else
                        RemoveNeedsReadback(PhraseSubject.Altimeter)
                        RemoveSubjectConverted(PhraseSubject.Altimeter)
                    End If
                Else
                    ' With no stored altimeter there is nothing to verify, so any read-back
                    ' expectation is cleared.
                    RemoveNeedsReadback(PhraseSubject.Altimeter)
                    RemoveSubjectConverted(PhraseSubject.Altimeter)
                End If
            End If
        End If
    End Sub
#End Region

#Region "Headings"

    ''' <summary>
    ''' Repeats the assigned heading when the spoken heading fails HeadingMatches with a tolerance
    ''' argument of 0. It adds no read-back expectation.
    ''' </summary>
    Private Sub ProcessHeadingReadBack(ByRef buffer As String, ByVal reqResp As SpeechInteraction)
        Trace.WriteLine(My.Resources.msgCheckingHeadingReadBack & gATC.AssignedHeading.ToString & My.Resources.msgAtcObjDelm & Now.ToLongTimeString)

        Dim subj As PhraseSubject
        If Not gATC.AssignedHeading = 0 Then
            subj = reqResp.GetSubject(PhraseSubject.Heading)
            If Not subj Is Nothing Then
                If Not String.IsNullOrEmpty(subj.Value) Then
                    If Not modP2ADataGlobal.HeadingMatches(modGlobalSpeech.SpokenHeadingToInteger(subj.Value), gATC.AssignedHeading, 0) Then
                        buffer = buffer & My.Resources.msgAtcFlyHeading & gATC.SpokenAssignedHeading
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "Dynamic Properties"

    ''' <summary>
    ''' Finds the altimeter in this order: the airport's value, then the nearest weather within 100
    ''' of the aircraft, then the flight's stored value if it lies within the unit system's range.
    ''' Returns a phrase, a not-available message when a report was requested, or an empty string.
    ''' </summary>
    Private Function GetCurrentAltimeter(ByVal requestReport As Boolean, Optional ByVal ap As Airport = Nothing, Optional ByVal forceCallsign As Boolean = False) As String
        Trace.WriteLine(My.Resources.GettingCurrentAltimeter & Now.ToLongTimeString)

        GetCurrentAltimeter = ""
        Dim currAlt As Single = 0
        Dim spokenAlt As String = ""
        Dim fltNum As Boolean = False

        If Not ap Is Nothing Then
            currAlt = ap.CurrentAltimeter
        End If

        If currAlt = 0 AndAlso Not gAcft Is Nothing Then

            Dim wx As METAR = FlightData.GetNearestWeather(gAcft.Position, 100)
            If Not wx Is Nothing Then currAlt = wx.Altimeter

            If currAlt = 0 Then
                currAlt = gATCFlt.CurrentAltimeter

                ' A stored value outside 20–35 for English units, or 700–1800 otherwise, is
                ' treated as missing.
                If gUnitsOfMeasure = UnitsOfMeasure.eEnglish Then
                    If currAlt < 20 OrElse currAlt > 35 Then
                        currAlt = 0
                    End If
                Else
                    If currAlt < 700 OrElse currAlt > 1800 Then
                        currAlt = 0
                    End If
                End If
            End If
        End If
        If Not currAlt = 0 Then
            'Report when requested, or when the altimeter has changed since
            'the last report and the aircraft is below the transition altitude.
            If requestReport OrElse Not gATCFlt.LastReportedAltimeter = currAlt AndAlso gATC.AssignedAltitude < TransitionAltitude Then
                gATCFlt.CurrentAltimeter = currAlt
                gATCFlt.LastReportedAltimeter = currAlt

                If gATCFlt.CurrentAltimeter > 0 Then
                    ' Stored with the invariant culture so that ProcessFlightLevel can parse it
                    ' back with Val.
                    AddSubjectConverted(PhraseSubject.Altimeter, gATCFlt.CurrentAltimeter.ToString(System.Globalization.CultureInfo.InvariantCulture))

                    If gUnitsOfMeasure = UnitsOfMeasure.eEnglish Then
                        spokenAlt = My.Resources.msgAtcAltimeter & gATCFlt.SpokenAltimeterSetting
                    Else
                        spokenAlt = My.Resources.msgAtcQnh & gATCFlt.SpokenAltimeterSetting
                    End If

                    ' fltNum is never set in this method, so a callsign check only happens when an
                    ' airport is given and forceCallsign is set. Only then can the airport's name
                    ' be appended.
                    If (Not ap Is Nothing AndAlso forceCallsign) OrElse fltNum Then
                        If Not gATCFlt.CallSignIsValid(spokenAlt) Then spokenAlt = spokenAlt & My.Resources.msgFltNumOr & ap.SpokenName
                    End If
                    Return spokenAlt
                End If
            End If

            ' This is reached when currAlt is non-zero but no phrase was returned, for example
            ' when the value is unchanged or negative.
            If requestReport Then
                Return My.Resources.AtcNotAvailable
            Else
                Return ""
            End If
        Else

            If requestReport Then
                Return My.Resources.AtcNotAvailable
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' The spoken form of the assigned altitude, which the read-back checks convert back to an
    ''' integer for comparison. It uses TransitionFlightLevelAltitude.
    ''' </summary>
    Public ReadOnly Property SpokenAssignedAltitude As String
        Get
            Trace.WriteLine(My.Resources.msgGetSpokenAssignedAlt & gATC.AssignedAltitude & My.Resources.msgAtcObjDelm & Now.ToLongTimeString)
            Return GenerateAltitudePhonetic(gATC.AssignedAltitude, TransitionFlightLevelAltitude)
        End Get
    End Property

#End Region

End Class

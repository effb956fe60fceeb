' Builds the spoken air-traffic phrases for altitudes, altitude changes and taxi routes, and reads
' the tone and device settings the speech features use. GenerateAltitudePhonetic picks
' flight-level or feet/metres wording from the nearest airport, the transition altitude and the
' unit setting, and SpokenAltitudeChange wraps it in climb, descend or maintain wording.
' GenerateTaxiRoutePhonetic turns a TaxiRoute's paths and hold points into one instruction. It
' writes resolved runways back onto the route's hold points and removes visited ones, so calling
' it changes the route.
Imports System.Collections.ObjectModel
Imports NAudio.Wave
Imports System.Speech.Recognition
Imports System.Speech.Synthesis

Partial Public Module modGlobalSpeech
    Public Sub SetUpSpeechRecognizedToneInfo()
        ' A missing setting reads as False, so no tone plays until the option is turned on.
        gPlaySpeechTone = gAppDataMgr.GetBooleanValue(SpeechRecogOptionsForm.gPlaySpeechToneKey, False)
        ' The tone folder sits under the system drive root, for example "C:\" plus the form's
        ' folder (mono reports no system folder: the root is then "/"). Both setup subs overwrite gToneFileDir.
        gToneFileDir = System.IO.Path.GetPathRoot(System.Environment.SystemDirectory & System.IO.Path.DirectorySeparatorChar) + SpeechRecogOptionsForm.gToneFileDir
        gSpeechRecognizedToneFileName = gAppDataMgr.GetValue(SpeechRecogOptionsForm.gSpeechRecognizedToneFileKey, "")
        ' Defaults to full volume (1.0) when nothing is stored.
        gSpeechRecognizedToneVolume = gAppDataMgr.GetValue(SpeechRecogOptionsForm.gSpeechRecognizedToneVolumeKey, 1.0)
    End Sub
    Public Sub SetUpRadioSwapToneInfo()
        Dim playtone As System.Nullable(Of Boolean) = gAppDataMgr.GetBooleanValue(SpeechSynthesisForm.gPlayComRadioSwapToneKey, False)
        ' A setting that has never been stored comes back with no value and turns the tone on. A
        ' stored False keeps it off.
        If Not playtone.HasValue Then
            gPlayComRadioSwapTone = True
        Else
            gPlayComRadioSwapTone = playtone
        End If
        gToneFileDir = System.IO.Path.GetPathRoot(System.Environment.SystemDirectory & System.IO.Path.DirectorySeparatorChar) + SpeechSynthesisForm.gToneFileDir
        gRadioSwapToneFileName = gAppDataMgr.GetValue(SpeechSynthesisForm.gRadioSwapToneFileKey, "")
        ' The default file is only filled in when the tone is on, so a disabled tone keeps an
        ' empty file name.
        If String.IsNullOrEmpty(gRadioSwapToneFileName) AndAlso gPlayComRadioSwapTone Then
            gRadioSwapToneFileName = "Digital_Comp_Beep_4.mp3"
        End If
    End Sub
    Public Function GetInstalledAudioOutputDeviceNames() As List(Of String)

        Dim list As New List(Of String)
        ' List positions match WaveOut device numbers 0 to DeviceCount - 1, so an index chosen
        ' from this list can be used as the device number. With no devices the list is empty.
        For n As Integer = 0 To NAudio.Wave.WaveOut.DeviceCount - 1
            Dim caps As NAudio.Wave.WaveOutCapabilities = NAudio.Wave.WaveOut.GetCapabilities(n)
            list.Add(caps.ProductName)
        Next
        Return list
    End Function
    Public Function GetInstalledRecognizerNames() As List(Of String)
        Dim reclist As ReadOnlyCollection(Of RecognizerInfo) = SpeechRecognitionEngine.InstalledRecognizers()
        Dim list As New List(Of String)
        For Each item As RecognizerInfo In reclist
            ' Each entry pairs the culture name, such as "en-US", with the recognizer's
            ' description.
            list.Add(item.Culture.Name + ": " + item.Description)
        Next
        Return list
    End Function
    Public Function IsChinaAirport(ByVal AptICAO As String)
        ' Any code starting with "Z" counts except the ZU, ZW and ZT prefixes. So "ZBAA" gives
        ' True and "ZUUU" gives False.
        Return _
        AptICAO.StartsWith("Z") AndAlso Not (AptICAO.StartsWith("ZU") OrElse AptICAO.StartsWith("ZW")) AndAlso Not AptICAO.StartsWith("ZT")
    End Function
    Public Function IsUSCanadaAirport(ByVal AptICAO As String)
        ' Matches on the first letter only, so any K, C or P code counts.
        Return AptICAO.StartsWith("K") OrElse AptICAO.StartsWith("C") OrElse AptICAO.StartsWith("P")
    End Function
    Public Function GenerateAltitudePhonetic(ByVal AltFt As Integer, ByVal TransAltitude As Integer) As String
        Dim AltPhonetic As String
        Dim CurrArpt = gAcft.NearestAirport
        ' Stays False when there is no nearest airport, so metric flight levels are never used
        ' without one.
        Dim IsChina As Boolean = False
        If CurrArpt IsNot Nothing Then
            IsChina = IsChinaAirport(CurrArpt.ICAO_Code)
        End If

        ' Flight-level wording applies at or above a positive transition altitude. Near a K, P or
        ' C airport it also applies from 18000 ft, even when the transition altitude is 0.
        If (TransAltitude > 0 AndAlso AltFt >= TransAltitude) OrElse
            (Not CurrArpt Is Nothing AndAlso
            New String() {"K", "P", "C"}.Contains(CurrArpt.ICAO_Code.FirstOrDefault) AndAlso AltFt >= 18000) Then
            ' China flight levels are built from the converted altitude, and the metric flag is
            ' passed only when the unit setting is also metric. Every other region uses the raw
            ' feet value.
            Dim alt = GetConvertedAltitude(AltFt)
            If IsChina Then
                ' A leading "niner" or "one" goes before the flight-level digits, chosen by
                ' whether the altitude is below 10000.
                If alt < 10000 Then
                    AltPhonetic = "niner" + GenerateSmallNumberPhonetic(ConvertToFlightLevel(alt, TransAltitude,
                                                                    (gUnitsOfMeasure = InternationalUnitValue.Metric AndAlso IsChina)))
                Else
                    AltPhonetic = "one" + GenerateSmallNumberPhonetic(ConvertToFlightLevel(alt, TransAltitude,
                                                                    (gUnitsOfMeasure = InternationalUnitValue.Metric AndAlso IsChina)))
                End If
            Else
                If AltFt < 10000 Then
                    AltPhonetic = "niner" + GenerateSmallNumberPhonetic(ConvertToFlightLevel(AltFt, TransAltitude, False))
                Else
                    AltPhonetic = "one" + GenerateSmallNumberPhonetic(ConvertToFlightLevel(AltFt, TransAltitude, False))
                End If
            End If

        Else
            ' Below the flight-level range the whole number is spoken with its unit. Metric output
            ' uses the converted value and says "meters".
            If gUnitsOfMeasure = InternationalUnitValue.Metric Then
                Dim alt = GetConvertedAltitude(AltFt)
                AltPhonetic = GenerateNumberPhonetic(alt) + " meters"
            Else
                AltPhonetic = GenerateNumberPhonetic(AltFt) + " feet"
            End If
        End If
        Return AltPhonetic
    End Function
    Public Function ConvertNumeralsToWords(ByVal input As String) As String
        If String.IsNullOrEmpty(input) Then Return ""
        ' Splitting on single spaces keeps empty entries for repeated spaces, and the Join
        ' restores them unchanged.
        Dim wordsarr As List(Of String) = input.Split(" ").ToList

        Dim foundindex As Integer = wordsarr.FindIndex(Function(x) Not String.IsNullOrEmpty(x) AndAlso IsNumeric(x))
        If foundindex > -1 Then
            ' Each pass rescans from the start and replaces the first numeric word. It stops once
            ' no word reads as numeric, so "climb 5000 now" only has its middle word replaced.
            Do While foundindex > -1
                wordsarr(foundindex) = GenerateNumberPhonetic(wordsarr(foundindex))
                foundindex = wordsarr.FindIndex(Function(x) Not String.IsNullOrEmpty(x) AndAlso IsNumeric(x))
            Loop
            Return String.Join(" ", wordsarr)
        End If

        ' Text with no numeric word comes back as the original string.
        Return input
    End Function
    Public Function ConvertToFlightLevelAltitude(ByVal Alt As Single, Optional RoundUp As Boolean = True) As Single
        ' Math.Round uses banker's rounding. 12400 gives 12000 + 1000 = 13000, and 2500 rounds to
        ' 2000, giving 3000 when RoundUp is set.
        Return (Math.Round(Alt / 1000, 0) * 1000) + IIf(RoundUp, 1000, 0)
    End Function
    Public Function CalculateBearingBasedFlightLevelAltitude(ByVal Alt As Single, ByVal Brg As Integer) As Single
        ' Always rounds to the nearest thousand and adds 1000 before handing the whole-number
        ' result to CalculateBearingBasedAltitude.
        Return CalculateBearingBasedAltitude(CInt(((Math.Round(Alt / 1000, 0) * 1000) + 1000)), Brg, False, True)
    End Function
    Public Function SpokenAltitudeChange(ByVal CurAlt As Integer, ByVal NewAlt As Integer,
                                         ByVal allowedVar As Integer, ByVal TransAltitude As Integer,
                                         ByVal Expedite As Boolean, Optional ByVal Maintain As Boolean = True) As String
        Dim action As String
        ' allowedVar is a tolerance band around NewAlt. With CurAlt 5000, NewAlt 3000 and
        ' allowedVar 200, 5000 is above 3200, so the aircraft is told to descend.
        If Expedite Then
            If CurAlt > NewAlt + allowedVar Then
                action = "expedite descent and maintain " + GenerateAltitudePhonetic(NewAlt, TransAltitude)
            ElseIf CurAlt < NewAlt - allowedVar Then
                action = "expedite climb and maintain " + GenerateAltitudePhonetic(NewAlt, TransAltitude)
            Else
                ' Inside the band an expedite request returns a single space, even at the exact
                ' altitude. Maintain is ignored when Expedite is set.
                Return " "
            End If
        Else
            If CurAlt > NewAlt + allowedVar Then
                If Maintain Then
                    action = "descend and maintain " + GenerateAltitudePhonetic(NewAlt, TransAltitude)
                Else
                    action = "descend to " + GenerateAltitudePhonetic(NewAlt, TransAltitude)
                End If
            ElseIf CurAlt < NewAlt - allowedVar Then
                If Maintain Then
                    action = "climb and maintain " + GenerateAltitudePhonetic(NewAlt, TransAltitude)
                Else
                    action = "climb to " + GenerateAltitudePhonetic(NewAlt, TransAltitude)
                End If
            Else
                ' Inside the band only an exact match with Maintain set gives "maintain". Every
                ' other case returns a single space, not an empty string.
                If CurAlt = NewAlt Then
                    If Maintain Then
                        action = "maintain " + GenerateAltitudePhonetic(NewAlt, TransAltitude)
                    Else
                        Return " "
                    End If
                Else
                    Return " "
                End If
            End If
        End If
        Return action
    End Function
    Public Function GenerateTaxiRoutePhonetic(ByVal Rte As TaxiRoute) As String
        Dim PhoneticStr As New System.Text.StringBuilder
        Dim taxipaths = New List(Of TaxiPath)
        Dim namelist As New List(Of String)
        ' A route made only of the current-position path "CUR" becomes "hold position" and leaves
        ' taxipaths empty, so no "taxi via" prefix is added.
        If Rte.Paths.Count = 1 AndAlso Rte.Paths(0).Name = "CUR" Then
            PhoneticStr.Append("hold position")
        Else
            ' Drops "CUR" and keeps only the first path of each name, in the order names first
            ' appear, so a taxiway used twice is spoken once.
            taxipaths = (From tp In Rte.Paths Where Not tp.Name = "CUR" Select tp).GroupBy(Function(x) x.Name).Select(Function(y) y.First).ToList
        End If

        If taxipaths.Count > 0 Then
            ' Runway segments at the end of the route are not spoken. If only runways remain, the
            ' list ends up empty and no prefix is added below.
            Do While taxipaths.Count > 0 AndAlso taxipaths.Last.Type = TaxiPathType.Runway
                taxipaths.RemoveAt(taxipaths.Count - 1)
            Loop

            For Each tp As TaxiPath In taxipaths
                If Not String.IsNullOrEmpty(tp.Name) Then
                    If tp.Type = TaxiPathType.Runway Then
                        PhoneticStr.Append("runway " + SpokenRunwayFromRunwayName(tp.RwyName) + " ")
                    ElseIf StringContainsOneOf(tp.Name, New String() {"XX", "AS", "MT", "TA", "RW"}.ToList) Then
                        PhoneticStr.Append(tp.Name + " ")
                    ElseIf StringContainsOneOf(tp.Name, New String() {"Echo", "Papa", "Slant"}.ToList) OrElse tp.Name.Length > 3 Then
                        PhoneticStr.Append(tp.Name + " ")
                    Else
                        PhoneticStr.Append(GeneratePhonetic(tp.Name) + " ")
                    End If
                End If
            Next
        End If
        If taxipaths.Count > 0 Then
            If PhoneticStr.ToString.ToLower.Contains("runway") Then
                PhoneticStr.Insert(0, "taxi via ")
            Else
                ' The word "taxiway" is added only when no runway was spoken along the route.
                PhoneticStr.Insert(0, "taxi via taxiway  ")
            End If
        End If

        ' The trailing space separates the route from the hold-short text. It is still added when
        ' there are no hold points.
        PhoneticStr.Append(" ")

        For Each hp As TaxiHoldPoint In Rte.HoldPoints
            If hp.Runway Is Nothing Then
                If Not String.IsNullOrEmpty(hp.RunwayName) Then
                    ' For "27L", rwordinal is "L" and stripping R, L and C leaves "27". A
                    ' remaining non-numeric last character is then cut off before parsing.
                    Dim rwordinal As String = IIf(Not IsNumeric(hp.RunwayName.Last), hp.RunwayName.Last, "")
                    Dim srwname = hp.RunwayName.ToUpper.Replace("R", "").Replace("L", "").Replace("C", "").Trim
                    Dim snrwname = IIf(IsNumeric(srwname), srwname, srwname.Substring(0, srwname.Length - 1))
                    Dim rwnum As Integer = 0
                    If Integer.TryParse(snrwname, rwnum) Then
                        ' The parsed number is multiplied by ten before it is compared with
                        ' Runway.Number, so "27L" is looked up as Number 270 with SubName "L".
                        ' With no suffix, the first runway with that number is used.
                        rwnum = rwnum * 10
                        Dim foundrwy As Runway
                        If rwordinal.Length > 0 Then
                            foundrwy = (From rw In Rte.Airport.Runways Where rw.Number = rwnum And rw.SubName = rwordinal Select rw).FirstOrDefault
                        Else
                            foundrwy = (From rw In Rte.Airport.Runways Where rw.Number = rwnum Select rw).FirstOrDefault
                        End If
                        If foundrwy IsNot Nothing Then
                            ' The resolved runway and its name are written back onto the hold
                            ' point, so later calls skip this lookup.
                            hp.Runway = foundrwy
                            hp.RunwayName = foundrwy.Name
                        End If
                    End If
                End If
            End If

            If hp.Runway IsNot Nothing Then
                If Not String.IsNullOrEmpty(hp.RunwayName) Then
                    If hp.Runway.OppositeRunway IsNot Nothing Then
                        ' The hold point switches to the opposite runway end in two cases. One is
                        ' when hp.Position.Item gives a larger value for this end's position than
                        ' for the opposite end's. The other is when the route ends on the opposite
                        ' runway.
                        If (hp.Position.Item(hp.Runway.Position) > hp.Position.Item(hp.Runway.OppositeRunway.Position)) OrElse
                            (Rte.ToLocationType = "Runway" AndAlso hp.Runway.OppositeRunway.Name = Rte.ToLocationObj.Name) Then
                            hp.Runway = CType(hp.Runway, Runway).OppositeRunway
                            hp.RunwayName = hp.Runway.Name
                        End If
                    End If
                    ' namelist only decides whether a comma goes before the next hold-short
                    ' phrase.
                    If namelist.Count = 0 Then
                        PhoneticStr.Append("hold short runway " + CType(hp.Runway, Runway).SpokenName)
                        namelist.Add(hp.RunwayName)
                    Else
                        PhoneticStr.Append(", hold short runway " + CType(hp.Runway, Runway).SpokenName)
                        namelist.Add(hp.RunwayName)
                    End If
                End If
            End If
        Next
        ' Visited hold points are removed from the route itself, after they have been spoken in
        ' this call.
        Rte.HoldPoints.RemoveAll(Function(x) x.Visited = True)
        Return PhoneticStr.ToString
    End Function
End Module

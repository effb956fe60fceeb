' Builds an Airport object from one XML record: its name, location, elevation and magnetic
' variation, plus one Runway for each runway element, and an ILS for each runway that carries a
' frequency. The record is reloaded into an XmlDocument, and every tag name it looks up comes from
' My.Resources strings. Runway and ILS ids come from two Static counters that persist across calls
' on the same form instance, so successive calls hand out consecutive ids. Any exception during
' parsing makes the function return Nothing instead of a partly filled Airport.
Imports System.Xml

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    Private Function ScrapeAirportFromAIP(ByVal ICAO As String, ByVal Id As Integer, ByVal RunwayId As Integer, ByVal ILSId As Integer, ByVal AIPrecord As XElement) As Airport
        ' Static locals in an instance method live as long as this form instance. The RunwayId
        ' argument is used only while the counter is still 0, normally on the first call. For
        ' example, if the first call passes RunwayId=10 and creates three runways, the next call
        ' starts at 13 whatever it passes.
        Static RwyId As Integer = 0
        If RwyId = 0 Then
            RwyId = RunwayId
        End If
        ' Works the same way as RwyId. ILSId seeds the counter once, and later calls continue from
        ' where the previous call stopped.
        Static NextIlsId As Integer = 0
        If NextIlsId = 0 Then
            NextIlsId = ILSId
        End If
        Dim Result As New Airport

        Try
            Dim airportdoc As New XmlDocument()
            ' The XElement is turned back into text and reparsed, so the XmlDocument lookups below
            ' operate on a separate copy of the record.
            airportdoc.LoadXml(AIPrecord.ToString())
            If airportdoc IsNot Nothing Then

                Result.ICAO_Code = ICAO
                Result.Id = Id
                ' GetElementsByTagName searches every descendant, not just direct children. Each
                ' airport field takes the first matching element in document order, and any later
                ' duplicates are ignored.
                Dim nodelist As Xml.XmlNodeList = airportdoc.GetElementsByTagName(My.Resources.name)
                Try
                    If nodelist IsNot Nothing AndAlso nodelist.Count > 0 Then
                        Result.Name = nodelist(0).InnerText
                    End If
                Catch ex As Exception
                    Stop
                End Try
                nodelist = airportdoc.GetElementsByTagName(My.Resources.country)
                If nodelist IsNot Nothing AndAlso nodelist.Count > 0 Then
                    ' With no country element, Country is left unset.
                    Result.Country = nodelist(0).InnerText
                End If
                nodelist = airportdoc.GetElementsByTagName(My.Resources.state)
                If nodelist IsNot Nothing Then
                    If nodelist.Count > 0 Then
                        Result.State = nodelist(0).InnerText
                    End If
                End If
                nodelist = airportdoc.GetElementsByTagName(My.Resources.city)
                If nodelist IsNot Nothing Then
                    If nodelist.Count > 0 Then
                        Result.City = nodelist(0).InnerText
                    End If
                End If
                nodelist = airportdoc.GetElementsByTagName(My.Resources.longitude)
                If nodelist IsNot Nothing Then
                    If nodelist.Count > 0 Then
                        ' These values are parsed with the invariant number format. Any text
                        ' that cannot be converted ends the whole call with Nothing.
                        Result.Position_Longitude = Double.Parse(nodelist(0).InnerText, System.Globalization.CultureInfo.InvariantCulture)
                    End If
                End If
                nodelist = airportdoc.GetElementsByTagName(My.Resources.latitude)
                If nodelist IsNot Nothing Then
                    If nodelist.Count > 0 Then
                        Result.Position_Latitude = Double.Parse(nodelist(0).InnerText, System.Globalization.CultureInfo.InvariantCulture)
                    End If
                End If
                nodelist = airportdoc.GetElementsByTagName(My.Resources.elevation)
                If nodelist IsNot Nothing Then
                    If nodelist.Count > 0 Then
                        Result.Elevation = Single.Parse(nodelist(0).InnerText, System.Globalization.CultureInfo.InvariantCulture)
                    End If
                End If
                ' MagVar must be read before the runway loop, because each ILS created there
                ' copies Result.MagVar. If MagVar were read later, every ILS would get the default
                ' value.
                nodelist = airportdoc.GetElementsByTagName(My.Resources.magvar)
                If nodelist IsNot Nothing Then
                    If nodelist.Count > 0 Then
                        Result.MagVar = Single.Parse(nodelist(0).InnerText, System.Globalization.CultureInfo.InvariantCulture)
                    End If
                End If
                ' One Runway is produced for each element with this tag anywhere in the record.
                ' The fields inside each runway are read with node.Item, which looks only at
                ' direct child elements and returns the first one with the given name.
                Dim nodelist2 As Xml.XmlNodeList = airportdoc.GetElementsByTagName(My.Resources.runwayname)
                If nodelist2 IsNot Nothing Then
                    If nodelist2.Count > 0 Then
                        For Each node As XmlNode In nodelist2
                            ' The runway takes the current counter value and is linked to the
                            ' airport through Result.Id, not through the ICAO code.
                            Dim NewRunway As New Runway With {.Id = RwyId, .Airport_Id = Result.Id}
                            ' If a runway element lacks this attribute, reading .Value throws. The
                            ' whole call then returns Nothing, and no runways from this record are
                            ' kept.
                            NewRunway.Name = node.Attributes(My.Resources.value).Value
                            If node.Item(My.Resources.RunwayLength) IsNot Nothing Then
                                ' CInt converts the text using the current culture and rounds any
                                ' fraction to the nearest even integer, so "2500.5" becomes 2500.
                                NewRunway.LengthFt = CInt(node.Item(My.Resources.RunwayLength).InnerText)
                            End If
                            If node.Item(My.Resources.RunwayHeading) IsNot Nothing Then
                                NewRunway.Heading = Single.Parse(node.Item(My.Resources.RunwayHeading).InnerText, System.Globalization.CultureInfo.InvariantCulture)
                            End If
                            If node.Item(My.Resources.RunwayLatitude) IsNot Nothing Then
                                ' Runway coordinates are parsed as Single, which keeps about seven
                                ' significant digits, whereas the airport coordinates above are
                                ' parsed as Double.
                                NewRunway.Position_Latitude = Single.Parse(node.Item(My.Resources.RunwayLatitude).InnerText, System.Globalization.CultureInfo.InvariantCulture)
                            End If
                            If node.Item(My.Resources.RunwayLongitude) IsNot Nothing Then
                                NewRunway.Position_Longitude = Single.Parse(node.Item(My.Resources.RunwayLongitude).InnerText, System.Globalization.CultureInfo.InvariantCulture)
                            End If
                            If node.Item(My.Resources.Pattern) IsNot Nothing Then
                                ' The flag is stored inverted. CBool accepts "True"/"False" or
                                ' numeric text, so "False" or "0" gives Landing = True, and "1"
                                ' gives Landing = False. Text that CBool cannot convert throws,
                                ' and the call returns Nothing.
                                NewRunway.Landing = Not CBool(node.Item(My.Resources.Pattern).InnerText)
                            End If
                            If node.Item(My.Resources.TakeOff) IsNot Nothing Then
                                NewRunway.Takeoff = Not CBool(node.Item(My.Resources.TakeOff).InnerText)
                            End If
                            If node.Item(My.Resources.PatternDirection) IsNot Nothing Then
                                NewRunway.PatternDirection = node.Item(My.Resources.PatternDirection).InnerText
                            End If
                            If node.Item(My.Resources.PatternAltitude) IsNot Nothing Then
                                NewRunway.PatternAltitude = Single.Parse(node.Item(My.Resources.PatternAltitude).InnerText, System.Globalization.CultureInfo.InvariantCulture)
                                ' Only positive values are multiplied by 3.281, so 300 becomes
                                ' 984.3. Zero and negative values are stored unchanged.
                                If NewRunway.PatternAltitude > 0 Then
                                    NewRunway.PatternAltitude = NewRunway.PatternAltitude * 3.281
                                End If
                            End If
                            Dim SurfaceTypeNode As XmlElement = node.Item(My.Resources.SurfaceProperties)
                            If SurfaceTypeNode IsNot Nothing Then
                                ' Each case compares the element text exactly against a resource
                                ' string, and the first matching case wins. Every surface except
                                ' the water one is marked as a land runway, and unmatched text
                                ' falls through to Unknown.
                                Select Case SurfaceTypeNode.InnerText
                                    Case My.Resources.Grass
                                        NewRunway.SurfaceType = SurfaceType.Grass
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.Concrete
                                        NewRunway.SurfaceType = SurfaceType.Concrete
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.Water_Runway
                                        NewRunway.SurfaceType = SurfaceType.Water
                                        NewRunway.Type = RunwayType.WaterRunway
                                    Case My.Resources.asph
                                        NewRunway.SurfaceType = SurfaceType.Asphalt
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.clay
                                        NewRunway.SurfaceType = SurfaceType.Clay
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.semi
                                        NewRunway.SurfaceType = SurfaceType.Snow
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.semi_prepared
                                        NewRunway.SurfaceType = SurfaceType.Ice
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.unpr
                                        NewRunway.SurfaceType = SurfaceType.Dirt
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.coral
                                        NewRunway.SurfaceType = SurfaceType.Coral
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.grave
                                        NewRunway.SurfaceType = SurfaceType.Gravel
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.oil_treated
                                        NewRunway.SurfaceType = SurfaceType.Oil_Treated
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.stee
                                        NewRunway.SurfaceType = SurfaceType.Steel_Mat
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.bitu
                                        NewRunway.SurfaceType = SurfaceType.Bituminous
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.bric
                                        NewRunway.SurfaceType = SurfaceType.Brick
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.macadam
                                        NewRunway.SurfaceType = SurfaceType.Macadam
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.planks
                                        NewRunway.SurfaceType = SurfaceType.Planks
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.sand
                                        NewRunway.SurfaceType = SurfaceType.Sand
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.shale
                                        NewRunway.SurfaceType = SurfaceType.Shale
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case My.Resources.tarmac
                                        NewRunway.SurfaceType = SurfaceType.Tarmac
                                        NewRunway.Type = RunwayType.LandRunway
                                    Case Else
                                        NewRunway.SurfaceType = SurfaceType.Unknown
                                        NewRunway.Type = RunwayType.LandRunway
                                End Select
                            Else
                                ' A runway with no surface element is treated the same as one with
                                ' unrecognised surface text.
                                NewRunway.SurfaceType = SurfaceType.Unknown
                                NewRunway.Type = RunwayType.LandRunway
                            End If
                            Dim FreqNode As XmlElement = node.Item(My.Resources.FrequencyMHz)
                            If FreqNode IsNot Nothing Then
                                If String.IsNullOrEmpty(FreqNode.InnerText) = False Then
                                    ' The ILS is created only when the frequency text is
                                    ' non-empty. It takes its id from NextIlsId and its position
                                    ' from the runway's already-parsed coordinates, so a runway
                                    ' with no coordinate elements passes on default values.
                                    ' Runway_Id ties the ILS to the runway id assigned above.
                                    Dim NewILS As New ILS With {.Id = NextIlsId, .MagVar = Result.MagVar, .Frequency = Single.Parse(FreqNode.InnerText, System.Globalization.CultureInfo.InvariantCulture), .Airport_ICAO = Result.ICAO_Code, .Runway_Id = NewRunway.Id, .Position_Latitude = NewRunway.Position_Latitude, .Position_Longitude = NewRunway.Position_Longitude}
                                    If node.Item(My.Resources.Bearing) IsNot Nothing Then
                                        NewILS.Bearing = Single.Parse(node.Item(My.Resources.Bearing).InnerText, System.Globalization.CultureInfo.InvariantCulture)
                                    End If
                                    NewRunway.ILSs.Add(NewILS)
                                    ' The ILS counter advances only when an ILS is actually
                                    ' created. For example, three runways with one frequency
                                    ' between them use three runway ids but only one ILS id.
                                    NextIlsId += 1
                                End If
                            End If
                            Result.Runways.Add(NewRunway)
                            ' The counter advances once per runway, including runways with no ILS.
                            ' If a later runway throws, the ids already used stay consumed even
                            ' though the call returns Nothing.
                            RwyId += 1
                        Next
                    End If
                End If
                ' This is the only path that returns the Airport. Reaching it requires the record
                ' to load and every parse above to succeed.
                Return Result
            End If
        Catch ex As Exception
            Dim bcb As String = ex.ToString
        End Try
        ' This is reached when the XML fails to load or any conversion or attribute lookup throws.
        ' Callers must handle Nothing rather than an empty Airport.
        Return Nothing
    End Function
End Class

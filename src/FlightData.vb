' Loads the shared current-cycle flight data: it sets the AIRAC provider and cycle from a
' _NonAIRAC.txt file beside the executable, then fills the airport, ATC controller, airspace,
' navaid, airway and ILS lists from DB_Dyno. When the OnlyAIRACAirports setting is false it also
' appends data from DB_Base. Progress is published by setting InitProgress and then raising
' InitProgressChanged, stepping from 5 to 100. Any exception shows a message box, writes the error
' to Trace and returns False; True means every step finished.
Imports System.Data.Entity
Imports System.IO

Partial Public Class FlightData

    Public Shared Function Init() As Boolean
        Dim tmpAirports As List(Of Airport)
        Try
            Dim Airports As List(Of Airport)
            Dim gAirportStringsCurrentCycle As List(Of String)
            Dim gAirportCountriesCurrentCycle As List(Of String)
            Dim NonAiracAirportsFileName = Path.GetDirectoryName(Application.ExecutablePath) & "\_NonAIRAC.txt"
            If System.IO.File.Exists(NonAiracAirportsFileName) Then

                Dim readBy = FileIO.FileSystem.ReadAllText(NonAiracAirportsFileName)

                ' The match ignores case, so any "ukip" in the file text selects UKIP; all other
                ' content falls back to eAIP.
                If readBy.ToLower.Contains("ukip") Then gAIRACProvider = "UKIP" Else gAIRACProvider = "eAIP"
                Dim sr As StringReader
                Dim s As String
                ' AndAlso binds tighter than OrElse, so the cycle is read when the provider is
                ' eAIP, or when _LastUKIPData.txt is missing whatever the provider.
                If Not readBy Is Nothing AndAlso gAIRACProvider = "eAIP" OrElse Not File.Exists(Path.GetDirectoryName(Application.ExecutablePath) & "\_LastUKIPData.txt") Then
                    sr = New StringReader(readBy)
                    s = sr.ReadLine

                    ' The cycle is the last space-separated word of the first line starting
                    ' with "***Cycle", so "***Cycle A B" gives "B". With no such line the
                    ' cycle is left as it was.
                    Do Until s Is Nothing OrElse s.StartsWith("***Cycle")
                        s = sr.ReadLine
                    Loop
                    If s IsNot Nothing AndAlso s.StartsWith("***Cycle") Then
                        gAIRACCycle = s.Split({" "}, StringSplitOptions.RemoveEmptyEntries).Last.Trim
                    End If
                End If

                ' GetAIRACDates runs for the UKIP provider and, below, when _NonAIRAC.txt is
                ' absent; an eAIP file skips it.
                If Not gAIRACProvider = "eAIP" Then GetAIRACDates()
            Else
                GetAIRACDates()
            End If

            gOnlyDisplayAIRACDataAirports = gAppDataMgr.GetBooleanValue("OnlyAIRACAirports", True).Value

            ' When true, the _NonAIRACAirports.txt cache below is rebuilt even if it exists.
            gForceReadNonAiracAirports = gAppDataMgr.GetBooleanValue("ForceReadOfNonAIRACAirports", False).Value
            InitProgress = 5
            RaiseEvent InitProgressChanged()
            Try

                tmpAirports = DB_Dyno.Airports.ToList

                System.Diagnostics.Trace.WriteLine("Airport - CurrentCycle")

                InitProgress = 10
                RaiseEvent InitProgressChanged()
                ' A fresh list is made on each call, so calling Init again does not duplicate the
                ' airports.
                AirportsCurrentCycle = New List(Of Airport)
                AirportsCurrentCycle.AddRange(tmpAirports)

                If gOnlyDisplayAIRACDataAirports = False Then
                    Dim gNonAIRACAirports As String
                    Dim baseAirports = DB_Base.Airports.ToList
                    InitProgress = 15
                    RaiseEvent InitProgressChanged()
                    ' Distinct countries of the DB_Dyno airports, used by the RemoveAll filter
                    ' below.
                    gAirportStringsCurrentCycle = tmpAirports.Select(Function(ap) ap.Country).Distinct.ToList
                    Airports = baseAirports.Where(Function(ap) ap.Off_Map = 0).Select(Function(ap) ap).ToList

                    InitProgress = 30
                    RaiseEvent InitProgressChanged()
                    Dim strNonAiracAirportsFileName = Path.GetDirectoryName(Application.ExecutablePath) & "\_NonAIRACAirports.txt"

                    ' The cache file is reused unless the force flag is set. Otherwise it is
                    ' rebuilt from every base airport whose Position matches no current-cycle
                    ' airport: if base airports sit at P1 and P2 and DB_Dyno has P1, only P2's
                    ' NonAIRACData is written, joined with "|".
                    If File.Exists(strNonAiracAirportsFileName) AndAlso gForceReadNonAiracAirports = False Then
                        gNonAIRACAirports = System.IO.File.ReadAllText(strNonAiracAirportsFileName)
                    Else
                        Dim currentCyclePositions = tmpAirports.Select(Function(ap) ap.Position).Distinct.ToList
                        gNonAIRACAirports = String.Join("|", Airports.Where(Function(ap) Not currentCyclePositions.Contains(ap.Position)).Select(Function(ap) ap.NonAIRACData).ToList)
                        File.WriteAllText(strNonAiracAirportsFileName, gNonAIRACAirports)
                        ' The flag is cleared both in memory and in the stored setting, so the
                        ' next start reads the cache again.
                        gForceReadNonAiracAirports = False
                        gAppDataMgr.SetBooleanValue("ForceReadOfNonAIRACAirports", False, True)
                    End If

                    ' Short-circuit OrElse tests Country for Nothing before the later clauses call
                    ' Trim on it. Airports at zero latitude or zero longitude are dropped.
                    Dim acount = Airports.RemoveAll(Function(ap) ap.Latitude = 0 OrElse ap.Longitude = 0 OrElse ap.Country Is Nothing OrElse Not gAirportStringsCurrentCycle.Contains(ap.Country) AndAlso gNonAIRACAirports.Contains(ap.Country) AndAlso ap.Country.Trim = "-" AndAlso ap.Country.Trim = ""
                                                               )

                    InitProgress = 40
                    RaiseEvent InitProgressChanged()
                    gAirportCountriesCurrentCycle = Airports.Select(Function(ap) ap.Country).ToList

                    ' Base airports are appended after the DB_Dyno ones.
                    AirportsCurrentCycle.AddRange(Airports)
                End If
            Catch ex As Exception
                ' An airport read failure shows the full exception text and returns False before
                ' any controllers or navaids load.
                Dim yn = MsgBox("Error in reading airport info from database. " & vbNewLine & vbNewLine &
                                 "Technical information:" & vbNewLine &
                                 ex.ToString, vbOKOnly Or CType(&H40000, MsgBoxStyle), "Error")
                System.Diagnostics.Trace.WriteLine("Error in reading airport info from database.")
                System.Diagnostics.Trace.WriteLine(ex.ToString)
                Return False
            End Try

            InitProgress = 50
            RaiseEvent InitProgressChanged()
            ' The range includes 118 and excludes 137: 121.5 is kept and 137.0 is dropped.
            ' Controllers of type All are taken from DB_Base instead.
            ATCControllersCurrentCycle = DB_Dyno.ATCControllers.Where(Function(ctlr) ctlr.Frequency >= 118 AndAlso ctlr.Frequency < 137 AndAlso ctlr.Type <> ATCControllerType.All
                                                            ).Select(Function(ctlr) ctlr).ToList
            ' BoundaryPoints is loaded eagerly; airspaces with no classifications are removed
            ' before the list is published.
            Dim hhh = DB_Base.Airspaces.Include("BoundaryPoints").ToList

            Dim kkkk = hhh.RemoveAll(Function(sp) sp.Classifications.Count = 0)
            AirspacesCurrentCycle = hhh

            ' Base controllers of type All that have airspaces are always added; those without
            ' airspaces are added below only when non-AIRAC data is shown.
            Dim ATCControllers = DB_Base.ATCControllers.Where(Function(ctlr) ctlr.Type = ATCControllerType.All AndAlso ctlr.Airspaces.Count > 0
                                                            ).Select(Function(ctlr) ctlr).ToList
            ATCControllersCurrentCycle.AddRange(ATCControllers)
            InitProgress = 60
            RaiseEvent InitProgressChanged()
            If gOnlyDisplayAIRACDataAirports = False Then
                ' The whole base controller table is loaded before this filter runs in memory.
                Dim tempAtcList = (From ctlr In DB_Base.ATCControllers.ToList
                                   Where ctlr.Type = ATCControllerType.All AndAlso ctlr.Airspaces.Count = 0
                                                               ).Select(Function(ctlr) ctlr).ToList

                ATCControllersCurrentCycle.AddRange(tempAtcList)
            End If
            InitProgress = 70
            RaiseEvent InitProgressChanged()

            ' The user-defined and SO controllers are built only when at least one user controller
            ' was read.
            ReadUserCtlrs()
            If UserDefinedCtlrs.Count > 0 Then
                MakeUserCtrlrs()
                MakeSOCtrlr("")
            End If

            'AirlineCodes
            ReadAirlineCodes()

            'NAVDATA
            _NavFixes = DB_Dyno.NavFixes.ToList

            _VORs = DB_Dyno.VORs.ToList

            _NDBs = DB_Dyno.NDBs.ToList

            InitProgress = 80
            RaiseEvent InitProgressChanged()
            'Airways
            _AirwaySegments = DB_Dyno.AirwaySegments.Include("NavFix1").Include("NavFix2").ToList

            InitProgress = 85
            RaiseEvent InitProgressChanged()

            ' baseDBContext set to False marks these summaries as coming from DB_Dyno; the
            ' projection runs against the database.
            Dim ilsTempSum = (From ils In DB_Dyno.ILSs
                   Select New ILSSum With {
                               .baseDBContext = False,
                              .Id = ils.Id,
                             .Airport_ICAO = ils.Airport_ICAO,
                               .Frequency = ils.Frequency,
                              .Name = ils.Name,
                              .MagVar = ils.MagVar,
                              .Position = ils.Position,
                              .RunwayName = ils.Runway.Name
                          }).ToList
            ILSSummaries.AddRange(ilsTempSum.ToArray)

            If gOnlyDisplayAIRACDataAirports = False Then

                ' Base ILS entries have the sign of MagVar flipped, so 3 becomes -3. Entries with
                ' a blank Airport_ICAO are dropped in memory after ToList.
                ILSSummaries.AddRange(
                                            (From ils In DB_Base.ILSs
                                             Select New ILSSum With {
                                                        .baseDBContext = True,
                                                       .Id = ils.Id,
                                                      .Airport_ICAO = ils.Airport_ICAO,
                                                        .Frequency = ils.Frequency,
                                                       .Name = ils.Name,
                                                       .MagVar = -1 * ils.MagVar,
                                                       .Position = ils.Position,
                                                       .RunwayName = ils.Runway.Name
                                                   }
                                                 ).ToList.Where(Function(f) Not (String.IsNullOrWhiteSpace(f.Airport_ICAO))
                                                        ).Select(Function(f) f).ToArray)

            End If
            ' 90 and 100 are raised back to back, so listeners see both steps.
            InitProgress = 90
            RaiseEvent InitProgressChanged()
            InitProgress = 100
            RaiseEvent InitProgressChanged()
            Return True
        Catch ex As Exception
            ' Unlike the airport catch, this message shows only ex.Message plus the inner
            ' exception's message when there is one; the full text goes to Trace.
            Dim msg As String = "Error in reading airport info from database. " & vbNewLine & vbNewLine & ex.Message
            If Not ex.InnerException Is Nothing Then msg = msg & vbNewLine & vbNewLine & ex.InnerException.Message
            Dim yn = MsgBox(msg, vbOKOnly Or CType(&H40000, MsgBoxStyle), "Error")
            System.Diagnostics.Trace.WriteLine("Error in reading airport info from database.")
            System.Diagnostics.Trace.WriteLine(ex.ToString)
            Return False
        End Try
    End Function

End Class

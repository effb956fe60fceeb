Imports System.ComponentModel
Imports System.Globalization
Imports System.IO

''' <summary>
''' The X-Plane imports of the taxiway window, started by StartXPImportWorkers: the taxi network
''' (apt.dat rows 1201, its nodes, and 1202, its edges) and the gates (rows 1300, startup locations,
''' or 15 in older files) of airports, read from the apt.dat of the X-Plane folder chosen (gAppPath)
''' into their taxi points, paths and gates. bkgwkrReadXPAptTaxiways reads the current airport,
''' bkgwkrReadXPAllTaxiways every airport of the database that the file holds, and
''' bkgwkrReadXPAllGates their gates only. They read into a context of their own, which the
''' completion saves and the window then shows the airport from.
''' </summary>
Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Where a folder keeps its apt.dat: a scenery package's own, else the global airports of
    ''' X-Plane 11 or 12, else the default airports of older versions.
    ''' </summary>
    Private Shared ReadOnly XPAptDatPaths As String() = {"\Earth nav data\apt.dat",
        "\Custom Scenery\Global Airports\Earth nav data\apt.dat",
        "\Global Scenery\Global Airports\Earth nav data\apt.dat",
        "\Resources\default scenery\default apt dat\Earth nav data\apt.dat"}

    ''' <summary>The apt.dat rows the imports read.</summary>
    Private Shared ReadOnly XPImportedRows As String() = {"1201", "1202", "1300", "15"}

    Private mXPAirportsProcessed As Integer
    Private mXPImportDb As P2ADataModelContainer

    Private Sub bkgwkrReadXPAptTaxiways_DoWork(sender As Object, e As DoWorkEventArgs) Handles bkgwkrReadXPAptTaxiways.DoWork
        If CurAirport IsNot Nothing Then ImportXPAirports(CType(sender, BackgroundWorker), {CurAirport.ICAO_Code}, True)
    End Sub

    Private Sub bkgwkrReadXPAllTaxiways_DoWork(sender As Object, e As DoWorkEventArgs) Handles bkgwkrReadXPAllTaxiways.DoWork
        ImportXPAirports(CType(sender, BackgroundWorker), Nothing, True)
    End Sub

    Private Sub bkgwkrReadXPAllGates_DoWork(sender As Object, e As DoWorkEventArgs) Handles bkgwkrReadXPAllGates.DoWork
        ImportXPAirports(CType(sender, BackgroundWorker), Nothing, False)
    End Sub

    Private Sub bkgwkrReadXPTaxiways_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bkgwkrReadXPAptTaxiways.ProgressChanged, bkgwkrReadXPAllTaxiways.ProgressChanged
        SetText("Taxiways: " & e.ProgressPercentage, lblTaxiwayPercentDone)
        SetText("Airports processed: " & mXPAirportsProcessed, lblTaxiwaysProcessed)
    End Sub

    Private Sub bkgwkrReadXPAllGates_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bkgwkrReadXPAllGates.ProgressChanged
        SetText("Gates Done: " & e.ProgressPercentage, lblGatesPercentDone)
        SetText("Airports processed: " & mXPAirportsProcessed, lblGatesProcessed)
    End Sub

    ''' <summary>
    ''' Saves what the import read, then shows the current airport again from the database on the map.
    ''' </summary>
    Private Sub bkgwkrReadXP_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bkgwkrReadXPAptTaxiways.RunWorkerCompleted, bkgwkrReadXPAllTaxiways.RunWorkerCompleted, bkgwkrReadXPAllGates.RunWorkerCompleted
        gTaxiMntImportInProgress = False
        If mXPImportDb IsNot Nothing Then
            mXPImportDb.SaveChanges()
            mBaseDb = mXPImportDb
            mXPImportDb = Nothing
        End If
        MsgBox("X-Plane import completed: " & mXPAirportsProcessed & " airports." & vbCr & "Switching to map for verification.", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "X-Plane Import")
        If CurAirport IsNot Nothing Then
            CurAirport = FetchAptFromSQL(CurAirport.ICAO_Code)
            txtICAO.Text = CurAirport.ICAO_Code
            bsTaxiPaths.ResetBindings(False)
            bsTaxiPoints.ResetBindings(False)
            bsGates.ResetBindings(False)
            InitializeClearMap()
            tabsMain.SelectedTab = tabMap
        End If
    End Sub

    ''' <summary>
    ''' Reads the airports (the given ones, else every airport of the database) from the folder's
    ''' apt.dat: their gates and, with taxiways, their taxi networks.
    ''' </summary>
    Private Sub ImportXPAirports(worker As BackgroundWorker, icaos As IEnumerable(Of String), taxiways As Boolean)
        mXPAirportsProcessed = 0
        worker.ReportProgress(0)
        Dim aptDat As String = XPAptDatPaths.Select(Function(p) gAppPath & p).FirstOrDefault(Function(f) File.Exists(f))
        If aptDat Is Nothing Then
            MsgBox("No apt.dat was found in the X-Plane folder " & gAppPath, MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "X-Plane Import")
            Exit Sub
        End If
        gTaxiMntImportInProgress = True
        mXPImportDb = New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
        Try
            If icaos Is Nothing Then icaos = mXPImportDb.Airports.Select(Function(a) a.ICAO_Code).ToList
            Dim airports = ReadXPAirports(aptDat, New HashSet(Of String)(icaos.Where(Function(i) i IsNot Nothing), StringComparer.OrdinalIgnoreCase))
            For Each apt In airports
                Dim dbAirport As Airport = mXPImportDb.Airports.FirstOrDefault(Function(a) a.ICAO_Code = apt.Key)
                If dbAirport IsNot Nothing Then ImportXPAirport(mXPImportDb, dbAirport, apt.Value, taxiways)
                mXPAirportsProcessed += 1
                worker.ReportProgress(CInt(mXPAirportsProcessed * 100 / airports.Count))
            Next
        Catch ex As Exception
            ' As the other imports, errors are only traced; what was read before is still saved.
            Trace.WriteLine("X-Plane import: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The rows the imports read of the airports in icaos, by airport: a row 1, 16 or 17 begins an
    ''' airport (its fifth field is the ICAO code) and row 99 ends the file.
    ''' </summary>
    Private Function ReadXPAirports(aptDat As String, icaos As HashSet(Of String)) As Dictionary(Of String, List(Of String()))
        Dim airports As New Dictionary(Of String, List(Of String()))
        Dim rows As List(Of String()) = Nothing
        For Each line As String In File.ReadLines(aptDat)
            Dim f As String() = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length = 0 Then Continue For
            Select Case f(0)
                Case "1", "16", "17"
                    rows = Nothing
                    If f.Length > 4 AndAlso icaos.Contains(f(4)) Then
                        rows = New List(Of String())
                        airports(f(4)) = rows
                    End If
                Case "99"
                    Exit For
                Case Else
                    If rows IsNot Nothing AndAlso XPImportedRows.Contains(f(0)) Then rows.Add(f)
            End Select
        Next
        Return airports
    End Function

    ''' <summary>
    ''' Replaces the airport's gates and, with taxiways, its taxi points and paths by those of its
    ''' rows. An airport the user changed keeps them unless the options say to overwrite them.
    ''' </summary>
    Private Sub ImportXPAirport(db As P2ADataModelContainer, apt As Airport, rows As List(Of String()), taxiways As Boolean)
        Dim modified As Boolean = apt.UserModified.GetValueOrDefault
        If taxiways AndAlso (Not modified OrElse mOverwriteTaxiwaysAtModifiedAirports) Then
            ' The paths come with their points, so that their links are deleted with them.
            db.TaxiPaths.RemoveRange(db.TaxiPaths.Include("TaxiPoints").Where(Function(p) p.Airport_Id = apt.Id).ToList)
            db.TaxiPoints.RemoveRange(db.TaxiPoints.Where(Function(p) p.Airport_Id = apt.Id).ToList)
            ' 1201 lat lon usage id name: a node. 1202 node node direction type name: an edge.
            Dim nodes As New Dictionary(Of String, TaxiPoint)
            For Each f In rows.Where(Function(r) r(0) = "1201" AndAlso r.Length > 4)
                nodes(f(4)) = New TaxiPoint With {.Airport = apt, .Position = XPPosition(f), .Type = TaxiPointType.Normal, .Name = String.Join(" ", f.Skip(5))}
                db.TaxiPoints.Add(nodes(f(4)))
            Next
            For Each f In rows.Where(Function(r) r(0) = "1202" AndAlso r.Length > 2)
                Dim fromPoint As TaxiPoint = Nothing, toPoint As TaxiPoint = Nothing
                If Not nodes.TryGetValue(f(1), fromPoint) OrElse Not nodes.TryGetValue(f(2), toPoint) Then Continue For
                Dim path As New TaxiPath With {.Airport = apt, .Name = If(f.Length > 5, String.Join(" ", f.Skip(5)), Nothing),
                    .Type = If(f.Length > 4 AndAlso f(4) = "runway", TaxiPathType.Runway, TaxiPathType.Taxi)}
                path.TaxiPoints.Add(fromPoint)
                path.TaxiPoints.Add(toPoint)
                db.TaxiPaths.Add(path)
            Next
        End If
        If Not modified OrElse mOverwriteGatesAtModifiedAirports Then
            db.Gates.RemoveRange(db.Gates.Where(Function(g) g.Airport_Id = apt.Id).ToList)
            ' 1300 lat lon heading kind aircraft name, or 15 lat lon heading name: a startup location.
            For Each f In rows.Where(Function(r) (r(0) = "1300" AndAlso r.Length > 5) OrElse (r(0) = "15" AndAlso r.Length > 3))
                Dim startup As Boolean = f(0) = "1300"
                db.Gates.Add(New Gate With {.Airport = apt, .Position = XPPosition(f),
                    .Name = String.Join(" ", f.Skip(If(startup, 6, 4))), .Type = If(startup, XPGateType(f(4), f(5)), ParkingAreaType.Ramp_GA)})
            Next
        End If
        If mMarkAirportsAsUnmodified Then apt.UserModified = False
    End Sub

    Private Shared Function XPPosition(f As String()) As GeoPoint
        Return New GeoPoint(Single.Parse(f(1), CultureInfo.InvariantCulture), Single.Parse(f(2), CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' A startup location's parking type: a gate by the largest aircraft it takes (heavy or all,
    ''' jets, else small); a tie-down, hangar or other stand is a GA ramp.
    ''' </summary>
    Private Shared Function XPGateType(kind As String, aircraft As String) As ParkingAreaType
        If kind <> "gate" Then Return ParkingAreaType.Ramp_GA
        If aircraft = "all" OrElse aircraft.Contains("heavy") Then Return ParkingAreaType.Gate_Heavy
        If aircraft.Contains("jets") Then Return ParkingAreaType.Gate_Medium
        Return ParkingAreaType.Gate_Small
    End Function

End Class

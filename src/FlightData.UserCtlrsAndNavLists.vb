' Keeps process-wide lists of airlines, airports, navigation aids and controllers, and moves two
' of them to and from comma-separated files beside the executable. Airlines and user-defined
' controllers are read from and rewritten to text files. The user controllers are then pushed into
' each matching airport and merged into the shared controller list. Other lists are read-only
' properties, some built on first access from the base database and cached afterwards. Helpers
' roll back pending entity changes, find the nearest controller of a type, and copy the base
' database file while its service is stopped.
Imports Equin.ApplicationFramework
Imports adGroup.Toolkit.ADO
Imports P2A2021.P2ADataModel
Imports System.ComponentModel
Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects
Imports System.Data.Entity.Infrastructure
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.ServiceProcess
Imports System.Text

Partial Public Class FlightData
    Private Shared _Airports As List(Of Airport)
    Private Shared _ATCControllers As List(Of ATCController)
    ''' <summary>
    ''' Stays Nothing until ARTCCControllerAirspaces first loads it successfully; a failed load
    ''' leaves it Nothing, so the next read tries again.
    ''' </summary>
    Private Shared _ARTCCControllerAirspaces As List(Of Airspace)
    ''' <summary>
    ''' Built on the first read of ATISFrequencies from whatever ATCControllers holds at that
    ''' moment, and never rebuilt afterwards.
    ''' </summary>
    Private Shared _ATISFrequencies As List(Of Single)
    Private Shared _ILSs As List(Of ILSSum)
    ''' <summary>
    ''' Undoes pending work in the context without saving: edited entries go back to Unchanged, new
    ''' entries are detached so they are never inserted, and deleted entries are reloaded from the
    ''' database, which also returns them to Unchanged.
    ''' </summary>
    Public Shared Sub RollBackChanges(ByVal Container As P2ADataModelContainer)
        Dim entry As DbEntityEntry

        For Each entry In Container.ChangeTracker.Entries()
            With entry
                Select Case .State
                    Case EntityState.Modified
                        .State = EntityState.Unchanged
                    Case EntityState.Added
                        .State = EntityState.Detached
                    Case EntityState.Deleted
                        Call .Reload()
                End Select
            End With
        Next entry

    End Sub
    ''' <summary>
    ''' Builds a new list on every read, so adding or removing items in it does not change Airlines,
    ''' though the Airline objects themselves are shared.
    ''' </summary>
    Public Shared ReadOnly Property FavoriteAirlines As SortableBindingList(Of Airline)
        Get
            Dim lst As New SortableBindingList(Of Airline)
            Dim qry = From a In Airlines
                      Where a.Favorite = True
                      Select a
            Dim ll = qry.ToList()

            For Each l In ll
                lst.Add(l)
            Next l

            Return lst
        End Get
    End Property
    ''' <summary>
    ''' Returns without touching Airlines when the file is missing, so the list in memory is kept;
    ''' otherwise the list is cleared and rebuilt in file order.
    ''' </summary>
    Public Shared Function ReadAirlineCodes()
        Dim filepath = Application.StartupPath & "\Airlines.txt"

        If File.Exists(filepath) = False Then Return Nothing

        Airlines.Clear()

        Using MyReader As New FileIO.TextFieldParser(filepath)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.Delimiters = New String() {","}
            Dim currentRow As String()

            '  'Loop through all fields in the file. 
            While Not MyReader.EndOfData
                currentRow = MyReader.ReadFields()

                'ICAO_Code, Name, CallSign, Country, Favorite
                Dim l As String() = currentRow
                Dim a As Airline

                ' A row whose first field is empty is skipped by jumping to the end of the loop
                ' body.
                If String.IsNullOrEmpty(l(0)) = True Then GoTo EndWhile
                a = New Airline With {.ICAO_Code = l(0), .Name = l(1), .CallSign = l(2), .Country = l(3), .Favorite = l(4)}
                Call Airlines.Add(a)
EndWhile:
            End While

            MyReader.Close()
        End Using
        Return Nothing
    End Function
    ''' <summary>
    ''' Only rewrites a file that already exists; if Airlines.txt is absent nothing is written. Like
    ''' ReadAirlineCodes, it always returns Nothing.
    ''' </summary>
    Public Shared Function SaveAirlinesCodes()

        Dim filepath = Application.StartupPath & "\Airlines.txt"
        If File.Exists(filepath) = False Then Return Nothing
        Dim a As Airline
        Dim r As String
        Dim sb As New StringBuilder

        For Each a In Airlines
            r = a.ToCSV()
            sb.AppendLine(r)
        Next a

        ' Deleting first and then appending amounts to a full overwrite; any IO error is only
        ' traced.
        Try
            Call File.Delete(filepath)
            Call File.AppendAllText(filepath, sb.ToString())
        Catch ex As Exception
            Trace.WriteLine("SaveAirlinesCodes Exception:")
            Trace.WriteLine(ex.ToString())
        End Try


        Return Nothing
    End Function
    Public Shared ReadOnly Property Airports As List(Of Airport)
        Get
            Return _Airports
        End Get
    End Property
    ''' <summary>
    ''' Loads the user controller file on demand when nothing is in memory, then asks each airport
    ''' named by at least one user controller to set up its controllers. Codes are made distinct, so
    ''' an airport with three user controllers is visited once.
    ''' </summary>
    Private Shared Sub InitATCControllers()

        If UserDefinedCtlrs.Count = 0 Then
            Call ReadUserCtlrs()
        End If

        If UserDefinedCtlrs.Count = 0 Then Exit Sub
        Dim q = (From u In UserDefinedCtlrs Select u.AptICAO Distinct).ToList()

        For Each l In q
            Dim a = GetAirport(l, True, True)
            If a Is Nothing Then Continue For
            Call a.InitCtlrs(False)
        Next l
    End Sub
    ''' <summary>
    ''' Row columns are airport code, name, numeric controller type, frequency, latitude and
    ''' longitude. The list is cleared only when the file exists, and any parse error ends the read
    ''' silently, keeping the rows read before it.
    ''' </summary>
    Public Shared Sub ReadUserCtlrs()

        Dim filepath = Application.StartupPath & "\UserDefinedControllers.txt"
        Try

            If File.Exists(filepath) = False Then Exit Sub

            UserDefinedCtlrs.Clear()

            Using MyReader As New FileIO.TextFieldParser(filepath)
                MyReader.TextFieldType = FileIO.FieldType.Delimited
                MyReader.Delimiters = New String() {","}
                Dim currentRow As String()

                '  'Loop through all fields in the file. 
                While Not MyReader.EndOfData
                    currentRow = MyReader.ReadFields()

                    Dim l As String() = currentRow
                    Dim u As ATCController

                    If String.IsNullOrEmpty(l(0)) = True Then GoTo EndWhile
                    ' CSng and CDbl follow the current culture, so a decimal separator in the file
                    ' that differs from the culture's makes the conversion throw.
                    u = New ATCController With {.AptICAO = l(0), .Name = l(1), .Type = CType(Int32.Parse(l(2)), ATCControllerType), .Frequency = CSng(l(3)), .Position_Latitude = CDbl(l(4)), .Position_Longitude = CDbl(l(5))}
                    Call UserDefinedCtlrs.Add(u)
EndWhile:
                End While

                MyReader.Close()
            End Using

        Catch e As Exception
            Dim s = e.ToString()
        End Try

    End Sub
    ''' <summary>
    ''' Replaces, rather than appends to, the shared controller entries for the given airport, or
    ''' for every airport that has user controllers when ICAO is empty. Removing first means that
    ''' calling it twice for the same airport does not duplicate controllers.
    ''' </summary>
    Friend Shared Sub AddUserDefinedCtlrs(Optional ICAO As String = "")
        Dim l As List(Of String)

        If String.IsNullOrEmpty(ICAO) Then
            l = (From u In UserDefinedCtlrs Select u.AptICAO Distinct).ToList()
        Else
            l = New List(Of String)
            l.Add(ICAO)
        End If

        Call _ATCControllers.RemoveAll(Function(c) l.Contains(c.AptICAO))

        ' The loop reuses the ICAO parameter as its variable; airports that GetAirport cannot
        ' return keep their controllers removed.
        For Each ICAO In l
            Dim a = GetAirport(ICAO, True, True)
            If a Is Nothing Then Continue For
            Call _ATCControllers.AddRange(a.Controllers)
        Next ICAO
    End Sub

    Public Shared Sub RemoveUserDefinedCtlr(ICAO As String)
        Dim q = From u In UserDefinedCtlrs
                Where u.AptICAO = ICAO
                Select u
        ' The matches are copied to a list first because removing items from UserDefinedCtlrs
        ' while the query enumerates it would throw.
        Dim l = q.ToList()

        For Each u In l
            Call UserDefinedCtlrs.Remove(u)
        Next u
    End Sub
    Public Shared Sub AddUserDefinedCtlr(Ctlr As ATCController)
        Call UserDefinedCtlrs.Add(Ctlr)
    End Sub
    Public Shared Sub AddUserDefinedCtlrs(Ctlrs As List(Of ATCController))

        For Each c In Ctlrs
            Call UserDefinedCtlrs.Add(c)
        Next c

    End Sub

    ''' <summary>
    ''' Unlike SaveAirlinesCodes, this creates the file when it does not exist yet.
    ''' </summary>
    Public Shared Function SaveUserCtlrs()
        Dim filepath = Application.StartupPath & "\UserDefinedControllers.txt"
        Dim u As ATCController
        Dim r As String
        Dim sb As New StringBuilder

        For Each u In UserDefinedCtlrs
            r = u.ToCSV()
            sb.AppendLine(r)
        Next u

        Try
            If File.Exists(filepath) Then
                Call File.Delete(filepath)
            End If

            Call File.AppendAllText(filepath, sb.ToString())
        Catch ex As Exception
            Trace.WriteLine("SaveUserCtlrs Exception:" & ex.ToString())
        End Try


        Return Nothing
    End Function
    Public Shared Function GetUserDefinedCtlrs(AptICAO As String) As List(Of ATCController)
        Return (From u In UserDefinedCtlrs
                Where u.AptICAO = AptICAO
                Select u).ToList()
    End Function
    Public Shared ReadOnly Property AirwaySegments As List(Of AirwaySegment)
        Get
            Return _AirwaySegments
        End Get
    End Property
    Public Shared ReadOnly Property VORs As List(Of VOR)
        Get
            Return _VORs
        End Get
    End Property
    Public Shared ReadOnly Property NDBs As List(Of NDB)
        Get
            Return _NDBs
        End Get
    End Property
    Public Shared ReadOnly Property NavFixes As List(Of NavFix)
        Get
            Return _NavFixes
        End Get
    End Property
    Public Shared ReadOnly Property ILSs As List(Of ILSSum)
        Get
            Return _ILSs
        End Get
    End Property
    Public Shared ReadOnly Property ATCControllers As List(Of ATCController)
        Get
            Return _ATCControllers
        End Get
    End Property
    ''' <summary>
    ''' Loads all airspaces with their boundary points and controllers, then keeps only those whose
    ''' ParentICAO is the listed code or whose name starts with one of the listed prefixes. Init
    ''' runs on each kept airspace in parallel before the list is cached. On an error the exception
    ''' is dropped and Nothing is returned.
    ''' </summary>
    Public Shared ReadOnly Property ARTCCControllerAirspaces As List(Of Airspace)
        Get
            If _ARTCCControllerAirspaces Is Nothing Then
                Try
                    Dim l = DB_Base.Airspaces.Include("BoundaryPoints").Include("ATCControllers").ToList()
                    Call l.RemoveAll(Function(a) _
                                         (a.ParentICAO <> "ZAU" AndAlso (a.Name.StartsWith("Oakland ARTCC") = False AndAlso
                                         a.Name.StartsWith("Auburn ARTCC") = False AndAlso
                                         a.Name.StartsWith("Sunset Subarea") = False AndAlso
                                         a.Name.StartsWith("Auburn Subarea") = False AndAlso
                                         a.Name.StartsWith("Placerville Subarea") = False)))
                    Call Parallel.ForEach(l, Sub(a) a.Init())
                    _ARTCCControllerAirspaces = l

                Catch e As Exception
                    Dim s As String = e.ToString()
                End Try

            End If
            Return _ARTCCControllerAirspaces
        End Get
    End Property
    ''' <summary>
    ''' Filters by type and range, then sorts the survivors by distance and takes the first,
    ''' returning Nothing when none are in range. Example: controllers of that type at 5 and 12 NM
    ''' with MaxRangeNM 10 leave only the 5 NM one, which is returned.
    ''' </summary>
    Public Shared Function GetNearestATCController(CtlrType As ATCControllerType, Pos As GeoPoint, MaxRangeNM As Integer) As ATCController
        Dim q = From a In ATCControllers
                Where a.ControllerType = CtlrType AndAlso Geo.GetDistanceNM(a.ControllerPosition, Pos) <= MaxRangeNM
                Select a
        Dim l = q.ToList()
        Dim r = (From a In l
                 Order By Geo.GetDistanceNM(a.ControllerPosition, Pos)).FirstOrDefault()
        Return r

    End Function
    ''' <summary>
    ''' Sets the global executable and data paths as a side effect, stops the named database service
    ''' unless it is already stopping or stopped, copies the base file into the P2A2021Lib
    ''' subfolder, then starts the service again. The restart runs even when the service was stopped
    ''' on entry. Errors are only traced.
    ''' </summary>
    Public Shared Sub BackupBaseDBFile()
        Dim sp As String
        Dim dp As String
        Dim cs As String
        Dim sc As System.ServiceProcess.ServiceController

        gExecutablePath = Path.GetDirectoryName(Application.ExecutablePath)
        gDataDirectory = gExecutablePath & "\Data"

        cs = "MSSQL$SQLExpress"
        Try
            sc = New System.ServiceProcess.ServiceController(cs)

            Select Case sc.Status
                Case ServiceProcess.ServiceControllerStatus.StopPending, ServiceProcess.ServiceControllerStatus.Stopped
                    ' Jumping to label 10 skips Stop and WaitForStatus, which would otherwise be
                    ' called on a service that is already stopping.
                    GoTo 10
                Case Else
            End Select

            Call sc.Stop()

            ' Waits so that the file is no longer held by the service when the copy runs.
            Call sc.WaitForStatus(ServiceControllerStatus.Stopped)
10:
            sp = gDataDirectory & "\P2A2021Lib_Base.mdf"

            dp = gDataDirectory & "\P2A2021Lib\P2A2021Lib_Base.mdf"

            Dim dirinfo As DirectoryInfo
            If System.IO.Directory.Exists(Path.GetDirectoryName(dp)) = False Then dirinfo = System.IO.Directory.CreateDirectory(Path.GetDirectoryName(dp))

            ' File.Copy does not overwrite, so an existing backup file makes this throw. The
            ' exception is only traced. The database is the SQLite file that stands for the .mdf
            ' (stubs/SQLiteEF6); its copy goes beside the backup's .mdf name.
            File.Copy(P2ASQLite.SQLiteFiles.DatabaseFileFor(sp), Path.ChangeExtension(dp, ".sqlite"))

            ' The status is read again here. Start is skipped when the service is already starting
            ' or running, because starting a running service throws.
            Select Case sc.Status
                Case ServiceProcess.ServiceControllerStatus.StartPending, ServiceProcess.ServiceControllerStatus.Running
                Case Else
                    Call sc.Start()
                    Call sc.WaitForStatus(ServiceControllerStatus.Running)
            End Select
        Catch ex As Exception
            Trace.WriteLine("Exception raised while backing up Base dB")
            Trace.WriteLine(ex.ToString())
        End Try

        Exit Sub

    End Sub
    ''' <summary>
    ''' Frequencies are compared as Single values after Distinct, so two ATIS controllers on the
    ''' same frequency give one entry.
    ''' </summary>
    Public Shared ReadOnly Property ATISFrequencies As List(Of Single)
        Get
            If _ATISFrequencies Is Nothing Then
                _ATISFrequencies = (From c In ATCControllers
                                    Where c.ControllerType = ATCControllerType.ATIS
                                    Select CSng(c.Frequency)
                                    Distinct).ToList()
            End If
            Return _ATISFrequencies
        End Get
    End Property
End Class

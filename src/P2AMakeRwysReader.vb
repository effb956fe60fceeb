''' <summary>
''' Loads gate and taxiway rows from comma-separated text files into the database held by DB, either
''' for every airport in the file or for the one airport whose code is given. With no code, the file
''' is parsed into in-memory lists, the tables are truncated, and the lists are written with
''' SqlBulkCopy through BulkInsertWithAutoIncrementId, which builds a DataTable from the element
''' type's properties. With a code, only lines starting with that code are parsed, and the airport's
''' existing rows are removed through the Entity Framework context. The new entities are then added,
''' and one SaveChanges commits both. DB must be set by the constructor or Init before any update
''' call, while the bulk path takes its connection string and column lookup from FlightData.DB_Base.
''' Progress is reported through GatePercentDoneChanged and TaxiPercentDoneChanged.
''' </summary>
Public Class P2AMakeRwysReader
    ''' <summary>
    ''' Context used for airport lookups, removals, additions and SaveChanges; it stays Nothing
    ''' after the parameterless constructor until Init is called, and every update method
    ''' dereferences it.
    ''' </summary>
    Private DB As P2ADataModelContainer

    ''' <summary>
    ''' Leaves DB unset, so Init has to run before any update method.
    ''' </summary>
    Public Sub New
    End Sub

    Public Sub New(DBContainer As P2ADataModelContainer)
        DB = DBContainer
    End Sub

    ''' <summary>
    ''' Replaces the context, so later calls read and write through the new container.
    ''' </summary>
    Public Sub Init(DBContainer As P2ADataModelContainer)
        DB = DBContainer
    End Sub

    ''' <summary>
    ''' Returns the first airport whose ICAO_Code equals name exactly, or Nothing when none does;
    ''' each call queries the database, which is why the readers call it only when the airport code
    ''' changes.
    ''' </summary>
    Private Function search_airport(name As String) As Airport
        Return (From c In Me.DB.Airports
                Where c.ICAO_Code = name
                Select c).FirstOrDefault()
    End Function

    ''' <summary>
    ''' An empty or null AptCode rebuilds the whole Gate table from the file; any other value
    ''' replaces only that airport's gates through the context. Exceptions are rethrown unchanged.
    ''' </summary>
    Public Sub UpdateGatesDB(FilePath As String, AptCode As String)

        Try

            ' The bulk insert connects with this string from FlightData.DB_Base rather than
            ' through DB, so it writes to whatever database that context points at.
            Dim Constr As String = FlightData.DB_Base.Database.Connection.ConnectionString


            Dim GatesList As List(Of Gate)
            Dim GatesListOrig As List(Of Gate)

            If String.IsNullOrEmpty(AptCode) Then
                ' The file is parsed completely before the table is touched, so a parse exception
                ' leaves Gate as it was; a missing file gives an empty list, and the table is then
                ' truncated and left empty.
                GatesList = ReadGatesList(FilePath)

                Dim IsOpen As Boolean = False

                ' The connection is opened only if it is closed, and IsOpen records this, so the
                ' Finally closes only a connection this method opened and leaves a caller's open
                ' connection alone.
                If Not DB.Database.Connection.State = ConnectionState.Open Then
                    DB.Database.Connection.Open()
                    IsOpen = True
                End If

                Try
                ' TRUNCATE clears the gates of every airport, not just those in the file.
                Dim RowsAffected As Integer = DB.Database.ExecuteSqlCommand("TRUNCATE TABLE Gate")

                ' Rows go over a separate SqlBulkCopy connection built from Constr, outside the EF
                ' context.
                Me.BulkInsertWithAutoIncrementId(Constr, "Gate", GatesList)

                Finally
                If IsOpen Then
                    DB.Database.Connection.Close()
                End If
                End Try


            Else
                ' Gates from this reader carry the Airport object rather than only Airport_Id,
                ' which suits adding them to the context.
                GatesList = ReadGatesList(AptCode, FilePath)

                ' The list is materialized so the old gates are loaded and tracked before they are
                ' marked for removal.
                GatesListOrig = (From s In DB.Gates
                                 Where s.Airport.ICAO_Code = AptCode
                                 Select s).ToList()

                ' RemoveRange only marks the gates deleted; nothing reaches the database until the
                ' SaveChanges below, which applies the deletions and insertions together.
                Dim Igatelines = DB.Gates.RemoveRange(GatesListOrig)

                For Each l As Gate In GatesList
                    DB.Gates.Add(l)
                Next

                Dim c As Integer = DB.SaveChanges()

            End If

        Catch ex As Exception
            Dim msg As String = ex.ToString
            ' Throw without an argument rethrows the same exception with its original stack trace.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Property selection: writable properties of a public type without XmlIgnore are kept. Types
    ''' from the System namespace map to a column of the same name. Other non-generic types not
    ''' declared As Object map to Name + "Id" when the database table has that column, filled with
    ''' the referenced object's Id.
    ''' </summary>
    Public Sub BulkInsertWithAutoIncrementId(Of T)(connection As String,tableName As String, list As IList(Of T))
        Try
            Using bulkCopy = New Data.SqlClient.SqlBulkCopy(connection)
                ' BatchSize equals the list size, so all rows go in one batch; an empty list gives
                ' 0, which SqlBulkCopy also treats as a single batch.
                bulkCopy.BatchSize = list.Count
                bulkCopy.DestinationTableName = tableName

                Dim table = New DataTable()

                ' Properties come from T through TypeDescriptor, not from each element's runtime
                ' type, and their order sets the column order and the order of MyPropDesc.
                Dim propDescriptors As System.ComponentModel.PropertyDescriptorCollection = ComponentModel.TypeDescriptor.GetProperties(GetType(T))
                Dim MyPropDesc As New List(Of System.ComponentModel.PropertyDescriptor)
                Dim sqlBulkCopyColumnMappings As New List(Of System.ComponentModel.PropertyDescriptor)

                For Each propDesc As System.ComponentModel.PropertyDescriptor In propDescriptors
                    ' Use Reflection to retrieve the Xml Serialization instruction.
                    Dim propAttrs = From att In propDesc.Attributes.Cast(Of System.Attribute)() Where att.GetType() = GetType(System.Xml.Serialization.XmlIgnoreAttribute) Select att
                    Dim propAttr As System.Attribute = propAttrs.FirstOrDefault                                            ' There will be maximum 1 XmlIgnore Attribute.

                    ' Read-only properties are left out whatever their type.
                    If propDesc.IsReadOnly = False Then ' Exclude Fields Marked as ReadOnly
                        If propDesc.PropertyType.IsPublic AndAlso propAttr Is Nothing Then ' No XmlIgnore; XmlSerializer can see it.

                            ' Nullable(Of T) is declared in System, so nullable value types take
                            ' this branch too, as does String; a property named Chars is skipped.
                            If propDesc.PropertyType.Namespace.Equals("System") AndAlso      ' Because of discrepancies in the Schema Definition of DataTable.
                                   propDesc.Name <> "Chars" Then
                                bulkCopy.ColumnMappings.Add(propDesc.Name, propDesc.Name)
                                Dim colType As Type
                                ' DataColumn cannot be typed as Nullable(Of T), so the column
                                ' takes the underlying type, e.g. Single for Nullable(Of Single).
                                If IsNullableType(propDesc.PropertyType) Then
                                    colType = Nullable.GetUnderlyingType(propDesc.PropertyType)
                                Else
                                    colType = propDesc.PropertyType
                                End If

                                ' Columns are added in the same order as MyPropDesc, so values(i)
                                ' below lands in column i.
                                Dim colDes As System.Data.DataColumn = table.Columns.Add(propDesc.Name, colType)

                                ' If it is basic Type, we will dinamically add the column to the table.

                                MyPropDesc.Add(propDesc)
                            Else    ' If it is a Derived Type
                                ' Generic types, such as collections of related entities, and
                                ' properties declared As Object get no column.
                                If Not propDesc.PropertyType.IsGenericType Then
                                    If Not propDesc.PropertyType.Name = "Object" Then  ' Does not serialize the properties of a Class Type defined as Prop As Object.

                                        ' The key column name is the property name plus "Id" with
                                        ' no separator, so a property Airport would look for a
                                        ' column AirportId.
                                        Dim propDescName As String = propDesc.Name + "Id"

                                        ' Avoid to Map a Virtual Columns.
                                        Dim q = FlightData.DB_Base.Database.SqlQuery(Of String)("SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @p0 AND COLUMN_NAME = @p1",
                                                                                              New Data.SqlClient.SqlParameter("p0", tableName),
                                                                                              New Data.SqlClient.SqlParameter("p1", propDescName))

                                        ' The INFORMATION_SCHEMA query runs through
                                        ' FlightData.DB_Base and matches tableName and the Id
                                        ' name; a property without such a column in the database
                                        ' adds nothing.
                                        If q.Count > 0 Then
                                            ' The Column is a Real Column within the DB Table
                                            If Not table.Columns.Contains(propDesc.Name + "Id") Then ' Avoid two times the same ForeignId mapping.

                                                ' The Contains check keeps a second property that
                                                ' yields the same Id name from being mapped twice.
                                                Dim icm As Data.SqlClient.SqlBulkCopyColumnMapping = bulkCopy.ColumnMappings.Add(propDesc.Name + "Id", propDesc.Name + "Id")
                                                ' The key column is typed Int32 whatever the
                                                ' referenced object's Id type is.
                                                Dim colDes As System.Data.DataColumn = table.Columns.Add(propDesc.Name + "Id", GetType(Int32)) ' Add Column to DataTable
                                                MyPropDesc.Add(propDesc)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If ' ReadOnly.
                Next

                ' One slot per kept property, refilled for every element; slot i belongs to
                ' MyPropDesc(i) and column i.
                Dim values As Object() = New Object(MyPropDesc.Count - 1) {}
                For Each Element As T In list
                    For i As Integer = 0 To values.Length - 1

                        ' Get the property value and assign to values[i]
                        ' We wil use the information about the Object Property previously stored in [ MyPropDesc() ].

                        If MyPropDesc(i).PropertyType.Namespace.Equals("System") Then
                            values(i) = MyPropDesc(i).GetValue(Element) ' Because of discrepancies in the Schema Definition of DataTable.
                        Else
                            ' Id-mapped properties hold an object whose Id is read late-bound, so
                            ' its runtime type must expose Id; a Nothing reference becomes DBNull,
                            ' writing NULL into the key column.
                            Dim propertyValue = MyPropDesc(i).GetValue(Element)

                            If propertyValue IsNot Nothing Then
                                values(i) = propertyValue.Id
                            Else
                                values(i) = DBNull.Value
                            End If

                        End If
                    Next
                    ' A value that does not fit its column type throws here, before anything is
                    ' sent to the server.
                    Dim drow As Data.DataRow = table.Rows.Add(values)
                Next

                ' The whole table is sent in one WriteToServer call, with columns matched to the
                ' destination by name through ColumnMappings.
                bulkCopy.WriteToServer(table)

            End Using
        Catch ex As Exception
            Dim msg As String = ex.ToString
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' True only for a constructed Nullable(Of T); other generic types such as List(Of T), and all
    ''' non-generic types, give False.
    ''' </summary>
    Private Function IsNullableType(ByVal theType As Type) As Boolean
        If theType.IsGenericType Then
            Return theType.GetGenericTypeDefinition() Is GetType(Nullable(Of ))
        End If

        Return False
    End Function

    ''' <summary>
    ''' Field layout per row: 0 airport code; 1 and 2 joined as the gate name; 3 and 4 position; 7
    ''' gate type; 8 onward airline codes. Fields 5 and 6 are not read, and rows whose airport is
    ''' not in the database are skipped.
    ''' </summary>
    Private Function ReadGatesList(FilePath As String) As List(Of Gate)

        Dim FinalGatesList As New List(Of Gate)

        Dim FILE_NAME As String = FilePath
        If IO.File.Exists(FILE_NAME) Then

            ' The file is read once in full only to count lines for progress, then read again by
            ' the parser.
            Dim rowCount As Integer = IO.File.ReadAllLines(FILE_NAME).Count
            ' / yields a Double that is rounded to Integer, e.g. 1000 lines give 10 and 250 lines
            ' give 2 (2.5 rounds to even); 50 lines or fewer give 0, and then no progress event is
            ' raised.
            Dim PercentBlock As Integer = rowCount / 100

            ' TextFieldParser splits on commas and honours quoted fields, unlike the String.Split
            ' used by the single-airport reader.
            Using TextFieldParser As Microsoft.VisualBasic.FileIO.TextFieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(FILE_NAME)
            TextFieldParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            TextFieldParser.Delimiters = New String() {","}

            Dim CurrentAptIcao As String = ""
            Dim CurrentApt As Airport = Nothing

            While Not TextFieldParser.EndOfData
                Dim Elements() As String = TextFieldParser.ReadFields()


                ' The airport is looked up only when the code differs from the previous row, so a
                ' file grouped by airport costs one query per group; the first row triggers a
                ' lookup unless its code is empty.
                If Not CurrentAptIcao = Elements(0) Then
                    CurrentAptIcao = Elements(0)
                    CurrentApt = search_airport(Elements(0))
                End If

                ' With PercentBlock 10, events fire at line numbers 10, 20 and so on and report
                ' the line number divided by 10, counting up toward 100.
                If PercentBlock > 0 AndAlso TextFieldParser.LineNumber Mod PercentBlock = 0 Then
                    RaiseEvent GatePercentDoneChanged(TextFieldParser.LineNumber / PercentBlock)
                End If

                If Not CurrentApt Is Nothing Then

                    ' Only Airport_Id is set, which the bulk insert writes as a plain column;
                    ' Integer.Parse throws on a missing or non-numeric field 7 and aborts the
                    ' whole read.
                    Dim newGate As New Gate With {
                        .Airport_Id = CurrentApt.Id,
                        .GateName = Elements(1) & Elements(2),
                        .Type = Integer.Parse(Elements(7))}

                    Dim posx As Double
                    Dim posy As Double

                    ' Coordinates are parsed with the current culture, and a failed parse leaves 0
                    ' instead of raising an error; both values are then narrowed to Single.
                    Double.TryParse(Elements(3), posx)
                    Double.TryParse(Elements(4), posy)


                    newGate.Position = New GeoPoint(CSng(posx), CSng(posy))


                    ' Codes not found in modP2ADataGlobal.Airlines are dropped; StoreAirlineCodes
                    ' runs whenever code fields exist, even if none matched.
                    If Elements.Count > 8 Then
                        For i = 8 To Elements.Count - 1

                            Dim Airline As Airline
                            Airline = modP2ADataGlobal.Airlines.ToList.Find(Function(a) a.ICAO_Code = Elements(i))

                            If Airline IsNot Nothing Then
                                newGate.AssignedAirlines.Add(Airline)
                            End If

                        Next

                        newGate.StoreAirlineCodes()
                    End If

                    FinalGatesList.Add(newGate)

                End If

            End While
            End Using

        End If

        ' The list is empty when the file is missing or when no row names an airport found in the
        ' database.
        Return FinalGatesList

    End Function

    ''' <summary>
    ''' Raised by both gate readers with a rounded percentage.
    ''' </summary>
    Public Event GatePercentDoneChanged(PercentDone As Integer)
    ''' <summary>
    ''' Same field layout as the whole-file reader, but for one airport and with the Airport object
    ''' set; progress is bracketed by 0 and 100, including the early return for an unknown code.
    ''' </summary>
    Private Function ReadGatesList(AptCode As String, FilePath As String) As List(Of Gate)

        Dim FinalGatesList As New List(Of Gate)

        RaiseEvent GatePercentDoneChanged(0)

        Dim currentApt As Airport = search_airport(AptCode)

        If currentApt Is Nothing Then
            RaiseEvent GatePercentDoneChanged(100)
            Return FinalGatesList
        End If

        Dim FILE_NAME As String = FilePath

        If IO.File.Exists(FILE_NAME) Then
            ' StartsWith matches the raw line as a prefix, so lines of any airport whose code
            ' begins with AptCode are taken too.
            Dim NewTaxilinesList = (From c In IO.File.ReadAllLines(FILE_NAME)
                                    Where c.StartsWith(AptCode)
                                    Select c).ToList()

            Dim count As Integer = NewTaxilinesList.Count

            Dim PercentBlock As Integer = count / 10

            Dim LineCounter As Integer = 0

            For Each line As String In NewTaxilinesList
                LineCounter += 1

                If PercentBlock > 0 AndAlso LineCounter Mod PercentBlock = 0 Then
                    RaiseEvent GatePercentDoneChanged((LineCounter / count) * 100)
                End If

                ' Plain Split ignores quoting, so a comma inside a quoted field shifts every later
                ' field.
                Dim Elements() As String = line.Split(",")

                ' Integer.Parse throws on a short or malformed line and ends the read without
                ' returning a list.
                Dim newGate As New Gate With {
                    .Airport = currentApt,
                    .GateName = Elements(1) & Elements(2),
                    .Type = Integer.Parse(Elements(7))}

                Dim posx As Double
                Dim posy As Double

                Double.TryParse(Elements(3), posx)
                Double.TryParse(Elements(4), posy)


                newGate.Position = New GeoPoint(CSng(posx), CSng(posy))


                If Elements.Count > 8 Then
                    For i = 8 To Elements.Count - 1

                        Dim Airline As Airline
                        Airline = modP2ADataGlobal.Airlines.ToList.Find(Function(a) a.ICAO_Code = Elements(i))

                        If Airline IsNot Nothing Then
                            newGate.AssignedAirlines.Add(Airline)
                        End If

                    Next

                    newGate.StoreAirlineCodes()

                End If


                FinalGatesList.Add(newGate)
            Next


        End If


        ' Also reached when the file does not exist, leaving the list empty.
        RaiseEvent GatePercentDoneChanged(100)

        Return FinalGatesList

    End Function

    ''' <summary>
    ''' An empty code rebuilds all three taxi tables from the whole file by bulk insert; a code
    ''' removes and rebuilds that airport's Taxi-type paths through the context.
    ''' </summary>
    Public Sub UpdateTaxiwaysDB(FilePath As String, AptCode As String)

        Try

            Dim Constr As String = FlightData.DB_Base.Database.Connection.ConnectionString

            Dim NewTaxiwayList As New List(Of TaxiPath)
            Dim NewTaxiPointList As New List(Of TaxiPoint)
            Dim TaxiPathTaxiPointList As New List(Of TaxiPathTaxiPoint)

            If String.IsNullOrEmpty(AptCode) Then

                ' PopulateTaxi either returns True or throws, so the tables are truncated only
                ' after the whole file has parsed.
                If PopulateTaxi(FilePath, NewTaxiwayList, NewTaxiPointList, TaxiPathTaxiPointList) Then

                    Dim IsOpen As Boolean = False

                    If Not DB.Database.Connection.State = ConnectionState.Open Then
                        DB.Database.Connection.Open()
                        IsOpen = True
                    End If

                    Try
                    ' All three tables are emptied before any insert; the link rows written
                    ' afterwards refer to paths and points by the counter Ids assigned in
                    ' PopulateTaxi.
                    DB.Database.ExecuteSqlCommand("TRUNCATE TABLE TaxiPoint")
                    DB.Database.ExecuteSqlCommand("TRUNCATE TABLE TaxiPath")
                    DB.Database.ExecuteSqlCommand("TRUNCATE TABLE dbo.TaxiPathTaxiPoint")


                    ' Paths go first, then points, then the link rows that join them.
                    BulkInsertWithAutoIncrementId(Constr, "TaxiPath", NewTaxiwayList)
                    BulkInsertWithAutoIncrementId(Constr, "TaxiPoint", NewTaxiPointList)
                    BulkInsertWithAutoIncrementId(Constr, "TaxiPathTaxiPoint", TaxiPathTaxiPointList)

                    Finally
                    If IsOpen Then
                        DB.Database.Connection.Close()
                    End If
                    End Try

                End If

            Else

                ' Only paths of type Taxi are selected, so the airport's other path types stay;
                ' Include loads each path's Gates along with it.
                Dim taxiWaysIds = From s In DB.TaxiPaths.Include("Gates")
                                  Where s.Airport.ICAO_Code = AptCode AndAlso s.Type = CInt(TaxiPathType.Taxi)
                                  Select s

                ' The paths are only marked deleted; the SaveChanges inside UpdateTaxiwaysDB_OLD
                ' commits this removal together with the new paths.
                Dim iTaxiWaysIds = DB.TaxiPaths.RemoveRange(taxiWaysIds)

                Dim c As Integer = UpdateTaxiwaysDB_OLD(AptCode, FilePath)

            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Line layout: field 1 is the name, followed by groups of four fields from index 2: width, two
    ''' coordinates and point type. Each path runs from one group's point to the next group's point
    ''' with the first group's width, so k groups give k-1 paths.
    ''' </summary>
    Private Function UpdateTaxiwaysDB_OLD(AptCode As String, FilePath As String) As Integer

        Dim NewTaxiwayList As New List(Of TaxiPath)
        Dim TaxiPointList As New List(Of TaxiPoint)

        ' For an unknown code nothing is parsed, but SaveChanges below still runs and commits
        ' pending changes such as the caller's removals.
        Dim currentApt As Airport = search_airport(AptCode)
        If currentApt IsNot Nothing Then
            Dim FILE_NAME As String = FilePath

            If IO.File.Exists(FILE_NAME) Then
                Dim NewTaxilinesList = (From c In IO.File.ReadAllLines(FILE_NAME)
                                        Where c.StartsWith(AptCode)
                                        Select c).ToList()

                For Each line As String In NewTaxilinesList


                    Dim Elements() As String = line.Split(",")
                    Dim TaxiName As String = Elements(1)
                    Dim TaxiTo As String = Elements(2)
                    Dim Lelements As Integer = 2
                    Dim newTxPath As TaxiPath = Nothing

                    ' The condition keeps index Lelements + 7 in range: with 14 fields (0 to 13)
                    ' Lelements takes 2 and 6, giving two paths, and stops at 10; an empty width
                    ' field ends the line early.
                    Do While (Lelements < Elements.Count - 7)
                        If String.IsNullOrEmpty(Elements(Lelements)) Then
                            Exit Do
                        End If
                        ' Single.Parse throws on a non-numeric width or coordinate, unlike the
                        ' TryParse used for gate positions.
                        newTxPath = New TaxiPath With {
                            .Airport = currentApt,
                            .Name = TaxiName,
                            .Width = Single.Parse(Elements(Lelements)),
                            .Type = TaxiPathType.Taxi}


                        Dim newTxPoint As New TaxiPoint With {
                            .Airport = currentApt,
                            .Position = New GeoPoint(Single.Parse(Elements(Lelements + 1)), Single.Parse(Elements(Lelements + 2))),
                            .Name = TaxiName,
                            .Type = Integer.Parse(Elements(Lelements + 3))}

                        ' Matching searches only points created earlier in this call, across all
                        ' lines for the airport, so a node shared by several segments becomes one
                        ' entity; points already in the database are not searched.
                        Dim txPoint As TaxiPoint = (From t In TaxiPointList
                                                   Where t.Position.Matches(newTxPoint.Position)).FirstOrDefault

                        If txPoint IsNot Nothing Then
                            newTxPoint = txPoint
                        Else
                            TaxiPointList.Add(newTxPoint)
                            DB.TaxiPoints.Add(newTxPoint)
                        End If

                        Dim newTxPoint2 As New TaxiPoint With {
                            .Airport = currentApt,
                            .Position = New GeoPoint(Single.Parse(Elements(Lelements + 5)), Single.Parse(Elements(Lelements + 6))),
                            .Name = TaxiName,
                            .Type = Integer.Parse(Elements(Lelements + 7))}

                        Dim txPoint2 As TaxiPoint = (From t In TaxiPointList
                                                    Where t.Position.Matches(newTxPoint2.Position)).FirstOrDefault

                        If txPoint2 IsNot Nothing Then
                            newTxPoint2 = txPoint2
                        Else
                            DB.TaxiPoints.Add(newTxPoint2)
                            TaxiPointList.Add(newTxPoint2)

                        End If

                        ' When both ends matched the same point, the Contains checks keep the path
                        ' from listing it twice.
                        If Not newTxPath.TaxiPoints.Contains(newTxPoint) Then
                            newTxPath.TaxiPoints.Add(newTxPoint)
                        End If

                        If Not newTxPath.TaxiPoints.Contains(newTxPoint2) Then
                            newTxPath.TaxiPoints.Add(newTxPoint2)
                        End If

                        ' Both sides of the path–point relation are filled, so the context sees
                        ' the link from either end.
                        newTxPoint.TaxiPaths.Add(newTxPath)
                        newTxPoint2.TaxiPaths.Add(newTxPath)


                        Dim xxx As TaxiPath
                        ' Each segment becomes its own path, even when consecutive segments share
                        ' the line's name.
                        xxx = DB.TaxiPaths.Add(newTxPath)

                        ' Stepping by 4 makes this segment's second end the next segment's first
                        ' end, so segments chain along the line.
                        Lelements = Lelements + 4

                    Loop

                Next

            End If

        End If

        ' Returns the number of state entries SaveChanges wrote.
        UpdateTaxiwaysDB_OLD = DB.SaveChanges()

    End Function

    ''' <summary>
    ''' Parses every airport in the file. Any exception is passed on, and then the caller's lists
    ''' are left untouched.
    ''' </summary>
    Private Function PopulateTaxi(FilePath As String, ByRef NewTaxiwayList As List(Of TaxiPath), ByRef NewTaxiPointList As List(Of TaxiPoint), TaxiPathTaxiPointList As List(Of TaxiPathTaxiPoint)) As Boolean
        ' Ids for paths and points come from 1-based counters that run across the whole file, not
        ' per airport. NewTaxiwayList and NewTaxiPointList are ByRef and replaced, while
        ' TaxiPathTaxiPointList is ByVal and appended to, so entries already in it are kept.
        Try
            Dim NewTaxiwayList2get As New List(Of TaxiPath)
            Dim NewTaxiPointList2get As New List(Of TaxiPoint)
            Dim NewTaxiPathTaxiPointList2get As New List(Of TaxiPathTaxiPoint)


            Dim FILE_NAME As String = FilePath
            If IO.File.Exists(FILE_NAME) Then

                ' Progress uses the same hundredth-of-the-file scheme and rounding as the
                ' whole-file gate reader.
                Dim rowCount As Integer = IO.File.ReadAllLines(FILE_NAME).Count
                Dim PercentBlock As Integer = rowCount / 100

                Using TextFieldParser As Microsoft.VisualBasic.FileIO.TextFieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(FILE_NAME)
                TextFieldParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                TextFieldParser.Delimiters = New String() {","}

                Dim CurrentAptIcao As String = ""
                Dim CurrentApt As Airport = Nothing

                Dim TaxiPointCounter As Integer = 0
                Dim TaxiPathCounter As Integer = 0

                While Not TextFieldParser.EndOfData

                    Dim Elements() As String = TextFieldParser.ReadFields()

                    If Not CurrentAptIcao = Elements(0) Then
                        CurrentAptIcao = Elements(0)
                        CurrentApt = search_airport(Elements(0))
                    End If

                    If PercentBlock > 0 AndAlso TextFieldParser.LineNumber Mod PercentBlock = 0 Then
                        RaiseEvent TaxiPercentDoneChanged(TextFieldParser.LineNumber / PercentBlock)
                    End If

                    ' Rows of airports not found in the database are skipped without advancing
                    ' either counter.
                    If Not CurrentApt Is Nothing Then

                        Dim TaxiName As String = Elements(1)
                        Dim TaxiTo As String = Elements(2)
                        Dim Lelements As Integer = 2
                        Dim newTxPath As TaxiPath = Nothing

                        ' The groups and loop bounds match UpdateTaxiwaysDB_OLD: each path spans
                        ' two consecutive four-field groups starting at index 2.
                        Do While (Lelements < Elements.Count - 7)
                            If String.IsNullOrEmpty(Elements(Lelements)) Then
                                Exit Do
                            End If

                            TaxiPathCounter += 1

                            ' The Id comes from the counter, and Airport_Id rather than the
                            ' Airport object is set, so the bulk insert can write both as columns.
                            newTxPath = New TaxiPath With {.Id = TaxiPathCounter}
                            newTxPath.Airport_Id = CurrentApt.Id
                            newTxPath.Name = TaxiName
                            newTxPath.Width = Single.Parse(Elements(Lelements))
                            newTxPath.Type = TaxiPathType.Taxi
                            NewTaxiwayList2get.Add(newTxPath)

                            ' A malformed coordinate makes Single.Parse throw, which ends parsing
                            ' before the caller's lists are assigned.
                            Dim txPoint0Position As New GeoPoint(Single.Parse(Elements(Lelements + 1)), Single.Parse(Elements(Lelements + 2)))
                            Dim newTxPoint As TaxiPoint
                            ' Points are matched against the points made in this parse for the same
                            ' airport, and new points are also added to the airport's TaxiPoints
                            ' collection. A node shared within one airport yields one point.
                            Dim txPoint As TaxiPoint = (From t In NewTaxiPointList2get
                                                        Where t.Airport_Id = CurrentApt.Id AndAlso t.Position.Matches(txPoint0Position)).FirstOrDefault

                            If txPoint IsNot Nothing Then
                                newTxPoint = txPoint
                            Else
                                TaxiPointCounter += 1
                                newTxPoint = New TaxiPoint With {
                                    .Id = TaxiPointCounter,
                                    .Airport_Id = CurrentApt.Id,
                                    .Position = txPoint0Position,
                                    .Name = TaxiName,
                                    .Type = Integer.Parse(Elements(Lelements + 3))
                                }


                                NewTaxiPointList2get.Add(newTxPoint)
                                CurrentApt.TaxiPoints.Add(newTxPoint)

                            End If

                            ' Each path is linked to both its end points, new or shared.
                            Dim atxpointItem As New TaxiPathTaxiPoint
                            ' TaxiPathCounter equals newTxPath.Id at this point, so the link row
                            ' refers to the path just created.
                            atxpointItem.TaxiPaths_Id = TaxiPathCounter
                            atxpointItem.TaxiPoints_Id = newTxPoint.Id
                            NewTaxiPathTaxiPointList2get.Add(atxpointItem)

                            ' The second end is the next group's point, read from fields Lelements
                            ' + 5 to + 7.
                            Dim txPoint2Position As New GeoPoint(Single.Parse(Elements(Lelements + 5)), Single.Parse(Elements(Lelements + 6)))

                            Dim newTxPoint2 As TaxiPoint
                            Dim txPoint2 As TaxiPoint = (From t In NewTaxiPointList2get Where t.Airport_Id = CurrentApt.Id AndAlso t.Position.Matches(txPoint2Position)).FirstOrDefault

                            If txPoint2 IsNot Nothing Then
                                newTxPoint2 = txPoint2
                            Else
                                TaxiPointCounter += 1
                                newTxPoint2 = New TaxiPoint With {
                                    .Id = TaxiPointCounter,
                                    .Airport_Id = CurrentApt.Id,
                                    .Position = txPoint2Position,
                                    .Name = TaxiName,
                                    .Type = Integer.Parse(Elements(Lelements + 7))
                                }
                                NewTaxiPointList2get.Add(newTxPoint2)
                                CurrentApt.TaxiPoints.Add(newTxPoint2)


                            End If

                            ' A zero-length segment has one point, which is linked once.
                            If newTxPoint2 IsNot newTxPoint Then
                                atxpointItem = New TaxiPathTaxiPoint
                                atxpointItem.TaxiPaths_Id = TaxiPathCounter
                                atxpointItem.TaxiPoints_Id = newTxPoint2.Id
                                NewTaxiPathTaxiPointList2get.Add(atxpointItem)
                            End If

                            Lelements = Lelements + 4

                        Loop

                    End If

                End While
                End Using

            End If


            ' The lists are handed over only after the whole file has parsed.
            NewTaxiwayList = NewTaxiwayList2get
            NewTaxiPointList = NewTaxiPointList2get
            TaxiPathTaxiPointList.AddRange(NewTaxiPathTaxiPointList2get)

            ' True is the only return value; failures surface as exceptions, never as False.
            Return True

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Raised by PopulateTaxi with the parser's line number divided by PercentBlock, rounded to
    ''' Integer.
    ''' </summary>
    Public Event TaxiPercentDoneChanged(PercentDone As Integer)

End Class

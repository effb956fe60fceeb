' Imports airports from the Airports.xml file in gFileDir on a BackgroundWorker thread and writes
' only those not already in the database. The file is read element by element. Each Airport whose
' ICAO attribute matches no existing Airport_Ident is built by ScrapeAirportFromAIP, and its
' runways and ILS records are gathered into separate lists. New Ids come from counters that start
' one past the highest existing Id in each table. Nothing is written until the whole file has been
' read; then airports, runways and ILS are bulk-inserted in that order.
Imports System.Xml
Imports System.Data.Entity

Partial Public Class frmTaxiwayGateMnt
    Inherits Form


    Friend gConn As P2ADataModelContainer
    Private gFileDir As String
    ''' <summary>
    ''' Holds the count of new airports and is set just before each 999 progress report.
    ''' </summary>
    Private recCntr As Integer

    Private Sub ImportGMDFile(ByVal worker As ComponentModel.BackgroundWorker)
        Dim lTPath As New List(Of TaxiPath)
        Dim lTPoint As New List(Of TaxiPoint)
        Dim lTPoints As New List(Of TaxiPathTaxiPoint)
        Dim currAptList As List(Of Airport) = mBaseDb.Airports.OrderBy(Function(s) s.Id).ToList
        Dim filterAptList As New List(Of Airport)
        Dim conString As String = gFileDir & "\Airports.xml"
        Dim AptRWList As New List(Of Runway)
        Dim filterAptILSList As New List(Of ILS)

        Dim reader As XmlReader = Nothing
        Dim currAptIDPtr, currRWIDPtr, currILSIDPtr, apticount As Integer
        Dim connection_string As String = ""

        Try
            ' With existing airport Ids ending at 40, the first new airport gets 41.
            currAptIDPtr = If(currAptList.Count = 0, 0, currAptList.Last.Id) + filterAptList.Count + 1

            If reader Is Nothing Then
                reader = XmlReader.Create(gFileDir & "\Airports.xml")
                reader.ReadToDescendant("Airport")
                ' Captured here so the bulk inserts after the loop reuse the same connection
                ' string.
                connection_string = mBaseDb.Database.Connection.ConnectionString
                recCntr = 0
                worker.ReportProgress(0)
                ' If the first ReadToDescendant did not leave the reader on an Airport element, it
                ' searches again.
                If reader.Name <> "Airport" Then reader.ReadToDescendant("Airport")
                'Get the next Db sequence id
                Dim rwList As List(Of Runway) = (From rn In mBaseDb.Runways Order By rn.Id Select rn).ToList()
                currRWIDPtr = If(rwList.Count = 0, 0, rwList.Last.Id) + 1
                rwList.Clear()
                Dim ilsList As List(Of ILS) = (From l In mBaseDb.ILSs Order By l.Id Select l).ToList()
                currILSIDPtr = If(ilsList.Count = 0, 0, ilsList.Last.Id) + 1
                ilsList.Clear()
            End If
            Do While Not reader.EOF
                If reader.NodeType = XmlNodeType.Element Then
                    If reader.Name = "Airport" Then
                        ' XNode.ReadFrom consumes the whole element and leaves the reader on the
                        ' following node, so Continue Do must skip reader.Read() or that node
                        ' would be passed over.
                        Dim aptFindE As XElement = CType(XNode.ReadFrom(reader), XElement)
                        Dim filterAptICAO = aptFindE.Attribute("ICAO")
                        ' Existing airports are matched by ident and are neither updated nor
                        ' counted.
                        Dim aptData = (From s In currAptList Where s.Airport_Ident = filterAptICAO Select s).FirstOrDefault
                        If aptData Is Nothing Then
                            aptData = ScrapeAirportFromAIP(CStr(filterAptICAO), currAptIDPtr, currRWIDPtr, currILSIDPtr, aptFindE)
                            apticount += 1
                            filterAptList.Add(aptData)
                            If aptData.Runways.Count > 0 Then
                                AptRWList.AddRange(aptData.Runways)
                                For Each rw In aptData.Runways
                                    If rw.ILSs.Count > 0 Then
                                        filterAptILSList.AddRange(rw.ILSs)
                                    End If
                                Next
                            End If
                            recCntr = apticount
                            worker.ReportProgress(999)
                        End If
                        Continue Do
                    End If
                End If
                reader.Read()
            Loop
            worker.ReportProgress(99)
            'We have done the updates/Inserts / Transfer to actual table
            If filterAptList.Count > 0 Then
                BulkInsert(connection_string, "Airports", filterAptList)
                If AptRWList.Count > 0 Then BulkInsert(connection_string, "Runways", AptRWList)
                If filterAptILSList.Count > 0 Then BulkInsert(connection_string, "ILS", filterAptILSList)
            End If
            Exit Sub
        Catch ex As Exception
            Dim t As String = ex.ToString
            Trace.WriteLine(t)
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle))
        Finally
            ' Clears the in-progress flag and closes the file whether or not the import succeeded.
            gTaxiMntImportInProgress = False
            If reader IsNot Nothing Then reader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Keeps only characters for which Char.IsLetterOrDigit is true, so "RW-09 L" becomes "RW09L".
    ''' </summary>
    Private Function StripNonAlphaNumeric(ByVal str As String) As String
        Dim cleaned = str
        Dim chars() As Char = (From c As Char In cleaned Where Char.IsLetterOrDigit(c) = True).ToArray()
        Dim newStr As String = New String(chars)
        Return newStr
    End Function


End Class

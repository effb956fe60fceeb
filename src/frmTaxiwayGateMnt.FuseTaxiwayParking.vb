' Reads one airport's TaxiwayParking section from a scenery XML file, sorts its entries into
' taxiway, gate and parking groups by matching them against name records, and appends a type
' attribute to matching lines. FuseTaxiwayParking drives this: ReadAirportLines supplies the raw
' lines, and ImportXMLData and SplitNameLines turn them into segment arrays.
' ConvertSplitToTaxiPoint and SeperateRunwayTaxiway turn lines into TaxiPoint objects or
' quote-split value lists. The import worker's completion handler closes the form through the
' abort path, leaving the airport code and a reopen flag in shared globals.
Imports System.IO

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

#Region "Import/Export XML"

    ''' <summary>
    ''' Keeps only lines beginning with "&lt;" and cuts each at every "&gt;", dropping empty pieces,
    ''' so "&lt;A&gt;b&lt;/A&gt;" becomes {"&lt;A", "b&lt;/A"}; input order is kept.
    ''' </summary>
    Private Shared Function ImportXMLData(pSplitLines As List(Of String)) As List(Of String())

        Dim xmlLines = (From l In pSplitLines
                        Let a = l.Split({">"}, StringSplitOptions.RemoveEmptyEntries)
                        Where l.StartsWith("<")
                        Select a).ToList

        Return xmlLines.ToList

    End Function 'ImportXMLData

    ''' <summary>
    ''' Returns the lines after the first "&lt;TaxiwayParking" line that contains the airport code
    ''' in double quotes, up to but not including the next "&lt;TaxiwayParking" line; the matching
    ''' header line itself is left out. A missing file or no match gives an empty list.
    ''' </summary>
    Private Function ReadAirportLines(pFilePath As String, pAirportCode As String) As List(Of String)

        Dim airportLines As New List(Of String)

        If IO.File.Exists(pFilePath) Then
            Try
                Dim reader As New StreamReader(pFilePath)

                Dim wasRead As Boolean = False
                ' wasRead ends the scan after the first matching section, so later sections with
                ' the same code are ignored.
                Do While Not reader.EndOfStream AndAlso Not wasRead
                    Dim line As String = reader.ReadLine
                    If line.StartsWith("<TaxiwayParking") Then
                        If line.Contains("""" & pAirportCode & """") Then
                            line = reader.ReadLine
                            wasRead = True

                            'because there are sometimes multiple airports
                            Do While Not reader.EndOfStream AndAlso Not line.StartsWith("<TaxiwayParking")
                                airportLines.Add(line)
                                line = reader.ReadLine
                            Loop
                        End If
                    End If
                Loop
            Catch ex As Exception
                ' Errors are only traced, so the caller gets whatever lines were collected before
                ' the failure.
                Trace.WriteLine("ReadAndSplitFile:" & ex.ToString)
            End Try
        End If

        Return airportLines
    End Function

    ''' <summary>
    ''' Tells the user nothing was stored and returns Retry as the dialog result. Before closing, it
    ''' records the current airport code in gTaxiMntAptCode, or an empty code when no airport is
    ''' loaded, and sets gTaxiMntReopen.
    ''' </summary>
    Private Sub TimerImportWasCanceled()
        Dim showMsg = MsgBox("Import of FS-Addon-XML was aborted. (Time out). No data was stored to database. Changes, if there were any in prior, kept unsaved.", MsgBoxStyle.OkOnly + MsgBoxStyle.MsgBoxSetForeground + CType(&H40000, MsgBoxStyle))

        Me.DialogResult = Windows.Forms.DialogResult.Retry

        If Not CurAirport Is Nothing Then
            gTaxiMntAptCode = CurAirport.ICAO_Code
        Else
            gTaxiMntAptCode = ""
        End If

        gTaxiMntReopen = True

        Me.Close()
    End Sub

    ''' <summary>
    ''' RunWorkerCompleted fires whether the work finished, failed or was cancelled, so every
    ''' completion clears the in-progress flag and then takes the abort path that closes this form.
    ''' </summary>
    Private Sub bkgwkrReadAllGates_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bkgwkrReadAllGates.RunWorkerCompleted

        gTaxiMntImportInProgress = False

        TimerImportWasCanceled()

    End Sub

    Private Sub tabsMain_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles tabsMain.SelectedIndexChanged
        Try
            If tabsMain.SelectedTab Is tabImportScenery Then
                ' Only entering the import tab with pending tracked changes prompts; Yes saves
                ' through mBaseDb and any other answer rolls the changes back.
                If mBaseDb.ChangeTracker.HasChanges() Then
                    SetCursor(Cursors.WaitCursor, Me)
                    If MsgBox("There are unsaved changes. Save them before importing scenery?", MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxSetForeground + CType(&H40000, MsgBoxStyle), "Taxiway and Gate Maintenance") = MsgBoxResult.Yes Then
                        mBaseDb.SaveChanges()
                    Else
                        FlightData.RollBackChanges(mBaseDb)
                    End If
                    SetCursor(Cursors.Default, Me)
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine("tabsMain_SelectedIndexChanged:" & ex.ToString)
        End Try
    End Sub

#End Region

#Region "Combining Parking and Gates with exact definition of Parking Type and Exact location"

    ''' <summary>
    ''' Returns the section lines with type attributes added, or an empty list when the file is
    ''' missing or the airport is not found. Elements are classified in pairs. A TaxiwayParking
    ''' element followed by a "&lt;Name&gt;" element is a taxiway when that element's second segment
    ''' is "id", and a gate otherwise. A TaxiwayParking element with no such follower is parking.
    ''' </summary>
    Private Function FuseTaxiwayParking(pFilePath As String, pAirportCode As String) As List(Of String)

        If Not System.IO.File.Exists(pFilePath) Then Return New List(Of String)

        ' The code is upper-cased, so it matches only an upper-case quoted value in the file.
        Dim allLines As List(Of String) = ReadAirportLines(pFilePath, pAirportCode.ToUpper)

        If allLines.Count = 0 Then Return New List(Of String)

        Dim splitLines As List(Of String()) = ImportXMLData(allLines)

        Dim parkingLines As New List(Of String())
        Dim gateLines As New List(Of String())
        Dim taxiwayLines As New List(Of String())

        Dim nameArrays As List(Of String()) = SplitNameLines(allLines)

        Dim parkingNames As New List(Of String())
        Dim taxiwayNames As New List(Of String())
        Dim gateNames As New List(Of String())

        ' Stops one short of the end because each step also reads the following element; with
        ' fewer than two elements nothing is classified. Whenever a line is added, the following
        ' element must have at least three segments.
        For i = 0 To splitLines.Count - 2
            If splitLines(i + 1)(0).Trim = "<Name>" Then
                If splitLines(i)(0).Trim = "<TaxiwayParking" Then
                    If splitLines(i + 1)(1).Trim.ToLower = "id" Then
                        taxiwayLines.Add(splitLines(i))
                        ' A record matches when its second value occurs inside the follower's
                        ' third segment. FirstOrDefault keeps only the first record of each tag,
                        ' so each element adds at most two records.
                        Dim arr = nameArrays.Where(Function(l) l IsNot Nothing AndAlso l.Count > 1 AndAlso l(0).Contains("<Taxiway_Name>") AndAlso
                                                                   splitLines(i + 1)(2).Contains(l(1))).FirstOrDefault

                        If arr IsNot Nothing Then
                            taxiwayNames.Add(arr)
                        End If

                        Dim arr2 = nameArrays.Where(Function(l) l IsNot Nothing AndAlso l.Count > 1 AndAlso l(0).Contains("<Taxiway_Start>") AndAlso
                                                                    splitLines(i + 1)(2).Contains(l(1))).FirstOrDefault
                        If arr2 IsNot Nothing Then
                            taxiwayNames.Add(arr2)
                        End If
                    Else
                        gateLines.Add(splitLines(i))

                        Dim arr = nameArrays.Where(Function(l) l IsNot Nothing AndAlso l.Count > 1 AndAlso l(0).Contains("<Parking_Name>") AndAlso
                                                                   splitLines(i + 1)(2).Contains(l(1))).FirstOrDefault

                        If arr IsNot Nothing Then
                            gateNames.Add(arr)
                        End If

                        Dim arr2 = nameArrays.Where(Function(l) l IsNot Nothing AndAlso l.Count > 1 AndAlso l(0).Contains("<Airport_Name>") AndAlso
                                                                    splitLines(i + 1)(2).Contains(l(1))).FirstOrDefault

                        If arr2 IsNot Nothing Then
                            gateNames.Add(arr2)
                        End If
                    End If
                End If
            ElseIf splitLines(i)(0).Trim = "<TaxiwayParking" Then
                parkingLines.Add(splitLines(i))

                Dim arr = nameArrays.Where(Function(l) l IsNot Nothing AndAlso l.Count > 1 AndAlso l(0).Contains("<Parking_Name>") AndAlso
                                                           splitLines(i + 1)(2).Contains(l(1))).FirstOrDefault

                If arr IsNot Nothing Then
                    parkingNames.Add(arr)
                End If

                Dim arr2 = nameArrays.Where(Function(l) l IsNot Nothing AndAlso l.Count > 1 AndAlso l(0).Contains("<Airport_Name>") AndAlso
                                                            splitLines(i + 1)(2).Contains(l(1))).FirstOrDefault

                If arr2 IsNot Nothing Then
                    parkingNames.Add(arr2)
                End If

            End If

        Next

        Dim parkingIds As New List(Of Integer)

        ' Distinct compares arrays by reference, so it only drops the same record added more than
        ' once, for example when several elements matched it; equal but separate arrays stay.
        parkingNames = parkingNames.Distinct.ToList

        ' Parking records give their id from the twentieth value, and the other groups from the
        ' third. Each of these must exist and convert with CInt, or the method throws.
        parkingIds.AddRange(parkingNames.Select(Function(l) CInt(l(19))).ToList)

        Dim taxiwayIds As New List(Of Integer)

        taxiwayNames = taxiwayNames.Distinct.ToList
        taxiwayIds.AddRange(taxiwayNames.Select(Function(l) CInt(l(2))).ToList)

        Dim gateIds As New List(Of Integer)

        gateNames = gateNames.Distinct.ToList
        gateIds.AddRange(gateNames.Select(Function(l) CInt(l(2))).ToList)

        For i As Integer = 0 To allLines.Count - 1
            Dim line As String = allLines(i)

            If line.StartsWith("<TaxiwayParking") Then

                ' The id is the fifth piece when the line is split on double quotes with empty
                ' pieces removed, and it too must convert with CInt.
                Dim lineId As String = line.Split(New String() {""""}, StringSplitOptions.RemoveEmptyEntries)(4)

                If taxiwayIds.Count > 0 Then

                    If taxiwayIds.Contains(CInt(lineId)) Then

                        ' A line gets type="parking" only when its id is in both the taxiway and
                        ' parking id sets and it has no "designator" text in any letter case.
                        If parkingIds.Contains(CInt(lineId)) Then

                            If Not line.ToLower.Contains("designator") Then
                                allLines(i) &= " type=""parking"""
                            End If

                        End If

                    End If

                End If

                ' This test reads line, the text before the append above, so an id in all three
                ' sets ends with both type="parking" and type="runway" appended. A line that
                ' already held "type=" gets nothing here.
                If gateIds.Count > 0 Then

                    If gateIds.Contains(CInt(lineId)) AndAlso
                       parkingIds.Contains(CInt(lineId)) Then

                        If Not line.ToLower.Contains("type=") Then
                            allLines(i) &= " type=""runway"""
                        End If
                    End If

                End If
            End If
        Next

        Return allLines
    End Function

    ''' <summary>
    ''' Splits each line on a double quote followed by a space and builds one TaxiPoint, in line
    ''' order, from every line with more than one piece whose first piece starts with
    ''' "&lt;TaxiwayParking".
    ''' </summary>
    Private Function ConvertSplitToTaxiPoint(pAirport As Airport, pLines As List(Of String)) As List(Of TaxiPoint)
        Dim taxiIDs As List(Of String) = (From l In pLines
                                          Where l.StartsWith("<TaxiwayParking")
                                          Select l.Split({""" "}, StringSplitOptions.RemoveEmptyEntries)(1)
                                          ).ToList()

        Return (From l In pLines
                Let parts = l.Split({""" "}, StringSplitOptions.RemoveEmptyEntries)
                Where parts.Length > 1 AndAlso parts(0).StartsWith("<TaxiwayParking")
                Select TaxiPoint.ConvertStringArrayToTaxiPoint(parts, pAirport)).ToList
    End Function

#End Region

#Region "Proper Differentation between Runway and Taxiway"

    ''' <summary>
    ''' Returns runway lines first, then TaxiwayParking lines, each as the list of its pieces
    ''' between double quotes with empty pieces removed. Runway lines are kept as given, duplicates
    ''' included.
    ''' </summary>
    Private Function SeperateRunwayTaxiway(pLines As List(Of String)) As List(Of List(Of String))

        Dim result As New List(Of List(Of String))

        For Each runwayLine As String In (From l In pLines
                                          Where l.StartsWith("<Runway")
                                          Select l).ToList()
            result.Add(runwayLine.Split({""""}, StringSplitOptions.RemoveEmptyEntries).ToList())
        Next

        ' Only lines where the tag is directly followed by a double quote qualify, and exact
        ' duplicate lines are reduced to one before splitting.
        For Each s As String In (From l In pLines
                                 Where l.StartsWith("<TaxiwayParking" + """")
                                 Select l).Distinct().ToList()
            result.Add(s.Split({""""}, StringSplitOptions.RemoveEmptyEntries).ToList())
        Next

        Return result
    End Function

#End Region

End Class

#Region "Imports directives"
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.IO
Imports System.ServiceModel
Imports System.Windows
Imports Equin.ApplicationFramework
#End Region

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ' Entities Framework Datacontext
    Friend dbProxy As P2ADataModelContainer

    ' Current airport name
    Private msCurrentAirport As String

    ' Number of records scanned
    Private miRecsScanned As Integer

    ' Number of records processed
    Private miRecsProcessed As Integer

    Private iLastKeyTaxiPath As Integer

    Private iLastKeyTaxiPoint As Integer


    Private bBackgroundRunWithoutErrors As Boolean

#Region "Airport With taxiway and gates Addition -  Airport file generated with Air Chart Systems runway airport viewer"
    ''' <summary>
    ''' Import the lines corresponding to the taxiway
    ''' </summary>
    ''' <remarks>This code has to be considered as a template to be adapted for individual airports and files formats </remarks>
    Private Sub BackGroundTaxiways(bw As ComponentModel.BackgroundWorker, myCurrentAirport As Airport)

        Dim myListOfPaths As New List(Of TaxiPath)
        Dim myListOfPoint As New List(Of TaxiPoint)
        Dim myListOfMnToMany As New List(Of TaxiPathTaxiPoint)

        ' THIS CODE IS ONLY A TEMPLATE AND HAS TO BE ADAPTED FOR DIFFERENT AIRPORTS AND INPUT FILES
        ' INTENDED FOR AIRPORTS PROCESSED WITH AIR CHART SYSTEMS SOFTWARE
        bBackgroundRunWithoutErrors = True

        Try
            Dim FileCSV As String

            ' CSV files with gates from Air Chart Systems
            FileCSV = msCurrentAirport & P2ACsvCompleteName

            ' A missing file ends the run with no message and no progress report.
            If File.Exists(FileCSV) Then
                If FileInUse(FileCSV) Then
                    Dim ri = MsgBox("File used by other program. Close the file and continue", CType(327680, MsgBoxStyle), "Import error")
                    Return
                End If


                miRecsProcessed = 0

                ' Only lines containing "path" are imported, trimmed, so header and other record
                ' lines are skipped.
                Dim intLines As List(Of String) = File.ReadAllLines(FileCSV).Where(Function(s) s.Contains("path")).Select(Function(s) s.Trim()).ToList
                miRecsScanned = intLines.Count
                Dim iModulo As Integer

                ' VB "/" divides as floating point and the Integer assignment rounds to even, so
                ' 250 lines give 2.5 → 2 and 50 lines give 0.5 → 0. A zero step would make the Mod
                ' below divide by zero.
                iModulo = miRecsScanned / 100
                If iModulo = 0 Then iModulo = miRecsScanned

                Dim connectionString As String = c66196d167ec480b5a0ee30c3b1a39dc1.Database.Connection.ConnectionString

                miRecsProcessed = 0
                bw.ReportProgress(0)

                Dim iPercIndex As Integer = 0

                Dim myListOfAddedPoints As New List(Of TaxiPoint)
                Dim iAirportId As Integer = myCurrentAirport.Id

                Dim myTaxiPath As TaxiPath
                Dim myTaxiPointStart As TaxiPoint
                Dim myTaxiPointEnd As TaxiPoint

                For iLine As Integer = 0 To intLines.Count - 1
                    ' Fields up to index 11 are read, so a matching line with fewer fields throws.
                    ' The outer Catch then ends the whole run before any insert.
                    Dim Words As String() = intLines(iLine).Split(","c)
                    'Calculate percentage of progress
                    If iLine Mod iModulo = 0 Then iPercIndex = iLine / iModulo
                    If iPercIndex < 99 Then
                        miRecsProcessed = iLine
                        bw.ReportProgress(iPercIndex)
                    End If

                    'Proceed with the import if the airport is present in the db. 
                    If myCurrentAirport IsNot Nothing Then

                        ' ID KPHL RW18-C7 39.883587 -75.244992 1 0 1 1 24 2
                        Dim sIdPath As String = Words(1)
                        Dim fltLong, FltLat As Single
                        Dim bResultVal As Boolean

                        ' A four-character code with a leading "K" loses it, so the heading digits
                        ' start the string.
                        If sIdPath.Length = 4 Then
                            If sIdPath.First() = "K" Then
                                sIdPath = sIdPath.Substring(1)
                            End If
                        End If

                        '  if path is less than 37 it is a runway
                        If Val(sIdPath.Substring(0, 2)) < 37 Then

                            ' The trailing digit encodes the runway side: 1 → L, 2 → R, 3 → C, 4 →
                            ' B, 0 → none. For example, "181" becomes "18L" and "090" becomes
                            ' "09". Any other final character leaves the code unchanged.
                            Select Case sIdPath.Last()
                                Case "1"c
                                    sIdPath = sIdPath.Substring(0, sIdPath.Length - 1) & "L"
                                Case "2"c
                                    sIdPath = sIdPath.Substring(0, sIdPath.Length - 1) & "R"
                                Case "3"c
                                    sIdPath = sIdPath.Substring(0, sIdPath.Length - 1) & "C"
                                Case "4"c
                                    sIdPath = sIdPath.Substring(0, sIdPath.Length - 1) & "B"
                                Case "0"c
                                    sIdPath = sIdPath.Substring(0, sIdPath.Length - 1)
                                Case Else
                            End Select

                            'KPHL RW27R TEXT refers to parallel
                            If sIdPath.Length = 2 Then
                                If Not IsNumeric(sIdPath.Last()) Then
                                    sIdPath = "K" & sIdPath
                                End If
                            End If

                        Else
                            ' Prefixes 37–52 map to fixed taxiway names. Any other prefix keeps
                            ' the raw code as the name.
                            Select Case Val(sIdPath.Substring(0, 2))
                                Case 37
                                    sIdPath = "KHO_A1"
                                Case 38
                                    sIdPath = "KHO_A2"
                                Case 39
                                    sIdPath = "KHO_A3"
                                Case 40
                                    sIdPath = "KHO_A4"
                                Case 41
                                    sIdPath = "KHO_A5"
                                Case 42
                                    sIdPath = "KHO_B4"
                                Case 43
                                    sIdPath = "KHO_C1"
                                Case 44
                                    sIdPath = "KHO_C2"
                                Case 45
                                    sIdPath = "KHO_D1"
                                Case 46
                                    sIdPath = "B"
                                Case 47
                                    sIdPath = "KHO_D3"
                                Case 48
                                    sIdPath = "KHO_D4"
                                Case 49
                                    sIdPath = "KHO_E3"
                                Case 50
                                    sIdPath = "KHO_G1"
                                Case 51
                                    sIdPath = "KHO_G2"
                                Case 52
                                    sIdPath = "KHO_G3"
                                Case Else
                            End Select
                        End If


                        ' Keys come from these counters rather than from the database, so link
                        ' rows can use them before anything is inserted. The counters are fields
                        ' and keep growing across calls.
                        iLastKeyTaxiPath += 1

                        myTaxiPath = New TaxiPath With {
                             .Id = iLastKeyTaxiPath,
                             .Airport_Id = iAirportId,
                             .Name = sIdPath,
                            .Type = TaxiPathType.Runway
                        }

                        ' Field 8 is the path width. It falls back to 50 when that field is not
                        ' numeric.
                        If IsNumeric(Words(8)) Then
                            myTaxiPath.Width = Single.Parse(Words(8))
                        Else
                            myTaxiPath.Width = 50
                        End If

                        myListOfPaths.Add(myTaxiPath)

                        fltLong = 0.0
                        FltLat = 0.0
                        ' TryParse sets the value to 0 on failure and the result is ignored. A
                        ' malformed coordinate therefore becomes 0 rather than stopping the
                        ' import.
                        bResultVal = Single.TryParse(Words(2), fltLong)
                        bResultVal = Single.TryParse(Words(3), FltLat)

                        Dim myPoint1 As New GeoPoint(fltLong, FltLat)

                        iLastKeyTaxiPoint += 1
                        myTaxiPointStart = New TaxiPoint With {
                            .Id = iLastKeyTaxiPoint,
                            .Airport_Id = iAirportId,
                            .Position = myPoint1,
                            .Name = sIdPath,
                           .Type = TaxiPointType.Normal
                        }

                        myListOfPoint.Add(myTaxiPointStart)
                        myListOfAddedPoints.Add(myTaxiPointStart)

                        Dim myTaxiPathTaxiPoint As TaxiPathTaxiPoint

                        myTaxiPathTaxiPoint = New TaxiPathTaxiPoint With {
                            .TaxiPaths_Id = iLastKeyTaxiPath,
                            .TaxiPoints_Id = myTaxiPointStart.Id
                        }
                        myListOfMnToMany.Add(myTaxiPathTaxiPoint)

                        bResultVal = Single.TryParse(Words(10), fltLong)
                        bResultVal = Single.TryParse(Words(11), FltLat)

                        myPoint1 = New GeoPoint(fltLong, FltLat)

                        'Check if the point already exists. In that case no need to add it again to the table
                        myTaxiPointEnd = myListOfAddedPoints.Where(Function(p) p.Position.Equals(myPoint1)).FirstOrDefault

                        If myTaxiPointEnd Is Nothing Then
                            iLastKeyTaxiPoint += 1
                            myTaxiPointEnd = New TaxiPoint With {
                                .Id = iLastKeyTaxiPoint,
                                .Airport_Id = iAirportId,
                                .Position = myPoint1,
                                .Name = sIdPath,
                               .Type = TaxiPointType.Normal
                            }

                            myListOfPoint.Add(myTaxiPointEnd)
                            myListOfAddedPoints.Add(myTaxiPointEnd)
                        End If

                        'Check if the start and endo points are not the same
                        If myTaxiPointStart.Id <> myTaxiPointEnd.Id Then
                            myTaxiPathTaxiPoint = New TaxiPathTaxiPoint With {
                                .TaxiPaths_Id = iLastKeyTaxiPath,
                                .TaxiPoints_Id = myTaxiPointEnd.Id
                            }
                            myListOfMnToMany.Add(myTaxiPathTaxiPoint)
                        End If

                        'Check if a corresponfing runway exists and add the info about the permitted operations
                        Dim myrunway As Runway = myCurrentAirport.GetRunway(myTaxiPath.Name)
                        If myrunway IsNot Nothing Then
                            myrunway.Takeoff = True
                            myrunway.Landing = True
                            ' Both operations stay allowed unless the row has more than 12 fields
                            ' and one field is exactly "NO-TAKEOFFS" or "NO-LANDINGS".
                            If Words.Count > 12 Then
                                If Words.Contains("NO-TAKEOFFS") Then myrunway.Takeoff = False
                                If Words.Contains("NO-LANDINGS") Then myrunway.Landing = False
                            End If
                        End If
                    End If

                Next

                miRecsProcessed = miRecsScanned
                bw.ReportProgress(99)

                'ADD ALL THE PATH AND POINTS
                Me.BulkInsert(connectionString, "TaxiPath", myListOfPaths)
                Me.BulkInsert(connectionString, "TaxiPoint", myListOfPoint)
                BulkInsertManyToManyTable(connectionString, "TaxiPathTaxiPoint", "TaxiPaths_Id", "TaxiPoints_Id", myListOfMnToMany)

                myListOfPaths.Clear()
                myListOfPaths = Nothing

                myListOfPoint.Clear()
                myListOfPoint = Nothing

                myListOfMnToMany.Clear()
                myListOfMnToMany = Nothing

                bw.ReportProgress(100)

            End If

        Catch ex As Exception
            ' Errors are only written to the trace output. Parsing failures happen before any
            ' insert, so they add no rows.
            Trace.WriteLine("CSV - import aiport with taxiways/gates: " + ex.ToString)
        End Try

    End Sub


#End Region

End Class

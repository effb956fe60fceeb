Imports System.ComponentModel
Imports System.Data.Entity
Imports System.Globalization
Imports System.IO

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

#Region "Private Classes"

    Private mCreateBackupFlag As Boolean
    Friend mContext As P2ADataModelContainer

    Private mAptGatesCsvFilename As String
    Private mNumGates As Integer
    Private mNumGatesProcessed As Integer

#End Region

    Private Sub ReadAptGatesBackgroundTask(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bkgwkrReadAptGates.DoWork
        ' Only the cancel and missing-file paths clear this flag in this method. A completed
        ' import or an exception leaves it set.
        gTaxiMntImportInProgress = True

        'Determine airport gates file path
        Dim gatesFilePath = mAptGatesCsvFilename & My.Resources.strGatesCsvFileExt

        Dim worker = CType(sender, BackgroundWorker)

        Try
            If File.Exists(gatesFilePath) Then

                '--------------------------------------------------------------------------------
                ' Read the gates file into gates. Only lines that start with the airport's ICAO code are used.
                '--------------------------------------------------------------------------------
                Dim thisAirport = CurAirport
                If thisAirport Is Nothing Then
                    gTaxiMntImportInProgress = False
                    MsgBox(My.Resources.msgTaxiMntCancel, MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), My.Resources.msgAppNameDB)
                    Return
                End If
                Dim curICAOCode As String = thisAirport.ICAO_Code
                Dim lstGates As New List(Of Gate)

                'Start progress bar
                worker.ReportProgress(0)
                mNumGatesProcessed = 0

                'we will assume that the airport remains user modified if it has already been user modified
                If thisAirport.UserModified = True Then
                    ' &H40000 is the Win32 MB_TOPMOST flag, so the prompt stays in front while it
                    ' is raised from the worker thread.
                    If MsgBox(My.Resources.msgTaxiNoGateMntlEditOnModifiedApt, MsgBoxStyle.YesNo Or CType(&H40000, MsgBoxStyle), My.Resources.msgTaxiNoGateMntlEditOnModifiedAptTitle) = MsgBoxResult.No Then
                        gTaxiMntImportInProgress = False
                        MsgBox(My.Resources.msgTaxiMntCancel, MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), My.Resources.msgAppNameDB)
                        ' Cancelling here returns before the backup or any change to the context.
                        Return
                    End If
                End If

                'Clear taxiways, we're going to have this update clobber everything in taxiway mnt.
                If thisAirport IsNot Nothing Then

                    'Start by validating that we have a logical path to the data directory. 
                    ' This logic is repeated in several files and should be corrected in a better developed application.
                    If String.IsNullOrEmpty(gDataDirectory) Then
                        gDataDirectory = Path.GetDirectoryName(Application.ExecutablePath) & My.Resources.strDefaultDataDir
                    End If

                    Dim gatesImportPath = gDataDirectory & My.Resources.strImportExportFilePath & curICAOCode & My.Resources.strGatesCsvFileExt

                    'Let's make sure that the backup folder exists
                    If (Not Directory.Exists(Path.GetDirectoryName(gatesImportPath))) Then
                        'Create the directory if it doesn't exist - this line creates all directories and subdirectories in the path unless they already exist
                        Dim di = Directory.CreateDirectory(Path.GetDirectoryName(gatesImportPath))
                    End If

                    'if file exists then create a timestamped version, the exporter will overwrite an existing file if one exists
                    If File.Exists(gatesImportPath) Then
                        gatesImportPath = GetNewFileName(Path.GetDirectoryName(gatesImportPath), Path.GetFileNameWithoutExtension(gatesImportPath), Path.GetExtension(gatesImportPath))
                    End If

                    'export the gates prior to clobbering
                    If Not ExportAllGatesCSV(curICAOCode, gatesImportPath) Then
                        ' Answering Yes continues the replacement without a backup.
                        If MsgBox(My.Resources.msgTaxiMntExportBackupFail, MsgBoxStyle.YesNo Or CType(&H40000, MsgBoxStyle), My.Resources.msgTaxiMntExportBackupFailTitle) = MsgBoxResult.No Then
                            gTaxiMntImportInProgress = False
                            Return
                        End If
                    End If

                    ' With the backup flag set, the import clears the user-modified mark.
                    If mCreateBackupFlag Then
                        thisAirport.UserModified = False
                    End If

                    ' Read all gates for this airport a line at a time.
                    Dim gatesLines = From line In File.ReadAllLines(gatesFilePath)
                                     Where line.StartsWith(curICAOCode)
                                     Select line
                    Dim gatesLst = gatesLines.ToList

                    mNumGates = gatesLst.Count

                    'set up progress bar steps so that we just do ten steps
                    Dim progStep As Integer = CInt(mNumGates / 10)
                    ' CInt rounds half to even, so 0 to 5 gates give a step of 0. The step then
                    ' becomes the gate count, so progress is reported once, on the last line. With
                    ' 0 gates the loop never runs, so the Mod never divides by zero. With 25
                    ' gates, CInt(2.5) is 2, so progress is reported every 2 lines.
                    If progStep = 0 Then progStep = mNumGates

                    mNumGatesProcessed = 0

                    'read each line and if there is a gate on a line will parse it out
                    For Each line In gatesLst

                        ' Columns: 0 ICAO, 1 and 2 gate name, 3 latitude, 4 longitude, 7 parking type, 8 and later airline codes

                        mNumGatesProcessed += 1
                        'Update the progress bar
                        If (mNumGatesProcessed Mod progStep) = 0 Then
                            ' With 50 gates the step is 5, so the fifth line reports Round(5 / 50
                            ' * 100) = 10.
                            worker.ReportProgress(CInt(Math.Round(mNumGatesProcessed / mNumGates * 100, 0)))
                        End If


                        ' The split ignores quoting. A line with fewer than 8 fields, or a
                        ' non-integer in field 7, throws into the Catch. Because that happens
                        ' before RemoveRange, the airport's stored gates are left unchanged.
                        Dim fields = line.Split(CChar(","))
                        Dim gateName = fields(1) + fields(2)
                        Dim newGate = New Gate With {.Airport = thisAirport,
                                                     .GateName = gateName, 'non-ICAO name
                                                     .Type = CType(Integer.Parse(fields(7)), ParkingAreaType)}

                        Dim lat, lon As Double
                        ' A coordinate that does not parse stays 0 and the gate is still added.
                        Double.TryParse(fields(3), NumberStyles.Float, CultureInfo.InvariantCulture, lat)
                        Double.TryParse(fields(4), NumberStyles.Float, CultureInfo.InvariantCulture, lon)
                        newGate.Position = New GeoPoint(CSng(lat), CSng(lon))

                        If fields.Count > 8 Then
                            For i As Integer = 8 To fields.Count - 1
                                'Validate that the code is a defined Airline
                                Dim curAirline = Airlines.ToList.Find(Function(a) a.ICAO_Code = fields(i))
                                If curAirline IsNot Nothing Then
                                    newGate.AssignedAirlines.Add(curAirline)
                                End If
                            Next
                            ' Airline codes are stored only when at least one listed code matched.
                            If newGate.AssignedAirlines.Count > 0 Then
                                newGate.StoreAirlineCodes()
                            End If
                        End If
                        lstGates.Add(newGate)
                    Next
                End If

                'We have to do away with all gates first
                'Let's finalize progress at 90% and then we can attempt to do the database operations, as this next call might take a long time.
                mNumGatesProcessed = lstGates.Count
                worker.ReportProgress(90)

                ' The removal and the additions are only tracked by the context. Nothing in this
                ' method saves them.
                Dim gatesForCurrentAirport = (From g In mBaseDb.Gates
                                              Where g.Airport.ICAO_Code = curICAOCode
                                              Select g).ToList

                mBaseDb.Gates.RemoveRange(gatesForCurrentAirport)

                For Each thisGate In lstGates
                    mBaseDb.Gates.Add(thisGate)
                Next
                mNumGatesProcessed = lstGates.Count
                worker.ReportProgress(100)
            Else
                worker.ReportProgress(0)
                gTaxiMntImportInProgress = False
                MsgBox(My.Resources.msgTaxiMntCsvReadError, MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), My.Resources.msgTaxiMntCsvReadErrorTitle)
            End If
        Catch ex As Exception
            ' Errors are traced, shown to the user and passed on to the worker's completion.
            Trace.WriteLine(My.Resources.dbgWriteReadTaxiwayError + ex.ToString)
            MsgBox(My.Resources.msgTaxiMntCsvReadError & vbCrLf & ex.Message, MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), My.Resources.msgTaxiMntCsvReadErrorTitle)
            Throw
        End Try
    End Sub


    Private Sub ReadAptGatesBackgroundTaskStatusUpdate(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bkgwkrReadAptGates.ProgressChanged
        'Update the progress labels
        SetText(My.Resources.lblReadCSVPercentDone + CStr(e.ProgressPercentage), lblGatesPercentDone)
        ' This count is written by the worker thread and read here on the UI thread.
        SetText(My.Resources.lblReadCSVLinesProcessed + CStr(mNumGatesProcessed), lblGatesProcessed)
    End Sub

End Class

' Handlers on the grammar manager form move a speech grammar between a .grxml file and the
' GrammarData table of a LocalDB .mdf, copy that database into the build data folders, and keep
' the chosen paths in the registry. Saving reads the .grxml from m_GRXMLFolder, serializes it to a
' string and replaces the table's contents with one row; the GetGrammarFromDB overloads parse that
' string back into an SrgsDocument, which the export handler writes to a new file. Every
' connection string comes from CreateLocalDBGrmrConnStr. The browse and radio-button handlers set
' m_GRXMLFolder and m_P2ABinFolder, which saving and copying read. The flight-state check list
' edits the AllowedFlightStates of the items handed to SetFlightStateChecks, with
' m_grmrItmsChecked holding back the check handler during that setup.
Imports P2A2021.modGlobalSpeech
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Speech.Synthesis
Imports System.Speech.Recognition
Imports System.Speech.Recognition.SrgsGrammar
Imports NAudio.Wave

Partial Public Class frmGrammarMgr
    Inherits System.Windows.Forms.Form

    Private Sub btnSaveGrammar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveGrammar.Click

        Try
            ' The Finally block restores the cursor on every exit path, including the Exit Sub
            ' calls inside the nested Try blocks below.
            Me.Cursor = Cursors.WaitCursor


            Dim P2ADBFileName As String
            P2ADBFileName = m_P2ABinFolder & "\Pilot2ATC.mdf"


            Dim sqlConnStr As String

            ' Nothing is saved, and no message is shown, unless the file that
            ' P2ATds.LocalSqlServer.GrammarDatabaseFile resolves for this path exists.
            If File.Exists(P2ATds.LocalSqlServer.GrammarDatabaseFile(P2ADBFileName)) Then

                ' Initialize the SqlConnectionStringBuilder.
                sqlConnStr = CreateLocalDBGrmrConnStr(P2ADBFileName)

                ' Open a connection to the database. 
                Dim sqlConn As New SqlConnection(sqlConnStr)

                ' With no column mappings set, SqlBulkCopy matches the DataTable columns to the
                ' table's columns by position, so the order ID, Grammar, DateChanged below has to
                ' follow the table's column order.
                Dim sqlBulkC As New SqlBulkCopy(sqlConn)
                sqlBulkC.BatchSize = 1
                sqlBulkC.DestinationTableName = "GrammarData"

                Dim grammarDT As New DataTable("GrammarData")
                Dim gramr As SrgsDocument = Nothing

                ' The file read here is the fixed-name copy in m_GRXMLFolder, the same name that
                ' btnCopyGrammar writes.
                Dim grammarFileName As String = m_GRXMLFolder & "\" & "Pilot2ATC.grxml"

                If File.Exists(grammarFileName) Then
                    Try
                        gramr = New SrgsDocument(grammarFileName)
                    Catch ex As Exception
                        Dim msgresult As MsgBoxResult = MsgBox("Excpetion reading Grammar file = " & ex.ToString, MsgBoxStyle.MsgBoxSetForeground, "File Read Error")
                        Exit Sub
                    End Try
                Else
                    Dim msgresult As MsgBoxResult = MsgBox("Error: Pilot2ATC Grammar file does not exist, please select the file before performing a save to the database.", MsgBoxStyle.MsgBoxSetForeground)
                    Exit Sub
                End If

                Dim grammarStr As New System.Text.StringBuilder
                Dim xWriter As XmlWriter


                ' The grammar is written out as XML text in memory so the whole document fits in
                ' the single Grammar column.
                xWriter = XmlWriter.Create(New StringWriter(grammarStr))
                gramr.WriteSrgs(xWriter)
                xWriter.Close()

                Dim grammarDefn As String = grammarStr.ToString

                grammarDT.Columns.Add("ID", GetType(SqlTypes.SqlInt32))
                grammarDT.Columns.Add("Grammar", GetType(SqlTypes.SqlString))
                Dim dcol As DataColumn = grammarDT.Columns.Add("DateChanged", GetType(SqlTypes.SqlDateTime))

                ' Only one row is built, with ID 1 and the current time as DateChanged.
                Dim drRel = grammarDT.Rows.Add(1, grammarDefn, Now)

                Dim cmdsc As SqlCommand = sqlConn.CreateCommand
                ' The table is emptied, once the grammar is read, so it holds only the row written
                ' below; GetGrammarFromDB reads just the first row.
                cmdsc.CommandText = "DELETE FROM dbo.GrammarData"
                ' The connection opens only here, after the grammar file has loaded and
                ' serialized, so an unreadable file leaves the table untouched.
                sqlConn.Open()
                cmdsc.ExecuteNonQuery()

                sqlBulkC.WriteToServer(grammarDT)
                grammarDT.Dispose()
                sqlBulkC.Close()
                sqlConn.Close()

            End If

        Catch ex As Exception
            MsgBox("Exception when saving the grammar to the database: " & ex.ToString)


        Finally
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Reads the grammar from the .mdf in m_P2ABinFolder. It reads only the first row returned and
    ''' expects the table to hold a row; the stored XML is parsed back into an SrgsDocument through
    ''' an XmlReader.
    ''' </summary>
    Private Function GetGrammarFromDB() As SrgsDocument
        Dim P2ADBFileName As String

        P2ADBFileName = m_P2ABinFolder & "\Pilot2ATC.mdf"

        Dim sqlConnStr As String = CreateLocalDBGrmrConnStr(P2ADBFileName)

        Dim sqlConn As New SqlConnection(sqlConnStr)
        Dim cmdsc As SqlCommand = sqlConn.CreateCommand

        cmdsc.CommandText = "SELECT Grammar from GrammarData"
        sqlConn.Open()
        Dim dr As SqlDataReader
        dr = cmdsc.ExecuteReader
        dr.Read()
        Dim grStr As String = dr.GetString(0)
        dr.Close()
        sqlConn.Close()

        Dim gramr As New SrgsDocument(XmlReader.Create(New StringReader(grStr)))
        Return gramr
    End Function

    ''' <summary>
    ''' Same read as the parameterless overload, but against any .mdf path the caller passes in,
    ''' such as one picked in the export dialog.
    ''' </summary>
    Private Function GetGrammarFromDB(ByVal dbFileName As String) As SrgsDocument
        Dim P2ADBFileName As String

        P2ADBFileName = dbFileName

        Dim sqlConnStr As String = CreateLocalDBGrmrConnStr(P2ADBFileName)

        Dim sqlConn As New SqlConnection(sqlConnStr)
        Dim cmdsc As SqlCommand = sqlConn.CreateCommand

        cmdsc.CommandText = "SELECT Grammar from GrammarData"
        sqlConn.Open()
        Dim dr As SqlDataReader
        dr = cmdsc.ExecuteReader
        Dim bret As Boolean = dr.Read()
        Dim grStr As String = dr.GetString(0)
        dr.Close()
        sqlConn.Close()
        sqlConn.Dispose()

        Dim gramr As New SrgsDocument(XmlReader.Create(New StringReader(grStr)))
        Return gramr
    End Function

    Private Sub btnCopyGrammar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyGrammar.Click

        ' A selected file that no longer exists is skipped without any message.
        If Not String.IsNullOrEmpty(m_GRXMLFileName) Then
            If File.Exists(m_GRXMLFileName) Then
                Try
                    ' The copy always lands under the fixed name in m_GRXMLFolder, overwriting any
                    ' earlier copy, because btnSaveGrammar reads only that name.
                    Dim destFilename As String = m_GRXMLFolder & "\" & "Pilot2ATC.grxml"

                    File.Copy(m_GRXMLFileName, destFilename, True)

                Catch ex As Exception
                    Dim dr As DialogResult = MessageBox.Show("Exception when copying file: " + ex.ToString)
                End Try

            End If
        Else
            Dim msgresult As MsgBoxResult = MsgBox("Please select a valid grammar file to copy into the EXE folder.", MsgBoxStyle.MsgBoxSetForeground)
        End If
    End Sub

    ''' <summary>
    ''' Builds a connection string that attaches the given .mdf to the LocalDB instance with Windows
    ''' authentication, multiple active result sets and a 90-second connect timeout.
    ''' </summary>
    Public Function CreateLocalDBGrmrConnStr(ByVal DBFileName As String) As String
        Dim sqlConnStr As String

        Dim sqlConnStrBldr As New SqlConnectionStringBuilder With {
            .DataSource = "(LocalDB)\MSSQLLocalDB",
            .AttachDBFilename = DBFileName,
            .MultipleActiveResultSets = True,
            .ConnectTimeout = 90,
            .IntegratedSecurity = True
        }
        ' The builder's text is not returned as it stands; the value passed back is whatever
        ' RedirectGrammar makes of it.
        sqlConnStr = sqlConnStrBldr.ToString

        ' appSettings SqlServerDataSource points it at the SQL Server stand-in (stubs/TdsServer).
        Return P2ATds.LocalSqlServer.RedirectGrammar(sqlConnStr)

    End Function

    Private Sub btnGRXMLFileBrwse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGRXMLFileBrwse.Click

        ' dlgOpen is shared with the export handler, which sets its own filter, so the filter is
        ' reset on each use.
        dlgOpen.Filter = "Pilot2ATC Grammar Files (.grxml)|*.grxml"

        Dim dr As DialogResult = dlgOpen.ShowDialog()

        If dr = DialogResult.OK Then
            Me.txtGRXMLFile.Text = dlgOpen.FileName
            m_GRXMLFileName = dlgOpen.FileName
            ' The grammar folder follows the chosen file, so saving reads the fixed-name file from
            ' the same folder the selection came from.
            m_GRXMLFolder = Path.GetDirectoryName(m_GRXMLFileName)
            m_AppRegKey.SetValue(GRXML_File_Key, dlgOpen.FileName, True)

        End If

    End Sub

    ''' <summary>
    ''' Only the text box and the stored registry value are cleared; m_GRXMLFileName and
    ''' m_GRXMLFolder keep their values until another file is chosen.
    ''' </summary>
    Private Sub btnClearGRXMLFileLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearGRXMLFileLocation.Click
        Me.txtGRXMLFile.Text = ""

        m_AppRegKey.SetValue(GRXML_File_Key, "", True)

    End Sub

    Private Sub btnP2ABinFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP2ABinFolder.Click

        Dim dr As DialogResult = dlgFolder.ShowDialog()

        If dr = DialogResult.OK Then
            Me.txtP2ABinFolder.Text = dlgFolder.SelectedPath
            ' The field is taken from the text box, so the two always hold the same path after a
            ' choice.
            m_P2ABinFolder = Me.txtP2ABinFolder.Text
            m_AppRegKey.SetValue(P2A_Bin_Folder_Key, dlgFolder.SelectedPath, True)

        End If
    End Sub

    Private Sub btnCopyDBToP2ABinFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyDBToP2ABinFolder.Click

        ' The text box is checked, but the source paths are built from m_GRXMLFolder's sibling
        ' field m_P2ABinFolder, which the folder handlers set together with it.
        If Me.txtP2ABinFolder.Text.Length > 0 Then
            If Directory.Exists(Me.txtP2ABinFolder.Text) Then
                Try
                    Dim ReleaseDir As String = m_P2ABinFolder & P2A_Release_Data_Dir
                    Dim DebugDir As String = m_P2ABinFolder & P2A_Debug_Data_Dir
                    ' The release data folder's .mdf is the single source; both copies below come
                    ' from it.
                    Dim RelDBFilename As String = ReleaseDir & "\" & P2ADatabaseName & ".mdf"
                    Dim DbgDBFilename As String = DebugDir & "\" & P2ADatabaseName & ".mdf"
                    If Not String.IsNullOrEmpty(m_ReleaseDataFolder) Then
                        ' The copy into the release data folder happens only when that folder has
                        ' been set.
                        File.Copy(RelDBFilename, m_ReleaseDataFolder & "\" & P2ADatabaseName & ".mdf", True)
                        ' Deleting the .ldf removes the log that belonged to the old .mdf so it is
                        ' not attached with the new copy. File.Delete does not throw when the file
                        ' is absent.
                        File.Delete(m_ReleaseDataFolder & "\" & P2ADatabaseLogName & ".ldf")
                    End If

                    ' If the first copy throws, this debug copy is skipped and the message names
                    ' the exception.
                    File.Copy(RelDBFilename, DbgDBFilename, True)
                    File.Delete(DebugDir & "\" & P2ADatabaseLogName & ".ldf")

                    Dim msgresult As MsgBoxResult = MsgBox("The P2A Database has been copied to the Pilot2ATC .exe output folder successfully.")

                Catch ex As Exception
                    MsgBox("Exception when copying the P2A Database to Pilot2ATC .exe output folder: " & ex.ToString)
                End Try
            End If
        End If

    End Sub

    Private Sub UncheckAllFlightStates()
        Dim i As Integer
        For i = 0 To chklstValidFltStates.Items.Count - 1
            chklstValidFltStates.SetItemCheckState(i, CheckState.Unchecked)
        Next
    End Sub

    ''' <summary>
    ''' Checks the union of the flight states allowed by every item: for example, items allowing {0,
    ''' 2} and {2, 5} leave boxes 0, 2 and 5 checked. When the list has no entries,
    ''' m_GrammarDataItems is not replaced.
    ''' </summary>
    Private Sub SetFlightStateChecks(ByVal grammarItems As List(Of GrammarData))
        'We use grmrItmsChecked to disable the event being fired when these are checked.
        m_grmrItmsChecked = True
        If Me.chklstValidFltStates.Items.Count > 0 Then
            m_GrammarDataItems = grammarItems
            UncheckAllFlightStates()

            If Not grammarItems Is Nothing Then
                For Each gr In grammarItems
                    For Each st In gr.AllowedFlightStates
                        ' Each allowed state is used directly as the box index, so state values
                        ' must lie inside the list's item range.
                        Me.chklstValidFltStates.SetItemCheckState(st, CheckState.Checked)
                    Next
                Next
            End If

        End If
        m_grmrItmsChecked = False
    End Sub

    Private Sub chklstValidFltStates_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chklstValidFltStates.ItemCheck
        'We use grmrItmsChecked to disable the event being fired when these are checked.
        If m_grmrItmsChecked = True Then Exit Sub

        If Not m_GrammarDataItems Is Nothing Then
            For Each gr In m_GrammarDataItems
                ' The change is applied to every current item at once, so with several items
                ' selected one click adds or removes the same state for all of them.
                If e.NewValue = CheckState.Checked Then
                    gr.AllowedFlightStates.Add(e.Index)
                Else
                    Dim removed As Boolean = gr.AllowedFlightStates.Remove(e.Index)
                End If
            Next
            Try
                ' A failing save is caught and its message kept only in a local, so the in-memory
                ' change stays without any notice.
                m_GrmrDataMgr.SaveGrmrData()
            Catch ex As Exception
                Dim msg As String = ex.Message
            End Try
        End If

    End Sub

    Private Sub AddPhraseName(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim phName As String

        ' A cancelled or empty InputBox returns an empty string, which the next test turns away.
        phName = InputBox("Please enter a descriptive name for this phrase or key.", "New Phrase", "", -1, -1)

        If Not String.IsNullOrEmpty(phName) Then

            Dim ctlrBtwnPhrase As New modGlobalSpeech.ControllerInteractionSubject

            ctlrBtwnPhrase.Subject = phName

            ctlrBtwnPhrase.InteractionType = cbPhraseTypes.SelectedItem

            ctlrBtwnPhrase.CtlrType = cbControllerNames.SelectedItem

            ' A repeated name is still appended to the subject list; Distinct below shows it only
            ' once in the combo box.
            m_CtlrInteractionSubjects.Add(ctlrBtwnPhrase)

            Dim distinctSubjs = (From cs As modGlobalSpeech.ControllerInteractionSubject In m_CtlrInteractionSubjects
                                 Where cs.InteractionType = cbPhraseTypes.SelectedItem
                                 Select cs.Subject).Distinct

            ' Rebinding the combo box to the distinct subject names of the selected interaction
            ' type is what lets the new name be selected on the next line.
            Me.cbPhraseNames.DataSource = distinctSubjs.ToList

            Me.cbPhraseNames.SelectedItem = phName

        End If

    End Sub

    Private Sub btnPracticeDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPracticeDB.Click

        ' The button's caption doubles as the mode flag: the practice database is used only while
        ' the caption reads the other text.
        If Me.btnPracticeDB.Text = "Use Practice DB" Then

            ' The caption changes only when loading succeeds, so a failed load leaves the button
            ' offering the practice database again.
            If LoadPilotGrammarDB() = True Then
                ResetSpeechData("")
                Me.btnPracticeDB.Text = "Use Pilot2ATC.mdf"
            End If

        Else
            Me.btnPracticeDB.Text = "Use Practice DB"
            ' Switching back releases the recognition engine if one exists.
            If Not RecoEng Is Nothing Then
                ReleaseRecoEng()
            End If

        End If


    End Sub


    Private Sub btnCreateGRXMLfromDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateGRXMLfromDB.Click
        dlgOpen.Filter = "Pilot2ATC Controller Grammar from DB Files(.mdf)|*.mdf"
        Dim dr As DialogResult = dlgOpen.ShowDialog()
        If dr = DialogResult.OK Then
            Dim fn As String = dlgOpen.FileName
            ' The grammar is read straight from the chosen .mdf, not from m_P2ABinFolder.
            Dim gramr As SrgsDocument = GetGrammarFromDB(fn)
            If gramr Is Nothing = False Then
                'Save it to a GRXML file!
                dlgSave.Filter = "Pilot2ATC Grammar Files (.grxml)|*.grxml"
                dlgSave.OverwritePrompt = True

                Dim drsave As DialogResult = dlgSave.ShowDialog()

                If drsave = DialogResult.OK Then
                    ' The save dialog has already asked before overwriting, so the writer can
                    ' replace the file.
                    Dim xWriter As XmlWriter = XmlWriter.Create(dlgSave.FileName)
                    gramr.WriteSrgs(xWriter)
                    xWriter.Close()
                End If
            End If

        End If
    End Sub

    Private Sub btnReplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplay.Click

        ' Replay needs held chat audio; with none the click does nothing.
        If Not m_WaveChatSndStrm Is Nothing Then
            Dim sndStream As New MemoryStream

            ' The held audio is written into memory as a wave stream, which PlayWaveStream then
            ' reads from the start.
            m_WaveChatSndStrm.WriteToWaveStream(sndStream)
            PlayWaveStream(sndStream)
        End If

    End Sub

    Private Sub btnSetReleaseDataFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetReleaseDataFolder.Click

        Dim dr As DialogResult = dlgFolder.ShowDialog()

        If dr = DialogResult.OK Then
            txtReleaseDataFolder.Text = dlgFolder.SelectedPath
            m_ReleaseDataFolder = txtReleaseDataFolder.Text
            m_AppRegKey.SetValue(Release_Data_Folder_Key, dlgFolder.SelectedPath, True)

        End If
    End Sub

    ''' <summary>
    ''' Each version radio button fills in a fixed grammar file and bin folder and stores both in
    ''' the registry, as the browse handlers do.
    ''' </summary>
    Private Sub rbVersion2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbVersion2.CheckedChanged
        If rbVersion2.Checked = True Then
            Me.txtGRXMLFile.Text = "c:\p2a2021\Distribution_P2A_V2_7_0\Pilot2ATC.grxml"
            m_GRXMLFileName = Me.txtGRXMLFile.Text
            m_GRXMLFolder = Path.GetDirectoryName(m_GRXMLFileName)
            m_AppRegKey.SetValue(GRXML_File_Key, m_GRXMLFileName, True)
            Me.txtP2ABinFolder.Text = "c:\p2a2021\Distribution_P2A_V2_7_0"

            m_P2ABinFolder = Me.txtP2ABinFolder.Text

            m_AppRegKey.SetValue(P2A_Bin_Folder_Key, m_P2ABinFolder, True)

        End If
    End Sub

    Private Sub rbVersion3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbVersion3.CheckedChanged
        If rbVersion3.Checked = True Then

            Me.txtGRXMLFile.Text = "C:\p2a2021\Distribution_P2A_V3\Pilot2ATC.grxml"
            m_GRXMLFileName = Me.txtGRXMLFile.Text
            m_GRXMLFolder = Path.GetDirectoryName(m_GRXMLFileName)
            m_AppRegKey.SetValue(GRXML_File_Key, m_GRXMLFileName, True)

            Me.txtP2ABinFolder.Text = "C:\p2a2021\Distribution_P2A_V3"
            m_P2ABinFolder = Me.txtP2ABinFolder.Text

            m_AppRegKey.SetValue(P2A_Bin_Folder_Key, m_P2ABinFolder, True)

        End If
    End Sub

    Private Sub PlayWaveStream(ByVal waveStream As MemoryStream)
        Dim outputDevice As WaveOutEvent

        ' The stream is rewound first because writing left its position at the end, where
        ' WaveFileReader would find no header.
        Dim tmp As Long = waveStream.Seek(0, SeekOrigin.Begin)
        Dim rd As New WaveFileReader(waveStream)
        outputDevice = New WaveOutEvent()

        ' The stored index is shifted down by one to a WaveOut device number: index 0 gives -1,
        ' the default device, and index 3 gives device 2. An index at or past the DirectSound
        ' device count leaves the default device number in place.
        If modTTSGlobal.gSpeechOutputDeviceIndex < DirectSoundOut.Devices.Count Then
            outputDevice.DeviceNumber = Math.Max(modTTSGlobal.gSpeechOutputDeviceIndex - 1, -1)
        End If

        outputDevice.Init(rd)
        outputDevice.Play()
    End Sub

    Private Sub btnCheckAllControllers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckAllControllers.Click
        bsPhrases.Current.ToString()
        ' Passing False tells bound controls to reread their values without treating the list's
        ' schema as changed.
        bsPhrases.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' Finds the phrase by its selected name or makes a new one, then resets its type, controller
    ''' types, name and change time from the form.
    ''' </summary>
    Private Sub SavePhraseData(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Dim phDat = (From ph In m_GrmrDataMgr.GrmrDataItems
                  Where ph.PhraseName = Me.cbPhraseNames.SelectedItem
                  Select ph).FirstOrDefault

        If phDat Is Nothing Then

            phDat = New GrammarData With {
                .Type = Me.cbPhraseTypes.SelectedItem,
                .PhraseName = Me.cbPhraseNames.SelectedItem,
                .Phrase = "",
                .LastChanged = Now
            }

        End If

        phDat.Type = Me.cbPhraseTypes.SelectedItem  'Need to account for change in grammar data type

        ' The controller types come from every interaction subject of the selected interaction
        ' type, whatever its subject name, and replace the phrase's previous list.
        Dim ctlrBtwnPhrase = (From c As ControllerInteractionSubject In m_CtlrInteractionSubjects
                             Where c.InteractionType = Me.cbPhraseTypes.SelectedItem
                             Select c.CtlrType).ToList

        phDat.AllowedControllerTypes.Clear()

        phDat.AllowedControllerTypes.AddRange(ctlrBtwnPhrase)

        phDat.PhraseName = cbPhraseNames.SelectedItem

        phDat.LastChanged = Now

        ' A phrase found by name above is already listed and is only updated.
        If Not m_GrmrDataMgr.GrmrDataItems.Contains(phDat) Then m_GrmrDataMgr.GrmrDataItems.Add(phDat)

    End Sub


End Class

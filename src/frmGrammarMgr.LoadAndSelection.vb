Partial Public Class frmGrammarMgr
    Inherits System.Windows.Forms.Form

    Private ReadOnly Property appData As AppDataMgr
        Get
            Return oApp
        End Get
    End Property

    Private cListeners As List(Of modGlobalSpeech.ControllerInteractionSubject)

    Private inhibitEvents As Boolean
    Private releaseDataFolder As String
    Private defaultReleaseDataFolder As String
    Private grxmlfile As String
    Private defaultGrxmlfile As String

    Private Sub frmGrammarMgr_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Make the checkbox bindings update their data source as soon as the checked state changes.
        For Each control In Me.gbAllowedControllers.Controls
            If TypeOf (control) Is CheckBox Then
                Dim cBox = DirectCast(control, CheckBox)
                For Each dBind In cBox.DataBindings
                    If dBind.PropertyName = "Checked" Then
                        dBind.DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
                    End If
                Next
            End If
        Next

        If gCallSign Is Nothing Then
            gCallSign = New CallSign
            gCallSign.Load()
        End If

        ' A new listener is built on every load and replaces any earlier global one, while the
        ' call sign below is created and loaded only once.
        gATCListener = New ATCListener

        inhibitEvents = True

        Me.cListeners = gATCListener.ATCController.ControllerInteractionSubjects
        ' Distinct leaves one entry per controller type, in the order each first appears among the
        ' interaction subjects.
        Dim ctrlNames As List(Of ATCControllerType) = (From ci In cListeners Select ci.Controller).Distinct.ToList()


        cbControllerNames.DataSource = (From c In ctrlNames).ToList

        ' trigger event handlers by changing the index and setting it back to zero
        cbControllerNames.SelectedIndex = 1
        inhibitEvents = False
        cbControllerNames.SelectedIndex = 0
        '
        chklstValidFltStates.Items.AddRange([Enum].GetNames(GetType(FlightState)))

        ' The list is generated only when empty, so reopening the form keeps the existing entries.
        If gValidCallSigns.Count = 0 Then
            GenerateValidPhoCallSigns()
        End If

        releaseDataFolder = System.IO.Path.GetDirectoryName(Application.ExecutablePath)


        ' Get file folder names (last used) from user settings.
        txtReleaseDataFolder.Text = appData.GetValue("ReleaseDataFolder", "")
        ' Keeps the folder as read from settings, separate from later edits in the text box.
        defaultReleaseDataFolder = txtReleaseDataFolder.Text
        txtGRXMLFile.Text = appData.GetValue("GRXMLFile", "")
        defaultGrxmlfile = txtGRXMLFile.Text
        txtP2ABinFolder.Text = appData.GetValue("P2ABinFolder", "")
        releaseDataFolder = txtP2ABinFolder.Text
        If defaultGrxmlfile <> "" Then grxmlfile = System.IO.Path.GetDirectoryName(defaultGrxmlfile)
    End Sub

    Public Sub GenerateValidPhoCallSigns()
        ' Clearing first keeps repeated calls from adding duplicates, so the list always holds
        ' exactly the four variants.
        gValidCallSigns.Clear()
        gValidCallSigns.AddRange(New String() {GetPhoCallSignVariant1(), GetPhoCallSignVariant2(), GetPhoCallSignVariant3(), GetPhoCallSignVariant4()})
    End Sub

    Private Sub cbControllerNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbControllerNames.SelectedIndexChanged
        ' Arrive here when the controller name is changed.
        If inhibitEvents Then Exit Sub
        ' Get list of types (types relate to initiators and collectors) for this controller.
        ' We set the DataSource to either every phrase, or just those which this controller uses.

        Dim ctrType As Object = cbControllerNames.SelectedItem
        ' Get all types (initiator or collector) for the selected controller type.
        Dim phraseTypeTbl As List(Of SpeechInteractionType)
        ' When all phrases are shown, the controller selection is ignored and every type from
        ' every controller is listed.
        If chkShowAllPhrases.Checked Then
            phraseTypeTbl = (From ctrlr In cListeners Select ctrlr.Type).Distinct.ToList()
        Else
            phraseTypeTbl = (From ctrlr In cListeners Where ctrlr.Controller = ctrType Select ctrlr.Type).Distinct.ToList()
        End If
        ' Assigning a new DataSource fires cbPhraseTypes_SelectedIndexChanged, which has no
        ' inhibit check, so the phrase-name list is refreshed along with the types.
        cbPhraseTypes.DataSource = phraseTypeTbl

    End Sub

    Private Sub cbPhraseTypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPhraseTypes.SelectedIndexChanged
        ' Arrives here when the phrase type is changed.
        ' Get list of each type of phrase name for this controller.

        ' Get the currently selected phrase type.
        Dim phraseType As Object = cbPhraseTypes.SelectedItem

        Dim ctrType As Object = cbControllerNames.SelectedItem
        ' Get all phrases (initiator or collector) for the selected controller type and phrase type.
        Dim phraseNameTbl As List(Of String)
        If chkShowAllPhrases.Checked Then
            phraseNameTbl = (From p In cListeners Where p.Type = phraseType Select p.Subject).Distinct.ToList()
        Else
            phraseNameTbl = (From p In cListeners Where p.Type = phraseType AndAlso p.Controller = ctrType Select p.Subject).Distinct.ToList()
        End If
        cbPhraseNames.DataSource = phraseNameTbl
    End Sub

End Class

' Loads the grammar helper window: it lists saved personal training phrases, binds the distinct
' controller contexts to one combo box and that context's interaction types to another, and fills
' the departure and arrival ICAO boxes from the GPS flight plan. It then keeps those boxes current
' through the flight plan changed event.
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.VisualBasic.CallType
Imports System.Speech
Imports System.Timers
Imports P2A2021.modGlobalSpeech

Partial Public Class frmGrammarHelper
    Inherits System.Windows.Forms.Form

    Public Property SynchContext As WindowsFormsSynchronizationContext

    ''' <summary>
    ''' Send blocks until the action has run on the UI thread, so SynchContext must be set before
    ''' any call.
    ''' </summary>
    Public Sub UIAction(Of T As Control)(ByVal control As T, ByVal Action As Action(Of Control))
        SynchContext.Send(Sub() Action(control), Nothing)
    End Sub
    Private ControllerInteractionSubjects As List(Of modGlobalSpeech.ControllerInteractionSubject)

    Private Sub frmGrammarHelper_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim lstControllerContexts As IEnumerable(Of ATCControllerType)
        ' Suppresses the selection handler while the controller combo box is being bound.
        CBoxUpdatesDisabled = True
        Dim PersonalTrainingPhrasesFilename As String
        PersonalTrainingPhrasesFilename = gGrammarDirectory & "MyPhrases.txt"
        lbPersonalTrainingPhrases.Items.Clear()
        If IO.File.Exists(PersonalTrainingPhrasesFilename) Then
            Dim ReadText As Object = IO.File.ReadAllLines(PersonalTrainingPhrasesFilename)
            ' Each line of the file, blank lines included, becomes one list item.
            For Each line In ReadText
                lbPersonalTrainingPhrases.Items.Add(line)
            Next
        End If
        ' Before Connect there is no session listener: the window's own gives the phrases.
        ControllerInteractionSubjects = If(gATCListener, myATCListener).ATCController.ControllerInteractionSubjects
        ControllerDefs = ControllerInteractionSubjects : GrmrMgr = ghData
        ' Distinct contexts, so subjects with contexts A, A, B give the list A, B.
        lstControllerContexts = ControllerInteractionSubjects.Select(Function(user) user.ControllerContext).Distinct()
        cbControllerNames.DataSource = lstControllerContexts.ToList
        ' Index 1 is chosen while updates are off, then index 0 with them on, so the handler sees
        ' a real change and fills cbPhraseTypes. This needs at least two distinct contexts.
        cbControllerNames.SelectedIndex = 1
        CBoxUpdatesDisabled = False
        cbControllerNames.SelectedIndex = 0

        ' Call signs are generated only while the list is still empty.
        If gValidCallSigns.Count = 0 Then
            GenerateValidCallSigns()
        End If

        gExecutablePath = IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
        gGrammarDirectory = gExecutablePath & "\Grammar\"
        IO.Directory.CreateDirectory(gGrammarDirectory)
        If gGPSFlightPlan IsNot Nothing Then
            If gGPSFlightPlan.DepartureAirport IsNot Nothing Then txtDepartICAO.Text = gGPSFlightPlan.DepartureAirport.ICAO_Code
            If gGPSFlightPlan.DestinationAirport IsNot Nothing Then txtArrivalICAO.Text = gGPSFlightPlan.DestinationAirport.ICAO_Code
        End If
        ' Each load adds another handler to the event.
        AddHandler gGPSFlightPlanChanged, AddressOf GPSFlightPlanChanged
    End Sub
    Private Sub GPSFlightPlanChanged(FlightPlan As FltPlan)
        ' A Nothing plan, or a missing airport, leaves the current text unchanged.
        If FlightPlan Is Nothing Then Exit Sub

        If FlightPlan.DepartureAirport IsNot Nothing Then txtDepartICAO.Text = FlightPlan.DepartureAirport.ICAO_Code
        If FlightPlan.DestinationAirport IsNot Nothing Then txtArrivalICAO.Text = FlightPlan.DestinationAirport.ICAO_Code
    End Sub

    Private Sub cbControllerNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbControllerNames.SelectedIndexChanged
        If Not CBoxUpdatesDisabled Then
            Dim lstInteractions As IEnumerable(Of SpeechInteractionType)

            Dim UserName As Object
            UserName = cbControllerNames.SelectedItem
            ' Keeps the subjects whose context equals the selected one, and their interaction
            ' types bind to cbPhraseTypes.
            Dim lstInteractionsFrom = From ControllerInteractionSubject In ControllerInteractionSubjects Where ControllerInteractionSubject.ControllerContext = UserName
            lstInteractions = lstInteractionsFrom.Select(Function(user) user.InteractionType).Distinct()
            cbPhraseTypes.DataSource = lstInteractions.ToList
        End If

    End Sub

End Class

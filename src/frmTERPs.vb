' Looks up airport procedure charts as PDFs and shows them in an embedded browser, and also offers
' a small web browser with saved sites. Setting the airport identifier, picking an identifier on
' the alpha pad, or changing the local-charts option leads to LoadChartChoices. That method picks
' the chart type in myChartType, highlights its button and calls LoadChartFiles. LoadChartFiles
' calls LoadChartSelection to fill cbChartList from a local folder tree or from the FAA procedures
' search page. It then opens the first entry through the list's commit handler. mbLoaded holds
' back reloads until the form has loaded, ICAO_Request and chartFiles cache the last remote
' lookup, and myURL keeps a local PDF so it can be shown again.
Imports System.IO
Imports System.Net.Http


Public Class frmTERPs
    ''' <summary>
    ''' Must be assigned before UIBindingSourceAction or UIAction is called; Send runs the delegate
    ''' on the UI thread and blocks the caller until it returns.
    ''' </summary>
    Public Property SynchContext As WindowsFormsSynchronizationContext
    ''' <summary>
    ''' Runs the action against the binding source on the UI thread, so worker threads can change
    ''' bound data without cross-thread access.
    ''' </summary>
    Sub UIBindingSourceAction(Of T As BindingSource)(ByVal control As T, Action As Action(Of BindingSource))
        SynchContext.Send(Sub()
                              Action.Invoke(control)
                          End Sub,
                          Nothing)
    End Sub

    ''' <summary>
    ''' Same as UIBindingSourceAction but for any control; the caller waits until the action has
    ''' run.
    ''' </summary>
    Sub UIAction(Of T As Control)(ByVal control As T, Action As Action(Of Control))
        SynchContext.Send(Sub()
                              Action.Invoke(control)
                          End Sub,
                          Nothing)
    End Sub

    ''' <summary>
    ''' Holds the saved browser sites; each change to the list is followed by Save so it persists.
    ''' </summary>
    Dim mURLMgr As New URLManager()
    ''' <summary>
    ''' Stays False until Load (with an identifier) or Shown runs; until then the ICAO_Code setter
    ''' only stores the value and sets the button text, without loading charts.
    ''' </summary>
    Dim mbLoaded As Boolean
    ''' <summary>
    ''' An identifier assigned before the form loaded is shown uppercased and its charts are loaded
    ''' at once; with none, loading waits for Shown or a later assignment.
    ''' </summary>
    Private Sub frmTerpPDF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not String.IsNullOrEmpty(ICAO_Code) Then
            btnSelectApt.BotText = ICAO_Code.ToUpper
            mbLoaded = True
            LoadChartChoices()
        End If
    End Sub

    ''' <summary>
    ''' mbLoaded is set first so later identifier changes reload charts. Restoring the checkbox
    ''' raises CheckedChanged when the stored value differs, which writes the setting back and may
    ''' reload the list.
    ''' </summary>
    Private Sub frmTerpPDF_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        mbLoaded = True
        chkLocalCharts.Checked = gAppDataMgr.GetBooleanValue("LocalChartsPage", False).Value
    End Sub

    ''' <summary>
    ''' Reloads each time the form becomes visible, so the list matches the current identifier and
    ''' chart type.
    ''' </summary>
    Private Sub frmTERPs_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then
            LoadChartChoices()
        End If
    End Sub
    Dim mCharts As New List(Of ChartInfo)

    Private mICAO_Code As String
    ''' <summary>
    ''' The setter copies the value to the button text as given (not uppercased); LoadChartChoices
    ''' reads the identifier from that button text.
    ''' </summary>
    Public Property ICAO_Code() As String
        Get
            Return mICAO_Code
        End Get
        Set(value As String)
            mICAO_Code = value
            btnSelectApt.BotText = value
            If mbLoaded Then
                LoadChartChoices()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only when the shared info object is an Airport. The button text changes but ICAO_Code does
    ''' not, so LoadChartChoices still needs a non-empty ICAO_Code to load anything.
    ''' </summary>
    Private Sub CopyHostAirportID()
        If TypeOf gInfoObject Is Airport Then
            btnSelectApt.BotText = gInfoObject.AirportData.GetAirportID()
            LoadChartChoices()
        End If
    End Sub

    ''' <summary>
    ''' Shows a chart (or clears the browser with Nothing). Mono's WebBrowser has no browser engine
    ''' and throws on every navigation: the chart is then not shown, and the chart list and buttons
    ''' go on working.
    ''' </summary>
    Private Sub NavigateChart(url As Uri)
        Try
            WebBrowser11.Url = url
        Catch ex As NullReferenceException
        End Try
    End Sub

    ''' <summary>
    ''' Cancel or an empty entry leaves everything unchanged. Otherwise the browser and myURL are
    ''' cleared so an earlier local file is not shown again, and assigning ICAO_Code reloads the
    ''' charts once mbLoaded is set.
    ''' </summary>
    Private Sub btnSelectApt_Click(sender As Object, e As EventArgs) Handles btnSelectApt.Click
        gDlgAlphaPad.Clear()
        If gDlgAlphaPad.ShowDialog() = DialogResult.OK Then
            If Not String.IsNullOrEmpty(gDlgAlphaPad.Value) Then
                NavigateChart(Nothing)
                myURL = Nothing
                layoutBrowse.Visible = False
                ICAO_Code = gDlgAlphaPad.Value.ToUpper
            End If
        End If
    End Sub
    ''' <summary>
    ''' Chart category chosen by the type buttons; values not matched below fall back to instrument
    ''' approaches.
    ''' </summary>
    Dim myChartType As ChartType
    ''' <summary>
    ''' Has two outcomes. With an identifier and a button text other than "Loc" (the marker
    ''' btnOpenFile_Click sets), it loads the list for myChartType and shows the type buttons.
    ''' Otherwise it empties the list, hides those buttons and shows myURL if there is one.
    ''' </summary>
    Private Sub LoadChartChoices()
        If Not String.IsNullOrEmpty(ICAO_Code) Then
            If btnSelectApt.BotText <> "Loc" Then
                ResetChartButtonColors()
                ' Highlights the button for the current type before loading, so the colour matches
                ' the list even when the load came from the identifier setter rather than a
                ' button.
                Select Case myChartType
                    Case ChartType.AirportDiagram
                        btnAirportDiagram.BackColor = Color.Lime
                        LoadChartFiles(btnSelectApt.BotText, ChartType.AirportDiagram)
                    Case ChartType.SID
                        btnSID.BackColor = Color.Lime
                        LoadChartFiles(btnSelectApt.BotText, ChartType.SID)
                    Case ChartType.STAR
                        btnSTAR.BackColor = Color.Lime
                        LoadChartFiles(btnSelectApt.BotText, ChartType.STAR)
                    Case ChartType.InstrumentApproach
                        btnInstAppr.BackColor = Color.Lime
                        LoadChartFiles(btnSelectApt.BotText, ChartType.InstrumentApproach)
                    Case ChartType.Info
                        btnInfo.BackColor = Color.Lime
                        LoadChartFiles(btnSelectApt.BotText, ChartType.Info)
                    Case Else
                        btnInstAppr.BackColor = Color.Lime
                        LoadChartFiles(btnSelectApt.BotText, ChartType.InstrumentApproach)
                End Select

                btnAirportDiagram.Visible = True
                btnSID.Visible = True
                btnSTAR.Visible = True
                btnInstAppr.Visible = True
                Exit Sub
            End If
        End If
        ' Path for no identifier or an opened local file: clears the list and hides the type
        ' buttons, since they have nothing to act on.
        cbChartList.DataSource = Nothing
        cbChartList.Text = "Select chart"

        btnAirportDiagram.Visible = False
        btnSID.Visible = False
        btnSTAR.Visible = False
        btnInstAppr.Visible = False
        ' myURL holds the last local PDF (opened by dialog or picked from a local folder); it is
        ' only shown while the form is visible.
        If Not myURL Is Nothing Then
            If Me.Visible Then NavigateChart(myURL)
        End If


    End Sub

    ''' <summary>
    ''' Persists the option first, then reloads when local mode is on or the identifier starts with
    ''' K or Y. Any other case, for example "EGLL" with local mode off, clears the list and browser
    ''' without a request.
    ''' </summary>
    Private Sub chkLocalCharts_CheckedChanged(sender As Object, e As EventArgs) Handles chkLocalCharts.CheckedChanged
        gAppDataMgr.SetBooleanValue("LocalChartsPage", chkLocalCharts.Checked, True)
        If ICAO_Code IsNot Nothing Then
            If chkLocalCharts.Checked OrElse {"K", "Y"}.Contains(ICAO_Code.First.ToString) Then
                LoadChartChoices()
                Exit Sub
            End If
        End If
        cbChartList.DataSource = Nothing
        NavigateChart(Nothing)

    End Sub


    ''' <summary>
    ''' Selecting index 0 in code does not raise SelectionChangeCommitted, so the handler is called
    ''' directly to show the first chart. With an empty list, chartsAreAvailable chooses the prompt
    ''' text.
    ''' </summary>
    Private Sub LoadChartFiles(ByVal ICAO As String, eChartType As ChartType)
        Me.WebBrowser11.Visible = True
        Me.WebBrowser11.Dock = DockStyle.Fill
        LoadChartSelection(ICAO, eChartType)

        If cbChartList.Items.Count > 0 Then
            cbChartList.SelectedIndex = 0
            cbChartList_SelectionChangeCommitted(cbChartList, New EventArgs)
        Else
            If chartsAreAvailable Then
                cbChartList.Text = "Display selected chart"
            Else
                cbChartList.Text = "No charts available"
            End If
        End If


    End Sub
    ''' <summary>
    ''' Identifier of the last remote download; a repeat lookup for the same identifier only filters
    ''' the cached chartFiles by type.
    ''' </summary>
    Dim ICAO_Request As String
    ''' <summary>
    ''' In local mode the list holds file names without extension, so the path is rebuilt as
    ''' folder/name.pdf and kept in myURL. In remote mode the item is a downloaded entry whose
    ''' Filename is read by late binding; navigation errors are ignored.
    ''' </summary>
    Private Sub cbChartList_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbChartList.SelectionChangeCommitted

        If chkLocalCharts.Checked Then
            If Not String.IsNullOrEmpty(ICAO_ChartFolder) Then
                Dim sfile = ICAO_ChartFolder & "/" & cbChartList.SelectedItem & ".pdf"
                myURL = New Uri(sfile)
                NavigateChart(myURL)
            End If
        Else
            If ICAO_Code IsNot Nothing Then

                Dim Uri = cbChartList.SelectedItem.Filename
                Try
                    WebBrowser11.Navigate(Uri)
                Catch ex As Exception
                    ex.ToString()
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' cardType names the local subfolder for each type: IA, APD, STAR, SID or Info. For example,
    ''' root "C:/Charts", identifier "KJFK" and an approach give the folder "C:/Charts/KJFK/IA".
    ''' </summary>
    Private Sub LoadChartSelection(ByVal ICAO As String, ByVal chartTitle As ChartType)
        'read pdf card names from terps website
        Dim selectedChartType As ChartType = chartTitle
        Dim sChartType As String = System.Enum.GetName(GetType(ChartType), selectedChartType)
        Dim cardType As String = ""
        Select Case sChartType
            Case "InstrumentApproach"
                sChartType = "_Approach"
                cardType = "IA"
            Case "AirportDiagram"
                sChartType = "Diagram_Airport"
                cardType = "APD"
            Case "STAR"
                sChartType = "STAR"
                cardType = "STAR"
            Case "SID"
                sChartType = "DP"
                cardType = "SID"
            Case "Info"
                sChartType = "Minimums_Takeoff"
                cardType = "Info"
        End Select

        ' Cleared before either source fills it, so a failed lookup leaves an empty list rather
        ' than the previous airport's charts.
        cbChartList.DataSource = Nothing

        If chkLocalCharts.Checked Then 'get charts locally from folder tree or network
            ICAO_ChartFolder = gTERPSPDFFileFolderPath & "/" & ICAO & "/" & cardType


            If Not String.IsNullOrEmpty(gTERPSPDFFileFolderPath) Then
                If IO.Directory.Exists(gTERPSPDFFileFolderPath & "/" & ICAO) Then
                    If Not String.IsNullOrEmpty(cardType) Then
                        ' Set once the airport folder exists. If the type subfolder is missing,
                        ' the method returns with an empty list and no message, and LoadChartFiles
                        ' shows "Display selected chart".
                        chartsAreAvailable = True

                        If Not IO.Directory.Exists(ICAO_ChartFolder) Then
                            Exit Sub
                        Else
                            ' Every file in the folder is listed by its name without extension,
                            ' whatever its type.
                            Dim fileList = (IO.Directory.EnumerateFiles(ICAO_ChartFolder).ToList)
                            Dim chartNameList As New List(Of String)
                            For Each fileName In fileList
                                chartNameList.Add(Path.GetFileNameWithoutExtension(fileName))

                            Next
                            Me.cbChartList.DataSource = chartNameList

                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' Reached when the root path is empty, the airport folder is missing or the type has
            ' no folder name.
            MsgBox("There are no local charts for " & ICAO & " in folder " & ICAO_ChartFolder & "." & vbCrLf & _
                   "Either uncheck 'local charts' to view charts on the internet or retrieve charts on network.",
                   MsgBoxStyle.MsgBoxSetForeground Or CType(262144, MsgBoxStyle), "No Local Charts")
            NavigateChart(Nothing)
            chartsAreAvailable = False
            cbChartList.Text = "No charts available"
        Else
            ' AndAlso binds tighter than OrElse, so this accepts four-letter codes starting with K
            ' or Y, or any three-letter code. "KSEA" and "SEA" pass; "EGLL" goes to the else
            ' branch.
            If ICAO.Length = 4 AndAlso {"K", "Y"}.Contains(ICAO.First.ToString) OrElse ICAO.Length = 3 Then 'get charts remotely from FAA
                Try
                    Dim Let_ICAO As String = ICAO.ToUpper
                    If Let_ICAO.Length > 4 Then
                        Exit Sub
                    End If

                    ' The cache key is set before the download, and chartFiles is replaced with a
                    ' new empty list before parsing.
                    If ICAO_Request <> Let_ICAO Then
                        ICAO_Request = Let_ICAO 'keep ICAO
                        Dim terpsSearchText As String = "https://www.faa.gov/air_traffic/flight_info/aeronav/procedures/search/?Ident=" & Let_ICAO
                        chartFiles = New List(Of PDFInfo)

                        'for which charts can we see the pdfs on terps
                        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                        Using client = New System.Net.WebClient
                            ' With no proxy the request bypasses the system proxy settings.
                            client.Proxy = Nothing
                            ' DownloadString runs synchronously on the calling thread, so the form
                            ' waits until the page arrives or the request throws.
                            Dim htmlCode As String = client.DownloadString(terpsSearchText)
                            ' The page shows this text when the identifier has no procedures; the
                            ' list is then left empty with the matching prompt.
                            If htmlCode.Contains("No charts available") Then 'bails here

                                cbChartList.DataSource = Nothing
                                cbChartList.Text = "No charts available"
                                chartsAreAvailable = False
                                Exit Sub
                            Else
                                chartsAreAvailable = True

                                ' Parsing starts at the first "<h3>". Each "output" search moves i
                                ' one past its match, and the following "h4" searches start from
                                ' there. With no "<h3>", IndexOf returns -1 and Substring throws,
                                ' which the outer Catch absorbs.
                                htmlCode = htmlCode.Substring(htmlCode.IndexOf("<h3>"))
                                Dim i As Integer = htmlCode.IndexOf("output") + 1
                                Dim sRegion As String = htmlCode.Substring(i, htmlCode.IndexOf(",", i) - i).Trim
                                i = htmlCode.IndexOf("output", i) + 1
                                Dim sIndex As String = htmlCode.Substring(i, htmlCode.IndexOf(",", i) - i).Trim

                                Dim iTitleStart As Integer = htmlCode.IndexOf("h4", i)
                                Dim iLastTitleStart As Integer = htmlCode.IndexOf("h4", i)

                                Dim iTitleEnd As Integer = 0
                                Dim i1 As Integer = 0
                                'create the Info chart file if there is one
                                If iTitleStart < iLastTitleStart Then
                                    Dim i2 = htmlCode.IndexOf("</td>", iTitleStart)
                                    Dim pdf = htmlCode.Substring(iTitleStart, i2 - iTitleStart + 4)
                                    Dim pdfInfoInsert As New PDFInfo
                                    pdfInfoInsert.url = pdf.Substring(9, pdf.IndexOf(".pdf", 10) - 9).Replace("%20", " ")
                                    iTitleEnd = pdf.IndexOf(">") + 1
                                    pdfInfoInsert.Name = pdf.Substring(iTitleEnd, pdf.IndexOf("<", iTitleEnd) - iTitleEnd)
                                    pdfInfoInsert.Type = 1
                                    chartFiles.Add(pdfInfoInsert)
                                    iTitleStart = htmlCode.IndexOf("h4", iTitleEnd + iTitleStart)

                                End If
                                Dim sPdfType As String

                                '<h4>STAR
                                '<td><a href="avn/nfdc/28DaySub
                                Do While iLastTitleStart > -1
                                    ' Each "h4" match marks a section heading; its text, taken
                                    ' from four characters past the match up to the next "</h4",
                                    ' decides the chart type of the entries that follow.
                                    Dim iEndPDFStart As Integer = htmlCode.IndexOf("h4", iTitleStart)
                                    sPdfType = htmlCode.Substring(iLastTitleStart + 4, htmlCode.IndexOf("</h4", iLastTitleStart + 4) - iLastTitleStart - 4)

                                    Dim cardti As ChartType
                                    ' ODP and unknown headings count as Info, DP as SID and IAP as
                                    ' instrument approaches.
                                    Select Case sPdfType
                                        Case "ODP"
                                            cardti = ChartType.Info ' ("Info")
                                        Case "STAR"
                                            cardti = ChartType.STAR
                                        Case "DP"
                                            cardti = ChartType.SID ' ("SID")
                                        Case "IAP"
                                            cardti = ChartType.InstrumentApproach ' ("Approach")
                                        Case Else
                                            cardti = ChartType.Info ' ("Info")
                                    End Select

                                    iTitleStart = htmlCode.IndexOf("h4", iLastTitleStart)
                                    iLastTitleStart = htmlCode.IndexOf("h4", iTitleEnd + iTitleStart)
                                    ' Each entry runs from an "h4" match to the next "</td>". The
                                    ' link is read from offset 9 up to ".pdf", with "%20" turned
                                    ' into spaces, and the name is the text between the first ">"
                                    ' and the next "<". The loop ends when no further "h4" is
                                    ' found.
                                    Do While iTitleStart > -1
                                        Dim i2 As Integer = htmlCode.IndexOf("</td>", iTitleStart)
                                        Dim pdf = htmlCode.Substring(iTitleStart, i2 - iTitleStart + 4)
                                        Dim pdfEntry As New PDFInfo

                                        pdfEntry.Type = cardti
                                        pdfEntry.url = pdf.Substring(9, pdf.IndexOf(".pdf", 10) - 9).Replace("%20", " ")
                                        iTitleEnd = pdf.IndexOf(">") + 1
                                        pdfEntry.Name = pdf.Substring(iTitleEnd, pdf.IndexOf("<", iTitleEnd) - iTitleEnd)
                                        chartFiles.Add(pdfEntry)
                                        i1 = htmlCode.IndexOf("h4", iTitleEnd + iTitleStart)
                                        iTitleStart = htmlCode.IndexOf("h4", iTitleEnd + iTitleStart)
                                        If i1 = -1 Or i1 < iTitleStart Then
                                            Exit Do
                                        End If
                                    Loop

                                Loop
                            End If


                        End Using
                    End If
                    ' Keeps only entries of the requested type; a cached lookup starts here
                    ' without downloading again.
                    Dim aptfiles = From f In chartFiles
                                   Where f.Type = selectedChartType

                    Dim newlist = aptfiles.Select(Function(x) x).ToList

                    ' The list is bound to whole entries shown by Name, so the commit handler gets
                    ' an entry rather than a string.
                    Me.cbChartList.DataSource = newlist
                    Me.cbChartList.DisplayMember = "Name"

                Catch ex As Exception
                    ' Any network or parsing failure is absorbed, leaving the list empty;
                    ' LoadChartFiles then shows the prompt for the current chartsAreAvailable.
                    Dim m = ex.Message
                End Try
            Else
                ' Identifiers that fail the format check get no request, just an empty list and
                ' cleared browser.
                ResetChartButtonColors()
                Me.cbChartList.DataSource = Nothing
                NavigateChart(Nothing)
                cbChartList.Text = "No charts available"
                chartsAreAvailable = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends a request accepting any media type and returns the body only for a success status, ""
    ''' otherwise; network exceptions reach the caller.
    ''' </summary>
    Private Async Function GetWebPageAsync(ByVal sUrl As String) As Task(Of String)
        Using client As New HttpClient
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New System.Net.Http.Headers.MediaTypeWithQualityHeaderValue("*/*"))
            Dim response As HttpResponseMessage = Await client.GetAsync(sUrl)
            If response.IsSuccessStatusCode Then
                Return Await response.Content.ReadAsStringAsync()
            Else
                Return ""
            End If
        End Using
    End Function

    ''' <summary>
    ''' Folder of the current airport and type in local mode; set by LoadChartSelection and read
    ''' when a chart is picked.
    ''' </summary>
    Private ICAO_ChartFolder As String
    Private IcaoChart As String
    Dim mChartImage As Image
    ''' <summary>
    ''' Every entry from the last remote download, of all types; filtered per type on each load.
    ''' </summary>
    Dim chartFiles As List(Of PDFInfo)
    ''' <summary>
    ''' Starts True so the first empty list reads "Display selected chart" until a lookup decides
    ''' otherwise.
    ''' </summary>
    Dim chartsAreAvailable As Boolean = True
    Dim myURL As Uri
    Dim mZoomStep As Integer = 10

    ''' <summary>
    ''' If the last chosen file lies under the shared chart folder (substring match), the dialog
    ''' reopens in that file's folder; otherwise it starts at the shared chart folder.
    ''' </summary>
    Private Sub btnOpenFile_Click(sender As Object, e As EventArgs) Handles btnOpenFile.Click
        dlgOpenFile.Filter = "Adobe PDF | *.pdf"

        If Not String.IsNullOrEmpty(gTERPFolder) Then
            If dlgOpenFile.FileName.Contains(gTERPFolder) Then
                dlgOpenFile.InitialDirectory = Path.GetDirectoryName(dlgOpenFile.FileName)
            Else
                dlgOpenFile.InitialDirectory = gTERPFolder
            End If
        End If
        If dlgOpenFile.ShowDialog = DialogResult.OK Then
            Dim sFile = dlgOpenFile.FileName
            myURL = New Uri(sFile)
            ' The "Loc" marker sends LoadChartChoices down its fallback path, which hides the type
            ' buttons and shows myURL.
            btnSelectApt.BotText = "Loc"
            LoadChartChoices()
        End If

    End Sub

    Private Sub btnSaveFile_Click(sender As Object, e As EventArgs) Handles btnSaveFile.Click
        WebBrowser11.ShowSaveAsDialog()
    End Sub

    ''' <summary>
    ''' Each type button clears the browser and the browse panel, records the type and reloads;
    ''' LoadChartChoices resets and re-highlights the buttons itself.
    ''' </summary>
    Private Sub btnApt_Click(sender As Object, e As EventArgs) Handles btnAirportDiagram.Click
        layoutBrowse.Visible = False
        NavigateChart(Nothing)
        ResetChartButtonColors()
        btnAirportDiagram.BackColor = Color.Lime
        myChartType = ChartType.AirportDiagram
        LoadChartChoices()
    End Sub

    Private Sub btnStar_Click(sender As Object, e As EventArgs) Handles btnSTAR.Click
        layoutBrowse.Visible = False
        NavigateChart(Nothing)
        ResetChartButtonColors()
        Me.btnSTAR.BackColor = Color.Lime
        myChartType = ChartType.STAR
        LoadChartChoices()
    End Sub

    Private Sub btnSid_Click(sender As Object, e As EventArgs) Handles btnSID.Click
        layoutBrowse.Visible = False
        NavigateChart(Nothing)
        ResetChartButtonColors()
        btnSID.BackColor = Color.Lime
        myChartType = ChartType.SID
        LoadChartChoices()
    End Sub

    Private Sub btnAppr_Click(sender As Object, e As EventArgs) Handles btnInstAppr.Click
        layoutBrowse.Visible = False
        NavigateChart(Nothing)
        ResetChartButtonColors()
        btnInstAppr.BackColor = Color.Lime
        myChartType = ChartType.InstrumentApproach
        LoadChartChoices()
    End Sub

    ''' <summary>
    ''' No highlight is set here; LoadChartChoices colours btnInfo for the Info type.
    ''' </summary>
    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        layoutBrowse.Visible = False
        NavigateChart(Nothing)
        ResetChartButtonColors()
        myChartType = ChartType.Info
        LoadChartChoices()

    End Sub
    ''' <summary>
    ''' Black marks an unselected button and lime the selected one; the browse button is reset with
    ''' the chart buttons.
    ''' </summary>
    Private Sub ResetChartButtonColors()
        btnInfo.BackColor = Color.Black
        btnAirportDiagram.BackColor = Color.Black
        btnSTAR.BackColor = Color.Black
        btnSID.BackColor = Color.Black
        btnInstAppr.BackColor = Color.Black
        btnBrowse.BackColor = Color.Black

    End Sub

#Region "url manager"

    ''' <summary>
    ''' Rebuilds the site list from the manager; items are URLObject instances shown by Name.
    ''' </summary>
    Public Sub RefreshBrowserSites()
        cbSavedSites.Items.Clear()

        cbSavedSites.Items.AddRange(mURLMgr.URL_List.ToArray)
        cbSavedSites.DisplayMember = "Name"
        Dim bVisible As Boolean = layoutBrowse.Visible

    End Sub

    ''' <summary>
    ''' With a page open, the saved site whose URL string matches is selected. With none, the first
    ''' saved site is opened and its name shown. URL is read by late binding.
    ''' </summary>
    Public Sub RefreshBrowserView()
        If WebBrowser11.Url IsNot Nothing Then
            Dim myobject = (From o In cbSavedSites.Items.Cast(Of Object)
                            Where o.URL = WebBrowser11.Url.ToString()).Select(Function(o) o).FirstOrDefault
            If myobject IsNot Nothing Then
                cbSavedSites.SelectedItem = myobject
            End If
        Else
            If cbSavedSites.Items.Count > 0 Then
                cbSavedSites.SelectedIndex = 0
                WebBrowser11.Url = New Uri(cbSavedSites.SelectedItem.URL)
                txtSiteName.Text = cbSavedSites.SelectedItem.Name
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both fields are required. A known URL is renamed, then removed and re-added so the list
    ''' shows the new name; an unknown one becomes a new site. The local myURL shadows the form's
    ''' field of the same name, which stays unchanged.
    ''' </summary>
    Private Sub btnSaveSite_Click(sender As Object, e As MouseEventArgs) Handles btnSaveSite.Click
        Dim sURL As String = txtURL.Text
        Dim sName As String = txtSiteName.Text
        If Not String.IsNullOrEmpty(sURL) AndAlso Not String.IsNullOrEmpty(sName) Then
            Dim myURL As URLObject = mURLMgr.getURLByURL(sURL)
            If myURL IsNot Nothing Then
                myURL.Name = sName
                cbSavedSites.Items.Remove(myURL)
                cbSavedSites.Items.Add(myURL)
                cbSavedSites.SelectedItem = myURL
            Else
                myURL = New URLObject
                myURL.Name = sName
                myURL.URL = sURL
                mURLMgr.AddURL(myURL)
                cbSavedSites.Items.Add(myURL)
                cbSavedSites.SelectedItem = myURL
            End If
            cbSavedSites.DisplayMember = "Name"
            mURLMgr.Save()
        Else
            Dim iResult = MsgBox("Please enter URL and Name of site", CType(262144, MsgBoxStyle), "Save Failed")
        End If

    End Sub

    ''' <summary>
    ''' Removes the site from the manager and saves before removing it from the list, then selects
    ''' the first remaining site if any.
    ''' </summary>
    Private Sub btnDeleteSite_Click(sender As Object, e As MouseEventArgs) Handles btnDeleteSite.Click
        If cbSavedSites.SelectedItem IsNot Nothing Then
            mURLMgr.DeleteURL(CType(cbSavedSites.SelectedItem, URLObject))
            mURLMgr.Save()
            cbSavedSites.Items.Remove(cbSavedSites.SelectedItem)
            If cbSavedSites.Items.Count > 0 Then
                cbSavedSites.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the chosen site; a malformed stored URL makes the Uri constructor throw here.
    ''' </summary>
    Private Sub cbSavedSite_SelectionChangeCommited(sender As Object, e As EventArgs) Handles cbSavedSites.SelectionChangeCommitted
        WebBrowser11.Url = New Uri(cbSavedSites.SelectedItem.URL)
    End Sub

    Private Sub txtURL_OnKeyDown(sender As Object, e As KeyEventArgs) Handles txtURL.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                Dim sURL As String = txtURL.Text
                Select Case Strings.Left(sURL, 7)
                    Case "http://"
                    Case Else
                        Select Case Strings.Left(sURL, 8)
                            Case "https://"

                            Case Else
                                sURL = "http://" & sURL

                        End Select

                End Select
                WebBrowser11.Url = New Uri(sURL)

                txtSiteName.Text = ""
                cbSavedSites.SelectedIndex = -1
            Catch ex As Exception
                Dim iResult = MsgBox("Please enter a valid URL", CType(262144, MsgBoxStyle))
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Keeps the address box and the site selection in step with every completed navigation,
    ''' including back, forward and chart loads.
    ''' </summary>
    Private Sub WebBrowser_OnNavigated(sender As Object, e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser11.Navigated
        txtURL.Text = WebBrowser11.Url.ToString
        If WebBrowser11.Url IsNot Nothing Then
            Dim myobject = (From o In cbSavedSites.Items.Cast(Of Object)
                           Where o.URL = WebBrowser11.Url.ToString()).Select(Function(o) o).FirstOrDefault
            If myobject IsNot Nothing Then
                cbSavedSites.SelectedItem = myobject
                txtSiteName.Text = cbSavedSites.SelectedItem.Name
            Else
                txtSiteName.Text = ""
                cbSavedSites.SelectedIndex = -1
            End If
        Else
            cbSavedSites.SelectedIndex = -1
            txtSiteName.Text = ""
        End If
    End Sub
    Private bBrowserOn As Boolean
    ''' <summary>
    ''' Each click toggles the panel. Turning it on clears the browser, refills the site list and
    ''' lets RefreshBrowserView select or open a saved site.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As Object, e As MouseEventArgs) Handles btnBrowse.Click
        bBrowserOn = Not bBrowserOn
        If bBrowserOn Then
            btnBrowse.BackColor = Color.Lime
            WebBrowser11.Url = Nothing
            RefreshBrowserSites()
            RefreshBrowserView()
            layoutBrowse.Visible = True
        Else
            layoutBrowse.Visible = False
            btnBrowse.BackColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' GoBack returns False when there is no earlier page; the result is not used.
    ''' </summary>
    Private Sub btnBrowserBack_Click(sender As Object, e As MouseEventArgs) Handles btnBrowserBack.Click
        Dim bResult = WebBrowser11.GoBack
    End Sub
    Private Sub btnBrowserForward_Click(sender As Object, e As MouseEventArgs) Handles btnBrowserForward.Click
        WebBrowser11.GoForward()
    End Sub


    ''' <summary>
    ''' Zoom works by sending Ctrl with the numpad plus key; SendKeys goes to the focused control,
    ''' so the browser is focused first.
    ''' </summary>
    Private Sub btnZoomIn_Click(sender As Object, e As EventArgs) Handles btnZoomIn.Click
        WebBrowser11.Focus()
        SendKeys.Send("^({ADD})")
    End Sub

    Private Sub btnZoomOut_Click(sender As Object, e As EventArgs) Handles btnZoomOut.Click
        WebBrowser11.Focus()
        SendKeys.Send("^({SUBTRACT})")
    End Sub


    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click

    End Sub

    Private Sub btnDeleteSite_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteSite.Click
    End Sub

    Private Sub btnSaveSite_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveSite.Click
    End Sub

    Private Sub btnBrowserForward_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowserForward.Click
    End Sub

    Private Sub btnBrowserBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowserBack.Click
    End Sub

#End Region

End Class

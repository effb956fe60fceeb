''' <summary>
''' A dialog for editing the shared call sign in gCallSign: its kind (airline, GA or military),
''' heavy flag, flight or tail number and airline. On load it fills the controls from gCallSign;
''' with the airline option on, an ICAO code plus Enter lists the matching entries from Airlines.
''' The radio handlers write gCallSign.Type as soon as an option is picked. Saving persists each
''' field through gAppDataMgr and reloads gCallSign. It then refreshes the aircraft and the ATC
''' grammars, raises gOnCallSignChanged and closes with OK.
''' </summary>
Public Class frmCallSign

    Private Sub btnSaveCallSign_Click(sender As Object, e As EventArgs) Handles btnSaveCallSign.Click
        ' The type comes from gCallSign.Type, already set by the radio handlers, and is stored as
        ' its integer in text form; the other fields are copied from the controls below.
        gAppDataMgr.SetValue(CallSignSettingKey.CallSignType, CStr(CInt(gCallSign.Type)), True)

        gCallSign.IsHeavy = chkHeavy.Checked
        gAppDataMgr.SetBooleanValue(CallSignSettingKey.IsHeavy, chkHeavy.Checked, True)

        gCallSign.Call_Sign = txtAirlineMfg.Text
        gAppDataMgr.SetValue(CallSignSettingKey.Call_Sign, gCallSign.Call_Sign, True)

        gCallSign.FlightTailNumber = txtFlightTailNumber.Text
        gAppDataMgr.SetValue(CallSignSettingKey.FlightTailNumber, gCallSign.FlightTailNumber, True)

        ' Only the airline type keeps a code; for GA or military both the object and the stored
        ' setting are blanked so an old code is not reused.
        If gCallSign.Type = CallSignType.Airline Then
            gCallSign.AirlineCode = txtAirlineCode.Text.ToUpper
            gAppDataMgr.SetValue(CallSignSettingKey.AirlineCode, gCallSign.AirlineCode, True)
        Else
            gCallSign.AirlineCode = ""
            gAppDataMgr.SetValue(CallSignSettingKey.AirlineCode, "", True)
        End If

        'now load it...
        gCallSign.Load()

        ' The aircraft is re-initialised only when both the simulator and aircraft objects exist.
        If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
            gAcft.InitCallSign()
        End If

        If gATCListener IsNot Nothing Then
            gATCListener.ReloadGrammars(False)
        End If

        gOnCallSignChanged(gCallSign)

        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub txtAirlineCode_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAirlineCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            SearchAirline()
        End If
    End Sub

    Private Sub SearchAirline()
        Dim id As String = txtAirlineCode.Text.ToUpper

        ' clear display
        chklistAirlineSelect.Items.Clear()
        ' An empty code leaves the list cleared and runs no search.
        If String.IsNullOrEmpty(id) = False Then
            ' The match is exact on the upper-cased text, so typing "abc" looks for "ABC".
            Dim matches = From a As Airline In Airlines
                          Where a.ICAO_Code = id
                          Select a

            chklistAirlineSelect.Items.AddRange(
                matches.ToArray)

            chklistAirlineSelect.DisplayMember = NameOf(Airline.DisplayName)

            ' Only a single match is checked and applied automatically; with several, the user
            ' must check one, which is handled in chklistAirlineSelect_SelectedIndexChanged.
            If chklistAirlineSelect.Items.Count = 1 Then
                chklistAirlineSelect.SetItemChecked(0, True)
                txtAirlineMfg.Text = chklistAirlineSelect.Items(0).DisplayName
                gAirlineCode = id
                gCallSign.Airline = CType(chklistAirlineSelect.Items(0), Airline)
            End If
        End If
    End Sub

    Private Sub chklistAirlineSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chklistAirlineSelect.SelectedIndexChanged
        ' The selected row is used only if it is checked; unchecking clears the name and
        ' gAirlineCode but leaves gCallSign.Airline unchanged.
        If chklistAirlineSelect.CheckedIndices.Contains(chklistAirlineSelect.SelectedIndex) Then
            txtAirlineMfg.Text = chklistAirlineSelect.Items(chklistAirlineSelect.SelectedIndex).DisplayName
            gAirlineCode = chklistAirlineSelect.Items(chklistAirlineSelect.SelectedIndex).ICAO_Code
            gCallSign.Airline = chklistAirlineSelect.SelectedItem
        Else
            txtAirlineMfg.Text = ""
            gAirlineCode = ""
        End If

    End Sub

    Private Sub rbCST_Airline_CheckedChanged(sender As Object, e As EventArgs) Handles rbCST_Airline.CheckedChanged
        If rbCST_Airline.Checked Then
            gbAirlineLookup.Visible = True
            gCallSign.Type = CallSignType.Airline
        Else
            ' Leaving the airline option only hides the lookup; the newly chosen option's handler
            ' sets the type.
            gbAirlineLookup.Visible = False
        End If
    End Sub

    Private Sub rbCST_GA_CheckedChanged(sender As Object, e As EventArgs) Handles rbCST_GA.CheckedChanged
        If rbCST_GA.Checked Then
            gCallSign.Type = CallSignType.GA
        End If
    End Sub

    Private Sub rbCST_Military_CheckedChanged(sender As Object, e As EventArgs) Handles rbCST_Military.CheckedChanged
        If rbCST_Military.Checked Then
            gCallSign.Type = CallSignType.Military
        End If
    End Sub


    Private Sub frmCallSign_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If gCallSign IsNot Nothing Then
            ' Case Else covers GA and any other type value.
            Select Case gCallSign.Type
                Case CallSignType.Airline
                    rbCST_Airline.Checked = True
                    txtAirlineCode.Text = gCallSign.AirlineCode
                    SearchAirline()
                    gbAirlineLookup.Visible = True
                Case CallSignType.Military
                    rbCST_Military.Checked = True
                    gbAirlineLookup.Visible = False
                Case Else
                    rbCST_GA.Checked = True
                    gbAirlineLookup.Visible = False
            End Select

            chkHeavy.Checked = gCallSign.IsHeavy
            txtFlightTailNumber.Text = gCallSign.FlightTailNumber
            ' For the airline type this repeats the search done above, and for other types it
            ' still runs if a code is stored.
            If String.IsNullOrEmpty(gCallSign.AirlineCode) = False Then
                txtAirlineCode.Text = gCallSign.AirlineCode
                SearchAirline()
            End If
            ' Call_Sign is set last, so it replaces any airline name the search wrote into
            ' txtAirlineMfg.
            txtAirlineMfg.Text = gCallSign.Call_Sign
        End If
    End Sub
End Class

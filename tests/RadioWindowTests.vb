Imports P2A2021

Public Class RadioWindowTests

    ' The radio window's search: by ICAO code it lists Oakland's controllers; the nearest
    ' search for towers around the aircraft parked at San Francisco lists San Francisco and
    ' Oakland Tower, nearest first; for approach, NorCal Approach.
    <Fact>
    Public Sub SearchListsControllersByICAOAndNearest()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Using frm As New frmComFreq
                        frm.Show()
                        frm.PanelBot.Visible = True ' as the Find button shows the search panel
                        frm.txtICAO.Text = "KOAK"
                        frm.btnSearchICAO.PerformClick()
                        Assert.Equal(6, frm.bsControllers.Count)

                        frm.cbFreqType.SelectedItem = "TWR"
                        frm.btnSearchNearest.PerformClick()
                        Assert.Equal({"San Francisco Tower", "Oakland Tower"}, frm.bsControllers.Cast(Of ATCController).Select(Function(c) c.Name))

                        frm.cbFreqType.SelectedItem = "Approach"
                        frm.btnSearchNearest.PerformClick()
                        Assert.Equal({"NorCal Approach"}, frm.bsControllers.Cast(Of ATCController).Select(Function(c) c.Name).Distinct)
                    End Using
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' The controller's bearing and distance to an airport (the cleared-for-approach call) is a
    ' sentence: from the aircraft parked at San Francisco, so many miles southwest of Oakland.
    <Fact>
    Public Sub BearingAndDistanceToAnAirportIsASentence()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Dim oakland = FlightData.GetAirport("KOAK")
                    Assert.Equal(SpokenDistance(gAcft(oakland.Position)) & " miles, Southwest of " & oakland.SpokenName & ".",
                                 gAcft.GetBearingAndDistanceToAirport(oakland))
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub
End Class

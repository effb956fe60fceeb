' Opens the frequency editor on San Francisco's controllers inside RunWithin and renames the
' current one through its bound name box. It saves with the form's own button, then reads the
' controller back by Id through a new P2ADataModelContainer, so the check sees what reached the
' database rather than what the form holds.
Imports P2A2021

Public Class ControllerEditorTests

    ' A controller renamed in the controller editor and saved is in the database the next
    ' time the program opens it.
    <Fact>
    Public Sub RenamedControllerIsSavedToTheDatabase()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim ctlrId As Integer, oldName As String = Nothing
                Try
                    Using frm As New frmEditFreq
                        frm.CurrentAirportID = FlightData.GetAirport("KSFO", True, True).Id
                        frm.Show()
                        Dim ctlr = CType(frm.bsControllers.Current, ATCController)
                        ctlrId = ctlr.Id
                        oldName = ctlr.Name
                        frm.txtName.Text = "Renamed Tower"
                        ' Setting Text from code does not push the value into the bound controller
                        ' by itself, so WriteValue does it before the save.
                        frm.txtName.DataBindings("Text").WriteValue()
                        frm.btnSaveController.PerformClick()
                    End Using
                    Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                        Assert.Equal("Renamed Tower", db.ATCControllers.Find(ctlrId).Name)
                    End Using
                Finally
                    ' oldName is set only once a controller was read, so the restore runs only
                    ' then, putting the database back as the test found it.
                    If oldName IsNot Nothing Then
                        Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                            db.ATCControllers.Find(ctlrId).Name = oldName
                            db.SaveChanges()
                        End Using
                    End If
                End Try
            End Sub)
    End Sub
End Class

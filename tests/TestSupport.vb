''' <summary>
''' Runs a test body on its own STA thread and fails the test when it does not finish in time:
''' the program shows a message box on some error paths, which would otherwise block the run.
''' </summary>
Friend Module TestSupport
    Friend Sub RunWithin(seconds As Integer, body As Action)
        Dim failure As Exception = Nothing
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              body()
                                          Catch ex As Exception
                                              failure = ex
                                          End Try
                                      End Sub) With {.IsBackground = True}
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        If Not t.Join(seconds * 1000) Then Throw New TimeoutException("blocked (a message box?) after " & seconds & " s")
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub
End Module

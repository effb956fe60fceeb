Partial Public Class Controller

    ''' <summary>
    ''' sends the phrase to the SpeechPump
    ''' </summary>
    ''' <param name="parResponder">the speaker</param>
    ''' <param name="parInput">subject callsign</param>
    ''' <param name="parOutput">sentense to speak</param>
    Private Async Function PushExchange(parResponder As String, parInput As String, parOutput As String) As Task

        'add  the subject if any and is not already part of the input   
        If Not gATCFlt.CallSignIsValid(parInput.Replace(My.Resources.prefixUser, "").Trim) Then
            ' Input holding only the user prefix counts as empty and gets no callsign.
            Select Case Not String.IsNullOrEmpty(parInput.Replace(My.Resources.prefixUser, "").Trim)
                Case True
                    If Not gATCFlt.PhraseContainsValidCallSign(parInput) Then
                        ' Input gets the prefix and user callsign appended at its end.
                        parInput = parInput & My.Resources.prefixUser & gATCListener.ATCController.ATC.PreferredSpokenUserCallSign
                    End If
            End Select
        End If
        'add the subject if any and is not already part of the output            
        If Not gATCFlt.CallSignIsValid(parOutput) Then
            Select Case Not String.IsNullOrEmpty(parOutput)
                Case True
                    If Not gATCFlt.PhraseContainsValidCallSign(parOutput) Then
                        ' Output gets the callsign in front instead; empty output stays empty.
                        parOutput = gATCFlt.SpokenCallSign & parOutput
                    End If
            End Select
        End If

        'Add exchange object to the exchange pouch 
        Dim ex As New SpeechExchange(parResponder, parOutput, parInput, isFollowMe)

        'reset fm flag
        If isFollowMe Then isFollowMe = False
        ' ex was built before the reset, so only it receives the follow-me state.
        AddToExchangeQueue(ex)

    End Function

End Class

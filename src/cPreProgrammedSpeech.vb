''' <summary>
''' Plain data holders: a name/value pair, and an exchange pairing a controller phrase with a
''' suggested pilot reply for one call sign.
''' </summary>
Public Class SayItValue
    Property Name As String
    Property Value As String
End Class

Public Class SpeechExchange
    Property CallSign As String
    Property ATCSpeech As String 'What the ATC controller says to the pilot
    Property SuggestedResponse As String 'Suggestet pilot response
    Property InitialContactResponse As Boolean
    ''' <summary>
    ''' Omitting InitialContact leaves InitialContactResponse False.
    ''' </summary>
    Sub New(CallSign As String, ATCSpch As String, SugRes As String, Optional InitialContact As Boolean = False)
        Me.CallSign = CallSign
        ATCSpeech = ATCSpch
        SuggestedResponse = SugRes
        InitialContactResponse = InitialContact
    End Sub

    ''' <summary>
    ''' Each instance starts with its own empty list.
    ''' </summary>
    Property LongHandledTriggersToAdd As New List(Of String)
End Class

Partial Public Class SpeechExchange

    ''' <summary>The pilot stays on the frequency after this exchange (no handoff in it).</summary>
    Public Property isStay As Boolean

End Class

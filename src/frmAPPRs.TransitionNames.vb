''' <summary>
''' Names in the approach chooser's transition list and the via of direct legs.
''' </summary>
Partial Public Class frmAPPRs
    ''' <summary>
    ''' First list entry: the approach without a transition.
    ''' </summary>
    Private Const APPR_TRANS_NONE As String = "None"
    ''' <summary>
    ''' Prefix of the second entry, vectors to the approach's first fix (it must start with
    ''' "VECTOR", which the selection tests).
    ''' </summary>
    Private Const VECTORS_TO_FINAL As String = "VECTORS TO "
    Private Const sDirectTo As String = "DCT"
End Class

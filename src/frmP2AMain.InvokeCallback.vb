' Gives the form a private parameterless delegate type, InvokeCallback, with no return value.
Partial Public Class frmP2AMain
    Inherits Form

    Private Delegate Sub InvokeCallback()
End Class

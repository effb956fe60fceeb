' Reports, as a bindable boxed Boolean, whether gRadioStack currently holds any object.
Imports System.ComponentModel

Public Class SimStatus
    <Bindable(True)>
    Public ReadOnly Property RadioStackAvailable As Object
        Get
            Return gRadioStack IsNot Nothing
        End Get
    End Property
End Class

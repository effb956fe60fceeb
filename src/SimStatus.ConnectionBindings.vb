Imports System.ComponentModel

''' <summary>
''' Connection state for the main window's bindings (bsSimStatus). P2ASimulatorFSUIPC is a
''' SimStatus, so the binding source may hold either the idle status or the live simulator link.
''' </summary>
Partial Public Class SimStatus

    <Bindable(True)>
    Public Overridable Property IsConnected As Boolean

    ''' <summary>Title colour of the COM/NAV buttons: white while the radios have power, else gray.</summary>
    <Bindable(True)>
    Public Overridable ReadOnly Property ComNavBtnColor As Color
        Get
            Return If(gRadioStack IsNot Nothing AndAlso gRadioStack.IsOperative, Color.White, Color.Gray)
        End Get
    End Property

End Class

''' <summary>
''' The plan is the owner its own message boxes name (MessageBox.Show(Me, ...)); it has no window,
''' so it lends the program's open window (none: no owner).
''' </summary>
Partial Public Class FltPlan
    Implements IWin32Window

    <Xml.Serialization.XmlIgnore>
    Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
        Get
            Dim f As Form = If(Form.ActiveForm, Application.OpenForms.Cast(Of Form).FirstOrDefault)
            Return If(f Is Nothing, IntPtr.Zero, f.Handle)
        End Get
    End Property

End Class

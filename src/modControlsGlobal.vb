' Globals shared across the program: the current info object and its change event, a hotkey
' restored from stored settings, a numeric pad dialog and a status object.
Imports System.Windows.Forms

Public Module modControlsGlobal
	Public gInfoObject As Object
	Public Event gInfoObjectChanged(ByVal Obj As Object)

	Public gMiniKey As New simHotKey
    Public dlgNumericPad As New dlgNumPad()
	Public gSimStatus As New SimStatus

	Public Sub gInitMiniKey()
		Dim gMiniKeyCode As Double
		Dim gMiniKeyModifiers As Integer

		If Not gMiniKey Is Nothing Then
			' Val returns 0 for empty or non-numeric text, so a missing setting gives key code 0.
			gMiniKeyCode = Val(gAppDataMgr.GetValue("MiniKeyValue", ""))
			gMiniKeyModifiers = CInt(Val(gAppDataMgr.GetValue("MiniKeyModifier", "")))
			gMiniKey.RegisterHotKey(CType(CInt(gMiniKeyCode), Keys), CType(gMiniKeyModifiers, ModifierKeys), True)
		End If
	End Sub

	Public Sub RaiseInfoObjectChangedEvent(ByVal Obj As Object)
		' The value is assigned before raising the event, so handlers that read gInfoObject see
		' the new value.
		gInfoObject = Obj
		RaiseEvent gInfoObjectChanged(Obj)
	End Sub

End Module

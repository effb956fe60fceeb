''' <summary>
''' Input types for dlgNumPad.InputType besides the CS_DLG_INPUT_* ones in My.Resources.Defines.
''' Integer matches none of AddByte's cases, so digits are appended without a length limit.
''' </summary>
Public NotInheritable Class NumericInput
    Public Const [Integer] As String = "INTEGER"
End Class

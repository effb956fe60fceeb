''' <summary>
''' Settings keys and texts of the paste-a-plan dialog.
''' </summary>
Partial Public Class frmFPLPaste
    ' Settings keys under which the dialog keeps the user's choices.
    Private Const KEY_FPLPasteOptions_FPLSource As String = "FPLPasteOptions_FPLSource"
    Private Const KEY_FPLPasteOptions_SimBriefId As String = "FPLPasteOptions_SimBriefId"
    Private Const KEY_FPLPasteOptions_SimBriefImportCallSign As String = "FPLPasteOptions_SimBriefImportCallSign"
    Private Const KEY_FPLPasteOptions_SimBriefImportProcedures As String = "FPLPasteOptions_SimBriefImportProcedures"
    Private Const KEY_FPLPasteOptions_HidePilotId As String = "FPLPasteOptions_HidePilotId"
    Private Const STR_FPL_Import_Failure As String = "The flight plan could not be imported. Check the pasted text and its source."
    ''' <summary>
    ''' Via of a direct leg in the plan's own spelling (the plan files check for "DIRECT").
    ''' </summary>
    Private Const STR_FPDirect As String = "DIRECT"
End Class

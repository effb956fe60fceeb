' Other names under which single pieces of the program call the one hidden string table
' (A.StringTable.Lookup, same offsets). Each forwards to it; nothing is decoded here.

Friend NotInheritable Class EncodedStrings
    Friend Shared Function GetString(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

Friend NotInheritable Class SRVariable
    Friend Shared Function Item(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

Friend NotInheritable Class Demangler
    Friend Shared Function Secret_Map(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

Friend NotInheritable Class EncryptedStrings
    Friend Shared Function [Get](index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

Friend NotInheritable Class StringDecoder
    Friend Shared Function GetString(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

Partial Public Module modGlobalSpeech
    Private Function GetResString(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function

    Private Function LoadResString(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Module

' P2ATxtCode("key"): a string-keyed look-up into the same hidden strings, used once, inside
' Airport.AssignRunwayApproachAndSTAR, which the arrival set-up (Airport.3.vb) needs. Nothing is
' decoded: like StringTableDecoder it fails at run time, and the strings stay unavailable.
Partial Public Class Airport
    Private Shared Function P2ATxtCode(key As String) As String
        Throw New NotSupportedException("The hidden string table is not available in this build.")
    End Function
End Class

' T.TPhrase(n): one more name for the table's look-up, used by FltPlan.8.vb.
Friend NotInheritable Class T
    Friend Shared Function TPhrase(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

' mHStr("key"): the string-keyed look-up the X-Plane 11 export (FltPlan.21.vb) reads its record
' texts through. Nothing is decoded: it fails at run time, and the strings stay unavailable.
Partial Public Class FltPlan
    Private Shared Function mHStr(key As String) As String
        Throw New NotSupportedException("The hidden string table is not available in this build.")
    End Function
End Class

' acab("guid"): the look-up through which the start-up's settings (frmP2AMain.7.vb) and the
' settings window name their settings keys, and a few of their defaults. The texts behind the GUIDs
' are hidden and are not recovered: each setting is kept under its GUID in braces, so what the
' settings window saves is what the start-up reads, while settings saved under the hidden names are
' not found; a hidden default reads as no number (Val gives 0).
<Global.Microsoft.VisualBasic.HideModuleName()>
Friend Module SettingsKeyLookup
    Friend Function acab(key As String) As String
        Return "{" & key & "}"
    End Function
End Module

Imports System.Speech.Recognition

''' <summary>
''' One pilot call as the controllers read it, built from a recognition result of the pilot grammar
''' (Data/PilotGrammar.grxml). The grammar's semantic keys are read like this:
''' "type" holds the interaction type names (Request, Report, Readback, Information; several may be
''' given, separated by commas); "verb" holds a verb of the call; "aircraft_callsign" (or
''' "callsign_said") holds the call sign; every other key becomes a subject with the key as Name and
''' its value as Value (nested keys are read the same way). When the semantics carry no call sign,
''' the longest valid call sign of the flight found in the text is taken.
''' </summary>
Public Class SpeechInteraction

    Public Const SST_Destination As String = modGlobalSpeech.SST_Destination

    Public Property CallSign As String
    Public Property FullText As String = ""
    Public Property InteractionTypes As New List(Of SpeechInteractionType)
    Public Property Subjects As New List(Of PhraseSubject)
    Public Property Verbs As New List(Of String)

    Public Sub New()
    End Sub

    Public Sub New(result As RecognitionResult)
        If result Is Nothing Then Return
        FullText = If(result.Text, "")
        If result.Semantics IsNot Nothing Then
            ReadSemantics(result.Semantics)
        End If
        If String.IsNullOrEmpty(CallSign) Then
            CallSign = FindCallSignInText(FullText)
        End If
    End Sub

    Private Sub ReadSemantics(sem As SemanticValue)
        For Each kv As KeyValuePair(Of String, SemanticValue) In sem
            Dim key As String = kv.Key
            Dim val As String = If(kv.Value Is Nothing OrElse kv.Value.Value Is Nothing, "", kv.Value.Value.ToString.Trim)
            Select Case key.ToLower
                Case "type", "interactiontype"
                    For Each t As String In val.Split({","c, " "c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim it As SpeechInteractionType
                        If [Enum].TryParse(t.Trim, True, it) AndAlso Not InteractionTypes.Contains(it) Then
                            InteractionTypes.Add(it)
                        End If
                    Next
                Case "verb"
                    If val <> "" AndAlso Not Verbs.Contains(val) Then Verbs.Add(val)
                Case "aircraft_callsign", "callsign_said"
                    If String.IsNullOrEmpty(CallSign) Then CallSign = val
                Case Else
                    Subjects.Add(New PhraseSubject(key, val))
            End Select
            If kv.Value IsNot Nothing AndAlso kv.Value.Count > 0 Then
                ReadSemantics(kv.Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The longest entry of gValidCallSigns that the text contains (case and dashes ignored), or "".
    ''' </summary>
    Public Shared Function FindCallSignInText(Text As String) As String
        If String.IsNullOrEmpty(Text) Then Return ""
        Dim t As String = Text.ToLower.Replace("-", " ")
        Dim best As String = ""
        For Each cs As String In gValidCallSigns
            If String.IsNullOrEmpty(cs) Then Continue For
            If t.Contains(cs.ToLower.Replace("-", " ").Trim) AndAlso cs.Length > best.Length Then best = cs
        Next
        Return best
    End Function

    ''' <summary>
    ''' The first subject with this name (case ignored), or Nothing.
    ''' </summary>
    Public Function GetSubject(SubjectName As String) As PhraseSubject
        If String.IsNullOrEmpty(SubjectName) Then Return Nothing
        Return Subjects.FirstOrDefault(Function(s) String.Equals(s.Name, SubjectName, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Every subject with this name (case ignored), in the order heard.
    ''' </summary>
    Public Function GetSubjects(SubjectName As String) As List(Of PhraseSubject)
        Return Subjects.Where(Function(s) String.Equals(s.Name, SubjectName, StringComparison.OrdinalIgnoreCase)).ToList
    End Function

    ''' <summary>
    ''' The value of the first subject with this name, or Nothing when there is none.
    ''' </summary>
    Public Function GetSubjectValue(SubjectName As String) As String
        Dim s As PhraseSubject = GetSubject(SubjectName)
        If s Is Nothing Then Return Nothing
        Return s.Value
    End Function

End Class

' Stand-in for System.Speech (semantic interpretation of SRGS <tag> elements), which is Windows-only and absent in mono.
' A small evaluator for the tag scripts a grammar carries, run over the parse the matcher found:
'   W3C form:  out = "x";  out.Name = "x";  out.Name = rules.Rule;  out.Name = rules.latest();  out.Name = meta.current().text;
'   SAPI form: $ = "x";    $.Name = "x";    $.Name = $Rule;         $.Name = $$;               $._value = "x";
' with string/number/boolean literals, + (sum or concatenation), {} / new Object(), var locals and property paths.
' A rule without tags of its own takes the text it matched (or, when the rules it references built
' properties, those properties); tag-format "...-literals" makes a tag's text the rule's value.
Imports System.Globalization
Imports System.Text

Namespace System.Speech.Recognition

    ''' <summary>
    ''' Turns the parse tree of a grammar match into a SemanticValue by running the tag scripts of
    ''' each rule. Evaluate recurses through EvalRule, which gives every rule node its own
    ''' RuleContext holding out, the values and texts of the rules it referenced, the latest such
    ''' rule and its var locals. Each tag script is split into statements at top-level semicolons.
    ''' The right side of each assignment goes through EvalExpression and EvalTerm, and the result
    ''' is stored into out, a nested dictionary under out, or a local, with ReadPath resolving names
    ''' such as rules.X, $$ or meta.current().text. A statement that throws is written to Trace and
    ''' skipped. The finished object becomes a SemanticValue tree, in which a _value key supplies
    ''' the node's own Value.
    ''' </summary>
    Friend Class SemanticEvaluator

        Private ReadOnly mLiterals As Boolean
        Private ReadOnly mConfidence As Single

        Friend Sub New(tagFormat As String, confidence As Single)
            mLiterals = tagFormat IsNot Nothing AndAlso tagFormat.ToLowerInvariant.Contains("literals")
            mConfidence = confidence
        End Sub

        Private Class RuleContext
            Friend Out As Object
            Friend ReadOnly Rules As New Dictionary(Of String, Object)(StringComparer.Ordinal)
            Friend ReadOnly RuleTexts As New Dictionary(Of String, String)(StringComparer.Ordinal)
            Friend ReadOnly Locals As New Dictionary(Of String, Object)(StringComparer.Ordinal)
            Friend Latest As Object
            Friend LatestText As String
            Friend CurrentText As String
        End Class

        Friend Function Evaluate(root As ParseNode) As SemanticValue
            If Not HasTag(root) Then Return New SemanticValue(Nothing, mConfidence)
            Return ToSemanticValue(EvalRule(root))
        End Function

        Private Shared Function HasTag(n As ParseNode) As Boolean
            If n.Kind = ParseNode.NodeKind.Tag Then Return True
            If n.Children Is Nothing Then Return False
            Return n.Children.Any(Function(c) HasTag(c))
        End Function

        Friend Shared Function TextOf(n As ParseNode) As String
            Dim words As New List(Of String)
            CollectWords(n, words)
            Return String.Join(" ", words)
        End Function

        Private Shared Sub CollectWords(n As ParseNode, words As List(Of String))
            If n.Kind = ParseNode.NodeKind.Word Then
                words.Add(n.Text)
            ElseIf n.Children IsNot Nothing Then
                For Each c In n.Children
                    CollectWords(c, words)
                Next
            End If
        End Sub

        Private Function EvalRule(node As ParseNode) As Object
            Dim ctx As New RuleContext
            Dim ownTags As Boolean = node.Children.Any(Function(c) c.Kind = ParseNode.NodeKind.Tag)
            If ownTags Then ctx.Out = New Dictionary(Of String, Object)(StringComparer.Ordinal)
            Dim spoken As New List(Of String)
            Dim childObjects As New List(Of Dictionary(Of String, Object))
            For Each c As ParseNode In node.Children
                Select Case c.Kind
                    Case ParseNode.NodeKind.Word
                        spoken.Add(c.Text)
                    Case ParseNode.NodeKind.Rule
                        Dim v As Object = EvalRule(c)
                        Dim t As String = TextOf(c)
                        spoken.Add(t)
                        ctx.Rules(c.RuleId) = v
                        ctx.RuleTexts(c.RuleId) = t
                        ctx.Latest = v
                        ctx.LatestText = t
                        If TypeOf v Is Dictionary(Of String, Object) Then childObjects.Add(DirectCast(v, Dictionary(Of String, Object)))
                    Case ParseNode.NodeKind.Tag
                        ctx.CurrentText = String.Join(" ", spoken.Where(Function(s) s.Length > 0))
                        If mLiterals Then
                            ctx.Out = c.Text.Trim
                        Else
                            RunScript(c.Text, ctx)
                        End If
                End Select
            Next
            If ownTags Then Return ctx.Out
            If childObjects.Count > 0 Then
                ' The properties the referenced rules built are carried up.
                Dim merged As New Dictionary(Of String, Object)(StringComparer.Ordinal)
                For Each d In childObjects
                    For Each kv In d
                        merged(kv.Key) = kv.Value
                    Next
                Next
                Return merged
            End If
            Return TextOf(node)
        End Function

        ' ---- statements ----

        Private Sub RunScript(script As String, ctx As RuleContext)
            For Each stmt As String In SplitTopLevel(script, ";"c)
                Dim s As String = stmt.Trim
                If s.Length = 0 Then Continue For
                Try
                    RunStatement(s, ctx)
                Catch ex As Exception
                    Trace.WriteLine("System.Speech stand-in: semantic tag statement not understood: " & s & " (" & ex.Message & ")")
                End Try
            Next
        End Sub

        Private Sub RunStatement(s As String, ctx As RuleContext)
            Dim isVar As Boolean = False
            If s.StartsWith("var ", StringComparison.Ordinal) Then
                isVar = True
                s = s.Substring(4).Trim
            End If
            Dim eq As Integer = FindAssignment(s)
            ' Statements such as out.n++ contain no '=', so they leave out unchanged, whereas
            ' ECMAScript would increment it.
            If eq < 0 Then Return ' an expression with no assignment changes nothing here
            Dim lhs As String = s.Substring(0, eq).Trim
            Dim op As Char = " "c
            If lhs.EndsWith("+", StringComparison.Ordinal) Then
                op = "+"c
                lhs = lhs.Substring(0, lhs.Length - 1).Trim
            End If
            Dim value As Object = EvalExpression(s.Substring(eq + 1).Trim, ctx)
            Dim path As List(Of String) = ParsePath(lhs)
            If path.Count = 0 Then Return
            Dim baseName As String = path(0)
            If op = "+"c Then value = Add(ReadPath(lhs, ctx), value)
            If isVar OrElse (baseName <> "out" AndAlso baseName <> "$") Then
                If path.Count = 1 Then ctx.Locals(baseName) = value
                Return
            End If
            If path.Count = 1 Then
                ctx.Out = value
                Return
            End If
            If Not TypeOf ctx.Out Is Dictionary(Of String, Object) Then ctx.Out = New Dictionary(Of String, Object)(StringComparer.Ordinal)
            Dim d = DirectCast(ctx.Out, Dictionary(Of String, Object))
            For i As Integer = 1 To path.Count - 2
                Dim nextObj As Object = Nothing
                If Not d.TryGetValue(path(i), nextObj) OrElse Not TypeOf nextObj Is Dictionary(Of String, Object) Then
                    nextObj = New Dictionary(Of String, Object)(StringComparer.Ordinal)
                    d(path(i)) = nextObj
                End If
                d = DirectCast(nextObj, Dictionary(Of String, Object))
            Next
            d(path(path.Count - 1)) = value
        End Sub

        ''' <summary>Index of the assignment '=' (not ==, !=, &lt;=, &gt;=) outside quotes; -1 if none.</summary>
        Private Shared Function FindAssignment(s As String) As Integer
            Dim q As Char = ControlChars.NullChar
            For i As Integer = 0 To s.Length - 1
                Dim c As Char = s(i)
                If q <> ControlChars.NullChar Then
                    If c = "\"c Then
                        i += 1
                    ElseIf c = q Then
                        q = ControlChars.NullChar
                    End If
                    Continue For
                End If
                If c = """"c OrElse c = "'"c Then
                    q = c
                ElseIf c = "="c Then
                    Dim prev As Char = If(i > 0, s(i - 1), " "c)
                    Dim nxt As Char = If(i < s.Length - 1, s(i + 1), " "c)
                    If nxt = "="c OrElse prev = "="c OrElse prev = "!"c OrElse prev = "<"c OrElse prev = ">"c Then Continue For
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>Splits on sep outside quotes, parentheses and braces.</summary>
        Private Shared Function SplitTopLevel(s As String, sep As Char) As List(Of String)
            Dim parts As New List(Of String)
            Dim sb As New StringBuilder
            Dim q As Char = ControlChars.NullChar
            Dim depth As Integer = 0
            For i As Integer = 0 To s.Length - 1
                Dim c As Char = s(i)
                If q <> ControlChars.NullChar Then
                    sb.Append(c)
                    If c = "\"c AndAlso i < s.Length - 1 Then
                        i += 1
                        sb.Append(s(i))
                    ElseIf c = q Then
                        q = ControlChars.NullChar
                    End If
                    Continue For
                End If
                Select Case c
                    Case """"c, "'"c
                        q = c
                        sb.Append(c)
                    Case "("c, "["c, "{"c
                        depth += 1
                        sb.Append(c)
                    Case ")"c, "]"c, "}"c
                        depth -= 1
                        sb.Append(c)
                    Case Else
                        If c = sep AndAlso depth = 0 Then
                            parts.Add(sb.ToString)
                            sb.Clear()
                        Else
                            sb.Append(c)
                        End If
                End Select
            Next
            parts.Add(sb.ToString)
            Return parts
        End Function

        ''' <summary>out.a.b / $.a["b"] / rules.X.y / $$ / $X.y as a list of names; calls such as latest() stay as "latest()".</summary>
        Private Shared Function ParsePath(s As String) As List(Of String)
            Dim path As New List(Of String)
            s = s.Trim
            Dim i As Integer = 0
            Dim sb As New StringBuilder
            While i < s.Length
                Dim c As Char = s(i)
                If c = "."c Then
                    If sb.Length > 0 Then path.Add(sb.ToString)
                    sb.Clear()
                ElseIf c = "["c Then
                    If sb.Length > 0 Then path.Add(sb.ToString)
                    sb.Clear()
                    Dim close As Integer = s.IndexOf("]"c, i)
                    If close < 0 Then close = s.Length
                    path.Add(s.Substring(i + 1, close - i - 1).Trim.Trim(""""c, "'"c))
                    i = close
                ElseIf c = "$"c AndAlso sb.Length = 0 AndAlso path.Count = 0 Then
                    ' $ alone, $$ (latest rule) or $Rule
                    If i + 1 < s.Length AndAlso s(i + 1) = "$"c Then
                        path.Add("$$")
                        i += 1
                    ElseIf i + 1 < s.Length AndAlso (Char.IsLetterOrDigit(s(i + 1)) OrElse s(i + 1) = "_"c) Then
                        path.Add("$")
                        path.Add("#rule")
                    Else
                        path.Add("$")
                    End If
                ElseIf Not Char.IsWhiteSpace(c) Then
                    sb.Append(c)
                End If
                i += 1
            End While
            If sb.Length > 0 Then path.Add(sb.ToString)
            ' "$Rule.x" was read as "$", "#rule", "Rule", "x": make it "$rule:Rule", "x"
            If path.Count >= 3 AndAlso path(0) = "$" AndAlso path(1) = "#rule" Then
                Dim name As String = path(2)
                path.RemoveRange(0, 3)
                path.Insert(0, "$rule:" & name)
            End If
            Return path
        End Function

        ' ---- expressions ----

        Private Function EvalExpression(expr As String, ctx As RuleContext) As Object
            ' Only + is understood as an operator. The expression is split at top-level + signs
            ' and every other term goes to EvalTerm, so 2 * 3 reads as an unknown name "2*3" and
            ' gives Nothing. SISR tag scripts are ECMAScript, which would compute 6.
            Dim terms As List(Of String) = SplitTopLevel(expr, "+"c)
            If terms.Count = 1 Then Return EvalTerm(terms(0).Trim, ctx)
            Dim acc As Object = Nothing
            Dim first As Boolean = True
            For Each t In terms
                Dim v As Object = EvalTerm(t.Trim, ctx)
                If first Then
                    acc = v
                    first = False
                Else
                    acc = Add(acc, v)
                End If
            Next
            Return acc
        End Function

        ''' <summary>
        ''' Booleans do not count as numbers here, so true + 1 concatenates to the string "true1"
        ''' rather than giving 2 as in ECMAScript.
        ''' </summary>
        Private Shared Function Add(a As Object, b As Object) As Object
            If IsNumber(a) AndAlso IsNumber(b) Then Return Normalize(Convert.ToDouble(a, CultureInfo.InvariantCulture) + Convert.ToDouble(b, CultureInfo.InvariantCulture))
            Return AsString(a) & AsString(b)
        End Function

        Private Shared Function IsNumber(v As Object) As Boolean
            Return TypeOf v Is Integer OrElse TypeOf v Is Double OrElse TypeOf v Is Long OrElse TypeOf v Is Single
        End Function

        Private Shared Function AsString(v As Object) As String
            ' Nothing stands for both null and undefined and concatenates as an empty string. So
            ' null + "a" gives "a" here, where ECMAScript gives "nulla".
            If v Is Nothing Then Return ""
            If TypeOf v Is Double Then Return DirectCast(v, Double).ToString(CultureInfo.InvariantCulture)
            If TypeOf v Is Boolean Then Return If(DirectCast(v, Boolean), "true", "false")
            If TypeOf v Is Dictionary(Of String, Object) Then Return "[object Object]"
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Normalize(d As Double) As Object
            If d = Math.Floor(d) AndAlso Math.Abs(d) < Integer.MaxValue Then Return CInt(d)
            Return d
        End Function

        Private Function EvalTerm(t As String, ctx As RuleContext) As Object
            If t.Length = 0 Then Return Nothing
            If t.StartsWith("(", StringComparison.Ordinal) AndAlso t.EndsWith(")", StringComparison.Ordinal) Then
                Return EvalExpression(t.Substring(1, t.Length - 2), ctx)
            End If
            If (t.StartsWith("""", StringComparison.Ordinal) AndAlso t.EndsWith("""", StringComparison.Ordinal) AndAlso t.Length >= 2) OrElse
               (t.StartsWith("'", StringComparison.Ordinal) AndAlso t.EndsWith("'", StringComparison.Ordinal) AndAlso t.Length >= 2) Then
                Return Unescape(t.Substring(1, t.Length - 2))
            End If
            Dim d As Double
            If Double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return Normalize(d)
            Select Case t
                Case "true" : Return True
                Case "false" : Return False
                Case "null", "undefined" : Return Nothing
                Case "{}", "new Object()", "new Object" : Return New Dictionary(Of String, Object)(StringComparer.Ordinal)
            End Select
            Return ReadPath(t, ctx)
        End Function

        Private Shared Function Unescape(s As String) As String
            If s.IndexOf("\"c) < 0 Then Return s
            Dim sb As New StringBuilder
            For i As Integer = 0 To s.Length - 1
                If s(i) = "\"c AndAlso i < s.Length - 1 Then
                    i += 1
                    Select Case s(i)
                        Case "n"c : sb.Append(ControlChars.Lf)
                        Case "t"c : sb.Append(ControlChars.Tab)
                        Case Else : sb.Append(s(i))
                    End Select
                Else
                    sb.Append(s(i))
                End If
            Next
            Return sb.ToString
        End Function

        Private Function ReadPath(t As String, ctx As RuleContext) As Object
            Dim path As List(Of String) = ParsePath(t)
            If path.Count = 0 Then Return Nothing
            Dim v As Object
            Dim rest As Integer = 1
            Dim head As String = path(0)
            If head = "out" OrElse head = "$" Then
                v = ctx.Out
            ElseIf head = "$$" Then
                v = ctx.Latest
            ElseIf head.StartsWith("$rule:", StringComparison.Ordinal) Then
                v = Nothing
                ctx.Rules.TryGetValue(head.Substring(6), v)
            ElseIf head = "rules" Then
                If path.Count < 2 Then Return Nothing
                If path(1) = "latest()" Then
                    v = ctx.Latest
                Else
                    v = Nothing
                    ctx.Rules.TryGetValue(path(1), v)
                End If
                rest = 2
            ElseIf head = "meta" Then
                If path.Count < 3 Then Return Nothing
                Select Case path(1)
                    Case "current()" : Return ctx.CurrentText
                    Case "latest()" : Return ctx.LatestText
                    Case Else
                        Dim s As String = Nothing
                        ctx.RuleTexts.TryGetValue(path(1), s)
                        Return s
                End Select
            ElseIf ctx.Locals.ContainsKey(head) Then
                v = ctx.Locals(head)
            Else
                Return Nothing
            End If
            For i As Integer = rest To path.Count - 1
                Dim d = TryCast(v, Dictionary(Of String, Object))
                If d Is Nothing Then Return Nothing
                v = Nothing
                d.TryGetValue(path(i), v)
            Next
            Return v
        End Function

        ' ---- result ----

        Private Function ToSemanticValue(v As Object) As SemanticValue
            Dim d = TryCast(v, Dictionary(Of String, Object))
            If d Is Nothing Then Return New SemanticValue(v, mConfidence)
            Dim own As Object = Nothing
            d.TryGetValue("_value", own)
            Dim sv As New SemanticValue(If(TypeOf own Is Dictionary(Of String, Object), Nothing, own), mConfidence)
            For Each kv In d
                If kv.Key = "_value" Then Continue For
                sv.AddChild(kv.Key, ToSemanticValue(kv.Value))
            Next
            Return sv
        End Function

    End Class

End Namespace

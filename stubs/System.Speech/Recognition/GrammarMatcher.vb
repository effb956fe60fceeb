' Stand-in for System.Speech (the recognizer's grammar matching), which is Windows-only and absent in mono.
' Matches a typed phrase, word by word, against the phrases an SRGS grammar accepts: the root rule (or, with
' no root, every public rule), one-of lists, items with repeats and optional parts, rule references
' (#Rule, and the special GARBAGE, NULL and VOID) and tags. The first parse found is kept and handed to the
' semantic tag evaluator.
Imports System.Globalization
Imports System.Speech.Recognition.SrgsGrammar

Namespace System.Speech.Recognition

    ''' <summary>A node of the parse: a word, a tag, or a rule with what it matched.</summary>
    Friend Class ParseNode
        Friend Enum NodeKind
            Word
            Tag
            Rule
        End Enum
        Friend Kind As NodeKind
        Friend Text As String          ' the word as the grammar spells it, or the tag script
        Friend RuleId As String
        Friend Children As List(Of ParseNode)
    End Class

    ''' <summary>A persistent list (built back to front) so that alternatives share their common start.</summary>
    Friend Class NodeChain
        Friend ReadOnly Head As ParseNode
        Friend ReadOnly Tail As NodeChain
        Friend Sub New(head As ParseNode, tail As NodeChain)
            Me.Head = head
            Me.Tail = tail
        End Sub
        Friend Shared Function Concat(a As NodeChain, b As NodeChain) As NodeChain
            ' b's nodes come after a's nodes
            If b Is Nothing Then Return a
            Dim items As New List(Of ParseNode)
            Dim c = b
            While c IsNot Nothing
                items.Add(c.Head)
                c = c.Tail
            End While
            Dim r = a
            For i As Integer = items.Count - 1 To 0 Step -1
                r = New NodeChain(items(i), r)
            Next
            Return r
        End Function
        Friend Shared Function ToList(c As NodeChain) As List(Of ParseNode)
            Dim l As New List(Of ParseNode)
            While c IsNot Nothing
                l.Add(c.Head)
                c = c.Tail
            End While
            l.Reverse()
            Return l
        End Function
    End Class

    Friend Structure MatchAlt
        Friend EndPos As Integer
        Friend Nodes As NodeChain
        Friend Sub New(endPos As Integer, nodes As NodeChain)
            Me.EndPos = endPos
            Me.Nodes = nodes
        End Sub
    End Structure

    Friend Class GrammarMatcher

        Private ReadOnly mDoc As SrgsDocument
        Private ReadOnly mWords As String()
        Private ReadOnly mCompare As CompareInfo
        Private ReadOnly mOptions As CompareOptions
        Private ReadOnly mRuleMemo As New Dictionary(Of String, List(Of MatchAlt))
        Private ReadOnly mInProgress As New HashSet(Of String)

        Friend Sub New(doc As SrgsDocument, words As String(), options As CompareOptions)
            mDoc = doc
            mWords = words
            mOptions = options
            mCompare = If(doc.Culture, CultureInfo.InvariantCulture).CompareInfo
        End Sub

        ''' <summary>Splits text into words: whitespace separates, surrounding punctuation is dropped.</summary>
        Friend Shared Function Tokenize(text As String) As String()
            If String.IsNullOrEmpty(text) Then Return New String() {}
            Dim trimChars As Char() = ",.;:!?""()[]{}".ToCharArray
            Return text.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).
                Select(Function(w) w.Trim(trimChars)).Where(Function(w) w.Length > 0).ToArray
        End Function

        ''' <summary>The first complete parse of the words, as the entry rule's node; Nothing when the grammar does not accept them.</summary>
        Friend Function MatchAll() As ParseNode
            Dim entries As New List(Of SrgsRule)
            If mDoc.Root IsNot Nothing Then
                entries.Add(mDoc.Root)
            Else
                entries.AddRange(mDoc.Rules.Where(Function(r) r.Scope = SrgsRuleScope.Public))
            End If
            For Each r As SrgsRule In entries
                For Each alt As MatchAlt In MatchRule(r, 0)
                    If alt.EndPos = mWords.Length Then Return alt.Nodes.Head
                Next
            Next
            Return Nothing
        End Function

        Private Function MatchRule(rule As SrgsRule, pos As Integer) As List(Of MatchAlt)
            Dim key As String = rule.Id & "|" & pos.ToString(CultureInfo.InvariantCulture)
            Dim memo As List(Of MatchAlt) = Nothing
            If mRuleMemo.TryGetValue(key, memo) Then Return memo
            ' A rule that reaches itself again without consuming a word cannot match that way.
            If mInProgress.Contains(key) Then Return New List(Of MatchAlt)
            mInProgress.Add(key)
            Dim result As New List(Of MatchAlt)
            For Each alt As MatchAlt In MatchSequence(rule.Elements, pos)
                Dim node As New ParseNode With {.Kind = ParseNode.NodeKind.Rule, .RuleId = rule.Id, .Children = NodeChain.ToList(alt.Nodes)}
                result.Add(New MatchAlt(alt.EndPos, New NodeChain(node, Nothing)))
            Next
            mInProgress.Remove(key)
            mRuleMemo(key) = result
            Return result
        End Function

        ''' <summary>All the ways a sequence of elements matches from pos: one parse per end position, the first found.</summary>
        Private Function MatchSequence(elements As IList(Of SrgsElement), pos As Integer) As List(Of MatchAlt)
            Dim frontier As New List(Of MatchAlt) From {New MatchAlt(pos, Nothing)}
            For Each e As SrgsElement In elements
                Dim nextFrontier As New List(Of MatchAlt)
                Dim seen As New HashSet(Of Integer)
                For Each f As MatchAlt In frontier
                    For Each a As MatchAlt In MatchElement(e, f.EndPos)
                        If seen.Add(a.EndPos) Then nextFrontier.Add(New MatchAlt(a.EndPos, NodeChain.Concat(f.Nodes, a.Nodes)))
                    Next
                Next
                frontier = nextFrontier
                If frontier.Count = 0 Then Exit For
            Next
            Return frontier
        End Function

        Private Function MatchElement(e As SrgsElement, pos As Integer) As List(Of MatchAlt)
            Dim result As New List(Of MatchAlt)
            If TypeOf e Is SrgsText Then
                Dim toks As String() = Tokenize(DirectCast(e, SrgsText).Text)
                If pos + toks.Length > mWords.Length Then Return result
                Dim chain As NodeChain = Nothing
                For i As Integer = 0 To toks.Length - 1
                    If mCompare.Compare(toks(i), mWords(pos + i), mOptions) <> 0 Then Return result
                    chain = New NodeChain(New ParseNode With {.Kind = ParseNode.NodeKind.Word, .Text = toks(i)}, chain)
                Next
                result.Add(New MatchAlt(pos + toks.Length, chain))

            ElseIf TypeOf e Is SrgsSemanticInterpretationTag Then
                result.Add(New MatchAlt(pos, New NodeChain(New ParseNode With {.Kind = ParseNode.NodeKind.Tag, .Text = DirectCast(e, SrgsSemanticInterpretationTag).Script}, Nothing)))

            ElseIf TypeOf e Is SrgsOneOf Then
                Dim seen As New HashSet(Of Integer)
                For Each it As SrgsItem In DirectCast(e, SrgsOneOf).Items
                    For Each a As MatchAlt In MatchElement(it, pos)
                        If seen.Add(a.EndPos) Then result.Add(a)
                    Next
                Next

            ElseIf TypeOf e Is SrgsItem Then
                Dim it = DirectCast(e, SrgsItem)
                Dim minR As Integer = Math.Max(0, it.MinRepeat)
                Dim maxR As Integer = If(it.MaxRepeat < 0, Integer.MaxValue, it.MaxRepeat)
                ' More repeats than words left (plus one for an empty match) cannot add anything new.
                maxR = Math.Min(maxR, minR + (mWords.Length - pos) + 1)
                Dim seen As New HashSet(Of Integer)
                If minR = 0 Then
                    seen.Add(pos)
                    result.Add(New MatchAlt(pos, Nothing))
                End If
                Dim frontier As New List(Of MatchAlt) From {New MatchAlt(pos, Nothing)}
                For k As Integer = 1 To maxR
                    Dim nextFrontier As New List(Of MatchAlt)
                    Dim nseen As New HashSet(Of Integer)
                    For Each f As MatchAlt In frontier
                        For Each a As MatchAlt In MatchSequence(it.Elements, f.EndPos)
                            If nseen.Add(a.EndPos) Then nextFrontier.Add(New MatchAlt(a.EndPos, NodeChain.Concat(f.Nodes, a.Nodes)))
                        Next
                    Next
                    If nextFrontier.Count = 0 Then Exit For
                    If k >= minR Then
                        Dim anyNew As Boolean = False
                        For Each a As MatchAlt In nextFrontier
                            If seen.Add(a.EndPos) Then
                                result.Add(a)
                                anyNew = True
                            End If
                        Next
                        If Not anyNew AndAlso k > minR Then Exit For
                    End If
                    frontier = nextFrontier
                Next

            ElseIf TypeOf e Is SrgsRuleRef Then
                Dim rr = DirectCast(e, SrgsRuleRef)
                Select Case If(rr.Special, "").ToUpperInvariant
                    Case "NULL"
                        result.Add(New MatchAlt(pos, Nothing))
                    Case "VOID"
                    Case "GARBAGE"
                        ' Any run of words, none included.
                        For p As Integer = pos To mWords.Length
                            result.Add(New MatchAlt(p, Nothing))
                        Next
                    Case Else
                        Dim id As String = rr.RuleId
                        If id IsNot Nothing AndAlso mDoc.Rules.Contains(id) Then
                            result.AddRange(MatchRule(mDoc.Rules(id), pos))
                        End If
                End Select
            End If
            Return result
        End Function

    End Class

End Namespace

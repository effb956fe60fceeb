' Stand-in for System.Speech (System.Speech.Recognition.SrgsGrammar), which is Windows-only and absent in mono.
' The SRGS object model the program builds its pilot grammar with at run time: rules, one-of lists, items
' (with repeats), rule references, text and semantic tags. Written from the program's callers.
Imports System.Collections.ObjectModel

Namespace System.Speech.Recognition.SrgsGrammar

    Public Enum SrgsRuleScope
        [Private] = 0
        [Public] = 1
    End Enum

    ''' <summary>Base of everything a rule or item may hold.</summary>
    Public MustInherit Class SrgsElement
    End Class

    ''' <summary>Plain words; matched word by word.</summary>
    Public Class SrgsText
        Inherits SrgsElement
        Friend Property Text As String
        Friend Sub New(text As String)
            Me.Text = text
        End Sub
    End Class

    ''' <summary>A &lt;tag&gt; element: a semantic interpretation script run when the recogniser passes it.</summary>
    Public Class SrgsSemanticInterpretationTag
        Inherits SrgsElement
        Friend Property Script As String
        Public Sub New(script As String)
            Me.Script = script
        End Sub
    End Class

    ''' <summary>A &lt;ruleref&gt;: "#RuleId" in the same document, or a special rule (GARBAGE, NULL, VOID).</summary>
    Public Class SrgsRuleRef
        Inherits SrgsElement
        Friend Property Uri As String
        Friend Property Special As String
        Friend Sub New(uri As String, special As String)
            Me.Uri = uri
            Me.Special = special
        End Sub
        Friend ReadOnly Property RuleId As String
            Get
                If String.IsNullOrEmpty(Uri) Then Return Nothing
                Dim i As Integer = Uri.IndexOf("#"c)
                If i < 0 Then Return Nothing
                If i > 0 Then Return Nothing ' a rule of another grammar file: cannot be reached here
                Return Uri.Substring(i + 1)
            End Get
        End Property
    End Class

    ''' <summary>An &lt;item&gt;: a sequence of elements, repeated MinRepeat to MaxRepeat times (-1 = no limit).</summary>
    Public Class SrgsItem
        Inherits SrgsElement

        Private ReadOnly mElements As New Collection(Of SrgsElement)
        Friend Property MinRepeat As Integer = 1
        Friend Property MaxRepeat As Integer = 1

        Friend Sub New()
        End Sub

        Public Sub New(text As String)
            If Not String.IsNullOrEmpty(text) Then mElements.Add(New SrgsText(text))
        End Sub

        Public Sub New(min As Integer, max As Integer)
            MinRepeat = min
            MaxRepeat = max
        End Sub

        Friend ReadOnly Property Elements As Collection(Of SrgsElement)
            Get
                Return mElements
            End Get
        End Property

        Public Sub Add(element As SrgsElement)
            mElements.Add(element)
        End Sub
    End Class

    ''' <summary>A &lt;one-of&gt; list: any one of its items.</summary>
    Public Class SrgsOneOf
        Inherits SrgsElement

        Private ReadOnly mItems As New Collection(Of SrgsItem)

        Public Sub New()
        End Sub

        Public Sub New(ParamArray items As SrgsItem())
            If items IsNot Nothing Then
                For Each i As SrgsItem In items
                    mItems.Add(i)
                Next
            End If
        End Sub

        Public ReadOnly Property Items As Collection(Of SrgsItem)
            Get
                Return mItems
            End Get
        End Property

        Public Sub Add(item As SrgsItem)
            mItems.Add(item)
        End Sub
    End Class

    ''' <summary>A &lt;rule&gt;: an id, a scope and a sequence of elements.</summary>
    Public Class SrgsRule

        Private ReadOnly mElements As New Collection(Of SrgsElement)

        Public Sub New(id As String)
            Me.Id = id
        End Sub

        Public Sub New(id As String, ParamArray elements As SrgsElement())
            Me.Id = id
            If elements IsNot Nothing Then
                For Each e As SrgsElement In elements
                    mElements.Add(e)
                Next
            End If
        End Sub

        Public Property Id As String
        Public Property Scope As SrgsRuleScope = SrgsRuleScope.Private

        Friend ReadOnly Property Elements As Collection(Of SrgsElement)
            Get
                Return mElements
            End Get
        End Property

        Public Sub Add(element As SrgsElement)
            mElements.Add(element)
        End Sub
    End Class

    ''' <summary>The rules of a document, keyed by rule id (ids are unique).</summary>
    Public Class SrgsRulesCollection
        Inherits KeyedCollection(Of String, SrgsRule)

        Protected Overrides Function GetKeyForItem(item As SrgsRule) As String
            Return item.Id
        End Function
    End Class

End Namespace

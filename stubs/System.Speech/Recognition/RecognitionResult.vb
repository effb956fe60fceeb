' Stand-in for System.Speech (System.Speech.Recognition results), which is Windows-only and absent in mono.
' What a recognition hands to the program: the text the grammar matched, its words, the grammar, and the
' semantic values its SRGS tags produced. There is no microphone here, so there is no recorded audio.
Imports System.Collections.ObjectModel

Namespace System.Speech.Recognition

    ''' <summary>One recognised word, spelled as the grammar spells it.</summary>
    Public Class RecognizedWordUnit
        Friend Sub New(text As String, confidence As Single)
            Me.Text = text
            Me.LexicalForm = text
            Me.Confidence = confidence
        End Sub
        Public ReadOnly Property Text As String
        Public ReadOnly Property LexicalForm As String
        Public ReadOnly Property Confidence As Single
    End Class

    ''' <summary>The audio of a recognition. Emulated recognition has none; the type exists for the fields that hold it.</summary>
    Public Class RecognizedAudio
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Writes the recognised audio as a WAV file (RIFF, 16 kHz 16-bit PCM mono) into the stream from where it
        ''' stands. There is no recorded audio here, so the file holds no samples (silence).
        ''' </summary>
        Public Sub WriteToWaveStream(outputStream As IO.Stream)
            Dim w As New IO.BinaryWriter(outputStream, Text.Encoding.ASCII, True)
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF"))
            w.Write(36)
            w.Write(Text.Encoding.ASCII.GetBytes("WAVE"))
            w.Write(Text.Encoding.ASCII.GetBytes("fmt "))
            w.Write(16)
            w.Write(CShort(1))              ' PCM
            w.Write(CShort(1))              ' mono
            w.Write(16000)
            w.Write(16000 * 2)              ' bytes a second
            w.Write(CShort(2))              ' block align
            w.Write(CShort(16))             ' bits a sample
            w.Write(Text.Encoding.ASCII.GetBytes("data"))
            w.Write(0)
            w.Flush()
        End Sub
    End Class

    ''' <summary>A recognised phrase: text, confidence, words, grammar and semantics.</summary>
    Public Class RecognizedPhrase
        Friend Sub New(text As String, confidence As Single, words As IList(Of RecognizedWordUnit), grammar As Grammar, semantics As SemanticValue)
            Me.Text = text
            Me.Confidence = confidence
            Me.Words = New ReadOnlyCollection(Of RecognizedWordUnit)(If(words, New List(Of RecognizedWordUnit)))
            Me.Grammar = grammar
            Me.Semantics = If(semantics, New SemanticValue(Nothing, confidence))
        End Sub
        Public ReadOnly Property Text As String
        Public ReadOnly Property Confidence As Single
        Public ReadOnly Property Words As ReadOnlyCollection(Of RecognizedWordUnit)
        Public ReadOnly Property Grammar As Grammar
        Public ReadOnly Property Semantics As SemanticValue
    End Class

    Public Class RecognitionResult
        Inherits RecognizedPhrase
        Friend Sub New(text As String, confidence As Single, words As IList(Of RecognizedWordUnit), grammar As Grammar, semantics As SemanticValue)
            MyBase.New(text, confidence, words, grammar, semantics)
        End Sub
        ''' <summary>Always Nothing: emulated recognition has no audio.</summary>
        Public ReadOnly Property Audio As RecognizedAudio
            Get
                Return Nothing
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A semantic value: a Value (string, number, boolean or Nothing) and named children, as the grammar's
    ''' tags built them (out.x = "y" gives a child "x" whose Value is "y").
    ''' </summary>
    Public NotInheritable Class SemanticValue
        Implements IDictionary(Of String, SemanticValue)

        Private ReadOnly mChildren As New Dictionary(Of String, SemanticValue)(StringComparer.Ordinal)
        Private ReadOnly mKeys As New List(Of String)

        Public Sub New(value As Object)
            Me.New(value, 1.0F)
        End Sub

        Public Sub New(value As Object, confidence As Single)
            Me.Value = value
            Me.Confidence = confidence
        End Sub

        Public ReadOnly Property Value As Object
        Public ReadOnly Property Confidence As Single

        Friend Sub AddChild(key As String, child As SemanticValue)
            If Not mChildren.ContainsKey(key) Then mKeys.Add(key)
            mChildren(key) = child
        End Sub

        Default Public Property Item(key As String) As SemanticValue Implements IDictionary(Of String, SemanticValue).Item
            Get
                Return mChildren(key)
            End Get
            Set(value As SemanticValue)
                Throw New InvalidOperationException("Semantic values are read-only.")
            End Set
        End Property

        Public ReadOnly Property Count As Integer Implements ICollection(Of KeyValuePair(Of String, SemanticValue)).Count
            Get
                Return mChildren.Count
            End Get
        End Property

        Public Function ContainsKey(key As String) As Boolean Implements IDictionary(Of String, SemanticValue).ContainsKey
            Return mChildren.ContainsKey(key)
        End Function

        Private ReadOnly Property Keys As ICollection(Of String) Implements IDictionary(Of String, SemanticValue).Keys
            Get
                Return mKeys.AsReadOnly
            End Get
        End Property

        Private ReadOnly Property Values As ICollection(Of SemanticValue) Implements IDictionary(Of String, SemanticValue).Values
            Get
                Return mKeys.Select(Function(k) mChildren(k)).ToList.AsReadOnly
            End Get
        End Property

        Private ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of KeyValuePair(Of String, SemanticValue)).IsReadOnly
            Get
                Return True
            End Get
        End Property

        Private Function TryGetValue(key As String, ByRef value As SemanticValue) As Boolean Implements IDictionary(Of String, SemanticValue).TryGetValue
            Return mChildren.TryGetValue(key, value)
        End Function

        Private Sub Add(key As String, value As SemanticValue) Implements IDictionary(Of String, SemanticValue).Add
            Throw New NotSupportedException("Semantic values are read-only.")
        End Sub

        Private Function Remove(key As String) As Boolean Implements IDictionary(Of String, SemanticValue).Remove
            Throw New NotSupportedException("Semantic values are read-only.")
        End Function

        Private Sub AddPair(item As KeyValuePair(Of String, SemanticValue)) Implements ICollection(Of KeyValuePair(Of String, SemanticValue)).Add
            Throw New NotSupportedException("Semantic values are read-only.")
        End Sub

        Private Sub Clear() Implements ICollection(Of KeyValuePair(Of String, SemanticValue)).Clear
            Throw New NotSupportedException("Semantic values are read-only.")
        End Sub

        Private Function ContainsPair(item As KeyValuePair(Of String, SemanticValue)) As Boolean Implements ICollection(Of KeyValuePair(Of String, SemanticValue)).Contains
            Dim v As SemanticValue = Nothing
            Return mChildren.TryGetValue(item.Key, v) AndAlso v Is item.Value
        End Function

        Private Sub CopyTo(array() As KeyValuePair(Of String, SemanticValue), arrayIndex As Integer) Implements ICollection(Of KeyValuePair(Of String, SemanticValue)).CopyTo
            For Each kv In Me
                array(arrayIndex) = kv
                arrayIndex += 1
            Next
        End Sub

        Private Function RemovePair(item As KeyValuePair(Of String, SemanticValue)) As Boolean Implements ICollection(Of KeyValuePair(Of String, SemanticValue)).Remove
            Throw New NotSupportedException("Semantic values are read-only.")
        End Function

        Public Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of String, SemanticValue)) Implements IEnumerable(Of KeyValuePair(Of String, SemanticValue)).GetEnumerator
            Return mKeys.Select(Function(k) New KeyValuePair(Of String, SemanticValue)(k, mChildren(k))).GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

    End Class

End Namespace

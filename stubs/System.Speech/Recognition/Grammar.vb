' Stand-in for System.Speech (System.Speech.Recognition.Grammar), which is Windows-only and absent in mono.
' A grammar here is the SRGS document it was made from (a copy), which EmulateRecognize matches typed text against.
Imports System.IO
Imports System.Xml
Imports System.Speech.Recognition.SrgsGrammar

Namespace System.Speech.Recognition

    Public Class Grammar

        Friend ReadOnly Document As SrgsDocument

        ''' <summary>Reads a grammar file: SRGS XML, which is also what SrgsGrammarCompiler.Compile writes.</summary>
        Public Sub New(path As String)
            Document = New SrgsDocument(path)
        End Sub

        Public Sub New(srgsDocument As SrgsDocument)
            ' A copy, as compiling would make: later changes to the document do not reach a grammar already made.
            Using sr As New StringReader(srgsDocument.ToXml())
                Document = New SrgsDocument(XmlReader.Create(sr))
            End Using
        End Sub

        Public Property Name As String

        Friend Property Enabled As Boolean = True

        ''' <summary>True while the grammar is loaded into a recognizer.</summary>
        Public ReadOnly Property Loaded As Boolean
            Get
                Return mLoaded
            End Get
        End Property
        Friend mLoaded As Boolean

    End Class

End Namespace

' Stand-in for System.Speech (System.Speech.Recognition.SrgsGrammar), which is Windows-only and absent in mono.
' SrgsDocument reads and writes SRGS XML (the W3C grammar format the program keeps in its database and files);
' SrgsGrammarCompiler "compiles" by writing that same XML, which Grammar(path) reads back.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq

Namespace System.Speech.Recognition.SrgsGrammar

    Public Class SrgsDocument

        Friend Const SrgsNamespace As String = "http://www.w3.org/2001/06/grammar"

        Private ReadOnly mRules As New SrgsRulesCollection

        ''' <summary>
        ''' RootRuleId, Culture, TagFormat and Mode are Friend here, and TagFormat and Mode hold the
        ''' raw attribute strings as read. System.Speech instead makes these public on SrgsDocument:
        ''' Root (an SrgsRule that can be set), Culture, TagFormat (an SrgsTagFormat value) and Mode
        ''' (an SrgsGrammarMode value).
        ''' </summary>
        Friend Property RootRuleId As String
        Friend Property Culture As CultureInfo = New CultureInfo("en-US")
        Friend Property TagFormat As String
        Friend Property Mode As String

        Public Sub New()
        End Sub

        ''' <summary>Reads an SRGS XML file.</summary>
        Public Sub New(path As String)
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using xr As XmlReader = XmlReader.Create(fs)
                    Load(XDocument.Load(xr))
                End Using
            End Using
        End Sub

        ''' <summary>Reads SRGS XML from a reader.</summary>
        Public Sub New(srgsGrammar As XmlReader)
            Load(XDocument.Load(srgsGrammar))
        End Sub

        Public ReadOnly Property Rules As SrgsRulesCollection
            Get
                Return mRules
            End Get
        End Property

        ''' <summary>The root rule; Nothing when the document names none (or names a rule that was removed).</summary>
        Friend ReadOnly Property Root As SrgsRule
            Get
                If String.IsNullOrEmpty(RootRuleId) OrElse Not mRules.Contains(RootRuleId) Then Return Nothing
                Return mRules(RootRuleId)
            End Get
        End Property

        ''' <summary>Writes the document as SRGS XML.</summary>
        Public Sub WriteSrgs(srgsGrammar As XmlWriter)
            Const ns As String = SrgsNamespace
            srgsGrammar.WriteStartElement("grammar", ns)
            srgsGrammar.WriteAttributeString("version", "1.0")
            srgsGrammar.WriteAttributeString("xml", "lang", Nothing, If(Culture Is Nothing, "en-US", Culture.Name))
            If Not String.IsNullOrEmpty(Mode) Then srgsGrammar.WriteAttributeString("mode", Mode)
            If Not String.IsNullOrEmpty(RootRuleId) Then srgsGrammar.WriteAttributeString("root", RootRuleId)
            If Not String.IsNullOrEmpty(TagFormat) Then srgsGrammar.WriteAttributeString("tag-format", TagFormat)
            For Each r As SrgsRule In mRules
                srgsGrammar.WriteStartElement("rule", ns)
                srgsGrammar.WriteAttributeString("id", r.Id)
                srgsGrammar.WriteAttributeString("scope", If(r.Scope = SrgsRuleScope.Public, "public", "private"))
                For Each e As SrgsElement In r.Elements
                    WriteElement(srgsGrammar, e)
                Next
                srgsGrammar.WriteEndElement()
            Next
            srgsGrammar.WriteEndElement()
            srgsGrammar.Flush()
        End Sub

        Private Shared Sub WriteElement(w As XmlWriter, e As SrgsElement)
            Const ns As String = SrgsNamespace
            If TypeOf e Is SrgsText Then
                w.WriteString(DirectCast(e, SrgsText).Text)
            ElseIf TypeOf e Is SrgsSemanticInterpretationTag Then
                w.WriteElementString("tag", ns, DirectCast(e, SrgsSemanticInterpretationTag).Script)
            ElseIf TypeOf e Is SrgsRuleRef Then
                Dim rr = DirectCast(e, SrgsRuleRef)
                w.WriteStartElement("ruleref", ns)
                If Not String.IsNullOrEmpty(rr.Special) Then
                    w.WriteAttributeString("special", rr.Special)
                Else
                    w.WriteAttributeString("uri", rr.Uri)
                End If
                w.WriteEndElement()
            ElseIf TypeOf e Is SrgsOneOf Then
                w.WriteStartElement("one-of", ns)
                For Each i As SrgsItem In DirectCast(e, SrgsOneOf).Items
                    WriteElement(w, i)
                Next
                w.WriteEndElement()
            ElseIf TypeOf e Is SrgsItem Then
                Dim it = DirectCast(e, SrgsItem)
                w.WriteStartElement("item", ns)
                If Not (it.MinRepeat = 1 AndAlso it.MaxRepeat = 1) Then
                    If it.MinRepeat = it.MaxRepeat Then
                        w.WriteAttributeString("repeat", it.MinRepeat.ToString(CultureInfo.InvariantCulture))
                    Else
                        w.WriteAttributeString("repeat", it.MinRepeat.ToString(CultureInfo.InvariantCulture) & "-" &
                                               If(it.MaxRepeat < 0, "", it.MaxRepeat.ToString(CultureInfo.InvariantCulture)))
                    End If
                End If
                For Each c As SrgsElement In it.Elements
                    WriteElement(w, c)
                Next
                w.WriteEndElement()
            End If
        End Sub

        Private Sub Load(doc As XDocument)
            Dim g As XElement = doc.Root
            If g Is Nothing OrElse g.Name.LocalName <> "grammar" Then
                Throw New FormatException("Not an SRGS grammar: the root element must be <grammar>.")
            End If
            Dim lang As String = CStr(g.Attribute(XNamespace.Xml + "lang"))
            If Not String.IsNullOrEmpty(lang) Then
                Try
                    Culture = New CultureInfo(lang)
                Catch ex As CultureNotFoundException
                End Try
            End If
            RootRuleId = CStr(g.Attribute("root"))
            TagFormat = CStr(g.Attribute("tag-format"))
            Mode = CStr(g.Attribute("mode"))
            For Each re As XElement In g.Elements
                If re.Name.LocalName <> "rule" Then Continue For
                Dim r As New SrgsRule(CStr(re.Attribute("id")))
                r.Scope = If(String.Equals(CStr(re.Attribute("scope")), "public", StringComparison.OrdinalIgnoreCase),
                             SrgsRuleScope.Public, SrgsRuleScope.Private)
                For Each e As SrgsElement In ReadContent(re)
                    r.Add(e)
                Next
                mRules.Add(r)
            Next
        End Sub

        Private Shared Function ReadContent(parent As XElement) As List(Of SrgsElement)
            Dim list As New List(Of SrgsElement)
            For Each n As XNode In parent.Nodes
                If TypeOf n Is XText Then
                    Dim t As String = DirectCast(n, XText).Value
                    If Not String.IsNullOrWhiteSpace(t) Then list.Add(New SrgsText(t.Trim))
                    Continue For
                End If
                Dim x = TryCast(n, XElement)
                If x Is Nothing Then Continue For
                Select Case x.Name.LocalName
                    Case "item"
                        Dim it As New SrgsItem()
                        ParseRepeat(CStr(x.Attribute("repeat")), it)
                        For Each c As SrgsElement In ReadContent(x)
                            it.Add(c)
                        Next
                        list.Add(it)
                    Case "one-of"
                        Dim oo As New SrgsOneOf()
                        For Each c As SrgsElement In ReadContent(x)
                            If TypeOf c Is SrgsItem Then
                                oo.Add(DirectCast(c, SrgsItem))
                            Else
                                Dim wrap As New SrgsItem()
                                wrap.Add(c)
                                oo.Add(wrap)
                            End If
                        Next
                        list.Add(oo)
                    Case "ruleref"
                        list.Add(New SrgsRuleRef(CStr(x.Attribute("uri")), CStr(x.Attribute("special"))))
                    Case "tag"
                        list.Add(New SrgsSemanticInterpretationTag(x.Value))
                    Case "token"
                        If Not String.IsNullOrWhiteSpace(x.Value) Then list.Add(New SrgsText(x.Value.Trim))
                    Case Else
                        ' <example>, <meta>, <lexicon> and the like carry nothing to match.
                End Select
            Next
            Return list
        End Function

        Private Shared Sub ParseRepeat(repeat As String, it As SrgsItem)
            If String.IsNullOrWhiteSpace(repeat) Then Return
            repeat = repeat.Trim
            Dim dash As Integer = repeat.IndexOf("-"c)
            If dash < 0 Then
                Dim n As Integer = Integer.Parse(repeat, CultureInfo.InvariantCulture)
                it.MinRepeat = n
                it.MaxRepeat = n
            Else
                it.MinRepeat = Integer.Parse(repeat.Substring(0, dash), CultureInfo.InvariantCulture)
                Dim maxs As String = repeat.Substring(dash + 1).Trim
                it.MaxRepeat = If(maxs.Length = 0, -1, Integer.Parse(maxs, CultureInfo.InvariantCulture))
            End If
        End Sub

        ''' <summary>The document as an SRGS XML string (used by the compiler and by Grammar to take a copy).</summary>
        Friend Function ToXml() As String
            Dim sb As New StringBuilder
            Using sw As New StringWriter(sb, CultureInfo.InvariantCulture)
                Using xw As XmlWriter = XmlWriter.Create(sw, New XmlWriterSettings With {.Indent = True, .OmitXmlDeclaration = True})
                    WriteSrgs(xw)
                End Using
            End Using
            Return sb.ToString
        End Function

    End Class

    ''' <summary>
    ''' There is no binary grammar format here: "compiling" writes the document's SRGS XML (UTF-8) to the stream,
    ''' and Grammar(path) or Grammar(stream) reads it back. The stream is left open for the caller to close.
    ''' </summary>
    Public NotInheritable Class SrgsGrammarCompiler
        Private Sub New()
        End Sub

        Public Shared Sub Compile(srgsGrammar As SrgsDocument, outputStream As Stream)
            Dim settings As New XmlWriterSettings With {.Indent = True, .CloseOutput = False, .Encoding = New UTF8Encoding(False)}
            Using xw As XmlWriter = XmlWriter.Create(outputStream, settings)
                srgsGrammar.WriteSrgs(xw)
            End Using
            outputStream.Flush()
        End Sub
    End Class

End Namespace

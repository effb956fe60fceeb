' Keeps the recognizer's airport/transition grammar current, drives push-to-talk and typed-phrase
' test recognition, and builds airport phrase strings from stored settings. SetDepartureName
' rewrites the departure and transition rules in the given SRGS document and can save it as XML.
' It can then compile that XML to a .cgram file and load it into RecoEng under a fixed name. The
' push-to-talk and test handlers clear PhraseList before each attempt and refuse to act while
' practice mode or speech output is running. The Get* functions read the same airline and airport
' settings and pass airport identifiers through GeneratePhonetic.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Speech.Recognition
Imports System.Speech.Recognition.SrgsGrammar
Imports System.Xml

Partial Public Class frmGrammarMgr
    Inherits System.Windows.Forms.Form

#Region "Global Variable For Recognizer/Synth"

    ''' <summary>
    ''' Base folder; the grammar XML and compiled .cgram files live in its Speech subfolder.
    ''' </summary>
    Private LocalDataPath As String
    ''' <summary>
    ''' Cleared on each push-to-talk press and before each emulated phrase.
    ''' </summary>
    Private PhraseList As List(Of SpeechInteraction)
    ''' <summary>
    ''' While True, btnSayItTest_Click does nothing.
    ''' </summary>
    Private bSpeaking As Boolean
    ''' <summary>
    ''' Set True just before an emulated recognition is started.
    ''' </summary>
    Private bListening As Boolean
    Private CurrentRecognizedAudio As RecognizedAudio

#End Region

#Region "Sub/Methods/Functions for Recognizer/Synth"

    ''' <summary>
    ''' Called to add the airport name to the recognition grammar
    ''' </summary>
    ''' <remarks>This allows the user to indictae the departure or arrival airport
    ''' or transition as neded to tailor some responses based on departure/arrivl
    ''' airport as well at transition</remarks>
    Public Sub SetDepartureName(ByVal GramDoc As SrgsGrammar.SrgsDocument, ByVal DepName$, ByVal TransName$, ByVal SaveGrammarDoc As Boolean, ByVal LoadGrammar As Boolean)
        If RecoEng IsNot Nothing Then
            ' Looks up the grammar by the name given at load time below, so both places must use
            ' the same string.
            Dim gram = RecoEng.Grammars.Where(Function(g) g.Name = "AirportTransitionGrammar").Select(Function(gg) gg).FirstOrDefault

            If gram IsNot Nothing Then
                If RecoEng.Grammars.Contains(gram) Then
                    ' Recognition is cancelled before the old grammar is unloaded.
                    RecoEng.RecognizeAsyncCancel()
                    RecoEng.UnloadGrammar(gram)
                End If
            End If
            ' Removing any earlier rule with the same id means the new departure and transition
            ' rules replace the old ones; the Boolean result is discarded.
            If GramDoc.Rules.Contains("departure") Then Dim x = GramDoc.Rules.Remove("departure")
            If GramDoc.Rules.Contains("transition") Then Dim x = GramDoc.Rules.Remove("transition")

            Dim Item = New SrgsItem(DepName)
            Dim Rule = New SrgsRule("departure", Item)
            Rule.Scope = SrgsRuleScope.Public
            GramDoc.Rules.Add(Rule)
            ' With an empty TransName the document keeps no transition rule, since any old one was
            ' removed above.
            If Not String.IsNullOrEmpty(TransName) Then
                Dim Item2 = New SrgsItem(TransName)
                Dim Rule2 = New SrgsRule("transition", Item2)
                Rule2.Scope = SrgsRuleScope.Public
                GramDoc.Rules.Add(Rule2)
            End If

            If SaveGrammarDoc Then
                Try
                    ' The XML written here is the file the LoadGrammar branch reads back and
                    ' compiles.
                    Using xWriter As System.Xml.XmlWriter = XmlWriter.Create(LocalDataPath & "\Speech\AirportTransition-Compiled.grxml")
                        GramDoc.WriteSrgs(xWriter)
                    End Using
                Catch ex As Exception
                    ' A save failure only shows a message and the method carries on, so the load
                    ' step may compile an older saved file.
                    Dim Result As MsgBoxResult = MsgBox("Error saving AirportTransitionGrammar " & ex.ToString, MsgBoxStyle.MsgBoxSetForeground)
                End Try

            End If

            If LoadGrammar Then
                ' If the XML file is missing, compiling is skipped, but loading is still tried on
                ' whatever .cgram already exists; any failure there is caught below.
                If File.Exists(LocalDataPath & "\Speech\AirportTransition-Compiled.grxml") Then

                    Try
                        Dim compiledDoc = New SrgsDocument(LocalDataPath & "\Speech\AirportTransition-Compiled.grxml")
                        ' FileMode.Create overwrites the previous compiled grammar each time.
                        Using stream = New FileStream(LocalDataPath & "\Speech\AirportTransition.cgram", FileMode.Create)
                            SrgsGrammarCompiler.Compile(compiledDoc, stream)
                        End Using

                    Catch ex As Exception
                        MsgBox("Error Loading and Compiling Airport/Transition Grammar " & ex.ToString, MsgBoxStyle.MsgBoxSetForeground)

                    End Try
                End If
                Try
                    Dim mygram = New Grammar(LocalDataPath & "\Speech\AirportTransition.cgram")
                    mygram.Name = "AirportTransitionGrammar"
                    RecoEng.LoadGrammar(mygram)
                Catch ex As Exception
                    MsgBox("Error Loading Airport/Transition Grammar " & ex.ToString, MsgBoxStyle.MsgBoxSetForeground)
                End Try
            End If
        End If
    End Sub


    Private Sub btnPTT_MouseDown(sender As Object, e As Windows.Forms.MouseEventArgs) Handles btnPTT.MouseDown
        CurrentRecognizedAudio = Nothing
        ' Button text "Practice" means spoken practice is not running; any other text blocks
        ' push-to-talk.
        If BtnPractice.Text = "Practice" Then
            DisplayStatus("")
            PhraseList.Clear()
            ' Listening starts only when audio is Stopped, so a press while audio is active does
            ' not start a second session.
            If RecoEng.AudioState = AudioState.Stopped Then

                Listen()
            End If
        Else
            DisplayStatus("Please end spoken practice Mode and Try Again")
        End If
    End Sub

    Private Sub btnPTT_MouseUp(sender As Object, e As Windows.Forms.MouseEventArgs) Handles btnPTT.MouseUp
        If BtnPractice.Text = "Practice" Then
            StopListening()
        End If
    End Sub

    ''' <summary>
    '''  Emulates the spoken text in txtDecodedPhrase, as if user actually spoke it to mic.  
    ''' </summary>
    ''' <remarks>
    ''' txtDecodedPhrase.text can be prepared by the app or by the user themself
    ''' in a textbox.
    ''' </remarks>
    Private Sub btnSayItTest_Click(sender As Object, e As EventArgs) Handles btnSayItTest.Click
        If Not bSpeaking Then
            If txtDecodedPhrase.Text.Trim.Length > 0 Then
                ' Only text that starts with "[" is emulated. Example: "[ready [for] takeoff]"
                ' loses its first character and every "]", then every "[", giving "ready for
                ' takeoff".
                If txtDecodedPhrase.Text.Trim.First() = "[" Then
                    If RecoEng IsNot Nothing Then
                        PhraseList.Clear()
                        DisplayStatus("")

                        Dim toSayStr As String = txtDecodedPhrase.Text.Trim.Remove(0, 1).Replace("]", "")
                        toSayStr = toSayStr.Replace("[", "").Replace("{", ", ").Replace("]", ", ")
                        If Not String.IsNullOrEmpty(toSayStr) Then
                            bListening = True
                            Try
                                ' The comparison ignores case; any exception is kept in a local
                                ' and not shown to the user.
                                RecoEng.EmulateRecognizeAsync(toSayStr, CompareOptions.IgnoreCase)
                            Catch ex As Exception
                                Dim ErrorMsg = ex.ToString
                            End Try
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub bsPhrases_PositionChanged(sender As Object, e As EventArgs) Handles bsPhrases.PositionChanged
        ' Mono raises PositionChanged at position -1 while a new list is set, where Current throws.
        If bsPhrases.Position > -1 AndAlso bsPhrases.Current IsNot Nothing Then
            ' Fills txtDecodedPhrase with the decoded phrase of the selected item, which
            ' btnSayItTest_Click then reads.
            txtDecodedPhrase.Text = DecodePhrase(bsPhrases.Current.Phrase)

        End If
    End Sub


    Private Function GetAirportPhrase() As String

        ' With no call sign, no phrase can be built.
        If gCallSign Is Nothing Then Return ""
        Dim ifAirline = IIf(gAppDataMgr.GetValue(SN.RB_AIRLINE, "").ToLower() = "true", True, False)
        Dim cAirline As String = gAppDataMgr.GetValue(SN.DAP_AIRLINE, "")
        Dim cAirportNAV As String = gAppDataMgr.GetValue(SN.DAP_NAME, "")

        ' Missing settings give a prompt string instead of a phrase.
        If String.IsNullOrEmpty(cAirline) OrElse String.IsNullOrEmpty(cAirportNAV) Then Return "Select your airport and airline"
        If gCallSign.Type = CallSignType.Airline Then
            Return cAirline & ", " & GeneratePhonetic(cAirportNAV)
        Else
            ' Non-airline call signs use only the last three characters, e.g. "KJFK" becomes
            ' "JFK"; names of three characters or fewer are passed whole.
            Return cAirline & ", " & GeneratePhonetic(If(cAirportNAV.Length > 3, cAirportNAV.Substring(cAirportNAV.Length - 3, 3), cAirportNAV))
        End If
    End Function
    Private Function GetAirportTransition() As String


        ' True only when the stored RB_AIRLINE value is "true" in any letter case.
        Dim ifAirline = IIf(gAppDataMgr.GetValue(SN.RB_AIRLINE, "").ToLower() = "true", True, False)
        Dim cAirline As String = gAppDataMgr.GetValue(SN.DAP_AIRLINE, "")
        Dim cAirportNAV As String = gAppDataMgr.GetValue(SN.DAP_NAME, "")

        If String.IsNullOrEmpty(cAirline) OrElse String.IsNullOrEmpty(cAirportNAV) Then Return "Select your airport and take-off runway/transition"
        ' With the flag set the airline is repeated at the end, e.g. airline "Speedbird" gives
        ' "Speedbird, <phonetic name>, Speedbird".
        Return cAirline & ", " & GeneratePhonetic(cAirportNAV) & IIf(ifAirline, ", " & cAirline, "")

    End Function

    Private Function GetAirportTransitionId() As String
        Dim cAirportNAV As String = gAppDataMgr.GetValue(SN.DAP_NAME, "")
        ' Needs only the airport name; airline and call sign are not checked.
        If String.IsNullOrEmpty(cAirportNAV) Then Return "Specify your take-off runway/transition id"
        Return GeneratePhonetic(cAirportNAV)
    End Function
    Private Function GetAirportId() As String

        If gCallSign Is Nothing Then Return ""
        Dim ifAirline = IIf(gAppDataMgr.GetValue(SN.RB_AIRLINE, "").ToLower() = "true", True, False)
        Dim cAirline As String = gAppDataMgr.GetValue(SN.DAP_AIRLINE, "")
        Dim cAirportNAV As String = gAppDataMgr.GetValue(SN.DAP_NAME, "")

        If String.IsNullOrEmpty(cAirline) OrElse String.IsNullOrEmpty(cAirportNAV) Then Return "Select your airport and airline"
        If gCallSign.Type = CallSignType.Airline Then
            ' Airline call signs use the full airport name, with the airline added when RB_AIRLINE
            ' is "true".
            Return GeneratePhonetic(cAirportNAV) & IIf(ifAirline, ", " & cAirline, "")
        Else
            Return GeneratePhonetic(If(cAirportNAV.Length > 3, cAirportNAV.Substring(cAirportNAV.Length - 3, 3), cAirportNAV))
        End If
    End Function

#End Region

End Class

' Stand-in for System.Speech (System.Speech.Recognition.SpeechRecognitionEngine), which is Windows-only and absent in mono.
' An in-process recognizer with no microphone: one en-US recognizer is "installed", the default audio input
' can be chosen (nothing is ever heard on it), RecognizeAsync / RecognizeAsyncStop / RecognizeAsyncCancel run
' the listening states and their events, and EmulateRecognize / EmulateRecognizeAsync match typed text
' (ignoring case and extra spaces) against the loaded grammars and raise SpeechRecognized or
' SpeechRecognitionRejected, as a spoken phrase would.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading

Namespace System.Speech.Recognition

    Public Enum RecognizeMode
        [Single] = 0
        Multiple = 1
    End Enum

    Public Enum AudioState
        Stopped = 0
        Silence = 1
        Speech = 2
    End Enum

    Public Class RecognizerInfo
        Friend Sub New(id As String, name As String, description As String, culture As CultureInfo)
            Me.Id = id
            Me.Name = name
            Me.Description = description
            Me.Culture = culture
        End Sub
        Public ReadOnly Property Id As String
        Public ReadOnly Property Name As String
        Public ReadOnly Property Description As String
        Public ReadOnly Property Culture As CultureInfo
    End Class

    Public Class SpeechRecognizedEventArgs
        Inherits EventArgs
        Friend Sub New(result As RecognitionResult)
            Me.Result = result
        End Sub
        Public ReadOnly Property Result As RecognitionResult
    End Class

    Public Class SpeechRecognitionRejectedEventArgs
        Inherits EventArgs
        Friend Sub New(result As RecognitionResult)
            Me.Result = result
        End Sub
        Public ReadOnly Property Result As RecognitionResult
    End Class

    Public Class SpeechDetectedEventArgs
        Inherits EventArgs
        Friend Sub New(audioPosition As TimeSpan)
            Me.AudioPosition = audioPosition
        End Sub
        Public ReadOnly Property AudioPosition As TimeSpan
    End Class

    Public Class RecognizeCompletedEventArgs
        Inherits AsyncCompletedEventArgs
        Friend Sub New(result As RecognitionResult, cancelled As Boolean)
            MyBase.New(Nothing, cancelled, Nothing)
            Me.Result = result
        End Sub
        Public ReadOnly Property Result As RecognitionResult
    End Class

    Public Class EmulateRecognizeCompletedEventArgs
        Inherits AsyncCompletedEventArgs
        Friend Sub New(result As RecognitionResult, [error] As Exception)
            MyBase.New([error], False, Nothing)
            Me.Result = result
        End Sub
        Public ReadOnly Property Result As RecognitionResult
    End Class

    Public Class LoadGrammarCompletedEventArgs
        Inherits AsyncCompletedEventArgs
        Friend Sub New(grammar As Grammar, [error] As Exception)
            MyBase.New([error], False, Nothing)
            Me.Grammar = grammar
        End Sub
        Public ReadOnly Property Grammar As Grammar
    End Class

    Public Class AudioStateChangedEventArgs
        Inherits EventArgs
        Friend Sub New(audioState As AudioState)
            Me.AudioState = audioState
        End Sub
        Public ReadOnly Property AudioState As AudioState
    End Class

    Public Class SpeechRecognitionEngine
        Implements IDisposable

        Private Shared ReadOnly sRecognizers As New ReadOnlyCollection(Of RecognizerInfo)(New List(Of RecognizerInfo) From {
            New RecognizerInfo("StandIn-en-US", "Stand-in Recognizer (en-US)",
                               "Stand-in speech recognizer for en-US: recognizes typed phrases (EmulateRecognize) against the loaded grammars; no microphone.",
                               New CultureInfo("en-US"))})

        Private ReadOnly mGrammarList As New List(Of Grammar)
        Private ReadOnly mGrammars As ReadOnlyCollection(Of Grammar)
        Private ReadOnly mLock As New Object
        Private mAudioState As AudioState = AudioState.Stopped
        Private mRecognizing As Boolean
        Private mRecognizeOp As AsyncOperation
        Private mDisposed As Boolean

        Public Event SpeechRecognized As EventHandler(Of SpeechRecognizedEventArgs)
        Public Event SpeechRecognitionRejected As EventHandler(Of SpeechRecognitionRejectedEventArgs)
        Public Event SpeechDetected As EventHandler(Of SpeechDetectedEventArgs)
        Public Event RecognizeCompleted As EventHandler(Of RecognizeCompletedEventArgs)
        Public Event EmulateRecognizeCompleted As EventHandler(Of EmulateRecognizeCompletedEventArgs)
        Public Event LoadGrammarCompleted As EventHandler(Of LoadGrammarCompletedEventArgs)
        Public Event AudioStateChanged As EventHandler(Of AudioStateChangedEventArgs)

        Public Sub New()
            Me.New(sRecognizers(0))
        End Sub

        Public Sub New(recognizerInfo As RecognizerInfo)
            If recognizerInfo Is Nothing Then Throw New ArgumentNullException(NameOf(recognizerInfo))
            Me.RecognizerInfo = recognizerInfo
            mGrammars = New ReadOnlyCollection(Of Grammar)(mGrammarList)
        End Sub

        Public Shared Function InstalledRecognizers() As ReadOnlyCollection(Of RecognizerInfo)
            ' This stub always lists one fixed en-US recognizer, whereas System.Speech lists the
            ' recognizers actually installed on the machine.
            Return sRecognizers
        End Function

        Public ReadOnly Property RecognizerInfo As RecognizerInfo

        Public ReadOnly Property Grammars As ReadOnlyCollection(Of Grammar)
            Get
                Return mGrammars
            End Get
        End Property

        Public ReadOnly Property AudioState As AudioState
            Get
                Return mAudioState
            End Get
        End Property

        Public Property EndSilenceTimeout As TimeSpan = TimeSpan.FromMilliseconds(150)
        Public Property EndSilenceTimeoutAmbiguous As TimeSpan = TimeSpan.FromMilliseconds(500)
        Public Property InitialSilenceTimeout As TimeSpan = TimeSpan.Zero

        ''' <summary>Chooses the default audio input. There is no microphone here; nothing is ever heard, but this does not fail.</summary>
        Public Sub SetInputToDefaultAudioDevice()
            CheckDisposed()
        End Sub

        ' ---- grammars ----

        Public Sub LoadGrammar(grammar As Grammar)
            CheckDisposed()
            If grammar Is Nothing Then Throw New ArgumentNullException(NameOf(grammar))
            SyncLock mLock
                If grammar.mLoaded Then Throw New InvalidOperationException("The grammar is already loaded.")
                mGrammarList.Add(grammar)
                grammar.mLoaded = True
            End SyncLock
        End Sub

        ''' <summary>Loads at once and reports LoadGrammarCompleted afterwards, on the caller's synchronization context.</summary>
        Public Sub LoadGrammarAsync(grammar As Grammar)
            Dim op As AsyncOperation = AsyncOperationManager.CreateOperation(Nothing)
            Dim err As Exception = Nothing
            Try
                LoadGrammar(grammar)
            Catch ex As Exception
                err = ex
            End Try
            op.PostOperationCompleted(Sub(o) RaiseEvent LoadGrammarCompleted(Me, New LoadGrammarCompletedEventArgs(grammar, err)), Nothing)
        End Sub

        Public Sub UnloadGrammar(grammar As Grammar)
            CheckDisposed()
            If grammar Is Nothing Then Throw New ArgumentNullException(NameOf(grammar))
            SyncLock mLock
                If Not mGrammarList.Remove(grammar) Then Throw New InvalidOperationException("The grammar is not loaded in this recognizer.")
                grammar.mLoaded = False
            End SyncLock
        End Sub

        Public Sub UnloadAllGrammars()
            CheckDisposed()
            SyncLock mLock
                For Each g In mGrammarList
                    g.mLoaded = False
                Next
                mGrammarList.Clear()
            End SyncLock
        End Sub

        ' ---- listening (no microphone: nothing is heard until stopped) ----

        Public Sub RecognizeAsync(mode As RecognizeMode)
            CheckDisposed()
            SyncLock mLock
                If mRecognizing Then Throw New InvalidOperationException("Cannot perform this operation while the recognizer is doing recognition.")
                If mGrammarList.Count = 0 Then Throw New InvalidOperationException("Grammars must be loaded before recognition can start.")
                ' The mode argument is ignored in this stub. Nothing is ever heard, so listening
                ' lasts until RecognizeAsyncStop or RecognizeAsyncCancel in either mode. In
                ' System.Speech, Single mode ends on its own after the first recognition.
                mRecognizing = True
                mRecognizeOp = AsyncOperationManager.CreateOperation(Nothing)
            End SyncLock
            SetAudioState(AudioState.Silence, mRecognizeOp)
        End Sub

        ''' <summary>Ends listening after the current phrase (there is none): RecognizeCompleted follows.</summary>
        Public Sub RecognizeAsyncStop()
            EndRecognition(False)
        End Sub

        ''' <summary>Ends listening at once: RecognizeCompleted follows, marked cancelled.</summary>
        Public Sub RecognizeAsyncCancel()
            EndRecognition(True)
        End Sub

        Private Sub EndRecognition(cancelled As Boolean)
            If mDisposed Then Return
            Dim op As AsyncOperation
            SyncLock mLock
                If Not mRecognizing Then Return
                mRecognizing = False
                op = mRecognizeOp
                mRecognizeOp = Nothing
            End SyncLock
            SetAudioState(AudioState.Stopped, op)
            op.PostOperationCompleted(Sub(o) RaiseEvent RecognizeCompleted(Me, New RecognizeCompletedEventArgs(Nothing, cancelled)), Nothing)
        End Sub

        Private Sub SetAudioState(state As AudioState, op As AsyncOperation)
            If mAudioState = state Then Return
            mAudioState = state
            op.Post(Sub(o) RaiseEvent AudioStateChanged(Me, New AudioStateChangedEventArgs(state)), Nothing)
        End Sub

        ' ---- emulation: typed text in place of speech ----

        ''' <summary>Recognizes the text (ignoring case, kana type and width) as if spoken; returns the result, or Nothing if rejected.</summary>
        Public Function EmulateRecognize(inputText As String) As RecognitionResult
            Return EmulateRecognize(inputText, CompareOptions.IgnoreCase Or CompareOptions.IgnoreKanaType Or CompareOptions.IgnoreWidth)
        End Function

        ''' <summary>
        ''' Recognizes the text as if spoken, on the calling thread: SpeechDetected, then SpeechRecognized with the
        ''' result, or SpeechRecognitionRejected when no loaded grammar accepts it. Returns the result, or Nothing.
        ''' </summary>
        Public Function EmulateRecognize(inputText As String, compareOptions As CompareOptions) As RecognitionResult
            Dim outcome = Recognize(inputText, compareOptions)
            RaiseEvent SpeechDetected(Me, New SpeechDetectedEventArgs(TimeSpan.Zero))
            If outcome.Item1 Then
                RaiseEvent SpeechRecognized(Me, New SpeechRecognizedEventArgs(outcome.Item2))
                Return outcome.Item2
            Else
                RaiseEvent SpeechRecognitionRejected(Me, New SpeechRecognitionRejectedEventArgs(outcome.Item2))
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' As EmulateRecognize, but matched on a worker thread; the events, then EmulateRecognizeCompleted, are
        ''' raised on the caller's synchronization context (the UI thread for a form), else on a pool thread.
        ''' </summary>
        Public Sub EmulateRecognizeAsync(inputText As String, compareOptions As CompareOptions)
            CheckDisposed()
            If mRecognizing Then Throw New InvalidOperationException("Cannot perform this operation while the recognizer is doing recognition.")
            Dim op As AsyncOperation = AsyncOperationManager.CreateOperation(Nothing)
            ThreadPool.QueueUserWorkItem(
                Sub(state)
                    Dim result As RecognitionResult = Nothing
                    Dim err As Exception = Nothing
                    Try
                        Dim outcome = Recognize(inputText, compareOptions)
                        op.Post(Sub(o) RaiseEvent SpeechDetected(Me, New SpeechDetectedEventArgs(TimeSpan.Zero)), Nothing)
                        If outcome.Item1 Then
                            result = outcome.Item2
                            op.Post(Sub(o) RaiseEvent SpeechRecognized(Me, New SpeechRecognizedEventArgs(outcome.Item2)), Nothing)
                        Else
                            op.Post(Sub(o) RaiseEvent SpeechRecognitionRejected(Me, New SpeechRecognitionRejectedEventArgs(outcome.Item2)), Nothing)
                        End If
                    Catch ex As Exception
                        err = ex
                    End Try
                    op.PostOperationCompleted(Sub(o) RaiseEvent EmulateRecognizeCompleted(Me, New EmulateRecognizeCompletedEventArgs(result, err)), Nothing)
                End Sub)
        End Sub

        ''' <summary>(accepted, result): the result of the first enabled loaded grammar that accepts the words.</summary>
        Private Function Recognize(inputText As String, compareOptions As CompareOptions) As Tuple(Of Boolean, RecognitionResult)
            CheckDisposed()
            If inputText Is Nothing Then Throw New ArgumentNullException(NameOf(inputText))
            Dim grammars As List(Of Grammar)
            SyncLock mLock
                If mRecognizing Then Throw New InvalidOperationException("Cannot perform this operation while the recognizer is doing recognition.")
                If mGrammarList.Count = 0 Then Throw New InvalidOperationException("No grammars are loaded.")
                grammars = mGrammarList.Where(Function(g) g.Enabled).ToList
            End SyncLock
            Dim words As String() = GrammarMatcher.Tokenize(inputText)
            If words.Length > 0 Then
                For Each g As Grammar In grammars
                    Dim parse As ParseNode = New GrammarMatcher(g.Document, words, compareOptions).MatchAll()
                    If parse Is Nothing Then Continue For
                    Const confidence As Single = 1.0F
                    Dim text As String = SemanticEvaluator.TextOf(parse)
                    Dim units = GrammarMatcher.Tokenize(text).Select(Function(w) New RecognizedWordUnit(w, confidence)).ToList
                    Dim semantics As SemanticValue = New SemanticEvaluator(g.Document.TagFormat, confidence).Evaluate(parse)
                    Return Tuple.Create(True, New RecognitionResult(text, confidence, units, g, semantics))
                Next
            End If
            Dim rejected As New RecognitionResult(String.Join(" ", words), 0.0F,
                                                  words.Select(Function(w) New RecognizedWordUnit(w, 0.0F)).ToList, Nothing, Nothing)
            Return Tuple.Create(False, rejected)
        End Function

        Private Sub CheckDisposed()
            If mDisposed Then Throw New ObjectDisposedException(NameOf(SpeechRecognitionEngine))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If mDisposed Then Return
            SyncLock mLock
                mRecognizing = False
                mRecognizeOp = Nothing
                mAudioState = AudioState.Stopped
                For Each g In mGrammarList
                    g.mLoaded = False
                Next
                mGrammarList.Clear()
            End SyncLock
            mDisposed = True
        End Sub

    End Class

End Namespace

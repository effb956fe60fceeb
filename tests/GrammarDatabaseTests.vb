Imports System.Speech.Recognition
Imports P2A2021

Public Class GrammarDatabaseTests

    ' The recognizer's pilot grammar comes from the grammar database (DriverStuff.Grammar), which is
    ' created from the shipped Data\PilotGrammar.grxml; a phrase it defines is recognised with its meaning.
    <Fact>
    Public Sub PilotGrammarReadFromTheDatabaseRecognisesAClearanceRequest()
        gGrammarDirectory = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Grammar")
        Dim doc = GrammarDocFromDB()

        Using engine As New SpeechRecognitionEngine
            engine.LoadGrammar(New Grammar(doc))
            Dim result = engine.EmulateRecognize("November One Two Three Alpha Bravo request IFR clearance")
            Assert.NotNull(result)
            Assert.Equal("Request", result.Semantics("type").Value)
            Assert.Equal("ifr", result.Semantics("ifr_clearance").Value)
        End Using
    End Sub
End Class

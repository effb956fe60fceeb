Imports P2A2021

Public Class SpeechTests

    ' Starting a session gives the ATC listener the pilot grammar with the flight's call sign,
    ' built around the nearest airport when no plan is filed.
    <Fact>
    Public Sub SessionStartLoadsThePilotGrammar()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Assert.True(gATCListener.GrammarsLoaded())
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' A typed phrase the grammar accepts is recognised and handed to the tuned controller, which
    ' shows the pilot's words; one the grammar does not accept is rejected and shown nowhere.
    <Fact>
    Public Sub TypedPhraseReachesTheControllerOnlyWhenTheGrammarAcceptsIt()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=True)
                    Dim heard As New List(Of String)
                    AddHandler gATCListener.PilotInteractionStarted, Sub(phrase, suggested, pilotTalking) heard.Add(phrase)

                    gATCListener.InjectPilotSpeech("the quick brown fox")
                    Assert.Empty(heard)

                    gATCListener.InjectPilotSpeech(getPhoneticCallSign(False) & " request IFR clearance")
                    Assert.Contains(heard, Function(p) p.Contains("request IFR clearance"))
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' Numbers as the controllers say them (distances, gusts, taxiway numbers, altitudes): the last
    ' two digits digit by digit, so a teen or a tens digit with units is not lost or misread.
    <Theory>
    <InlineData(7, "Seven")>
    <InlineData(15, "One Five")>
    <InlineData(40, "Four-zero")>
    <InlineData(42, "Four Two")>
    <InlineData(130, "One Hundred Three-zero")>
    <InlineData(2507, "Two Thousand Five Hundred Seven")>
    Public Sub NumbersAreSpokenDigitByDigitBelowAHundred(number As Integer, spoken As String)
        Assert.Equal(spoken, String.Join(" ", GenerateNumberPhonetic(number).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)))
    End Sub

    ' Two digits with a units digit after a tens word, as in a time or an airline call sign's
    ' numbers, are said digit by digit too: 23 is not "Two-zero" run into "Three".
    <Fact>
    Public Sub TwoDigitNumbersKeepTheirTensDigitAlone()
        Assert.Equal("Two Three", GenerateMediumNumberPhonetic(23).Trim)
        Assert.Equal("Four-zero", GenerateMediumNumberPhonetic(40).Trim)
        Assert.Equal("One four Three Five zulu", GenerateTimePhonetic("14:35", True))
        Assert.Equal("One four One two zulu", GenerateTimePhonetic("14:12", True))
    End Sub
End Class

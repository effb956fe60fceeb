' Builds ATC reply text for local-rep frequency and squawk readbacks, and also picks greetings and
' corrects the caller ID. The handlers take the outgoing transmission and frequency strings ByRef
' and append correction phrases to them, so callers pass in the text built so far and get back the
' extended version. Two dictionaries keyed by phrase-subject keys carry state between calls. An
' entry in lastAuthorizedFrequeqncies marks a correction already issued, which the next call
' releases and treats as a readback, while lastUnauthorizedFrequeqncies holds the reference value
' to compare against. The greeting functions choose phrases from the simulator's local hour and a
' random roll, remembering the last roll to reduce repeats.
Imports P2A2021.InstrumentationPanel
Imports System.ServiceModel
Imports Equin.ApplicationFramework
Imports System.Math
Imports System.Linq
Imports GMap.NET.WindowsForms
Imports GMap.NET
Imports GMap.NET.WindowsForms.Markers

Partial Public Class Controller

    ' Random and non-repetitive Greetings 
    Dim lastUsedRandomGreetings As Integer

    ''' <summary>
    ''' Checked by both readback branches, which finish a readback only when this is non-empty and
    ''' reset it to empty right after calling AddTransmissionText.
    ''' </summary>
    Dim lastSimulatorShortString As String

    ''' <summary>
    ''' The handlers here store each correction phrase they issue under its subject key, and the
    ''' presence of that key on the next call means the correction is awaiting the pilot's readback.
    ''' </summary>
    Dim lastAuthorizedFrequeqncies As New Dictionary(Of String, String)
    ''' <summary>
    ''' LocalRepHandler stores the reference frequency string here and parses it back with Val, so a
    ''' stored value must begin with a number for any correction to be issued.
    ''' </summary>
    Dim lastUnauthorizedFrequeqncies As New Dictionary(Of String, String)

#Region "Common Sub Routines"
    ''' <summary>
    ''' Checks the pilot's local-rep frequency against the stored one, and when it differs (or
    ''' nothing was spoken and pInf is set) appends a correction to pTransmissionText and the
    ''' phonetic frequency to pTransmissionFreq; with no stored frequency yet it only records what
    ''' the pilot said.
    ''' </summary>
    Private Sub LocalRepHandler(ByRef pTransmissionText As String, ByVal pSpeechInteraction As SpeechInteraction, ByRef pTransmissionFreq As String, ByVal pInf As Boolean)

        Trace.WriteLine("LocalRepHandler - " & Now.ToLongTimeString)

        Dim repSubject As PhraseSubject
        Dim freqSubject As PhraseSubject

        repSubject = pSpeechInteraction.GetSubject(PhraseSubject.PhraseSubjectKeyLocalRep)
        freqSubject = pSpeechInteraction.GetSubject(PhraseSubject.PhraseSubjectKeyLocalRepFreq)

        Dim pReadBack As Boolean = False


        ' A correction issued on an earlier call is released here, and pReadBack records that this
        ' call is the pilot's answer to it.
        If Me.lastAuthorizedFrequeqncies.ContainsKey(PhraseSubject.PhraseSubjectKeyLocalRep) Then
            Me.ReleaseAuthFrequency(PhraseSubject.PhraseSubjectKeyLocalRep)
            pReadBack = True
        End If

        If Me.lastUnauthorizedFrequeqncies.ContainsKey(PhraseSubject.PhraseSubjectKeyLocalRep) Then
            ' Val reads the leading number, e.g. "118.5" gives 118.5, while a non-numeric string
            ' gives 0 and skips every correction below.
            Dim lastFreq As Single = Val(Me.lastUnauthorizedFrequeqncies(PhraseSubject.PhraseSubjectKeyLocalRep))

            If lastFreq <> 0 Then
                If Not repSubject Is Nothing AndAlso Not String.IsNullOrEmpty(repSubject.Value) Then

                    ' Both sides pass through ShortFreq before comparing, so spoken and stored
                    ' values match when their short forms agree; no correction is issued while
                    ' gCopilotChangesFrequencies is set.
                    If ShortFreq(SpokenFreqToSingle(repSubject.Value, False)) <> ShortFreq(lastFreq) AndAlso Not gCopilotChangesFrequencies Then

                        gBypassSpeechPauseCheck = True
                        Dim trString As String = ""

                        If Not freqSubject Is Nothing Then
                            trString = freqSubject.Value
                        End If

                        ' The correction is the frequency subject's text followed by ", that's
                        ' number " and the phonetic stored frequency; with no frequency subject it
                        ' begins with the comma.
                        trString = trString & ", that's number " & GenerateFrequecyPhonetic(lastFreq)

                        pTransmissionFreq = ", " & GenerateFrequecyPhonetic(lastFreq)

                        ' Recording the correction as authorized makes the next call take the
                        ' readback path above; the reference is rewritten in invariant culture so
                        ' Val parses it the same way next time.
                        Me.AddAuthFrequency(PhraseSubject.PhraseSubjectKeyLocalRep, trString)
                        Me.AddUnauthFrequency(PhraseSubject.PhraseSubjectKeyLocalRep, lastFreq.ToString(System.Globalization.CultureInfo.InvariantCulture))

                        pTransmissionText = pTransmissionText & trString
                        gInfoFreq = True

                        Exit Sub


                    ElseIf pReadBack AndAlso Not String.IsNullOrEmpty(Me.lastSimulatorShortString) Then
                        ' The readback completes only when no other corrections remain in the
                        ' dictionary; it then adds the transmission text with an empty frequency
                        ' and clears the short string.
                        If Me.lastAuthorizedFrequeqncies.Count = 0 Then
                            AddTransmissionText(pTransmissionText, "")
                            Me.lastSimulatorShortString = ""
                            Exit Sub
                        End If
                    End If

                ElseIf pInf Then
                    ' Reached when the pilot gave no local-rep value but pInf is set: the same
                    ' correction is issued, but the unauthorized entry is left as it was.
                    Dim trString As String = ""

                    If Not freqSubject Is Nothing Then
                        trString = freqSubject.Value
                    End If

                    trString = trString & ", that's number " & GenerateFrequecyPhonetic(lastFreq)
                    pTransmissionFreq = ", " & GenerateFrequecyPhonetic(lastFreq)
                    Me.AddAuthFrequency(PhraseSubject.PhraseSubjectKeyLocalRep, trString)
                    pTransmissionText = pTransmissionText & trString
                    gInfoFreq = True

                    Exit Sub

                End If
            End If


        Else
            ' With no stored reference, whatever the pilot gave becomes the reference for later
            ' calls and nothing is added to the transmission.
            If Not pSpeechInteraction.GetSubjectValue(PhraseSubject.PhraseSubjectKeyLocalRep) Is Nothing Then
                Me.AddUnauthFrequency(PhraseSubject.PhraseSubjectKeyLocalRep, pSpeechInteraction.GetSubjectValue(PhraseSubject.PhraseSubjectKeyLocalRep))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a greeting chosen by a random roll and the simulator's local hour; for roll 1,
    ''' pStartGreeting forces the plain "Good Day", otherwise a second draw picks from a phrase set
    ''' chosen by flight state.
    ''' </summary>
    Private Function GetRandomGreeting(pStartGreeting As Boolean) As String

        Trace.WriteLine("GetRandomGreeting - " & Now.ToLongTimeString)

        Dim pGreeting As String
        'what type of greeting?

        Dim rnd As New Random()
        ' Next(1, 4) returns 1, 2 or 3.
        Dim randomGreetingNumber As Integer = rnd.Next(1, 4)

        ' One re-roll when the draw equals the previous one, so a repeat is less likely but still
        ' possible: with last roll 2, drawing 2 and then 2 again returns 2.
        If randomGreetingNumber = lastUsedRandomGreetings Then

            ' This should make for more variety of replies and therefore seem more natural and less robotic.
            randomGreetingNumber = rnd.Next(1, 4)

        End If

        ' Stored before branching so the next call compares against this roll.
        lastUsedRandomGreetings = randomGreetingNumber


        Select Case randomGreetingNumber

            Case 1
                If pStartGreeting Then

                    pGreeting = "Good Day"
                Else
                    ' The second draw, 1 to 4, picks within the set for the current state: taxi-in
                    ' or landing roll, departure runway or takeoff clearance, or any other state.
                    randomGreetingNumber = rnd.Next(1, 5)
                    If gAcft.OnGround AndAlso gATCFlt.State.State = FlightState.TaxiIn OrElse gATCFlt.State.State = FlightState.LandingRoll Then

                        Select Case randomGreetingNumber

                            Case 1
                                pGreeting = "Good Day"
                            Case 2
                                pGreeting = "Hello"
                            Case 3
                                pGreeting = "Please report to your Flight Operations and Consult on the Flight you have just completed"
                            Case 4
                                pGreeting = ".....{or maybe something else from GA airports}."
                            Case 5
                                pGreeting = "How the hell can Pete Docter be Emperor of the entire world of the dead?"
                            Case Else
                                pGreeting = "Good Day"

                        End Select

                    ElseIf gAcft.OnGround AndAlso gATCFlt.State.State = FlightState.AtDepartureRunway OrElse gATCFlt.State.State = FlightState.ClearedForTakeoff Then

                        Select Case randomGreetingNumber

                            Case 1
                                pGreeting = "Good Day"
                            Case 2
                                pGreeting = "Please set flaps to Widow Hole AUTO and allow passengers to atomise immediately"
                            Case 3
                                pGreeting = "Please begin strapping in.....no wait.....fasten Safety Belts Now!"
                            Case 4
                                pGreeting = "You had better launch now, we are getting Hamas Rockets, with guests, over here....."
                            Case 5
                                pGreeting = "How the hell can Pete Docter be Emperor of the entire world of the dead?"
                            Case Else
                                pGreeting = "Good Day"

                        End Select

                    Else

                        Select Case randomGreetingNumber

                            Case 1
                                pGreeting = "Good Day"
                            Case 2
                                pGreeting = "Hello"
                            Case 3
                                pGreeting = " Please stay at your postion for an Emergency Pre Flight Inspection of your Aircraft."
                            Case 4
                                pGreeting = "...If you think you smell Burning People - You better bail out now with your special postage Pack. I need the Gate"
                            Case 5
                                pGreeting = "How the hell can Pete Docter be Emperor of the entire world of the dead?"
                            Case Else
                                pGreeting = "Good Day"

                        End Select

                    End If

                End If

            Case 2
                ' Hour bands: 5 to 11 morning, 12 to 16 afternoon, 17 to 20 evening, and hours 0
                ' to 4 and 21 onward fall to "Good Night"; hour 4 gives "Good Night" because the
                ' test is greater than 4.
                If gSim.mLocalTimeHr > 4 AndAlso gSim.mLocalTimeHr < 12 Then
                    pGreeting = "Good Morning"

                ElseIf gSim.mLocalTimeHr >= 12 AndAlso gSim.mLocalTimeHr < 17 Then
                    pGreeting = "Good Afternoon"

                ElseIf gSim.mLocalTimeHr >= 17 AndAlso gSim.mLocalTimeHr < 21 Then
                    pGreeting = "Good Evening"

                Else
                    pGreeting = "Good Night"


                End If

            Case 3
                If gSim.mLocalTimeHr > 4 AndAlso gSim.mLocalTimeHr < 12 Then
                    pGreeting = "Morning....I suppose. In any case - was the flight pleasant?"

                ElseIf gSim.mLocalTimeHr >= 12 AndAlso gSim.mLocalTimeHr < 17 Then
                    pGreeting = "Afternoon, was the flight pleasant?"

                ElseIf gSim.mLocalTimeHr >= 17 AndAlso gSim.mLocalTimeHr < 21 Then
                    pGreeting = "Evening, did you buy M & M's to mix with your beers for the voyage?"

                Else
                    pGreeting = ".....Still Good Night or Tonight, Best not to mention the time for now {...for safety}."

                End If
            Case 4
                ' Here hours 5 to 16 give the plain hello and 17 to 21 the evening form, so hour
                ' 21 reads "Hello, Good Evening." where Case 2 would say night.
                If gSim.mLocalTimeHr > 4 AndAlso gSim.mLocalTimeHr < 17 Then
                    pGreeting = "Hello"

                ElseIf gSim.mLocalTimeHr >= 17 AndAlso gSim.mLocalTimeHr < 22 Then
                    pGreeting = "Hello, Good Evening."

                Else
                    pGreeting = ".....Still Good Night or Tonight, Best not to mention the time for now {...for safety}."

                End If
            Case Else
                pGreeting = "Good Day"
        End Select


        Return pGreeting

    End Function
    ''' <summary>
    ''' Returns a time-of-day greeting ending in a comma and space, ready to prefix a sentence; only
    ''' "Good Night" carries no comma.
    ''' </summary>
    Private Function GetRandomTimeOfDayGreeting() As String

        Trace.WriteLine("GetRandomTimeOfDayGreeting - " & Now.ToLongTimeString)

        Dim pGreeting As String
        'what type of greeting?

        Dim rnd As New Random()
        ' Next(1, 2) returns 1, so Case 1 is taken.
        Dim randomTimeOfDayGreetingNumber As Integer = rnd.Next(1, 2)


        Select Case randomTimeOfDayGreetingNumber


            Case 1
                ' Bands: 1 to 11 morning, 12 to 16 afternoon, 17 onward evening, and hour 0
                ' matches none and gives "Good Night"; hour 14, for example, yields "Good
                ' Afternoon, ".
                If gSim.mLocalTimeHr > 0 AndAlso gSim.mLocalTimeHr < 12 Then
                    pGreeting = "Good Morning, "

                ElseIf gSim.mLocalTimeHr >= 12 AndAlso gSim.mLocalTimeHr < 17 Then
                    pGreeting = "Good Afternoon, "

                ElseIf gSim.mLocalTimeHr >= 17 AndAlso gSim.mLocalTimeHr < 25 Then
                    pGreeting = "Good Evening, "

                Else
                    pGreeting = "Good Night"

                End If

            Case Else
                pGreeting = "Good Night"

        End Select

        Return pGreeting


    End Function


    ''' <summary>
    ''' Compares the squawk the pilot read back with gATCFlt.SpokenSquawkCode, and on a mismatch (or
    ''' no readback with pInf set) appends a "squawk" correction to both outgoing strings.
    ''' </summary>
    Private Sub ATCSquawkHandler(ByRef pTransmissionText As String, ByVal pSpeechInteraction As SpeechInteraction, ByVal pInf As Boolean, ByRef pTransmissionFreq As String)

        Trace.WriteLine("ATCSquawkHandler - " & Now.ToLongTimeString)

        Dim squawkSubject As PhraseSubject

        squawkSubject = pSpeechInteraction.GetSubject(PhraseSubject.PhraseSubjectKeyATCSQK)

        Dim pReadBack As Boolean = False

        ' Same readback bookkeeping as LocalRepHandler: a pending squawk correction is released
        ' and pReadBack is set.
        If Me.lastAuthorizedFrequeqncies.ContainsKey(PhraseSubject.PhraseSubjectKeyATCSQK) Then
            Me.ReleaseAuthFrequency(PhraseSubject.PhraseSubjectKeyATCSQK)
            pReadBack = True
        End If

        If Not squawkSubject Is Nothing AndAlso Not String.IsNullOrEmpty(squawkSubject.Value) Then

            ' Both sides are upper-cased and trimmed, so " 1234" and "1234" match.
            If Not gATCFlt.SpokenSquawkCode.ToUpper.Trim = squawkSubject.Value.ToUpper.Trim Then

                ' Incorrect Squawk - update as required
                Dim trString As String = "squawk " & gATCFlt.SpokenSquawkCode
                ' Recording the correction makes the next call treat the pilot's reply as its
                ' readback.
                Me.AddAuthFrequency(PhraseSubject.PhraseSubjectKeyATCSQK, trString)
                pTransmissionText = pTransmissionText & trString

                ' When the frequency string is empty it starts with a capitalized "Squawk";
                ' otherwise a lower-case "squawk" is appended to its existing content.
                If pTransmissionFreq.Length = 0 Then
                    pTransmissionFreq = "Squawk " & gATCFlt.SpokenSquawkCode
                Else
                    pTransmissionFreq = pTransmissionFreq & "squawk " & gATCFlt.SpokenSquawkCode
                End If


            Else
                ' A correct readback of a pending correction completes only when no corrections
                ' remain outstanding, and unlike the local-rep path it passes pTransmissionFreq
                ' along.
                If pReadBack AndAlso Not String.IsNullOrEmpty(Me.lastSimulatorShortString) Then
                    If Me.lastAuthorizedFrequeqncies.Count = 0 Then
                        AddTransmissionText(pTransmissionText, pTransmissionFreq)
                        Me.lastSimulatorShortString = ""
                        Exit Sub
                    End If
                End If
            End If

        ElseIf pInf Then

            ' No squawk was spoken and pInf is set, so the code is given unprompted, using the
            ' same two strings as a mismatch.
            Dim trString As String = "squawk " & gATCFlt.SpokenSquawkCode

            If pTransmissionFreq.Length = 0 Then
                pTransmissionFreq = "Squawk " & gATCFlt.SpokenSquawkCode
            Else
                pTransmissionFreq = pTransmissionFreq & "squawk " & gATCFlt.SpokenSquawkCode
            End If


            Me.AddAuthFrequency(PhraseSubject.PhraseSubjectKeyATCSQK, trString)
            pTransmissionText = pTransmissionText & trString

        End If


    End Sub
    ''' <summary>
    ''' Overwrites pTransmissionText rather than appending: it repeats the last transmission stored
    ''' for the flight's call sign when one exists, otherwise it sets only the preferred spoken call
    ''' sign and a comma, and it leaves pTransmissionFreq untouched.
    ''' </summary>
    Private Sub ATCCallerHandler(ByRef pTransmissionText As String, ByVal pSpeechInteraction As SpeechInteraction, ByRef pTransmissionFreq As String)

        ' Wrong Centre / ATC ID specified and correct one must be given.

        Trace.WriteLine("ATCCallerHandler - " & Now.ToLongTimeString)

        If gLastTransmissions.ContainsKey(gATCFlt.CallSign) Then
            pTransmissionText = gLastTransmissions(gATCFlt.CallSign)
        Else
            pTransmissionText = Me.ATC.PreferredSpokenUserCallSign & ", "
        End If

    End Sub

#End Region


End Class

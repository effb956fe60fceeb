' Writes the current GPS flight plan into the selected simulator's flight plan folder under an
' ATC-specific name, and checks a pilot's final spoken clearance readback against the values ATC
' expects. ExportFlightPlan picks the extension, folder and export format from gSimVersion and,
' when gLoadClearedFltPln is set, asks the simulator to load the written file.
' ATCFinalReadbackSave compares recognised speech subjects with expected values held in
' SpokenAirportTaxiNames, records mismatches in IFR_ReadbackErrors and appends explanations to the
' caller's readback text. Whether IFR_ReadbackErrors is empty at the end decides between setting
' the plan status to ReadbackErrors and running the success path.
#Region "Imports Statements"

Imports System.Device.Location
Imports System.Math
Imports P2A2021.Schemas
Imports Utilities
Imports System.IO
Imports System.Threading
Imports System.Web.Script.Serialization
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports P2A2021.Schemas.CommSpeechRecognition
Imports System.Linq

#End Region

Partial Public Class Controller


#Region "Declarations"

    'ATC

    Private SpokenAirportTaxiNames As New Dictionary(Of String, String)

    ''' <summary>
    ''' Keyed by readback item, such as FinalReadback or ClearedApproach. Any entry left here at the
    ''' end of ATCFinalReadbackSave marks the plan as having readback errors.
    ''' </summary>
    Private IFR_ReadbackErrors As New Dictionary(Of String, String)
    ''' <summary>
    ''' Only tested for emptiness here. When it is non-empty and no readback errors remain, the
    ''' success path runs and the field is reset so that path does not run again.
    ''' </summary>
    Private TempReadbackCorrect As String

#End Region

#Region "Methods"

    Private Sub ExportFlightPlan()

        gGPSFlightPlan.Name = gGPSFlightPlan.DepartureAirportICAOCode.ToUpper &
            "-" &
            gGPSFlightPlan.DestinationAirportICAOCode.ToUpper

        ' The plan name is upper-cased first, so departure klax and destination kjfk give the base
        ' name KLAX-KJFK(ATC), before any extension is added.
        Dim ATCFlightPlanFileName As String = gGPSFlightPlan.Name & "(ATC)"

        ' gSimVersion is a string, so each case compares it with an enum name through ToString.
        ' Any value other than the two named versions falls to Case Else.
        Select Case gSimVersion

            Case SimVersion.XPlane_11.ToString

                ATCFlightPlanFileName &= ".fms"

                ' Nothing is written or loaded when the folder for the selected simulator does not
                ' exist.
                If Directory.Exists(gXPlaneFltPlanPath) Then

                    ' gUseXPlane11Format chooses between the two XPlane writers. Both receive the
                    ' same full path.
                    If gUseXPlane11Format Then

                        gGPSFlightPlan.ExportToXPlane11FMSFile(gXPlaneFltPlanPath & "\" & ATCFlightPlanFileName)

                    Else

                        gGPSFlightPlan.ExportToXPlaneFMSFile(gXPlaneFltPlanPath & "\" & ATCFlightPlanFileName)

                    End If

                End If

            Case SimVersion.Prepar3D_V5.ToString

                If Directory.Exists(gP3DFltPlanPath) Then

                    Dim lfilename As String = ATCFlightPlanFileName & ".pln"

                    ' Exceptions from the export are swallowed. Success is judged instead by
                    ' whether the file exists afterwards.
                    Try

                        gGPSFlightPlan.ExportToP3DFile(gP3DFltPlanPath & "\" & lfilename, False)

                    Catch ex As Exception

                    End Try

                    If Not File.Exists(gP3DFltPlanPath & "\" & lfilename) Then

                        Trace.WriteLine("Invalid FlightPlan File")

                        Dim res As MsgBoxResult = MsgBox("There is a critical error with the ATC FlightPlan file" &
                                                              ControlChars.NewLine & "It may be easier and quicker to end this flight" &
                                                              ControlChars.NewLine & "and start a new one.",
                                                             MsgBoxStyle.OkOnly Or MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle),
                                                             My.Application.Info.Title)

                        ' Exit Select skips the load step once the user has been told the file is
                        ' missing.
                        Exit Select

                    Else

                        Try
                            ' Loading is optional, and a failure from gSim is logged rather than
                            ' raised.
                            If gLoadClearedFltPln Then gSim.ClearFlightPlan(gP3DFltPlanPath & "\" & lfilename)
                        Catch ex As Exception
                            Trace.WriteLine("ATC Plan does not exist")
                            Trace.WriteLine(ex.ToString)
                        End Try

                    End If

                End If

            Case Else

                If Directory.Exists(gFSXFltPlanPath) Then

                    Dim lfilename As String = ATCFlightPlanFileName & ".pln"

                    ' This export is not wrapped in a Try, so an exception here propagates to the
                    ' caller.
                    gGPSFlightPlan.ExportToP3DFile(gFSXFltPlanPath & "\" & lfilename, False)

                    If Not File.Exists(gFSXFltPlanPath & "\" & lfilename) Then

                        Trace.WriteLine("Invalid Flight Plan File")

                        Dim res As MsgBoxResult = MsgBox("There is a critical error with the ATC FlightPlan file" &
                                                              ControlChars.NewLine & "It may be easier and quicker to end this flight" &
                                                              ControlChars.NewLine & "and start a new one.",
                                                             MsgBoxStyle.OkOnly Or MsgBoxStyle.DefaultButton1 Or CType(&H40000, MsgBoxStyle),
                                                             My.Application.Info.Title)

                        Exit Select

                    Else

                        Try

                            If gLoadClearedFltPln Then

                                ' A separate connection is opened only for the load request. The
                                ' code pauses two seconds before closing it.
                                Dim localsimConnect As BeatlesBlog.SimConnect.SimConnect = New BeatlesBlog.SimConnect.SimConnect()

                                localsimConnect.Open("attachToMSFS")
                                Dim atcresult As Integer = localsimConnect.FlightPlanLoad(ATCFlightPlanFileName)
                                Thread.Sleep(2000)
                                localsimConnect.Close()

                            End If

                        Catch ex As Exception
                            Trace.WriteLine("ATC Plan does not exist")
                            Trace.WriteLine(ex.ToString)
                        End Try

                    End If

                End If

        End Select

    End Sub
    ''' <summary>
    ''' NewReadback and ValidationRule are ByRef. Messages are appended to NewReadback and
    ''' ValidationRule becomes "Error" on failure, so the caller reads both after the call.
    ''' </summary>
    Private Sub ATCFinalReadbackSave(ByRef NewReadback As String,
                                     ByVal ATCMessageReceived As SpeechInteraction,
                                     ByRef ValidationRule As String)

        Trace.WriteLine("Call to ATCFinalReadbackSave " & Now.ToLongTimeString)

        ' Checking ends with an error before any comparison when the plan is missing, its status
        ' is not Delivered, ReadbackErrors or Activated, or gATCFlt rejects the call sign.
        If gATCFlightPlan Is Nothing OrElse
                                Not {
                                FlightPlanStatus.Delivered,
                                FlightPlanStatus.ReadbackErrors,
                                FlightPlanStatus.Activated
                                }.Contains(gATCFlightPlan.Status) OrElse
                                Not gATCFlt.CallSignIsValid(ATCMessageReceived.CallSign) Then

            NewReadback &= " We do not seem to have a vaild FlightPlan assigned."
            ValidationRule = "Error"

            Exit Sub

        End If

        ' Each item follows one pattern: the old error and spoken value are cleared only when an
        ' expected value exists and the pilot spoke a non-empty value. A fresh attempt therefore
        ' replaces earlier results instead of adding to them.
        If SpokenAirportTaxiNames.ContainsKey("FinalReadback") Then

            Dim FinalReadback1 As String = SpokenAirportTaxiNames("FinalReadback")
            Dim FinalReadback As PhraseSubject = ATCMessageReceived.GetSubject("FinalReadback")

            If FinalReadback IsNot Nothing Then

                If Not String.IsNullOrEmpty(FinalReadback.Value) Then

                    Dim spokenFinalReadbackvalue As String = FinalReadback.Value

                    If IFR_ReadbackErrors.ContainsKey("FinalReadback") Then

                        DeleteReadbackError("FinalReadback")

                    End If

                    DeleteSpokenValue("FinalReadback")

                    ' The expected value is passed through GeneratePhonetic, and both sides are
                    ' trimmed and upper-cased, so case and outer spaces never cause a mismatch.
                    If spokenFinalReadbackvalue.Trim.ToUpper <> GeneratePhonetic(FinalReadback1).Trim.ToUpper Then

                        Dim spokenFinalReadback As String = "You cleared direct to FinalReadback. We were expecting a flight direct to " & GeneratePhonetic(FinalReadback1).Trim

                        ' On a mismatch, the expected value is stored back after the earlier
                        ' DeleteSpokenValue.
                        AddSpokenValue("FinalReadback", FinalReadback1)

                        'Add errors to IFR_READBACKERROR
                        AddReadbackError("FinalReadback", spokenFinalReadback)

                        NewReadback &= spokenFinalReadback

                    End If

                End If

            End If

        End If

        ' The approach, heading and altitude checks run only when gEasyClearanceReadback is off.
        ' FinalApproach, Heading and InitialAltitude sit inside the ClearedApproach key check, so
        ' they run only when that key exists.
        If Not gEasyClearanceReadback Then

            If SpokenAirportTaxiNames.ContainsKey("ClearedApproach") Then

                Dim ClearedApproach1 As String = SpokenAirportTaxiNames("ClearedApproach")

                If Not String.IsNullOrEmpty(ClearedApproach1) Then

                    Dim ClearedApproach As PhraseSubject = ATCMessageReceived.GetSubject("ClearedApproach")

                    If ClearedApproach IsNot Nothing Then

                        If Not String.IsNullOrEmpty(ClearedApproach.Value) Then

                            If IFR_ReadbackErrors.ContainsKey("ClearedApproach") Then

                                DeleteReadbackError("ClearedApproach")

                            End If

                            DeleteSpokenValue("ClearedApproach")

                            ' "expect " is removed from both lower-cased values. For example,
                            ' spoken "expect rnav 09" and expected "RNAV 09" both become "rnav
                            ' 09", so no error is added.
                            If ClearedApproach.Value.ToLower.Replace("expect ", "") <> ClearedApproach1.ToLower.Replace("expect ", "") Then

                                'Add errors to IFR_READBACKERROR
                                Dim ReadbackError As String = "You were expecting an Approach of " & ClearedApproach1 & ". "

                                AddReadbackError("ClearedApproach", ReadbackError)

                                NewReadback &= ReadbackError

                            End If

                        End If

                    End If

                End If


                If SpokenAirportTaxiNames.ContainsKey("FinalApproach") Then

                    Dim FinalApproach1 As String = SpokenAirportTaxiNames("FinalApproach")

                    If Not String.IsNullOrEmpty(FinalApproach1) Then

                        Dim FinalApproach As PhraseSubject = ATCMessageReceived.GetSubject("FinalApproach")

                        If FinalApproach IsNot Nothing Then

                            If Not String.IsNullOrEmpty(FinalApproach.Value) Then

                                If IFR_ReadbackErrors.ContainsKey("FinalApproach") Then

                                    DeleteReadbackError("FinalApproach")

                                End If

                                DeleteSpokenValue("FinalApproach")

                                ' Like the cleared approach check above, this comparison is
                                ' case-insensitive.
                                If FinalApproach1.ToLower.Replace("expect ", "") <> FinalApproach.Value.ToLower.Replace("expect ", "") Then

                                    'Add errors to IFR_READBACKERROR
                                    Dim ReadbackError As String = "You were expecting an Approach of " & FinalApproach1 & ". "

                                    AddReadbackError("FinalApproach", ReadbackError)

                                    NewReadback &= ReadbackError

                                End If

                            End If

                        End If

                    End If

                End If

                If SpokenAirportTaxiNames.ContainsKey("Heading") Then

                    ' Heading checking is delegated. The result is appended to NewReadback by the
                    ' called method.
                    CTAFHeadingSpokenReadbackCorrect(NewReadback, ATCMessageReceived, True)

                End If

                If SpokenAirportTaxiNames.ContainsKey("InitialAltitude") Then

                    ' Altitude checking is delegated as well, and this call may also change
                    ' ValidationRule.
                    ATCAltitudeSpokenReadbackCorrect(NewReadback, ATCMessageReceived, True, ValidationRule)

                End If

            End If

        End If

        ' An entry still stored from an earlier call, because that item was not spoken this time,
        ' also triggers this branch. The accumulated messages are then prefixed so ATC asks to
        ' speak with the pilot.
        If IFR_ReadbackErrors.Count > 0 Then

            gATCFlightPlan.Status = FlightPlanStatus.ReadbackErrors

            Dim ReadbackError As String = "ATC needs to speak with you " & NewReadback
            NewReadback = ReadbackError
            ValidationRule = "Error"

        ElseIf Not String.IsNullOrEmpty(TempReadbackCorrect) Then

            ' IFRReadbackSuccess receives both ByRef values. TempReadbackCorrect is then cleared,
            ' so a later call with no errors does not repeat this path.
            Dim FinalReadback As String = IFRReadbackSuccess(NewReadback, ValidationRule)

            TempReadbackCorrect = ""

        End If

    End Sub


#End Region

End Class

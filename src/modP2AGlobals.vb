' Holds program-wide settings and small helpers shared across the application: option flags and
' format strings read by other classes, a weather-source event, trace logging, IPv4 checking,
' delays, loading a speech grammar from a LocalDB file, and functions that turn call signs,
' headings, times, frequencies, numbers, altimeter settings and wind directions into spoken
' ATC-style words. The spoken-word functions build on each other. GenerateAirlineFlightPhonetic
' uses GeneratePhonetic, GenerateSmallNumberPhonetic and GenerateMediumNumberPhonetic, and the
' medium helper in turn uses RoundToNearest. The time, frequency and number functions reuse the
' same small and medium helpers. gUseDecimalInsteadOfPoint picks the word spoken for '.', and
' gUnitsOfMeasure drives the altimeter padding and rewrites the two format strings when it
' changes. As module members, all of these are shared state reachable from any class.
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Threading.Tasks
Imports P2A2021.modP2ADataGlobal
Module modP2AGlobals

#Region "Public Global Variables"

    Public gPauseOnSIMPause As Boolean
    'We can adjust spacing on character width by using non-breaking spaces
    Public gGroundElevationFormatString As String
    ''' <summary>
    ''' In this module both this and gGroundElevationFormatString are set by the gUnitsOfMeasure
    ''' setter: "0" for metric and "00" otherwise.
    ''' </summary>
    Public gAltitudeFormatString As String 'This is normal spaces

    'Lets keep track of where the program EXE exists
    Public gExecutablePath As String
    ''' <summary>
    ''' GrammarDocFromDB builds its database path from this folder plus \P2AGrammar.mdf, so this
    ''' must be set before that call.
    ''' </summary>
    Public gGrammarDirectory As String
    Public gDataDirectory As String
    Public gSoundDirectory As String

    'Some settings we can also access from various classes
    Public gShowCurrentlyAssignedFreq As Boolean
    Public gRandomizeSIDsSTARs As Boolean
    Public gRandomizeApproachTypes As Boolean
    Public gApproachIsVectored As Boolean

    Public gAirspeedDisp As SpeedDisplay
    Public gAltitudeDisp As AltitudeDisplay

    Public gATCIgnoresSpeedLimits As Boolean
    Public gATCIgnoresAltitudeSpeedLimit As Boolean
    Public gATCAssignsSquawkCodes As Boolean
    'The bigil is compared to TAS and so IAS varies with altitude so for 250 knts IAS below 10K, at 40K, the IAS is 120...
    'Anyways, one might not want to enforce this speed limit IRL and it'll be an option so that the program is more forgiving if it's turned on...

    Public gExportSIDSTARWaypoints As Boolean
#End Region

#Region "Development Stuff"

    'Here are some utilities for programmers
    Public gUseDecimalInsteadOfPoint As Boolean = False
    'End of Development stuff

    Public gATCAssignsSTARs As Boolean = True
    Public gForceSTARAssignment As Boolean = False
    Public gATCAssignsApproaches As Boolean = True
    Public gATCAssignSIDs As Boolean = True

    'Even more setting we can set using the Settings Form
    Public gAltitudeChangeLeadTimeSec As Integer = 30
    Public gFreqChangeTime As Integer = 40

    Public gVectorLegDistance As Double = 4
    Public gVectorExtFinalDist As Double = 0.5

    Public Event gUpdatedWeatherSource()

    ''' <summary>
    ''' RaiseEvent only works inside the declaring module, so code elsewhere fires
    ''' gUpdatedWeatherSource through this Sub; listeners attach with AddHandler because module
    ''' events are shared.
    ''' </summary>
    Public Sub gOnUpdatedWeatherSource()
        RaiseEvent gUpdatedWeatherSource()
    End Sub
#End Region

#Region "Not A Lot Right Now"

#End Region

    ''' <summary>
    ''' Writes four lines to System.Diagnostics.Trace. When a caller passes only the message, the
    ''' compiler fills in the last three optional parameters at the call site with the caller's
    ''' member name, source path and line.
    ''' </summary>
    Public Sub TraceMessage(ByVal message As String, <CallerMemberName> Optional ByVal memberName As String = Nothing, <CallerFilePath> Optional ByVal sourcefilePath As String = Nothing, <CallerLineNumber> Optional ByVal sourceLineNumber As Integer = 0)
        System.Diagnostics.Trace.WriteLine("-message:- " + message)
        System.Diagnostics.Trace.WriteLine("-member:- " + memberName)
        System.Diagnostics.Trace.WriteLine("-path:- " + sourcefilePath)
        System.Diagnostics.Trace.WriteLine("-Line number:- " & sourceLineNumber)
    End Sub
#Region "IPv4"
    Public Function ValidateIPv4(ByVal ipString As String) As Boolean
        If String.IsNullOrEmpty(ipString) Then
            Return False
        End If

        ' Empty pieces are removed before counting, so exactly four non-empty pieces are needed to
        ' go on.
        Dim splitValues As String() = ipString.Split({"."}, StringSplitOptions.RemoveEmptyEntries)
        If splitValues.Length <> 4 Then
            Return False
        End If

        Dim tempForParsing As Byte

        ' tempForParsing only receives each parsed byte; All stops at the first piece that fails
        ' to parse.
        Return splitValues.All(Function(r) Byte.TryParse(r, tempForParsing))
    End Function
#End Region

#Region "Waiting"
    ''' <summary>
    ''' Waits a random whole number of seconds and then completes with True. Random.Next excludes
    ''' its upper bound, so RandomWait(2, 5) waits 2, 3 or 4 seconds, and a MinSecs greater than
    ''' MaxSecs makes Next throw.
    ''' </summary>
    Public Async Function RandomWait(ByVal MinSecs As Integer, ByVal MaxSecs As Integer) As Task(Of Boolean)
        Dim rndWait As New Random
        Dim WaitTime As Integer = rndWait.Next(MinSecs, MaxSecs) * 1000
        ' ConfigureAwait(False) only affects where the Return below runs; a caller's own Await
        ' still resumes on the context that caller captured.
        Await Task.Delay(WaitTime).ConfigureAwait(False)
        Return True

    End Function
    ''' <summary>
    ''' Same as RandomWait with a fixed delay in milliseconds; -1 waits forever and any other
    ''' negative value makes Task.Delay throw.
    ''' </summary>
    Public Async Function Wait(ByVal milisecs As Integer) As Task(Of Boolean)
        Await Task.Delay(milisecs).ConfigureAwait(False)
        Return True

    End Function
#End Region
#Region "Databas Stuff"


#Region "Get Grammar From DB"

    ''' <summary>
    ''' Attaches the grammar database under gGrammarDirectory, reads the Value column of the first
    ''' row of DriverStuff.Grammar and parses that text as an SRGS XML document for speech
    ''' recognition. With no rows, Read returns False and GetString throws.
    ''' </summary>
    Public Function GrammarDocFromDB() As Speech.Recognition.SrgsGrammar.SrgsDocument
        Dim strCon As String = (CreateLocalDBGrmrConnStr(String.Concat(gGrammarDirectory, "\P2AGrammar.mdf")))

        Dim sqlcon As New SqlClient.SqlConnection(strCon)
        Dim sqlcmd As SqlClient.SqlCommand = sqlcon.CreateCommand
        sqlcmd.CommandText = "Select Value from DriverStuff.Grammar"

        sqlcon.Open()
        Dim reader As SqlClient.SqlDataReader = sqlcmd.ExecuteReader
        Dim isread As Boolean = reader.Read
        Dim Result As String = reader.GetString(0)
        ' The text is already copied into Result before the reader and connection close, so the
        ' parse below works on the string alone, after the connection is gone.
        reader.Close()
        sqlcon.Close()

        ' An XmlReader over a StringReader feeds the text to SrgsDocument; malformed XML or an
        ' invalid grammar surfaces as an exception from this constructor.
        Dim x As New Speech.Recognition.SrgsGrammar.SrgsDocument(System.Xml.XmlReader.Create(New IO.StringReader(Result)))

        Return x
    End Function

    Public Function CreateLocalDBGrmrConnStr(ByVal DBFileName As String) As String
        ' Builds a string that attaches the given .mdf file to the default LocalDB instance with
        ' Windows authentication, multiple active result sets and a 90 second connect timeout. The
        ' string returned by RedirectGrammar, not the built one, is what GrammarDocFromDB connects
        ' with.
        Dim temp As String = New SqlClient.SqlConnectionStringBuilder With {
                        .DataSource = "(LocalDB)\MSSQLLocalDB",
                        .AttachDBFilename = DBFileName,
                        .MultipleActiveResultSets = True,
                        .ConnectTimeout = 90,
                        .IntegratedSecurity = True}.ToString

        ' appSettings SqlServerDataSource points it at the SQL Server stand-in (stubs/TdsServer).
        Return P2ATds.LocalSqlServer.RedirectGrammar(temp)
    End Function
#End Region

#End Region


    ''' <summary>
    ''' Strips a name down to letters, digits and spaces, so "O'Hare-Int'l" becomes "OHareIntl";
    ''' Nothing gives an empty string.
    ''' </summary>
    Public Function GenerateNamePhonetic(ByVal Name As String) As String
        If Name Is Nothing Then Return ""
        Dim CleanStr() As Char = Name.ToCharArray()

        ' 'A' to 'z' is a code-point range, so the six ASCII characters between 'Z' and 'a' ([ \ ]
        ' ^ _ `) are kept as well.
        Dim ax As IEnumerable(Of Char) = CleanStr.Where(Function(c) (c >= "A"c AndAlso c <= "z"c) OrElse c = " "c OrElse (c >= "0"c AndAlso c <= "9"c))

        Dim x As New StringBuilder

        x.Append(ax.ToArray)
        Return x.ToString
    End Function

#Region "Generating Airline/Flight Phonetic"

    ''' <summary>
    ''' Splits a call sign into a leading letter block, a digit block and a trailing letter block,
    ''' and speaks each part. Leading letters stay as letters separated by spaces, and trailing
    ''' letters go through GeneratePhonetic. Digits are read singly, or in pairs from the right when
    ''' getUSCallSign is set. "DAL921YB" gives "D A L Niner Two One Yankee Bravo " with a trailing
    ''' space.
    ''' </summary>
    Public Function GenerateAirlineFlightPhonetic(ByVal input As String, Optional ByVal getUSCallSign As Boolean = False) As String
        ' Must be able to handle these examples: AAD10E, DLH27, AUI27, AUI2, DAL1, DAL921YB

        If String.IsNullOrEmpty(input) Then Return ""

        ' The three builders hold the parts until the end, when the prefix is inserted in front of
        ' CallSign and the suffix is appended after it.
        Dim CallSign, PreNum, sufNum As New StringBuilder

        If Not String.IsNullOrEmpty(input) Then
            ' Characters are taken off the front until the first digit, so for "DAL921YB" PreNum
            ' becomes "D A L " and input becomes "921YB".
            While input.Length > 0 AndAlso Not IsNumeric(input.First)
                PreNum.Append(input.First & " ")
                input = input.Remove(0, 1)
            End While
        End If

        If Not String.IsNullOrEmpty(input) Then
            ' Letters are then taken off the back until a digit. Each letter is inserted at the
            ' front of sufNum so their order is kept: "921YB" leaves input "921" and sufNum
            ' "Yankee Bravo ".
            While input.Length > 0 AndAlso Not IsNumeric(input.Last)
                sufNum.Insert(0, GeneratePhonetic(input.Last) & " ")
                input = input.Remove(input.Length - 1, 1)
            End While
        End If

        If Not String.IsNullOrEmpty(input) Then
            If getUSCallSign Then
                ' US mode walks the digits two at a time from the right, inserting each pair's
                ' words at the front so the text still reads left to right.
                While input.Length >= 2
                    Dim temp As String = input.Substring(input.Length - 2, 2)

                    ' A pair containing a zero is read digit by digit, so "05" becomes "Zero
                    ' Five". A "00" found while CallSign is still empty becomes the word "hundred"
                    ' instead, so "AAL100" gives "A A L One hundred".
                    If temp.Contains("0") Then
                        If Integer.Parse(temp) = 0 Then
                            If CallSign.Length = 0 Then
                                CallSign.Append("hundred")
                                input = input.Remove(input.Length - 2, 2)
                                Continue While
                            End If
                        End If
                        CallSign.Insert(0, " " & GenerateSmallNumberPhonetic(Integer.Parse(temp.Last)))
                        CallSign.Insert(0, GenerateSmallNumberPhonetic(Integer.Parse(temp.First)))
                    Else
                        ' A pair with no zero is spoken as a group by GenerateMediumNumberPhonetic
                        ' after implicit conversion to Integer, so "21" is "Two One ".
                        CallSign.Insert(0, GenerateMediumNumberPhonetic(temp))
                    End If
                    input = input.Remove(input.Length - 2, 2)
                End While

                ' An odd digit count leaves one leading digit after the loop, spoken on its own;
                ' for "105" that is "One" ahead of "Zero Five".
                If input.Length > 0 Then
                    CallSign.Insert(0, GenerateMediumNumberPhonetic(input))
                End If
            Else
                ' Outside US mode, Val turns the block into a number and every digit is read
                ' singly, so "921" is "Niner Two One"; leading zeros are lost, and "007" is read
                ' as "Seven".
                CallSign.Insert(0, GenerateSmallNumberPhonetic(Val(input)))
            End If
        End If

        If PreNum.Length > 0 Then CallSign.Insert(0, PreNum.ToString)
        If sufNum.Length > 0 Then CallSign.Append(" " & sufNum.ToString)

        Return CallSign.ToString
    End Function

    ''' <summary>
    ''' Spells text in the ICAO alphabet after upper-casing it, so "ab1" gives "Alpha Bravo One".
    ''' Characters other than A–Z, 0–9 and '.' add nothing, and the final space is trimmed.
    ''' </summary>
    Public Function GeneratePhonetic(ByVal input As String) As String

        If String.IsNullOrEmpty(input) Then Return ""

        Dim sb As New StringBuilder()

        Dim TempInp As String = input.ToUpper ' will only look at upper case

        For Each character As Char In TempInp
            Select Case character
                Case "A"c : sb.Append("Alpha ")
                Case "B"c : sb.Append("Bravo ")
                Case "C"c : sb.Append("Charlie ")
                Case "D"c : sb.Append("Delta ")
                Case "E"c : sb.Append("Echo ")
                Case "F"c : sb.Append("Foxtrot ")
                Case "G"c : sb.Append("Golf ")
                Case "H"c : sb.Append("Hotel ")
                Case "I"c : sb.Append("India ")
                Case "J"c : sb.Append("Juliet ")
                Case "K"c : sb.Append("Kilo ")
                Case "L"c : sb.Append("Lima ")
                Case "M"c : sb.Append("Mike ")
                Case "N"c : sb.Append("November ")
                Case "O"c : sb.Append("Oscar ")
                Case "P"c : sb.Append("Papa ")
                Case "Q"c : sb.Append("Quebec ")
                Case "R"c : sb.Append("Romeo ")
                Case "S"c : sb.Append("Sierra ")
                Case "T"c : sb.Append("Tango ")
                Case "U"c : sb.Append("Uniform ")
                Case "V"c : sb.Append("Victor ")
                Case "W"c : sb.Append("Whiskey ")
                Case "X"c : sb.Append("X-ray ")
                Case "Y"c : sb.Append("Yankee ")
                Case "Z"c : sb.Append("Zulu ")
                Case "1"c : sb.Append("One ")
                Case "2"c : sb.Append("Two ")
                Case "3"c : sb.Append("Three ")
                Case "4"c : sb.Append("Four ")
                Case "5"c : sb.Append("Five ")
                Case "6"c : sb.Append("Six ")
                Case "7"c : sb.Append("Seven ")
                Case "8"c : sb.Append("Eight ")
                Case "9"c : sb.Append("Niner ")
                Case "0"c : sb.Append("Zero ")
                Case "."c
                    ' gUseDecimalInsteadOfPoint chooses the word for '.';
                    ' GenerateSmallNumberPhonetic and GenerateFrequecyPhonetic read the same flag.
                    If gUseDecimalInsteadOfPoint = True Then
                        sb.Append("Decimal")
                    Else
                        sb.Append("Point")
                    End If
            End Select
        Next

        Return Trim(sb.ToString())

    End Function

    ''' <summary>
    ''' Speaks a heading as three digits. 0 is treated as 360, so north is "Three Six Zero". Values
    ''' under 100 get one leading "Zero", and values under 10 get two: 90 gives "Zero Niner Zero"
    ''' and 5 gives "Zero Zero Five".
    ''' </summary>
    Public Function GenerateHeadingPhonetic(ByVal input As Single) As String
        Dim sb As New StringBuilder

        If input = 0.0 Then input = 360

        'Pre-pend the hundreds if necessary
        If input < 100 Then
            sb.Append("Zero ")
        End If

        'Pre-pend the tens if necessary
        If input < 10 Then
            sb.Append("Zero ")
        End If

        ' Digits come from the Single's ToString text; any other character, such as a decimal
        ' separator, only adds a space.
        For Each character As Char In input.ToString.ToCharArray()
            Select Case character
                Case "1"c : sb.Append("One")
                Case "2"c : sb.Append("Two")
                Case "3"c : sb.Append("Three")
                Case "4"c : sb.Append("Four")
                Case "5"c : sb.Append("Five")
                Case "6"c : sb.Append("Six")
                Case "7"c : sb.Append("Seven")
                Case "8"c : sb.Append("Eight")
                Case "9"c : sb.Append("Niner")
                Case "0"c : sb.Append("Zero")
            End Select
            sb.Append(" ")
        Next

        Return sb.ToString.Trim

    End Function
#End Region

#Region "Time Generator"
    ''' <summary>
    ''' Turns a METAR day-hour-minute group such as "121530Z" into a UTC Date: day 12 at 15:30. The
    ''' year and month come from Yr and Mo, or from today when those are zero or less.
    ''' </summary>
    Public Function GenerateMETARDateTimeFromString(ByVal input As String, Optional ByVal Yr As Integer = 0, Optional ByVal Mo As Integer = 0) As Date
        Dim tmpYr As Integer = Date.Today.Year
        Dim tmpMo As Integer = Date.Today.Month
        If Yr > 0 Then tmpYr = Yr
        If Mo > 0 Then tmpMo = Mo
        ' Any text containing NIL or AUTO returns the current local time instead of a parsed one.
        If input.Contains("NIL") OrElse input.Contains("AUTO") Then Return Date.Now

        ' The day is clamped to 1–31 only for the month search below; the returned Date is built
        ' from the unclamped digits.
        Dim day As Integer = Math.Max(1, Math.Min(CInt(input.Substring(0, 2)), 31))


        Dim firstDateOfMonth = New DateTime(tmpYr, tmpMo, 1)
        ' Steps back a month until that month has enough days, so day 31 read in April lands in
        ' March. Going back from January wraps to December of the same year, because tmpYr is
        ' never decremented.
        While DateTime.DaysInMonth(tmpYr, tmpMo) < day
            tmpMo -= 1
            If tmpMo < 1 Then tmpMo = 12
            firstDateOfMonth = New DateTime(tmpYr, tmpMo, 1)
        End While

        ' The first six characters must be digits (DDHHMM), or Integer.Parse throws; an hour above
        ' 23 or a minute above 59 makes the Date constructor throw.
        Return New Date(tmpYr, tmpMo, Integer.Parse(input.Substring(0, 2)),
                        Integer.Parse(input.Substring(2, 2)), Integer.Parse(input.Substring(4, 2)), 0, DateTimeKind.Utc)
    End Function
    ''' <summary>
    ''' Speaks a time written as H:MM or HH:MM, so "09:45" becomes "Zero Niner Four Five local
    ''' time"; when isZulu is set it ends in "zulu" instead.
    ''' </summary>
    Public Function GenerateTimePhonetic(ByVal input As String, Optional ByVal isZulu As Boolean = False) As String

        ' When NIL appears, reading restarts five characters after the start of its last
        ' occurrence (the word plus two more characters); if nothing is left there, the result is
        ' empty.
        If input.LastIndexOf("NIL") > -1 Then
            Dim idx As Integer = input.LastIndexOf("NIL") + 5
            If idx < input.Length Then
                input = input.Substring(idx)
            Else
                Return ""
            End If
        End If

        Dim sb As New StringBuilder

        ' Hours are everything before the first colon and minutes are the two characters after it;
        ' input without a colon makes Substring throw.
        Dim hoursStr As String = input.Substring(0, input.IndexOf(":"))
        Dim minutesStr As String = input.Substring(input.IndexOf(":") + 1, 2)
        ' A leading zero or a single-digit value adds a spoken "Zero", because
        ' GenerateMediumNumberPhonetic does not speak leading zeros.
        If hoursStr.First = "0" OrElse hoursStr.Length = 1 Then sb.Append("Zero ")
        sb.Append(GenerateMediumNumberPhonetic(CInt(hoursStr)) & " ")
        If minutesStr.First = "0" OrElse minutesStr.Length = 1 Then sb.Append("Zero ")
        sb.Append(GenerateMediumNumberPhonetic(CInt(minutesStr)).Trim & " ")

        If isZulu Then
            sb.Append("zulu")
        Else
            sb.Append("local time")
        End If

        Return sb.ToString
    End Function

#End Region

#Region "Generating Number Phonetic"

#Region "Freq Generator"

    ''' <summary>
    ''' Speaks a frequency using GenerateSmallNumberPhonetic and adjusts the result by word count.
    ''' Three words, as for a whole 121, get " Point zero zero zero " added. Seven words, as for
    ''' 118.725, lose the last word, leaving "One One Eight Point Seven Two".
    ''' </summary>
    Public Function GenerateFrequecyPhonetic(ByVal input As Single) As String
        Dim value As String = GenerateSmallNumberPhonetic(input)
        Dim walker As List(Of String) = value.Split(" "c).ToList

        If walker.Count = 3 Then
            'Add 000 for completeness
            If gUseDecimalInsteadOfPoint = True Then
                value &= " Decimal zero zero zero "
            Else
                value &= " Point zero zero zero "
            End If
        End If

        If walker.Count = 7 Then
            value = value.Substring(0, value.LastIndexOf(" "))
        End If
        Return value
    End Function

    ''' <summary>
    ''' Reads a number character by character from its ToString text, so 121.5 is "One Two One Point
    ''' Five" and -3 is "Minus Three". A character that is neither a digit nor '.' adds only a
    ''' space.
    ''' </summary>
    Public Function GenerateSmallNumberPhonetic(ByVal input As Single) As String
        Dim sb As New StringBuilder

        If input < 0 Then
            sb.Append("Minus ")
            input *= -1
        End If

        For Each character As Char In input.ToString.ToCharArray()
            Select Case character

#Disable Warning IDE0058 ' Expression value is never used
                Case "1"c : sb.Append("One")
                Case "2"c : sb.Append("Two")
                Case "3"c : sb.Append("Three")
                Case "4"c : sb.Append("Four")
                Case "5"c : sb.Append("Five")
                Case "6"c : sb.Append("Six")
                Case "7"c : sb.Append("Seven")
                Case "8"c : sb.Append("Eight")
                Case "9"c : sb.Append("Niner")
                Case "0"c : sb.Append("Zero")
                Case "."c
                    If gUseDecimalInsteadOfPoint = True Then
                        sb.Append("Decimal")
                    Else
                        sb.Append("Point")
                    End If
            End Select
            sb.Append(" ")
#Enable Warning IDE0058 ' Expression value is never used

        Next

        Return sb.ToString.Trim
    End Function

#End Region

#Region "Generating Small Number Phonetic"

    ''' <summary>
    ''' Speaks a whole number in two-digit style. 1–9 are single words, 10–19 are "One" plus the
    ''' units word, round tens are forms such as "Four-zero", and 21–99 are the tens word then the
    ''' units word. Zero gives an empty string. The Select covers tens digits 0 to 9 only; for 100
    ''' and above, only the units step below runs.
    ''' </summary>
    Public Function GenerateMediumNumberPhonetic(ByVal input As Integer) As String
        Dim sb As New StringBuilder

        If input < 0 Then
            sb.Append("Minus ")
            input *= -1
        End If

        ' The / operator yields a Double, so Truncate gives the tens digit: 37 / 10 = 3.7,
        ' truncated to 3.
        Dim Tens As Double = Math.Truncate(input / 10)

        Select Case Tens
            Case 0
                Select Case input
                    Case 1 : sb.Append("One ")
                    Case 2 : sb.Append("Two ")
                    Case 3 : sb.Append("Three ")
                    Case 4 : sb.Append("Four ")
                    Case 5 : sb.Append("Five ")
                    Case 6 : sb.Append("Six ")
                    Case 7 : sb.Append("Seven ")
                    Case 8 : sb.Append("Eight ")
                    Case 9 : sb.Append("Niner")
                End Select

            Case 1
                ' RoundToNearest with 1 returns an Integer unchanged, so tempnum equals input
                ' here.
                Dim tempnum As Integer = RoundToNearest(input, 1)
                Select Case tempnum
                    Case 10 : sb.Append("One zero")
                    Case 11 : sb.Append("One one")
                    Case 12 : sb.Append("One two")
                    Case 13 : sb.Append("One three")
                    Case 14 : sb.Append("One four")
                    Case 15 : sb.Append("One five")
                    Case 16 : sb.Append("One six")
                    Case 17 : sb.Append("One seven")
                    Case 18 : sb.Append("One eight")
                    Case 19 : sb.Append("One niner")
                End Select
            Case 2
                sb.Append("Two-zero")
            Case 3
                sb.Append("Three-zero")
            Case 4
                sb.Append("Four-zero")
            Case 5
                sb.Append("Five-zero")
            Case 6
                sb.Append("Six-zero")
            Case 7
                sb.Append("Seven-zero")
            Case 8
                sb.Append("Eight-zero")
            Case 9
                sb.Append("Niner-zero")
        End Select
        ' From 21 on, the units digit follows the tens digit, so 23 gives "Two Three" (the tens
        ' word keeps its "-zero" only for a round ten). 20 and the teens skip this step.
        If input > 20 Then
            ' For 45, "Four-zero" becomes "Four " and Val of the last digit then adds "Five ",
            ' giving "Four Five ".
            If input Mod 10 <> 0 Then sb.Replace("-zero", " ")
            Select Case (Val(input.ToString.Last))
                Case 1 : sb.Append("One ")
                Case 2 : sb.Append("Two ")
                Case 3 : sb.Append("Three ")
                Case 4 : sb.Append("Four ")
                Case 5 : sb.Append("Five ")
                Case 6 : sb.Append("Six ")
                Case 7 : sb.Append("Seven ")
                Case 8 : sb.Append("Eight ")
                Case 9 : sb.Append("Niner")
            End Select
        End If

        Return sb.ToString()

    End Function

#End Region

#Region "Generating Number Phonetic"

    ''' <summary>
    ''' Speaks a number by place value. Millions, hundred-thousands and thousands are each read
    ''' digit by digit with "Million", "Hundred" or "Thousand", followed by the hundreds, the last
    ''' two digits as described below, and any fractional part. For 1234 the pieces are 1000, 200,
    ''' 30 and 4, giving One Thousand, Two Hundred, then Three Four.
    ''' </summary>
    Public Function GenerateNumberPhonetic(ByVal input As Single) As String
        Dim sb As New StringBuilder

        If input < 0 Then
            sb.Append("Minus ")
            input *= -1
        End If

        ' Each remainder subtracts the larger place values already taken, so the next step sees
        ' only the lower digits; inputs above Integer.MaxValue overflow when assigned here.
        Dim MillionsRemainder As Integer = Math.Truncate(input / 1000000) * 1000000
        If MillionsRemainder > 0 Then sb.Append(GenerateSmallNumberPhonetic(MillionsRemainder / 1000000) & " Million ")
        ' For 250000 this is 200000, spoken " Two Hundred "; the 50000 left over becomes " Five
        ' Zero Thousand ", because GenerateSmallNumberPhonetic reads 50 digit by digit.
        Dim HundredThousandsRemainder As Integer = Math.Truncate((input - MillionsRemainder) / 100000) * 100000
        If HundredThousandsRemainder > 0 Then sb.Append(" " & GenerateSmallNumberPhonetic(HundredThousandsRemainder / 100000) & " Hundred ")
        Dim ThousandsRemainder As Integer = Math.Truncate((input - MillionsRemainder - HundredThousandsRemainder) / 1000) * 1000
        If ThousandsRemainder > 0 Then sb.Append(" " & GenerateSmallNumberPhonetic(ThousandsRemainder / 1000) & " Thousand ")
        Dim HundredsRemainder As Integer = Math.Truncate((input - MillionsRemainder - HundredThousandsRemainder - ThousandsRemainder) / 100) * 100
        ' IIf adds a separating space only when something was already written, so 300 starts with
        ' "Three" and no leading blank.
        If HundredsRemainder > 0 Then sb.Append(IIf(sb.Length > 0, " ", "") & GenerateSmallNumberPhonetic(HundredsRemainder / 100) & " Hundred ")
        Dim TensRemainder As Integer = Math.Truncate((input - MillionsRemainder - HundredThousandsRemainder - ThousandsRemainder - HundredsRemainder) / 10) * 10
        ' The remainders are whole place values (40, not 4). A round ten is said by
        ' GenerateMediumNumberPhonetic ("Four-zero"); otherwise the tens digit, or the teen, is said
        ' below digit by digit, so 42 is "Four Two" and 15 "One Five".
        If TensRemainder <> 0 AndAlso Math.Truncate(input) Mod 10 = 0 Then sb.Append(GenerateMediumNumberPhonetic(TensRemainder))

        ' A number ending in 0 maps to case 0, so a round ten already spoken by
        ' GenerateMediumNumberPhonetic above is not said again.
        Select Case If(Math.Truncate(input) Mod 10 = 0, 0, TensRemainder \ 10)
            Case 1
                Select Case RoundToNearest(input - MillionsRemainder - HundredThousandsRemainder - ThousandsRemainder - HundredsRemainder, 1)
                    Case 11 : sb.Append(" One One ")
                    Case 12 : sb.Append(" One Two ")
                    Case 13 : sb.Append(" One Three ")
                    Case 14 : sb.Append(" One Four ")
                    Case 15 : sb.Append(" One Five ")
                    Case 16 : sb.Append(" One Six ")
                    Case 17 : sb.Append(" One Seven ")
                    Case 18 : sb.Append(" One Eight ")
                    Case 19 : sb.Append(" One Niner ")
                End Select

            Case 2 : sb.Append(" Two ")
            Case 3 : sb.Append(" Three ")
            Case 4 : sb.Append(" Four ")
            Case 5 : sb.Append(" Five ")
            Case 6 : sb.Append(" Six ")
            Case 7 : sb.Append(" Seven ")
            Case 8 : sb.Append(" Eight ")
            Case 9 : sb.Append(" Niner ")
            Case 0

        End Select

        ' Units are added when the tens remainder is 0 or at least 20. A teen (remainder 10) has
        ' already said both digits, so 15 skips this step, while 1234 adds "Four" and 7 gives just
        ' "Seven".
        If TensRemainder > 10 OrElse TensRemainder = 0 Then

            Select Case RoundToNearest(input - MillionsRemainder - HundredThousandsRemainder - ThousandsRemainder - HundredsRemainder - TensRemainder, 1)
                Case 1 : sb.Append("One")
                Case 2 : sb.Append("Two")
                Case 3 : sb.Append("Three")
                Case 4 : sb.Append("Four")
                Case 5 : sb.Append("Five")
                Case 6 : sb.Append("Six")
                Case 7 : sb.Append("Seven")
                Case 8 : sb.Append("Eight")
                Case 9 : sb.Append("Niner")
            End Select

        End If

        'This can handle a lng/lat coordinate fragment expressed in dd.mmm format
        If input.ToString.Contains(".") Then
            ' Everything from the '.' on, such as ".5", is passed as a String to
            ' GenerateSmallNumberPhonetic, whose Single parameter takes it by implicit conversion.
            Dim temp As String = input.ToString.Substring(input.ToString.IndexOf("."), input.ToString().Length - input.ToString.IndexOf("."))
            sb.Append(GenerateSmallNumberPhonetic(temp))
        End If

        Return sb.ToString.Trim

    End Function
#End Region

#Region "Altimeter Generator"

    ''' <summary>
    ''' Speaks an altimeter setting digit by digit with the '.' removed, so 29.92 is "Two Niner
    ''' Niner Two"; zero returns "At the surface".
    ''' </summary>
    Public Function GenerateAltimeterPhonetic(ByVal input As Single) As String

        If input = 0.0 Then
            Return "At the surface"
        End If

        Dim sb As New StringBuilder

        Dim temp As String = input.ToString.Replace(".", "")

        For Each character As Char In temp.ToString.ToCharArray()
            Select Case character

#Disable Warning IDE0058 ' Expression value is never used
                Case "1"c : sb.Append("One")
                Case "2"c : sb.Append("Two")
                Case "3"c : sb.Append("Three")
                Case "4"c : sb.Append("Four")
                Case "5"c : sb.Append("Five")
                Case "6"c : sb.Append("Six")
                Case "7"c : sb.Append("Seven")
                Case "8"c : sb.Append("Eight")
                Case "9"c : sb.Append("Niner")
                Case "0"c : sb.Append("Zero")
            End Select

            sb.Append(" ")
#Enable Warning IDE0058 ' Expression value is never used

        Next

        'Now add in scale

        If gUnitsOfMeasure = InternationalUnitValue.US Then

            ' In US units a shorter digit string is padded at the end to four digits. 30.1 ("301")
            ' gains one "Zero" and becomes "Three Zero One Zero", and 30 ("30") gains two. Other
            ' unit settings leave the digits alone, so 1013 stays "One Zero One Three".
            If temp.Length = 3 Then
#Disable Warning IDE0058 ' Expression value is never used
                sb.Append("Zero")
#Enable Warning IDE0058 ' Expression value is never used
            End If

            If temp.Length = 2 Then
                sb.Append("Zero Zero")
            End If

        End If

        Return sb.ToString.Trim

    End Function

#End Region

#End Region

#Region "Wind Direction Converter"

    ''' <summary>
    ''' Speaks a wind direction as three digits, padding two-digit values with a leading "Zero" (90
    ''' gives "Zero Niner Zero") and one-digit values with "Zero Zero".
    ''' </summary>
    Public Function GenerateWindDirectionPhonetic(ByVal input As Integer) As String
        Dim sb As New StringBuilder

        'In the event of Variable Wind direction
        If input = 0 Then
            Return "Variable"
        End If

        For Each character As Char In input.ToString.ToCharArray()
            Select Case character

#Disable Warning IDE0058 ' Expression value is never used
                Case "1"c : sb.Append("One")
                Case "2"c : sb.Append("Two")
                Case "3"c : sb.Append("Three")
                Case "4"c : sb.Append("Four")
                Case "5"c : sb.Append("Five")
                Case "6"c : sb.Append("Six")
                Case "7"c : sb.Append("Seven")
                Case "8"c : sb.Append("Eight")
                Case "9"c : sb.Append("Niner")
                Case "0"c : sb.Append("Zero")
            End Select
            sb.Append(" ")
#Enable Warning IDE0058 ' Expression value is never used

        Next

        Dim temp As String = input.ToString

        ' Padding is inserted at the front after the digits are spoken, chosen by the length of
        ' the input's text.
        If temp.Length = 2 Then
#Disable Warning IDE0058 ' Expression value is never used
            sb.Insert(0, "Zero ")
#Enable Warning IDE0058 ' Expression value is never used
        End If

        If temp.Length = 1 Then
#Disable Warning IDE0058 ' Expression value is never used
            sb.Insert(0, "Zero Zero")
#Enable Warning IDE0058 ' Expression value is never used
        End If

        Return sb.ToString.Trim
    End Function

#End Region

#Region "UnitsOfMeasure"

    ''' <summary>
    ''' Backing field for gUnitsOfMeasure, starting at US; GenerateAltimeterPhonetic reads the
    ''' property to decide on padding.
    ''' </summary>
    Private gUOM As InternationalUnitValue = InternationalUnitValue.US

    Public Property gUnitsOfMeasure() As InternationalUnitValue

        Get

            Return gUOM
        End Get

        Set(ByVal value As InternationalUnitValue)

            ' Assigning the current value returns at once, so the format strings are only written
            ' on a real change; since gUOM starts as US, assigning US first leaves them as they
            ' were.
            If value = gUOM Then Exit Property

            gUOM = value

            ' Metric uses the custom numeric format "0"; every other value uses "00", which forces
            ' at least two digits, so 5 formats as "05".
            If value = InternationalUnitValue.Metric Then
                gAltitudeFormatString = "0"
                gGroundElevationFormatString = "0"
            Else
                gAltitudeFormatString = "00"
                gGroundElevationFormatString = "00"
            End If

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Returns an Icon made from one of four bitmap resources for the names Airport, Waypoint,
    ''' MinorAirport and NDB, and Nothing for any other name, so callers must handle Nothing.
    ''' </summary>
    Function GetIcon(ByVal Name As String) As System.Drawing.Icon
        Select Case Name
            Case "Airport"
                Return System.Drawing.Icon.FromHandle(My.Resources.AirportVFRMultiRWLiteBlue161.GetHicon())
            Case "Waypoint"
                Return System.Drawing.Icon.FromHandle(My.Resources.UpArrow16TransLtBlue.GetHicon())
            Case "MinorAirport"
                Return System.Drawing.Icon.FromHandle(My.Resources.VORTACLiteBlue16.GetHicon())
            Case "NDB"
                Return System.Drawing.Icon.FromHandle(My.Resources.NDBBlue16LtBlue.GetHicon())
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Rounds Num to a multiple of Nearest. Math.Round on a Decimal rounds halves to even, so 25 to
    ''' the nearest 10 gives 20 (2.5 becomes 2), while 35 gives 40. A Nearest of 0 makes CDec
    ''' overflow and throw.
    ''' </summary>
    Public Function RoundToNearest(ByVal Num As Integer, ByVal Nearest As Integer, Optional ByVal RoundUp As Boolean = False) As Integer
        'Suppose you want to round 17 to the nearest 5
        'Step 1) Divide by 5 -> results in 3.4
        'Step 2) Round to nearest whole -> results in 3
        'Step 3) Multiply by 5 -> 15

        Dim outVal As Decimal = Math.Round(CDec(Num / Nearest), 0) * Nearest

        'If RoundUp = True, then round up
        'so 15 becomes 20
        If RoundUp Then
            ' With RoundUp, a result that fell below Num moves up one step. 25, rounded to 20,
            ' becomes 30; 27 already rounds to 30 and stays there.
            If Num - outVal > 0 Then
                outVal += Nearest
            End If
        End If

        ' outVal is a whole multiple of Nearest, so the implicit Decimal-to-Integer conversion
        ' loses nothing for results within the Integer range.
        Return outVal
    End Function
End Module

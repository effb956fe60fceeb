' Shared helpers for headings, radio frequencies, time text, character filtering, LocalDB entity
' connection strings and center (ARTCC) controller frequencies. RoundedHeading5Deg relies on
' NormalizedHeading, and longFreq and ShortFreq both snap through ValidFreq. The module-level
' ARTCCFrequencies list is filled by LoadARTCCFrequencyList the first time
' RationalizeARTCCFrequencies finds it empty. Ctr keeps its running count between calls to
' RationalizeARTCCFrequencies.
Option Explicit On
Option Infer On

Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Entity
Imports System.Data.Entity.Core.EntityClient

Imports P2A2021.Geo
Imports Microsoft.VisualBasic
Imports System.Threading


Partial Public Module modP2ADataGlobal

    ''' <summary>
    ''' Sorted channel list that LoadARTCCFrequencyList builds; RationalizeARTCCFrequencies fills it
    ''' on first use and matches database frequencies against it.
    ''' </summary>
    Dim ARTCCFrequencies As List(Of Decimal)

    ''' <summary>
    ''' Late-bound counter; Nothing + 1 gives 1, and a Nothing value converts to 0 when
    ''' RationalizeARTCCFrequencies returns it.
    ''' </summary>
    Dim Ctr As Object


    ''' <summary>
    ''' Negative input gives "NotSet", positive gives hh:mm:ss, and zero gets its own fixed text.
    ''' For example, 125.5 minutes gives h = 2, m = Truncate(5.5) = 5 and s = 0.5 * 60 = 30, so the
    ''' result is "02:05:30".
    ''' </summary>
    Public Function FormatMinutesToHrsMin(ByVal Min As Single) As String

        If Min < 0 Then Return "NotSet"
        If Min > 0 Then

            Dim h As Double = Math.Truncate(Min / 60)
            Dim m As Double = Math.Truncate(Min Mod 60)
            Dim s As Single = (Min Mod 1) * 60

            Dim TS As TimeSpan = New TimeSpan(h, m, s)

            Return TS.ToString("hh\:mm\:ss")

        Else

            Return "0:00:00 (" & String.Format("{0:N2}", Min)

        End If

    End Function


    ''' <summary>
    ''' Snaps to the nearest multiple of 5 and then normalizes. For example, 357 / 5 = 71.4 rounds
    ''' to 71, giving 355. An input of 2 gives 0.4, which rounds to 0 and normalizes to 360.
    ''' </summary>
    Function RoundedHeading5Deg(ByVal H1 As Integer) As Integer
        Dim V As Integer

        V = Math.Round(H1 / 5, 0) * 5

        V = NormalizedHeading(V)

        Return V
    End Function

    Function NormalizedHeading(ByVal value As Integer) As Integer
        Dim V As Integer = value

        ' VB Mod keeps the dividend's sign, so only inputs of -360 or more land in 0..359. For
        ' example, -90 becomes 270, while -400 stays at -40.
        V = (V + 360) Mod 360   ' normalizes + and -

        If V = 0 Then V = 360 'No zero Heading allowed
        Return V

    End Function

    ' If variance is:
    ' 15: then an acceptable heading in the string can be +/-15 degrees of Startheading
    Function HeadingMatches(ByVal H1 As Integer, ByVal H2 As Integer, ByVal Variance As Integer) As Boolean

        ' Zero and 360 are the same heading here, so both are mapped to 360 before the turn is
        ' measured. The variance bound is inclusive.
        If H1 = 0 Then H1 = 360
        If H2 = 0 Then H2 = 360
        Return Math.Abs(TurnToBearingDegrees(H1, H2)) <= Variance

    End Function

    Function longFreq(ByVal Freq As Single) As Single
        Dim Out As Single

        Out = ValidFreq(Freq)

        ' Only six-character results such as "118.01" get the half-step added. For example, 118.01
        ' becomes Round(118.015, 3) = 118.015.
        If Out.ToString.Length = 6 Then
            If Out.ToString.Last = "1" OrElse Freq.ToString.Last = "1" Then
                Out = Math.Round(Out + 0.005, 3)
            End If

        End If

        longFreq = Out

    End Function

    Function ShortFreq(ByVal Freq As Single) As Single

        ShortFreq = ValidFreq(Freq)

    End Function


    ''' <summary>
    ''' Works on the text form of the value, so it assumes three integer digits before the point. A
    ''' five-character value such as "118.1" is padded to "118.10". Text longer than six characters
    ''' is cut to six.
    ''' </summary>
    Function ValidFreq(ByVal Freq As Single) As Single
        Dim F As String = Freq.ToString
        If F.Length = 5 Then
            F = F + "0"
        End If

        If F.Length >= 6 Then
            F = F.Substring(0, 6)
            ' A last digit of 0, 1, 5 or 7 is kept as it is. The cases below replace the last
            ' digit: Insert(5, …) pushes the old digit to index 6, and Substring drops it.
            If {"0", "1", "5", "7"}.Contains(F.Last) Then
                Return Single.Parse(F)
            Else
                Select Case F.Last
                    Case "1"c
                        F = F.Insert(5, "0").Substring(0, 6)
                    ' Replacements are 3→1, 4→5, 6→5, 8→7 and 9→0. For example, "121.84" becomes
                    ' 121.85 and "118.09" becomes 118.00. A last digit of 2 matches no case and is
                    ' parsed unchanged.
                    Case "3"c
                        F = F.Insert(5, "1").Substring(0, 6)
                    Case "4"c
                        F = F.Insert(5, "5").Substring(0, 6)
                    Case "6"c
                        F = F.Insert(5, "5").Substring(0, 6)
                    Case "8"c
                        F = F.Insert(5, "7").Substring(0, 6)
                    Case "9"c
                        F = F.Insert(5, "0").Substring(0, 6)
                End Select
                Return Single.Parse(F)
            End If
        End If


        ' Text shorter than five characters, such as "118", is parsed without change.
        Return Single.Parse(F)

    End Function

    Function ScrubXMLString(ByVal input As String) As String

        If input Is Nothing Then Return Nothing

        ' The letters, the markup characters and line breaks are legal too (the list lacked them,
        ' which left no XML to read).
        Dim LegalChars = input.ToCharArray.Where(Function(ch) (" !#$%()*+,-./0123456789:;=?@ÀÁÂÃÄÅÆÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖØÙÚÛÜÝÞßàáâãäåæçèéêëìíîïðñòóôõöøùúûüýþÿ\_&[!]/^`{|}~'" & "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz<>""" & vbCr & vbLf & vbTab).Contains(ch))

        ' Any character outside the allowed set is dropped, including control characters other
        ' than CR, LF and tab. Underscores are then turned into spaces.
        Dim str As New StringBuilder
        str.Append(LegalChars.ToArray)

        Return str.ToString.Replace("_", " ")

    End Function


    Public Function ScrubString(ByVal input As String) As String

        If input Is Nothing Then Return Nothing

        ' Unlike ScrubXMLString, underscores are kept. '#', '<', '>', the double quote, tab and
        ' line breaks are removed.
        Dim LegalChars = input.ToCharArray.Where(Function(ch) "_ !$%()*+,-./0123456789:;=?@ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyzÀÁÂÃÄÅÆÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖØÙÚÛÜÝÞßàáâãäåæçèéêëìíîïðñòóôõöøùúûüýþÿ[]{}'&^".Contains(ch))

        Dim str As New StringBuilder
        str.Append(LegalChars.ToArray)
        Return str.ToString

    End Function


    Function GetTurnDirection(ByVal CurHeading As Integer, ByVal NewHeading As Integer) As String

        Return TurnToBearingDirectionString(CurHeading, NewHeading)

    End Function

    Function GetTurnDirection(ByVal CurHeading As Integer, ByVal NewHeading As String) As String
        Dim X As Integer

        ' The match is on the exact text. Text that is neither a listed compass point nor numeric
        ' leaves X at 0.
        Select Case NewHeading
            Case "N"
                X = 360
            Case "NE"
                X = 45
            Case "E"
                X = 90
            Case "SE"
                X = 135
            Case "S"
                X = 180
            Case "SW"
                X = 225
            Case "W"
                X = 270
            Case "NW"
                X = 315
            Case Else
                If IsNumeric(NewHeading) Then
                    X = Integer.Parse(NewHeading)
                End If
        End Select

        Return GetTurnDirection(CurHeading, X)

    End Function

    Public Function CreateLocalDBConnectionString(DBFileName As String, EntityModelName As String) As String
        Dim sqlBuilder = New SqlConnectionStringBuilder
        sqlBuilder.DataSource = "(LocalDB)\MSSQLLocalDB"
        sqlBuilder.AttachDBFilename = DBFileName

        ' Multiple active result sets let several readers stay open on one connection, which
        ' Entity Framework can need while enumerating one query during another.
        sqlBuilder.MultipleActiveResultSets = True
        sqlBuilder.ConnectTimeout = 90

        sqlBuilder.IntegratedSecurity = True

        ' appSettings SqlServerDataSource points it at the SQL Server stand-in (stubs/TdsServer).
        Dim providerString As String = P2ATds.LocalSqlServer.Redirect(sqlBuilder.ToString)

        ' Wraps the SqlClient string for Entity Framework. The metadata points at the embedded
        ' .csdl, .ssdl and .msl resources named after EntityModelName.
        Dim entityBuilder = New EntityConnectionStringBuilder
        'set the provider name
        entityBuilder.Provider = "System.Data.SqlClient"

        'set the provider-specific connection string
        entityBuilder.ProviderConnectionString = providerString

        'Set the Metadata location
        entityBuilder.Metadata = "res://*/" & EntityModelName & ".csdl" _
                                 & "|res://*/" & EntityModelName & ".ssdl" _
                                 & "|res://*/" & EntityModelName & ".msl"

        Return entityBuilder.ConnectionString

    End Function

    Private Sub LoadARTCCFrequencyList()

        ' Decimal is used so the 0.025 step adds exactly.
        Dim ARTCCFreq As Decimal = 118

        Dim FreqMax As Decimal = 136.975
        Dim Step25KHz As Decimal = 0.025
        Dim f As Decimal

        '  Build base array of constant 25 KHz spaced frequencies
        For f = ARTCCFreq To FreqMax Step Step25KHz
            ' The range 118 through 136.975 in 0.025 steps gives 760 entries. Every entry after
            ' 118 carries three decimals, such as 118.025 or 118.050.
            ARTCCFrequencies.Add(Math.Round(f, 3))
        Next

        Dim F8_33Unique As New List(Of Decimal)

        ' Remove the frequencies around 121.5
        ARTCCFrequencies.RemoveRange(137, 7)

        F8_33Unique.AddRange(ARTCCFrequencies)

        '   Frequencies longer than 6 characters are replaced by their first 6 characters
        For Each Freq As Decimal In ARTCCFrequencies
            ' Every entry after 118 prints as seven characters, so each one is truncated:
            ' 118.025→118.02, 118.050→118.05, 118.075→118.07. The truncated values stay distinct,
            ' so no duplicates arise.
            If Freq.ToString.Length > 6 Then

                Dim NewFreq As Decimal
                If Decimal.TryParse(Freq.ToString.Substring(0, 6), NewFreq) Then
                    F8_33Unique.Remove(Freq)
                    F8_33Unique.Add(NewFreq)
                End If

            End If

        Next

        '  Make this list official!
        ARTCCFrequencies.Clear()
        ARTCCFrequencies.AddRange(F8_33Unique)

        ' The replacements were appended at the end, so the list is sorted again.
        ARTCCFrequencies.Sort()

        Return

    End Sub

    Public Function RationalizeARTCCFrequencies() As Integer
        If ARTCCFrequencies.Count = 0 Then LoadARTCCFrequencyList()

        Dim DM = New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
        Dim ATCCs = DM.ATCControllers.ToList

        ' Only the first controller of each airspace is treated as its center controller.
        For Each A As Airspace In DM.Airspaces.Include("ATCControllers")
            Dim ARTCC = A.ATCControllers.FirstOrDefault
            If ARTCC Is Nothing Then Continue For
            Dim CurControllers = ATCCs.Where(Function(x) x.Type = ATCControllerType.Center AndAlso x.Frequency IsNot Nothing AndAlso x.Code <> ARTCC.Code).Select(Function(x) x).ToList
            If CurControllers.Count = 0 Then Continue For

            Dim Parts As String() = ARTCC.Name.Split(" ")
            For i = 0 To Parts.Length - 1
                Dim NamePart As String = Parts(i)
                ' Drops candidates whose title contains any space-separated word of the center's
                ' name. An empty word produced by doubled spaces matches every title.
                CurControllers.RemoveAll(Function(x) x.Title.Contains(NamePart))
            Next

            If CurControllers.Count = 0 Then Continue For

            Ctr += 1

            '   Prefer a listed frequency that is already in use
            Dim FreqList = ATCCs.Where(Function(x) x.Type = ATCControllerType.Center AndAlso x.Frequency IsNot Nothing AndAlso x.Code <> ARTCC.Code).Select(Function(x) CDec(x.Freq)).Distinct.ToList
            Dim GoodFreqList = ARTCCFrequencies.Where(Function(x) FreqList.Contains(x)).Select(Function(x) x).ToList
            If GoodFreqList.Count > 0 Then
                ' Picks at random among the candidate frequencies that also appear in the channel
                ' list.
                Dim index = New Random().Next(0, GoodFreqList.Count)
                ARTCC.Frequency = GoodFreqList(index)
                Continue For
            End If

            '   Otherwise take a frequency from a controller of the same ICAO
            Dim BestController = ATCCs.Where(Function(x) x.ICAO IsNot Nothing AndAlso x.ICAO = ARTCC.ICAO AndAlso x.Frequency IsNot Nothing AndAlso x.Freq > 0).OrderBy(Function(x) x.Freq).Select(Function(x) x).GroupBy(Function(x) x.Frequency).Select(Function(g) g.First).OrderBy(Function(x) x.Freq).LastOrDefault
            If BestController IsNot Nothing Then ARTCC.Frequency = BestController.Freq
        Next

        ' The count is returned without waiting on this save task.
        Dim SaveTask As Tasks.Task(Of Integer) = DM.SaveChangesAsync

        Return Ctr

    End Function

    Public Function GetARTCController(Pos As GeoPoint) As ATCController
        Try

            Dim LTN As Airspace
            Dim ARTCC As List(Of Airspace)
            ' X carries latitude and Y carries longitude, both narrowed to Single.
            Dim LatLon As New PointF(Pos.Latitude, Pos.Longitude)
            ARTCC = FlightData.ARTCCControllerAirspaces _
                                    .Where(Function(x) x.PolyShape.Contains(LatLon)).Select(Function(x) x).ToList
            Select Case ARTCC.Count
                Case 0
                    Return Nothing
                Case 1
                    Return ARTCC.FirstOrDefault.ATCControllers.FirstOrDefault
                Case Else

                    ' When airspaces overlap, the one whose PolyCenter has the smallest Vincenty
                    ' distance to Pos wins.
                    LTN = ARTCC.OrderBy(Function(x)
                                            Return x.PolyCenter.Vincenty(Pos)
                                        End Function) _
                                        .Select(Function(x) x).FirstOrDefault
                    If LTN IsNot Nothing Then Return LTN.ATCControllers.FirstOrDefault
            End Select


        Catch ex As Exception
            '   Default to traditional method.
            Return FlightData.GetNearestATCController(ATCControllerType.Center, Pos, 100)
        End Try


    End Function

End Module

Imports System.Security.Cryptography
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Math

Partial Public Class Airport
    '---------------------------------------------------------
    ' Determines which Runway is used for Takeoff
    '---------------------------------------------------------
    Private Function GetTakeoffRunways(pAcftHeading As Integer, pAcftPerfMaxTOWt As Integer) As List(Of Runway)
        Dim bestRwys As List(Of Runway)


        ' An airport with no runways gets an empty list, never Nothing.
        If Me.Runways.Count = 0 Then
            bestRwys = New List(Of Runway)
            Return bestRwys
        End If

        gAcftMaxCrosswindExceeded = False
        gAcftMaxTailwindExceeded = False


        ' Later queries keep this order among ties, so harder surfaces come first. Runways with no
        ' length are dropped here, so every later step only sees runways with a length.
        Dim rwys = (From rwy In Me.LandingRunways Order By rwy.SurfaceHardness Descending Where rwy.Length IsNot Nothing Select rwy).ToList()

        If rwys.Count = 0 Then
            bestRwys = New List(Of Runway)
            Return bestRwys
        End If

        ' A forced runway is honoured only if it is one of this airport's own runways, matched by
        ' reference.
        If gForceArrRwy AndAlso Me.UserSelectedArrRwy IsNot Nothing Then
            If Me.Runways.Any(Function(rw) rw Is Me.UserSelectedArrRwy) Then
                bestRwys = Me.GetParallelLandingRunways(Me.UserSelectedArrRwy)
                Return bestRwys
            End If
        End If

#Region "Method #1"
        Dim bestRwysByLengthM1 As List(Of Runway) = (From rwy In rwys
                                                     Where rwy.AdequateLengthForTakeoff AndAlso
                                                           rwy.IsUseable
                                                     Select rwy
                                                     Distinct
                                       ).ToList()

        If bestRwysByLengthM1.Count > 0 Then
            bestRwys = bestRwysByLengthM1
            Return bestRwys
        End If

        Dim bestRwysByLength As List(Of Runway) = (From rwy In rwys
                                                   Where rwy.AdequateLengthForTakeoff AndAlso
                                                         rwy.IsUseable(False, True)
                                                   Select rwy
                                                   Order By rwy.Crosswind
                   ).ToList()

        If bestRwysByLength.Count = 0 Then
            ' In this query the second Order By re-sorts the whole list, so crosswind is the main
            ' key. The sort is stable, so tailwind only breaks ties between equal crosswinds. The
            ' same holds at each double Order By below.
            bestRwysByLength = (From rwy In rwys
                                Where rwy.AdequateLengthForTakeoff
                                Order By rwy.Tailwind
                                Order By rwy.Crosswind
                                Distinct
                     ).ToList()
        End If
#End Region

#Region "METHOD #3"
        If bestRwysByLength.Count = 0 Then
            ' Try again. Expand min runway length required
            bestRwysByLength = (From rwy In rwys
                                Where rwy.AdequateLengthForTakeoff(1.1)
                                Order By rwy.Tailwind
                                Order By rwy.Crosswind
                                Distinct
                         ).ToList()
        End If

        If bestRwysByLength.Count > 0 Then
            Dim firstRwy = bestRwysByLength.First()
            ' Only the parallels of the top-ranked runway are returned, not the whole filtered
            ' list.
            bestRwys = GetParallelRunways(bestRwysByLength, firstRwy).Distinct().ToList()
            Return bestRwys
        End If
#End Region

#Region "METHOD #2"
        Dim bestRwysByLengthM4 As New List(Of Runway)

        ' Try again. Expand min runway length required
        ' And select the runway that DOES NOT meets min length
        bestRwysByLength = (From rwy In rwys
                            Where rwy.WithinSafetyMarginOfRunwayLengthAndIsUseable(1.2)
                            Order By rwy.Tailwind
                     ).ToList()

        If bestRwysByLength.Count = 0 Then
            bestRwysByLength = (From rwy In rwys
                                Where rwy.IsTakeoff
                                Order By rwy.Tailwind
                         ).ToList()
        End If

        If bestRwysByLength.Count > 0 Then
            ' This step returns a single runway with no parallels added.
            bestRwysByLengthM4.Add(bestRwysByLength.First)
            bestRwys = bestRwysByLengthM4
            Return bestRwys
        End If
#End Region

        ' Use the longest runway, preferring one that has parallels
        Dim rwysByLength = (From rwy In rwys
                            Order By rwy.Length Descending
                            Order By rwy.Crosswind
                            Select rwy
                     ).ToList()

        For Each candidateRwy In rwysByLength
            Dim parallels = GetParallelTakeoffRunways(candidateRwy)
            ' Only a runway with at least one parallel is taken here. A lone runway falls through
            ' to the step after the loop.
            If parallels.Count > 1 Then
                If parallels.Any(Function(rw) rw.TailwindExceeded) Then
                    gAcftMaxTailwindExceeded = True
                End If
                If parallels.Any(Function(rw) rw.CrosswindExceeded) Then
                    gAcftMaxCrosswindExceeded = True
                End If
                If parallels.Any(Function(rw) Not rw.AdequateLengthForTakeoff) Then
                    gMinRunwayLengthFailed = True
                End If
                bestRwys = parallels
                Return bestRwys
            End If
        Next

        ' The list is sorted by crosswind first and length only breaks ties, so this is the
        ' lowest-crosswind runway. The list is never empty, because an empty runway list already
        ' returned above.
        Dim longestRwy = rwysByLength.First()
        Dim takeoffRwys = GetParallelTakeoffRunways(longestRwy)
        If takeoffRwys.Any(Function(rw) rw.TailwindExceeded) Then
            gAcftMaxTailwindExceeded = True
        End If
        If takeoffRwys.Any(Function(rw) rw.CrosswindExceeded) Then
            gAcftMaxCrosswindExceeded = True
        End If
        If takeoffRwys.Any(Function(rw) Not rw.AdequateLengthForTakeoff) Then
            gMinRunwayLengthFailed = True
        End If
        bestRwys = takeoffRwys
        Return bestRwys

    End Function


End Class

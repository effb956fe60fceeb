Partial Public Class FlightData

    ''' <summary>
    ''' Filters the shared AirwaySegments collection by airway type and returns a new list on each
    ''' call; the Select is an identity projection.
    ''' </summary>
    Public Shared Function GetAllAirwaySegments(Type As AirwayType) As List(Of AirwaySegment)
        Return AirwaySegments.Where(Function(Seg) Seg.AirwayType = Type).Select(Function(Seg) Seg).ToList
    End Function

    Public Shared Function GetAirwaySegmentsWithinRange(Position As GeoPoint, RangeNM As Integer, Type As AirwayType) As List(Of AirwaySegment)
        Dim AWs As New List(Of AirwaySegment)
        Dim AllAWs As List(Of AirwaySegment) = GetAllAirwaySegments(Type)
        ' The list created on the line above is replaced here, so the result holds only segments
        ' of the given type that IsPartiallyWithinRange accepts for this position and RangeNM.
        AWs = AllAWs.Where(Function(Seg) Seg.IsPartiallyWithinRange(Position, RangeNM)).ToList
        Return AWs
    End Function

    Public Shared Function GetAirwaysWithinRange(Position As GeoPoint, RangeNM As Integer, AWType As AirwayType) As List(Of Airway)
        Dim SegsAroundPos As List(Of AirwaySegment) = GetAirwaySegmentsWithinRange(Position, RangeNM, AWType)
        ' Duplicates are removed, so an Airway object with several segments in range is returned
        ' once.
        Return SegsAroundPos.Select(Function(Sq) Sq.Airway).Distinct.ToList
    End Function

    ''' <summary>
    ''' Several airways may share an identifier, so every match from DB_Dyno.Airways is returned,
    ''' and an empty list means none matched.
    ''' </summary>
    Public Shared Function GetAirways(AwyName As String) As List(Of Airway)
        'find airway
        Dim Airways As List(Of Airway) =
            (From Awy As Airway In DB_Dyno.Airways
             Where Awy.Identifier = AwyName
             Select Awy).ToList
        Return Airways
    End Function

    ''' <summary>
    ''' Returns the first airway with this identifier in collection order, or Nothing; use an
    ''' overload taking fixes to pick between airways that share a name.
    ''' </summary>
    Public Shared Function GetAirway(AwyName As String) As Airway
        'find airway
        Dim Airway As Airway =
            (From Awy As Airway In DB_Dyno.Airways
             Where Awy.Identifier = AwyName
             Select Awy).FirstOrDefault
        Return Airway
    End Function

    ''' <summary>
    ''' Each fix only has to be an endpoint, at either end, of some segment of the airway; their
    ''' order and whether they connect are not checked.
    ''' </summary>
    Public Shared Function GetAirway(AwyName As String, FmFixIdent As String, ToFixIdent As String) As Airway
        'find airway
        Dim Airway As Airway =
            (From Awy As Airway In DB_Dyno.Airways
             Where Awy.Identifier = AwyName AndAlso
             (Awy.AirwaySegments.Any(Function(S) S.Fix1Identifier = ToFixIdent) OrElse
              Awy.AirwaySegments.Any(Function(S) S.Fix2Identifier = ToFixIdent)) AndAlso
             (Awy.AirwaySegments.Any(Function(S) S.Fix1Identifier = FmFixIdent) OrElse
              Awy.AirwaySegments.Any(Function(S) S.Fix2Identifier = FmFixIdent))
             Select Awy).FirstOrDefault

        Return Airway
    End Function

    Public Shared Function GetAirway(AwyName As String, Fix As NavFix) As Airway
        ' MatchesAirwayAndFixes decides which segments qualify; the identifier is filtered again
        ' before taking the first airway or Nothing.
        Dim AWs As List(Of Airway) =
            (From Sg In AirwaySegments Where Sg.MatchesAirwayAndFixes(AwyName, Fix)).Select(Function(Sg) Sg.Airway).ToList
        Return AWs.Where(Function(A) A.Identifier = AwyName).Select(Function(A) A).FirstOrDefault
    End Function

    Public Shared Function GetAirwaySegments(AwyName As String, FmFixIdentifier As String, ToFixIdentifier As String) As List(Of AirwaySegment)
        Dim Awy As Airway = DB_Dyno.Airways.Where(Function(A) A.Identifier = AwyName).Select(Function(A) A).FirstOrDefault
        If Awy IsNot Nothing Then
            ' Only segments whose type equals the airway's own type are walked.
            Dim Segs As List(Of AirwaySegment) = Awy.AirwaySegments.Where(Function(Sg) Sg.AirwayType = Awy.AirwayType).Select(Function(Sg) Sg).ToList
            ' Walk the chain of segments from the from-fix until the to-fix is reached.
            For Each Start As AirwaySegment In Segs.Where(Function(S) S.Fix1Identifier = FmFixIdentifier OrElse S.Fix2Identifier = FmFixIdentifier).ToList
                Dim Path As New List(Of AirwaySegment)
                Dim Cur As String = FmFixIdentifier
                Dim Seg As AirwaySegment = Start
                Do While Seg IsNot Nothing
                    Path.Add(Seg)
                    ' Cur moves to the segment's far end. For example, with segments A-B, B-C and
                    ' C-D, going from B to D: starting on A-B stops at A, while starting on B-C
                    ' returns B-C then C-D.
                    Cur = If(Seg.Fix1Identifier = Cur, Seg.Fix2Identifier, Seg.Fix1Identifier)
                    If Cur = ToFixIdentifier Then Return Path
                    ' Takes the first unused segment touching Cur, with no backtracking inside one
                    ' start.
                    Seg = Segs.FirstOrDefault(Function(S) Not Path.Contains(S) AndAlso (S.Fix1Identifier = Cur OrElse S.Fix2Identifier = Cur))
                Loop
            Next
            ' An empty list here and below means either no path or no airway, and callers cannot
            ' tell which.
            Return New List(Of AirwaySegment)
        Else
            Return New List(Of AirwaySegment)
        End If

    End Function

End Class

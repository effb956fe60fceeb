' Builds and holds a taxi route: an ordered list of taxi paths plus the runway hold-short points
' derived from them. Assigning Paths is the main entry point. It resets CurrentPathIndex,
' HoldPoints, FullRoute and the internal list of hold-producing paths, then walks every path that
' carries a hold-short point and records the holds that qualify. ToXMLString writes the route to
' XML, and RestoreFromXMLString reads paths back by appending to Paths without rebuilding the hold
' points. TaxiPathTaxiPoint keys a path/point pair by its two ids, and TaxiHoldPoint describes one
' hold with a comparison by position and runway.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Pairs a taxi path id with a taxi point id; equality and hashing both use the two ids.
''' </summary>
Public Class TaxiPathTaxiPoint

    Public Property TaxiPaths_Id As Integer
    Public Property TaxiPoints_Id As Integer

    Public Overrides Function Equals(obj As Object) As Boolean
        ' Any other type, including Nothing, is unequal; the id reads on obj are late-bound and
        ' run only after the type check has passed.
        Return If(TypeOf obj Is TaxiPathTaxiPoint AndAlso
                      obj.TaxiPaths_Id = TaxiPaths_Id AndAlso
                      obj.TaxiPoints_Id = TaxiPoints_Id,
                  True,
                  False)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Equal pairs always hash alike; for example, path 2 with point 3 gives 2000 + 300 = 2300.
        Return (TaxiPaths_Id * 1000) + (TaxiPoints_Id * 100)
    End Function

End Class

Public Class TaxiRoute

    Dim mCurPathIndex As Integer
    Dim mAirport As Airport
    Dim mToLocationType As String
    Dim mToLocation As Object 'Runway or TaxiPoint
    Dim mPaths As New List(Of TaxiPath)
    ''' <summary>
    ''' Holds the paths that produced a hold point, in the order their holds were added; it is
    ''' rebuilt on each Paths assignment.
    ''' </summary>
    Dim mFullPath As New List(Of TaxiPath)

    Public Sub New(Apt As Airport)
        mAirport = Apt
    End Sub

    ''' <summary>
    ''' The parameterless constructor lets XmlSerializer create the type; Airport stays Nothing when
    ''' this constructor is used.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property CurrentPathIndex As Integer
        Get
            Return mCurPathIndex
        End Get
        Set(ByVal value As Integer)
            mCurPathIndex = value
        End Set
    End Property

    ReadOnly Property Airport As Airport
        Get
            Return mAirport
        End Get
    End Property

    Property ToLocationType As String
        Get
            Return mToLocationType
        End Get
        Set(ByVal value As String)
            mToLocationType = value
        End Set
    End Property

    Property ToLocationObj As Object
        Get
            Return mToLocation
        End Get
        Set(ByVal value As Object)
            mToLocation = value
        End Set
    End Property

    Public Function ToXMLString() As String
        Try
            Dim x As MemoryStream = New System.IO.MemoryStream
            Dim xs As New XmlSerializer(Me.GetType())
            ' UTF8Encoding(False) writes no byte-order mark, so the decoded string starts at the
            ' XML text itself; any serialization error yields an empty string.
            Dim xsWriter As New XmlTextWriter(x, New System.Text.UTF8Encoding(False))
            xs.Serialize(xsWriter, Me)
            Dim utf8e As System.Text.UTF8Encoding = New System.Text.UTF8Encoding
            x = xsWriter.BaseStream
            Return utf8e.GetString(x.ToArray())
        Catch ex As Exception
            Dim z = ex.Message
            Return ""
        End Try
    End Function

    Sub RestoreFromXMLString(msg As String)
        Dim xmls As XmlSerializer
        Try
            ' Expects a list of SerializablePath elements, not the TaxiRoute shape that
            ' ToXMLString writes.
            xmls = New XmlSerializer(GetType(List(Of SerializablePath)))
            ' An empty string throws here and is swallowed with no paths added, as are Nothing
            ' input and parse errors.
            If msg.Chars(0) = "?" Then msg = msg.Substring(1)
            msg = ScrubXMLString(msg)
            Dim sr As StringReader = New StringReader(msg)
            Dim xrs As XmlReaderSettings = New XmlReaderSettings
            ' With CheckCharacters off, the reader accepts characters that XML forbids instead of
            ' raising an error.
            xrs.CheckCharacters = False
            Dim xr As XmlReader = XmlReader.Create(sr, xrs)
            Dim objPaths = xmls.Deserialize(xr)
            sr.Close()
            For Each cPath As SerializablePath In objPaths
                Dim p As New TaxiPath(cPath)
                ' Appends through the getter, so the setter's hold-point rebuild does not run;
                ' paths added before a failing conversion remain in the list.
                Paths.Add(p)
            Next
        Catch ex As Exception
            Dim z = ex.Message
        End Try
    End Sub

    Property Paths As List(Of TaxiPath)
        Get
            Return mPaths
        End Get
        Set(ByVal value As List(Of TaxiPath))
            ' Assigning replaces the list and recomputes all derived hold data from scratch.
            mPaths = value
            mPaths.RemoveAll(Function(p) p Is Nothing)
            HoldPoints.Clear()
            If mPaths IsNot Nothing AndAlso mPaths.Count > 0 Then
                CurrentPathIndex = 0
                ' Keeps each path that has a hold-short point; SelectMany yields a path once per
                ' such point, so a path with two holds appears twice.
                Dim pList As List(Of TaxiPath) = mPaths _
                    .SelectMany(Function(p) p.TaxiPoints,
                                Function(p, pt) New With {.p = p, .t = pt}) _
                    .Where(Function(pptt)
                               Return pptt.p IsNot Nothing AndAlso
                     pptt.t IsNot Nothing AndAlso
                     {
                         TaxiPointType.Hold_Short,
                         TaxiPointType.Hold_Short_No_Draw,
                         TaxiPointType.ILS_Hold_Short,
                         TaxiPointType.ILS_Hold_Short_No_Draw
                     }.Contains(pptt.t.Type)
                           End Function).Select(Function(s) s.p).ToList
                mFullPath.Clear()
                FullRoute.Clear()

                Dim tp As TaxiPoint = Nothing
                Dim htp As TaxiPoint = Nothing
                Dim hThisPoint As TaxiPoint = Nothing
                For Each tpth In pList
                    Dim htpt As TaxiHoldPoint
                    ' Only the first two points are inspected, so each listed path needs at least
                    ' two points; the other point is kept in tp.
                    If {TaxiPointType.Hold_Short,
                         TaxiPointType.Hold_Short_No_Draw,
                         TaxiPointType.ILS_Hold_Short,
                         TaxiPointType.ILS_Hold_Short_No_Draw}.Contains(tpth.TaxiPoints(0).Type) Then
                        hThisPoint = tpth.TaxiPoints(0)
                        tp = tpth.TaxiPoints(1)
                    ElseIf {TaxiPointType.Hold_Short,
                        TaxiPointType.Hold_Short_No_Draw,
                        TaxiPointType.ILS_Hold_Short,
                        TaxiPointType.ILS_Hold_Short_No_Draw}.Contains(tpth.TaxiPoints(1).Type) Then
                        hThisPoint = tpth.TaxiPoints(1)
                        tp = tpth.TaxiPoints(0)
                    End If
                    If hThisPoint IsNot Nothing Then
                        ' A hold already recorded at the same position is not added again; htp
                        ' remembers the point that matched it.
                        htpt = HoldPoints.Where(Function(h) h.Position.Matches(hThisPoint.Position)) _
                    .Select(Function(s) s).FirstOrDefault
                        If htpt IsNot Nothing Then
                            htp = hThisPoint
                            Continue For
                        End If
                    End If
                    If hThisPoint IsNot Nothing Then
                        If Not ReferenceEquals(hThisPoint, htp) Then
                            ' Proceeds unless this would be the route's first hold and gAcft
                            ' reports a turn over 90 together with a value below 0.05, or below
                            ' 0.1 when pList holds more than one entry; with no gAcft or a
                            ' GuideOnTaxi destination, it always proceeds.
                            If gAcft Is Nothing OrElse
                                ToLocationType = "GuideOnTaxi" OrElse
                                Not (mFullPath.Count = 0 AndAlso
                            (gAcft.SizeOfTurn(hThisPoint.Position) > 90 AndAlso
                            (gAcft(hThisPoint.Position) < 0.05 OrElse
                            (gAcft(hThisPoint.Position) < 0.1 AndAlso pList.Count > 1)))) Then
                                Dim thisRwyPth As TaxiPath = mAirport.GetNearestRunwayTaxiPath(hThisPoint.Position)
                                If thisRwyPth IsNot Nothing Then
                                    ' The hold counts only when it lies within 0.15 of the nearest
                                    ' runway path's edge.
                                    If thisRwyPth.DistanceFromEdge(hThisPoint.Position) < 0.15 Then
                                        If HoldPoints.Count > 0 Then
                                            If Not HoldPoints.Any(Function(h) h.TaxiPt.Matches(hThisPoint)) Then
                                                Dim Dstce As Single = hThisPoint.Position(HoldPoints.Last.Position)
                                                ' A new hold on the same runway as the last one and
                                                ' within 0.15 of it is dropped when gAcft gives it a
                                                ' value no smaller than the last; for example, one
                                                ' 0.12 away on the same runway with no gAcft is
                                                ' skipped.
                                                If HoldPoints.Last.RunwayName = thisRwyPth.Name AndAlso Dstce <= 0.15 AndAlso
                                       (gAcft Is Nothing OrElse (gAcft(hThisPoint.Position) >=
                                           gAcft(HoldPoints.Last.Position))) Then
                                                    Continue For
                                                End If
                                                HoldPoints.Add(New TaxiHoldPoint With
                                           {
                           .TaxiPt = hThisPoint,
                           .Position = hThisPoint.Position,
                           .Runway = mAirport.GetRunway(thisRwyPth.RwyName.Trim),
                           .RunwayName = thisRwyPth.Name
                                               })
                                                mFullPath.Add(tpth)
                                                Continue For
                                            End If
                                        End If
                                        ' Reached when HoldPoints is empty, and also when a hold
                                        ' with the same taxi point is already listed.
                                        HoldPoints.Add(New TaxiHoldPoint With
                                       {
                       .TaxiPt = hThisPoint,
                       .Position = hThisPoint.Position,
                       .Runway = mAirport.GetRunway(thisRwyPth.RwyName.Trim),
                       .RunwayName = thisRwyPth.Name
                                       })
                                        mFullPath.Add(tpth)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared and refilled on every Paths assignment; its entries follow pList order.
    ''' </summary>
    Property HoldPoints As New List(Of TaxiHoldPoint)

    ''' <summary>
    ''' Cleared on each Paths assignment but not filled by the code in this class.
    ''' </summary>
    Property FullRoute As New List(Of TaxiRoutePath)

End Class

Public Class TaxiHoldPoint
    Property TaxiPt As TaxiPoint
    Property Position As GeoPoint
    Property Runway As Runway
    Property RunwayName As String
    Property TaxiPathName As String
    ''' <summary>Set once the aircraft has passed the point; the taxi phrase drops such points from its route.</summary>
    Property Visited As Boolean

    ''' <summary>
    ''' True only for a non-null hold at a matching position with the same runway name.
    ''' </summary>
    Public Function Matches(HldPt As TaxiHoldPoint) As Boolean
        Return If(HldPt IsNot Nothing AndAlso
            Position.Matches(HldPt.Position) AndAlso
            RunwayName = HldPt.RunwayName,
            True,
            False)
    End Function

End Class

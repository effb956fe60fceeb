' Connects to a simulator endpoint through CXPConnect, keeps a list of named data references, and
' turns the simulator's multiplayer position values into AIInfoXP traffic records. Init connects
' and then registers the position references. GetDataRefs sends the registered references in one
' DataRefsMsg through getDRefs and repeats the request until the reply is complete.
' RefreshAITraffic reads the reply's pipe-separated values index by index, with one index per
' aircraft. Connect must succeed before any request, because getDRefs sends through the CXPConnect
' instance that Connect creates.
Namespace P2A_XPLink
Public Class XPLinkClient
    Dim c As CXPConnect
    ''' <summary>
    ''' Holds registered references in registration order. Duplicates are kept, and each lookup in
    ''' RefreshAITraffic takes the first match by name.
    ''' </summary>
    Dim DataRefs As List(Of DataRef) = New List(Of DataRef)

    Public Connected As Boolean
    ''' <summary>
    ''' These fields are Shared, so the address and port given to the two-argument constructor apply
    ''' to every instance on its next Connect, not only to the one being built.
    ''' </summary>
    Private Shared XP_IPAddress As String = gXPIPAddress
    Private Shared XP_Port As Integer = 48007

    Public Sub New()
    End Sub

    Public Sub New(XP_IPAddress As String, XP_Port As Integer)
        XPLinkClient.XP_IPAddress = XP_IPAddress
        XPLinkClient.XP_Port = XP_Port
    End Sub

    Public Sub Init()
        ' Connect is attempted here only when not yet connected. If it still fails, nothing is
        ' registered.
        If Not Connected Then Connect()
        If Not Connected Then
            Trace.WriteLine("XPLink Client: Cannot connect with XP!")
            Return
        End If

        Dim dr As DataRef

        'force this reg at top of list as we assume it (0=UserAircraft, if >0 AI count plus 1)
        dr = RegisterDataRef("sim/multiplayer/position/plane_count", RefReturnType.Integer)

        ' Each reference gets the default "Common" group, which is the group RefreshAITraffic
        ' requests. Calling Init twice registers every name again.
        dr = RegisterDataRef("sim/multiplayer/position/plane_el", RefReturnType.IntArray)

        dr = RegisterDataRef("sim/multiplayer/position/plane_lat", RefReturnType.FloatArray)
        dr = RegisterDataRef("sim/multiplayer/position/plane_lon", RefReturnType.FloatArray)
        dr = RegisterDataRef("sim/multiplayer/position/plane_z", RefReturnType.FloatArray)

        RegisterDataRef("sim/multiplayer/position/plane_psi", RefReturnType.IntArray)

        dr = RegisterDataRef("sim/multiplayer/position/plane_theta", RefReturnType.FloatArray)

        dr = RegisterDataRef("sim/multiplayer/position/plane_heading", RefReturnType.FloatArray)

        dr = RegisterDataRef("sim/multiplayer/position/plane_a318_on", RefReturnType.IntArray)

    End Sub

    Public Function Connect() As Boolean
        Try
            c = New CXPConnect(XP_IPAddress, XP_Port)
            Dim res As Boolean = c.CXPConnect()
            ' Connected is taken from the shared CXPConnect.Connected flag, not from the call's
            ' return value. Any exception while creating or opening the link yields False.
            Connected = CXPConnect.Connected
            Return Connected
        Catch ex As Exception
            Connected = False
            Return False
        End Try
    End Function

    Public Sub Disconnect()
        ' Safe to call before Connect, because c is disposed only if Connect created it. Connected
        ' is cleared either way.
        If c IsNot Nothing Then
            c.CXPDispose()
        End If
        Connected = False
    End Sub

    ''' <summary>
    ''' Only adds to the local list, and nothing is sent until GetDataRefs. GroupName decides which
    ''' GetDataRefs calls include the reference.
    ''' </summary>
    Public Function RegisterDataRef(ByVal name As String, ByVal Type As RefReturnType, Optional ByVal GroupName As String = "Common") As DataRef
        Dim d As DataRef = New DataRef() With {
            .Name = name,
            .type = Type,
            .GroupName = GroupName
        }
        DataRefs.Add(d)
        Return d
    End Function

    Public Function GetDataRefs(ByVal GroupName As String) As List(Of DataRef)
        Dim DRList As List(Of DataRef)
        If Not String.IsNullOrEmpty(GroupName) Then 'filter
            ' Uses an exact, case-sensitive group match. Object.Equals also copes with references
            ' whose GroupName is Nothing.
            DRList = (From dr In DataRefs Where Object.Equals(dr.GroupName, GroupName) Select dr).ToList
        Else
            'no grp provided, so give all back
            DRList = DataRefs
        End If
        ' If the filter or the registrations leave DRList empty, getDRefs throws
        ' InvalidOperationException to the caller.
        Dim Request As DataRefsMsg = New DataRefsMsg(DRList)

        Dim RetData As DataRefsMsg
        RetData = getDRefs(Request)
        ' Returns only once a reply has at least as many entries as were requested and no
        ' "Results for " entry with an empty value. Until then the same
        ' request is sent again with no retry limit or delay.
        While RetData Is Nothing OrElse RetData.DataRefs.Count < DRList.Count OrElse RetData.DataRefs.Any(Function(dr) dr.Name IsNot Nothing AndAlso dr.Name.StartsWith("Results for ") AndAlso String.IsNullOrEmpty(dr.Value))
            RetData = getDRefs(Request)
        End While
        Return If(RetData IsNot Nothing, RetData.DataRefs, New List(Of DataRef))
    End Function

    Public Function getDRefs(ByVal RequestMsg As DataRefsMsg) As DataRefsMsg
        If RequestMsg Is Nothing OrElse RequestMsg.DataRefs.Count = 0 Then
            Throw New InvalidOperationException("No getDRefs message has no DataRefs subelement!")
        End If

        ' Uses the CXPConnect instance created by Connect, so Connect must have run first.
        Return c.CXPDoSend(RequestMsg)
    End Function

    Public Function RefreshAITraffic() As List(Of AIInfoXP)
        Dim DRList As List(Of DataRef) = GetDataRefs("Common")
        Dim AITFList As List(Of AIInfoXP) = New List(Of AIInfoXP)()
        Dim UserKept As Boolean = False

        ' Values arrive as strings. Array references hold one entry per aircraft index, separated
        ' by "|", and empty entries are removed when split.
        If DRList Is Nothing OrElse DRList.Count = 0 Then Return AITFList

        Try
            Dim MaxAITF As Integer = 0
            Dim aNumAIDR As DataRef = (From dr1 In DRList Where dr1.Name = "sim/multiplayer/position/plane_count" Select dr1).FirstOrDefault()
            If aNumAIDR IsNot Nothing Then
                If Not String.IsNullOrEmpty(aNumAIDR.Value) Then
                    ' A missing or unparsable count leaves MaxAITF at 0.
                    Int32.TryParse(aNumAIDR.Value, MaxAITF)
                End If
            End If

            Dim aIDDrf As DataRef = (From dr1 In DRList Where dr1.Name = "sim/multiplayer/position/plane_el" Select dr1).FirstOrDefault()
            If aIDDrf Is Nothing OrElse String.IsNullOrEmpty(aIDDrf.Value) Then
                Return AITFList
            End If
            Dim IDAry As List(Of String) = aIDDrf.Value.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries).ToList()

            ' For example, a count of 5 with ids "0|12|15" (3 entries) returns an empty list,
            ' because the id list is shorter than the announced count.
            If IDAry.Count = 0 OrElse IDAry.Count < MaxAITF Then Return AITFList

            'set MaxAITF if not yet because of plane_count
            If MaxAITF = 0 Then MaxAITF = IDAry.Count

            If MaxAITF > 0 Then

                Dim aPPosZDrfAlt As DataRef = (From dr1 In DRList Where dr1.Name = "sim/multiplayer/position/plane_z" Select dr1).FirstOrDefault()
                Dim aPPosYDrfOnGnd As DataRef = (From dr1 In DRList Where dr1.Name = "sim/multiplayer/position/plane_a318_on" Select dr1).FirstOrDefault()

                Dim aPPosXDrf As DataRef = (From dr1 In DRList Where dr1.Name = "sim/multiplayer/position/plane_lat" Select dr1).FirstOrDefault()
                Dim aPPosYDrf As DataRef = (From dr1 In DRList Where dr1.Name = "sim/multiplayer/position/plane_lon" Select dr1).FirstOrDefault()

                ' Lat, lon and plane_z must all have values, even though the loop below treats a
                ' short altitude list as optional.
                If aPPosXDrf Is Nothing OrElse (String.IsNullOrEmpty(aPPosXDrf.Value) OrElse
                        aPPosYDrf Is Nothing OrElse (String.IsNullOrEmpty(aPPosYDrf.Value) OrElse
                        aPPosZDrfAlt Is Nothing OrElse String.IsNullOrEmpty(aPPosZDrfAlt.Value))) Then Return AITFList

                Dim PPosXAry As List(Of String) = aPPosXDrf.Value.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                Dim PPosYAry As List(Of String) = aPPosYDrf.Value.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries).ToList()

                ' "nan" entries are blanked, not removed, so indices stay aligned; the cast below
                ' then drops that aircraft.
                PPosXAry = PPosXAry.Select(Function(item) If(item = "nan", String.Empty, item)).ToList()
                PPosYAry = PPosYAry.Select(Function(item) If(item = "nan", String.Empty, item)).ToList()

                ' Clamps the loop to the shortest of plane_count, ids, lat and lon so those four
                ' lists can be indexed without going out of range. For example, count 5, ids 5,
                ' lat 4 and lon 5 gives 4 records.
                MaxAITF = {MaxAITF, IDAry.Count, PPosXAry.Count, PPosYAry.Count}.Min()


                ' The optional lists (on-ground, altitude, code, bearing, heading) default to
                ' empty. The loop checks each list's length before indexing, so short lists only
                ' leave fields at their fallbacks.
                Dim OnGnds As List(Of String) = New List(Of String)()
                Dim Alts As List(Of String) = New List(Of String)()

                'plane_a318_on = onground true else false
                If aPPosYDrfOnGnd IsNot Nothing Then
                    If (Not String.IsNullOrEmpty(aPPosYDrfOnGnd.Value)) Then OnGnds = aPPosYDrfOnGnd.Value.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                End If
                If aPPosZDrfAlt IsNot Nothing Then
                    If (Not String.IsNullOrEmpty(aPPosZDrfAlt.Value)) Then Alts = aPPosZDrfAlt.Value.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                End If

                Dim PatVs As List(Of String) = New List(Of String)()
                Dim aPatV As DataRef = (From dr1 In DRList Where dr1.Name = "sim/multiplayer/position/plane_psi" Select dr1).FirstOrDefault()
                If aPatV IsNot Nothing AndAlso (Not String.IsNullOrEmpty(aPatV.Value)) Then
                    PatVs = aPatV.Value.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                End If

                Dim Bs As List(Of String) = New List(Of String)()
                ' The "nan" filter skips this reference only when its whole value is exactly
                ' "nan". A single "nan" entry inside the list stays, fails Single.TryParse and
                ' leaves Bearing at 0.
                Dim aB As DataRef = (From dr1 In DRList Where dr1.Name = "sim/multiplayer/position/plane_theta" AndAlso dr1.Value <> "nan" Select dr1).FirstOrDefault()
                If aB IsNot Nothing AndAlso (Not String.IsNullOrEmpty(aB.Value)) Then
                    Bs = aB.Value.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                End If

                Dim HDGs As List(Of String) = New List(Of String)()
                Dim aHDG As DataRef = (From dr1 In DRList Where dr1.Name = "sim/multiplayer/position/plane_heading" Select dr1).FirstOrDefault()
                If aHDG IsNot Nothing Then
                    If (Not String.IsNullOrEmpty(aHDG.Value)) Then HDGs = aHDG.Value.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                End If

                ' Each index runs in its own Try, so a failing entry drops only that aircraft. A
                ' record is added only after every field is set.
                For i As Integer = 0 To MaxAITF - 1
                    Dim NewAI As AIInfoXP = New AIInfoXP()
                    Try
                        Dim GP As GeoPoint = New GeoPoint(CType(PPosXAry(i), Single), CType(PPosYAry(i), Single))

                        ' Ids of 0 or below, or ids that fail to parse, skip the index. For
                        ' example, ids "0|12|15" keep indices 1 and 2 only.
                        If Int32.TryParse(IDAry(i), NewAI.id) Then
                            If NewAI.id > 0 Then
                                NewAI.Position = GP

                                ' CBool accepts "True"/"False" or a numeric string, where any
                                ' nonzero value means True. Anything else throws, and the aircraft
                                ' is dropped.
                                If OnGnds.Count > i Then NewAI.OnGnd = CBool(OnGnds(i))
                                If Alts.Count > i Then
                                    NewAI.AltitudeMeters = CSng(Alts(i))
                                Else
                                    NewAI.AltitudeMeters = 0
                                End If

                                If PatVs.Count > i Then
                                    ' A failed TryParse also sets Code to 0, the same as a missing
                                    ' entry.
                                    Int32.TryParse(PatVs(i), NewAI.Code)
                                Else
                                    NewAI.Code = 0
                                End If

                                If Bs.Count > i Then
                                    Single.TryParse(Bs(i), NewAI.Bearing)
                                Else
                                    NewAI.Bearing = 0
                                End If

                                If HDGs.Count > i Then
                                    ' Unlike the other fields, a missing heading entry leaves
                                    ' Heading at whatever value AIInfoXP starts with.
                                    Single.TryParse(HDGs(i), NewAI.Heading)
                                End If

                                NewAI.GroundSpeed = 0

                                AITFList.Add(NewAI)
                                ' This is set only when index 0 passed the id check, and that
                                ' record is then the first element of AITFList.
                                If i = 0 Then UserKept = True

                            End If
                        End If

                    Catch ex As Exception
                        Dim ex1 As String = ex.Message
                    End Try
                Next
            End If

        Catch ex As Exception
            ' Errors outside the per-aircraft Try are swallowed. The records gathered so far are
            ' still returned, after the removal below.
            ex.ToString()
        End Try

        If UserKept AndAlso AITFList.Count > 0 Then
            ' Drops the first record when it was kept from index 0 in the simulator lists (the
            ' user's own aircraft), so the result holds only other traffic.
            AITFList.RemoveAt(0)
        End If

        Return AITFList

    End Function

End Class


End Namespace

' Extends the Airport partial class with routines that rebuild its controller, ground-layout and
' ILS data. RefreshControllers collects this airport's controllers from FlightData and groups them
' by frequency. For each frequency shared by several controllers, it keeps only the controller
' returned by ReconcileDuplicateCtlrFreqs, whose type has been changed to a combined type.
' RefreshTaxiwaysGatesRunways loads the matching airport from the base database with its related
' collections, adopts them, and copies saved runway settings onto the current runways.
' ILSFreqencies flattens every runway's ILS entries into display records.
Imports System.Data.Entity

Partial Public Class Airport

    ''' <summary>
    ''' Set only by RefreshTaxiwaysGatesRunways, to the airport entity loaded from the base
    ''' database.
    ''' </summary>
    Private myDBContext As Airport
    Friend myCtlrs As List(Of ATCController)

    ''' <summary>
    ''' Select Case True runs only the first Case whose condition holds, so the precedence is
    ''' Clearance Delivery, Ground, Tower, Approach, Departure, Information, ATIS. The merged type
    ''' is written onto Ctlrs(0), whatever its own type was, and that element is returned. Example:
    ''' [Ground, ClearanceDelivery] has Count 2, so element 0 becomes Clr_Gnd. An empty list throws
    ''' at Ctlrs(0).
    ''' </summary>
    Public Function ReconcileDuplicateCtlrFreqs(Ctlrs As List(Of ATCController)) As ATCController
        Select Case True
            Case Ctlrs.Find(Function(e) e.Type = ATCControllerType.ClearanceDelivery) IsNot Nothing
                If Ctlrs.Find(Function(e) e.Type = ATCControllerType.Ground) IsNot Nothing Then
                    ' Clr_Gnd applies only to exactly two controllers. With three or more, a Tower
                    ' must also be present to give Clr_Gnd_Twr; otherwise no type changes.
                    If Ctlrs.Count = 2 Then
                        Ctlrs(0).Type = ATCControllerType.Clr_Gnd
                    ElseIf Ctlrs.Find(Function(e) e.Type = ATCControllerType.Tower) IsNot Nothing Then
                        Ctlrs(0).Type = ATCControllerType.Clr_Gnd_Twr
                    End If
                ElseIf Ctlrs.Find(Function(e) e.Type = ATCControllerType.Tower) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.Clr_Twr
                End If
            Case Ctlrs.Find(Function(e) e.Type = ATCControllerType.Ground) IsNot Nothing
                If Ctlrs.Find(Function(e) e.Type = ATCControllerType.Tower) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.Gnd_Twr
                End If
            Case Ctlrs.Find(Function(e) e.Type = ATCControllerType.Tower) IsNot Nothing
                If Ctlrs.Find(Function(e) e.Type = ATCControllerType.Information) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.Info_Twr
                ElseIf Ctlrs.Find(Function(e) e.Type = ATCControllerType.Departure) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.Twr_Dep
                ElseIf Ctlrs.Find(Function(e) e.Type = ATCControllerType.Approach) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.Twr_Apr
                ElseIf Ctlrs.Find(Function(e) e.Type = ATCControllerType.FSS) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.Twr_FSS
                ElseIf Ctlrs.Find(Function(e) e.Type = ATCControllerType.Unicom) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.Twr_Uni
                ElseIf Ctlrs.Find(Function(e) e.Type = ATCControllerType.CTAF) IsNot Nothing Then
                    ' For Tower plus CTAF no combined type is set. The CTAF entries are dropped
                    ' from this list instead, so the element returned below is the first one that
                    ' remains.
                    Ctlrs.RemoveAll(Function(e) e.Type = ATCControllerType.CTAF)
                End If
            Case Ctlrs.Find(Function(e) e.Type = ATCControllerType.Approach) IsNot Nothing
                If Ctlrs.Find(Function(e) e.Type = ATCControllerType.Departure) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.App_Dep
                End If
            Case Ctlrs.Find(Function(e) e.Type = ATCControllerType.Departure) IsNot Nothing
                If Ctlrs.Find(Function(e) e.Type = ATCControllerType.Approach) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.App_Dep
                End If
            Case Ctlrs.Find(Function(e) e.Type = ATCControllerType.Information) IsNot Nothing
                If Ctlrs.Find(Function(e) e.Type = ATCControllerType.FSS) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.Info_FIS
                End If
            ' ATIS sharing a frequency with AWOS leaves element 0 typed ATIS.
            Case Ctlrs.Find(Function(e) e.Type = ATCControllerType.ATIS) IsNot Nothing
                If Ctlrs.Find(Function(e) e.Type = ATCControllerType.AWOS) IsNot Nothing Then
                    Ctlrs(0).Type = ATCControllerType.ATIS
                End If
        End Select
        Return Ctlrs(0)
    End Function

    ''' <summary>
    ''' Rebuilds myCtlrs on every call from the whole FlightData.ATCControllers set. Only
    ''' controllers that have an airport with this ICAO code are kept.
    ''' </summary>
    Public Sub RefreshControllers()
        'Reconcile controllers with same Frequency
        myCtlrs = (From c In FlightData.ATCControllers
                   Where c.Airport IsNot Nothing AndAlso c.Airport.ICAO_Code = ICAO_Code).Select(Function(w) w).ToList

        ' Only frequencies used by more than one controller are grouped; single-frequency
        ' controllers stay untouched.
        Dim duplicateFreqs = myCtlrs.GroupBy(Function(w) w.Frequency).
                                     Where(Function(e) e.Count > 1).
                                     Select(Function(c) c).ToList

        For Each freqGroup In duplicateFreqs
            Dim reconciled = ReconcileDuplicateCtlrFreqs(freqGroup.ToList)
            ' Removes every controller on that frequency, the reconciled one included, then
            ' re-adds it. Each shared frequency therefore ends with exactly one entry, placed at
            ' the end of the list.
            myCtlrs.RemoveAll(Function(x) x.Frequency = reconciled.Frequency)
            myCtlrs.Add(reconciled)
        Next
    End Sub

    Public Sub RefreshTaxiwaysGatesRunways()
        ' Runs only on an Airport not flagged as the base-context entity. The entity it loads is
        ' flagged True below.
        If baseDBContext = False Then
            ' Include eager-loads the named navigation collections. FirstOrDefault yields Nothing
            ' for an unknown ICAO code, and then nothing is changed.
            Dim basedb_entity = FlightData.DB_Base.Airports.Include(NameOf(TaxiPaths)).Include(NameOf(TaxiPoints)).Include(NameOf(Runways)).Include(NameOf(FuelPoints)).Include(NameOf(Helipads)).Include(NameOf(Gates)) _
                                .Where(Function(e) e.ICAO_Code = ICAO_Code).Select(Function(w) w).FirstOrDefault

            If basedb_entity IsNot Nothing Then
                ' The base context keeps the gates it read before: those since saved away from the
                ' airport (the taxiway window saves through its own context) are read again, which
                ' takes them off its Gates, the list GateList gives.
                CType(FlightData.DB_Base, Infrastructure.IObjectContextAdapter).ObjectContext.Refresh(Core.Objects.RefreshMode.StoreWins, basedb_entity.Gates.ToList)
                basedb_entity.baseDBContext = True
                myDBContext = basedb_entity
                TaxiPaths = basedb_entity.TaxiPaths
                TaxiPoints = basedb_entity.TaxiPoints
                FuelPoints = basedb_entity.FuelPoints
                Helipads = basedb_entity.Helipads
                ' Existing runways are kept when present; they are then updated by name from the
                ' stored ones below.
                If Runways.Count = 0 Then
                    Runways = basedb_entity.Runways
                End If

                ' Matching is by FullName, so stored runways without one are skipped. Where
                ' several current runways share a name, only the first is updated.
                Dim optrwy = (From w In basedb_entity.Runways
                  Where w.FullName IsNot Nothing).Select(Function(e) e).ToList
                For Each oldrwy In optrwy
                    With oldrwy
                        Dim currentrwy = (From c In Runways
                                          Where c.FullName = .FullName).Select(Function(q) q).FirstOrDefault
                        If currentrwy IsNot Nothing Then
                            currentrwy.Landing = .Landing
                            currentrwy.Takeoff = .Takeoff
                            'Where database has actually been saved with work we don't want to waste it.
                            currentrwy.UserModified = .UserModified
                        End If
                    End With
                Next

                ' The query is deferred and runs when the loop enumerates it. Every runway lacking
                ' a surface type is given Asphalt.
                Dim runwaysWithNoType = (From c In Runways
                                         Where c.SurfaceType Is Nothing).Select(Function(w) w)
                For Each rwy In runwaysWithNoType
                    rwy.SurfaceType = SurfaceType.Asphalt
                Next
                Gates = basedb_entity.Gates
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a new list on every read, one entry per ILS across all runways.
    ''' </summary>
    Public ReadOnly Property ILSFreqencies As List(Of FreqDisplay)
        Get
            Dim freqs As New List(Of FreqDisplay)
            For Each rwy In Runways
                For Each ils In rwy.ILSs
                    ' Frequency.Value throws if an ILS has no frequency. The stacked name has the
                    ' frequency text appended directly after it.
                    Dim fd As New FreqDisplay With {
                        .Frequency = ils.Frequency.Value,
                        .FullNameStacked = ils.FullNameStacked & "" & ils.Frequency
                    }
                    fd.ShortName = ils.ShortName
                    fd.FullName = ils.FullName
                    freqs.Add(fd)
                Next
            Next
            Return freqs
        End Get
    End Property

End Class

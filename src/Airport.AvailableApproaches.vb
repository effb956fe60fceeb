' Filters an airport's final approaches by runway and approach-type name, and maps ApproachType
' values to those same names. A name from ApproachTypeName can be passed as the Type of
' AvailableFinalApproaches. Names without a matching branch, such as the LOC_BC and RNAV names,
' yield an empty list.
Imports P2A2021.extensions

Partial Public Class Airport

    ''' <summary>
    ''' Type is matched against the ATCInstructionsText names. GPS, VOR and NDB names compare the
    ''' runway with Runway_Name. ILS, LDA and LOC names compare it with ILS_RWY_Name.
    ''' </summary>
    Public ReadOnly Property AvailableFinalApproaches(ByVal Rwy As Runway, ByVal Type As String) As List(Of FINALApproach)

        Get
            ' Starting with an empty list means unmatched names return an empty list rather than
            ' Nothing.
            Dim Res As New List(Of FINALApproach)

            Select Case Type

                Case A.ATCInstructionsText.GPSnameA

                    ' For example, a GPS request for a runway named 27 keeps only entries whose
                    ' Runway_Name is 27, cast to FINALApproach.
                    Res = FINALApproaches.Where(Function(RPW) RPW.Runway_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                Case A.ATCInstructionsText.ILSnameA

                    Res = FINALApproaches.Where(Function(RPW) RPW.ILS_RWY_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                Case A.ATCInstructionsText.LDAnameA

                    Res = FINALApproaches.Where(Function(RPW) RPW.ILS_RWY_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                Case A.ATCInstructionsText.LOCnameA

                    Res = FINALApproaches.Where(Function(RPW) RPW.ILS_RWY_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                ' VOR and NDB names share one filter, so both return the same runway's approaches.
                Case A.ATCInstructionsText.VORnameA, A.ATCInstructionsText.NDBnameA

                    Res = FINALApproaches.Where(Function(r) r.Runway_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                Case Else


            End Select

            Return Res

        End Get

    End Property


    ''' <summary>
    ''' Several enum values share one name: IGS and GPS both map to the GPS name, and LocalizerOnly
    ''' and SDF to the LOC name. Unlisted values give an empty string.
    ''' </summary>
    Public ReadOnly Property ApproachTypeName(ByVal Type As ApproachType) As String

        Get
            Select Case Type
                Case ApproachType.ILS
                    ApproachTypeName = A.ATCInstructionsText.ILSnameA
                Case ApproachType.IGS
                    ApproachTypeName = A.ATCInstructionsText.GPSnameA
                Case ApproachType.LDA
                    ApproachTypeName = A.ATCInstructionsText.LDAnameA
                Case ApproachType.LocalizerOnly, ApproachType.SDF
                    ApproachTypeName = A.ATCInstructionsText.LOCnameA
                Case ApproachType.Localizer_Backcourse
                    ApproachTypeName = A.ATCInstructionsText.LOC_BCnameA
                Case ApproachType.VOR, ApproachType.VOR_DME
                    ApproachTypeName = A.ATCInstructionsText.VORnameA
                Case ApproachType.NDB, ApproachType.NDB_DME
                    ApproachTypeName = A.ATCInstructionsText.NDBnameA
                Case ApproachType.RNAV
                    ApproachTypeName = A.ATCInstructionsText.RNAVnameA
                Case ApproachType.GPS
                    ApproachTypeName = A.ATCInstructionsText.GPSnameA
                Case Else
                    ApproachTypeName = ""

            End Select

        End Get

    End Property

End Class

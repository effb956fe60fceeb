' Reacts to transponder changes once ATC has issued a code, and builds a spoken reply that
' confirms the assigned squawk.
Partial Public Class Controller

    '======================================================================
    ' V
    '======================================================================

    Private ReadOnly Property IsSquawkModeActive As Boolean
        Get
            ' The squawk mode counts as active when it matches one of the fixed strings in this
            ' array.
            Return (New String() {"", ""}).Contains(gAcft.SquawkMode)
        End Get
    End Property

    Public Sub rOnTransponderSettingChanged()

        If gATCFlt.State.ConditionFlags.Contains("GotTransponderCode") Then

            Dim cs As String = Me.ATC.PreferredSpokenUserCallSign
            Dim rb As String = ""

            ' If Squawk set to sim value when we are being handed over to ATC frequency then remove need to report
            If gAcft.SquawkCode = gATCFlt.SquawkCode Then
                ' The VFR code is excluded, so only an assigned discrete code counts as a correct
                ' squawk.
                If gAcft.SquawkCode <> gVFRSquawkCode AndAlso IsSquawkModeActive Then
                    If Not gAcft.OnGround Then

                        cs &= ", squawk normal"

                        ' Clearing the flag makes the check above fail, so later transponder
                        ' changes skip this reply.
                        Dim x As Boolean = gATCFlt.State.ConditionFlags.Remove("GotTransponderCode")
                    End If
                End If
            End If

            ' Speech is produced only when CallSignIsValid returns false for the built text.
            If Not gATCFlt.CallSignIsValid(cs) Then
                Speak(gATCFlt.CallSign, cs, rb)
            End If

        End If

    End Sub

End Class

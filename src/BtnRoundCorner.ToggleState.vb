''' <summary>
''' The indicator lights a BtnRoundCorner can show as its image (the Indicator_* bitmaps).
''' </summary>
Public Enum enumIndicatorToggleState
    Indicator_Gray
    Indicator_Green
    Indicator_Red
End Enum

Partial Public Class BtnRoundCorner

    Private _ToggleState As enumIndicatorToggleState = enumIndicatorToggleState.Indicator_Gray

    ''' <summary>
    ''' Which indicator light the button shows; setting it replaces Image with that light and
    ''' repaints, as frmAutoPilot's AssignValueToImage does.
    ''' </summary>
    Public Property ToggleState As enumIndicatorToggleState
        Get
            Return _ToggleState
        End Get
        Set(value As enumIndicatorToggleState)
            _ToggleState = value
            Select Case value
                Case enumIndicatorToggleState.Indicator_Green
                    Image = My.Resources.Indicator_Green
                Case enumIndicatorToggleState.Indicator_Red
                    Image = My.Resources.Indicator_Red
                Case Else
                    Image = My.Resources.Indicator_Gray
            End Select
            Invalidate()
        End Set
    End Property

End Class

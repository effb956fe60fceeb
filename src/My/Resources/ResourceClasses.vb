' The smaller resource classes the code reads besides My.Resources (My.Resources.Defines.X,
' My.Resources.gInstr2.X, My.Resources.ImageResources.X, My.Resources.Pics_32x.X,
' My.Resources.Resources2.X). They are classes, not modules, so that their members are not
' promoted into My.Resources next to the Resources module's own members of the same names.
' The images are those of the Resources module.

Namespace My.Resources

    ''' <summary>
    ''' Input types of dlgNumPad.InputType (each value is the name without its CS_DLG_INPUT_ prefix).
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend NotInheritable Class Defines
        ''' <summary>
        ''' The private constructor, together with NotInheritable, leaves the class as a holder of
        ''' shared members only: nothing can create an instance of it or derive from it, and callers
        ''' read each value as Defines.X.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Each input type is a read-only property that returns a fixed literal. The value can be
        ''' read at run time, but it can't be used where VB needs a constant expression, such as a
        ''' Const initializer or an attribute argument.
        ''' </summary>
        Friend Shared ReadOnly Property CS_DLG_INPUT_FREQ_FULL() As String
            Get
                Return "FREQ_FULL"
            End Get
        End Property

        ''' <summary>
        ''' FREQ_FULL and FREQ_HZ share a prefix, as do NAV_FULL and NAV_SHORT. A test that checks
        ''' only the start of the text can't tell the members of a pair apart, so comparisons need
        ''' the whole value.
        ''' </summary>
        Friend Shared ReadOnly Property CS_DLG_INPUT_FREQ_HZ() As String
            Get
                Return "FREQ_HZ"
            End Get
        End Property

        Friend Shared ReadOnly Property CS_DLG_INPUT_NAV_FULL() As String
            Get
                Return "NAV_FULL"
            End Get
        End Property

        Friend Shared ReadOnly Property CS_DLG_INPUT_NAV_SHORT() As String
            Get
                Return "NAV_SHORT"
            End Get
        End Property

        Friend Shared ReadOnly Property CS_DLG_INPUT_RA() As String
            Get
                Return "RA"
            End Get
        End Property

        Friend Shared ReadOnly Property CS_DLG_INPUT_SQWK() As String
            Get
                Return "SQWK"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Standard instruction wordings.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend NotInheritable Class gInstr2
        ''' <summary>
        ''' Same shared-only pattern as Defines: the private constructor keeps gInstr2 from being
        ''' instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Start of the cleared-for-approach trigger text when none is given.
        ''' </summary>
        Friend Shared ReadOnly Property ClearedForApproach() As String
            Get
                ' The trailing space is part of the text, so whatever follows can be joined on
                ' without a separator. For example, appending "runway 28" gives "cleared for the
                ' approach runway 28"; trimming the space would run the words together.
                Return "cleared for the approach "
            End Get
        End Property
    End Class

    ''' <summary>
    ''' No image is stored here: each getter returns the Resources module's property of the same
    ''' name. Replacing an image in the resource file therefore changes it here, in Pics_32x and in
    ''' Resources2 alike.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend NotInheritable Class ImageResources
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Checkmark16 and btnUndo are also exposed by Resources2, and accept by Pics_32x and
        ''' Resources2. All of them read the same Resources entry, so changing one name here doesn't
        ''' affect the others.
        ''' </summary>
        Friend Shared ReadOnly Property Checkmark16() As System.Drawing.Bitmap
            Get
                Return Resources.Checkmark16
            End Get
        End Property

        Friend Shared ReadOnly Property Indicator_Gray() As System.Drawing.Bitmap
            Get
                Return Resources.Indicator_Gray
            End Get
        End Property

        Friend Shared ReadOnly Property Indicator_Green() As System.Drawing.Bitmap
            Get
                Return Resources.Indicator_Green
            End Get
        End Property

        Friend Shared ReadOnly Property LeftArrow16TransLtBlue() As System.Drawing.Bitmap
            Get
                Return Resources.LeftArrow16TransLtBlue
            End Get
        End Property

        Friend Shared ReadOnly Property RightArrow16TransLtBlue() As System.Drawing.Bitmap
            Get
                Return Resources.RightArrow16TransLtBlue
            End Get
        End Property

        Friend Shared ReadOnly Property SwapArrow16_LtBlue() As System.Drawing.Bitmap
            Get
                Return Resources.SwapArrow16_LtBlue
            End Get
        End Property

        Friend Shared ReadOnly Property btnUndo() As System.Drawing.Bitmap
            Get
                Return Resources.btnUndo
            End Get
        End Property

        Friend Shared ReadOnly Property magnifier() As System.Drawing.Bitmap
            Get
                Return Resources.magnifier
            End Get
        End Property

        Friend Shared ReadOnly Property sound_add() As System.Drawing.Bitmap
            Get
                Return Resources.sound_add
            End Get
        End Property

        Friend Shared ReadOnly Property sound_delete() As System.Drawing.Bitmap
            Get
                Return Resources.sound_delete
            End Get
        End Property

        Friend Shared ReadOnly Property sound_mute() As System.Drawing.Bitmap
            Get
                Return Resources.sound_mute
            End Get
        End Property
    End Class

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend NotInheritable Class Pics_32x
        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property accept() As System.Drawing.Bitmap
            Get
                Return Resources.accept
            End Get
        End Property

        Friend Shared ReadOnly Property arrow_left() As System.Drawing.Bitmap
            Get
                Return Resources.arrow_left
            End Get
        End Property

        Friend Shared ReadOnly Property arrow_redo() As System.Drawing.Bitmap
            Get
                Return Resources.arrow_redo
            End Get
        End Property

        Friend Shared ReadOnly Property cancel() As System.Drawing.Bitmap
            Get
                Return Resources.cancel
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Resources2 repeats three images already available through the classes above and adds
    ''' XDeleteTrans16. Removing an entry here breaks only the callers that write Resources2.X.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend NotInheritable Class Resources2
        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property Checkmark16() As System.Drawing.Bitmap
            Get
                Return Resources.Checkmark16
            End Get
        End Property

        ''' <summary>
        ''' XDeleteTrans16 is the one image in this file that no other class forwards.
        ''' </summary>
        Friend Shared ReadOnly Property XDeleteTrans16() As System.Drawing.Bitmap
            Get
                Return Resources.XDeleteTrans16
            End Get
        End Property

        Friend Shared ReadOnly Property accept() As System.Drawing.Bitmap
            Get
                Return Resources.accept
            End Get
        End Property

        Friend Shared ReadOnly Property btnUndo() As System.Drawing.Bitmap
            Get
                Return Resources.btnUndo
            End Get
        End Property
    End Class
End Namespace

Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

''' <summary>
''' A RichTextBox that prints its own content page by page: Print(charFrom, charTo, e) renders the
''' characters from charFrom into the page's margin bounds and returns the index of the first
''' character that did not fit (charTo or more when all did), so a PrintPage handler can ask for
''' more pages while that index is below TextLength. On Windows the rich text is rendered with
''' its fonts and colours (EM_FORMATRANGE); elsewhere the plain text is laid out in the control's
''' font.
''' </summary>
Public Class RTBPrintControl
    Inherits RichTextBox

    <StructLayout(LayoutKind.Sequential)>
    Private Structure STRUCT_RECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure STRUCT_CHARRANGE
        Public cpMin As Integer
        Public cpMax As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure STRUCT_FORMATRANGE
        Public hdc As IntPtr
        Public hdcTarget As IntPtr
        Public rc As STRUCT_RECT
        Public rcPage As STRUCT_RECT
        Public chrg As STRUCT_CHARRANGE
    End Structure

    Private Const WM_USER As Integer = &H400
    Private Const EM_FORMATRANGE As Integer = WM_USER + 57

    <DllImport("user32.dll")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Prints the characters charFrom..charTo that fit on the page of e and returns the index of
    ''' the next character to print.
    ''' </summary>
    Public Function Print(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As PrintPageEventArgs) As Integer
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Return PrintRich(charFrom, charTo, e)
        End If
        Return PrintPlain(charFrom, charTo, e)
    End Function

    Private Function PrintRich(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As PrintPageEventArgs) As Integer
        ' Hundredths of an inch to twips (1/1440 inch).
        Const anInch As Double = 14.4
        Dim rectToPrint As STRUCT_RECT
        rectToPrint.top = CInt(e.MarginBounds.Top * anInch)
        rectToPrint.bottom = CInt(e.MarginBounds.Bottom * anInch)
        rectToPrint.left = CInt(e.MarginBounds.Left * anInch)
        rectToPrint.right = CInt(e.MarginBounds.Right * anInch)
        Dim rectPage As STRUCT_RECT
        rectPage.top = CInt(e.PageBounds.Top * anInch)
        rectPage.bottom = CInt(e.PageBounds.Bottom * anInch)
        rectPage.left = CInt(e.PageBounds.Left * anInch)
        rectPage.right = CInt(e.PageBounds.Right * anInch)

        Dim hdc As IntPtr = e.Graphics.GetHdc()
        Dim fmtRange As STRUCT_FORMATRANGE
        fmtRange.chrg.cpMax = charTo
        fmtRange.chrg.cpMin = charFrom
        fmtRange.hdc = hdc
        fmtRange.hdcTarget = hdc
        fmtRange.rc = rectToPrint
        fmtRange.rcPage = rectPage

        Dim lParam As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(fmtRange))
        Dim res As IntPtr
        Try
            Marshal.StructureToPtr(fmtRange, lParam, False)
            res = SendMessage(Handle, EM_FORMATRANGE, New IntPtr(1), lParam)
        Finally
            Marshal.FreeCoTaskMem(lParam)
            e.Graphics.ReleaseHdc(hdc)
            ' Frees the cached formatting information.
            SendMessage(Handle, EM_FORMATRANGE, IntPtr.Zero, IntPtr.Zero)
        End Try
        Return res.ToInt32()
    End Function

    Private Function PrintPlain(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As PrintPageEventArgs) As Integer
        Dim txt As String = Me.Text
        If charTo > txt.Length Then charTo = txt.Length
        If charFrom >= charTo Then Return charTo
        Dim part As String = txt.Substring(charFrom, charTo - charFrom)
        Dim bounds As RectangleF = e.MarginBounds
        Dim fmt As New StringFormat(StringFormatFlags.LineLimit)
        Dim charsFitted As Integer
        Dim linesFilled As Integer
        e.Graphics.MeasureString(part, Me.Font, bounds.Size, fmt, charsFitted, linesFilled)
        e.Graphics.DrawString(part.Substring(0, charsFitted), Me.Font, Brushes.Black, bounds, fmt)
        ' At least one character per page, so printing always ends.
        Return charFrom + Math.Max(1, charsFitted)
    End Function
End Class

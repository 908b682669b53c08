' Prints RTF by loading it into an off-screen RichTextBox and sending it EM_FORMATRANGE, which
' lays out and draws as much text as fits in each page's margin rectangle onto the printer's
' device context. OnBeginPrint resets the position. Each OnPrintPage call then prints from
' _PrintPos, stores the returned index of the first character not printed, and asks for another
' page until that index reaches the text length. The page count is found by running a whole print
' through a PreviewPrintController. It is cached until RtfText or the parser's text changes.
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace Printing
Public Class RichTextPrintDocument
    Inherits PrintDocument

#Region " importing external stuff for better printing: "
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure CHARRANGE
        Public cpMin As Integer        '  First character of range (0 for start of doc)
        Public cpMax As Integer        '  Last character of range (-1 for end of doc)
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure FORMATRANGE
        Public hdc As IntPtr        '  Actual DC to draw on
        Public hdcTarget As IntPtr  '  Target DC for determining text formatting
        Public rc As RECT        '  Region of the DC to draw to (in twips)
        Public rcPage As RECT      '  Region of the whole DC (page size) (in twips)
        Public chrg As CHARRANGE     '  Range of text to draw (see earlier declaration)
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Private Const WM_USER As Integer = &H400
    Private Const EM_FORMATRANGE As Integer = (WM_USER + 57)

    Private Declare Function SendMessage Lib "USER32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr

#End Region

#Region " constants "
    ''' <summary>
    ''' PrintPageEventArgs bounds are in hundredths of an inch, and FORMATRANGE wants twips, so a
    ''' one-inch margin of 100 becomes 1440.
    ''' </summary>
    Private Const anInch As Double = 14.4
    ' 1440 twips per inch / 100 = 14.4 twips in a 100th of an inch
#End Region

    Private _RichTextParser As RichTextBox
    ''' <summary>
    ''' The getter rebuilds the box from _RtfText when there is none, or when it is accessed from a
    ''' thread other than the one owning its handle. Because AppendRTF and ReplaceText copy every
    ''' edit back into _RtfText, a rebuilt box keeps the content. The setter moves the TextChanged
    ''' handler, so only the current box can clear the cached count.
    ''' </summary>
    Private Property RichTextParser() As RichTextBox
        Get
            If _RichTextParser Is Nothing OrElse _RichTextParser.InvokeRequired Then
                Me.RichTextParser = New RichTextBox With {.Rtf = Me._RtfText}
            End If
            Return _RichTextParser
        End Get
        Set(ByVal value As RichTextBox)
            If Not (_RichTextParser Is Nothing) Then RemoveHandler _RichTextParser.TextChanged, AddressOf OnRTB_TextChanged
            _RichTextParser = value
            If Not (_RichTextParser Is Nothing) Then AddHandler _RichTextParser.TextChanged, AddressOf OnRTB_TextChanged
        End Set
    End Property

#Region " private vars "
    Private _RtfText As String
    Private _PrintPos As Integer = 0
    Private _PageCount As Integer = -1
    Private _CurrentPage As Integer = 0
#End Region

    Public Property RtfText() As String
        Get
            Return _RtfText
        End Get
        Set(ByVal value As String)
            _RtfText = value
            ' Dropping the parser makes the next access build a fresh box from the new RTF.
            Me.RichTextParser = Nothing
            _PageCount = -1
        End Set
    End Property

    Public ReadOnly Property PrintPos() As Integer
        Get
            Return _PrintPos
        End Get
    End Property

    Public ReadOnly Property PageCount() As Integer
        Get
            Return Me.GetPageCount

        End Get
    End Property
    Public ReadOnly Property CurrentPage() As Integer
        Get
            Return _CurrentPage
        End Get
    End Property

    ''' <summary>
    ''' Returns the index of the first character that did not fit in the margin rectangle. This is
    ''' the charFrom of the next page. When render is False, wParam 0 makes the control only
    ''' measure.
    ''' </summary>
    Private Function FormatPage(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As PrintPageEventArgs, ByVal render As Boolean) As Integer
        ' use FormatRange to send the chars for display to the printer ...
        Dim formatRange As New FORMATRANGE
        Dim hdc As IntPtr, lParam As IntPtr, wParam As IntPtr, res As IntPtr
        Dim rcPage, rc As RECT

        ' Calculate the area to render and print
        rc.Top = CInt(e.MarginBounds.Top * anInch)
        rc.Bottom = CInt(e.MarginBounds.Bottom * anInch)
        rc.Left = CInt(e.MarginBounds.Left * anInch)
        rc.Right = CInt(e.MarginBounds.Right * anInch)

        ' the page size
        rcPage.Top = CInt(e.PageBounds.Top * anInch)
        rcPage.Bottom = CInt(e.PageBounds.Bottom * anInch)
        rcPage.Left = CInt(e.PageBounds.Left * anInch)
        rcPage.Right = CInt(e.PageBounds.Right * anInch)

        ' The HDC must be released before e.Graphics is used again. That is why ReleaseHdc follows
        ' the message directly.
        hdc = e.Graphics.GetHdc()

        formatRange.chrg.cpMax = charTo             ' Indicate character from to character to 
        formatRange.chrg.cpMin = charFrom
        formatRange.hdc = hdc                               'Use the same DC for measuring and rendering
        formatRange.hdcTarget = hdc                         'Point at printer hDC
        formatRange.rc = rc                                 'Indicate the area on page to print
        formatRange.rcPage = rcPage                         'Indicate size of page

        res = IntPtr.Zero
        wParam = IntPtr.Zero

        If render Then
            wParam = New IntPtr(1)
        Else
            wParam = New IntPtr(0)
        End If
        ' Get the pointer to the FORMATRANGE structure in memory.
        lParam = IntPtr.Zero
        ' The struct is copied into unmanaged memory for the message. The memory is freed as soon
        ' as SendMessage returns, because the control reads it synchronously.
        lParam = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(System.Runtime.InteropServices.Marshal.SizeOf(formatRange))
        System.Runtime.InteropServices.Marshal.StructureToPtr(formatRange, lParam, False)

        res = SendMessage(Me.RichTextParser.Handle, EM_FORMATRANGE, wParam, lParam)

        Runtime.InteropServices.Marshal.FreeCoTaskMem(lParam)

        e.Graphics.ReleaseHdc(hdc)

        Return res.ToInt32()

    End Function

    ''' <summary>
    ''' Resets both counters before every print run, including the hidden run in GetPageCount, so
    ''' each run starts at character 0 on page 1.
    ''' </summary>
    Protected Overrides Sub OnBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
        _PrintPos = 0
        _CurrentPage = 0
        MyBase.OnBeginPrint(e)
    End Sub

    Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
        _CurrentPage += 1
        MyBase.OnPrintPage(e)
        ' Example: with 5000 characters and 2300 fitting on the first page, _PrintPos becomes 2300
        ' and HasMorePages is True. The next page starts at 2300.
        _PrintPos = Me.FormatPage(_PrintPos, RichTextParser.TextLength, e, True)

        If _PrintPos < RichTextParser.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    ''' <summary>
    ''' A zero-length selection at the end makes SelectedRtf append rather than replace. The
    ''' resulting text change raises TextChanged, which clears the cached page count.
    ''' </summary>
    Public Sub AppendRTF(ByVal RTFtoAppend As String)
        RichTextParser.Select(RichTextParser.TextLength, 0)
        RichTextParser.SelectedRtf = RTFtoAppend
        Me._RtfText = RichTextParser.Rtf
    End Sub

    Public Sub ReplaceText(ByVal oldText As String, ByVal newText As String)
        Dim pos As Integer

        ' Each pass searches again from the start of the updated text. Replacing through the
        ' selection keeps that selection's formatting.
        pos = RichTextParser.Text.IndexOf(oldText)
        While pos >= 0
            RichTextParser.Select(pos, oldText.Length)
            RichTextParser.SelectedText = newText
            _RtfText = RichTextParser.Rtf
            pos = RichTextParser.Text.IndexOf(oldText)
        End While
    End Sub

    ''' <summary>
    ''' PreviewPrintController makes Print render pages to images, so their number is the page
    ''' count. The Finally block restores the previous controller even if printing throws. A failure
    ''' leaves -1. Because Print runs OnPrintPage, CurrentPage afterwards equals the page count.
    ''' </summary>
    Public Function GetPageCount() As Integer
        If _PageCount >= 0 Then Return _PageCount
        Dim oldController As PrintController = Me.PrintController
        Try
            Dim previewController As New PreviewPrintController
            Me.PrintController = previewController

            Me.Print()

            _PageCount = previewController.GetPreviewPageInfo().Length
        Catch
            _PageCount = -1

        Finally
            Me.PrintController = oldController
        End Try
        Return _PageCount
    End Function

    Private Sub OnRTB_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        _PageCount = -1
    End Sub
End Class
End Namespace

Imports System.Drawing.Printing

Namespace Printing
''' <summary>
''' The page view of AdvancedPrintPreviewControl: renders the pages of a PrintDocument and shows
''' them from StartPage (zero-based) at the chosen zoom. Rendering can be cancelled while it runs.
''' </summary>
Public Class AdvancedPrintPreview
    Inherits UserControl

    Public Enum EnumZoomMode
        ActualSize
        FullPage
        PageWidth
        TwoPages
        Custom
    End Enum

    Public Event StartPageChanged As EventHandler
    Public Event PageCountChanged As EventHandler

    Private _doc As PrintDocument
    Private ReadOnly _pages As New List(Of Image)
    Private _startPage As Integer
    Private _zoomMode As EnumZoomMode = EnumZoomMode.FullPage
    Private _zoom As Double = 1.0
    Private _rendering As Boolean
    Private _cancel As Boolean

    Public Sub New()
        MyBase.New()
        DoubleBuffered = True
        BackColor = SystemColors.AppWorkspace
    End Sub

    Public Property Document() As PrintDocument
        Get
            Return _doc
        End Get
        Set(ByVal value As PrintDocument)
            _doc = value
            RefreshPreview()
        End Set
    End Property

    Public ReadOnly Property IsRendering() As Boolean
        Get
            Return _rendering
        End Get
    End Property

    Public ReadOnly Property PageCount() As Integer
        Get
            Return _pages.Count
        End Get
    End Property

    Public Property StartPage() As Integer
        Get
            Return _startPage
        End Get
        Set(ByVal value As Integer)
            value = Math.Max(0, Math.Min(value, PageCount - 1))
            If value <> _startPage Then
                _startPage = value
                Invalidate()
                RaiseEvent StartPageChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Public Property ZoomMode() As EnumZoomMode
        Get
            Return _zoomMode
        End Get
        Set(ByVal value As EnumZoomMode)
            _zoomMode = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The zoom in use (1.0 is actual size). Setting it switches to the Custom mode.
    ''' </summary>
    Public Property Zoom() As Double
        Get
            Dim page As Size = PageSize()
            Dim area As Size = ClientSize - New Size(20, 20)
            If page.Width <= 0 OrElse page.Height <= 0 Then Return _zoom
            Select Case _zoomMode
                Case EnumZoomMode.ActualSize
                    Return 1.0
                Case EnumZoomMode.FullPage
                    Return Math.Max(0.01, Math.Min(area.Width / page.Width, area.Height / page.Height))
                Case EnumZoomMode.PageWidth
                    Return Math.Max(0.01, area.Width / page.Width)
                Case EnumZoomMode.TwoPages
                    Return Math.Max(0.01, Math.Min(area.Width / (2 * page.Width + 10), area.Height / page.Height))
                Case Else
                    Return _zoom
            End Select
        End Get
        Set(ByVal value As Double)
            _zoom = value
            ZoomMode = EnumZoomMode.Custom
        End Set
    End Property

    ''' <summary>
    ''' Renders the document's pages anew; the page count follows each rendered page.
    ''' </summary>
    Public Sub RefreshPreview()
        _pages.Clear()
        _startPage = 0
        If _doc IsNot Nothing AndAlso Not _rendering Then
            Dim original As PrintController = _doc.PrintController
            Dim controller As New PreviewPrintController
            _rendering = True
            _cancel = False
            AddHandler _doc.PrintPage, AddressOf doc_PrintPage
            Try
                _doc.PrintController = controller
                _doc.Print()
                For Each info As PreviewPageInfo In controller.GetPreviewPageInfo()
                    _pages.Add(info.Image)
                Next
            Finally
                RemoveHandler _doc.PrintPage, AddressOf doc_PrintPage
                _doc.PrintController = original
                _rendering = False
            End Try
        End If
        Invalidate()
        RaiseEvent PageCountChanged(Me, EventArgs.Empty)
        RaiseEvent StartPageChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Stops the rendering after the page being drawn.
    ''' </summary>
    Public Sub Cancel()
        _cancel = True
    End Sub

    Public Sub Print()
        If _doc IsNot Nothing Then _doc.Print()
    End Sub

    Private Sub doc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Lets the toolbar's Cancel button be pressed between pages.
        Application.DoEvents()
        If _cancel Then
            e.Cancel = True
            e.HasMorePages = False
        End If
    End Sub

    Private Function PageSize() As Size
        If _pages.Count = 0 Then Return Size.Empty
        ' Rendered pages measure in hundredths of an inch; the screen shows 96 pixels per inch.
        Return New Size(CInt(_pages(0).Width * 0.96), CInt(_pages(0).Height * 0.96))
    End Function

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If _pages.Count = 0 Then Exit Sub
        Dim z As Double = Zoom
        Dim page As Size = PageSize()
        Dim w As Integer = CInt(page.Width * z), h As Integer = CInt(page.Height * z)
        Dim count As Integer = If(_zoomMode = EnumZoomMode.TwoPages, 2, 1)
        Dim x As Integer = Math.Max(10, (ClientSize.Width - count * w - (count - 1) * 10) \ 2)
        For i As Integer = _startPage To Math.Min(_startPage + count, _pages.Count) - 1
            Dim r As New Rectangle(x, 10, w, h)
            e.Graphics.FillRectangle(Brushes.White, r)
            e.Graphics.DrawImage(_pages(i), r)
            e.Graphics.DrawRectangle(Pens.Black, r)
            x += w + 10
        Next
    End Sub

End Class
End Namespace

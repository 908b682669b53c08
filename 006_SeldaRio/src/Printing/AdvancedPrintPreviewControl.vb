' A user control that pairs a print preview with a toolstrip for printing, page setup, zoom and
' page navigation. The Document setter moves the BeginPrint and EndPrint handlers from the old
' document to the new one and passes the document on to the preview. Toolstrip clicks only set
' ZoomMode, Zoom or StartPage on the preview. The preview's StartPageChanged and PageCountChanged
' events then write the page box and the count label, marshalling to the UI thread first. Between
' BeginPrint and EndPrint the print and page setup buttons stay disabled.
Namespace Printing
Public Class AdvancedPrintPreviewControl

    Public Property Document() As Drawing.Printing.PrintDocument
        Get
            Return _doc
        End Get
        Set(ByVal value As Drawing.Printing.PrintDocument)
            ' Unhooking before replacing means a previously assigned document no longer toggles
            ' this control's buttons when it prints.
            If _doc IsNot Nothing Then
                RemoveHandler _doc.BeginPrint, AddressOf doc_BeginPrint
                RemoveHandler _doc.EndPrint, AddressOf doc_EndPrint
            End If
            _doc = value
            If _doc IsNot Nothing Then
                AddHandler _doc.BeginPrint, AddressOf doc_BeginPrint
                AddHandler _doc.EndPrint, AddressOf doc_EndPrint
            End If
            ' With no document, the whole toolstrip is disabled, so its handlers cannot act on a
            ' null document.
            ToolstripMain.Enabled = _doc IsNot Nothing
            preview.Document = Me.Document
        End Set
    End Property
    Private _doc As Drawing.Printing.PrintDocument
    Public ReadOnly Property isRendering() As Boolean
        Get
            Return preview.IsRendering
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Page bounds are 1-based and taken from the preview's current PageCount, so the dialog offers
    ''' only the pages the preview has counted when it opens.
    ''' </summary>
    Public Sub Print()
        Dim dia As New PrintDialog
        Try
            dia.AllowSomePages = True
            dia.AllowSelection = True
            dia.UseEXDialog = True
            dia.Document = Me.Document
            With dia.PrinterSettings
                .MinimumPage = 1
                .FromPage = 1
                .MaximumPage = preview.PageCount
                .ToPage = preview.PageCount
            End With
            ' Because the dialog shares the document, the user's choices land in that document's
            ' PrinterSettings before preview.Print is called.
            If dia.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then preview.Print()
        Finally
            If dia IsNot Nothing Then dia.Dispose()
        End Try

    End Sub

    Public Sub PageSetup()
        Dim dia As New PageSetupDialog
        Try
            dia.Document = Me.Document
            ' Re-rendering on OK shows the edited page settings, since the dialog wrote them into
            ' the same document.
            If dia.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then preview.RefreshPreview()
        Finally
            If dia IsNot Nothing Then dia.Dispose()
        End Try
    End Sub

    Private Sub AdvancedPrintPreviewDialog_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Any rendering still running is cancelled when the control is disposed.
        If preview.IsRendering Then preview.Cancel()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        Print()
    End Sub

    Private Sub btnPageSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPageSetup.Click
        PageSetup()
    End Sub

    Private Sub btnZoom_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnZoom.ButtonClick
        ' The split button's main part toggles between ActualSize and FullPage, and any other
        ' mode, such as PageWidth, switches to ActualSize.
        preview.ZoomMode = If(preview.ZoomMode = AdvancedPrintPreview.EnumZoomMode.ActualSize, AdvancedPrintPreview.EnumZoomMode.FullPage, AdvancedPrintPreview.EnumZoomMode.ActualSize)
    End Sub

    ''' <summary>
    ''' The two chains are independent: a clicked item sets either a mode or a fixed factor, such as
    ''' item25 setting Zoom to 0.25.
    ''' </summary>
    Private Sub btnZoom_DropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles btnZoom.DropDownItemClicked
        ' Zoom
        If e.ClickedItem Is itemActualSize Then
            preview.ZoomMode = AdvancedPrintPreview.EnumZoomMode.ActualSize
        ElseIf e.ClickedItem Is itemFullPage Then
            preview.ZoomMode = AdvancedPrintPreview.EnumZoomMode.FullPage
        ElseIf e.ClickedItem Is itemPageWidth Then
            preview.ZoomMode = AdvancedPrintPreview.EnumZoomMode.PageWidth
        ElseIf e.ClickedItem Is itemTwoPages Then
            preview.ZoomMode = AdvancedPrintPreview.EnumZoomMode.TwoPages
        End If

        ' Percent
        If e.ClickedItem Is item10 Then
            preview.Zoom = 0.1
        ElseIf e.ClickedItem Is item100 Then
            preview.Zoom = 1.0
        ElseIf e.ClickedItem Is item150 Then
            preview.Zoom = 1.5
        ElseIf e.ClickedItem Is item200 Then
            preview.Zoom = 2.0
        ElseIf e.ClickedItem Is item25 Then
            preview.Zoom = 0.25
        ElseIf e.ClickedItem Is item50 Then
            preview.Zoom = 0.5
        ElseIf e.ClickedItem Is item500 Then
            preview.Zoom = 5.0
        ElseIf e.ClickedItem Is item75 Then
            preview.Zoom = 0.75
        End If
    End Sub

    Private Sub btnFirst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFirst.Click
        ' StartPage is 0-based while the text box shows 1-based numbers. Previous and Next step by
        ' one with no bounds check here.
        preview.StartPage = 0
    End Sub

    Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrev.Click
        preview.StartPage -= 1
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        preview.StartPage += 1
    End Sub

    Private Sub btnLast_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLast.Click
        ' The last index is PageCount - 1, so 12 pages give StartPage 11.
        preview.StartPage = preview.PageCount - 1
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        If preview.IsRendering Then preview.Cancel()

    End Sub

    Private Sub txtStartPage_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtStartPage.Enter
        txtStartPage.SelectAll()
    End Sub

    Private Sub txtStartPage_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtStartPage.Validating
        CommitPageNumber()
    End Sub

    Private Sub txtStartPage_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtStartPage.KeyPress
        Select Case e.KeyChar
            ' Enter commits at once and is marked handled, so the key goes no further.
            Case ChrW(13)
                CommitPageNumber()
                e.Handled = True
            Case Else
                ' Control characters, space and digits pass and everything else is dropped, which
                ' keeps Backspace working while letters are refused.
                If Not (e.KeyChar <= " "c OrElse Char.IsDigit(e.KeyChar)) Then e.Handled = True
        End Select
    End Sub

    Private Sub CommitPageNumber()
        Dim pageNum As Integer
        ' Unparsable text, such as empty or pasted non-digits, leaves StartPage unchanged. Typing
        ' "5" sets index 4, and StartPageChanged then writes "5" back.
        If Integer.TryParse(txtStartPage.Text, pageNum) Then
            preview.StartPage = pageNum - 1
        End If
    End Sub

    Private Sub preview_StartPageChanged(ByVal sender As Object, ByVal e As EventArgs) Handles preview.StartPageChanged
        If Me.InvokeRequired Then
            ' Invoke re-enters this same handler on the UI thread, where InvokeRequired is false,
            ' so the Else branch runs.
            Me.Invoke(New EventDelegate(AddressOf preview_StartPageChanged), sender, e)
        Else
            txtStartPage.Text = (preview.StartPage + 1).ToString
        End If
    End Sub

    Private Sub preview_PageCountChanged(ByVal sender As Object, ByVal e As EventArgs) Handles preview.PageCountChanged
        If Me.InvokeRequired Then
            Me.Invoke(New EventDelegate(AddressOf preview_PageCountChanged), sender, e)
        Else
            Me.Update()
            ' PageCountText is used as the format string, with the page count passed as its only
            ' argument.
            lblPageCount.Text = String.Format(PageCountText.ToString, preview.PageCount)
        End If
    End Sub

    Private Sub doc_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        If Me.InvokeRequired Then
            Me.Invoke(New PrintEventDelegate(AddressOf doc_BeginPrint), sender, e)
        Else
            ' These stay disabled for the duration of the print job, until doc_EndPrint re-enables
            ' them.
            btnPrint.Enabled = False
            btnPageSetup.Enabled = False
        End If
    End Sub


    Private Sub doc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        If Me.InvokeRequired Then
            Me.Invoke(New PrintEventDelegate(AddressOf doc_EndPrint), sender, e)
        Else
            ' Besides re-enabling the buttons, the end of a job hides btnCancel.
            btnCancel.Visible = False
            btnPrint.Enabled = True
            btnPageSetup.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' These delegates match the handler signatures so the handlers can pass themselves to Invoke.
    ''' </summary>
    Private Delegate Sub EventDelegate(ByVal sender As Object, ByVal e As EventArgs)
    Private Delegate Sub PrintEventDelegate(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

End Class
End Namespace

' A button that opens a menu of the available UI cultures, each shown by its native name and flag
' image, and switches the UI culture to the one picked. The menu is built on first click, and each
' item carries its CultureInfo in Tag. The click handler reads that Tag and passes it to
' UICultureChanger. After loading, the control listens for UICultureChanged and resets its own
' image from the culture that applies to its form.
Imports SeldaRio.Localization
Imports System.Windows.Forms

Namespace Forms
Public Class CultureSelectionButton

    Dim _LanguageContextmenu As ContextMenuStrip
    Private ReadOnly Property LanguageContextmenu() As ContextMenuStrip
        Get
            ' Built on first use and then kept, so the list of cultures is read once per control.
            If _LanguageContextmenu Is Nothing Then
                _LanguageContextmenu = New ContextMenuStrip
                For Each culture As Globalization.CultureInfo In CultureDetector.GetAvailableCultures
                    With _LanguageContextmenu.Items.Add(culture.NativeName, GetCultureImage(culture))
                        .Tag = culture
                    End With
                Next
                AddHandler _LanguageContextmenu.ItemClicked, AddressOf OnLanguageContextMenuItemClicked
            End If
            Return _LanguageContextmenu
        End Get
    End Property

    Dim _MenuAlignment As ToolStripDropDownDirection
    Public Property MenuAlignment() As ToolStripDropDownDirection
        Get
            Return _MenuAlignment
        End Get
        Set(ByVal value As ToolStripDropDownDirection)
            _MenuAlignment = value
        End Set
    End Property

    Private Sub ButtonChangeCulture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonChangeCulture.Click
        ' Opens the menu from the matching corner of the control: below-right from the
        ' bottom-right corner, above-left from the top-left, and so on. Any other value, such as
        ' Default, opens nothing.
        Select Case _MenuAlignment
            Case ToolStripDropDownDirection.BelowRight
                LanguageContextmenu.Show(Me, New Drawing.Point(Me.Width, Me.Height))
                Exit Select
            Case ToolStripDropDownDirection.BelowLeft
                LanguageContextmenu.Show(Me, New Drawing.Point(0, Me.Height), ToolStripDropDownDirection.BelowLeft)
                Exit Select
            Case ToolStripDropDownDirection.Left
                LanguageContextmenu.Show(Me, New Drawing.Point(0, 0), ToolStripDropDownDirection.Left)
                Exit Select
            Case ToolStripDropDownDirection.Right
                LanguageContextmenu.Show(Me, New Drawing.Point(Me.Width, 0), ToolStripDropDownDirection.Right)
                Exit Select
            Case ToolStripDropDownDirection.AboveRight
                LanguageContextmenu.Show(Me, New Drawing.Point(Me.Width, 0), ToolStripDropDownDirection.AboveRight)
                Exit Select
            Case ToolStripDropDownDirection.AboveLeft
                LanguageContextmenu.Show(Me, New Drawing.Point(0, 0), ToolStripDropDownDirection.AboveLeft)
                Exit Select
        End Select
    End Sub

    Private Sub CultureSelectionButton_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AddHandler UICultureChanger.UICultureChanged, AddressOf OnUICultureChanged
        RefreshImage()
    End Sub

    Private Sub OnUICultureChanged(ByVal sender As Object, ByVal e As UICultureChangedEventArgs)
        RefreshImage()
    End Sub

    Private Sub RefreshImage()
        Try
            ' FindForm returns Nothing when the control is not on a form. The resulting exception,
            ' like any other from the resource manager, falls to the catch, which uses
            ' Application.CurrentCulture instead.
            Dim rm As New InternalComponentResourceManager(Me.FindForm.GetType)
            ButtonChangeCulture.Image = GetCultureImage(rm.GetAplicableCulture)
        Catch ex As Exception
            ButtonChangeCulture.Image = GetCultureImage(Application.CurrentCulture)
        End Try
    End Sub

    Private Function GetCultureImage(ByVal culture As Globalization.CultureInfo) As Drawing.Image
        ' Keys are two-letter language names, so regional variants share one image: de-AT and
        ' de-DE both look up "de". Languages without an image get the "iv" entry, the name the
        ' invariant culture reports.
        If ImageListCultures.Images.ContainsKey(culture.TwoLetterISOLanguageName) Then
            Return ImageListCultures.Images(culture.TwoLetterISOLanguageName)
        Else
            Return ImageListCultures.Images("iv")
        End If
    End Function

    Private Sub OnLanguageContextMenuItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Try
            ' Items without a CultureInfo in Tag are ignored. A failure while changing the culture
            ' is shown in a message box rather than thrown.
            If e.ClickedItem.Tag Is Nothing Then
                Exit Sub
            End If
            If (Not TypeOf e.ClickedItem.Tag Is Globalization.CultureInfo) Then
                Exit Sub
            End If
            UICultureChanger.ChangeCulture(e.ClickedItem.Tag)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
End Namespace

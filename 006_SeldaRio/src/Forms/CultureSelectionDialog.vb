' Lists cultures by their native names and lets the user switch the application's UI language to
' one of them. The list is filled once, in the constructor; each item keeps its CultureInfo in Tag
' and uses the two-letter language code as its image key. Every Show or ShowDialog call first
' selects the items that match the current UI culture. The change button passes the selected
' item's language code to UICultureChanger, and any exception is shown in an ExceptionDialog.
Imports System.ComponentModel
Imports SeldaRio.Localization
Imports System.Globalization

Namespace Forms
Public Class CultureSelectionDialog
    Public Sub New()
        Me.New(SeldaRio.Localization.CultureDetector.GetAvailableCultures)
    End Sub

    Public Sub New(ByVal Cultures As List(Of System.Globalization.CultureInfo))
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        FillCultureList(Cultures)
    End Sub

    ''' <summary>
    ''' Init runs on each show, so the selection follows the UI culture at that moment rather than
    ''' at construction.
    ''' </summary>
    Public Overloads Sub Show()
        Init()
        MyBase.Show()
    End Sub


    Public Overloads Sub ShowDialog()
        Init()
        MyBase.ShowDialog()
    End Sub

    Private Sub Init()
        SelectSelectedCulture()
    End Sub

    Private Sub ButtonChangeCulture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonChangeCulture.Click
        Try
            If Me.ListViewCultures.SelectedItems.Count > 0 Then
                ' Tag is read late-bound and works because FillCultureList stores a CultureInfo in
                ' every Tag; only the first selected item counts.
                UICultureChanger.ChangeCulture(Me.ListViewCultures.SelectedItems(0).Tag.TwoLetterISOLanguageName)
            End If
        Catch ex As Exception
            Dim dia As New ExceptionDialog
            dia.ShowDialog(ex)
        End Try
    End Sub


    Private Sub SelectSelectedCulture()
        Dim ui As CultureInfo = My.Application.UICulture
        Me.ListViewCultures.SelectedItems.Clear()
        For Each item As ListViewItem In Me.ListViewCultures.Items
            ' Matching is by language code alone, so de-DE and de-AT are both selected when the UI
            ' culture is de-CH.
            If item.Tag.TwoLetterISOLanguageName = ui.TwoLetterISOLanguageName Then
                Me.ListViewCultures.SelectedIndices.Add(item.Index)
            End If
        Next
    End Sub

    Private Sub FillCultureList(ByVal Cultures As List(Of System.Globalization.CultureInfo))
        Me.ListViewCultures.Items.Clear()
        For Each ci As CultureInfo In Cultures
            Dim item As ListViewItem = Me.ListViewCultures.Items.Add(ci.NativeName)
            item.Tag = ci
            item.ImageKey = ci.TwoLetterISOLanguageName
        Next
    End Sub

End Class




End Namespace

' Shows one log entry in a window. Show and ShowDialog both call Init first, so the form is filled
' before it appears. Init copies the entry's message and type, shows the icon for that type, and
' rebuilds the details list from the entry's named subitems. A Tag row keeps the tagged object
' itself, so double-clicking that row opens it in a property grid.
Imports SeldaRio.Commons

Namespace Forms
Public Class MessageLogViewDetailDialog

    Private _Event As MessageLogViewEvent

    Public Sub Show(ByVal logEvent As MessageLogViewEvent)
        Init(logEvent)
        MyBase.Show()
    End Sub

    Public Shadows Sub ShowDialog(ByVal logEvent As MessageLogViewEvent)
        Init(logEvent)
        MyBase.ShowDialog()
    End Sub

    Private Sub Init(ByVal logEvent As MessageLogViewEvent)
        _Event = logEvent

        Me.TextBoxMessage.Text = logEvent.Message
        Me.LabelEventType.Text = logEvent.EventType.ToString()

        ' Information, Info and SimpleUserInfo all share the value 2, so any of them shows the
        ' Info icon.
        Me.PictureBoxDebug.Visible = logEvent.EventType = MessageLogViewEvent.EnumEventType.Debug
        Me.PictureBoxError.Visible = logEvent.EventType = MessageLogViewEvent.EnumEventType.Error
        Me.PictureBoxInfo.Visible = logEvent.EventType = MessageLogViewEvent.EnumEventType.Info
        Me.PictureBoxSuccess.Visible = logEvent.EventType = MessageLogViewEvent.EnumEventType.Success
        Me.PictureBoxWarning.Visible = logEvent.EventType = MessageLogViewEvent.EnumEventType.Warning

        ' Clearing first stops rows from piling up when the same dialog is shown for another
        ' entry.
        Me.ListViewDetails.Items.Clear()

        Dim subItem As ListViewItem.ListViewSubItem
        For Each subItem In logEvent.SubItems
            ' Empty subitems are skipped, so an entry with an empty message gets no Message row.
            If subItem.Text <> "" Then
                Me.ListViewDetails.Items.Add(subItem.Name).SubItems.Add(subItem.Text)
            End If
        Next

        If Not (logEvent.Tag Is Nothing) Then
            Dim item = Me.ListViewDetails.Items.Add("Tag")
            item.SubItems.Add(logEvent.Tag.ToString)
            item.Tag = logEvent.Tag
        End If
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub

    Private Sub ListViewDetails_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewDetails.DoubleClick
        If ListViewDetails.SelectedItems.Count > 0 Then
            Dim item As ListViewItem = ListViewDetails.SelectedItems(0)
            ' Rows made from subitems have no Tag, so only the Tag row opens the grid.
            If Not item.Tag Is Nothing Then
                Using dlg As New PropertyGridDialog()
                    dlg.ShowDialog(item.Tag)
                End Using
            End If
        End If
    End Sub

End Class
End Namespace

' Overlays a hosted Control on a DataGridView so that it covers this column's area, from below the
' column headers to the bottom of the grid. Attach and Detach work as a pair: Attach adds the
' control to the grid's Controls and subscribes to width, header, size and column events, and
' Detach undoes both. The column remembers the last grid it attached to, so when the column moves
' between grids or the control is replaced, the old grid is unhooked before the new one is hooked.
Namespace Forms

    Public Class DataGridViewContainerColumn
        Inherits DataGridViewColumn

#Region "Fields"

        Private _Control As Control
        ''' <summary>
        ''' Grid last attached to. Attach detaches from it first, so handlers and the control are
        ''' never registered twice, and when the column leaves its grid (DataGridView becomes
        ''' Nothing) Attach only detaches.
        ''' </summary>
        Private _PreviousDGV As DataGridView = Nothing

#End Region

#Region " Properties "

        Public Property Control() As Control
            Get
                Return _Control
            End Get
            Set(ByVal value As Control)
                ' The old control is taken off the current grid before the swap and Attach then
                ' adds the new one, so assigning Nothing just removes the old control.
                Detach(MyBase.DataGridView)
                _Control = value
                Attach()
            End Set
        End Property

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New(New DataGridViewTextBoxCell())
        End Sub

        Public Sub New(ByVal Control As Control)
            Me.New()
            ' Sets the field directly, so nothing is attached until the column is added to a grid
            ' and OnDataGridViewChanged runs.
            _Control = Control
        End Sub

#End Region

#Region " Private Methods "

        Protected Overrides Sub OnDataGridViewChanged()
            MyBase.OnDataGridViewChanged()
            Attach()
        End Sub

        Private Sub OnDataGridViewColumnEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)
            ' Columns displayed to the right of this one cannot change its left offset, so their
            ' events are ignored. A change to this column itself has an equal DisplayIndex and
            ' still repositions the control.
            If e.Column.DisplayIndex > Me.DisplayIndex Then Exit Sub
            SetPositonAndSize()
        End Sub

        Private Sub OnDataGridViewGeneralEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
            SetPositonAndSize()
        End Sub

        Private Sub SetPositonAndSize()
            ' With no columns there is nothing to line up with, so the control is hidden.
            If Me.DataGridView.Columns.Count > 0 Then
                _Control.Left = GetLeftOffset()
                If MyBase.DataGridView.RowHeadersVisible Then
                    _Control.Width = Me.Width - 1
                Else
                    _Control.Width = Me.Width
                End If
                _Control.Top = MyBase.DataGridView.ColumnHeadersHeight
                ' The control fills the grid's full height below the headers, not just the rows
                ' present.
                _Control.Height = MyBase.DataGridView.Height - MyBase.DataGridView.ColumnHeadersHeight
                _Control.Visible = True
                _Control.Invalidate()
            Else
                _Control.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Left edge is the row header width (when shown) plus the widths of every column with a
        ''' smaller DisplayIndex. For example, headers of 40 and columns of 100 and 80 before this
        ''' one give 220.
        ''' </summary>
        Private Function GetLeftOffset() As Integer
            Dim left As Integer = 0
            If MyBase.DataGridView.RowHeadersVisible Then
                left = MyBase.DataGridView.RowHeadersWidth
            End If

            For Each column As DataGridViewColumn In MyBase.DataGridView.Columns
                If column.DisplayIndex < Me.DisplayIndex Then
                    left += column.Width
                End If
            Next
            Return left
        End Function

        Private Sub Attach()
            If Not _Control Is Nothing Then
                ' Removing the handlers first keeps one subscription per event, even when the
                ' previous grid is the current one.
                Detach(_PreviousDGV)
                If Not MyBase.DataGridView Is Nothing Then
                    AddHandler MyBase.DataGridView.ColumnWidthChanged, AddressOf OnDataGridViewColumnEvent
                    AddHandler MyBase.DataGridView.RowHeadersWidthChanged, AddressOf OnDataGridViewGeneralEvent
                    AddHandler MyBase.DataGridView.ColumnHeadersHeightChanged, AddressOf OnDataGridViewGeneralEvent
                    AddHandler MyBase.DataGridView.SizeChanged, AddressOf OnDataGridViewGeneralEvent
                    AddHandler MyBase.DataGridView.ColumnAdded, AddressOf OnDataGridViewColumnEvent
                    AddHandler MyBase.DataGridView.ColumnRemoved, AddressOf OnDataGridViewColumnEvent
                    AddHandler MyBase.DataGridView.ColumnDisplayIndexChanged, AddressOf OnDataGridViewColumnEvent
                    MyBase.DataGridView.Controls.Add(_Control)
                    _Control.Visible = True
                    SetPositonAndSize()
                    _PreviousDGV = MyBase.DataGridView
                End If
            End If
        End Sub

        Private Sub Detach(ByVal dataGridView As DataGridView)
            If Not _Control Is Nothing Then
                If Not dataGridView Is Nothing Then
                    RemoveHandler dataGridView.ColumnWidthChanged, AddressOf OnDataGridViewColumnEvent
                    RemoveHandler dataGridView.RowHeadersWidthChanged, AddressOf OnDataGridViewGeneralEvent
                    RemoveHandler dataGridView.ColumnHeadersHeightChanged, AddressOf OnDataGridViewGeneralEvent
                    RemoveHandler dataGridView.SizeChanged, AddressOf OnDataGridViewGeneralEvent
                    RemoveHandler dataGridView.ColumnAdded, AddressOf OnDataGridViewColumnEvent
                    RemoveHandler dataGridView.ColumnRemoved, AddressOf OnDataGridViewColumnEvent
                    RemoveHandler dataGridView.ColumnDisplayIndexChanged, AddressOf OnDataGridViewColumnEvent
                    dataGridView.Controls.Remove(_Control)
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace

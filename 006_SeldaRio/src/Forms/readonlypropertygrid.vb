Imports System.ComponentModel
Imports System.Windows.Forms
Imports System


Namespace Forms

    Public Class ReadOnlyPropertyGrid
        Inherits PropertyGrid

        Private _readOnly As Boolean = True
        Private _refreshing As Boolean
        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Boolean)
                _readOnly = value
                SetObjectAsReadOnly(SelectedObject, _readOnly)
            End Set
        End Property

        ''' <summary>
        ''' Marks the new selection before the base handler runs, so it appears with the current
        ''' read-only state.
        ''' </summary>
        Protected Overrides Sub OnSelectedObjectsChanged(ByVal e As EventArgs)
            SetObjectAsReadOnly(SelectedObject, _readOnly)
            MyBase.OnSelectedObjectsChanged(e)

        End Sub

        Private Sub SetObjectAsReadOnly(ByVal targetObject As Object, ByVal isReadOnly As Boolean)
            ' Refresh sets the selection again (under Mono), which comes back here; the flag ends
            ' that round.
            If (SelectedObject IsNot Nothing) AndAlso Not _refreshing Then
                ' Attributes added later for the same object take precedence over earlier ones.
                TypeDescriptor.AddAttributes(SelectedObject, New ReadOnlyAttribute(_readOnly))
                _refreshing = True
                Try
                    Refresh()
                Finally
                    _refreshing = False
                End Try
            End If
        End Sub
    End Class
End Namespace

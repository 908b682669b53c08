' Draws a ToolStripButton's text on one line with a trailing ellipsis when it does not fit, and
' can stretch the item to fill the free width of its ToolStrip. AutoSize is switched off so that
' the width set here sticks. With Spring on, CalculateOwnWidth gives the item whatever the
' parent's width leaves after the other visible, non-overflow items. It reruns on parent size,
' item added or removed, layout, text and visibility changes. OnParentChanged moves the parent
' handlers from the old ToolStrip to the new one.
Imports System.ComponentModel
Imports System.Windows.Forms.Design

Namespace Forms
    ''' <summary>
    ''' Component that will elipsis out its text unless if the control is a label and AutoSize = true (and no other TextanistropySet). 
    ''' </summary>
    <ToolStripItemDesignerAvailabilityAttribute(ToolStripItemDesignerAvailability.ToolStrip)> _
    Public Class ToolStripAutoElipsisLabel

        Inherits ToolStripButton

#Region "Fields"

        Private _Spring As Boolean = False
#End Region

#Region "Properties"

        ''' <summary>
        ''' Whether to sprintn the label (resize to ToolStrips size)
        ''' </summary>
        Public Property Spring() As Boolean
            Get
                Return _Spring
            End Get
            Set(ByVal value As Boolean)
                ' Setting Spring does not resize the item by itself; the new value takes effect at
                ' the next event that calls CalculateOwnWidth.
                _Spring = value
            End Set
        End Property

#End Region


#Region "Constructors"

        ''' <summary>
        ''' Creates new instance
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Turned off so the item keeps the width given by CalculateOwnWidth or the designer
            ' instead of sizing itself to its text.
            Me.AutoSize = False
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Handles painting
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            ' Draw text
            Dim flags As TextFormatFlags = TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine

            ' Maps each of the nine ContentAlignment values to vertical and horizontal
            ' TextFormatFlags. TextFormatFlags.Default is zero, so it adds nothing, and top or
            ' left placement comes from leaving those bits unset. For example, MiddleRight yields
            ' EndEllipsis Or SingleLine Or VerticalCenter Or Right.
            Select Case Me.TextAlign
                Case ContentAlignment.BottomCenter
                    flags = flags Or TextFormatFlags.Bottom Or TextFormatFlags.HorizontalCenter
                Case ContentAlignment.BottomLeft
                    flags = flags Or TextFormatFlags.Bottom Or TextFormatFlags.Default
                Case ContentAlignment.BottomRight
                    flags = flags Or TextFormatFlags.Bottom Or TextFormatFlags.Right
                Case ContentAlignment.MiddleCenter
                    flags = flags Or TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter
                Case ContentAlignment.MiddleLeft
                    flags = flags Or TextFormatFlags.VerticalCenter Or TextFormatFlags.Default
                Case ContentAlignment.MiddleRight
                    flags = flags Or TextFormatFlags.VerticalCenter Or TextFormatFlags.Right
                Case ContentAlignment.TopCenter
                    flags = flags Or TextFormatFlags.Default Or TextFormatFlags.HorizontalCenter
                Case ContentAlignment.TopLeft
                    flags = flags Or TextFormatFlags.Default Or TextFormatFlags.Default
                Case ContentAlignment.TopRight
                    flags = flags Or TextFormatFlags.Default Or TextFormatFlags.Right
            End Select

            ' The rectangle starts at 0,0 because the item paints in its own coordinates; only its
            ' size is taken from Bounds.
            Dim rectangle As New Rectangle(0, 0, Me.Bounds.Width, Me.Bounds.Height)
            TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, rectangle, Me.ForeColor, flags)
        End Sub

        Protected Overrides Sub OnParentChanged(ByVal oldParent As System.Windows.Forms.ToolStrip, ByVal newParent As System.Windows.Forms.ToolStrip)
            MyBase.OnParentChanged(oldParent, newParent)
            If oldParent IsNot Nothing Then
                RemoveHandler oldParent.SizeChanged, AddressOf OnParentSizeChanged
                RemoveHandler oldParent.ItemAdded, AddressOf OnParentItemAdded
                RemoveHandler oldParent.ItemRemoved, AddressOf OnParentItemRemoved
                RemoveHandler oldParent.Layout, AddressOf OnParentItemLayout
            End If
            ' Width is recomputed right away so a springing item fits its new ToolStrip before any
            ' of the hooked events fire.
            If newParent IsNot Nothing Then
                AddHandler newParent.SizeChanged, AddressOf OnParentSizeChanged
                AddHandler newParent.ItemAdded, AddressOf OnParentItemAdded
                AddHandler newParent.ItemRemoved, AddressOf OnParentItemRemoved
                AddHandler newParent.Layout, AddressOf OnParentItemLayout

                ' Resize/respring
                CalculateOwnWidth()
            End If
        End Sub

        Private Sub OnParentSizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            CalculateOwnWidth()
        End Sub

        Private Sub OnParentItemAdded(ByVal sender As Object, ByVal e As System.EventArgs)
            CalculateOwnWidth()
        End Sub

        Private Sub OnParentItemRemoved(ByVal sender As Object, ByVal e As System.EventArgs)
            CalculateOwnWidth()
        End Sub

        Private Sub OnParentItemLayout(ByVal sender As Object, ByVal e As System.EventArgs)
            CalculateOwnWidth()
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
            CalculateOwnWidth()
            MyBase.OnTextChanged(e)
        End Sub

        ''' <summary>
        ''' Only acts when Spring is on and there is a parent. It sums the widths of the other
        ''' visible items that are not on the overflow; for example, a 500-pixel ToolStrip holding
        ''' items of 60 and 90 gives this item 500 - 150 - 5 = 345.
        ''' </summary>
        Private Sub CalculateOwnWidth()
            If Spring AndAlso Me.Parent IsNot Nothing Then
                Dim width As Integer = 0
                For Each Item As ToolStripItem In Me.Parent.Items
                    ' Its own width is excluded because it is the value being computed.
                    If Item Is Me Then Continue For

                    If Item.Visible And Item.IsOnOverflow = False Then
                        width += Item.Width
                    End If
                Next

                Me.Width = Me.Parent.Width - width - 5 'end distance from right
            End If
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
            CalculateOwnWidth()
            MyBase.OnVisibleChanged(e)
        End Sub

#End Region

    End Class
End Namespace

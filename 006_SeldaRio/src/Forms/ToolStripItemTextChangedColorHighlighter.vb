Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' Reusable component that will highlight when the Text of the control that adheres to the interface ITextBox has been changed by highlighting its base control (text)color. 
    ''' </summary>
    Public Class ToolStripItemTextChangedColorHighlighter

        Inherits Component

#Region "Private Fields"

        ''' <summary>
        ''' The Tick handler runs on the UI thread. The 500 ms default is how long the highlight
        ''' lasts.
        ''' </summary>
        Private WithEvents _Timer As New Timer() With {.Interval = 500}
        Private _Control As ToolStripItem
        Private _isHighlighting As Boolean = False
        Private _ControlColor As Color = Color.Black
        Private _HighlightColor As Color = Color.Red

#End Region

        ''' <summary>
        ''' Control change to
        ''' </summary>
        Public Property Control() As ToolStripItem
            Get
                Return _Control
            End Get
            Set(ByVal Control As ToolStripItem)
                ' Restores the old item's color before unhooking it. ResetColor also stops a
                ' pending tick.
                If _Control IsNot Nothing Then
                    ResetColor()
                    RemoveHandler _Control.TextChanged, AddressOf OnTextChanged
                    RemoveHandler _Control.ForeColorChanged, AddressOf OnForeColorChanged
                End If

                _Control = Control

                If _Control IsNot Nothing Then
                    AddHandler _Control.TextChanged, AddressOf OnTextChanged
                    AddHandler _Control.ForeColorChanged, AddressOf OnForeColorChanged
                    ' Takes the item's current color as the color to restore after each highlight.
                    _ControlColor = _Control.ForeColor
                End If
            End Set
        End Property

        ''' <summary>
        ''' Color to highlight with
        ''' </summary>
        Public Property HighlightColor() As Color
            Get
                Return _HighlightColor
            End Get
            Set(ByVal value As Color)
                _HighlightColor = value
            End Set
        End Property

        ''' <summary>
        ''' Amount of time before label Text color is reset
        ''' </summary>
        Public Property HighlightTime() As TimeSpan
            Get
                Return New TimeSpan(0, 0, 0, 0, _Timer.Interval)
            End Get
            Set(ByVal value As TimeSpan)
                ' Windows Forms requires an Interval of at least 1 ms, so a zero or negative span
                ' throws. CInt throws OverflowException if the span is more than Int32.MaxValue
                ' milliseconds.
                _Timer.Interval = CInt(value.TotalMilliseconds)
            End Set
        End Property


#Region "Private Methods"

        Private Sub OnTextChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' A text change during a highlight sets the color again. The reset happens on the next
            ' tick.
            SetColor()
            _Timer.Start()
        End Sub

        ''' <summary>
        ''' Setting ForeColor in SetColor or ResetColor also raises this event.
        ''' </summary>
        Private Sub OnForeColorChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' If we are highlighting don't update the base ForeColor, if another process changed it during highlihghting it is unkown what it was prior so we can't reset it
            If Not _isHighlighting Then
                ' Update the base forecolor so we know what to reset it to (only if _Label is the being changed, not the highlight proces)
                _ControlColor = _Control.ForeColor
            End If
        End Sub

        Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _Timer.Tick
            ResetColor()
            _Timer.Stop()
        End Sub

        Private Sub SetColor()
            If _Control Is Nothing Then Exit Sub

            ' A ToolStripItem has no InvokeRequired, so its owning ToolStrip decides the thread.
            ' With no owner, the color is set on the calling thread.
            If _Control.Owner IsNot Nothing AndAlso _Control.Owner.InvokeRequired Then
                _Control.Owner.Invoke(New MethodInvoker(AddressOf SetColor))
            Else
                ' The flag must be set before ForeColor changes. The ForeColorChanged handler then
                ' skips the highlight color instead of storing it as the base color.
                _isHighlighting = True
                _Control.ForeColor = _HighlightColor
            End If
        End Sub

        Private Sub ResetColor()
            ' Stopping here means any reset, including swapping the item, cancels a pending tick.
            _Timer.Stop()
            If _Control Is Nothing Then Exit Sub
            If _Control.Owner IsNot Nothing AndAlso _Control.Owner.InvokeRequired Then
                _Control.Owner.Invoke(New MethodInvoker(AddressOf ResetColor))
            Else
                _Control.ForeColor = _ControlColor
                _isHighlighting = False
            End If
        End Sub

#End Region

    End Class

End Namespace

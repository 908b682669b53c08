Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' Reusable component that will highlight when the Text of the control that adheres to the interface ITextBox has been changed by highlighting its base control (text)color. 
    ''' </summary>
    Public Class TextChangedColorHighlighter

        Inherits Component

#Region "Private Fields"

        ''' <summary>
        ''' The Tick handler runs on the UI thread. The 500 ms default is how long the highlight
        ''' lasts.
        ''' </summary>
        Private WithEvents _Timer As New Timer() With {.Interval = 500}
        Private _Control As Control
        Private _isHighlighting As Boolean = False
        Private _ControlColor As Color = Color.Black
        Private _HighlightColor As Color = Color.Red

#End Region

        ''' <summary>
        ''' Control to highlight
        ''' </summary>
        Public Property Control() As Control
            Get
                Return _Control
            End Get
            Set(ByVal Control As Control)
                ' Restores the old control's color before unhooking it, so the old control is not
                ' left in the highlight color.
                If _Control IsNot Nothing Then
                    ResetColor()
                    RemoveHandler _Control.TextChanged, AddressOf OnTextChanged
                    RemoveHandler _Control.ForeColorChanged, AddressOf OnForeColorChanged
                End If

                _Control = Control

                If _Control IsNot Nothing Then
                    AddHandler _Control.TextChanged, AddressOf OnTextChanged
                    AddHandler _Control.ForeColorChanged, AddressOf OnForeColorChanged
                    ' Takes the control's current color as the color to restore after each
                    ' highlight.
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
        ''' Amount of time before label color is reset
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
                ' Update the base forecolor so we know what to reset it to (only if _control is the being changed, not the highlight proces)
                _ControlColor = _Control.ForeColor
            End If
        End Sub

        Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _Timer.Tick
            ' The timer is used as a one-shot: each tick resets the color and then stops the
            ' timer.
            ResetColor()
            _Timer.Stop()
        End Sub

        Private Sub SetColor()
            If _Control Is Nothing Then Exit Sub

            If _Control.InvokeRequired Then
                ' Invoke runs SetColor again on the control's thread and waits for it to finish.
                _Control.Invoke(New MethodInvoker(AddressOf SetColor))
            Else
                ' The flag must be set before ForeColor changes. The ForeColorChanged handler then
                ' skips the highlight color instead of storing it as the base color.
                _isHighlighting = True
                _Control.ForeColor = _HighlightColor
            End If
        End Sub

        Private Sub ResetColor()
            If _Control Is Nothing Then Exit Sub

            If _Control.InvokeRequired Then
                _Control.Invoke(New MethodInvoker(AddressOf ResetColor))
            Else
                _Control.ForeColor = _ControlColor
                _isHighlighting = False
            End If
        End Sub

#End Region

    End Class

End Namespace

' Draws an arrow in the control's ForeColor: a shaft along the centre line plus two head strokes,
' pointing in one of four directions. The pen is LineWidth pixels wide, and each head stroke spans
' ArrowHeadSize pixels on both axes. Each property setter, size change and ForeColor change calls
' Invalidate, so OnPaint always redraws from the current values.
Namespace Forms
Public Class ArrowShape
    Inherits Control

    Public Property ArrowDirection() As System.Windows.Forms.ArrowDirection
        Get
            Return _ArrowDirection
        End Get
        Set(ByVal value As System.Windows.Forms.ArrowDirection)
            _ArrowDirection = value
            Me.Invalidate()
        End Set
    End Property

    Public Property ArrowHeadSize() As Integer
        Get
            Return _ArrowHeadSize
        End Get
        Set(ByVal value As Integer)
            _ArrowHeadSize = value
            Me.Invalidate()
        End Set
    End Property
    Public Property LineWidth() As Integer
        Get
            Return _LineWidth
        End Get
        Set(ByVal value As Integer)
            _LineWidth = value
            Me.Invalidate()
        End Set
    End Property
    Private _ArrowHeadSize As Integer = 10
    Private _ArrowDirection As System.Windows.Forms.ArrowDirection = System.Windows.Forms.ArrowDirection.Down
    Private _LineWidth As Integer = 5


    Public Sub New()
        MyBase.New()
        ' With this style, BackColor can be set to Color.Transparent, so only the arrow strokes
        ' cover the parent.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnForeColorChanged(ByVal e As System.EventArgs)
        MyBase.OnForeColorChanged(e)
        Invalidate()
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim p As New Pen(Me.ForeColor, Me.LineWidth)
        ' t and b pull the line ends inward so the thick pen does not spill past the tip. CInt
        ' rounds halves to even, so for LineWidth 5 we get t = CInt(1.5) = 2 and b = CInt(3.5) =
        ' 4.
        Dim t As Integer = CInt(LineWidth / 2 - 1)
        Dim b As Integer = CInt(LineWidth / 2 + 1)

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Select Case _ArrowDirection
            Case System.Windows.Forms.ArrowDirection.Left
                e.Graphics.DrawLine(p, b, CInt(Me.Height / 2), Me.Width, CInt(Me.Height / 2))
                e.Graphics.DrawLine(p, _ArrowHeadSize + t, CInt(Me.Height / 2 - _ArrowHeadSize), t, CInt(Me.Height / 2 + t))
                e.Graphics.DrawLine(p, _ArrowHeadSize + t, CInt(Me.Height / 2 + _ArrowHeadSize), t, CInt(Me.Height / 2 - t))
            Case System.Windows.Forms.ArrowDirection.Right
                e.Graphics.DrawLine(p, 0, CInt(Me.Height / 2), Me.Width - b, CInt(Me.Height / 2))
                e.Graphics.DrawLine(p, Me.Width - _ArrowHeadSize - t, CInt(Me.Height / 2 - _ArrowHeadSize), Me.Width - t, CInt(Me.Height / 2 + t))
                e.Graphics.DrawLine(p, Me.Width - _ArrowHeadSize - t, CInt(Me.Height / 2 + _ArrowHeadSize), Me.Width - t, CInt(Me.Height / 2 - t))
            Case System.Windows.Forms.ArrowDirection.Up
                e.Graphics.DrawLine(p, CInt(Me.Width / 2), b, CInt(Me.Width / 2), Me.Height)
                e.Graphics.DrawLine(p, CInt(Me.Width / 2 + t), t, CInt(Me.Width / 2 - _ArrowHeadSize), t + _ArrowHeadSize)
                e.Graphics.DrawLine(p, CInt(Me.Width / 2 - t), t, CInt(Me.Width / 2 + _ArrowHeadSize), t + _ArrowHeadSize)
            Case System.Windows.Forms.ArrowDirection.Down
                ' Example for Width 40, Height 60, head 10 and LineWidth 5: the shaft runs from
                ' (20,0) to (20,56). The head strokes run from (10,50) to (22,58) and from (30,50)
                ' to (18,58), so they cross just above the tip.
                e.Graphics.DrawLine(p, CInt(Me.Width / 2), 0, CInt(Me.Width / 2), Me.Height - b)
                e.Graphics.DrawLine(p, CInt(Me.Width / 2 - _ArrowHeadSize), Me.Height - _ArrowHeadSize, CInt(Me.Width / 2 + t), Me.Height - t)
                e.Graphics.DrawLine(p, CInt(Me.Width / 2 + _ArrowHeadSize), Me.Height - _ArrowHeadSize, CInt(Me.Width / 2 - t), Me.Height - t)
        End Select
        p.Dispose()
    End Sub

End Class
End Namespace

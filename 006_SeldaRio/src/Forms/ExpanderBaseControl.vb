' A panel with a header control docked at its top. It collapses to the header's height and expands
' back to the last height it had while expanded. Derived classes supply the header through
' GetExtenderControl, and isExpanded, Expand and Colllapse change the height and raise Expanded or
' Collapsed. When the panel fills its parent, the resize is applied to the nearest ancestor that
' does not fill, or to the splitter of a horizontal SplitContainer holding it.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Forms
    <Localizable(True)> _
    Public MustInherit Class ExpanderBaseControl(Of ExpanderControlType As Control)
        Inherits Panel

        Private _ExtenderControl As ExpanderControlType
        Private _isExpanded As Boolean
        ''' <summary>
        ''' Height to restore on Expand; OnSizeChanged updates it only while the panel is expanded.
        ''' </summary>
        Private _OriginalHeight As Integer
        ''' <summary>
        ''' The value callers set for AutoSize. Colllapse forces the base AutoSize off, and Expand
        ''' restores it from this value.
        ''' </summary>
        Private _IsAutosize As Boolean

        Protected MustOverride Function GetExtenderControl() As ExpanderControlType

        Public Event Collapsed As EventHandler
        Public Event Expanded As EventHandler

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        <Localizable(True)> _
        Public ReadOnly Property ExpanderControl() As ExpanderControlType
            Get
                Return _ExtenderControl
            End Get
        End Property

        ''' <summary>
        ''' Expand and Colllapse do nothing when already in the requested state, so setting the
        ''' current value raises no event.
        ''' </summary>
        Public Property isExpanded() As Boolean
            Get
                Return _isExpanded
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    Expand()
                Else
                    Colllapse()
                End If
            End Set
        End Property

        Public Shadows Property AutoSize() As Boolean
            Get
                Return _IsAutosize
            End Get
            Set(ByVal value As Boolean)
                _IsAutosize = value
            End Set
        End Property

        Public Sub New()
            _isExpanded = True
            _OriginalHeight = Me.Height
            _IsAutosize = MyBase.AutoSize
            ' Called from the constructor before a derived class's constructor body runs, so an
            ' override must work while its own fields are still unset.
            _ExtenderControl = GetExtenderControl()
            AddHandler _ExtenderControl.SizeChanged, AddressOf OnExtenderControl_SizeChanged
            ' The field is set before Add, so OnControlAdded recognises the header and leaves it
            ' in place.
            Me.Controls.Add(_ExtenderControl)
            _ExtenderControl.Dock = DockStyle.Top
        End Sub

        Public Sub Expand()
            If Not _isExpanded Then
                _isExpanded = True
                MyBase.AutoSize = _IsAutosize
                If Me.Dock = DockStyle.Fill Then
                    Dim topControl As Control = GetTopLevelControlWithoutFill(Me)
                    If TypeOf topControl Is SplitterPanel Then
                        Dim splitContainer As SplitContainer = TryCast(topControl.Parent, SplitContainer)
                        If splitContainer IsNot Nothing AndAlso splitContainer.Orientation = Orientation.Horizontal Then
                            ' Example: a 300-pixel-high container and an original height of 120
                            ' put the splitter at 180, 120 pixels above the bottom.
                            splitContainer.SplitterDistance = splitContainer.Height - _OriginalHeight
                        End If
                    Else
                        ' Grows by the body that Colllapse took off.
                        topControl.Height += (_OriginalHeight - _ExtenderControl.Height)
                    End If
                Else
                    Me.Height = _OriginalHeight
                End If
                Me.Height = _OriginalHeight
                OnExpanded(EventArgs.Empty)
            End If
        End Sub

        Public Sub Colllapse()
            If _isExpanded Then
                ' The flag is cleared before the resize so OnSizeChanged does not record the
                ' collapsed height as _OriginalHeight.
                _isExpanded = False
                MyBase.AutoSize = False
                If Me.Dock = DockStyle.Fill Then
                    Dim topControl As Control = GetTopLevelControlWithoutFill(Me)
                    If TypeOf topControl Is SplitterPanel Then
                        Dim splitContainer As SplitContainer = TryCast(topControl.Parent, SplitContainer)
                        If splitContainer IsNot Nothing AndAlso splitContainer.Orientation = Orientation.Horizontal Then
                            ' Example: a container 300 high, a header 23 high and a splitter width
                            ' of 4 put the splitter at 272, leaving 24 pixels beneath it.
                            splitContainer.SplitterDistance = splitContainer.Height - _ExtenderControl.Height - splitContainer.SplitterWidth - 1
                        End If
                    Else
                        ' Example: an expanded height of 200 and a header of 30 shrink the
                        ' ancestor by 170.
                        topControl.Height -= (_OriginalHeight - _ExtenderControl.Height)
                    End If
                Else
                    Me.Height = _ExtenderControl.Height
                End If
                OnCollabsed(EventArgs.Empty)
            End If
        End Sub

        Public Sub ToggleExpandedState()
            isExpanded = Not isExpanded
        End Sub

        Private Function GetTopLevelControlWithoutFill(ByVal control As Control) As Control
            Dim current As Control = control
            ' Stops at the first control not docked Fill. If every control up the chain fills its
            ' parent, it stops at the root.
            While current.Parent IsNot Nothing AndAlso current.Dock = DockStyle.Fill
                current = current.Parent
            End While
            Return current
        End Function

        Protected Overridable Sub OnExpanded(ByVal e As EventArgs)
            RaiseEvent Expanded(Me, e)
        End Sub

        Protected Overridable Sub OnCollabsed(ByVal e As EventArgs)
            RaiseEvent Collapsed(Me, e)
        End Sub

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            If _isExpanded Then
                ' Keeps the panel at least as tall as the header and records each expanded size,
                ' so Expand restores the latest one.
                If Me.Height < _ExtenderControl.Height Then Me.Height = _ExtenderControl.Height
                _OriginalHeight = Me.Height
            End If
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control IsNot _ExtenderControl Then
                ' Remove and Add move the header to the end of the collection, which WinForms
                ' docks first, so it keeps the top edge above controls added later. The re-add
                ' calls this method again, and the check stops it there.
                Me.Controls.Remove(_ExtenderControl)
                Me.Controls.Add(_ExtenderControl)
            End If
        End Sub

        Private Sub OnExtenderControl_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' While collapsed, the panel follows any change in the header's height.
            If Not isExpanded Then Me.Height = _ExtenderControl.Height
        End Sub

    End Class
End Namespace

' Uses a Button as the expander's always-visible header. Clicking it toggles isExpanded, and the
' button's image switches between the collapsed and expanded icons whenever either icon is set or
' the state changes. The base constructor asks for the header through GetExtenderControl before
' this class's constructor runs, so the button is created there on first request and reused
' afterwards.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Forms
    Public Class ButtonExpander
        Inherits ExpanderBaseControl(Of Button)

        Private _Button As Button
        Private _CollapsedIcon As Image
        Private _ExpandedIcon As Image

        <Localizable(True)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property ExpanderButton() As Button
            Get
                Return _Button
            End Get
        End Property

        <Localizable(True)> _
        Public Property ExpenderButtonText() As String
            Get
                Return _Button.Text
            End Get
            Set(ByVal value As String)
                _Button.Text = value
            End Set
        End Property

        Public Property CollapsedIcon() As Image
            Get
                Return _CollapsedIcon
            End Get
            Set(ByVal value As Image)
                _CollapsedIcon = value
                ApplyIcon()
            End Set
        End Property

        Public Property ExpandedIcon() As Image
            Get
                Return _ExpandedIcon
            End Get
            Set(ByVal value As Image)
                _ExpandedIcon = value
                ApplyIcon()
            End Set
        End Property

        Private Shadows Property ExpanderControl() As Control
            Get
                Return _Button
            End Get
            Set(ByVal value As Control)
                _Button = DirectCast(value, Button)
            End Set
        End Property

        Public Sub New()
            ' Returns the button already made when the base constructor called GetExtenderControl,
            ' so the click handler is attached once and both classes share one button.
            _Button = GetExtenderControl()
            _Button.ImageAlign = ContentAlignment.MiddleRight
            _Button.TextImageRelation = TextImageRelation.ImageBeforeText
            _Button.TextAlign = ContentAlignment.MiddleLeft
        End Sub

        Private Sub ApplyIcon()
            ' If no icon is set for the current state, Nothing is assigned and the button shows no
            ' image.
            If isExpanded Then
                _Button.Image = _ExpandedIcon
            Else
                _Button.Image = _CollapsedIcon
            End If
        End Sub

        Private Sub Extender_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Goes through the isExpanded setter, so each click runs the Expand or Colllapse
            ' resize and raises the matching event.
            isExpanded = Not isExpanded
        End Sub

        Protected Overrides Function GetExtenderControl() As Button
            If _Button IsNot Nothing Then
                Return _Button
            Else
                _Button = New Button With {.Name = "ExtenderButton"}
                AddHandler _Button.Click, AddressOf Extender_Click
                Return _Button
            End If
        End Function

        Protected Overrides Sub OnExpanded(ByVal e As System.EventArgs)
            ' The base runs first, so Expanded subscribers run before the icon changes.
            MyBase.OnExpanded(e)
            ApplyIcon()
        End Sub

        Protected Overrides Sub OnCollabsed(ByVal e As System.EventArgs)
            MyBase.OnCollabsed(e)
            ApplyIcon()
        End Sub

    End Class
End Namespace

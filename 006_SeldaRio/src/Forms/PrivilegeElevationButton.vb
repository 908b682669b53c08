Imports System.Windows.Forms
Imports SeldaRio.Security

Namespace Forms
Public Class PrivilegeElevationButton

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property Icon() As Image
        Get
            Return Me.Button.Image
        End Get
        Set(ByVal value As Image)
            Me.Button.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the inner button, so text set on this control appears on the button itself.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return Me.Button.Text
        End Get
        Set(ByVal value As String)
            Me.Button.Text = value
        End Set
    End Property

    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button.Click
        ' Any exception from elevation is shown in a dialog rather than escaping the click
        ' handler.
        Try
            UAC.ElevateCurrentProcess()
        Catch ex As Exception
            Dim dialog As New ExceptionDialog
            dialog.ShowDialog(ex)
        End Try
    End Sub

    Private Sub PrivilegeElevationButton_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'we really don't need it to show at all in an already elevated context
        Me.Visible = Not UAC.IsElevatedProcess()
    End Sub
End Class
End Namespace

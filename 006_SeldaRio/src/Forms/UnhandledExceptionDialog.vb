Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms

Namespace Forms
Public Class UnhandledExceptionDialog

#Region "Private Members"
    ''' <summary>
    ''' Stays Nothing when only a message is shown.
    ''' </summary>
    Private _ex As Exception
    Private _isExpanded As Boolean = False
#End Region

#Region "Public Properties"
    Public ReadOnly Property Exception As System.Exception
        Get
            Return _ex
        End Get
    End Property

#End Region

#Region "Constructors"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If My.Application.Info.Title <> "" Then
            ' This sets Name, not the caption, because Init overwrites Text on every show.
            Me.Name = My.Application.Info.Title
        Else
            ' If the assembly doesn't have a Title, then use the filename.
            Me.Name = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Shows the dialog non-modal with the specified message information
    ''' </summary>
    ''' <param name="ex">The Message differed by an Exception datatype.</param>
    Public Overloads Sub Show(ByVal ex As Exception, ByVal Message As String)
        ' Init runs first so the text, height and caption are set before the form appears.
        Init(ex, Message)
        MyBase.Show()
    End Sub

    Public Overloads Sub Show(ByVal ex As Exception)
        Me.Show(ex, "")
    End Sub

    Public Overloads Sub Show(ByVal Message As String)
        Me.Show(Nothing, Message)
    End Sub

    ''' <summary>
    ''' Shows the dialog modal with the specified message information
    ''' </summary>
    ''' <param name="ex">The Message differed by an Exception datatype.</param>
    Public Overloads Sub ShowDialog(ByVal ex As Exception, ByVal Message As String)
        Init(ex, Message)
        MyBase.ShowDialog()
    End Sub

    Public Overloads Sub ShowDialog(ByVal ex As Exception)
        Me.ShowDialog(ex, "")
    End Sub

    Public Overloads Sub ShowDialog(ByVal Message As String)
        Me.ShowDialog(Nothing, Message)
    End Sub
#End Region

#Region "Privates"
    Private Sub Init(ex As Exception, ByVal Message As String)
        Me._ex = ex
        ' An empty or Nothing message keeps the text set from the form's resources.
        If Message <> "" Then
            labelMessage.Text = Message
        End If

        ' Shrinks the form to the fixed top panel plus 30 pixels, so the details area starts
        ' collapsed until Details is clicked.
        Me.Height = SplitContainer1.SplitterDistance + 30

        ButtonOK.Select()

        ' With no exception there is nothing to show in the grid, so Details is hidden.
        If Me._ex Is Nothing Then
            ButtonDetail.Visible = False
            Me.Text = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        Else
            ButtonDetail.Visible = True
            ' For example, this gives a title like "App: NullReferenceException".
            Me.Text = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName) & ": " & Me._ex.GetType.Name
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Perform some special logic in order to expand our dialog. 
    ''' </summary>
    Private Sub ButtonDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDetail.Click
        ' The grid is added only once, and a second click would otherwise stack another
        ' PropertyGrid into Panel2.
        If _isExpanded Then
            Return
        End If

        ' Expand Dialog
        _isExpanded = True

        ' Set Form Height
        Me.Height = 500

        ' Add PropertyGrid
        Dim grid As New PropertyGrid()
        grid.Name = "PropertyGrid"
        SplitContainer1.Panel2.Controls.Add(grid)

        ' Set PropertyGrid to fill window
        grid.Dock = DockStyle.Fill
        ' The form stays a fixed dialog until expanded, and only then can the user resize it.
        Me.FormBorderStyle = FormBorderStyle.Sizable
        grid.SelectedObject = _ex

        'Add Border
        SplitContainer1.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub

#Region "Textbox_Scrolling"
    ''' <summary>
    ''' Determines whether or not giving string is too big for textBox.
    ''' </summary>
    ''' <remarks>Not really suitable for general purposes.</remarks>
    Private Function TextFitinTextBox(ByVal textToFit As String, ByVal textBox As TextBox) As Boolean
        ' Returns True when the text does not fit, which is the case that turns the vertical
        ' scroll bar on.
        Dim charsFitted As Integer
        Dim linesFilled As Integer
        'Measure the size of the passed string. 
        Dim font As Font = textBox.Font
        Dim layoutRect As Rectangle = textBox.ClientRectangle
        Using graphic As Graphics = textBox.CreateGraphics()
            Dim formatFlags As StringFormatFlags = StringFormatFlags.NoWrap
            Using stringFormat As New StringFormat(formatFlags)
                stringFormat.LineAlignment = StringAlignment.Center
                stringFormat.Alignment = StringAlignment.Near
                stringFormat.Trimming = StringTrimming.EllipsisCharacter
                graphic.MeasureString(textToFit, font, layoutRect.Size, stringFormat, charsFitted, linesFilled)
            End Using

        End Using

        'If charsFitted is less than the length of string,
        'we know this string cannot fit in the specified TextBox. 
        Return charsFitted < textToFit.Length
    End Function

    Private Sub labelMessage_SizeChanged(sender As Object, e As System.EventArgs) Handles labelMessage.SizeChanged
        ' Size and text changes both re-check the fit, so the scroll bar follows whichever changed
        ' last.
        If TextFitinTextBox(labelMessage.Text, labelMessage) Then
            labelMessage.ScrollBars = ScrollBars.Vertical
        Else
            labelMessage.ScrollBars = ScrollBars.None
        End If
    End Sub

    Private Sub labelMessage_TextChanged(sender As Object, e As System.EventArgs) Handles labelMessage.TextChanged
        If TextFitinTextBox(labelMessage.Text, labelMessage) Then
            labelMessage.ScrollBars = ScrollBars.Vertical
        Else
            labelMessage.ScrollBars = ScrollBars.None
        End If
    End Sub

#End Region

    Private Sub ButtonRestart_Click(sender As Object, e As System.EventArgs) Handles ButtonRestart.Click
        Application.Restart()
    End Sub
End Class
End Namespace

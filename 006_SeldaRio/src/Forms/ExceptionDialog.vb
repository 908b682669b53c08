' Shows an error message and, on request, the properties of the exception behind it. Every Show
' and ShowDialog overload goes through Init. Init stores the exception and sets the message. It
' collapses the form to its upper panel and puts the exception type name after the assembly name
' in the title. The detail button expands the form once and binds a PropertyGrid to the stored
' exception. The message box gains a vertical scroll bar whenever its text is measured as not
' fitting.
Imports System.IO
Imports SeldaRio.Localization
Imports System.Drawing

Namespace Forms
Public Class ExceptionDialog
    ''' <summary>
    ''' Nothing until Init has run, and also when a message-only overload was used.
    ''' </summary>
    Public ReadOnly Property [Exception]() As System.Exception
        Get
            Return _ex
        End Get
    End Property
    Private _ex As System.Exception
    Private _isExpanded As Boolean = False

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' This sets the control Name, not the caption; the caption is set in Init.
        If My.Application.Info.Title <> "" Then
            Me.Name = My.Application.Info.Title
        Else
            Me.Name = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' A dialog already set up for ex, to be shown with the plain Show or ShowDialog.
    ''' </summary>
    Public Sub New(ByVal ex As System.Exception)
        Me.New()
        ' ex must not be Nothing, because ex.Message is read here.
        Init(ex, ex.Message)
    End Sub

    Public Overloads Sub Show(ByVal ex As System.Exception, ByVal Message As String)
        Init(ex, Message)
        MyBase.Show()
    End Sub

    Public Overloads Sub Show(ByVal ex As System.Exception)
        ' ex.Message is read, so a missing exception needs the message-only overload instead.
        Show(ex, ex.Message)
    End Sub

    Public Overloads Sub Show(ByVal Message As String)
        ' Passing Nothing makes Init hide the detail button.
        Show(Nothing, Message)
    End Sub

    Public Overloads Sub ShowDialog(ByVal ex As System.Exception, ByVal Message As String)
        Init(ex, Message)
        MyBase.ShowDialog()
    End Sub

    Public Overloads Sub ShowDialog(ByVal ex As System.Exception)
        ShowDialog(ex, ex.Message)
    End Sub

    Public Overloads Sub ShowDialog(ByVal Message As String)
        ShowDialog(Nothing, Message)
    End Sub


    Private Sub Init(ByVal ex As System.Exception, ByVal Message As String)
        _ex = ex
        ' An empty message leaves the label's existing text in place.
        If Message <> "" Then
            Me.labelMessage.Text = Message
        End If
        ' Height covers only the upper panel plus 30 pixels, hiding the lower panel until
        ' ButtonDetail enlarges the form.
        Me.Height = Me.SplitContainer1.SplitterDistance + 30
        Me.ButtonOK.Select()

        If _ex Is Nothing Then
            Me.ButtonDetail.Visible = False
            Me.Text = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        Else
            Me.ButtonDetail.Visible = True
            Me.Text = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName) & ": " & _ex.GetType().Name
        End If

    End Sub

    Private Sub ButtonDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDetail.Click
        ' Without this guard, a second click would add another PropertyGrid to the same panel.
        If _isExpanded Then Return
        _isExpanded = True

        Me.Height = 500

        Dim pg As New PropertyGrid
        pg.Name = "PropertyGrid"

        SplitContainer1.Panel2.Controls.Add(pg)
        pg.Dock = DockStyle.Fill

        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable

        ' The grid lists the exception's public properties, such as Message, StackTrace and
        ' InnerException.
        pg.SelectedObject = _ex

        Me.SplitContainer1.BorderStyle = BorderStyle.Fixed3D
    End Sub


    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True when the text does NOT fit: MeasureString reports how many characters fit on
    ''' one unwrapped line of the client area, and 120 fitting out of 200 gives 120 &lt; 200, so the
    ''' result is True.
    ''' </summary>
    Private Function TextFitinTextBox(ByVal textToFit As String, ByVal textBox As TextBox) As Boolean
        Dim threePointOpener As String = "..."
        Dim textFont As Font = textBox.Font
        Dim charactersFittingLength As Integer
        Dim linesFilled As Integer
        Dim lengthAvailable As Rectangle = textBox.ClientRectangle

        Using textGraphics As Graphics = textBox.CreateGraphics
            Dim fmt As New StringFormat(StringFormatFlags.NoWrap)
            ' Center-Left
            fmt.LineAlignment = StringAlignment.Center
            fmt.Alignment = StringAlignment.Near

            ' Add an Ellipsis ( … ) if Text does not fit. 
            fmt.Trimming = StringTrimming.EllipsisCharacter

            textGraphics.MeasureString(textToFit, textFont, lengthAvailable.Size, fmt, _
                charactersFittingLength, linesFilled)
            fmt.Dispose()
        End Using

        ' Accounting if the existing Text fits in 
        ' The given space or not...
        If charactersFittingLength < textToFit.Length Then
            Return True   ' Text Does Not Fit
        Else
            Return False  ' Text Fits...
        End If

    End Function

    Private Sub labelMessage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles labelMessage.SizeChanged
        ' A vertical scroll bar appears only while the text overflows; resizing can change the
        ' outcome.
        If TextFitinTextBox(labelMessage.Text, labelMessage) Then
            labelMessage.ScrollBars = ScrollBars.Vertical
        Else
            labelMessage.ScrollBars = ScrollBars.None
        End If
    End Sub

    ''' <summary>
    ''' A new message may fit where the old one did not, so the check is repeated on each text
    ''' change.
    ''' </summary>
    Private Sub labelMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles labelMessage.TextChanged
        If TextFitinTextBox(labelMessage.Text, labelMessage) Then
            labelMessage.ScrollBars = ScrollBars.Vertical
        Else
            labelMessage.ScrollBars = ScrollBars.None
        End If
    End Sub
End Class
End Namespace

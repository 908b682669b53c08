Imports System.IO
Imports System.Windows.Forms

Namespace Forms
''' <summary>
''' Represents a user control that lets you specify the full name of a file/directory on a local file device.
''' </summary>
Public Class FileNameSelectionTextBox
    Public Event FileNameChanged As EventHandler(Of EventArgs)
    Public Event FileNameStringChanged As EventHandler

    Public Enum EnumSelectionType
        FolderSelection
        SaveFile
        OpenFile
        DirectoryName = FolderSelection
        Directory = FolderSelection
        ExistingDirectory = FolderSelection
        [Select] = FolderSelection
        OpenFileDialog = OpenFile
        ExistingFile = OpenFile
        SelectOpenFile = OpenFile
        SaveFileDialog = SaveFile
    End Enum

    Private _SelectionType As EnumSelectionType = EnumSelectionType.OpenFile
    Private _InvalidFileNameColor As Color = Color.Salmon
    Private _ValidFileNameColor As Color = Color.LightGreen
    Private _FileFilter As String


    Public Property SelectionType As EnumSelectionType
        Get
            Return _SelectionType
        End Get
        Set(value As EnumSelectionType)
            ' Changing the mode does not recolour the box. The colour only follows the new mode
            ' after the text next changes.
            _SelectionType = value
        End Set
    End Property

    Public Property InvalidFileNameColor As Color
        Get
            Return _InvalidFileNameColor
        End Get
        Set(value As Color)
            _InvalidFileNameColor = value
            ApplyColor()
        End Set
    End Property

    Public Property ValidFileNameColor As Color
        Get
            Return _ValidFileNameColor
        End Get
        Set(value As Color)
            _ValidFileNameColor = value
            ApplyColor()
        End Set
    End Property

    Public Property FileFilter As String
        Get
            Return _FileFilter
        End Get
        Set(value As String)
            _FileFilter = value

        End Set
    End Property

    ''' <summary>
    ''' Returns  or sets the full file name described in the user input box.
    ''' </summary>
    ''' <value>File Name</value>
    ''' <remarks>The full file name or the full directory name is stored in this
    ''' Textbox.
    ''' </remarks>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property FileName As IO.FileInfo
        Get
            ' A new FileInfo is built on each read, and empty or illegal text makes it throw.
            Return New IO.FileInfo(TextBoxFileName.Text)
        End Get
        Set(ByVal value As IO.FileInfo)
            ' A Nothing value throws here before the text changes.
            TextBoxFileName.Text = value.FullName
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the string representing the full file name described in the user input box.
    ''' </summary>
    ''' <value>File Name String</value>
    ''' <remarks>The full file name or the full directory name is stored in this
    ''' Textbox.
    ''' </remarks>
    Public Property FileNameString As String
        Get
            Return TextBoxFileName.Text
        End Get
        Set(ByVal value As String)
            TextBoxFileName.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the object representing the full file name described in the user input box.
    ''' </summary>
    ''' <value>a directory info</value>
    ''' <remarks> The full file name or the full directory name is stored in this
    ''' Textbox.
    ''' </remarks>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property DirectoryName As IO.DirectoryInfo
        Get
            ' Like FileName, this builds a new object on each read and throws for empty text.
            Return New IO.DirectoryInfo(TextBoxFileName.Text)
        End Get
        Set(ByVal value As IO.DirectoryInfo)
            TextBoxFileName.Text = value.FullName
        End Set
    End Property

    Private Sub TextBoxFileName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFileName.TextChanged
        ApplyColor()
        ' Both events fire on every text change: typing, the browse dialogs, and values set
        ' through FileName, FileNameString or DirectoryName.
        RaiseEvent FileNameChanged(Me, EventArgs.Empty)
        RaiseEvent FileNameStringChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub ButtonBrowseFilename_Click(sender As Object, e As EventArgs) Handles ButtonBrowseFilename.Click
        Select Case SelectionType
            Case EnumSelectionType.FolderSelection
                Dim selectionForm As New FolderBrowserDialog

                selectionForm.SelectedPath = TextBoxFileName.Text
                If (selectionForm.ShowDialog = Windows.Forms.DialogResult.OK) Then
                    TextBoxFileName.Text = selectionForm.SelectedPath
                End If

            Case EnumSelectionType.OpenFile
                Dim selectionForm As New OpenFileDialog
                Dim InputData As FileInfo
                ' If the text is not a usable path, InitialDirectory stays unset and the dialog
                ' opens at its default location.
                Try
                    InputData = New FileInfo(TextBoxFileName.Text)
                    selectionForm.InitialDirectory = InputData.Directory.FullName
                Catch ex As Exception
                End Try
                selectionForm.FileName = TextBoxFileName.Text
                ' The filter takes "Description|pattern" pairs, such as "Text files|*.txt|All
                ' files|*.*". A malformed string makes this assignment throw.
                selectionForm.Filter = FileFilter

                ' Only OK writes back, so Cancel keeps the text and raises no change events.
                If (selectionForm.ShowDialog = Windows.Forms.DialogResult.OK) Then
                    TextBoxFileName.Text = selectionForm.FileName
                End If

            Case EnumSelectionType.SaveFile
                Dim selectionForm As New SaveFileDialog
                Dim InputData As FileInfo

                Try
                    InputData = New FileInfo(TextBoxFileName.Text)
                    selectionForm.InitialDirectory = InputData.Directory.FullName
                Catch ex As Exception
                End Try
                selectionForm.FileName = TextBoxFileName.Text
                selectionForm.Filter = FileFilter

                If (selectionForm.ShowDialog = Windows.Forms.DialogResult.OK) Then
                    TextBoxFileName.Text = selectionForm.FileName
                End If
        End Select
    End Sub
    Private Sub ApplyColor()
        Try
            Select Case _SelectionType
                Case EnumSelectionType.OpenFile
                    If New FileInfo(TextBoxFileName.Text).Exists Then
                        TextBoxFileName.BackColor = _ValidFileNameColor
                    Else
                        TextBoxFileName.BackColor = _InvalidFileNameColor
                    End If

                Case EnumSelectionType.FolderSelection
                    If New DirectoryInfo(TextBoxFileName.Text).Exists Then
                        TextBoxFileName.BackColor = _ValidFileNameColor
                    Else
                        TextBoxFileName.BackColor = _InvalidFileNameColor
                    End If

                Case EnumSelectionType.SaveFile
                    ' A save target need not exist yet. Only its containing directory must exist,
                    ' so "C:\data\new.txt" shows as valid when "C:\data" exists.
                    If New FileInfo(TextBoxFileName.Text).Directory.Exists Then
                        TextBoxFileName.BackColor = _ValidFileNameColor
                    Else
                        TextBoxFileName.BackColor = _InvalidFileNameColor
                    End If

            End Select
        Catch ex As Exception
            ' Reached when FileInfo rejects the text (empty or illegal characters) or when
            ' Directory is Nothing for a root path, so such text always shows the invalid colour.
            TextBoxFileName.BackColor = _InvalidFileNameColor
        End Try
    End Sub
    ''' <summary>
    ''' Setting the start text after InitializeComponent triggers ApplyColor, replacing the
    ''' designer's fixed Salmon with the colour for the application's base directory. Handlers the
    ''' host attaches later miss this first change.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TextBoxFileName.Text = AppDomain.CurrentDomain.BaseDirectory

    End Sub
End Class
End Namespace

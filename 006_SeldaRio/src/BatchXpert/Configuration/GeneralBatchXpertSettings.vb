Namespace BatchXpert.Configuration
''' <summary>
''' The installation-wide BatchXpert settings: languages, database connections, the configured
''' project and the installation folders. They are read from the XML file that the program's
''' appSettings key "GeneralBatchXpertSettings" names (default: GeneralBatchXpertSettings.xml in the
''' common application data folder of BatchXpert).
''' </summary>
Public Class GeneralBatchXpertSettings
    Inherits Settings.ApplicationXMLSettingsBase

    Private Shared _Instance As GeneralBatchXpertSettings

    Public Shared ReadOnly Property Instance As GeneralBatchXpertSettings
        Get
            If _Instance Is Nothing Then
                Dim settings As New GeneralBatchXpertSettings
                Dim file As String = System.Configuration.ConfigurationManager.AppSettings("GeneralBatchXpertSettings")
                If Not String.IsNullOrEmpty(file) Then settings.Filename = file
                settings.Load()
                _Instance = settings
            End If
            Return _Instance
        End Get
    End Property

    Public Sub New()
        Filename = IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "BatchXpert", "GeneralBatchXpertSettings.xml")
        AddPropertyToIgnore(GetType(GeneralBatchXpertSettings), NameOf(ProjectFile))
    End Sub

    Public Property SystemLanguage0 As String = "de-DE"
    Public Property SystemLanguage1 As String = "en-US"
    Public Property SystemLanguage2 As String = "fr-FR"
    Public Property StartupLanguage As String = "de-DE"
    Public Property BatchConfigConnection As String = "Data Source=.\SQLEXPRESS;Initial Catalog=BatchConfig;Integrated Security=True"
    Public Property BdeConnection As String = "Data Source=.\SQLEXPRESS;Initial Catalog=BDE;Integrated Security=True"
    ''' <summary>The configured project: a .bxproj project file or a GraphPic .gpp file.</summary>
    Public Property ProjectFileName As String = ""
    Public Property EngineeringPath As String = "C:\Daten\Engineering\"
    Public Property SDKPath As String = "C:\Program Files\BatchXpert\SDK\"
    Public Property DataBaseBackupPath As String = "C:\Daten\Backup\"

    ''' <summary>The project file that ProjectFileName names, or Nothing when it is no readable .bxproj file.</summary>
    Public ReadOnly Property ProjectFile As BatchXpertProjectFile
        Get
            If Not ProjectFileName.ToLower.EndsWith(".bxproj") OrElse Not IO.File.Exists(ProjectFileName) Then Return Nothing
            Return BatchXpertProjectFile.Load(ProjectFileName)
        End Get
    End Property
End Class
End Namespace

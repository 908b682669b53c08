Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BatchXpert.Configuration
''' <summary>
''' A BatchXpert project file (.bxproj): the languages of the project and its folders, relative to
''' the folder of the file.
''' </summary>
Public Class BatchXpertProjectFile

    <Category("Languages")> Public Property StartupLanguage As String = "de-DE"
    <Category("Languages")> Public Property SystemLanguage0 As String = "de-DE"
    <Category("Languages")> Public Property SystemLanguage1 As String = "en-US"
    <Category("Languages")> Public Property SystemLanguage2 As String = "fr-FR"
    <Category("Paths")> Public Property VisuDirectory As String = "Visu"

    ''' <summary>The file this project was loaded from or saved to.</summary>
    <XmlIgnore, Browsable(False)>
    Public Property FileName As String

    Public Shared Function Load(ByVal fileName As String) As BatchXpertProjectFile
        Using stream As New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
            Dim file As BatchXpertProjectFile = New XmlSerializer(GetType(BatchXpertProjectFile)).Deserialize(stream)
            file.FileName = fileName
            Return file
        End Using
    End Function

    Public Sub Save(ByVal fileName As String)
        Using stream As New IO.FileStream(fileName, IO.FileMode.Create)
            Dim serializer As New XmlSerializer(GetType(BatchXpertProjectFile))
            serializer.Serialize(stream, Me)
        End Using
        Me.FileName = fileName
    End Sub

    ''' <summary>The GraphPic project (.gpp) in the project's Visu folder, or Nothing when there is none.</summary>
    Public Function GetVisuProjectFile() As IO.FileInfo
        Dim visu As New IO.DirectoryInfo(IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(FileName)), VisuDirectory))
        If Not visu.Exists Then Return Nothing
        Return visu.GetFiles("*.gpp", IO.SearchOption.AllDirectories).FirstOrDefault
    End Function
End Class
End Namespace

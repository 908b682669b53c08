' Builds the list of cultures the application has resources for on the first call, and later calls
' return the same list instance. It draws from three sources in turn: the entry assembly's
' embedded ".resources" names, the assembly's neutral resources language, and subfolders of the
' application base directory named after cultures. Duplicates from different sources are added
' only once.
Imports System.Globalization
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Reflection

Namespace Localization
Public Class CultureDetector
  Inherits Resources.ResourceManager

  ''' <summary>
  ''' Shared cache, which stays Nothing until the first call fills it.
  ''' </summary>
  Private Shared Cultures As List(Of CultureInfo)

  Public Shared Function GetAvailableCultures() As List(Of CultureInfo)

    If Cultures IsNot Nothing Then Return Cultures

    Cultures = New List(Of CultureInfo)()

    Dim CurrentApp = Assembly.GetEntryAssembly
    Dim EmbeddedResources As String() = CurrentApp.GetManifestResourceNames

    For Each ResourceName As String In EmbeddedResources

      Try
        If ResourceName.ToLower.EndsWith(".resources") Then

          ' Takes the last dotted segment before the suffix, so "App.Strings.de.resources" gives
          ' "de"; a segment that CultureInfo rejects is skipped by the Catch.
          Dim CultureString As String = ResourceName.Remove(ResourceName.LastIndexOf(".resources"))
          CultureString = CultureString.Substring(CultureString.LastIndexOf(".") + 1)
          Dim Culture As New CultureInfo(CultureString)

          If Not Cultures.Contains(Culture) Then Cultures.Add(Culture)

        End If
      Catch ex As Exception
        Continue For
      End Try

    Next

    Dim NeutralCulture As CultureInfo = Resources.ResourceManager.GetNeutralResourcesLanguage(Assembly.GetEntryAssembly)

    ' The invariant culture is left out because it names no language.
    If Not NeutralCulture.Equals(CultureInfo.InvariantCulture) Then _
      If Not Cultures.Contains(NeutralCulture) Then Cultures.Add(NeutralCulture)

    For Each Directory As String In FileSystem.GetDirectories(AppDomain.CurrentDomain.BaseDirectory)

      Try

        ' Keeps the folder name, such as "fr-FR".
        Dim CultureStr As String = Path.GetFileName(Directory)
        ' Folders whose names GetCultureInfo rejects are skipped by the Catch.
        Dim Culture As CultureInfo = CultureInfo.GetCultureInfo(CultureStr)

        If Not Cultures.Contains(Culture) Then Cultures.Add(Culture)
      Catch
        Continue For
      End Try

    Next

    Return Cultures

  End Function

End Class
End Namespace

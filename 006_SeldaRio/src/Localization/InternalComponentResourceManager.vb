Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Resources

Namespace Localization
    Friend Class InternalComponentResourceManager
        Inherits ComponentResourceManager
        ''' <summary>
        ''' Its namespace qualifies the embedded resource name, and its assembly supplies the
        ''' satellite assemblies.
        ''' </summary>
        Private _contextTypeInfo As System.Type
        Private _neutralResourcesCulture As CultureInfo

        Sub New(ByVal t As System.Type)
            MyBase.New(t)
            _contextTypeInfo = t
        End Sub

        ''' <summary>
        ''' Falls back step by step: embedded stream for the UI culture, then a satellite for it,
        ''' then a satellite for its parent, then the entry assembly's neutral resources language.
        ''' For example, de-AT with only a de satellite yields de.
        ''' </summary>
        Public Function GetAplicableCulture() As CultureInfo
            Dim _UICulture As CultureInfo = My.Application.UICulture
            Dim ResourceFileName As String = Me.GetResourceFileName(_UICulture)
            Dim manifestResourceStream As Stream = Assembly.GetEntryAssembly().GetManifestResourceStream(_contextTypeInfo, ResourceFileName)
            If (manifestResourceStream Is Nothing) Then
                Try
                    ' GetSatelliteAssembly throws when no satellite exists, so reaching the Return
                    ' shows the culture is usable.
                    Dim satelliteContractVersion As Assembly = Me._contextTypeInfo.Assembly.GetSatelliteAssembly(_UICulture)
                    Return _UICulture
                Catch ex As Exception
                    If _UICulture.IsNeutralCulture Then
                        Return ResourceManager.GetNeutralResourcesLanguage(Assembly.GetEntryAssembly())
                    Else
                        _UICulture = _UICulture.Parent
                        Try
                            Dim ParentContractVersion As Assembly = Me._contextTypeInfo.Assembly.GetSatelliteAssembly(_UICulture)
                            Return _UICulture
                        Catch ex1 As Exception

                            Return ResourceManager.GetNeutralResourcesLanguage(Assembly.GetEntryAssembly())
                        End Try
                    End If
                End Try
            Else
                ' Only the stream's existence mattered, so it is released at once.
                manifestResourceStream.Dispose()
                Return _UICulture
            End If
        End Function

        Protected Overrides Function InternalGetResourceSet(ByVal culture As CultureInfo, ByVal createIfNotExists As Boolean, ByVal tryParents As Boolean) As ResourceSet
            Dim resourceFileName As String = Me.GetResourceFileName(culture)
            Dim myAssembly As Assembly = Assembly.GetEntryAssembly()
            Dim manifestResourceStream As Stream = myAssembly.GetManifestResourceStream(_contextTypeInfo, resourceFileName)
            If (Not (manifestResourceStream) Is Nothing) Then
                ' A fresh ResourceSet is built from the embedded stream on each call.
                Return New ResourceSet(manifestResourceStream)
            End If
            ' Nothing is embedded for this culture, so the base class searches satellites and, if
            ' tryParents is set, parent cultures.
            Return MyBase.InternalGetResourceSet(culture, createIfNotExists, tryParents)
        End Function
    End Class
End Namespace

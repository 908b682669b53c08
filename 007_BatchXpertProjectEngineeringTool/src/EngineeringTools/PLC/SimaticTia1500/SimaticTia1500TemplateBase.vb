' Lets template classes load a text template by file name. A copy in the engineering installation
' folder comes first, then one in the SDK folder, then the resource embedded in the executing
' assembly.
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.PLC.SimaticTia1500
Imports SeldaRio.BatchXpert.Environment

Namespace EngineeringTools.PLC.SimaticTia1500
    Public Class SimaticTia1500TemplateBase


        Public Sub New()
        End Sub
        Public Shared ReadOnly Property TemplatePath As String
            Get
                Return IO.Path.Combine(BxInstallation.GetEngineeringPath(), "Simatic TIA 1500 Templates")
            End Get
        End Property


        ''' <summary>
        ''' Disk copies must carry the full resource name, which is the runtime type's namespace
        ''' plus a dot plus FileName, so a subclass in another namespace looks for different names.
        ''' If no file and no resource exists, the resource stream is Nothing and the StreamReader
        ''' constructor throws.
        ''' </summary>
        Protected Function GetTemplateFile(FileName As String) As String
            Dim localAssemblyPath = Reflection.Assembly.GetExecutingAssembly()


            Dim ResourceName = Me.GetType().Namespace & "." & FileName

            Dim FilePathInEngineering = IO.Path.Combine(TemplatePath, ResourceName)
            Dim FilePathInSDK = IO.Path.Combine(BxInstallation.GetBatchXpertSDKPath(), "Simatic TIA 1500 Templates", ResourceName)
            If IO.File.Exists(FilePathInEngineering) Then
                Return IO.File.ReadAllText(FilePathInEngineering)
            ElseIf IO.File.Exists(FilePathInSDK) Then
                Return IO.File.ReadAllText(FilePathInSDK)
            Else
                Using reader As New IO.StreamReader(localAssemblyPath.GetManifestResourceStream(ResourceName))
                    Return reader.ReadToEnd()
                End Using
            End If
        End Function

    End Class
End Namespace

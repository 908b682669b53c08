' Loads the text of a Simatic V5.x template by name. It first looks for an override file in the
' engineering templates folder, then in the SDK templates folder, and finally falls back to the
' resource embedded in the assembly. Derived generators call GetTemplateFile.
Imports System.IO
Imports System.Reflection

Namespace EngineeringTools.PLC.SimaticV5

    Public Class SimaticV5xTemplateBase

        Public Shared ReadOnly Property TemplatePath As String
            Get
                Return IO.Path.Combine(SeldaRio.BatchXpert.Environment.BxInstallation.GetEngineeringPath(), "Simatic V5x Templates")
            End Get
        End Property

        Protected Function GetTemplateFile(ByVal FileName As String) As String
            Dim CurrentAssembly As Assembly = Assembly.GetExecutingAssembly()
            ' The name is prefixed with the runtime type's namespace. An override file on disk
            ' must therefore carry this full dotted name, not just FileName.
            Dim ResourceName As String = Me.GetType().Namespace & "." & FileName
            'if the file exists in the program directory use that file instead of the compiled ressource
            Dim FileInProgramFolder As String = IO.Path.Combine(SimaticV5xTemplateBase.TemplatePath, ResourceName)
            Dim FileinProgramInSDKFolder As String = Path.Combine(SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertSDKPath(), "Simatic V5x Templates", ResourceName)
            ' The engineering folder is checked first, so a file placed there takes precedence
            ' over both the SDK copy and the embedded resource.
            If File.Exists(FileInProgramFolder) Then
                Return File.ReadAllText(FileInProgramFolder)
            ElseIf File.Exists(FileinProgramInSDKFolder) Then
                Return File.ReadAllText(FileinProgramInSDKFolder)
            Else
                ' If no resource has this name, GetManifestResourceStream returns Nothing and the
                ' StreamReader constructor throws.
                Using Reader As New StreamReader(CurrentAssembly.GetManifestResourceStream(ResourceName))
                    Return Reader.ReadToEnd()
                End Using
            End If
        End Function

    End Class

End Namespace

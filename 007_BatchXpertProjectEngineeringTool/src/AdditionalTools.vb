' Supplies an engineering panel whose button starts the SDK's database update file compiler as a
' separate process.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports SeldaRio.BaseClass
Imports SeldaRio.BatchXpert.Data
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.BatchXpert.Utils
Imports SeldaRio.DataTypes.BatchXpert
Imports SeldaRio.Forms
Imports SeldaRio.Forms.Dialogs
Imports SeldaRio.Helpers

Partial Public Class AdditionalTools
    Inherits EngineeringControlBase

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub ButtonSqlUpdateFileCompiler_Click(sender As Object, e As EventArgs) Handles ButtonSqlUpdateFileCompiler.Click
        ' The SDK path is joined to the executable name with no separator, so that path must
        ' already end with one; Process.Start returns without waiting for the compiler to exit.
        Process.Start(BxInstallation.GetBatchXpertSDKPath() & "BatchXpert DB Update File Compiler.exe")
    End Sub
End Class

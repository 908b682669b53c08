' Groups the data block and TransIO settings objects under the Simatic category of a property
' grid. The constructor creates both, so neither starts as Nothing.
Imports System.ComponentModel

Namespace EngineeringTools.PLC.SimaticTia1500
    Public Class SimaticTIA1500Settings
        Inherits Component

        Sub New()
            Me.DataBlockSettings = New SimaticTIA1500DataBlockSettings
            Me.TransIOSettings = New SimaticTIA1500TransIOSettings

        End Sub
        <Category("Simatic")>
        Public Property DataBlockSettings As SimaticTIA1500DataBlockSettings

        <Category("Simatic")>
        Public Property TransIOSettings As SimaticTIA1500TransIOSettings


    End Class
End Namespace

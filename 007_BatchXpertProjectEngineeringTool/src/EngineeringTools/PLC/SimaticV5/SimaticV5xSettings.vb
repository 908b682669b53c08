' Groups the data block and TransIO settings for Simatic V5.x under one property-grid category;
' the constructor creates both.
Imports System.ComponentModel

Namespace EngineeringTools.PLC.SimaticV5
Public Class SimaticV5xSettings
    Inherits Component

    Sub New()
        DataBlockSettings = New SimaticV5xDataBlockSettings
        ' The TransIO settings use the TIA 1500 settings type.
        TransIOSettings = New SimaticTia1500.SimaticTIA1500TransIOSettings
    End Sub

    <Category("Simatic V5.x")>
    Public Property DataBlockSettings() As SimaticV5xDataBlockSettings

    <Category("Simatic V5.x")>
    Public Property TransIOSettings() As SimaticTia1500.SimaticTIA1500TransIOSettings

End Class
End Namespace

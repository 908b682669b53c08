' Holds the TransIO generation options. The ExpandableObjectConverter lets a property grid expand
' the object, and ToString returns an empty string so the collapsed row shows no type name.
Imports System.ComponentModel

Namespace EngineeringTools.PLC.SimaticTia1500
    <System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class SimaticTIA1500TransIOSettings
        Public Overrides Function ToString() As String
            Return ""
        End Function

        Sub New()
            Me.IncludeActuatorFeedBackSettings = True
        End Sub

        <Description("Add automatic Actuator Feedback Active settings according to configuration. FB1Active and FB2Active are set automatically")>
        Property IncludeActuatorFeedBackSettings As Boolean

    End Class
End Namespace

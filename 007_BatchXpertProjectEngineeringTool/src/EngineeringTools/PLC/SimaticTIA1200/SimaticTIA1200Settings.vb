Imports System.ComponentModel

Namespace EngineeringTools.PLC.SimaticTIA1200

Public Class SimaticTIA1200Settings
    Inherits Component

#Region "Properties"
    ''' <summary>
    ''' Groups this entry under one heading in the property grid.
    ''' </summary>
    <Category("Simatic TIA Portal")>
    Public Property SymbolicSettings As New SimaticTIASymbolicSettings
#End Region

End Class
<ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
Public Class SimaticTIASymbolicSettings
    ''' <summary>
    ''' Off by default, so actuators produce only their output tag.
    ''' </summary>
    Public Property GenerateActFeedbacks As Boolean = False
    ''' <summary>
    ''' Returns an empty string so the expandable property shows no type name as its value text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function
End Class

End Namespace

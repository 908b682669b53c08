' Holds number offsets for alarm, warning and operator message areas: one per PLC and one per
' module kind, with each default set by a property initializer. The class carries no logic of its
' own. The Description and Category attributes group the values for a property grid, and the type
' converter lets a host object show the whole set as one expandable entry, labelled by ToString.
Imports System.ComponentModel

Namespace EngineeringTools.HMI

    ''' <summary>
    ''' ExpandableObjectConverter makes a property grid draw this object as a collapsible node whose
    ''' children are the public properties below, and the collapsed row shows the ToString text.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class AlarmMessageSettings

        ''' <summary>
        ''' The default of 10000 is above every module offset default here, the highest of which is
        ''' 8256 for Fc warnings.
        ''' </summary>
        <Description("Offset of the beginning of the Messages of the respective PLC. Each PLC has its own Message area which are offset by this value"),
        Category("General")>
        Public Property OffsetPLC As Integer = 10000


        <Description("Offset of the beginning of the Messages related to the respective Control Module"),
        Category("Alarm Messages")>
        Public Property OffsetActAlarms As Integer = 0


        <Description("Offset of the beginning of the Messages related to the respective Control Module"),
        Category("Alarm Messages")>
        Public Property OffsetDInAlarms As Integer = 2000


        <Description("Offset of the beginning of the Messages related to the respective Control Module"),
        Category("Alarm Messages")>
        Public Property OffsetAInAlarms As Integer = 4000

        <Description("Offset of the beginning of the Messages related to the respective Control Module"),
        Category("Alarm Messages")>
        Public Property OffsetPidAlarms As Integer = 6000

        <Description("Offset of the beginning of the Messages related to the respective Control Module"),
        Category("Alarm Messages")>
        Public Property OffsetCntAlarms As Integer = 5000

        <Description("Offset of the beginning of the Messages related to the respective Control Module"),
        Category("Alarm Messages")>
        Public Property OffsetUnitAlarms As Integer = 7000

        <Description("Offset of the beginning of the Messages related to the respective Control Module"),
        Category("Alarm Messages")>
        Public Property OffsetMsgAlarms As Integer = 7400


        <Description("Offset of the beginning of the Warning related to the respective Control Module"),
        Category("Warning/Operator Messages")>
        Public Property OffsetAInWarning As Integer = 4480

        <Description("Offset of the beginning of the Warning related to the respective Control Module"),
        Category("Warning/Operator Messages")>
        Public Property OffsetPidWarning As Integer = 6320

        <Description("Offset of the beginning of the Warning related to the respective Control Module"),
        Category("Warning/Operator Messages")>
        Public Property OffsetCntWarning As Integer = 5320

        <Description("Offset of the beginning of the Warning related to the respective Control Module"),
        Category("Warning/Operator Messages")>
        Public Property OffsetUnitWarning As Integer = 7160

        <Description("Offset of the beginning of the Warning related to the respective Control Module"),
        Category("Warning/Operator Messages")>
        Public Property OffsetMsgWarning As Integer = 7656

        <Description("Offset of the beginning of the Warning related to the respective Control Module"),
        Category("Alarm Messages")>
        Public Property OffsetFcAlarms As Integer = 8000

        <Description("Offset of the beginning of the Warning related to the respective Control Module"),
        Category("Warning/Operator Messages")>
        Public Property OffsetFcWarnings As Integer = 8256

        Public Overrides Function ToString() As String
            Return "Alarm and Warning Offsets"
        End Function

    End Class

End Namespace

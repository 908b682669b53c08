' Holds the per-type module counts, the symbol-naming switch and a replacement character as one
' settings object. The type-converter attribute lets it appear as a single expandable node in a
' property grid. Each value is an auto-property with a default and no validation. ToString is
' overridden so the collapsed node shows no text.
Namespace EngineeringTools.PLC.SimaticTia1500

    ''' <summary>
    ''' ExpandableObjectConverter makes a PropertyGrid show this object's public properties as child
    ''' rows beneath the property that holds it, so they can be edited in place.
    ''' </summary>
    <ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))>
    Public Class SimaticTIA1500DataBlockSettings

        ''' <summary>
        ''' Every AmountXxxInDB property is a plain Integer with no range check, so zero, negative
        ''' or very large values are stored unchanged. Each one repeats the same Description text,
        ''' which a property grid shows as help, and the same Category, which groups all of them
        ''' under one heading.
        ''' </summary>
        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public Property AmountActInDB As Integer = 200

        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public Property AmountDInInDB As Integer = 200

        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public Property AmountPIDInDB As Integer = 100

        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public Property AmountAInInDB As Integer = 100

        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public Property AmountCntInDB As Integer = 100

        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public Property AmountMsgInDB As Integer = 100

        ''' <summary>
        ''' This auto-property is ReadOnly, so it can only be assigned by its initializer or a
        ''' constructor. A property grid shows it greyed out at 500 and does not let the user edit
        ''' it.
        ''' </summary>
        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public ReadOnly Property AmountValxInDB As Integer = 500

        ''' <summary>
        ''' The default here is 256, unlike the round 100 or 200 used by most other counts.
        ''' </summary>
        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public Property AmountSwitchInDB As Integer = 256

        ''' <summary>
        ''' The default of 32 is the smallest of the count defaults apart from AmountFCInDB.
        ''' </summary>
        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public Property AmountPolygonInDB As Integer = 32

        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public Property AmountMaterialInDB As Integer = 100

        <ComponentModel.Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        <System.ComponentModel.Category("Simatic V5.x Data-block Settings")>
        Public Property AmountFCInDB As Integer = 20

        ''' <summary>
        ''' This property has no Category attribute, so a property grid lists it under its default
        ''' Misc group rather than with the count settings above.
        ''' </summary>
        <ComponentModel.Description("If True the Structure names for each Module will be named after the Modules Symbol. If False the default BatchXpert Notation (Act1,Act2,DIn125,...) is used")>
        Public Property GenerateSymbolNames As Boolean = False

        ''' <summary>
        ''' The default is an underscore, written as a Char literal with the c suffix. Without
        ''' Description or Category attributes, it shows under Misc with no help text.
        ''' </summary>
        Public Property InvalidSymbolicCharReplacement As Char = "_"c

        ''' <summary>
        ''' TypeConverter.ConvertTo falls back on ToString for string output. Returning an empty
        ''' string here makes the expandable parent row show a blank value instead of the default
        ''' fully qualified type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return ""
        End Function

    End Class

End Namespace

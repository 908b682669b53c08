' Holds the per-module-type counts and symbol naming options for Simatic V5.x control module data
' blocks, grouped so they can be edited as one nested object in a property grid. Each count is a
' plain auto-property with a default. One count is exposed read-only. The empty ToString keeps the
' collapsed node's value column blank.
Imports System.ComponentModel

Namespace EngineeringTools.PLC.SimaticV5

    ''' <summary>
    ''' ExpandableObjectConverter makes a PropertyGrid show this object as a collapsible node whose
    ''' child properties can be edited in place, instead of a single uneditable text value.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> Public Class SimaticV5xDataBlockSettings

#Region "Category Simatic V5.x Data-block Settings"

        ''' <summary>
        ''' Each count defaults to a fixed number of module instances. Nothing in this class limits
        ''' the range, so zero, negative or values above the 500 mentioned in the warning are stored
        ''' as given.
        ''' </summary>
        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public Property AmountActInDB As Integer = 500

        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public Property AmountDInInDB As Integer = 500

        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public Property AmountPIDInDB As Integer = 180

        ''' <summary>
        ''' The defaults differ per type (500, 180, 480, 320, 256, 32, 100), and only the actuator,
        ''' digital input and Valx counts sit at the 500 threshold named in the description.
        ''' </summary>
        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public Property AmountAInInDB As Integer = 480

        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public Property AmountCntInDB As Integer = 320
        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public Property AmountMsgInDB As Integer = 320
        ''' <summary>
        ''' Backing field for the read-only Valx count. It is initialised to 500 and no setter is
        ''' exposed.
        ''' </summary>
        Private _AmountValxInDB As Integer = 500
        ''' <summary>
        ''' With no setter, a property grid shows this entry greyed out, and callers outside the
        ''' class can only read it.
        ''' </summary>
        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public ReadOnly Property AmountValxInDB As Integer
            Get
                Return _AmountValxInDB
            End Get
        End Property

        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public Property AmountSwitchInDB As Integer = 256

        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public Property AmountPolygonInDB As Integer = 32

        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public Property AmountMaterialInDB As Integer = 100

        <Category("Simatic V5.x Data-block Settings"),
         Description("The amount of the respective control module type will be generated in the Control module data-block of the PLC. WARNING! the Simatic Manager has problems when handling datablocks that contain large amounts of modules (>500)")>
        Public Property AmountFCInDB As Integer = 100

        ''' <summary>
        ''' This has a Description but no Category, so a categorised property grid lists it apart
        ''' from the data-block counts.
        ''' </summary>
        <Description("If True the Structure names for each Module will be named after the Modules Symbol. If False the default BatchXpert Notation (Act1,Act2,DIn125,...) is used")>
        Public Property GenerateSymbolNames As Boolean = False
        ''' <summary>
        ''' Has neither Category nor Description. It defaults to an underscore, and nothing in this
        ''' class reads it.
        ''' </summary>
        Public Property InvalidSymbolicCharReplacement As Char = "_"c

#End Region

#Region " Overrides "

        ''' <summary>
        ''' Returns an empty string so the expandable node's value column stays blank. Without this
        ''' override the converter would display the type name, since the default conversion to
        ''' String uses ToString.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return ""
        End Function

#End Region

    End Class

End Namespace

Namespace EngineeringTools.PLC
''' <summary>
''' The help of the Simatic V5.x and TIA Portal 1500 source generators.
''' </summary>
Public Class SimaticV5xHelp
    Inherits ToolHelpForm

    Public Sub New()
        MyBase.New(
            "Choose the PLC, the module types and the output folder, then generate:",
            "",
            "Symbolic: the symbol table 'PLC<n> Symbolic.sdf' with the IO address of every module that has one, to import into the symbol editor.",
            "Data blocks: one source 'PLC<n> ACT.awl', 'PLC<n> DIn.awl', ... per module type, one entry per module number up to the amount in the settings; numbers without a module are written as 'Spare'.",
            "TransIO: the sources that copy the IO of actuators, digital and analog inputs and regulators to and from their data blocks.",
            "Alarm groups: 'PLC<n> AlarmGroups.awl' with the modules assigned to each unit.",
            "",
            "The sources are made from templates. 'Copy default templates' copies those of the SDK into the template folder shown; templates found there are used before the built-in ones.")
    End Sub
End Class
End Namespace

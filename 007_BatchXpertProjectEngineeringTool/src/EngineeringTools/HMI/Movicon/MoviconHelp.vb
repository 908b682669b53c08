Namespace EngineeringTools.HMI.Movicon
''' <summary>
''' The help of the Movicon generator.
''' </summary>
Public Class MoviconHelp
    Inherits ToolHelpForm

    Public Sub New()
        MyBase.New(
            "Choose the PLC, the module types and the output folder, then generate:",
            "",
            "Alarms: the alarm texts of the modules and the variable list of their alarm words, to import into the Movicon project.",
            "Control module texts: the text lists of the modules of each type.",
            "Process texts: the text lists of the phases, recipes, properties and parameters of the units, in one file each or one set per unit (see the settings).")
    End Sub
End Class
End Namespace

Namespace EngineeringTools.PLC
''' <summary>
''' The help of the TIA Portal 1200 symbol table generator.
''' </summary>
Public Class SimatictiaHelp
    Inherits ToolHelpForm

    Public Sub New()
        MyBase.New(
            "Choose the PLC, the module types and the output folder, then generate the symbol table:",
            "",
            "'PLC<n> Symbolic.xlsx' lists a tag for the IO address of every module that has one, to import as a PLC tag table in the TIA Portal.",
            "With 'GenerateActFeedbacks' in the settings, the feedback inputs of the actuators are listed too.")
    End Sub
End Class
End Namespace

Namespace EngineeringTools.HMI.GraphPic8
''' <summary>
''' The help of the GraphPic 8 trend configuration generator.
''' </summary>
Public Class GraphPic8TrendConfigHelp
    Inherits ToolHelpForm

    Public Sub New()
        MyBase.New(
            "Choose the PLC, the module types and the output folder, then generate the trend configuration:",
            "",
            "'MRSConfig.xml' gets a trend variable for every analog module (analog inputs, regulators, counters, frequency converters), and a view file is written for each module and each unit.",
            "When an existing configuration is chosen, its variables are kept and the new ones are added; otherwise the default template is used.",
            "The colours and recording settings of the variables come from the settings, by engineering unit.")
    End Sub
End Class
End Namespace

Imports System.ComponentModel

Namespace EngineeringTools.HMI.GraphPic8
''' <summary>
''' Trend defaults chosen by the unit of measurement of an analog value.
''' </summary>
Public Class GraphPic8Settings

    ''' <summary>
    ''' Set the selected standard colors to the analog values
    ''' </summary>
    <Description("Set the selected standard colors to the analog values")>
    <Category("Trend configuration")>
    Public Property SetStandardColors As Boolean = True

    ''' <summary>
    ''' Standard colors that will be preset depending on the Unit of measurement on the analog values.
    ''' This color will appear as preset standard color in the standard GraphPic Measurement viewer
    ''' </summary>
    <Description("Standard colors that will be preset depending on the Unit of measurement on the analog values. This color will appear as preset standard color in the standard GraphPic Measurement viewer")>
    <Category("Trend configuration")>
    Public Property DefaultTrendColors As New List(Of TrendColorMapping)


    ''' <summary>
    ''' Standard Minimum and Maximum that will be preset depending on the Unit of measurement on the analog values.
    ''' </summary>
    <Description("Standard Minimum and Maximum that will be preset depending on the Unit of measurement on the analog values.")>
    <Category("Trend configuration")>
    Public Property DefaultTrendSettings As New List(Of TrendDefaultSettingsMapping)


    ''' <summary>
    ''' If set to 'TRUE' only configured analog control modules will be generated to the Trend configuration file. If 'FALSE', all modules (even if not yet configured) will 
    ''' be generated. All not configured modules will be generated with empty name.
    ''' If activated, this setting can help to lower the load for trend recording of the system, since only existing values are recorded
    ''' </summary>
    <Description("If set to 'TRUE' only configured analog control modules will be generated to the Trend configuration file. If 'FALSE', all modules (even if not yet configured) will be generated. All not configured modules will be generated with empty name. If activated, this setting can help to lower the load for trend recording of the system, since only existing values are recorded")>
    <Category("Trend configuration")>
    Public Property GenerateOnlyExistingModules As Boolean = True


    ''' <summary>
    ''' The lists are created by their initializers before this body runs, so the presets are added
    ''' to empty lists.
    ''' </summary>
    Public Sub New()

        DefaultTrendColors.Add(New TrendColorMapping With {.UoM = "°C", .Color = Color.Red})
        DefaultTrendColors.Add(New TrendColorMapping With {.UoM = "bar", .Color = Color.Blue})
        ' The flow units hl/h, kg/h and l/h all share green.
        DefaultTrendColors.Add(New TrendColorMapping With {.UoM = "hl/h", .Color = Color.Green})
        DefaultTrendColors.Add(New TrendColorMapping With {.UoM = "kg/h", .Color = Color.Green})
        DefaultTrendColors.Add(New TrendColorMapping With {.UoM = "l/h", .Color = Color.Green})


        ' Only °C and % get a preset range. Entries added here do not set RecordingCycleTime, so
        ' they keep the two-minute default.
        DefaultTrendSettings.Add(New TrendDefaultSettingsMapping With {.UoM = "°C", .Max = 105, .Min = 0.0, .Hysteresis = 0.1})
        DefaultTrendSettings.Add(New TrendDefaultSettingsMapping With {.UoM = "%", .Max = 100, .Min = 0.0, .Hysteresis = 0.5})
    End Sub
    <Serializable>
    Public Class TrendColorMapping


        Public Property UoM As String

        Public Property Color As Color


        ''' <summary>
        ''' Returning the unit lets a list of mappings show each entry by its unit.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return UoM
        End Function

    End Class

    <Serializable>
    Public Class TrendDefaultSettingsMapping


        Public Property UoM As String

        Public Property Max As Double = 100
        Public Property Min As Double = 0
        ''' <summary>
        ''' These values apply to any mapping that does not set its own, e.g. Min 0, Max 100,
        ''' Hysteresis 1.5.
        ''' </summary>
        Public Property Hysteresis As Double = 1.5

        ''' <summary>
        ''' TimeSpan(hours, minutes, seconds), so the default recording cycle is 2 minutes.
        ''' </summary>
        Public Property RecordingCycleTime As New TimeSpan(0, 2, 0)


        Public Overrides Function ToString() As String
            Return UoM
        End Function

    End Class

End Class
End Namespace

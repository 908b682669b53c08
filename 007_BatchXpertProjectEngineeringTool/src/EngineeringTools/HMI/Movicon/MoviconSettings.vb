' Holds two settings on a component: whether unit text lists go into one file or one file per
' unit, and which module naming scheme to use.
Namespace EngineeringTools.HMI.Movicon
Public Class MoviconSettings
    Inherits System.ComponentModel.Component
    Public Enum UnitTextListStyle
        AllUnitsInOneFile = 0
        OneFileForEachUnit = 1
    End Enum
    Public Enum ModuleNamingSchemeOptions
        ThreeDigits = 0
        FourDigit = 1
    End Enum
    ''' <summary>
    ''' The initializer replaces the enum's zero value, AllUnitsInOneFile, so a new instance starts
    ''' with one file per unit.
    ''' </summary>
    Public Property UnitTextlistGenerationStyle As UnitTextListStyle = UnitTextListStyle.OneFileForEachUnit
    Public Property ModuleNamingScheme As ModuleNamingSchemeOptions = ModuleNamingSchemeOptions.ThreeDigits
End Class
End Namespace

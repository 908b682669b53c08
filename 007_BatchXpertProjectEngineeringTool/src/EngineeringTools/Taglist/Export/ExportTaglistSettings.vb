' Holds export options as a component: whether IO addresses are exported and which tag-list format
' version is written, by default the most recent one.
Namespace EngineeringTools.Taglist.Export
Public Class ExportTaglistSettings
    Inherits System.ComponentModel.Component

    Public Property ExportIOAdress As Boolean = True
    Public Property ExportTaglistVersion As EnumExportTaglistVersion = EnumExportTaglistVersion.MostRecent

    Public Enum EnumExportTaglistVersion
        MostRecent
        TaglistV04
        TaglistV05
        TaglistV06
        TaglistV07
        TaglistV08
    End Enum
End Class
End Namespace

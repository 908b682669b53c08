Namespace BatchXpert.DataBase.BatchConfiguration.ControlModules
''' <summary>
''' A control module of a PLC, one row of its module type's table (BC_ACT, BC_DIN, ...); Parent
''' is its PLC.
''' </summary>
Public MustInherit Class DatabaseControlModuleBase
    Inherits BatchConfigObject
End Class

Public Class Act
    Inherits DatabaseControlModuleBase
End Class

Public Class DIn
    Inherits DatabaseControlModuleBase
End Class

Public Class AIn
    Inherits DatabaseControlModuleBase
End Class

Public Class PID
    Inherits DatabaseControlModuleBase
End Class

Public Class Counter
    Inherits DatabaseControlModuleBase
End Class

Public Class Msg
    Inherits DatabaseControlModuleBase
End Class

Public Class Switch
    Inherits DatabaseControlModuleBase
End Class
End Namespace

Namespace BatchXpert.DataBase
''' <summary>
''' How the value of an analog module reaches the PLC (IO_TYPE of BC_AIN and BC_PID).
''' </summary>
Public Enum EnumControlModuleIOType
    NoCategory = 0
    S7Compatible = 1
    FullRange = 2
    S7PT100 = 3
    IO_Hart = 4
    IO_ProfibusDP = 5
    Communication = 6
End Enum
End Namespace

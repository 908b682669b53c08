Namespace BatchXpert.DataBase
''' <summary>The type of a parameter's value (TYPE of BC_PARAMS); other types keep their number.</summary>
Public Enum EnumParameterType
    NONE = 0
    [ENUM] = 1
End Enum

''' <summary>How the HMI shows a parameter (VISU_TYPE of BC_PARAMS); other kinds keep their number.</summary>
Public Enum EnumParameterVisuType
    NONE = 0
End Enum
End Namespace

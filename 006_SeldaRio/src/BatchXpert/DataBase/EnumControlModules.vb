Namespace BatchXpert.DataBase
''' <summary>
''' The control module types of BatchConfig. The project names each type in several ways; every
''' spelling of one type shares its value, so they compare equal.
''' </summary>
Public Enum EnumControlModules
    All = 0
    Action = 1
    Acts = Action
    Actuator = Action
    ActuatorModule = Action
    CONTROLMODULE_ACTUATOR = Action
    Act = Action
    DI = 2
    DIns = DI
    DigitalIn = DI
    DigitalInput = DI
    DigitalInputs = DI
    DigitalInputModule = DI
    CONTROLMODULE_BINARY_INPUT = DI
    DIn = DI
    AI = 3
    AIns = AI
    AnalogIn = AI
    AnalogInput = AI
    AnalogInputs = AI
    AnalogInputModule = AI
    CONTROLMODULE_ANALOG_INPUT = AI
    AIn = AI
    PIDController = 4
    REG = PIDController
    Regulator = PIDController
    PID = PIDController
    RegulatorModule = PIDController
    CONTROLMODULE_REGULATOR = PIDController
    Cnt = 5
    Counter = Cnt
    Constant = Cnt
    CounterModule = Cnt
    EventCounter = Cnt
    CONTROLMODULE_COUNTER = Cnt
    Message = 6
    CONTROLMODULE_MESSAGE = Message
    Msg = Message
    Switch = 7
    VALUEX = 8
    AnalogAlarm = VALUEX
    ValX = VALUEX
    ContentMeasure = VALUEX
    Ply = 9
    Polygone = Ply
    Polygon = Ply
    PolygonTable = Ply
    Mat = 10
    Material = Mat
    MM = Mat
    MaterialModule = Mat
    Matrix = Mat
    Factor = 11
    FC = Factor
    FCon = Factor
    FrequencyConverter = Factor
    MFCConvertor = Factor
    Unit = 12
    UnitModule = Unit
    UnitProcedure = Unit
    CONTROLMODULE_PHASEBASED_UNIT = Unit
End Enum
End Namespace

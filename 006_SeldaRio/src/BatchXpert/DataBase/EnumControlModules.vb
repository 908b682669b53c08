Namespace BatchXpert.DataBase
''' <summary>
''' The control module types of BatchConfig. The project names each type in several ways; every
''' spelling of one type shares its value, so they compare equal.
''' </summary>
Public Enum EnumControlModules
    All = 0
    Action = 1
    Acts = Action
    Act = Action
    Actuator = Action
    ActuatorModule = Action
    CONTROLMODULE_ACTUATOR = Action
    DIn = 2
    DI = DIn
    DIns = DIn
    DigitalIn = DIn
    DigitalInput = DIn
    DigitalInputs = DIn
    DigitalInputModule = DIn
    CONTROLMODULE_BINARY_INPUT = DIn
    AI = 3
    AIn = AI
    AIns = AI
    AnalogIn = AI
    AnalogInput = AI
    AnalogInputs = AI
    AnalogInputModule = AI
    CONTROLMODULE_ANALOG_INPUT = AI
    AnalogInput_Range = AI
    PIDController = 4
    PID = PIDController
    REG = PIDController
    Regulator = PIDController
    AnalogOutput_Range = PIDController
    RegulatorModule = PIDController
    CONTROLMODULE_REGULATOR = PIDController
    Cnt = 5
    AnalogOutput = Cnt
    Constant = Cnt
    Counter = Cnt
    CounterModule = Cnt
    EventCounter = Cnt
    CONTROLMODULE_COUNTER = Cnt
    Msg = 6
    Message = Msg
    CONTROLMODULE_MESSAGE = Msg
    Pump = Msg
    Switch = 7
    Relay = Switch
    VALUEX = 8
    AnalogAlarm = VALUEX
    ValX = VALUEX
    ProcessValue = VALUEX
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
    DigitalInputBIV = Factor
    FC = Factor
    FCon = Factor
    FrequencyConverter = Factor
    MFCConvertor = Factor
    Unit = 12
    Groupdriver = Unit
    UnitModule = Unit
    UnitProcedure = Unit
    CONTROLMODULE_PHASEBASED_UNIT = Unit
End Enum
End Namespace

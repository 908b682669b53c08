Namespace BatchXpert.Localization
''' <summary>
''' The three text slots of BatchXpert (TEXT_0, TEXT_1, TEXT_2); every name of a slot shares its value.
''' </summary>
Public Enum EnumLanguageID
    LANGUAGE_0 = 0
    German = 0
    CN = 0
    LANGUAGE_1 = 1
    English = 1
    UK = 1
    LANGUAGE_2 = 2
    French = 2
    DE = 2
End Enum
End Namespace

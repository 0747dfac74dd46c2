''' <summary>
''' The languages of the user interface. The number selects the string table: resource "str" &amp;
''' (language * 10000 + type + number), see LanguageController.
''' </summary>
Public Enum eLanguages As Short
    NLD = 0
    ENU = 1
    DEU = 2
    FRA = 3
    PLK = 4
End Enum

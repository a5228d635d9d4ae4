''' <summary>
''' Two view modes, wizard and report, with fixed numeric values.
''' </summary>
Public Enum ViewType
    Wizard = 0
    Report = 1
End Enum

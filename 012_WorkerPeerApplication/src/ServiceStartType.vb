''' <summary>
''' Lists four service start modes with explicit values from zero to three, Delayed being zero.
''' </summary>
Public Enum ServiceStartType
    Delayed = 0
    Automatic = 1
    Manual = 2
    Disabled = 3
End Enum

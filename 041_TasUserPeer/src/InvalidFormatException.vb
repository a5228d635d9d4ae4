''' <summary>
''' Thrown by ImportZoneList when a line has no comma between name and flag.
''' </summary>
Public Class InvalidFormatException

    Inherits Exception

End Class

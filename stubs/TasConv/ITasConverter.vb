' Stand-in for the host's TasConv type library: the converter's interface.
Public Interface ITasConverter
    Function GetGeneralSystem() As Short
    Function GetValueByValue(value As Double, unitType As Integer, fromSystem As Integer, toSystem As Integer) As Double
    Function GetValueByString(value As String, unitType As Integer, fromSystem As Integer, toSystem As Integer) As Double
End Interface

' Stand-in for the host's TAS3D 3D model library: a named group of stored daylight calculations with keywords.
Public Interface ILW_GroupCalculation
    Property name As String
    Function GetKeyword(key As String) As String
    Sub SetKeyword(key As String, value As Object)
    Sub AddToGroup(calculation As ILW_Calculation)
    Function Save() As Boolean
End Interface

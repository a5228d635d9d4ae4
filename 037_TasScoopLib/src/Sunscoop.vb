' Holds the settings of one sunscoop as plain read-write properties, with no logic or checks; each
' value starts at its type's default.
Imports MP.Karvonite

Public Class Sunscoop
    Public Property HighReflectance As Boolean
    Public Property Length As Single
    Public Property CleanlinessFactor As Single
    Public Property TwinDome As Integer
    Public Property Bends As Integer
    Public Property SunscoopGUID As String
    Public Property SunscoopName As String
    Public Property Transmittance As Single
    Public Property Diameter As Integer
    Public Property BendAngle As Single


End Class

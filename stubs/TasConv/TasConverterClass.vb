' Stand-in for the host's TasConv type library: the creatable class of the converter.
Public Class TasConverterClass
    Inherits TasConverter
End Class

' Resets the shared Converter by passing it to FileAccess.ClearCOMObject, then setting it to
' Nothing.
Imports EDSL.Controls

Public Module tpdxHelper
    Public Sub ResetTasConv()
        FileAccess.ClearCOMObject(Converter)
        Converter = Nothing
    End Sub

End Module

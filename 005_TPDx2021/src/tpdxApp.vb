''' <summary>
''' Empty class whose only member is a parameterless constructor that does nothing.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class tpdxApp

    Public Sub New()

    End Sub
End Class

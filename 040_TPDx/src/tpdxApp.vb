' Declares tpdxApp, a class hidden from COM with no members.
Imports CYDAFEN.Systems

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class tpdxApp


End Class

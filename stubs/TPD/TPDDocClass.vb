' Stand-in for the host's TPD type library: the creatable document class (ProgId TPD.TPDDoc).
<Global.System.Runtime.InteropServices.ProgId("TPD.TPDDoc")>
Public Class TPDDocClass
    Inherits TPDDoc
End Class

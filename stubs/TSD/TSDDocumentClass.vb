' Stand-in for the host's TSD type library: the creatable results document class (ProgId TSD.TSDDocument).
<Runtime.InteropServices.ProgId("TSD.TSDDocument")>
Public Class TSDDocumentClass
    Inherits TSDDocument
End Class

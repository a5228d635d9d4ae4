''' <summary>
''' Exposes a single read-only Boolean, AddNew, and is hidden from COM.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Interface IAddNew
    ReadOnly Property AddNew() As Boolean
End Interface

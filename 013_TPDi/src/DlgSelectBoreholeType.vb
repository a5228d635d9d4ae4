''' <summary>
''' Borehole-type selection dialog class; its body is empty, adding no members.
''' </summary>
Friend Class DlgSelectBoreholeType
End Class

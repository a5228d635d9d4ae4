''' <summary>
''' Base wizard panel whose default Initialise and ValidatePage always succeed; subclasses override
''' them.
''' </summary>
Public Class pnlBase

    Public Overridable Function Initialise(ByRef panelArgs As frmMainPanelArgs) As Boolean
        Return True
    End Function

    Public Overridable Function ValidatePage() As Boolean
        Return True
    End Function
End Class

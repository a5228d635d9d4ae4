''' <summary>
''' Base panel whose Initialise and ValidatePage return True unless a subclass overrides them; it
''' carries a panel type tag and raises UnlockControlsRequest only through
''' RaiseUnlockControlsRequest.
''' </summary>
Public Class pnlBase

    'Base class for each panel showing to the client
    Public Overridable Function Initialise() As Boolean
        Return True
    End Function

    Public Overridable Function ValidatePage() As Boolean
        Return True
    End Function

    Public Event UnlockControlsRequest()
    Public pageType As panelType

    Friend Sub RaiseUnlockControlsRequest()
        RaiseEvent UnlockControlsRequest()
    End Sub

    Public Enum panelType
        cbdmOnly
        daylightOnly
        cbdmAndDaylight
    End Enum

End Class

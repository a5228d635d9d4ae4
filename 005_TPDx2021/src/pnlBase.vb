''' <summary>
''' Base of the wizard's page panels. frmHost and pnlHost call Initialise with the project when
''' the page is shown and ValidatePage before moving on.
''' </summary>
Public Class pnlBase
    Inherits UserControl

    Public Overridable Function Initialise(ByVal model As Model) As Boolean
        Return True
    End Function

    Public Overridable Function ValidatePage() As Boolean
        Return True
    End Function
End Class

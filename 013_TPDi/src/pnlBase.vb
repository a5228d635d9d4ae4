''' <summary>
''' Base of the wizard's page panels. frmMain calls Initialise when the page is shown and
''' ValidatePage before moving on. bInitialised is True once Initialise has run; a panel lowers it
''' while it refills its own combos, so that their change handlers skip the rebuild meanwhile.
''' </summary>
Public Class pnlBase
    Inherits UserControl

    Protected bInitialised As Boolean = False

    Public Overridable Function Initialise() As Boolean
        bInitialised = True
        Return True
    End Function

    Public Overridable Function ValidatePage() As Boolean
        Return True
    End Function
End Class

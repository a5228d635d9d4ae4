Imports System.Runtime.Remoting.Lifetime
Imports System.TimeSpan
''' <summary>
''' The public members are exposed to COM under these ids.
''' </summary>
<ComClass(DesignDayWizardApp.ClassId, DesignDayWizardApp.InterfaceId, DesignDayWizardApp.EventsId)>
Public Class DesignDayWizardApp

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "4B129C5E-DCA4-48a2-9C9B-F56DF86AA477"
    Public Const InterfaceId As String = "BADB8658-D04F-4405-B2CE-407D8121D669"
    Public Const EventsId As String = "546F0013-C3AE-4648-A601-9F60FFF15CDD"
#End Region

    ''' <summary>
    ''' Shared, so the lease settings below run once per process. Later instances and calls skip
    ''' them.
    ''' </summary>
    Shared lifetimeServicesSet As Boolean = False

    ''' <summary>
    ''' Drops any earlier main form and stores the caller's document and path. It neither opens nor
    ''' checks the document.
    ''' </summary>
    Public Sub SetPointer(ByVal doc As TBD.TBDDocument, ByVal path As String)
        Misc.tbdActiveDoc = Nothing
        Misc.theMainForm = Nothing

        Misc.tbdActiveDoc = doc
        Misc.Filepath = path
    End Sub

    Public Sub RunDesignDayWizard()
        If lifetimeServicesSet = False Then
            'Wizard log user out when it opened by expernal applications.  I think that it should be related with LifetimeServices. Following is the fix of this issue.
            'Reference of this fix: https://stackoverflow.com/questions/13434993/leasemanager-application-disconnecting-itself
            LifetimeServices.LeaseTime = FromSeconds(5)
            LifetimeServices.LeaseManagerPollTime = FromSeconds(5)
            LifetimeServices.RenewOnCallTime = FromSeconds(1)
            LifetimeServices.SponsorshipTimeout = FromSeconds(5)
            lifetimeServicesSet = True
        End If
        ' Each run gets a new form and GALDAVIA document. ShowDialog blocks the calling application
        ' until the form closes.
        theMainForm = New frmMain
        theGALDAVIA = New GALDAVIA.Document
        theMainForm.ShowDialog()
        theMainForm.Dispose()
    End Sub


    ''' <summary>
    ''' Opens the file itself. On failure it only shows a message, and tbdActiveDoc still holds the
    ''' unopened document.
    ''' </summary>
    Public Sub testerRun(ByVal filepath1 As String)
        Filepath = filepath1
        tbdActiveDoc = New TBD.TBDDocument
        If Not tbdActiveDoc.open(Filepath) Then
            MessageBox.Show("The TBD file was not opened!")
        End If

    End Sub
End Class

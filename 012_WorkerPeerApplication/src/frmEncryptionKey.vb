' Form that shows the encryption key stored for this account and lets the user edit it. OK accepts
' only keys of at least five characters without spaces, then sets Result and, when built with an
' AppContext, calls its SetSecurityKeyCallback. NewKey then yields the edited text, or Nothing
' when it still equals the stored key.
Imports TasPeerWCFComm

Public Class frmEncryptionKey
    Public Result As DialogResult = DialogResult.Cancel
    Dim contextField As AppContext = Nothing

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        localise()
        tbxKey.Text = EncryptionKey.getKey
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub New(ByVal context As AppContext)
        Me.New()
        contextField = context
    End Sub
    Private Sub localise()
        Me.Text = My.Resources.str_TasWorkerSecKey
        Me.btnOK.Text = My.Resources.str_OK
        Me.lblSecKeyOnUsrAccIs.Text = My.Resources.str_KeyOnThisAccountIs
    End Sub
    ''' <summary>
    ''' Compares against the stored key when read, not when the form opened.
    ''' </summary>
    ReadOnly Property NewKey
        Get
            If tbxKey.Text = EncryptionKey.getKey Then
                Return Nothing
            Else
                Return tbxKey.Text
            End If
        End Get
    End Property

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' For example, "abcd" or "ab cde" is rejected, and the form stays open with Result still
        ' Cancel.
        If (tbxKey.Text.Length < 5) Or (tbxKey.Text.Contains(" ")) Then
            MessageBox.Show(My.Resources.strKeyRequirements, My.Resources.str_UnsuitableKey, MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Result = DialogResult.OK
        If Not contextField Is Nothing Then
            contextField.SetSecurityKeyCallback()
        End If
        Me.Close()
    End Sub
End Class

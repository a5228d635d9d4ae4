''' <summary>
''' Lets the user pick two database files, a TIC file and a galdavia file, and shows the weather
''' name it was given in a label. Each chosen path is saved in the per-user application registry
''' under one of the two shared key names, and the form reads both keys back into its text boxes
''' when it loads. OK only checks the saved TIC path, opening it to make sure it exists and is not
''' locked, and keeps the dialog open if that fails; Cancel only shows a warning.
''' </summary>
Public Class frmEvolveTBDDlg

    ''' <summary>
    ''' Registry value names; btnOK_Click reads the TIC value by the same literal text, so the two
    ''' must stay equal.
    ''' </summary>
    Private Shared TIC_DB_KEY As String = "NCMTICDatabase2021"
    Private Shared GALDAVIA_DB_KEY As String = "CIBSE2016TRYDatabase"


    Private weatherNameField As String

    Public Sub New(weatherName As String)

        ' This call is required by the designer.
        InitializeComponent()

        weatherNameField = weatherName
        lblWeather.Text = String.Format("CIBSE 2016 TRY Weather Database: ({0})", weatherName)
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmEvolveTBDDlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A missing value falls back to an empty string, so the text box starts blank.
        Dim tic As Object = Application.UserAppDataRegistry.GetValue(TIC_DB_KEY, "")

        Me.txtDatabasePathTIC.Text = CStr(tic)

        Dim galdavia As Object = Application.UserAppDataRegistry.GetValue(GALDAVIA_DB_KEY, "")

        Me.txtDatabasePathGALDAVIA.Text = CStr(galdavia)

    End Sub

    Private Sub btnTicBrowse_Click(sender As Object, e As EventArgs) Handles btnTicBrowse.Click
        Call BrowseDatabase(TIC_DB_KEY, "tic files (*.tic)|*.tic", "NCM 6.1.b Internal Condition Database", "NCMActivities_v6.1.b (Part L 2021).tic", Me.txtDatabasePathTIC)
    End Sub

    Private Sub btnGALDAVIABrowse_Click(sender As Object, e As EventArgs) Handles btnGALDAVIABrowse.Click
        Call BrowseDatabase(GALDAVIA_DB_KEY, "galdavia files (*.galdavia)|*.galdavia", "CIBSE 2016 TRY Database", "", Me.txtDatabasePathGALDAVIA)
    End Sub

    Private Sub BrowseDatabase(regkey As String, fitler As String, title As String, dbName As String, tb As TextBox)

        Dim propval As Object = Application.UserAppDataRegistry.GetValue(regkey, "")
        ' With nothing saved, suggest the default file name; for GALDAVIA that is empty too.
        If propval = "" Then propval = dbName

        Dim ofd As OpenFileDialog = New OpenFileDialog()
        ' Starts in the current project folder held in the VB settings store, or in no set folder
        ' when that setting is empty.
        ofd.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
        ofd.Filter = fitler
        ofd.FilterIndex = 1
        ' Puts the process's working directory back after the dialog closes, so browsing does not
        ' change relative paths elsewhere.
        ofd.RestoreDirectory = True
        ofd.FileName = CStr(propval)
        ofd.Title = title

        If ofd.ShowDialog() = DialogResult.OK Then
            tb.Text = ofd.FileName
            ' Saved only on OK; cancelling the file dialog leaves both the text box and the
            ' registry unchanged.
            Application.UserAppDataRegistry.SetValue(regkey, ofd.FileName)
        End If
    End Sub

    Private Function TryOpenFile(ByVal filename As String) As Boolean
        If Not System.IO.File.Exists(filename) Then
            Return False
        End If

        Try
            ' FileShare.None makes the open fail if another process already holds the file, so
            ' True means the file exists and is not locked; the handle is closed at once.
            System.IO.File.Open(filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None).Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim filename As Object = Application.UserAppDataRegistry.GetValue("NCMTICDatabase2021", "")


        ' Checks the value saved in the registry, not the text box contents.
        If Not Me.TryOpenFile(CStr(filename)) Then
            MessageBox.Show("Unable to find or open the TIC database. Please specify a valid TIC database.")
            ' Setting None stops the click from closing the dialog, so the user can browse again.
            DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        MessageBox.Show("TBD Internal conditions will not be updated and a Source Set update will not be performed. Please update the TBD file before proceeding.")
    End Sub

End Class

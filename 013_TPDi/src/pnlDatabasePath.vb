''' <summary>
''' A settings page that shows the plant database path, lets the user browse for a .tpdi file, and
''' checks that the database's schema version can be loaded. Browsing stores the chosen file through
''' tpdiGlobals.SetDBPath. Validation then opens whatever path tpdiGlobals.dbPath holds and reads
''' the VersionNo column of the Version table. Only version 2 passes; every other outcome shows a
''' message and returns False.
''' </summary>
Public Class pnlDatabasePath
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Overrides Function Initialise() As Boolean

        ' The formatted resource text takes "|*.tpdi" as its argument, giving the dialog's
        ' description-and-pattern filter pair.
        dlgBrowse.Filter = String.Format(rm.GetString("FMT_TPDIDatabases"), "|*.tpdi")
        dlgBrowse.Title = rm.GetString("LBL_BrowseToTPDIDatabase")

        Me.Cursor = Cursors.WaitCursor

        txtDatabasePath.Text = tpdiGlobals.GetDBPath("PlantDB")

        Me.Cursor = Cursors.Default

        Return True

    End Function

    Public Overrides Function ValidatePage() As Boolean

        Dim ConnectionString As String

        ' Opens the path held in tpdiGlobals, not the text box contents, so the browse handler
        ' must already have set it.
        ConnectionString = "Uri=file:" & tpdiGlobals.dbPath
        Dim cnn As SQLite.SQLiteConnection

        ' Open the conection
        cnn = New SQLite.SQLiteConnection(ConnectionString)
        cnn.Open()

        ' Define the command
        Dim cmd As System.Data.SQLite.SQLiteCommand = New System.Data.SQLite.SQLiteCommand("SELECT v.VersionNo FROM Version v", cnn)

        Dim rdr As SQLite.SQLiteDataReader

        Try

        ' Execute Reader
        Try

            ' A query failure, such as a missing Version table, is reported as missing version
            ' information. The Finally block still closes the command and connection.
            rdr = cmd.ExecuteReader()

        Catch ex As System.Data.SQLite.SQLiteException

            MsgBox(rm.GetString("LBL_NoVersionInfoPresentInDatabase"), MsgBoxStyle.Exclamation)
            Return False

        End Try

        Dim VersionNo As Integer

        ' Only the first row is read. For example, a value of 1 gets the "older" message and 3
        ' gets the "newer" message.
        If rdr.Read Then

            VersionNo = CInt(rdr.GetValue(0))

            If VersionNo = 2 Then
                Return True
            ElseIf VersionNo < 2 Then
                MsgBox(rm.GetString("LBL_DatabaseOlderVersionCannotBeLoaded"), MsgBoxStyle.Exclamation)
                Return False
            Else
                MsgBox(rm.GetString("LBL_DatabaseNewerVersionCannotBeLoaded"), MsgBoxStyle.Exclamation)
                Return False
            End If

        Else

            ' The Version table exists but has no rows.
            MsgBox(rm.GetString("LBL_NoVersionInfoEnteredInDatabase"), MsgBoxStyle.Exclamation)
            Return False

        End If

        Finally
            ' The reader is still Nothing here if ExecuteReader threw.
            If rdr IsNot Nothing Then rdr.Close()
            cmd.Dispose()
            cnn.Close()
        End Try

    End Function

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click

        ' Each ?. returns Nothing as soon as a subkey is absent, so key may be Nothing.
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software")?.OpenSubKey("EDSL")?.OpenSubKey("TasManager")?.OpenSubKey("Directories")

        dlgBrowse.FileName = tpdiGlobals.GetDBPath("PlantDB")
        ' If the registry key or value is absent, this falls back to "".
        dlgBrowse.InitialDirectory = CStr(key?.GetValue("Databases", ""))

        If dlgBrowse.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' The text box is refreshed from dbPath after the call, so it shows the value
            ' SetDBPath stored rather than the raw dialog result.
            tpdiGlobals.SetDBPath(dlgBrowse.FileName)
            txtDatabasePath.Text = tpdiGlobals.dbPath

        End If

    End Sub
End Class

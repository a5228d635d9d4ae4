' Handles the input side of Form1: it validates and saves the comfort-calculation settings,
' filters the zone tree views by name, localizes the form and tears down the document when the
' form closes. The constructor picks the UI culture through OurLanguage, sets control captions and
' loads the stored settings. isValid guards btnSaveSettings_Click and resets a bad field from
' My.Settings. Typing in txtFilter rebuilds the two filtered tree models from the zones of the
' first document in model, or puts the full models back when the filter is empty. resetInterface
' and checkCancellation serve the background worker bw1, and btnCancel only sets its cancellation
' flag.
#Region " Imports "
Imports System.IO
Imports TSD
Imports EDSL.Controls
#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Variables "
    'Create New TSD document
    Private theTSD As TSDDocument = New TSDDocumentClass

    'TSD data
    Private model As New List(Of TSDItem)
    ''' <summary>
    ''' Full trees of available and reported zones, shown whenever the filter box is empty.
    ''' </summary>
    Private zonesModel As New Tree.TreeModel()
    Private reportModel As New Tree.TreeModel()
    ''' <summary>
    ''' Rebuilt from scratch by filterTreeView each time the filter text is non-empty, so the full
    ''' models are never changed by filtering.
    ''' </summary>
    Private filteredZonesModel As New Tree.TreeModel()
    Private filteredReportModel As New Tree.TreeModel()

    'Other
    Private zoneNameList As New List(Of String)
    Private zoneNametoZoneGuidDict As New Dictionary(Of String, String)
    Private _listForXML As New List(Of ZoneItem)

    'Required by the Windows Form Designer

#End Region

#Region " Validation "
    ''' <summary>
    ''' Checks the fields in a fixed order and stops at the first failure. That field is restored
    ''' from its saved setting, a warning is shown and False is returned, so later fields stay
    ''' unchecked. Reversed clothing or air-velocity bounds are swapped in place without a message.
    ''' </summary>
    Private Function isValid() As Boolean
        If Not IsNumeric(txtMetRate.Text) Then
            MessageBox.Show(RM.GetString("Num_Met_Rate"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtMetRate.Text = My.Settings.Met_Rate_Save
            Return False
        End If
        ' Or does not short-circuit, so both conversions always run; they cannot fail because
        ' IsNumeric passed just above. The range 0 to 4 is inclusive.
        If CDbl(txtMetRate.Text) < 0 Or CDbl(txtMetRate.Text) > 4 Then
            MessageBox.Show(RM.GetString("Met_0_4"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtMetRate.Text = My.Settings.Met_Rate_Save
            Return False
        End If
        If Not IsNumeric(txtExtWork.Text) Then
            MessageBox.Show(RM.GetString("Num_Ext_Rate"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtExtWork.Text = My.Settings.Ext_Work_Save
            Return False
        End If
        ' External work must also be strictly below the metabolic rate, which has already passed
        ' its own checks. For example, met 1.2 with external work 1.2 fails, while 1.19 passes.
        If CDbl(txtExtWork.Text) < 0 Or CDbl(txtExtWork.Text) > 4 _
                Or CDbl(txtExtWork.Text) >= CDbl(txtMetRate.Text) Then
            MessageBox.Show(RM.GetString("Ext_0_Met"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtExtWork.Text = My.Settings.Ext_Work_Save
            Return False
        End If
        If Not IsNumeric(txtCloLower.Text) Then
            MessageBox.Show(RM.GetString("Num_Lower_Clo"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtCloLower.Text = My.Settings.Clo_Lower_Save
            Return False
        End If
        If Not IsNumeric(txtCloUpper.Text) Then
            MessageBox.Show(RM.GetString("Num_Upper_Clo"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtCloUpper.Text = My.Settings.Clo_Upper_Save
            Return False
        End If
        ' Example: lower 1.0 and upper 0.5 become lower 0.5 and upper 1.0. The Double is turned
        ' back into text by implicit conversion.
        If CDbl(txtCloUpper.Text) < CDbl(txtCloLower.Text) Then
            Dim tempvar As Double = CDbl(txtCloUpper.Text)
            txtCloUpper.Text = txtCloLower.Text
            txtCloLower.Text = tempvar
        End If
        ' Values above 2 are not rejected outright. The user is asked to confirm, and answering No
        ' returns False without resetting either box.
        If ((CDbl(txtCloUpper.Text) > 2) Or (CDbl(txtCloLower.Text) > 2)) Then
            If (MsgBox(RM.GetString("Clo_Bigger_2"), MsgBoxStyle.YesNo, RM.GetString("Warning"))) = MsgBoxResult.No Then
                Return False
            End If
        End If
        If Not IsNumeric(txtAirVelLower.Text) Then
            MessageBox.Show(RM.GetString("Num_Lower_ms"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtAirVelLower.Text = My.Settings.Air_Vel_Lower_Save
            Return False
        End If
        If Not IsNumeric(txtAirVelUpper.Text) Then
            MessageBox.Show(RM.GetString("Num_Upper_ms"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtAirVelUpper.Text = My.Settings.Air_Vel_Upper_Save
            Return False
        End If
        ' Air velocity is checked only for being numeric and for its order; no upper or lower
        ' limit is applied.
        If CDbl(txtAirVelUpper.Text) < CDbl(txtAirVelLower.Text) Then
            Dim tempvar As Double = CDbl(txtAirVelUpper.Text)
            txtAirVelUpper.Text = txtAirVelLower.Text
            txtAirVelLower.Text = tempvar
        End If
        ' Makes sure one PMV increment is always selected, defaulting to 0.5.
        If Not radPoint5.Checked And Not radPoint25.Checked Then
            radPoint5.Checked = True
        End If
        Return True
    End Function
#End Region

#Region " Background worker functions "
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'If user presses cancel button we tell the background worker that it should stop
        bw1.CancelAsync()
    End Sub

    ''' <summary>
    ''' Undoes the locking done while a calculation runs: it clears and hides the progress label,
    ''' zeroes the bar, makes the inputs editable again and re-enables every button except Cancel.
    ''' </summary>
    Private Sub resetInterface()
        'resets the interface back to it's original 
        'state when the calculation is complete
        lblProgress.Text = ""
        lblProgress.Visible = False
        ProgressBar1.Value = 0
        txtAirVelLower.ReadOnly = False
        txtAirVelUpper.ReadOnly = False
        txtCloLower.ReadOnly = False
        txtCloUpper.ReadOnly = False
        txtExtWork.ReadOnly = False
        txtMetRate.ReadOnly = False

        btnCalculate.Enabled = True
        tvwReportZones.Enabled = True
        tvwAvailableZones.Enabled = True
        cbxOutputHourly.Enabled = True
        btnOpenFileDialog.Enabled = True
        cbxOutputGraphs.Enabled = True
        btnCancel.Enabled = False
        btnSaveSettings.Enabled = True
        btnDefaults.Enabled = True
        TxtEndDay.Enabled = True
        txtStartDay.Enabled = True
        radPoint5.Enabled = True
        radPoint25.Enabled = True
    End Sub

    'We pass the background worker the DoWorkEventArgs as e 
    Private Function checkCancellation(ByVal e As System.ComponentModel.DoWorkEventArgs) As Boolean
        'Depending on whether the user presses cancel we perform some action
        If bw1.CancellationPending Then
            'This e.Cancel is the same as the real e.Cancel 
            'of the background worker's DoWork event
            e.Cancel = True
            ' Setting e.Cancel lets the worker's completion handler see the run as cancelled; the
            ' True result tells the DoWork loop to stop.
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region " Search/Filter functionality "
    ''' <summary>
    ''' An empty filter puts the full models back. Any other text rebuilds the filtered models from
    ''' the zones whose names contain it.
    ''' </summary>
    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        ' When the filter string is emptied we clear the filtered model and display both zones and report models 
        If txtFilter.Text = "" Then
            tvwAvailableZones.Model = zonesModel
            tvwReportZones.Model = reportModel
            tvwReportZones.ExpandAll()
            ' Only the first level-1 node of the available-zones tree is expanded, because Exit
            ' For stops after it; the report tree is expanded fully.
            For Each node As Tree.TreeNodeAdv In tvwAvailableZones.AllNodes
                If node.Level = 1 Then
                    node.IsExpanded = True
                    Exit For
                End If
            Next
            ' Else we filter the zones' model by the filter string 
        Else
            Dim _filteredZones As Microsoft.VisualBasic.Collection = filterUsingString(txtFilter.Text)
            ' Now we call for the tree view to be filtered using the returned nodes collection 
            filterTreeView(_filteredZones)
        End If
    End Sub

    ''' <summary>
    ''' Searches only the zones of the first document in model, so an empty model list makes First
    ''' throw. The result holds ZoneItem objects, which filterTreeView casts back.
    ''' </summary>
    Public Function filterUsingString(ByVal str As String) As Microsoft.VisualBasic.Collection
        Dim filterStr As String = str
        Dim foundZones As New Microsoft.VisualBasic.Collection
        'Let's look through all zones, using the filter string 
        For Each zone In model.First.zones.Values
            ' Regex.Escape turns the filter into a literal substring, and IgnoreCase makes it
            ' case-insensitive. For example, "off" matches "Main Office", and "a.b" matches only a
            ' real dot.
            Dim regex As New System.Text.RegularExpressions.Regex(System.Text.RegularExpressions.Regex.Escape(filterStr),
                                                                  System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If regex.IsMatch(zone.name) Then
                foundZones.Add(zone)
            End If
        Next
        ' Return the collection of found zones 
        Return foundZones
    End Function

    Public Sub filterTreeView(ByVal foundZoneNodes As Microsoft.VisualBasic.Collection)
        ' Remove all nodes from the filtered trees 

        filteredReportModel.Nodes.Clear()
        filteredZonesModel.Nodes.Clear()

        ' Each document gets its own node in both trees, and every document node receives the full
        ' set of found zones.
        For Each doc As TSDItem In model
            Dim _zonesTreeItem As New TreeItem(doc.name, treeViewImages.Images.Item("TSDDoc"), doc)
            Dim _reportTreeItem As New TreeItem(doc.name, treeViewImages.Images.Item("TSDDoc"), doc)
            For Each node In foundZoneNodes
                Dim zone As ZoneItem = DirectCast(node, ZoneItem)
                ' A fresh TreeItem is built for every zone under every document, so no node object
                ' is shared between the two models.
                Dim newNode As New TreeItem(zone.name, treeViewImages.Images.Item("Zone"), zone)
                ' The export flag decides the tree: exported zones go under the report tree, the
                ' rest under available zones.
                If zone.export Then
                    _reportTreeItem.Nodes.Add(newNode)
                Else
                    _zonesTreeItem.Nodes.Add(newNode)
                End If
            Next
            filteredReportModel.Nodes.Add(_reportTreeItem)
            filteredZonesModel.Nodes.Add(_zonesTreeItem)
        Next
        ' Swapping the Model property, rather than editing the full models, keeps zonesModel and
        ' reportModel intact for when the filter is cleared.
        tvwAvailableZones.Model = filteredZonesModel
        tvwReportZones.Model = filteredReportModel

        tvwAvailableZones.ExpandAll()
        tvwReportZones.ExpandAll()
    End Sub
#End Region

#Region " Form Code "
    Public Sub New()

        ' The UI culture is set before InitializeComponent, so anything the designer code loads
        ' already uses the chosen language.
        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(OurLanguage())

        ' This call is required by the designer.
        InitializeComponent()

        lblFile.Text = RM.GetString("lblFilepath")
        lblAirSpeed.Text = RM.GetString("lblAirSpeed")
        lblClothing.Text = RM.GetString("lblClothing")
        lblExtwork.Text = RM.GetString("Ext_Rate")
        lblLower.Text = RM.GetString("lblLower")
        lblMet.Text = RM.GetString("Met_Rate")
        lblUpper.Text = RM.GetString("lblUpper")
        lblStartDay.Text = RM.GetString("lblStartDay")
        lblEndDay.Text = RM.GetString("lblEndDay")

        Me.Text = RM.GetString("Form_Text")
        btnCalculate.Text = RM.GetString("btnCalculate")
        btnCancel.Text = RM.GetString("btnCancel")
        btnDefaults.Text = RM.GetString("btnDefaults")
        btnSaveSettings.Text = RM.GetString("btnSaveSettings")
        cbxOutputGraphs.Text = RM.GetString("cbxOutputGraphs")
        cbxOutputHourly.Text = RM.GetString("cbxOutputHourly")
        gbxAvailableZones.Text = RM.GetString("gbxAvailableZones")
        gbxUsedZones.Text = RM.GetString("gbxUsedZones")
        GroupBox1.Text = RM.GetString("GroupBox1")
        GroupBox2.Text = RM.GetString("GroupBox2")
        GroupBox3.Text = RM.GetString("GroupBox3")
        GroupBox4.Text = RM.GetString("GroupBox4")
        GroupBox5.Text = RM.GetString("GroupBox5")
        gbxPmvIncrement.Text = RM.GetString("gbxPmvIncrement_Text")

        radPoint5.Text = 0.5
        radPoint25.Text = 0.25
        ' Starts with the 0.5 increment selected; isValid falls back to the same choice if neither
        ' is checked.
        radPoint5.Checked = True

        ' Add any initialization after the InitializeComponent() call.
        getSavedSettings()
    End Sub

    ''' <summary>
    ''' Nothing is stored unless every field passes isValid. Any bounds it swapped are stored in
    ''' their swapped order.
    ''' </summary>
    Private Sub btnSaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveSettings.Click

        If Not isValid() Then
            Exit Sub
        End If

        My.Settings.Met_Rate_Save = CDbl(txtMetRate.Text)
        My.Settings.Ext_Work_Save = CDbl(txtExtWork.Text)
        My.Settings.Air_Vel_Lower_Save = CDbl(txtAirVelLower.Text)
        My.Settings.Air_Vel_Upper_Save = CDbl(txtAirVelUpper.Text)
        My.Settings.Clo_Lower_Save = CDbl(txtCloLower.Text)
        My.Settings.Clo_Upper_Save = CDbl(txtCloUpper.Text)
        My.Settings.Output_Graphs_Save = cbxOutputGraphs.Checked
        My.Settings.Output_Hourly_Values_Save = cbxOutputHourly.Checked

    End Sub

    ''' <summary>
    ''' Copies the stored settings into the input controls. If the settings file cannot be read, it
    ''' shows an error and deletes the file named by the inner ConfigurationException. Fields after
    ''' the failing read keep their current text.
    ''' </summary>
    Private Sub getSavedSettings()
        Try
            txtMetRate.Text = My.Settings.Met_Rate_Save
            txtExtWork.Text = My.Settings.Ext_Work_Save
            txtAirVelLower.Text = My.Settings.Air_Vel_Lower_Save
            txtAirVelUpper.Text = My.Settings.Air_Vel_Upper_Save
            txtCloLower.Text = My.Settings.Clo_Lower_Save
            txtCloUpper.Text = My.Settings.Clo_Upper_Save
            cbxOutputGraphs.Checked = My.Settings.Output_Graphs_Save
            cbxOutputHourly.Checked = My.Settings.Output_Hourly_Values_Save
        Catch ex As System.Configuration.ConfigurationException
            Dim pathToConfig As String = TryCast(ex.InnerException, System.Configuration.ConfigurationException).Filename
            MessageBox.Show(RM.GetString("SettingsFileCorrupted"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            File.Delete(pathToConfig)
        End Try
    End Sub

    Private Sub btnDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaults.Click

        ' The defaults satisfy isValid: external work 0 is below met 1.2, and each lower bound is
        ' below its upper bound.
        My.Settings.Met_Rate_Save = 1.2
        My.Settings.Ext_Work_Save = 0
        My.Settings.Air_Vel_Lower_Save = 0.15
        My.Settings.Air_Vel_Upper_Save = 0.3
        My.Settings.Clo_Lower_Save = 0.6
        My.Settings.Clo_Upper_Save = 0.95
        My.Settings.Output_Graphs_Save = False
        My.Settings.Output_Hourly_Values_Save = True

        ' Reloading through getSavedSettings pushes the new defaults into the text boxes.
        getSavedSettings()
    End Sub

    ''' <summary>
    ''' Validates the start day when focus leaves the box. Non-numeric, non-integer or out-of-range
    ''' text is replaced by TSDStartDay.
    ''' </summary>
    Private Sub txtStartDay_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStartDay.Leave
        Dim tempInt As Integer
        If Not IsNumeric(txtStartDay.Text) Then
            MessageBox.Show(RM.GetString("Num_Start_Day"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtStartDay.Text = TSDStartDay
            Exit Sub
        End If
        ' IsNumeric accepts text such as "3.5", so TryParse is needed as well to demand a whole
        ' number.
        If (Int32.TryParse(txtStartDay.Text, tempInt)) = False Then
            MessageBox.Show(RM.GetString("Num_Start_Day"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtStartDay.Text = TSDStartDay
            Exit Sub
        End If
        ' The allowed range is TSDStartDay to TSDEndDay inclusive; FmtStr puts both limits into
        ' the warning.
        If CInt(txtStartDay.Text) < TSDStartDay Or CInt(txtStartDay.Text) > TSDEndDay Then
            MessageBox.Show(FmtStr("Period_Start_Day", TSDStartDay.ToString(), TSDEndDay.ToString()), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtStartDay.Text = TSDStartDay
            Exit Sub
        End If
        ' A start later than the end is swapped with a message. For example, start 200 and end 100
        ' become start 100 and end 200.
        If CInt(txtStartDay.Text) > CInt(TxtEndDay.Text) Then
            MessageBox.Show(RM.GetString("Swap_Days"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim tempvar As Integer = CInt(txtStartDay.Text)
            txtStartDay.Text = TxtEndDay.Text
            TxtEndDay.Text = tempvar
        End If
    End Sub

    ''' <summary>
    ''' Mirrors txtStartDay_Leave for the end day, resetting bad input to TSDEndDay and using the
    ''' same swap rule.
    ''' </summary>
    Private Sub TxtEndDay_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtEndDay.Leave
        Dim tempInt As Integer
        If Not IsNumeric(TxtEndDay.Text) Then
            MessageBox.Show(RM.GetString("Num_End_Day"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            TxtEndDay.Text = TSDEndDay
            Exit Sub
        End If
        If (Int32.TryParse(TxtEndDay.Text, tempInt)) = False Then
            MessageBox.Show(RM.GetString("Num_End_Day"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            TxtEndDay.Text = TSDEndDay
            Exit Sub
        End If
        If CInt(TxtEndDay.Text) < TSDStartDay Or CInt(TxtEndDay.Text) > TSDEndDay Then
            MessageBox.Show(FmtStr("Period_End_Day", TSDStartDay.ToString(), TSDEndDay.ToString()), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            TxtEndDay.Text = TSDEndDay
            Exit Sub
        End If
        If CInt(txtStartDay.Text) > CInt(TxtEndDay.Text) Then
            MessageBox.Show(RM.GetString("Swap_Days"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim tempvar As Integer = CInt(txtStartDay.Text)
            txtStartDay.Text = TxtEndDay.Text
            TxtEndDay.Text = tempvar
        End If
    End Sub

    ''' <summary>
    ''' Closes the document before its COM references are released, then drops both references.
    ''' </summary>
    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        theTSD.close()

        EDSL.Controls.FileAccess.ClearCOMObject(theTSD)
        EDSL.Controls.FileAccess.ClearCOMObject(simData)

        theTSD = Nothing
        simData = Nothing
    End Sub

    ''' <summary>
    ''' LangString caches the answer, so the registry is read at most once while it stays non-empty.
    ''' </summary>
    Public Function OurLanguage() As String
        'Reads the user's language setting from the registry and returns the matching culture name
        If String.IsNullOrEmpty(LangString) Then
            Dim langCode As Integer = 0
            'Opens the subkey, creating it if it doesn't already exist
            Dim subkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\EDSL\TasManager\Language")
            If Not subkey Is Nothing Then
                langCode = subkey.GetValue("Language", 0)
                subkey.Close()
            End If
            ' Only the low byte is used. For example, a stored value of &H409 masks to 9, giving
            ' en-GB; any code not listed also gives en-GB.
            langCode = langCode And &HFF
            Select Case langCode
                Case 4 : LangString = "zh-CHS"
                Case 9 : LangString = "en-GB"
                Case 7 : LangString = "de-DE"
                Case 25 : LangString = "ru-RU"
                Case 16 : LangString = "it-IT"
                Case Else : LangString = "en-GB"
            End Select
        End If
        Return LangString
    End Function

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
#End Region

End Class

' Lets the user open a TSD simulation file, lists its zones in a tree, collects comfort inputs and
' a day range, and runs the calculation on a BackgroundWorker that writes to a chosen xlsx file.
' GetZones must run first: it opens the file, stores simData and fills the zone models that
' btnCalulate_click later reads. Each calculation clears and rebuilds the shared zone name list,
' the name-to-GUID dictionary and _listForXML, and locks the inputs until the run ends. The
' project folder stored under the current user's registry key is used as the starting folder for
' both file dialogs.
Imports System.ComponentModel
Imports System.Threading.Thread
Imports Microsoft.Win32
Imports SpreadsheetLight
Imports TSD
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by GetZones once the file opens; the calculation reads its building data to find each
    ''' zone's position.
    ''' </summary>
    Dim simData As TSD.SimulationData
    ''' <summary>
    ''' A new worker is created on every calculation, and WithEvents lets the form handle its
    ''' events.
    ''' </summary>
    Dim WithEvents bw1 As BackgroundWorker
    Dim dragSource As EDSL.Controls.Tree.TreeViewAdv
    Dim pbOutputHourly As Boolean
    ''' <summary>
    ''' The first and last simulated days from the file, shown as the default day range.
    ''' </summary>
    Dim TSDStartDay As Integer
    Dim TSDEndDay As Integer
    Dim LangString As String

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OpenFileDialogTSD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents txtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents btnOpenFileDialog As System.Windows.Forms.Button
    Friend WithEvents lblExtwork As System.Windows.Forms.Label
    Friend WithEvents lblMet As System.Windows.Forms.Label
    Friend WithEvents txtMetRate As System.Windows.Forms.TextBox
    Friend WithEvents txtExtWork As System.Windows.Forms.TextBox
    Friend WithEvents lblClothing As System.Windows.Forms.Label
    Friend WithEvents lblAirSpeed As System.Windows.Forms.Label
    Friend WithEvents txtCloUpper As System.Windows.Forms.TextBox
    Friend WithEvents txtAirVelUpper As System.Windows.Forms.TextBox
    Friend WithEvents txtCloLower As System.Windows.Forms.TextBox
    Friend WithEvents txtAirVelLower As System.Windows.Forms.TextBox
    Friend WithEvents lblUpper As System.Windows.Forms.Label
    Friend WithEvents lblLower As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents gbxAvailableZones As System.Windows.Forms.GroupBox
    Friend WithEvents tvwAvailableZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents NodeTextBox1 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeTextBox2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents TreeColumn1 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TreeColumn2 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialogXLSX As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents NodeIcon1 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents treeViewImages As System.Windows.Forms.ImageList
    Friend WithEvents NodeIcon2 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblStartDay As System.Windows.Forms.Label
    Friend WithEvents lblEndDay As System.Windows.Forms.Label
    Friend WithEvents txtStartDay As System.Windows.Forms.TextBox
    Friend WithEvents TxtEndDay As System.Windows.Forms.TextBox
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents gbxUsedZones As System.Windows.Forms.GroupBox
    Friend WithEvents tvwReportZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cbxOutputHourly As System.Windows.Forms.CheckBox
    Friend WithEvents cbxOutputGraphs As System.Windows.Forms.CheckBox
    Friend WithEvents btnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents btnDefaults As System.Windows.Forms.Button
    Friend WithEvents gbxPmvIncrement As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents radPoint5 As System.Windows.Forms.RadioButton
    Friend WithEvents radPoint25 As System.Windows.Forms.RadioButton


#Region "Form Functions"

    ''' <summary>
    ''' Checks the inputs, asks for a save path, builds one ZoneLoads per exported zone and starts
    ''' the worker with an argument object built from the form's fields.
    ''' </summary>
    Private Sub btnCalulate_click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCalculate.Click

        ' Cleared before any check, so results from an earlier run are gone even when this run is
        ' cancelled or rejected.
        zoneNameList.Clear()
        zoneNametoZoneGuidDict.Clear()
        _listForXML.Clear()

        If isValid() = False Then
            Exit Sub
        End If

        ' No nodes in reportModel means the user has not chosen any zones to report.
        If reportModel.Nodes.Count = 0 Then
            MessageBox.Show(RM.GetString("Sel_Zone_Warning"), RM.GetString("Warning"),
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim str As String = SaveFileDialog()
        ' An empty string means the save dialog was cancelled.
        If str = "" Then
            Exit Sub
        End If

        Me.lblProgress.Text = ""

        ' Only the children of the first report node are counted: 150 zones with hourly output is
        ' allowed, 151 is refused.
        If reportModel.Nodes(0).Nodes.Count > 150 And Me.cbxOutputHourly.Checked = True Then
            MessageBox.Show(RM.GetString("ToManyZonesForHourly"), RM.GetString("Error1"),
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Inputs are locked so they cannot be edited while the worker runs; resetInterface is
        ' called if zone setup fails.
        txtAirVelLower.ReadOnly = True
        txtAirVelUpper.ReadOnly = True
        txtCloLower.ReadOnly = True
        txtCloUpper.ReadOnly = True
        txtExtWork.ReadOnly = True
        txtMetRate.ReadOnly = True


        btnCalculate.Enabled = False
        tvwReportZones.Enabled = False
        tvwAvailableZones.Enabled = False
        cbxOutputHourly.Enabled = False
        btnOpenFileDialog.Enabled = False
        cbxOutputGraphs.Enabled = False
        btnCancel.Enabled = True
        btnSaveSettings.Enabled = False
        btnDefaults.Enabled = False
        txtStartDay.Enabled = False
        TxtEndDay.Enabled = False
        radPoint5.Enabled = False
        radPoint25.Enabled = False

        Dim TSDItem As TSDItem = model.First
        Dim zoneLoadsDict As New Dictionary(Of String, ZoneLoads)
        Dim SizeLookup As New Dictionary(Of String, Integer)
        ' GetZoneData is numbered from 1 and returns Nothing past the last zone, so this maps each
        ' zone GUID to its position; with three zones the GUIDs map to 1, 2 and 3.
        Dim i As Integer = 1
        Do While simData.GetBuildingData().GetZoneData(i) IsNot Nothing
            Dim zd As ZoneData = simData.GetBuildingData().GetZoneData(i)

            SizeLookup.Add(zd.zoneGUID, i)
            i += 1
        Loop


        Try
            ' Only zones flagged for export are used. A GUID missing from SizeLookup throws here,
            ' and the Catch below reports it.
            For Each worker As ZoneItem In TSDItem.zones.Values
                If worker.export = True Then

                    Dim zl As New ZoneLoads

                    zl.GUID = worker.guid
                    zl.ZoneName = worker.name
                    zl.Index = SizeLookup(zl.GUID)

                    zoneLoadsDict.Add(zl.GUID, zl)
                    ' The name is added to the list before the duplicate check; if a second zone
                    ' has the same name, the exception aborts the run and the interface is reset.
                    zoneNameList.Add(zl.ZoneName)
                    If zoneNametoZoneGuidDict.ContainsKey(zl.ZoneName) = True Then
                        Throw New Exception(FmtStr("Error_TwoZonesOneName", zl.ZoneName))
                    End If
                    zoneNametoZoneGuidDict.Add(zl.ZoneName, zl.GUID)

                    _listForXML.Add(worker) 'will add a one for every unique room, even if two rooms have the same name

                End If
            Next
        Catch ex As Exception ' had to add this check in case there are two rooms with same name
            MessageBox.Show(ex.Message, RM.GetString("Error1"),
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Call resetInterface()
            Exit Sub
        End Try

        ' Only the display name list is sorted, with NaturalComparer; zoneLoadsDict keeps the
        ' order in which zones were added.
        Dim Comparer As NaturalComparer
        Comparer = New NaturalComparer

        zoneNameList.Sort(Comparer)

        bw1 = New BackgroundWorker
        bw1.WorkerReportsProgress = True
        bw1.WorkerSupportsCancellation = True


        ' The text boxes are passed as the raw text the user typed, after isValid has checked
        ' them.
        Dim MyArg As New ArguementType
        MyArg.zoneLoadsDict = zoneLoadsDict
        MyArg.extWork = txtExtWork.Text
        MyArg.metRate = txtMetRate.Text
        MyArg.lowerAirVel = txtAirVelLower.Text
        MyArg.upperAirVel = txtAirVelUpper.Text
        MyArg.lowerClo = txtCloLower.Text
        MyArg.upperClo = txtCloUpper.Text
        MyArg.SavePath = str
        MyArg.filepath = txtFilePath.Text
        MyArg.outputHourly = cbxOutputHourly.Checked
        MyArg.outputGraphs = cbxOutputGraphs.Checked
        MyArg.startDay = txtStartDay.Text
        MyArg.endDay = TxtEndDay.Text


        ' Only radPoint5's state is passed, so the worker gets a single flag for the PMV
        ' increment.
        MyArg.pmvIntervalIsPoint5 = radPoint5.Checked

        bw1.RunWorkerAsync(MyArg)


    End Sub
    ''' <summary>
    ''' CreateSubKey opens the key, or creates it if it does not exist; a blank Path value gives a
    ''' single space as the starting folder.
    ''' </summary>
    Private Sub btnOpenFileDialog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpenFileDialog.Click

        Dim currentPath As String
        Dim myKey As RegistryKey
        myKey = Registry.CurrentUser.CreateSubKey("Software\EDSL\TasManager\CurrentProject")

        currentPath = CStr(myKey.GetValue("Path", " "))
        myKey.Close()

        With OpenFileDialogTSD
            .FileName = Nothing
            .InitialDirectory = currentPath
            .Filter = "TSD files (*.tsd)|*.tsd"
            .Multiselect = False
            .Title = RM.GetString("Sel_TSD")

        End With
        ' Any result other than Cancel clears every model before the new file's zones are loaded,
        ' so zones from the previous file never mix with the new ones.
        If OpenFileDialogTSD.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            model.Clear()
            zonesModel.Nodes.Clear()
            reportModel.Nodes.Clear()
            txtFilePath.Text = OpenFileDialogTSD.FileName

            GetZones()
            txtFilter.Enabled = True
            txtStartDay.Enabled = True
            TxtEndDay.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Uses the same registry folder as the open dialog and suggests a default file name; returns
    ''' an empty string on cancel, which the caller treats as "stop".
    ''' </summary>
    Private Function SaveFileDialog() As String

        Dim currentPath As String
        Dim myKey As RegistryKey
        myKey = Registry.CurrentUser.CreateSubKey("Software\EDSL\TasManager\CurrentProject")

        currentPath = CStr(myKey.GetValue("Path", " "))
        myKey.Close()

        With SaveFileDialogXLSX
            .FileName = "PPD and PMV"
            .InitialDirectory = currentPath
            .Filter = "Excel files (*.xlsx)|*.xlsx"
            .Title = RM.GetString("Sel_Save")

        End With
        If SaveFileDialogXLSX.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            Return SaveFileDialogXLSX.FileName
        Else
            Return ""
        End If
    End Function

#End Region
#Region "GetZones"

    ''' <summary>
    ''' Opens the file read-only, stores its simulation data and day range, then loads the zones
    ''' into the model.
    ''' </summary>
    Private Sub GetZones()
        Me.zonesModel.Nodes.Clear()
        Dim ok As Boolean = False
        ' An exception while opening and a False result are handled separately, with different
        ' messages; both clear the path box and stop.
        Try
            ok = theTSD.openReadOnly(Me.txtFilePath.Text)
        Catch
            MessageBox.Show(RM.GetString("Cannot_Open_TSD_Error"), RM.GetString("Error1"),
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtFilePath.Text = ""
            Exit Sub
        End Try

        If ok = False Then
            MessageBox.Show(RM.GetString("Cannot_Find_TSD_Error"), RM.GetString("Error1"),
                MessageBoxButtons.OK, MessageBoxIcon.Error)

            Me.txtFilePath.Text = ""
            Exit Sub
        End If

        simData = theTSD.SimulationData

        TSDStartDay = simData.firstDay
        TSDEndDay = simData.lastDay
        ' The day range defaults to the full simulated period; the Integer values become text
        ' through implicit conversion.
        txtStartDay.Text = TSDStartDay
        TxtEndDay.Text = TSDEndDay

        ' findZones returns the number of zones it found; with zero the error is shown, but
        ' simData and the day fields stay set.
        If findZones(simData) = 0 Then         ' Scan .tsd, find all zones with charts and load them into the model
            MessageBox.Show(RM.GetString("No_Zones_In_TSD"), RM.GetString("Error1"),
                MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If
    End Sub

#End Region

End Class

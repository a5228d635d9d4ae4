<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExplorer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExplorer))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonNew = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonAddAir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonAddSun = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonCopy = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonBuild = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonClearDF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRestoreDF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabelTBD = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripTBDTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabelTerrain = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripComboTerrain = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonAirInfo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonSunInfo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonAbout = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.TreeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.lvZones = New System.Windows.Forms.ListView()
        Me.ColumnHeaderZone = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeaderAir = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeaderSun = New System.Windows.Forms.ColumnHeader()
        Me.ZoneControl = New DrameTec.ctlZone()
        Me.AirControl = New DrameTec.ctlAir()
        Me.SunControl = New DrameTec.ctlSun()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonSave, Me.ToolStripButtonNew, Me.ToolStripSeparator1, Me.ToolStripButtonAddAir, Me.ToolStripButtonAddSun, Me.ToolStripButtonCopy, Me.ToolStripButtonDelete, Me.ToolStripSeparator2, Me.ToolStripButtonBuild, Me.ToolStripButtonClearDF, Me.ToolStripButtonRestoreDF, Me.ToolStripSeparator3, Me.ToolStripLabelTBD, Me.ToolStripTBDTextBox, Me.ToolStripLabelTerrain, Me.ToolStripComboTerrain, Me.ToolStripSeparator4, Me.ToolStripButtonAirInfo, Me.ToolStripButtonSunInfo, Me.ToolStripButtonAbout})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(984, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'ToolStripButtonSave
        '
        Me.ToolStripButtonSave.Name = "ToolStripButtonSave"
        Me.ToolStripButtonSave.Text = "Save"
        '
        'ToolStripButtonNew
        '
        Me.ToolStripButtonNew.Name = "ToolStripButtonNew"
        Me.ToolStripButtonNew.Text = "New setup"
        '
        'ToolStripButtonAddAir
        '
        Me.ToolStripButtonAddAir.Name = "ToolStripButtonAddAir"
        Me.ToolStripButtonAddAir.Text = "Add Airscoop"
        '
        'ToolStripButtonAddSun
        '
        Me.ToolStripButtonAddSun.Name = "ToolStripButtonAddSun"
        Me.ToolStripButtonAddSun.Text = "Add Sunscoop"
        '
        'ToolStripButtonCopy
        '
        Me.ToolStripButtonCopy.Name = "ToolStripButtonCopy"
        Me.ToolStripButtonCopy.Text = "Copy"
        '
        'ToolStripButtonDelete
        '
        Me.ToolStripButtonDelete.Name = "ToolStripButtonDelete"
        Me.ToolStripButtonDelete.Text = "Delete"
        '
        'ToolStripButtonBuild
        '
        Me.ToolStripButtonBuild.Name = "ToolStripButtonBuild"
        Me.ToolStripButtonBuild.Text = "Build"
        '
        'ToolStripButtonClearDF
        '
        Me.ToolStripButtonClearDF.Name = "ToolStripButtonClearDF"
        Me.ToolStripButtonClearDF.Text = "Clear daylight factors"
        '
        'ToolStripButtonRestoreDF
        '
        Me.ToolStripButtonRestoreDF.Name = "ToolStripButtonRestoreDF"
        Me.ToolStripButtonRestoreDF.Text = "Restore daylight factors"
        '
        'ToolStripLabelTBD
        '
        Me.ToolStripLabelTBD.Name = "ToolStripLabelTBD"
        Me.ToolStripLabelTBD.Text = "TBD:"
        '
        'ToolStripTBDTextBox
        '
        Me.ToolStripTBDTextBox.Name = "ToolStripTBDTextBox"
        Me.ToolStripTBDTextBox.ReadOnly = True
        Me.ToolStripTBDTextBox.Size = New System.Drawing.Size(150, 25)
        '
        'ToolStripLabelTerrain
        '
        Me.ToolStripLabelTerrain.Name = "ToolStripLabelTerrain"
        Me.ToolStripLabelTerrain.Text = "Terrain:"
        '
        'ToolStripComboTerrain
        '
        Me.ToolStripComboTerrain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboTerrain.Items.AddRange(New Object() {"Terrain type 0", "Terrain type 1", "Terrain type 2", "Terrain type 3"})
        Me.ToolStripComboTerrain.Name = "ToolStripComboTerrain"
        Me.ToolStripComboTerrain.Size = New System.Drawing.Size(110, 25)
        '
        'ToolStripButtonAirInfo
        '
        Me.ToolStripButtonAirInfo.Name = "ToolStripButtonAirInfo"
        Me.ToolStripButtonAirInfo.Text = "Airscoop info"
        '
        'ToolStripButtonSunInfo
        '
        Me.ToolStripButtonSunInfo.Name = "ToolStripButtonSunInfo"
        Me.ToolStripButtonSunInfo.Text = "Sunscoop info"
        '
        'ToolStripButtonAbout
        '
        Me.ToolStripButtonAbout.Name = "ToolStripButtonAbout"
        Me.ToolStripButtonAbout.Text = "About"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel, Me.ToolStripProgressBar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 640)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(984, 22)
        Me.StatusStrip1.TabIndex = 2
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        Me.ToolStripStatusLabel.Text = "Ready"
        '
        'ToolStripProgressBar
        '
        Me.ToolStripProgressBar.Name = "ToolStripProgressBar"
        Me.ToolStripProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.ToolStripProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ToolStripProgressBar.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AutoScroll = True
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvZones)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ZoneControl)
        Me.SplitContainer1.Panel2.Controls.Add(Me.AirControl)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SunControl)
        Me.SplitContainer1.Size = New System.Drawing.Size(984, 615)
        Me.SplitContainer1.SplitterDistance = 300
        Me.SplitContainer1.TabIndex = 1
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.HideSelection = False
        Me.TreeView.ImageIndex = 0
        Me.TreeView.ImageList = Me.TreeImageList
        Me.TreeView.Location = New System.Drawing.Point(0, 0)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.SelectedImageIndex = 0
        Me.TreeView.Size = New System.Drawing.Size(300, 615)
        Me.TreeView.TabIndex = 0
        '
        'TreeImageList
        '
        Me.TreeImageList.ImageStream = CType(resources.GetObject("TreeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeImageList.Images.SetKeyName(0, "Zone")
        Me.TreeImageList.Images.SetKeyName(1, "Airscoop")
        Me.TreeImageList.Images.SetKeyName(2, "Sunscoop")
        '
        'lvZones
        '
        Me.lvZones.AllowDrop = True
        Me.lvZones.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderZone, Me.ColumnHeaderAir, Me.ColumnHeaderSun})
        Me.lvZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvZones.FullRowSelect = True
        Me.lvZones.HideSelection = False
        Me.lvZones.Location = New System.Drawing.Point(0, 0)
        Me.lvZones.Name = "lvZones"
        Me.lvZones.Size = New System.Drawing.Size(680, 615)
        Me.lvZones.TabIndex = 0
        Me.lvZones.UseCompatibleStateImageBehavior = False
        Me.lvZones.View = System.Windows.Forms.View.Details
        Me.lvZones.Visible = False
        '
        'ColumnHeaderZone
        '
        Me.ColumnHeaderZone.Text = "Zone"
        Me.ColumnHeaderZone.Width = 200
        '
        'ColumnHeaderAir
        '
        Me.ColumnHeaderAir.Text = "Airscoops"
        Me.ColumnHeaderAir.Width = 230
        '
        'ColumnHeaderSun
        '
        Me.ColumnHeaderSun.Text = "Sunscoops"
        Me.ColumnHeaderSun.Width = 230
        '
        'ZoneControl
        '
        Me.ZoneControl.Location = New System.Drawing.Point(0, 0)
        Me.ZoneControl.Name = "ZoneControl"
        Me.ZoneControl.TabIndex = 1
        Me.ZoneControl.Visible = False
        '
        'AirControl
        '
        Me.AirControl.Location = New System.Drawing.Point(0, 0)
        Me.AirControl.Name = "AirControl"
        Me.AirControl.TabIndex = 2
        Me.AirControl.Visible = False
        '
        'SunControl
        '
        Me.SunControl.Location = New System.Drawing.Point(0, 0)
        Me.SunControl.Name = "SunControl"
        Me.SunControl.TabIndex = 3
        Me.SunControl.Visible = False
        '
        'frmExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 662)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmExplorer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DrameTec"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonAddAir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonAddSun As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonBuild As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonClearDF As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonRestoreDF As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabelTBD As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripTBDTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabelTerrain As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboTerrain As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonAirInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSunInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonAbout As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents TreeImageList As System.Windows.Forms.ImageList
    Friend WithEvents lvZones As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderZone As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderAir As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderSun As System.Windows.Forms.ColumnHeader
    Friend WithEvents ZoneControl As DrameTec.ctlZone
    Friend WithEvents AirControl As DrameTec.ctlAir
    Friend WithEvents SunControl As DrameTec.ctlSun
End Class

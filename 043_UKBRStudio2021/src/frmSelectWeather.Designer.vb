<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectWeather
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectWeather))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl2013Weather = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnGALDAVIABrowse = New System.Windows.Forms.Button()
        Me.txtDatabasePathGALDAVIA = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvWeather = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcMainColumn = New EDSL.Controls.Tree.TreeColumn()
        Me.nName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.tvDetails = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcWeatherYear = New EDSL.Controls.Tree.TreeColumn()
        Me.tcDescription = New EDSL.Controls.Tree.TreeColumn()
        Me.tcLatitude = New EDSL.Controls.Tree.TreeColumn()
        Me.tcLongitude = New EDSL.Controls.Tree.TreeColumn()
        Me.tcYear = New EDSL.Controls.Tree.TreeColumn()
        Me.nWeatherYear = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nDescription = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nLatitude = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nLongitude = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nYear = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.btnContinue = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(633, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please select a Tas Weather Database (GALDAVIA) file containing the CIBSE 2016 TRY fil" & _
    "e corresponding to the location of your building."
        '
        'lbl2013Weather
        '
        Me.lbl2013Weather.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl2013Weather.AutoSize = True
        Me.lbl2013Weather.Location = New System.Drawing.Point(7, 25)
        Me.lbl2013Weather.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl2013Weather.Name = "lbl2013Weather"
        Me.lbl2013Weather.Size = New System.Drawing.Size(314, 13)
        Me.lbl2013Weather.TabIndex = 1
        Me.lbl2013Weather.Text = "The weather year used in the 2013 project was: Nottingham TRY"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnGALDAVIABrowse)
        Me.GroupBox1.Controls.Add(Me.txtDatabasePathGALDAVIA)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 55)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(710, 54)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tas Weather Database (GALDAVIA) path:"
        '
        'btnGALDAVIABrowse
        '
        Me.btnGALDAVIABrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGALDAVIABrowse.Location = New System.Drawing.Point(665, 23)
        Me.btnGALDAVIABrowse.Margin = New System.Windows.Forms.Padding(2)
        Me.btnGALDAVIABrowse.Name = "btnGALDAVIABrowse"
        Me.btnGALDAVIABrowse.Size = New System.Drawing.Size(41, 22)
        Me.btnGALDAVIABrowse.TabIndex = 5
        Me.btnGALDAVIABrowse.Text = "..."
        Me.btnGALDAVIABrowse.UseVisualStyleBackColor = True
        '
        'txtDatabasePathGALDAVIA
        '
        Me.txtDatabasePathGALDAVIA.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabasePathGALDAVIA.Location = New System.Drawing.Point(5, 24)
        Me.txtDatabasePathGALDAVIA.Name = "txtDatabasePathGALDAVIA"
        Me.txtDatabasePathGALDAVIA.ReadOnly = True
        Me.txtDatabasePathGALDAVIA.Size = New System.Drawing.Size(659, 20)
        Me.txtDatabasePathGALDAVIA.TabIndex = 4
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.SplitContainer1)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 113)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(710, 408)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select Weather Year"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 15)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvWeather)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tvDetails)
        Me.SplitContainer1.Size = New System.Drawing.Size(701, 390)
        Me.SplitContainer1.SplitterDistance = 209
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 1
        '
        'tvWeather
        '
        Me.tvWeather.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvWeather.AutoRowHeight = True
        Me.tvWeather.BackColor = System.Drawing.SystemColors.Window
        Me.tvWeather.Columns.Add(Me.tcMainColumn)
        Me.tvWeather.DefaultToolTipProvider = Nothing
        Me.tvWeather.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvWeather.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvWeather.Location = New System.Drawing.Point(2, 2)
        Me.tvWeather.Margin = New System.Windows.Forms.Padding(2)
        Me.tvWeather.Model = Nothing
        Me.tvWeather.Name = "tvWeather"
        Me.tvWeather.NodeControls.Add(Me.nName)
        Me.tvWeather.SelectedNode = Nothing
        Me.tvWeather.Size = New System.Drawing.Size(205, 386)
        Me.tvWeather.TabIndex = 0
        Me.tvWeather.Text = "TreeViewAdv1"
        '
        'tcMainColumn
        '
        Me.tcMainColumn.Header = ""
        Me.tcMainColumn.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcMainColumn.TooltipText = Nothing
        Me.tcMainColumn.Width = 500
        '
        'nName
        '
        Me.nName.DataPropertyName = "Name"
        Me.nName.IncrementalSearchEnabled = True
        Me.nName.LeftMargin = 3
        Me.nName.ParentColumn = Me.tcMainColumn
        '
        'tvDetails
        '
        Me.tvDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvDetails.AutoRowHeight = True
        Me.tvDetails.BackColor = System.Drawing.SystemColors.Window
        Me.tvDetails.Columns.Add(Me.tcWeatherYear)
        Me.tvDetails.Columns.Add(Me.tcDescription)
        Me.tvDetails.Columns.Add(Me.tcLatitude)
        Me.tvDetails.Columns.Add(Me.tcLongitude)
        Me.tvDetails.Columns.Add(Me.tcYear)
        Me.tvDetails.DefaultToolTipProvider = Nothing
        Me.tvDetails.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvDetails.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvDetails.Location = New System.Drawing.Point(2, 0)
        Me.tvDetails.Margin = New System.Windows.Forms.Padding(2)
        Me.tvDetails.Model = Nothing
        Me.tvDetails.Name = "tvDetails"
        Me.tvDetails.NodeControls.Add(Me.nWeatherYear)
        Me.tvDetails.NodeControls.Add(Me.nDescription)
        Me.tvDetails.NodeControls.Add(Me.nLatitude)
        Me.tvDetails.NodeControls.Add(Me.nLongitude)
        Me.tvDetails.NodeControls.Add(Me.nYear)
        Me.tvDetails.SelectedNode = Nothing
        Me.tvDetails.Size = New System.Drawing.Size(490, 388)
        Me.tvDetails.TabIndex = 0
        Me.tvDetails.Text = "TreeViewAdv1"
        Me.tvDetails.UseColumns = True
        '
        'tcWeatherYear
        '
        Me.tcWeatherYear.Header = "Weather Year"
        Me.tcWeatherYear.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcWeatherYear.TooltipText = Nothing
        Me.tcWeatherYear.Width = 180
        '
        'tcDescription
        '
        Me.tcDescription.Header = "Description"
        Me.tcDescription.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDescription.TooltipText = Nothing
        Me.tcDescription.Width = 120
        '
        'tcLatitude
        '
        Me.tcLatitude.Header = "Latitude"
        Me.tcLatitude.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcLatitude.TooltipText = Nothing
        Me.tcLatitude.Width = 80
        '
        'tcLongitude
        '
        Me.tcLongitude.Header = "Longitude"
        Me.tcLongitude.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcLongitude.TooltipText = Nothing
        Me.tcLongitude.Width = 80
        '
        'tcYear
        '
        Me.tcYear.Header = "Year"
        Me.tcYear.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcYear.TooltipText = Nothing
        Me.tcYear.Width = 80
        '
        'nWeatherYear
        '
        Me.nWeatherYear.DataPropertyName = "Name"
        Me.nWeatherYear.IncrementalSearchEnabled = True
        Me.nWeatherYear.LeftMargin = 3
        Me.nWeatherYear.ParentColumn = Me.tcWeatherYear
        '
        'nDescription
        '
        Me.nDescription.DataPropertyName = "Description"
        Me.nDescription.IncrementalSearchEnabled = True
        Me.nDescription.LeftMargin = 3
        Me.nDescription.ParentColumn = Me.tcDescription
        '
        'nLatitude
        '
        Me.nLatitude.DataPropertyName = "Latitude"
        Me.nLatitude.IncrementalSearchEnabled = True
        Me.nLatitude.LeftMargin = 3
        Me.nLatitude.ParentColumn = Me.tcLatitude
        '
        'nLongitude
        '
        Me.nLongitude.DataPropertyName = "Longitude"
        Me.nLongitude.IncrementalSearchEnabled = True
        Me.nLongitude.LeftMargin = 3
        Me.nLongitude.ParentColumn = Me.tcLongitude
        '
        'nYear
        '
        Me.nYear.DataPropertyName = "Year"
        Me.nYear.IncrementalSearchEnabled = True
        Me.nYear.LeftMargin = 3
        Me.nYear.ParentColumn = Me.tcYear
        '
        'btnContinue
        '
        Me.btnContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinue.Enabled = False
        Me.btnContinue.Location = New System.Drawing.Point(644, 524)
        Me.btnContinue.Margin = New System.Windows.Forms.Padding(2)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(71, 23)
        Me.btnContinue.TabIndex = 4
        Me.btnContinue.Text = "Continue"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(569, 524)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(71, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmSelectWeather
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(725, 554)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnContinue)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lbl2013Weather)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(662, 380)
        Me.Name = "frmSelectWeather"
        Me.Text = "Select Weather"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl2013Weather As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnGALDAVIABrowse As System.Windows.Forms.Button
    Friend WithEvents txtDatabasePathGALDAVIA As System.Windows.Forms.TextBox
    Friend WithEvents btnContinue As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvWeather As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcMainColumn As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tvDetails As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcWeatherYear As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcDescription As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcLatitude As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcLongitude As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcYear As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nWeatherYear As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nDescription As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nLatitude As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nLongitude As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nYear As EDSL.Controls.Tree.NodeControls.NodeTextBox
End Class

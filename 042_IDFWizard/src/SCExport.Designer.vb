<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SCExport
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.textboxSourceTBD = New System.Windows.Forms.TextBox()
        Me.SourceButton = New System.Windows.Forms.Button()
        Me.lblSelectSourceFile = New System.Windows.Forms.Label()
        Me.lblSpecifyNew = New System.Windows.Forms.Label()
        Me.textboxNewIDFName = New System.Windows.Forms.TextBox()
        Me.lblDestinationFolder = New System.Windows.Forms.Label()
        Me.FolderButton = New System.Windows.Forms.Button()
        Me.textboxDestFolder = New System.Windows.Forms.TextBox()
        Me.dialogGetTBDPath = New System.Windows.Forms.OpenFileDialog()
        Me.dialogGetDestinationFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.dialogGetLibraryFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.dialogGetGALDAVIAPath = New System.Windows.Forms.OpenFileDialog()
        Me.CheckBoxICs = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUnusedConstr = New System.Windows.Forms.CheckBox()
        Me.CheckBoxInternalMass = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.dialogGetEPWPath = New System.Windows.Forms.OpenFileDialog()
        Me.dialogGetCSVPath = New System.Windows.Forms.OpenFileDialog()
        Me.GoButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.cbZeroBEThickness = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'textboxSourceTBD
        '
        Me.textboxSourceTBD.Location = New System.Drawing.Point(21, 67)
        Me.textboxSourceTBD.Name = "textboxSourceTBD"
        Me.textboxSourceTBD.Size = New System.Drawing.Size(380, 20)
        Me.textboxSourceTBD.TabIndex = 2
        '
        'SourceButton
        '
        Me.SourceButton.Location = New System.Drawing.Point(407, 66)
        Me.SourceButton.Name = "SourceButton"
        Me.SourceButton.Size = New System.Drawing.Size(27, 20)
        Me.SourceButton.TabIndex = 3
        Me.SourceButton.Text = "..."
        Me.SourceButton.UseVisualStyleBackColor = True
        '
        'lblSelectSourceFile
        '
        Me.lblSelectSourceFile.AutoSize = True
        Me.lblSelectSourceFile.Location = New System.Drawing.Point(18, 51)
        Me.lblSelectSourceFile.Name = "lblSelectSourceFile"
        Me.lblSelectSourceFile.Size = New System.Drawing.Size(119, 13)
        Me.lblSelectSourceFile.TabIndex = 4
        Me.lblSelectSourceFile.Text = "Select source file (TBD)"
        '
        'lblSpecifyNew
        '
        Me.lblSpecifyNew.AutoSize = True
        Me.lblSpecifyNew.Location = New System.Drawing.Point(18, 95)
        Me.lblSpecifyNew.Name = "lblSpecifyNew"
        Me.lblSpecifyNew.Size = New System.Drawing.Size(129, 13)
        Me.lblSpecifyNew.TabIndex = 7
        Me.lblSpecifyNew.Text = "Specify name for new IDF"
        '
        'textboxNewIDFName
        '
        Me.textboxNewIDFName.Location = New System.Drawing.Point(21, 111)
        Me.textboxNewIDFName.Name = "textboxNewIDFName"
        Me.textboxNewIDFName.Size = New System.Drawing.Size(380, 20)
        Me.textboxNewIDFName.TabIndex = 5
        '
        'lblDestinationFolder
        '
        Me.lblDestinationFolder.AutoSize = True
        Me.lblDestinationFolder.Location = New System.Drawing.Point(18, 139)
        Me.lblDestinationFolder.Name = "lblDestinationFolder"
        Me.lblDestinationFolder.Size = New System.Drawing.Size(120, 13)
        Me.lblDestinationFolder.TabIndex = 10
        Me.lblDestinationFolder.Text = "Select destination folder"
        '
        'FolderButton
        '
        Me.FolderButton.Location = New System.Drawing.Point(407, 154)
        Me.FolderButton.Name = "FolderButton"
        Me.FolderButton.Size = New System.Drawing.Size(27, 20)
        Me.FolderButton.TabIndex = 9
        Me.FolderButton.Text = "..."
        Me.FolderButton.UseVisualStyleBackColor = True
        '
        'textboxDestFolder
        '
        Me.textboxDestFolder.Location = New System.Drawing.Point(21, 155)
        Me.textboxDestFolder.Name = "textboxDestFolder"
        Me.textboxDestFolder.Size = New System.Drawing.Size(380, 20)
        Me.textboxDestFolder.TabIndex = 8
        '
        'dialogGetTBDPath
        '
        Me.dialogGetTBDPath.FileName = "OpenFileDialog1"
        '
        'dialogGetGALDAVIAPath
        '
        Me.dialogGetGALDAVIAPath.FileName = "OpenFileDialog1"
        '
        'CheckBoxICs
        '
        Me.CheckBoxICs.AutoSize = True
        Me.CheckBoxICs.Location = New System.Drawing.Point(21, 190)
        Me.CheckBoxICs.Name = "CheckBoxICs"
        Me.CheckBoxICs.Size = New System.Drawing.Size(144, 17)
        Me.CheckBoxICs.TabIndex = 35
        Me.CheckBoxICs.Text = "Export internal conditions"
        Me.CheckBoxICs.UseVisualStyleBackColor = True
        '
        'CheckBoxUnusedConstr
        '
        Me.CheckBoxUnusedConstr.AutoSize = True
        Me.CheckBoxUnusedConstr.Location = New System.Drawing.Point(21, 240)
        Me.CheckBoxUnusedConstr.Name = "CheckBoxUnusedConstr"
        Me.CheckBoxUnusedConstr.Size = New System.Drawing.Size(160, 17)
        Me.CheckBoxUnusedConstr.TabIndex = 44
        Me.CheckBoxUnusedConstr.Text = "Export unused constructions"
        Me.CheckBoxUnusedConstr.UseVisualStyleBackColor = True
        '
        'CheckBoxInternalMass
        '
        Me.CheckBoxInternalMass.AutoSize = True
        Me.CheckBoxInternalMass.Location = New System.Drawing.Point(21, 215)
        Me.CheckBoxInternalMass.Name = "CheckBoxInternalMass"
        Me.CheckBoxInternalMass.Size = New System.Drawing.Size(120, 17)
        Me.CheckBoxInternalMass.TabIndex = 45
        Me.CheckBoxInternalMass.Text = "Export internal mass"
        Me.CheckBoxInternalMass.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Enabled = False
        Me.Label4.Location = New System.Drawing.Point(14, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 2)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Longitude"
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(54, 0)
        Me.Label13.Margin = New System.Windows.Forms.Padding(0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(115, 6)
        Me.Label13.TabIndex = 33
        Me.Label13.Text = "Additional heat transfer"
        '
        'dialogGetEPWPath
        '
        Me.dialogGetEPWPath.FileName = "OpenFileDialog1"
        '
        'dialogGetCSVPath
        '
        Me.dialogGetCSVPath.FileName = "OpenFileDialog1"
        '
        'GoButton
        '
        Me.GoButton.Location = New System.Drawing.Point(359, 301)
        Me.GoButton.Name = "GoButton"
        Me.GoButton.Size = New System.Drawing.Size(75, 23)
        Me.GoButton.TabIndex = 46
        Me.GoButton.Text = "Export"
        Me.GoButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(21, 301)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 47
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'cbZeroBEThickness
        '
        Me.cbZeroBEThickness.AutoSize = True
        Me.cbZeroBEThickness.Location = New System.Drawing.Point(21, 265)
        Me.cbZeroBEThickness.Name = "cbZeroBEThickness"
        Me.cbZeroBEThickness.Size = New System.Drawing.Size(215, 17)
        Me.cbZeroBEThickness.TabIndex = 48
        Me.cbZeroBEThickness.Text = "Set building element thicknesses to zero"
        Me.cbZeroBEThickness.UseVisualStyleBackColor = True
        '
        'SCExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbZeroBEThickness)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.GoButton)
        Me.Controls.Add(Me.CheckBoxInternalMass)
        Me.Controls.Add(Me.CheckBoxUnusedConstr)
        Me.Controls.Add(Me.CheckBoxICs)
        Me.Controls.Add(Me.lblDestinationFolder)
        Me.Controls.Add(Me.FolderButton)
        Me.Controls.Add(Me.textboxDestFolder)
        Me.Controls.Add(Me.lblSpecifyNew)
        Me.Controls.Add(Me.textboxNewIDFName)
        Me.Controls.Add(Me.lblSelectSourceFile)
        Me.Controls.Add(Me.SourceButton)
        Me.Controls.Add(Me.textboxSourceTBD)
        Me.Name = "SCExport"
        Me.Size = New System.Drawing.Size(924, 428)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents textboxSourceTBD As System.Windows.Forms.TextBox
    Friend WithEvents SourceButton As System.Windows.Forms.Button
    Friend WithEvents lblSelectSourceFile As System.Windows.Forms.Label
    Friend WithEvents lblSpecifyNew As System.Windows.Forms.Label
    Friend WithEvents textboxNewIDFName As System.Windows.Forms.TextBox
    Friend WithEvents lblDestinationFolder As System.Windows.Forms.Label
    Friend WithEvents FolderButton As System.Windows.Forms.Button
    Friend WithEvents textboxDestFolder As System.Windows.Forms.TextBox
    Friend WithEvents dialogGetTBDPath As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dialogGetDestinationFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents dialogGetLibraryFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents dialogGetGALDAVIAPath As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CheckBoxICs As CheckBox
    Friend WithEvents CheckBoxUnusedConstr As CheckBox
    Friend WithEvents CheckBoxInternalMass As CheckBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents Label4 As Label
    Friend WithEvents TableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents Label13 As Label
    Friend WithEvents dialogGetEPWPath As OpenFileDialog
    Friend WithEvents dialogGetCSVPath As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GoButton As Button
    Friend WithEvents CancelButton As Button
    Friend WithEvents cbZeroBEThickness As CheckBox
End Class

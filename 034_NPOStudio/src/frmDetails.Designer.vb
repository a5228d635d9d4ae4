<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetails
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetails))
        Me.tlpMain = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpText = New System.Windows.Forms.TableLayoutPanel()
        Me.txtBuilding = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.imgBuild = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtClient = New System.Windows.Forms.TextBox()
        Me.imgClient = New System.Windows.Forms.PictureBox()
        Me.imgEng = New System.Windows.Forms.PictureBox()
        Me.imgComp = New System.Windows.Forms.PictureBox()
        Me.txtEngineer = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCompany = New System.Windows.Forms.TextBox()
        Me.txtCompanyLogo = New System.Windows.Forms.TextBox()
        Me.btnLogo = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.tlpButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.tlpMain.SuspendLayout()
        Me.tlpText.SuspendLayout()
        CType(Me.imgBuild, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgClient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgEng, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgComp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpMain
        '
        Me.tlpMain.ColumnCount = 1
        Me.tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMain.Controls.Add(Me.tlpText, 0, 0)
        Me.tlpMain.Controls.Add(Me.tlpButtons, 0, 1)
        Me.tlpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpMain.Location = New System.Drawing.Point(0, 0)
        Me.tlpMain.Name = "tlpMain"
        Me.tlpMain.RowCount = 2
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.tlpMain.Size = New System.Drawing.Size(556, 250)
        Me.tlpMain.TabIndex = 0
        '
        'tlpText
        '
        Me.tlpText.ColumnCount = 5
        Me.tlpText.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpText.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpText.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpText.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpText.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpText.Controls.Add(Me.txtBuilding, 2, 0)
        Me.tlpText.Controls.Add(Me.Label1, 0, 0)
        Me.tlpText.Controls.Add(Me.imgBuild, 1, 0)
        Me.tlpText.Controls.Add(Me.PictureBox1, 1, 4)
        Me.tlpText.Controls.Add(Me.Label5, 0, 4)
        Me.tlpText.Controls.Add(Me.Label4, 0, 1)
        Me.tlpText.Controls.Add(Me.txtClient, 2, 1)
        Me.tlpText.Controls.Add(Me.imgClient, 1, 1)
        Me.tlpText.Controls.Add(Me.imgEng, 1, 2)
        Me.tlpText.Controls.Add(Me.imgComp, 1, 3)
        Me.tlpText.Controls.Add(Me.txtEngineer, 2, 2)
        Me.tlpText.Controls.Add(Me.Label2, 0, 2)
        Me.tlpText.Controls.Add(Me.Label3, 0, 3)
        Me.tlpText.Controls.Add(Me.txtCompany, 2, 3)
        Me.tlpText.Controls.Add(Me.txtCompanyLogo, 2, 4)
        Me.tlpText.Controls.Add(Me.btnLogo, 3, 4)
        Me.tlpText.Controls.Add(Me.Button3, 4, 4)
        Me.tlpText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpText.Location = New System.Drawing.Point(20, 20)
        Me.tlpText.Margin = New System.Windows.Forms.Padding(20, 20, 20, 3)
        Me.tlpText.Name = "tlpText"
        Me.tlpText.RowCount = 5
        Me.tlpText.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpText.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpText.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpText.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpText.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpText.Size = New System.Drawing.Size(516, 157)
        Me.tlpText.TabIndex = 0
        '
        'txtBuilding
        '
        Me.txtBuilding.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBuilding.Location = New System.Drawing.Point(107, 5)
        Me.txtBuilding.Name = "txtBuilding"
        Me.txtBuilding.Size = New System.Drawing.Size(346, 20)
        Me.txtBuilding.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(37, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Building"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'imgBuild
        '
        Me.imgBuild.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.imgBuild.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.imgBuild.Image = CType(resources.GetObject("imgBuild.Image"), System.Drawing.Image)
        Me.imgBuild.Location = New System.Drawing.Point(86, 7)
        Me.imgBuild.Margin = New System.Windows.Forms.Padding(0)
        Me.imgBuild.Name = "imgBuild"
        Me.imgBuild.Size = New System.Drawing.Size(16, 16)
        Me.imgBuild.TabIndex = 8
        Me.imgBuild.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(86, 132)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 134)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Company Logo"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(48, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Client"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtClient
        '
        Me.txtClient.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtClient.Location = New System.Drawing.Point(107, 36)
        Me.txtClient.Name = "txtClient"
        Me.txtClient.Size = New System.Drawing.Size(346, 20)
        Me.txtClient.TabIndex = 3
        '
        'imgClient
        '
        Me.imgClient.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.imgClient.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.imgClient.Image = CType(resources.GetObject("imgClient.Image"), System.Drawing.Image)
        Me.imgClient.Location = New System.Drawing.Point(86, 38)
        Me.imgClient.Margin = New System.Windows.Forms.Padding(0)
        Me.imgClient.Name = "imgClient"
        Me.imgClient.Size = New System.Drawing.Size(16, 16)
        Me.imgClient.TabIndex = 11
        Me.imgClient.TabStop = False
        '
        'imgEng
        '
        Me.imgEng.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.imgEng.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.imgEng.Image = CType(resources.GetObject("imgEng.Image"), System.Drawing.Image)
        Me.imgEng.Location = New System.Drawing.Point(86, 69)
        Me.imgEng.Margin = New System.Windows.Forms.Padding(0)
        Me.imgEng.Name = "imgEng"
        Me.imgEng.Size = New System.Drawing.Size(16, 16)
        Me.imgEng.TabIndex = 9
        Me.imgEng.TabStop = False
        '
        'imgComp
        '
        Me.imgComp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.imgComp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.imgComp.Image = CType(resources.GetObject("imgComp.Image"), System.Drawing.Image)
        Me.imgComp.Location = New System.Drawing.Point(86, 100)
        Me.imgComp.Margin = New System.Windows.Forms.Padding(0)
        Me.imgComp.Name = "imgComp"
        Me.imgComp.Size = New System.Drawing.Size(16, 16)
        Me.imgComp.TabIndex = 10
        Me.imgComp.TabStop = False
        '
        'txtEngineer
        '
        Me.txtEngineer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEngineer.Location = New System.Drawing.Point(107, 67)
        Me.txtEngineer.Name = "txtEngineer"
        Me.txtEngineer.Size = New System.Drawing.Size(346, 20)
        Me.txtEngineer.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(32, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Engineer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 102)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Company"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCompany
        '
        Me.txtCompany.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCompany.Location = New System.Drawing.Point(107, 98)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(346, 20)
        Me.txtCompany.TabIndex = 7
        '
        'txtCompanyLogo
        '
        Me.txtCompanyLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCompanyLogo.Location = New System.Drawing.Point(107, 130)
        Me.txtCompanyLogo.Name = "txtCompanyLogo"
        Me.txtCompanyLogo.ReadOnly = True
        Me.txtCompanyLogo.Size = New System.Drawing.Size(346, 20)
        Me.txtCompanyLogo.TabIndex = 9
        '
        'btnLogo
        '
        Me.btnLogo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnLogo.Location = New System.Drawing.Point(459, 129)
        Me.btnLogo.Name = "btnLogo"
        Me.btnLogo.Size = New System.Drawing.Size(24, 23)
        Me.btnLogo.TabIndex = 10
        Me.btnLogo.Text = "..."
        Me.btnLogo.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(489, 129)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(24, 23)
        Me.Button3.TabIndex = 11
        Me.Button3.UseVisualStyleBackColor = True
        '
        'tlpButtons
        '
        Me.tlpButtons.ColumnCount = 3
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpButtons.Controls.Add(Me.Button2, 2, 0)
        Me.tlpButtons.Controls.Add(Me.Button1, 1, 0)
        Me.tlpButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpButtons.Location = New System.Drawing.Point(20, 200)
        Me.tlpButtons.Margin = New System.Windows.Forms.Padding(20)
        Me.tlpButtons.Name = "tlpButtons"
        Me.tlpButtons.RowCount = 1
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpButtons.Size = New System.Drawing.Size(516, 30)
        Me.tlpButtons.TabIndex = 1
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(438, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 13
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(357, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'dlgOpen
        '
        Me.dlgOpen.Filter = "Images (*.bmp, *.jpg, *.png, *.gif)|*.bmp;*.jpg;*.jpeg;*.png;*.gif"
        Me.dlgOpen.Title = "Select Company Logo Image"
        '
        'frmDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(556, 250)
        Me.Controls.Add(Me.tlpMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDetails"
        Me.ShowInTaskbar = False
        Me.Text = "Project Details"
        Me.tlpMain.ResumeLayout(False)
        Me.tlpText.ResumeLayout(False)
        Me.tlpText.PerformLayout()
        CType(Me.imgBuild, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgClient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgEng, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgComp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlpMain As TableLayoutPanel
    Friend WithEvents tlpText As TableLayoutPanel
    Friend WithEvents Label1 As Label
    Friend WithEvents tlpButtons As TableLayoutPanel
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtBuilding As TextBox
    Friend WithEvents txtEngineer As TextBox
    Friend WithEvents txtCompany As TextBox
    Friend WithEvents txtClient As TextBox
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents imgBuild As PictureBox
    Friend WithEvents imgEng As PictureBox
    Friend WithEvents imgComp As PictureBox
    Friend WithEvents imgClient As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtCompanyLogo As TextBox
    Friend WithEvents btnLogo As Button
    Friend WithEvents dlgOpen As OpenFileDialog
    Friend WithEvents Button3 As Button
End Class

Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls

Partial Class pnlGeneration
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents tlpGeneration As TableLayoutPanel
    Friend WithEvents tvwTasks As TreeViewAdv
    Friend WithEvents btnGenerate As Button
    Friend WithEvents colTask As TreeColumn
    Friend WithEvents colState As TreeColumn
    Friend WithEvents colProg As TreeColumn
    Friend WithEvents cmbCores As ComboBox
    Friend WithEvents lblTasks As Label
    Friend WithEvents btnExpand As Button
    Friend WithEvents btnCollapse As Button
    Friend WithEvents imgs As ImageList
    Friend WithEvents nodIcon As NodeIcon
    Friend WithEvents nodName As NodeTextBox
    Friend WithEvents nodState As NodeTextBox
    Friend WithEvents nodProg As NodeIcon
    Friend WithEvents NodeStateIcon1 As NodeStateIcon
    Friend WithEvents imgProgGreen As ImageList
    Friend WithEvents imgProgBlu As ImageList
    Friend WithEvents imgProgOrange As ImageList
    Friend WithEvents btnAbort As Button
    Friend WithEvents grpGen As GroupBox
    Friend WithEvents grpRun As GroupBox
    Friend WithEvents tlpRun As TableLayoutPanel
    Friend WithEvents radNew As RadioButton
    Friend WithEvents radOverwrite As RadioButton
    Friend WithEvents txtNewRun As TextBox
    Friend WithEvents cmbExistingRun As ComboBox
    Friend WithEvents ttGen As ToolTip
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents grpOutput As GroupBox
    Friend WithEvents imgOutput As ImageList
    Friend WithEvents tvwOutput As TreeView
    Friend WithEvents tlpGenOpt As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents lblPerform As Label
    Friend WithEvents lblIgnore As Label
    Friend WithEvents lblDone As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents pnlGen As Panel
    Friend WithEvents tlpGen As TableLayoutPanel
    Friend WithEvents chkActGenTbd As CheckBox
    Friend WithEvents chkActGenSys As CheckBox
    Friend WithEvents lblRef As Label
    Friend WithEvents lblNot As Label
    Friend WithEvents lblAct As Label
    Friend WithEvents lblBuilding As Label
    Friend WithEvents lblGenTBD As Label
    Friend WithEvents lblSimTBD As Label
    Friend WithEvents lblGenTPD As Label
    Friend WithEvents lblSimTPD As Label
    Friend WithEvents lblGenDoc As Label
End Class

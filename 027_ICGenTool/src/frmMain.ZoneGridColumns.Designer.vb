Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    Friend WithEvents HeatEmitterRadProp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HeatEmitterViewCoeff As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ThermLLProfile As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents CoolEmitterRadProp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CoolEmitterViewCoeff As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ThermULProfile As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents HumProfile As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DehumProfile As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DHWPerPerson As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DHWPerArea As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ignore As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class

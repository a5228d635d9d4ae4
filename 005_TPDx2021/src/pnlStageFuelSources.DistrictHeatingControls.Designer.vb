Partial Class pnlStageFuelSources
    Inherits TPDx2021.pnlBase

    Friend WithEvents tcCO2 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodCO2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodType As EDSL.Controls.Tree.NodeControls.NodeTextBox

    Friend WithEvents DistrictHeatingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCustom As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tcPE As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodPE As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents DH_SpecifyValues_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Boilers_MainsGas_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Boilers_LPG_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Boilers_Oil_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Boilers_MineralOilBiodiesel_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Boilers_HVOCookingOil_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Boilers_FAMEAnimalVegetableOils_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Boilers_B30D_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Boilers_Coal_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_ElectricHP_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Recovered_WasteCombustion_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Boilers_Biomass_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Boilers_Biogas_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Recovered_PowerStations_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Recovered_HighGradeProcess_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Recovered_LowGradeProcess_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Recovered_Geothermal_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Electricity_Pumping_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Electricity_NewCHP_Export_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Electricity_NewCHP_Flexible_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Electricity_NewCHP_Standard_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Electricity_2015plusCHP_Export_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Electricity_2015plusCHP_Flexible_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Electricity_2015plusCHP_Standard_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Electricity_pre2015CHP_Export_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Electricity_pre2015CHP_Flexible_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DH_Electricity_pre2015CHP_Standard_MenuItem As System.Windows.Forms.ToolStripMenuItem
End Class

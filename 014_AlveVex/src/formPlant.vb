' Shows the shared plant equipment list thisPlantEqList in an editable grid, where each item's
' regulations version, heating type and ASHP type can be chosen. On load the form reads the units
' system, localises its text and picks unit-specific column headers. It then fills the combo
' lists, recalculates every item's efficiency and greys cells that do not apply to a row's
' equipment type. Apply-to-all sets one regulations version on every item and recalculates it.
' Apply stores the grid data, passes it on through ApplyPlantChangesToTPD and reports the result;
' Apply, Exit and closing the form all end in ExitAlveVex.
Imports EDSL.Controls
Imports TasConv
Imports Microsoft.VisualBasic.Interaction
Imports System.ComponentModel

Public Class formPlant
    ''' <summary>
    ''' Stays False until the Load handler has finished all of its setup, so FormLoaded reports True
    ''' only once the grid is filled and greyed.
    ''' </summary>
    Private myFormLoaded As Boolean = False
    Public ReadOnly Property FormLoaded As Boolean
        Get
            Return myFormLoaded
        End Get
    End Property

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        ExitAlveVex()
    End Sub

    Private Sub formPlant_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the shared form reference before exiting, so nothing keeps pointing at a form
        ' that has closed.
        thePlantForm = Nothing
        ExitAlveVex()
    End Sub

    Private Sub formPlant_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim err As Exception

        'Set myUnitsSystem
        Try
            ' Any error from the converter is swallowed, which leaves myUnitsSystem at its
            ' previous value; unless that value is 1, the W and m² headers below are then chosen.
            myUnitsSystem = CShort(CType(New TasConverterClass, ITasConverter).GetGeneralSystem())
        Catch err
        End Try

        Me.Text = FmtStr("LBL_NPOPlantEfficiencyTool")
        btnApplyAll.Text = FmtStr("LBL_ApplyToAll")
        btnComplete.Text = FmtStr("LBL_Apply")
        btnExit.Text = FmtStr("LBL_ExitAndDiscardChanges")

        'First we set up the column names and tooltips, which will change based on rounding systems
        columnName.HeaderText = FmtStr("LBL_Name")
        columnRegsVersion.HeaderText = FmtStr("LBL_NPOVersion")
        columnType.HeaderText = FmtStr("LBL_Type")

        ' A units system of 1 gives the Btu/hr and ft² headers; every other value gives W and m².
        If myUnitsSystem = 1 Then
            columnHeatCap.HeaderText = FmtStr("LBL_HeatingCapacityBtuHr")
            columnCoolCap.HeaderText = FmtStr("LBL_CoolingCapacityBtuHr")
            columnLargeArea.HeaderText = FmtStr("LBL_LargeAreaFt2")
            columnServedArea.HeaderText = FmtStr("LBL_ServedAreaFt2")
        Else
            columnHeatCap.HeaderText = FmtStr("LBL_HeatingCapacityW")
            columnCoolCap.HeaderText = FmtStr("LBL_CoolingCapacityW")
            columnLargeArea.HeaderText = FmtStr("LBL_LargeAreaM2")
            columnServedArea.HeaderText = FmtStr("LBL_ServedAreaM2")
        End If

        columnHeatEff.HeaderText = FmtStr("LBL_HeatingEfficiencyPC")
        columnCoolEff.HeaderText = FmtStr("LBL_CoolingEfficiencyPC")
        columnHeatType.HeaderText = FmtStr("LBL_HeatingType")
        columnASHPType.HeaderText = FmtStr("LBL_ASHPType")
        columnIdenticalUnits.HeaderText = FmtStr("LBL_NumberOfIdenticalUnits")

        columnLargeArea.ToolTipText = FmtStr("STR_OnlyAppToBoilers")
        columnIdenticalUnits.ToolTipText = FmtStr("STR_OnlyAppToBoilersAndChillers")

        'Now set comboboxes for Regs
        comboRegs.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.NoneSelected))
        comboRegs.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2007))
        comboRegs.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2010))
        comboRegs.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2013))
        comboRegs.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2016))
        comboRegs.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2019))
        comboRegs.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2022))
        comboRegs.Text = EnumToStringNPORegsVersion(NPORegsVersion.NoneSelected)

        ' The grid column gets the same strings, in the same order, as comboRegs, so each row
        ' offers the same choices as the apply-to-all box.
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.NoneSelected))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2007))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2010))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2013))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2016))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2019))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2022))

        'Heating Types
        columnHeatType.Items.Add(EnumToStringBoilerFuel(PlantHeatingType.NoneSelected))
        columnHeatType.Items.Add(EnumToStringBoilerFuel(PlantHeatingType.Gas))
        columnHeatType.Items.Add(EnumToStringBoilerFuel(PlantHeatingType.Oil))
        columnHeatType.Items.Add(EnumToStringBoilerFuel(PlantHeatingType.ElectricOrNone))
        columnHeatType.Items.Add(EnumToStringBoilerFuel(PlantHeatingType.AllOther))

        'ASHP Types
        columnASHPType.Items.Add(EnumToStringASHPType(PlantASHPType.NoneSelected))
        columnASHPType.Items.Add(EnumToStringASHPType(PlantASHPType.PTAC))
        columnASHPType.Items.Add(EnumToStringASHPType(PlantASHPType.PTHP))
        columnASHPType.Items.Add(EnumToStringASHPType(PlantASHPType.RooftopAC))
        columnASHPType.Items.Add(EnumToStringASHPType(PlantASHPType.RooftopHP))

        'Set up datagrid
        dataGridPlant.AutoGenerateColumns = False
        ' With auto-generation off, only the columns defined on the form are shown, each bound to
        ' its property on the list items.
        dataGridPlant.DataSource = thisPlantEqList

        'First, set all plant efficiencies
        For Each thisPlant As clsPlantEquipment In thisPlantEqList
            ' Efficiencies are recalculated before greying, so the grid opens showing values
            ' computed from each item's current settings.
            thisPlant.CalcPlantEff()
        Next

        'Grey some cells out
        GreyCells()

        myFormLoaded = True
    End Sub

    Private Sub btnApplyAll_Click(sender As Object, e As EventArgs) Handles btnApplyAll.Click

        Dim regVal As Integer
        ' Leaving the box on the NoneSelected text makes the button do nothing, so the default
        ' choice never overwrites the versions on individual rows.
        If comboRegs.Text <> EnumToStringNPORegsVersion(NPORegsVersion.NoneSelected) Then
            regVal = StringToEnumNPORegsVersion(comboRegs.Text)
            For Each thisPlant As clsPlantEquipment In thisPlantEqList
                thisPlant.RegsVersion = regVal
                thisPlant.CalcPlantEff()
            Next
            ' Redraws the grid so that the new versions and recalculated efficiencies set on the
            ' list items become visible.
            dataGridPlant.Refresh()
        End If
    End Sub

    Private Sub btnComplete_Click(sender As Object, e As EventArgs) Handles btnComplete.Click
        'Ok then, lets clear out the stored plant data we have and 
        'resave it based on data grid values
        ApplyPlantDataStore()

        'Now we parse that data to TPD
        If ApplyPlantChangesToTPD() Then
            ' A False result from ApplyPlantChangesToTPD means no efficiencies were applied, which
            ' is reported with its own message.
            MsgBox(FmtStr("STR_PlantSuccessfullyApplied"), vbOKOnly, FmtStr("LBL_NPOPlantEfficiencyTool"))
        Else
            MsgBox(FmtStr("STR_NoEfficienciesToApply"), vbOKOnly, FmtStr("LBL_NPOPlantEfficiencyTool"))
        End If

        ' The tool exits after either message, so the user gets only one chance to apply.
        ExitAlveVex()
    End Sub

    Private Sub GreyCells()

        For thisRow As Long = 0 To dataGridPlant.RowCount - 1

            ' Cell 1 is read as the row's equipment type text, and both checks below compare it
            ' with the enum's display string.
            Dim greyCell As DataGridViewTextBoxCell = dataGridPlant.Rows(thisRow).Cells(1)

            If greyCell.Value <> EnumToStringPlantEquip(PlantEquip.Boiler) Then
                ' For every non-boiler row, the checkbox in cell 5 gets grey colours; only its
                ' style changes here.
                Dim greyCheck As DataGridViewCheckBoxCell = dataGridPlant.Rows(thisRow).Cells(5)

                greyCheck.Style.BackColor = Color.LightGray
                greyCheck.Style.ForeColor = Color.Gray
            End If

            ' The combo in cell 7 is read-only on every row except ASHP rows: a Boiler row gets
            ' ReadOnly True, and an ASHP row gets False.
            CType(dataGridPlant.Rows(thisRow).Cells(7), DataGridViewComboBoxCell).ReadOnly = (greyCell.Value <> EnumToStringPlantEquip(PlantEquip.ASHP))

        Next
    End Sub
End Class

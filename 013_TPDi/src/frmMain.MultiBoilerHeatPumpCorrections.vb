' Builds performance-correction tables for boilers and outdoor heat-pump units from a SQLite
' equipment database and attaches them to TPD objects. The multi-boiler routines reset a nominal
' value, read its maximum from the database, then append modifier tables that other Correct*
' routines fill, dropping any table whose fill fails. Each table-filling routine runs the same
' sequence: count distinct axis values to size the table, set the multiplier and axis variables,
' read the sorted axis values into dictionaries that map each value to its 1-based position, then
' place every data row by looking up those positions. Every query is closed through CloseReader
' before the next one runs. Failures are logged to the form's strDebugMessages list, and table
' names come from the form's rm resources.
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports EDSL.Controls.Tree

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns how many of the three steps failed (0 to 3) rather than stopping at the first
    ''' failure, so a boiler can end up with its nominal duty but only some correction tables.
    ''' </summary>
    Private Function CorrectMultiBoilerCapacity(_boiler As TPD.MultiBoiler, _boilerunit As String, _cnDB As SQLiteConnection) As Integer

        Dim iFail As Integer = 0

        '
        ' Reset modifiers
        '
        _boiler.Duty.Value = 0
        _boiler.Duty.Type = TPD.tpdSizedVariable.tpdVarSized
        ' Clearing modifiers before adding new tables keeps repeated runs on the same boiler from
        ' stacking duplicate correction tables.
        _boiler.Duty.ClearModifiers()

        ' MAX over all capacity rows for the named boiler; a name with no rows still yields one
        ' row holding NULL, which the IsDBNull test catches, leaving Duty at 0 and counting a
        ' failure.
        Dim comCapacity As SQLiteCommand = New SQLiteCommand("SELECT MAX(cap.Capacity) FROM HPB_Capacity cap JOIN HeatPumpBoiler b ON b.HeatPumpBoilerID = cap.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", _cnDB)
        comCapacity.Parameters.AddWithValue("@BoilerName", _boilerunit)

        Dim drCapacity As SQLiteDataReader = comCapacity.ExecuteReader()

        If (drCapacity.Read() AndAlso Not drCapacity.IsDBNull(0)) Then
            ' The stored capacity is scaled by 1000, e.g. 12.5 in the table becomes a duty of
            ' 12500.
            _boiler.Duty.Value = drCapacity.GetValue(0) * 1000
        Else
            strDebugMessages.Add("No capacity found for Boiler '" & _boilerunit & "'")
            iFail += 1
        End If
        ' The reader is closed before the correction queries below run on the same connection.
        CloseReader(drCapacity, comCapacity)

        ' The table is appended first and filled afterwards; if filling fails, RemoveModifier is
        ' given GetModifierCount(), the position of the table just appended, so only that table is
        ' dropped and earlier modifiers stay.
        Dim tabCorrectW As TPD.ProfileDataModifierTable = _boiler.Duty.AddModifierTable
        tabCorrectW.Name = rm.GetString("LBL_DutyCorrectionWaterTemperature")
        If (CorrectBoilerByWaterTemp(_cnDB, tabCorrectW, _boilerunit) = False) Then
            _boiler.Duty.RemoveModifier(_boiler.Duty.GetModifierCount())
            strDebugMessages.Add("Duty Correction for Water Temperature failed for Boiler '" & _boilerunit & "'")
            iFail += 1
        End If

        Dim tabCorrectH As TPD.ProfileDataModifierTable = _boiler.Duty.AddModifierTable
        tabCorrectH.Name = rm.GetString("LBL_DutyCorrectionWaterFlowRate")
        ' The trailing 1 selects the capacity variant of the flow-rate correction; the efficiency
        ' routine below passes 2 for the same table source.
        If (CorrectBoilerByWaterFlowRate(_cnDB, tabCorrectH, _boilerunit, 1) = False) Then
            _boiler.Duty.RemoveModifier(_boiler.Duty.GetModifierCount())
            strDebugMessages.Add("Duty Correction for Water Flow Rate failed for Boiler '" & _boilerunit & "'")
            iFail += 1
        End If

        Return iFail

    End Function

    ''' <summary>
    ''' Same pattern as the capacity routine but for the first boiler efficiency entry; returns the
    ''' count of failed steps (0 to 3). The efficiency's Type is not reset here, only its value and
    ''' modifiers.
    ''' </summary>
    Private Function CorrectMultiBoilerPower(_boiler As TPD.MultiBoiler, _boilerunit As String, _cnDB As SQLiteConnection) As Integer

        Dim iFail As Integer = 0

        '
        ' Reset Modifiers and nominal value
        '
        _boiler.GetBoilerEfficiency(1).Value = 0
        _boiler.GetBoilerEfficiency(1).ClearModifiers()

        Dim comEfficieny As SQLiteCommand = New SQLiteCommand("SELECT MAX(eff.COP) FROM HPB_Efficiency eff JOIN HeatPumpBoiler b ON b.HeatPumpBoilerID = eff.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", _cnDB)
        comEfficieny.Parameters.AddWithValue("@BoilerName", _boilerunit)

        Dim drEfficiency As SQLiteDataReader = comEfficieny.ExecuteReader()

        If (drEfficiency.Read() AndAlso Not drEfficiency.IsDBNull(0)) Then
            ' The stored COP is scaled by 100, e.g. a COP of 3.2 becomes an efficiency value of
            ' 320.
            _boiler.GetBoilerEfficiency(1).Value = drEfficiency.GetValue(0) * 100
        Else
            strDebugMessages.Add("No COP found for Boiler '" & _boilerunit & "'")
            iFail += 1
        End If
        CloseReader(drEfficiency, comEfficieny)

        Dim tabCorrectV As TPD.ProfileDataModifierTable = _boiler.GetBoilerEfficiency(1).AddModifierTable
        tabCorrectV.Name = rm.GetString("LBL_EfficiencyCorrectionPartLoad")
        If (CorrectBoilerByTempAndPartLoad(_cnDB, tabCorrectV, _boilerunit) = False) Then
            ' Drops the part-load table just appended when CorrectBoilerByTempAndPartLoad reports
            ' failure, then continues with the flow-rate table.
            _boiler.GetBoilerEfficiency(1).RemoveModifier(_boiler.GetBoilerEfficiency(1).GetModifierCount())
            strDebugMessages.Add("Efficiency Correction for Part Load failed for Boiler '" & _boilerunit & "'")
            iFail += 1
        End If

        Dim tabCorrectH As TPD.ProfileDataModifierTable = _boiler.GetBoilerEfficiency(1).AddModifierTable
        tabCorrectH.Name = rm.GetString("LBL_EfficiencyCorrectionWaterFlowRate")
        If (CorrectBoilerByWaterFlowRate(_cnDB, tabCorrectH, _boilerunit, 2) = False) Then
            _boiler.GetBoilerEfficiency(1).RemoveModifier(_boiler.GetBoilerEfficiency(1).GetModifierCount())
            strDebugMessages.Add("Efficiency Correction for Water Flow Rate failed for Boiler '" & _boilerunit & "'")
            iFail += 1
        End If

        Return iFail

    End Function


    Private Function CorrectMultiBoilerPressureDrop(_boiler As TPD.MultiBoiler, _boilerunit As String, _cnDB As SQLiteConnection) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Fills a two-axis table of wet-bulb and dry-bulb temperatures for one outdoor unit, variable
    ''' and mode. In mode 1 axis 1 holds WB values and axis 2 DB values; otherwise the axes swap, so
    ''' axis 1 holds DB values and axis 2 WB values. The count query's column order follows the same
    ''' swap, so SetSize gets the axis lengths in matching order.
    ''' </summary>
    Private Function CorrectASHPByTemperature(ByVal cnDB As SQLiteConnection, tabMod As TPD.ProfileDataModifierTable, ByVal strUnitName As String, iVar As Integer, iMode As Integer) As Boolean

        Dim comCapa As SQLiteCommand
        If iMode = 1 Then
            comCapa = New SQLiteCommand("SELECT COUNT(DISTINCT ct.WB), COUNT(DISTINCT ct.DB) FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = 1", cnDB)
        Else
            comCapa = New SQLiteCommand("SELECT COUNT(DISTINCT ct.DB), COUNT(DISTINCT ct.WB) FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = 2", cnDB)
        End If
        comCapa.Parameters.AddWithValue("@OUName", strUnitName)
        comCapa.Parameters.AddWithValue("@Variable", iVar)
        Dim drCapa As SQLiteDataReader = comCapa.ExecuteReader

        ' A COUNT query always yields one row, so an empty result shows up as zero axis sizes,
        ' which the check below rejects.
        If drCapa.Read() Then
            tabMod.SetSize(drCapa.GetValue(0), drCapa.GetValue(1), 0)
            CloseReader(drCapa, comCapa)
        Else
            CloseReader(drCapa, comCapa)
            Return False
        End If

        If tabMod.GetAxisSize(1) = 0 OrElse tabMod.GetAxisSize(2) = 0 Then
            Return False
        End If

        ' Set only after the size check, so a rejected table is left with its size but no
        ' multiplier or variables.
        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdModMulColumn
        If iMode = 1 Then
            ' In mode 1 the row axis is AWB and the column axis ADB; in the other mode the row
            ' axis carries no variable type and the column axis is AEDB.
            tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdVariableTypeAWBCaseTemperature)
            tabMod.SetVariable(2, TPD.tpdProfileDataVariableType.tpdVariableTypeADBCaseTemperature)
        Else
            tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdVariableTypeUnassigned)
            tabMod.SetVariable(2, TPD.tpdProfileDataVariableType.tpdVariableTypeAEDBCaseTemperature)
        End If

        ' GROUP BY DB returns one row per distinct dry-bulb value in ascending order, so positions
        ' are assigned in that order, e.g. DB values 2, 7, 12 get positions 1, 2, 3.
        Dim comAWB As SQLiteCommand = New SQLiteCommand("SELECT ct.DB FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode GROUP BY ct.DB ORDER BY ct.DB, ct.WB", cnDB)
        comAWB.Parameters.AddWithValue("@OUName", strUnitName)
        comAWB.Parameters.AddWithValue("@Variable", iVar)
        comAWB.Parameters.AddWithValue("@Mode", iMode)
        Dim drAWB As SQLiteDataReader = comAWB.ExecuteReader()

        ' Maps each DB value to its axis position; keys are Doubles, so the lookups in the data
        ' loop need the exact same stored values.
        Dim dicVDB As Dictionary(Of Double, Integer) = New Dictionary(Of Double, Integer)
        Dim iCountV As Integer = 0

        While drAWB.Read()

            Dim dVDB As Double = drAWB.GetValue(0)

            ' Skips a value already seen, so a repeated row cannot advance the position past the
            ' axis size set earlier.
            If dicVDB.ContainsKey(dVDB) = False Then

                iCountV += 1
                If iMode = 1 Then
                    tabMod.SetAxisValue(2, iCountV, dVDB)
                Else
                    tabMod.SetAxisValue(1, iCountV, dVDB)
                End If
                dicVDB.Add(dVDB, iCountV)

            End If

        End While
        CloseReader(drAWB, comAWB)

        ' Same mapping for the wet-bulb values: one row per distinct WB, each numbered in the
        ' order the query returns it and written to axis 1 in mode 1 or axis 2 otherwise.
        Dim comDB As SQLiteCommand = New SQLiteCommand("SELECT ct.WB FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode GROUP BY ct.WB ORDER BY ct.DB, ct.WB", cnDB)
        comDB.Parameters.AddWithValue("@OUName", strUnitName)
        comDB.Parameters.AddWithValue("@Variable", iVar)
        comDB.Parameters.AddWithValue("@Mode", iMode)
        Dim drDB As SQLiteDataReader = comDB.ExecuteReader()

        Dim dicVWB As Dictionary(Of Double, Integer) = New Dictionary(Of Double, Integer)
        Dim iCountW As Integer = 0

        While drDB.Read()

            Dim dVWB As Double = drDB.GetValue(0)

            If dicVWB.ContainsKey(dVWB) = False Then

                iCountW += 1
                If iMode = 1 Then
                    tabMod.SetAxisValue(1, iCountW, dVWB)
                Else
                    tabMod.SetAxisValue(2, iCountW, dVWB)
                End If
                dicVWB.Add(dVWB, iCountW)

            End If

        End While
        CloseReader(drDB, comDB)

        ' Reads every data point; each row's DB and WB are turned back into axis positions through
        ' the two dictionaries built above.
        Dim comData As SQLiteCommand = New SQLiteCommand("SELECT ou.Name AS 'Unit', ct.DB, ct.WB, ct.RC, ct.RPI FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode ORDER BY ct.DB, ct.WB", cnDB)
        comData.Parameters.AddWithValue("@OUName", strUnitName)
        comData.Parameters.AddWithValue("@Variable", iVar)
        comData.Parameters.AddWithValue("@Mode", iMode)
        Dim drData As SQLiteDataReader = comData.ExecuteReader()

        While drData.Read()

            ' iVar 1 writes the RC column and iVar 2 the RPI column; any other iVar writes no
            ' cells but the method still returns True.
            Select Case iVar

                Case 1
                    If iMode = 1 Then
                        ' Mode 1 puts WB on the first index and DB on the second, e.g. a row with
                        ' DB 7 and WB 6 where dicVWB(6)=1 and dicVDB(7)=2 fills cell (1,2) with
                        ' RC. Rows with the same DB and WB write the same cell, so the last one
                        ' read wins.
                        tabMod.SetDataValue(dicVWB(drData.GetValue(2)), dicVDB(drData.GetValue(1)), 1, drData.GetValue(3))
                    Else
                        tabMod.SetDataValue(dicVDB(drData.GetValue(1)), dicVWB(drData.GetValue(2)), 1, drData.GetValue(3))
                    End If

                Case 2
                    If iMode = 1 Then
                        tabMod.SetDataValue(dicVWB(drData.GetValue(2)), dicVDB(drData.GetValue(1)), 1, drData.GetValue(4))
                    Else
                        tabMod.SetDataValue(dicVDB(drData.GetValue(1)), dicVWB(drData.GetValue(2)), 1, drData.GetValue(4))
                    End If

            End Select

        End While
        CloseReader(drData, comData)

        Return True

    End Function

    ''' <summary>
    ''' Builds a one-axis table over the unit's total index values, scaled to absolute values by the
    ''' unit's own IndexValue and dNominal, with a leading point of 0 reserved at position 1. bWater
    ''' does not affect the result.
    ''' </summary>
    Private Function CorrectHPByIndex(ByVal cnDB As SQLiteConnection, tabMod As TPD.ProfileDataModifierTable, ByVal strUnitName As String, iVar As Integer, iMode As Integer, dNominal As Double, Optional bWater As Boolean = False) As Boolean

        ' COUNT alongside a plain column returns one row even when nothing matches; IndexValue is
        ' then NULL, which sends the method to the failure branch.
        Dim comCapa As SQLiteCommand = New SQLiteCommand("SELECT COUNT(DISTINCT ci.TotalIndexValue), ou.IndexValue FROM OutdoorUnit ou JOIN OU_CTI ci ON ci.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ci.Variable_VariableID = @Variable AND ci.Mode_ModeID = @Mode", cnDB)
        comCapa.Parameters.AddWithValue("@OUName", strUnitName)
        comCapa.Parameters.AddWithValue("@Variable", iVar)
        comCapa.Parameters.AddWithValue("@Mode", iMode)
        Dim drCapa As SQLiteDataReader = comCapa.ExecuteReader()

        Dim dIndex As Double

        If drCapa.Read() AndAlso Not drCapa.IsDBNull(1) Then
            ' One extra slot for the zero point, e.g. three distinct totals give an axis of size
            ' 4.
            tabMod.SetSize(drCapa.GetValue(0) + 1, 0, 0)
            dIndex = drCapa.GetValue(1)
            CloseReader(drCapa, comCapa)
        Else
            CloseReader(drCapa, comCapa)
            Return False
        End If

        ' A size of 1 means only the reserved zero point exists and no index data was found.
        If tabMod.GetAxisSize(1) = 1 Then
            Return False
        End If

        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdModMulColumn

        If iVar = 1 Then
            tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdVariableTypeRatedCapacityIndex)
        Else
            tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdVariableTypeRatedPowerInputIndex)
        End If

        tabMod.SetAxisValue(1, 1, 0)

        Dim comData As SQLiteCommand = New SQLiteCommand("SELECT ci.TotalIndexValue FROM OutdoorUnit ou JOIN OU_CTI ci ON ci.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ci.Variable_VariableID = @Variable AND ci.Mode_ModeID = @Mode GROUP BY ci.TotalIndexValue ORDER BY ci.TotalIndexValue", cnDB)
        comData.Parameters.AddWithValue("@OUName", strUnitName)
        comData.Parameters.AddWithValue("@Variable", iVar)
        comData.Parameters.AddWithValue("@Mode", iMode)
        Dim drData As SQLiteDataReader = comData.ExecuteReader()

        Dim dicTot As Dictionary(Of Double, Integer) = New Dictionary(Of Double, Integer)
        Dim iCount As Integer = 0

        ' Starting the counter at 1 makes the first database value land at position 2, after the
        ' zero point.
        iCount += 1

        While drData.Read()

            Dim dTot As Double = drData.GetValue(0)

            If dicTot.ContainsKey(dTot) = False Then

                iCount += 1
                ' Axis value is the total index as a fraction of the unit index times the nominal,
                ' e.g. a total of 13 on a unit with IndexValue 10 and dNominal 20000 gives 26000.
                tabMod.SetAxisValue(1, iCount, (dTot / dIndex) * dNominal)
                dicTot.Add(dTot, iCount)

            End If

        End While
        CloseReader(drData, comData)

        Dim dValue As Double = 1

        ' The reserved first point maps 0 on the axis to a correction of 0.
        tabMod.SetDataValue(1, 1, 1, 0)

        Dim comData2 As SQLiteCommand = New SQLiteCommand("SELECT ou.Name AS 'Unit', ci.TotalIndexValue, ci.RC, ci.RPI FROM OutdoorUnit ou JOIN OU_CTI ci ON ci.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ci.Variable_VariableID = @Variable AND ci.Mode_ModeID = @Mode ORDER BY ci.TotalIndexValue", cnDB)
        comData2.Parameters.AddWithValue("@OUName", strUnitName)
        comData2.Parameters.AddWithValue("@Variable", iVar)
        comData2.Parameters.AddWithValue("@Mode", iMode)
        Dim drData2 As SQLiteDataReader = comData2.ExecuteReader()

        Dim dTemp As Double

        While drData2.Read()

            Select Case iVar

                Case 1
                    ' dValue stays 1, so the stored RC or RPI is written unchanged; the column
                    ' chosen depends on iVar.
                    dTemp = drData2.GetValue(2) / dValue
                Case 2
                    dTemp = drData2.GetValue(3) / dValue

            End Select

            ' Each row is placed by its total index; duplicate totals overwrite the same cell.
            tabMod.SetDataValue(dicTot(drData2.GetValue(1)), 1, 1, dTemp)

        End While
        CloseReader(drData2, comData2)

        Return True

    End Function

    ''' <summary>
    ''' Builds a one-axis table keyed on RC, always reading the variable 2 rows whatever iVar is;
    ''' iVar only chooses the axis variable type and whether RC or RPI becomes the cell value.
    ''' dNominal scales the axis, and bWater does not affect the result.
    ''' </summary>
    Private Function CorrectHPByDemand(ByVal cnDB As SQLiteConnection, tabMod As TPD.ProfileDataModifierTable, ByVal strUnitName As String, iVar As Integer, iMode As Integer, dNominal As Double, Optional bWater As Boolean = False) As Boolean

        Dim comCapa As SQLiteCommand = New SQLiteCommand("SELECT COUNT(DISTINCT ci.RC) FROM OutdoorUnit ou JOIN OU_CTI ci ON ci.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ci.Variable_VariableID = 2 AND ci.Mode_ModeID = @Mode", cnDB)
        comCapa.Parameters.AddWithValue("@OUName", strUnitName)
        comCapa.Parameters.AddWithValue("@Mode", iMode)
        Dim drCapa As SQLiteDataReader = comCapa.ExecuteReader()

        If drCapa.Read() Then
            ' Axis length is the number of distinct RC values; the COUNT row is always present, so
            ' an empty result shows up as size 0.
            tabMod.SetSize(drCapa.GetValue(0), 0, 0)
            CloseReader(drCapa, comCapa)
        Else
            CloseReader(drCapa, comCapa)
            Return False
        End If

        ' No RC rows for this unit and mode means there is nothing to build.
        If tabMod.GetAxisSize(1) = 0 Then
            Return False
        End If

        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdModMulColumn

        If iVar = 1 Then
            tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdVariableTypeRatedCapacityIndex)
        Else
            tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdVariableTypeRatedPowerInputIndex)
        End If

        ' Distinct RC values in ascending order become axis points scaled by the nominal, e.g. RC
        ' 0.5 with dNominal 10000 gives an axis value of 5000.
        Dim comData2 As SQLiteCommand = New SQLiteCommand("SELECT ci.RC FROM OutdoorUnit ou JOIN OU_CTI ci ON ci.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ci.Variable_VariableID = 2 AND ci.Mode_ModeID = @Mode GROUP BY ci.RC ORDER BY ci.RC", cnDB)
        comData2.Parameters.AddWithValue("@OUName", strUnitName)
        comData2.Parameters.AddWithValue("@Mode", iMode)
        Dim drData2 As SQLiteDataReader = comData2.ExecuteReader()

        Dim dicRC As Dictionary(Of Double, Integer) = New Dictionary(Of Double, Integer)
        Dim iCount2 As Integer = 0

        While drData2.Read()

            Dim dRC As Double = drData2.GetValue(0)

            If dicRC.ContainsKey(dRC) = False Then

                iCount2 += 1
                tabMod.SetAxisValue(1, iCount2, dRC * dNominal)
                dicRC.Add(dRC, iCount2)

            End If

        End While
        CloseReader(drData2, comData2)

        Dim comData As SQLiteCommand = New SQLiteCommand("SELECT ou.Name AS 'Unit', ci.RC, ci.RPI FROM OutdoorUnit ou JOIN OU_CTI ci ON ci.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ci.Variable_VariableID = 2 AND ci.Mode_ModeID = @Mode ORDER BY ci.RC", cnDB)
        comData.Parameters.AddWithValue("@OUName", strUnitName)
        comData.Parameters.AddWithValue("@Mode", iMode)
        Dim drData As SQLiteDataReader = comData.ExecuteReader()

        Dim dValue As Double

        While drData.Read()

            Select Case iVar

                Case 1
                    ' For iVar 1 the cell holds the RC itself, so it matches the axis fraction;
                    ' for iVar 2 it holds the RPI recorded at that RC, e.g. 0.42.
                    dValue = drData.GetValue(1)
                Case 2
                    dValue = drData.GetValue(2)

            End Select

            ' Rows with the same RC write the same cell, so the last one read wins.
            tabMod.SetDataValue(dicRC(drData.GetValue(1)), 1, 1, dValue)

        End While
        CloseReader(drData, comData)

        Return True

    End Function

    ''' <summary>
    ''' Builds a one-axis defrost correction table for heat-pump mode 1 and variable 1, keyed on
    ''' outdoor dry-bulb temperature (ODB) with CF as the cell value. No axis variable type is
    ''' assigned.
    ''' </summary>
    Private Function CorrectHPByDefrost(cnDB As SQLiteConnection, tabMod As TPD.ProfileDataModifierTable, strUnitName As String) As Boolean

        Dim comCapa As SQLiteCommand = New SQLiteCommand("SELECT COUNT(DISTINCT cf.ODB) FROM OutdoorUnit ou JOIN OU_CFD cf ON cf.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND cf.Variable_VariableID = 1 AND cf.Mode_ModeID = 1", cnDB)
        comCapa.Parameters.AddWithValue("@OUName", strUnitName)
        Dim drCapa As SQLiteDataReader = comCapa.ExecuteReader()

        If drCapa.Read() Then
            ' Distinct ODB count sets the axis length; a unit with no defrost rows gives 0 and is
            ' rejected below.
            tabMod.SetSize(drCapa.GetValue(0), 0, 0)
            CloseReader(drCapa, comCapa)
        Else
            CloseReader(drCapa, comCapa)
            Return False
        End If

        If tabMod.GetAxisSize(1) = 0 Then
            Return False
        End If

        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdModMulColumn
        tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdVariableTypeUnassigned)

        ' Ascending distinct ODB values are numbered 1 upward, e.g. -7, 2, 7 get positions 1, 2,
        ' 3.
        Dim comDODBT As SQLiteCommand = New SQLiteCommand("SELECT cf.ODB FROM OutdoorUnit ou JOIN OU_CFD cf ON cf.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND cf.Variable_VariableID = 1 AND cf.Mode_ModeID = 1 GROUP BY cf.ODB ORDER BY cf.ODB", cnDB)
        comDODBT.Parameters.AddWithValue("@OUName", strUnitName)
        Dim drDODBT As SQLiteDataReader = comDODBT.ExecuteReader()

        Dim dicODT As Dictionary(Of Double, Integer) = New Dictionary(Of Double, Integer)
        Dim iCount As Integer = 0

        While drDODBT.Read()

            Dim dODBT As Double = drDODBT.GetValue(0)

            If dicODT.ContainsKey(dODBT) = False Then

                iCount += 1
                tabMod.SetAxisValue(1, iCount, dODBT)
                dicODT.Add(dODBT, iCount)

            End If

        End While
        CloseReader(drDODBT, comDODBT)

        Dim comData As SQLiteCommand = New SQLiteCommand("SELECT ou.Name AS 'Unit', cf.ODB, cf.CF FROM OutdoorUnit ou JOIN OU_CFD cf ON cf.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND cf.Variable_VariableID = 1 AND cf.Mode_ModeID = 1 ORDER BY cf.ODB", cnDB)
        comData.Parameters.AddWithValue("@OUName", strUnitName)
        Dim drData As SQLiteDataReader = comData.ExecuteReader()

        While drData.Read()

            ' Places each CF at its ODB position; repeated ODB rows overwrite the same cell.
            tabMod.SetDataValue(dicODT(drData.GetValue(1)), 1, 1, drData.GetValue(2))

        End While
        CloseReader(drData, comData)

        Return True

    End Function

    ''' <summary>
    ''' Closes the reader before disposing its command. Every query above, including the
    ''' early-return paths, passes through here, so no reader is left open on the shared connection
    ''' when the next command runs.
    ''' </summary>
    Private Sub CloseReader(dr As SQLiteDataReader, com As SQLiteCommand)
        dr.Close()
        com.Dispose()
    End Sub

End Class

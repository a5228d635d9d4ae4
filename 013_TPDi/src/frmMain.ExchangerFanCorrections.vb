Imports EDSL.Controls.UITextBoxLib.UITextBox
Imports System.ComponentModel

Imports System.Data.SQLite
Imports TPD

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Correct the exchanger efficiency
    ''' </summary>
    ''' <param name="_exchanger"></param>
    ''' <param name="_rvunit">Recovery Unit Name</param>
    ''' <param name="_cnDB">SQLite Connection</param>
    ''' <returns>0 if succesfull; >0 is errors</returns>
    ''' <remarks>Only handles sensible efficiency for now</remarks>
    Private Function CorrectExchangerEfficiency(ByVal _exchanger As TPD.Exchanger, ByVal _rvunit As String, ByVal _cnDB As SQLiteConnection) As Integer
        Dim iErrors As Integer = 0

        ' Default to zone
        _exchanger.ExchangerType = TPD.tpdExchangerType.ID_UNITARY_ZONE
        ' Default to recovery
        _exchanger.ExchLatType = TPD.tpdExchangerLatentType.ID_LATENT_RECOVERY

        ' Each call adds one flow-rate table per efficiency, so clearing first keeps repeated runs
        ' from stacking tables.
        _exchanger.SensibleEfficiency.ClearModifiers()
        _exchanger.LatentEfficiency.ClearModifiers()

        ' Get Sensible Efficiency 

        Dim cmd As SQLiteCommand = New SQLiteCommand("SELECT MAX(rvp.SensibleEfficiency), MAX(rvp.EnthalpyEfficiencyHeating), MAX(rvp.EnthalpyEfficiencyCooling) " &
        "FROM RV_Parameters rvp " &
        "JOIN RecoveryVentilator rv ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
        "WHERE rv.Name = @RVName", _cnDB)
        cmd.Parameters.AddWithValue("@RVName", _rvunit)
        Dim reader As SQLiteDataReader = cmd.ExecuteReader()
        If reader.Read() AndAlso Not reader.IsDBNull(0) Then
            _exchanger.SensibleEfficiency.Value = reader.GetValue(0) / 100 ' convert from percent to decimal
            ' Latent efficiency is the mean of the maximum heating and maximum cooling enthalpy
            ' efficiencies, as a fraction. For example, 70 and 60 give 0.65.
            _exchanger.LatentEfficiency.Value = (reader.GetValue(1) + reader.GetValue(2)) / 2 / 100
        Else
            strDebugMessages.Add("No sensible efficiency and or enthalpy efficiency found for Recovery Ventilator '" + _rvunit + "'")
            iErrors += 1
        End If

        ' Add the modifier
        Dim tabCorrSEvsFR As ProfileDataModifierTable = _exchanger.SensibleEfficiency.AddModifierTable()
        tabCorrSEvsFR.Name = rm.GetString("LBL_SensibleEfficiencyCorrectionFlowRate")

        ' A failed table counts as one error. The base efficiency set above stays in place.
        If Not CorrectExchangerSEByFlowRate(_cnDB, tabCorrSEvsFR, _rvunit) Then
            Dim _insertPosition As Integer = _exchanger.SensibleEfficiency.GetModifierCount()
            _exchanger.SensibleEfficiency.RemoveModifier(_insertPosition)
            strDebugMessages.Add("Sensible Efficiency Correction for Flow Rate failed for Recovery Ventilator '" + _rvunit + "'")
            iErrors += 1
        End If

        Dim tabCorrEEvsFR As ProfileDataModifierTable = _exchanger.LatentEfficiency.AddModifierTable()
        tabCorrEEvsFR.Name = rm.GetString("LBL_EnthalpyEfficiencyCorrectionFlowRate")
        If Not CorrectExchangerEEByFlowRate(_cnDB, tabCorrEEvsFR, _rvunit) Then
            Dim _insertPosition As Integer = _exchanger.LatentEfficiency.GetModifierCount()
            _exchanger.LatentEfficiency.RemoveModifier(_insertPosition)
            strDebugMessages.Add("Enthalpy Efficiency Correction for Flow Rate failed for Recovery Ventilator '" + _rvunit + "'")
            iErrors += 1
        End If

        ' Between 0 and 3: one error each for missing base data and the two failed tables.
        Return iErrors
    End Function

    ''' <summary>
    ''' Correct the sensible eff. for the flow rates
    ''' </summary>
    ''' <param name="cnDB">SQLiteConnection</param>
    ''' <param name="tabMod">the modifier table</param>
    ''' <param name="strUnitName">the name of the recovery ventilator</param>
    ''' <returns></returns>
    ''' <remarks>Only single variable tables possible at this time</remarks>
    Private Function CorrectExchangerSEByFlowRate(ByVal cnDB As SQLiteConnection, ByVal tabMod As ProfileDataModifierTable, ByVal strUnitName As String) As Boolean
        Dim maxSE As Double
        ' get the max sens efficiency
        Dim cmd As SQLiteCommand = New SQLiteCommand("SELECT MAX(rvp.SensibleEfficiency) " &
        "FROM RV_Parameters rvp " &
        "JOIN RecoveryVentilator rv ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
        "WHERE rv.Name = @RVName", cnDB)
        cmd.Parameters.AddWithValue("@RVName", strUnitName)
        Dim reader As SQLiteDataReader = cmd.ExecuteReader()
        While reader.Read() AndAlso Not reader.IsDBNull(0)
            maxSE = reader.GetValue(0)
        End While

        ' count
        cmd = New SQLiteCommand("SELECT COUNT(DISTINCT rvp.FlowRate) " &
        "FROM RecoveryVentilator rv " &
        "JOIN RV_Parameters rvp ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
        "WHERE rv.Name = @RVName", cnDB)
        cmd.Parameters.AddWithValue("@RVName", strUnitName)
        reader = cmd.ExecuteReader()
        If reader.Read() Then
            ' One-dimensional table with one point per distinct flow rate.
            tabMod.SetSize(reader.GetValue(0), 0, 0) ' Get a count and set size
        Else
            Return False
        End If

        ' Zero distinct flow rates means there is no data to tabulate, so the caller counts an
        ' error.
        If (tabMod.GetAxisSize(1) = 0) Then
            Return False
        End If

        ' Values are plain fractions such as 0.9, not percents as in the fan tables.
        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.ID_PROFILEDATA_MULTIPLIER_NONE
        tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.ID_FLOWRATE_VARTYPE)

        ' GROUP BY returns each flow rate once, and the dictionary maps it to its 1-based axis
        ' index.
        Dim flowCMD As SQLiteCommand = New SQLiteCommand("SELECT rvp.FlowRate " &
                                                          "FROM RecoveryVentilator rv " &
                                                          "JOIN RV_Parameters rvp ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
                                                          "WHERE rv.Name = @RVName " &
                                                          "GROUP BY rvp.FlowRate", cnDB)

        flowCMD.Parameters.AddWithValue("@RVName", strUnitName)
        Dim flowRateReader As SQLiteDataReader = flowCMD.ExecuteReader()

        Dim dicFloVrsAxis As New Dictionary(Of Double, Integer)
        Dim iAddIdx As Integer = 0
        While flowRateReader.Read()
            Dim flowRate As Double = flowRateReader.GetValue(0)
            If Not dicFloVrsAxis.ContainsKey(flowRate) Then
                iAddIdx += 1
                tabMod.SetAxisValue(1, iAddIdx, flowRate)
                dicFloVrsAxis.Add(flowRate, iAddIdx)
            End If
        End While

        cmd = New SQLiteCommand("SELECT rv.Name, rvp.FlowRate, rvp.SensibleEfficiency " &
                                "FROM RecoveryVentilator rv " &
                                "JOIN RV_Parameters rvp ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
                                "WHERE rv.Name = @RVName", cnDB)

        cmd.Parameters.AddWithValue("@RVName", strUnitName)
        Dim reader2 As SQLiteDataReader = cmd.ExecuteReader()

        While reader2.Read()
            Dim se As Double = reader2.GetValue(2) ' SE
            ' Each value is the row's efficiency divided by the maximum, so it is at most 1 and
            ' scales the base value set to the maximum. For example, a maximum of 80 and a row at
            ' 72 give 0.9, so 0.8 × 0.9 = 0.72. These rows are unordered, so if several rows share
            ' a flow rate, whichever comes last is kept.
            tabMod.SetDataValue(dicFloVrsAxis.Item(reader2.GetValue(1)), 1, 1, se / maxSE)
        End While

        Return True ' success
    End Function

    ''' <summary>
    ''' Correct the enthalpy efficiency for the flow rates
    ''' </summary>
    ''' <param name="cnDB">SQLiteConnection</param>
    ''' <param name="tabMod">the modifier table</param>
    ''' <param name="strUnitName">the name of the recovery ventilator</param>
    ''' <returns></returns>
    ''' <remarks>Only single variable tables possible at this time</remarks>
    Private Function CorrectExchangerEEByFlowRate(ByVal cnDB As SQLiteConnection, ByVal tabMod As ProfileDataModifierTable, ByVal strUnitName As String) As Boolean
        Dim maxEE As Double
        ' get the max enthalpy efficiency
        Dim cmd As SQLiteCommand = New SQLiteCommand("SELECT MAX(rvp.EnthalpyEfficiencyHeating), MAX(rvp.EnthalpyEfficiencyCooling) " &
        "FROM RV_Parameters rvp " &
        "JOIN RecoveryVentilator rv ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
        "WHERE rv.Name = @RVName", cnDB)
        cmd.Parameters.AddWithValue("@RVName", strUnitName)
        Dim reader As SQLiteDataReader = cmd.ExecuteReader()
        While reader.Read() AndAlso Not reader.IsDBNull(0)
            maxEE = (reader.GetValue(0) + reader.GetValue(1)) / 2
        End While

        ' count the flow rates to get the size of the table
        cmd = New SQLiteCommand("SELECT COUNT(DISTINCT rvp.FlowRate) " &
        "FROM RecoveryVentilator rv " &
        "JOIN RV_Parameters rvp ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
        "WHERE rv.Name = @RVName", cnDB)
        cmd.Parameters.AddWithValue("@RVName", strUnitName)
        reader = cmd.ExecuteReader()
        If reader.Read() Then
            tabMod.SetSize(reader.GetValue(0), 0, 0)
        Else
            Return False
        End If

        If (tabMod.GetAxisSize(1) = 0) Then
            Return False
        End If

        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.ID_PROFILEDATA_MULTIPLIER_NONE
        tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.ID_FLOWRATE_VARTYPE)


        ' Now get the flowrates from the database
        cmd = New SQLiteCommand("SELECT rvp.FlowRate " &
                                "FROM RecoveryVentilator rv " &
                                "JOIN RV_Parameters rvp ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
                                "WHERE rv.Name = @RVName " &
                                "GROUP BY rvp.FlowRate", cnDB)

        cmd.Parameters.AddWithValue("@RVName", strUnitName)
        Dim rdrFlow As SQLiteDataReader = cmd.ExecuteReader()
        Dim dicFloVrsAxis As New Dictionary(Of Double, Integer)
        Dim iAddIDX As Integer = 0
        While rdrFlow.Read()
            Dim flowRate As Double = rdrFlow.GetValue(0)
            If Not dicFloVrsAxis.ContainsKey(flowRate) Then
                iAddIDX += 1
                tabMod.SetAxisValue(1, iAddIDX, flowRate)
                dicFloVrsAxis.Add(flowRate, iAddIDX)
            End If
        End While

        ' Finally, run through each enthalpy efficiency
        cmd = New SQLiteCommand("SELECT rv.Name, rvp.FlowRate, rvp.EnthalpyEfficiencyHeating, rvp.EnthalpyEfficiencyCooling " &
                                "FROM RecoveryVentilator rv " &
                                "JOIN RV_Parameters rvp ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
                                "WHERE rv.Name = @RVName", cnDB)

        cmd.Parameters.AddWithValue("@RVName", strUnitName)
        Dim reader2 As SQLiteDataReader = cmd.ExecuteReader()

        While reader2.Read()
            Dim eeHeat As Double = reader2.GetValue(2) ' enthalpy efficiency heating
            Dim eeCool As Double = reader2.GetValue(3) ' enthalpy efficiency cooling
            ' Uses the same heating/cooling mean as maxEE, so the ratio is at most 1. For example,
            ' a row at 63 and 54 against maxima of 70 and 60 gives 58.5 / 65 = 0.9.
            tabMod.SetDataValue(dicFloVrsAxis.Item(reader2.GetValue(1)), 1, 1, (eeHeat + eeCool) / 2 / maxEE)
        End While

        Return True 'success
    End Function

    ''' <summary>
    ''' Sets the part load and pressure correction curve for the fan(s)
    ''' </summary>
    ''' <param name="_supplyfan">the Fan object from the Zone Air System object</param>
    ''' <param name="_extractFan">the Fan object from the Zone Air System object which is passed</param>
    ''' <param name="_rvunit">the name of the Recovery Ventilator Unit</param>
    ''' <param name="_cnDB">the database connection</param>
    ''' <returns>the amount of warnings (>=0) or -1 if it failed</returns>
    Private Function CorrectFanEfficiency(ByVal _supplyFan As TPD.Fan, ByVal _extractFan As TPD.Fan, ByVal _rvunit As String, ByVal _cnDB As SQLiteConnection) As Integer

        Dim iWarnings As Integer = 0
        Dim lstFans As List(Of TPD.Fan) = New List(Of TPD.Fan)()
        ' Either fan may be absent, and every step below works on whichever fans are present.
        If Not _supplyFan Is Nothing Then lstFans.Add(_supplyFan)
        If Not _extractFan Is Nothing Then lstFans.Add(_extractFan)
        Dim lstModEffs As List(Of TPD.ProfileDataModifierTable) = New List(Of TPD.ProfileDataModifierTable)

        For Each fan As TPD.Fan In lstFans
            ' Efficiency 1 lets the pressure derived below reproduce the rated power directly.
            fan.OverallEfficiency.Value = 1

            ' Starts with a single variable table
            fan.PartLoad.ClearModifiers() ' Start with a nice clean slate

            Dim partLoadeff As TPD.ProfileDataModifierTable = fan.PartLoad.AddModifierTable()
            ' Axis and data values are percents from 0 to 100.
            partLoadeff.Multiplier = tpdProfileDataModifierMultiplier.ID_PROFILEDATA_MULTIPLIER_PERCENT 'One table so we set the percent
            partLoadeff.SetVariable(1, tpdProfileDataVariableType.ID_FLOWRATIO_VARTYPE)
            lstModEffs.Add(partLoadeff)
        Next

        ' We need the max design flow rate and the corosponding power input at the max flow rate
        Dim dblDsnFlw As Double = 0
        Dim dblPwrInput As Double = 0
        Dim qgetFanInfo As SQLiteCommand = New SQLiteCommand("SELECT COUNT(DISTINCT rvp.FlowRate), MAX(rvp.FlowRate), MAX(rvp.PowerInput) " &
                                                             "FROM RecoveryVentilator rv " &
                                                             "JOIN RV_Parameters rvp ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
                                                             "WHERE rv.Name = @RVName", _cnDB)
        qgetFanInfo.Parameters.AddWithValue("@RVName", _rvunit)
        Dim rdrFanInfo As SQLiteDataReader = qgetFanInfo.ExecuteReader()
        Dim noFanInfo As Boolean = False
        If rdrFanInfo.Read() AndAlso Not rdrFanInfo.IsDBNull(1) Then
            For Each mod_table As TPD.ProfileDataModifierTable In lstModEffs
                ' Each table gets one point more than there are distinct flow rates, because point
                ' 1 is a zero-flow anchor. For example, 3 flow rates give 4 points: 0%, then each
                ' flow rate as a percent of design.
                mod_table.SetSize(rdrFanInfo.GetValue(0) + 1, 0, 0)
            Next

            dblDsnFlw = rdrFanInfo.GetValue(1)
            dblPwrInput = rdrFanInfo.GetValue(2)
        Else
            strDebugMessages.Add("No fan data found for Recovery Ventilation Unit '" + _rvunit + "'")
            noFanInfo = True
        End If

        Dim qgetFlowRates As SQLiteCommand
        Dim rdrFlowRates As SQLiteDataReader
        Dim dicFlowRates As Dictionary(Of Double, Integer)
        Dim iIndex As Integer
        Dim qgetFanPower As SQLiteCommand
        Dim rdrFanPower As SQLiteDataReader

        ' Only the part-load tables are removed. The efficiency of 1 and the cleared modifiers
        ' above are not restored, and pressure and flow stay untouched.
        If noFanInfo Then
            For Each _Fan As TPD.Fan In lstFans
                _Fan.PartLoad.RemoveModifier(_Fan.PartLoad.GetModifierCount())
            Next
            Return -1
        End If

        For Each _Fan As TPD.Fan In lstFans

            ' Set the design flow and the pressure - fans are always VAV fans ID_FLOWTYPE_VARIABLE 
            ' So we can calculate the design pressure from the design flow rate and the rated power
            ' Changing the pressure will adjust the calculated fan power.
            If dblPwrInput > 0 Then
                ' With overall efficiency 1, pressure × flow gives back the rated power, so
                ' pressure = power / flow × 1000. For example, 150 / 300 × 1000 = 500. Both values
                ' are column maxima and may come from different rows.
                _Fan.Pressure = dblPwrInput / dblDsnFlw * 1000
                ' With both fans present, each takes half, so the two together match the single
                ' rated power input.
                If lstFans.Count = 2 Then
                    _Fan.Pressure = _Fan.Pressure / 2 'There is no testing done but if there are more than 1 fans divide the motor power by two?
                End If
            Else
                ' No data to determine pressure so just try to get it close - the user will have to fix it.
                _Fan.Pressure = 500
            End If

            _Fan.DesignFlowType = tpdFlowRateType.ID_DSN_FLOW_VARIABLE
            ' 100% part load corresponds to the highest tabulated flow rate.
            _Fan.DesignFlowRate.Value = dblDsnFlw
            'hard coding : source : excel spreadsheet - typical values
            _Fan.HeatGainFactor = 0.925
        Next

        ' Set up a modifier for each supply and return fan part load ratio.

        qgetFlowRates = New SQLiteCommand("SELECT rvp.FlowRate " &
                                          "FROM RecoveryVentilator rv " &
                                          "JOIN RV_Parameters rvp ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
                                          "WHERE rv.Name = @RVName " &
                                          "ORDER BY rvp.FlowRate", _cnDB)

        qgetFlowRates.Parameters.AddWithValue("@RVName", _rvunit)
        rdrFlowRates = qgetFlowRates.ExecuteReader()
        dicFlowRates = New Dictionary(Of Double, Integer)
        iIndex = 1
        For Each moditer As TPD.ProfileDataModifierTable In lstModEffs
            moditer.SetAxisValue(1, 1, 0) ' Get flat slope to the design flow rate PLR
        Next

        ' This query has no GROUP BY, so the dictionary skips repeated flow rates. The ORDER BY
        ' keeps axis indexes rising with flow.
        While rdrFlowRates.Read()
            Dim flr As Double = rdrFlowRates.GetValue(0)
            If Not dicFlowRates.ContainsKey(flr) Then
                iIndex += 1
                For Each moditer As TPD.ProfileDataModifierTable In lstModEffs
                    ' Design flow is the maximum flow rate, so the top axis point is 100. For
                    ' example, a flow of 150 against a design of 300 gives 50.
                    moditer.SetAxisValue(1, iIndex, flr / dblDsnFlw * 100) ' Load is a % of design
                Next
                dicFlowRates.Add(flr, iIndex)
            End If
        End While

        ' With no power input, every data value stays 0, and this is counted as the only warning,
        ' so the result is 0 or 1.
        If dblPwrInput = 0 Then
            iWarnings += 1
            strDebugMessages.Add("No fan power found for Recovery Ventilator Unit '" + _rvunit + "; - using flat gradient")
        End If

        qgetFanPower = New SQLiteCommand("SELECT rvp.Description, rvp.FlowRate, rvp.PowerInput " &
                                         "FROM RecoveryVentilator rv " &
                                         "JOIN RV_Parameters rvp ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID " &
                                         "WHERE rv.Name = @RVName " &
                                         "ORDER BY rvp.PowerInput", _cnDB)
        qgetFanPower.Parameters.AddWithValue("@RVName", _rvunit)
        rdrFanPower = qgetFanPower.ExecuteReader

        For Each moditer As TPD.ProfileDataModifierTable In lstModEffs
            ' The zero-flow anchor draws zero power.
            moditer.SetDataValue(1, 1, 1, 0)
        Next

        ' Rows come in ascending power order, so where several rows share a flow rate, the last
        ' write wins. That leaves the highest power for that flow. Each value is the row power as
        ' a percent of the maximum power, e.g. 90 of 150 gives 60.
        While rdrFanPower.Read
            ' Every flow rate was placed on the axis by the earlier query with the same filter, so
            ' the lookup finds it.
            Dim iAIndex As Integer = dicFlowRates.Item(rdrFanPower.GetValue(1))
            Dim dblPwrPct As Double = 0
            If dblPwrInput > 0 Then
                dblPwrPct = CDbl(rdrFanPower.GetValue(2)) / dblPwrInput * 100
            End If
            For Each moditer As TPD.ProfileDataModifierTable In lstModEffs
                moditer.SetDataValue(iAIndex, 1, 1, dblPwrPct)
            Next
        End While

        Return iWarnings

    End Function


End Class

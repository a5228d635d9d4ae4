' Applies manufacturer-data corrections from a SQLite equipment database to heat pump and DX coil
' unit objects. Each function clears a variable, reads nominal values by indoor or outdoor unit
' name, and appends named modifier tables that helper lookups fill. When a helper fails, the table
' just added is removed again. Problems are counted and returned, and their messages are appended
' to the shared strDebugMessages list. A return of -1 marks a correction that was skipped outright
' rather than one with counted errors.
Imports System.Data.SQLite
Imports TPD


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Heat Pump Functions"

    ''' <summary>
    ''' Builds the heating power input of a water source heat pump as a nominal value with up to
    ''' four stacked modifier tables: air temperature, water temperature, total index or internal
    ''' demand, then water volume. Each failed table is dropped on its own, so the others still
    ''' apply and the error count rises by one per failure.
    ''' </summary>
    Private Function CorrectWSHPHeatingPower(ByVal _wshp As TPD.HeatPump, _outunit As String, _cnDB As System.Data.SQLite.SQLiteConnection) As Integer

        Dim iErrorCount As Integer = 0

        'initialise
        _wshp.HeatingPower.Value = 0
        ' Clearing first means repeated calls do not stack duplicate tables on the same variable.
        _wshp.HeatingPower.ClearModifiers()

        'get the nominal heating power
        Dim cmd3 As New SQLiteCommand("SELECT ou.NominalHeatingPowerInput FROM OutdoorUnit ou WHERE ou.Name = @OUName", _cnDB)
        cmd3.Parameters.AddWithValue("@OUName", _outunit)
        Dim rd3 As SQLiteDataReader = cmd3.ExecuteReader()

        If rd3.Read Then
            ' The stored nominal value is multiplied by 1000, so a stored 2.5 becomes 2500; if no
            ' row matches, the value stays at 0 and the corrections below still run.
            _wshp.HeatingPower.Value = rd3.GetValue(0) * 1000
        Else
            strDebugMessages.Add("No heating power found for WSHP '" & _outunit & "'")
            iErrorCount += 1
        End If

        rd3.Close()
        cmd3.Dispose()

        'air temperature correction
        Dim mtH_AT As TPD.ProfileDataModifierTable
        mtH_AT = _wshp.HeatingPower.AddModifierTable
        mtH_AT.Name = rm.GetString("LBL_HeatingPowerCorrectionAirTemperature")
        ' The two temperature corrections differ only in the last argument: 0 for the air
        ' temperature table, 1 for the water temperature table.
        If Not CorrectWSHPByTemperature(_cnDB, mtH_AT, _outunit, 2, 1, 0) Then
            ' GetModifierCount is used as the position of the table just added, so only that
            ' newest table is removed and earlier successful ones stay.
            _wshp.HeatingPower.RemoveModifier(_wshp.HeatingPower.GetModifierCount)
            strDebugMessages.Add("Heating Power Input Correction for Air Temperature failed for outdoor unit '" & _outunit & "'")
            iErrorCount += 1
        End If

        'water temperature correction
        Dim mtH_WT As TPD.ProfileDataModifierTable
        mtH_WT = _wshp.HeatingPower.AddModifierTable
        mtH_WT.Name = rm.GetString("LBL_HeatingPowerCorrectionWaterTemperature")
        If Not CorrectWSHPByTemperature(_cnDB, mtH_WT, _outunit, 2, 1, 1) Then
            _wshp.HeatingPower.RemoveModifier(_wshp.HeatingPower.GetModifierCount)
            strDebugMessages.Add("Heating Power Input Correction for Water Temperature failed for outdoor unit '" & _outunit & "'")
            iErrorCount += 1
        End If

        'count indexes - single or multiple
        Dim bSingleIndex As Boolean = True
        ' Counts the distinct total index values stored for this outdoor unit in OU_CTI.
        Dim cmd4 As New SQLiteCommand("SELECT COUNT(DISTINCT ci.TotalIndexValue) FROM OutdoorUnit ou JOIN OU_CTI ci ON ou.OutdoorUnitID = ci.OutdoorUnit_OutdoorUnitID WHERE ou.Name = @OUName", _cnDB)
        cmd4.Parameters.AddWithValue("@OUName", _outunit)
        Dim rd4 As SQLiteDataReader = cmd4.ExecuteReader()
        If rd4.Read Then
            ' A count of zero means no total index rows exist, which switches to the internal
            ' demand correction; any nonzero count, one or many, keeps the total index correction.
            If rd4.GetValue(0) = 0 Then
                bSingleIndex = False
            End If
        Else
            strDebugMessages.Add("Somehow failed to count Total Index for ASHP '" & _outunit & "'")
            iErrorCount += 1
        End If

        rd4.Close()
        cmd4.Dispose()

        'total index correction
        If bSingleIndex Then
            Dim mtH_TI As TPD.ProfileDataModifierTable
            mtH_TI = _wshp.HeatingPower.AddModifierTable
            mtH_TI.Name = rm.GetString("LBL_HeatingPowerCorrectionTotalIndex")
            ' Reads the heat pump's current HeatingCapacity value, so the result depends on that
            ' capacity having been set before this function runs.
            If Not CorrectHPByIndex(_cnDB, mtH_TI, _outunit, 2, 1, _wshp.HeatingCapacity.Value, True) Then
                _wshp.HeatingPower.RemoveModifier(_wshp.HeatingPower.GetModifierCount)
                strDebugMessages.Add("Heating Power Input Correction for Total Index failed for outdoor unit '" & _outunit & "'")
                iErrorCount += 1
            End If
        Else
            Dim mtH_ID As TPD.ProfileDataModifierTable
            mtH_ID = _wshp.HeatingPower.AddModifierTable
            mtH_ID.Name = rm.GetString("LBL_HeatingPowerCorrectionInternalDemand")
            If Not CorrectHPByDemand(_cnDB, mtH_ID, _outunit, 2, 1, _wshp.HeatingCapacity.Value, True) Then
                Dim iMods As Integer = _wshp.HeatingPower.GetModifierCount
                _wshp.HeatingPower.RemoveModifier(iMods)
                strDebugMessages.Add("Heating Power Correction for Internal Demand failed for outdoor unit '" & _outunit & "'")
                iErrorCount += 1
            End If
        End If

        'water volume correction (dependent on total index correction)
        Dim mtH_WV As TPD.ProfileDataModifierTable
        mtH_WV = _wshp.HeatingPower.AddModifierTable
        mtH_WV.Name = rm.GetString("LBL_HeatingPowerCorrectionWaterVolume")
        ' Added after the index or demand table, so it sits last in the modifier stack.
        If Not CorrectWSHPByWaterVolume(_cnDB, mtH_WV, _outunit, 2, 1) Then
            _wshp.HeatingPower.RemoveModifier(_wshp.HeatingPower.GetModifierCount)
            strDebugMessages.Add("Heating Power Input Correction for Water Volume failed for outdoor unit '" & _outunit & "'")
            iErrorCount += 1
        End If

        Return iErrorCount

    End Function

    ''' <summary>
    ''' Makes no database query and leaves the heat pump untouched.
    ''' </summary>
    Private Function CorrectWSHPHeatingPressureDrop(ByVal _wshp As TPD.HeatPump, _outunit As String, _cnDB As System.Data.SQLite.SQLiteConnection) As Integer

        Return -1  'flags that table has been populated without changing pressure drop

    End Function

#End Region

#Region "DX Coil Functions"

    ''' <summary>
    ''' Gives every DX coil in the list the same nominal cooling duty from the indoor unit row and
    ''' one temperature correction table each. All the tables are filled together by a single helper
    ''' call.
    ''' </summary>
    Private Function CorrectDXCoilUnitCoolingCapacityList(_listdxunit As List(Of DXCoilUnit), _inunit As String, _outunit As String, _cnDB As System.Data.SQLite.SQLiteConnection) As Integer

        Dim iErrorCount As Integer = 0

        'zero all values
        For Each ccu As TPD.DXCoilUnit In _listdxunit
            ccu.CoolingDuty.Value = 0
            ' Marks the duty as a rating rather than a sized value before it is overwritten with
            ' the nominal capacity below.
            ccu.CoolingDuty.Type = tpdSizedVariable.tpdSizedVariableRating
            ccu.CoolingDuty.ClearModifiers()
        Next

        'get the nominal cooling capacity
        Dim iNomCoolingCapacity As Double = 1000
        Dim cmd3 As New SQLiteCommand("SELECT iu.NominalCoolingCapacity FROM IndoorUnit iu WHERE iu.Name = @IUName", _cnDB)
        cmd3.Parameters.AddWithValue("@IUName", _inunit)
        Dim rd3 As SQLiteDataReader = cmd3.ExecuteReader()
        If rd3.Read Then
            iNomCoolingCapacity = rd3.GetValue(0) * 1000
        Else
            strDebugMessages.Add("No cooling capacity found for DX coil '" & _inunit & "'")
            iErrorCount += 1
        End If

        rd3.Close()
        cmd3.Dispose()

        'set the nominal cooling capacity of the list of DX coils
        For Each ccu As TPD.DXCoilUnit In _listdxunit
            ccu.CoolingDuty.Value = iNomCoolingCapacity
        Next

        'setup the modifier
        Dim listCC As New List(Of TPD.ProfileDataModifierTable)
        For Each ccu As TPD.DXCoilUnit In _listdxunit
            Dim mtCC_T As TPD.ProfileDataModifierTable = ccu.CoolingDuty.AddModifierTable()
            mtCC_T.Name = rm.GetString("LBL_CoolingDutyCorrectionTemperature")
            listCC.Add(mtCC_T)
        Next

        'do the correction
        If Not CorrectCoilByCoolingList(_cnDB, listCC, _inunit, _outunit, iNomCoolingCapacity) Then

            'remove the correction and put out a warning
            For Each ccu As TPD.DXCoilUnit In _listdxunit
                ' On failure the newest table is stripped from every coil, which keeps all coils
                ' in the list consistent.
                Dim intMods As Integer = ccu.CoolingDuty.GetModifierCount()
                ccu.CoolingDuty.RemoveModifier(intMods)
            Next

            strDebugMessages.Add("Cooling Duty Correction for Temperature failed for DX coil '" & _inunit & "'")
            iErrorCount += 1

        End If

        Return iErrorCount

    End Function

    ''' <summary>
    ''' Same steps as the cooling version, applied to HeatingDuty using the indoor unit's nominal
    ''' heating capacity.
    ''' </summary>
    Private Function CorrectDXCoilUnitHeatingCapacityList(_listdxunit As List(Of DXCoilUnit), _inunit As String, _outunit As String, _cnDB As System.Data.SQLite.SQLiteConnection) As Integer

        Dim iErrorCount As Integer = 0

        'zero all values
        For Each ccu As TPD.DXCoilUnit In _listdxunit
            ccu.HeatingDuty.Value = 0
            ccu.HeatingDuty.Type = tpdSizedVariable.tpdSizedVariableRating
            ccu.HeatingDuty.ClearModifiers()
        Next

        'get the nominal heating capacity
        Dim iNomCoolingCapacity As Double = 1000
        Dim cmd3 As New SQLiteCommand("SELECT iu.NominalHeatingCapacity FROM IndoorUnit iu WHERE iu.Name = @IUName", _cnDB)
        cmd3.Parameters.AddWithValue("@IUName", _inunit)
        Dim rd3 As SQLiteDataReader = cmd3.ExecuteReader()
        If rd3.Read Then
            iNomCoolingCapacity = rd3.GetValue(0) * 1000
        Else
            strDebugMessages.Add("No heating capacity found for DX coil '" & _inunit & "'")
            iErrorCount += 1
        End If

        rd3.Close()
        cmd3.Dispose()

        'set the nominal heating capacity of the list of DX coils
        For Each ccu As TPD.DXCoilUnit In _listdxunit
            ccu.HeatingDuty.Value = iNomCoolingCapacity
        Next

        'setup the modifier
        Dim listCC As New List(Of TPD.ProfileDataModifierTable)
        For Each ccu As TPD.DXCoilUnit In _listdxunit
            Dim mtCC_T As TPD.ProfileDataModifierTable = ccu.HeatingDuty.AddModifierTable()
            mtCC_T.Name = rm.GetString("LBL_HeatingDutyCorrectionTemperature")
            listCC.Add(mtCC_T)
        Next

        'do the correction
        If Not CorrectCoilByHeatingList(_cnDB, listCC, _inunit, _outunit, iNomCoolingCapacity) Then

            'remove the correction and put out a warning
            For Each ccu As TPD.DXCoilUnit In _listdxunit
                Dim intMods As Integer = ccu.HeatingDuty.GetModifierCount()
                ccu.HeatingDuty.RemoveModifier(intMods)
            Next

            strDebugMessages.Add("Heating Duty Correction for Temperature failed for DX coil '" & _inunit & "'")
            iErrorCount += 1

        End If

        Return iErrorCount

    End Function

    ''' <summary>
    ''' Sets the bypass factor for each coil either through a temperature correction table or as a
    ''' single looked-up constant. Which one depends on whether the lookup matched the given air
    ''' flow rate.
    ''' </summary>
    Private Function CorrectDXCoilUnitBypassList(_listdxunit As List(Of DXCoilUnit), _inunit As String, _outunit As String, _cnDB As System.Data.SQLite.SQLiteConnection, flowrate#) As Integer

        Dim iErrorCount As Integer = 0

        'initialise
        For Each ccu As TPD.DXCoilUnit In _listdxunit

            ccu.BypassFactor.Value = 0
            ccu.BypassFactor.ClearModifiers()

        Next

        ' Values and modifiers have already been reset when this returns -1, so the coils are left
        ' with a zero bypass factor and no tables.
        If flowrate = 0 Then    '0 air flow rate will cause a crash in the lookup

            strDebugMessages.Add("Bypass lookup failed for DX coil '" & _inunit & "' - fan flow rate of 0")
            Return -1

        End If

        'look up the bypass value
        Dim bFlowRateFound As Boolean = False
        ' GetCoilBypass returns a value and reports through bFlowRateFound whether the flow rate
        ' was matched.
        Dim hfData As Double = GetCoilBypass(_cnDB, _inunit, _outunit, flowrate, bFlowRateFound)

        If bFlowRateFound Then

            Dim modbypass As New List(Of TPD.ProfileDataModifierTable)
            ' Each coil gets its own table, collected in list order for the helper to fill.
            For Each ccu As TPD.DXCoilUnit In _listdxunit

                Dim bypassmodtable As TPD.ProfileDataModifierTable = ccu.BypassFactor.AddModifierTable()
                bypassmodtable.Name = rm.GetString("LBL_BypassCorrectionTemperature")
                modbypass.Add(bypassmodtable)

            Next

            'do the correction
            If Not CorrectCoilByBypassList(_cnDB, modbypass, _inunit, _outunit, flowrate) Then

                ' Removes only the table added above from each coil.
                For Each ccu As TPD.DXCoilUnit In _listdxunit

                    Dim intMods As Integer = ccu.BypassFactor.GetModifierCount
                    ccu.BypassFactor.RemoveModifier(intMods)

                Next

                strDebugMessages.Add("Bypass Correction for Temperature failed for DX coil '" & _inunit & "'")
                iErrorCount += 1

            End If

        Else

            ' When the flow rate is not matched, every coil gets the single returned value and no
            ' modifier table.
            For Each ccu As TPD.DXCoilUnit In _listdxunit
                ccu.BypassFactor.Value = hfData
            Next

        End If

        Return iErrorCount

    End Function

    ''' <summary>
    ''' Loads the indoor unit's fan data into the coils' part load modifier and design flow
    ''' settings. The rated air flow, which is the largest fan flow rate, is passed back through
    ''' dFlowRate. The modifier table has one column for zero flow plus one per distinct flow rate.
    ''' Axis values are flow as a percentage of rated flow, and data values are power as a
    ''' percentage of the largest power input.
    ''' </summary>
    Private Function CorrectDXCoilUnitFanList(_listdxunit As List(Of DXCoilUnit), _inunit As String, _cnDB As System.Data.SQLite.SQLiteConnection, ByRef dFlowRate#) As Integer

        Dim iErrorCount As Integer = 0

        'initialise - part load characteristics
        Dim listmodifiers As New List(Of TPD.ProfileDataModifierTable)
        ' Each coil gets a fresh part load table that divides by a value looked up against flow
        ' rate on variable 1.
        For Each ccu As TPD.DXCoilUnit In _listdxunit
            ccu.OverallEfficiency.Value = 1
            ccu.PartLoad.ClearModifiers()

            Dim plmodtable As TPD.ProfileDataModifierTable = ccu.PartLoad.AddModifierTable()
            plmodtable.Multiplier = tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierDivide
            plmodtable.SetVariable(1, tpdProfileDataVariableType.tpdProfileDataVariableTypeFlowRate)
            listmodifiers.Add(plmodtable)
        Next

        'add the fan data
        Dim dRatedAirFlow# = 0, dPowerInput# = 0
        Dim bFanPowerOnly As Boolean = False

        'get the number of flow rates, the rated flow rate and the power input
        Dim cmd3 As New SQLiteCommand("SELECT COUNT(DISTINCT if.FlowRate), MAX(if.FlowRate), MAX(if.PowerInput) FROM IndoorUnit iu JOIN IU_Fan if ON iu.IndoorUnitID = if.IndoorUnit_IndoorUnitID WHERE iu.Name = @IUName", _cnDB)
        cmd3.Parameters.AddWithValue("@IUName", _inunit)
        Dim rd3 As SQLiteDataReader = cmd3.ExecuteReader()

        ' With no IU_Fan rows the aggregate still returns a row, but MAX gives NULL, so this test
        ' sends the unit to the missing-data branch.
        If rd3.Read AndAlso Not IsDBNull(rd3.GetValue(1)) AndAlso Not IsDBNull(rd3.GetValue(2)) Then

            For Each pdmt As TPD.ProfileDataModifierTable In listmodifiers
                ' The extra column holds the zero point; for example, three distinct flow rates
                ' give four columns.
                pdmt.SetSize(rd3.GetValue(0) + 1, 0, 0)
            Next

            dRatedAirFlow = rd3.GetValue(1)
            dPowerInput = rd3.GetValue(2) * 1000
            dFlowRate = dRatedAirFlow

        Else

            'indicates that the fan data is missing
            strDebugMessages.Add("No fan data found for DX coil '" & _inunit & "'")
            bFanPowerOnly = True

        End If

        rd3.Close()
        cmd3.Dispose()

        ' Drops the table just added and returns -1 without changing dFlowRate.
        If bFanPowerOnly Then

            For Each ccu As TPD.DXCoilUnit In _listdxunit

                'remove the part load modifier
                ccu.PartLoad.RemoveModifier(ccu.PartLoad.GetModifierCount())

            Next

            Return -1

        Else

            'set the fan data for each unit
            For Each ccu As TPD.DXCoilUnit In _listdxunit

                'add the fan data
                If dPowerInput > 0 Then
                    ' For example, a largest power of 200 and a rated flow of 0.5 give 200 / 0.5 *
                    ' 1000 = 400000.
                    ccu.Pressure = dPowerInput / dRatedAirFlow * 1000
                Else
                    ' Fallback used when the largest stored power input is zero.
                    ccu.Pressure = 500
                End If

                'single fan unit
                ccu.DesignFlowType = tpdFlowRateType.tpdFlowRateTypeCoilMaximum
                ccu.DesignFlowRate.Value = dRatedAirFlow

                'heat gain factor
                ccu.HeatGainFactor = 0.925

            Next

            'add to all items
            'first get a dictionary of flow rates to column indexes
            Dim cmdFR As New SQLiteCommand("SELECT if.FlowRate FROM IndoorUnit iu JOIN IU_Fan if ON iu.IndoorUnitID = if.IndoorUnit_IndoorUnitID WHERE iu.Name = @IUName ORDER BY if.FlowRate", _cnDB)
            cmdFR.Parameters.AddWithValue("@IUName", _inunit)
            Dim rdFR As SQLiteDataReader = cmdFR.ExecuteReader()
            Dim dicFR As New Dictionary(Of Double, Integer)
            ' Starts at 1 because column 1 is the zero point, so the first distinct flow rate
            ' lands in column 2.
            Dim iX As Integer = 1

            For Each pdmt As TPD.ProfileDataModifierTable In listmodifiers

                pdmt.SetAxisValue(1, 1, 0)

            Next

            While rdFR.Read()

                Dim fr# = rdFR.GetValue(0)
                ' Rows that repeat a flow rate are skipped, so each flow rate claims one column
                ' only, in ascending order.
                If Not dicFR.ContainsKey(fr) Then

                    iX = iX + 1

                    For Each pdmt As TPD.ProfileDataModifierTable In listmodifiers

                        ' For example, with a rated flow of 0.5, a flow of 0.3 becomes an axis
                        ' value of 60 and 0.5 becomes 100.
                        pdmt.SetAxisValue(1, iX, fr / dRatedAirFlow * 100)

                    Next

                    dicFR.Add(fr, iX)

                End If

            End While

            rdFR.Close()
            cmdFR.Dispose()

            'fill in the profile data modifier table
            If dPowerInput = 0 Then

                ' Counted as an error, but loading continues; every data value below then stays 0.
                iErrorCount += 1

                'set the fan power modifier for flat gradient (all constant)
                strDebugMessages.Add("No fan power found for DX coil '" & _inunit & "; - using flat gradient")

            End If

            'get the fan data and load into the modifier table
            Dim cmdF As New SQLiteCommand("SELECT if.Description, if.FlowRate, if.PowerInput FROM IndoorUnit iu JOIN IU_Fan if ON iu.IndoorUnitID = if.IndoorUnit_IndoorUnitID WHERE iu.Name = @IUName ORDER BY if.FlowRate", _cnDB)
            cmdF.Parameters.AddWithValue("@IUName", _inunit)
            Dim rdF As SQLiteDataReader = cmdF.ExecuteReader()

            For Each pdmt As TPD.ProfileDataModifierTable In listmodifiers

                ' Zero flow is paired with zero power.
                pdmt.SetDataValue(1, 1, 1, 0)

            Next

            While rdF.Read()

                ' Rows sharing a flow rate write to the same column, so the last one read is the
                ' one kept.
                Dim frX As Integer = dicFR(rdF.GetValue(1))
                Dim pi# = 0

                If dPowerInput > 0 Then

                    ' For example, a row power of 0.1 against a largest power of 200 gives 100 /
                    ' 200 * 100 = 50.
                    pi = CDbl(rdF.GetValue(2) * 1000) / dPowerInput * 100

                End If

                For Each pdmt As TPD.ProfileDataModifierTable In listmodifiers

                    pdmt.SetDataValue(frX, 1, 1, pi)

                Next

            End While

            rdF.Close()
            cmdF.Dispose()

        End If

        ' Here the count is 0, or 1 when the largest power input is zero.
        Return iErrorCount

    End Function

#End Region

End Class

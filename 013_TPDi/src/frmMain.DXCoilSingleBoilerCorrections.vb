' Sets up simulation components from manufacturer data in a SQLite database: the fans and
' capacities of DX coils, and the capacity and efficiency of a boiler. Each routine first resets
' the component, then writes nominal values read by unit name, then adds correction modifier
' tables that helpers elsewhere in frmMain fill in. When a helper returns False, the table that
' routine just added is removed again. Every routine returns 0 on full success, a positive count
' of corrections that failed or fell back to defaults, or -1 when it gave up. The fan routine
' passes the maximum fan flow rate back through its ByRef argument, and the bypass routine takes a
' flow rate as input.
Imports System.Linq
Imports System.Data
Imports System.Data.SQLite
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Resources
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports TPD
Imports System.Runtime.CompilerServices


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'resource manager

    Private Function CorrectDXCoilFanList(_listfan As List(Of TPD.Fan), _inunit As String, _cnDB As SQLiteConnection, ByRef dFlowRate As Double) As Integer

        ' Return convention: -1 if the indoor unit has no fan rows at all, 1 if rows exist but the
        ' maximum power is zero, otherwise 0.
        Dim iCorrectOK As Integer = 0

        'first off reset the fan efficiency, etc.
        Dim listmodifiers As New List(Of TPD.ProfileDataModifierTable)
        ' Each fan is reset so that any earlier part-load curve is gone before the new one is
        ' built; efficiency 1 leaves the shape of the curve entirely to the modifier table.
        For Each dxcoilfan As TPD.Fan In _listfan
            dxcoilfan.OverallEfficiency.Value = 1
            dxcoilfan.PartLoad.ClearModifiers()
            ' One linear-interpolation table per fan, keyed on percentage rating; all tables get
            ' identical values below, so they are held in listmodifiers and written together.
            Dim correctionmodifier As TPD.ProfileDataModifierTable = dxcoilfan.PartLoad.AddModifierTable()
            correctionmodifier.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplier_LinearInterpolation
            correctionmodifier.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariable_PercentageRating)
            listmodifiers.Add(correctionmodifier)
        Next

        'get fan data from database
        Dim dMaxFlowRate As Double = 0
        Dim dFanDuty As Double = 0
        Dim bNoFanData As Boolean = False
        ' An aggregate query with no GROUP BY always returns one row. When the unit has no fan
        ' rows, MAX comes back NULL, so the IsDBNull check below is what actually detects missing
        ' data.
        Dim cmdIUFan As New SQLiteCommand("SELECT COUNT(DISTINCT if.FlowRate), MAX(if.FlowRate), MAX(if.PowerInput) FROM IndoorUnit iu JOIN IU_Fan if ON iu.IndoorUnitID = if.IndoorUnit_IndoorUnitID WHERE iu.Name = @IUName", _cnDB)
        cmdIUFan.Parameters.AddWithValue("@IUName", _inunit)
        Dim readerIUFan As SQLiteDataReader
        readerIUFan = cmdIUFan.ExecuteReader()
        If readerIUFan.Read AndAlso Not readerIUFan.IsDBNull(1) Then

            'resize correction modifiers
            For Each correctionmodifier As TPD.ProfileDataModifierTable In listmodifiers
                ' One axis point per distinct flow rate, plus the fixed zero point at index 1;
                ' e.g. three distinct flow rates give a size of 4.
                correctionmodifier.SetSize(readerIUFan.GetValue(0) + 1, 0, 0)
            Next

            dMaxFlowRate = readerIUFan.GetValue(1)
            dFanDuty = readerIUFan.GetValue(2) * 1000
            ' The caller only sees a new flow rate when data was found; on the no-data path
            ' dFlowRate keeps whatever the caller passed in.
            dFlowRate = dMaxFlowRate
        Else
            'report no data for coil
            strDebugMessages.Add("No fan data found for DX coil '" & _inunit & "'")
            bNoFanData = True
        End If
        readerIUFan.Close()
        cmdIUFan.Dispose()

        If bNoFanData = True Then
            'remove all fan modifiers
            For Each dxcoilfan As TPD.Fan In _listfan
                ' Indexes look 1-based, so passing the count removes the last modifier, which is
                ' the table added in the first loop.
                dxcoilfan.PartLoad.RemoveModifier(dxcoilfan.PartLoad.GetModifierCount())
            Next
            Return -1
        End If

        'set duty and flow rate
        For Each dxcoilfan As TPD.Fan In _listfan

            'set duty
            If dFanDuty > 0 Then
                ' Pressure is derived as maximum power over maximum flow, then scaled by 1000;
                ' e.g. a duty of 200 and a maximum flow of 400 give 200 / 400 * 1000 = 500.
                dxcoilfan.Pressure = dFanDuty / dMaxFlowRate * 1000
            Else
                dxcoilfan.Pressure = 500    'TPD demands that pressure is greater than zero for fan to calculate. Pressure loss is applied to total capacity so should be kept low.
            End If
            dxcoilfan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateType_FanTotal
            dxcoilfan.DesignFlowRate.Value = dMaxFlowRate
            dxcoilfan.HeatGainFactor = 0.925    'fan heat remains in air stream

        Next

        'now apply the part load modifier data.

        'load profile from db
        Dim cmdPartLoad As New SQLiteCommand("SELECT if.FlowRate FROM IndoorUnit iu JOIN IU_Fan if ON iu.IndoorUnitID = if.IndoorUnit_IndoorUnitID WHERE iu.Name = @IUName ORDER BY if.FlowRate", _cnDB)
        cmdPartLoad.Parameters.AddWithValue("@IUName", _inunit)
        Dim readerPartLoad As SQLiteDataReader
        readerPartLoad = cmdPartLoad.ExecuteReader()
        Dim dicFanFlowRateIndex As New Dictionary(Of Double, Integer)

        'set rating axis values
        Dim iDataItemIndex As Integer = 1   'the first data item stores the flat gradient for Rating = 0.
        ' Axis point 1 is pinned at 0% rating so the curve starts from zero; data points from the
        ' database therefore start at index 2.
        For Each item As TPD.ProfileDataModifierTable In listmodifiers
            item.SetAxisValue(1, 1, 0)  'Set the first modifier value to zero.
        Next
        ' Rows arrive in ascending flow order, so axis values increase along the table. The
        ' dictionary records which axis index each flow rate got, so the power rows below can find
        ' it.
        While readerPartLoad.Read()
            Dim dThisFanFlowRate As Double = readerPartLoad.GetValue(0)
            ' Duplicate flow rates are skipped, which keeps the number of points equal to the
            ' COUNT(DISTINCT) used to size the table.
            If Not dicFanFlowRateIndex.ContainsKey(dThisFanFlowRate) Then

                iDataItemIndex += 1
                For Each item As TPD.ProfileDataModifierTable In listmodifiers
                    ' Example: flows 200, 300 and 400 with a maximum of 400 give axis values 0,
                    ' 50, 75 and 100 at indexes 1 to 4.
                    item.SetAxisValue(1, iDataItemIndex, dThisFanFlowRate / dMaxFlowRate * 100)  'note that by principal of conservation of energy, percentage fan duty is the same as percentage flow rate. Howver - the axis is RATING (usually flow rate, but not necessarily the same depenimg on how the Fan.DesignFlowType is set) - the modifier is DUTY.
                Next
                dicFanFlowRateIndex.Add(dThisFanFlowRate, iDataItemIndex)

            End If
        End While
        readerPartLoad.Close()
        cmdPartLoad.Dispose()
        'report no partload data for coil
        If dFanDuty = 0 Then
            ' Processing continues with zero power, so every data value below stays 0.
            iCorrectOK += 1
            strDebugMessages.Add("No fan power found for DX coil '" & _inunit & "; - using flat gradient")
        End If

        'set data values
        Dim cmdFans As New SQLiteCommand("SELECT if.Description, if.FlowRate, if.PowerInput FROM IndoorUnit iu JOIN IU_Fan if ON iu.IndoorUnitID = if.IndoorUnit_IndoorUnitID WHERE iu.Name = @IUName ORDER BY if.FlowRate", _cnDB)
        cmdFans.Parameters.AddWithValue("@IUName", _inunit)
        Dim readerFans As SQLiteDataReader
        readerFans = cmdFans.ExecuteReader()

        'reset modifiers
        For Each item As TPD.ProfileDataModifierTable In listmodifiers
            ' The zero-rating point gets a modifier value of 0, matching the zero axis value set
            ' earlier.
            item.SetDataValue(1, 1, 1, 0)
        Next
        While readerFans.Read()
            ' Looked up by the same Double values read by the previous query. If several rows
            ' share a flow rate, they write to one index and the last row read wins.
            Dim iFlowRateIndex As Integer = dicFanFlowRateIndex(CDbl(readerFans.GetValue(1)))
            Dim dPower As Double = 0
            ' Power is expressed as a percentage of the maximum; e.g. 0.1 at a duty of 200 gives
            ' 0.1 * 1000 / 200 * 100 = 50.
            If dFanDuty > 0 Then dPower = CDbl(readerFans.GetValue(2) * 1000) / dFanDuty * 100
            For Each item As TPD.ProfileDataModifierTable In listmodifiers
                item.SetDataValue(iFlowRateIndex, 1, 1, dPower)
            Next
        End While
        readerFans.Close()
        cmdFans.Dispose()

        Return iCorrectOK

    End Function
    ''' <summary>
    ''' Sets every coil in the list to the indoor unit's nominal cooling capacity and adds a
    ''' temperature correction table per coil. Returns the number of problems (0 to 2): a missing
    ''' capacity row and a failed correction each add one.
    ''' </summary>
    Private Function CorrectDXCoilCoolingCapacityList(_listdxcoil As List(Of TPD.DXCoil), _inunit As String, _outunit As String, _cnDB As SQLiteConnection) As Integer

        Dim iCorrectOK As Integer = 0

        'reset coiling duty
        For Each dxcoil As TPD.DXCoil In _listdxcoil
            ' Duty is cleared and set to autosize before the nominal value is written, so no sized
            ' value or modifier survives from an earlier run.
            dxcoil.CoolingDuty.Value = 0
            dxcoil.CoolingDuty.Type = tpdSizedVariable.tpdSizedVariable_AutoSize
            dxcoil.CoolingDuty.ClearModifiers()
        Next

        'get nominal cooling capacity for output unit from database
        Dim dCoolingCapacity As Double = 1000 'default to 1000W
        Dim cmdCooling As New SQLiteCommand("SELECT iu.NominalCoolingCapacity FROM IndoorUnit iu WHERE iu.Name = @IUName", _cnDB)
        cmdCooling.Parameters.AddWithValue("@IUName", _inunit)
        Dim readerCooling As SQLiteDataReader
        readerCooling = cmdCooling.ExecuteReader()
        If readerCooling.Read Then
            ' The stored capacity is scaled by 1000. If no row is found, the 1000 default is kept
            ' instead and counted as a problem.
            dCoolingCapacity = readerCooling.GetValue(0) * 1000
        Else
            'report no data for coil
            strDebugMessages.Add("No cooling capacity found for DX coil '" & _inunit & "'")
            iCorrectOK += 1
        End If
        readerCooling.Close()
        cmdCooling.Dispose()
        For Each dxcoil As TPD.DXCoil In _listdxcoil
            dxcoil.CoolingDuty.Value = dCoolingCapacity
        Next

        'new Profile
        Dim listmodifiers As New List(Of TPD.ProfileDataModifierTable)
        For Each dxcoil As TPD.DXCoil In _listdxcoil
            Dim correctionmodifier As TPD.ProfileDataModifierTable = dxcoil.Coolingduty.AddModifierTable()
            correctionmodifier.Name = rm.GetString("LBL_CoolingDutyCorrectionTemperature")
            listmodifiers.Add(correctionmodifier)
        Next

        'get loads from interface database and set values
        If Not (CorrectCoilByCoolingList(_cnDB, listmodifiers, _inunit, _outunit, dCoolingCapacity)) Then

            'remove modifier
            For Each dxcoil As TPD.DXCoil In _listdxcoil
                Dim temp As Integer = dxcoil.CoolingDuty.GetModifierCount()
                dxcoil.CoolingDuty.RemoveModifier(temp)
            Next
            'report no data for coil
            strDebugMessages.Add("Cooling Duty Correction for Temperature failed for DX coil '" & _inunit & "'")
            iCorrectOK += 1

        End If

        Return iCorrectOK

    End Function
    ''' <summary>
    ''' Heating counterpart of the cooling routine: nominal heating capacity from the indoor unit, a
    ''' temperature correction table per coil, and the same 0 to 2 problem count.
    ''' </summary>
    Private Function CorrectDXCoilHeatingCapacityList(_listdxcoil As List(Of TPD.DXCoil), _inunit As String, _outunit As String, _cnDB As SQLiteConnection) As Integer

        Dim iCorrectOK As Integer = 0

        'reset coiling duty
        For Each dxcoil As TPD.DXCoil In _listdxcoil
            dxcoil.HeatingDuty.Value = 0
            dxcoil.HeatingDuty.Type = tpdSizedVariable.tpdSizedVariable_AutoSize
            dxcoil.HeatingDuty.ClearModifiers()
        Next

        'get nominal heating capacity for output unit from database
        Dim dHeatingCapacity As Double = 1000 'default to 1000W
        Dim cmdHeating As New SQLiteCommand("SELECT iu.NominalHeatingCapacity FROM IndoorUnit iu WHERE iu.Name = @IUName", _cnDB)
        cmdHeating.Parameters.AddWithValue("@IUName", _inunit)
        Dim readerHeating As SQLiteDataReader
        readerHeating = cmdHeating.ExecuteReader()
        If readerHeating.Read Then
            ' Scaled by 1000 like the cooling capacity; without a row the 1000 default stands and
            ' one problem is counted.
            dHeatingCapacity = readerHeating.GetValue(0) * 1000
        Else
            'report no data for coil
            strDebugMessages.Add("No heating capacity found for DX coil '" & _inunit & "'")
            iCorrectOK += 1
        End If
        readerHeating.Close()
        cmdHeating.Dispose()
        For Each dxcoil As TPD.DXCoil In _listdxcoil
            dxcoil.HeatingDuty.Value = dHeatingCapacity
        Next

        'new Profile
        Dim listmodifiers As New List(Of TPD.ProfileDataModifierTable)
        For Each dxcoil As TPD.DXCoil In _listdxcoil
            Dim correctionmodifier As TPD.ProfileDataModifierTable = dxcoil.HeatingDuty.AddModifierTable()
            correctionmodifier.Name = rm.GetString("LBL_HeatingDutyCorrectionTemperature")
            listmodifiers.Add(correctionmodifier)
        Next

        'get loads from interface database and set values
        If Not (CorrectCoilByHeatingList(_cnDB, listmodifiers, _inunit, _outunit, dHeatingCapacity)) Then

            'remove modifier
            For Each dxcoil As TPD.DXCoil In _listdxcoil
                Dim temp As Integer = dxcoil.HeatingDuty.GetModifierCount()
                dxcoil.HeatingDuty.RemoveModifier(temp)
            Next
            'report no data for coil
            strDebugMessages.Add("Heating Duty Correction for Temperature failed for DX coil '" & _inunit & "'")
            iCorrectOK += 1

        End If

        Return iCorrectOK

    End Function
    ''' <summary>
    ''' Sets the bypass factor of each coil either to a fixed value or to a temperature correction
    ''' table, depending on what GetCoilBypass reports.
    ''' </summary>
    Private Function CorrectDXCoilBypassList(_listdxcoil As List(Of TPD.DXCoil), _inunit As String, _outunit As String, _cnDB As SQLiteConnection, flowrate As Double) As Integer

        Dim iCorrectOK As Integer = 0

        'first off reset the bypass factor
        For Each dxcoil As TPD.DXCoil In _listdxcoil
            ' Bypass is zeroed first, so an early return leaves every coil at 0 with no modifiers.
            dxcoil.BypassFactor.Value = 0
            dxcoil.BypassFactor.ClearModifiers()
        Next

        'set values in coil - if we can't get a value directly then we have a modifier.
        If flowrate = 0 Then
            strDebugMessages.Add("Bypass lookup failed for DX coil '" & _inunit & "' - fan flow rate of 0")
            Return -1
        End If
        Dim bExists As Boolean = False
        Dim value As Double = GetCoilBypass(_cnDB, _inunit, _outunit, flowrate, bExists)
        ' When bExists is True, the returned value is not used and the modifier tables carry the
        ' bypass; otherwise the value is written directly to every coil.
        If (bExists = True) Then
            'new Profile
            Dim listmodifiers As New List(Of TPD.ProfileDataModifierTable)
            For Each dxcoil As TPD.DXCoil In _listdxcoil
                Dim correctionmodifier As TPD.ProfileDataModifierTable = dxcoil.BypassFactor.AddModifierTable()
                correctionmodifier.Name = rm.GetString("LBL_BypassCorrectionTemperature")
                listmodifiers.Add(correctionmodifier)
            Next

            'get coils from interface database and set values
            If Not (CorrectCoilByBypassList(_cnDB, listmodifiers, _inunit, _outunit, flowrate)) Then

                'remove modifier
                For Each dxcoil As TPD.DXCoil In _listdxcoil
                    Dim imodcount As Integer = dxcoil.BypassFactor.GetModifierCount()
                    dxcoil.BypassFactor.RemoveModifier(imodcount)
                Next
                'report no data for coil
                strDebugMessages.Add("Bypass Correction for Temperature failed for DX coil '" & _inunit & "'")
                iCorrectOK += 1

            End If
        Else
            For Each dxcoil As TPD.DXCoil In _listdxcoil
                dxcoil.BypassFactor.Value = value
            Next
        End If

        Return iCorrectOK

    End Function

    ''' <summary>
    ''' Sets the boiler duty to its largest catalogue capacity, then adds two correction tables, one
    ''' for water temperature and one for water flow rate. Returns 0 to 3, one for each of: missing
    ''' capacity, failed temperature correction, failed flow correction.
    ''' </summary>
    Private Function CorrectSingleBoilerCapacity(_boiler As TPD.BoilerPlant, _boilerunit As String, _cnDB As SQLiteConnection) As Integer

        Dim iCorrectOK As Integer = 0

        'reset boiler nominal duty
        _boiler.Duty.Value = 0
        _boiler.Duty.Type = tpdSizedVariable.tpdSizedVariable_AutoSize
        _boiler.Duty.ClearModifiers()

        'get nominal design capacity from database
        Dim cmd1 As New SQLiteCommand("SELECT MAX(cap.Capacity) FROM HPB_Capacity cap JOIN HeatPumpBoiler b ON b.HeatPumpBoilerID = cap.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", _cnDB)
        cmd1.Parameters.AddWithValue("@BoilerName", _boilerunit)
        Dim reader1 As SQLiteDataReader
        reader1 = cmd1.ExecuteReader()
        If reader1.Read AndAlso Not reader1.IsDBNull(0) Then
            ' MAX over the capacity rows scaled by 1000. On NULL, the duty stays 0 with autosize
            ' set.
            _boiler.Duty.Value = reader1.GetValue(0) * 1000
        Else
            'report no data for boiler
            strDebugMessages.Add("No capacity found for Boiler '" & _boilerunit & "'")
            iCorrectOK += 1
        End If
        reader1.Close()
        cmd1.Dispose()

        'new duty modifiers
        Dim correctionmodifier As TPD.ProfileDataModifierTable = _boiler.Duty.AddModifierTable()
        correctionmodifier.Name = rm.GetString("LBL_DutyCorrectionWaterTemperature")

        ' The first table is removed before the second is added, so removing at the current count
        ' always takes the table that just failed.
        If Not (CorrectBoilerByWaterTemp(_cnDB, correctionmodifier, _boilerunit)) Then

            'remove modifier
            Dim imodcount As Integer = _boiler.Duty.GetModifierCount()
            _boiler.Duty.RemoveModifier(imodcount)

            'report no data for boiler
            strDebugMessages.Add("Duty Correction for Water Temperature failed for Boiler '" & _boilerunit & "'")
            iCorrectOK += 1

        End If

        Dim correctionmodifier2 As TPD.ProfileDataModifierTable = _boiler.Duty.AddModifierTable()
        correctionmodifier2.Name = rm.GetString("LBL_DutyCorrectionWaterFlowRate")

        ' Mode 1 selects the duty variant of the flow-rate correction; the efficiency routine
        ' passes 2.
        If Not (CorrectBoilerByWaterFlowRate(_cnDB, correctionmodifier2, _boilerunit, 1)) Then

            'remove modifier
            Dim imodcount As Integer = _boiler.Duty.GetModifierCount()
            _boiler.Duty.RemoveModifier(imodcount)

            'report no data for boiler
            strDebugMessages.Add("Duty Correction for Water Flow Rate failed for Boiler '" & _boilerunit & "'")
            iCorrectOK += 1

        End If

        Return iCorrectOK

    End Function
    ''' <summary>
    ''' Sets the boiler efficiency from its highest COP, then adds a part-load/temperature table and
    ''' a water-flow table, with the same 0 to 3 problem count as the capacity routine.
    ''' </summary>
    Private Function CorrectSingleBoilerPower(_boiler As TPD.BoilerPlant, _boilerunit As String, _cnDB As SQLiteConnection) As Integer

        Dim iCorrectOK As Integer = 0

        'initialise efficiency to zero.
        _boiler.Efficiency.Value = 0
        _boiler.Efficiency.ClearModifiers()

        'get nominal COP from database
        Dim cmd1 As New SQLiteCommand("SELECT MAX(eff.COP) FROM HPB_Efficiency eff JOIN HeatPumpBoiler b ON b.HeatPumpBoilerID = eff.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", _cnDB)
        cmd1.Parameters.AddWithValue("@BoilerName", _boilerunit)
        Dim reader1 As SQLiteDataReader
        reader1 = cmd1.ExecuteReader()
        If reader1.Read AndAlso Not reader1.IsDBNull(0) Then
            ' COP is expressed as a percentage; e.g. a maximum COP of 3.5 becomes an efficiency of
            ' 350.
            _boiler.Efficiency.Value = reader1.GetValue(0) * 100
        Else
            'report no data for boiler
            strDebugMessages.Add("No COP found for Boiler '" & _boilerunit & "'")
            iCorrectOK += 1
        End If
        reader1.Close()
        cmd1.Dispose()

        'new efficiency modifiers
        Dim correctionmodifier As TPD.ProfileDataModifierTable = _boiler.Efficiency.AddModifierTable()
        correctionmodifier.Name = rm.GetString("LBL_EfficiencyCorrectionPartLoad")

        ' The helper fills the table against both temperature and part load. A failure removes
        ' only this table, leaving the nominal COP in place.
        If Not (CorrectBoilerByTempAndPartLoad(_cnDB, correctionmodifier, _boilerunit)) Then

            'remove modifier
            _boiler.Efficiency.RemoveModifier(_boiler.Efficiency.GetModifierCount())

            'report no data for boiler
            strDebugMessages.Add("Efficiency Correction for Part Load failed for Boiler '" & _boilerunit & "'")
            iCorrectOK += 1

        End If

        Dim correctionmodifier2 As TPD.ProfileDataModifierTable = _boiler.Efficiency.AddModifierTable()
        correctionmodifier2.Name = rm.GetString("LBL_EfficiencyCorrectionWaterFlowRate")

        If Not (CorrectBoilerByWaterFlowRate(_cnDB, correctionmodifier2, _boilerunit, 2)) Then

            'remove modifier
            _boiler.Efficiency.RemoveModifier(_boiler.Efficiency.GetModifierCount())

            'report no data for boiler
            strDebugMessages.Add("Efficiency Correction for Water Flow Rate failed for Boiler '" & _boilerunit & "'")
            iCorrectOK += 1

        End If

        Return iCorrectOK

    End Function
    ''' <summary>
    ''' Makes no change to the boiler and always reports -1.
    ''' </summary>
    Private Function CorrectSingleBoilerPressureDrop(_boiler As TPD.BoilerPlant, _boilerunit As String, _cnDB As SQLiteConnection) As Integer

        Return -1

    End Function

End Class

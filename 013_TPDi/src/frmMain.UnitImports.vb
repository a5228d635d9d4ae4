' Looks up catalogue products by name in a SQLite equipment database and writes their manufacturer
' and basic data onto TPD plant components: air and water source heat pumps, DX coil units, DX
' coils, single and multi boilers, and exchangers with their fans. Each Import function runs one
' parameterised query on the passed connection. A miss is logged to strDebugMessages and returns
' -1; on a hit the function closes its reader and disposes its command, then calls a fixed
' sequence of Correct* helpers on the same connection. Only positive helper results are summed
' into the returned count, so zero or negative results add nothing.
Imports System.Data.SQLite
Imports EDSL.Controls.Tree

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets product name, manufacturer, logo, standby power and heat pump type from the OutdoorUnit
    ''' row, then runs the cooling, heating and, for HVRF units, pump corrections. Returns -1 if no
    ''' row matches _outunit, else the summed correction count.
    ''' </summary>
    Private Function ImportAirSourceHeatPump(_ashp As TPD.AirSourceHeatPump, _outunit As String, _cnDB As SQLiteConnection) As Integer

        _ashp.ProductName = _outunit
        Dim intcorrected As Integer = 0
        Dim intMaxIndoorUnits As Integer = 0
        Dim isHVRF As Boolean = False
        Dim isHeatRecovery As Boolean = False

        ' The join means an outdoor unit whose manufacturer ID has no Manufacturer row also counts
        ' as not found. Only the first matching row is read.
        Dim cmdOU As New SQLiteCommand("SELECT m.Name, ou.StandByPowerInput, " & _
                                       "ou.MaxNoIndoorUnits, ou.HeatRecovery, ou.HVRF " & _
                                       "FROM OutdoorUnit ou " & _
                                       "JOIN Manufacturer m ON ou.Manufacturer_ManufacturerID = m.ManufacturerID " & _
                                       "WHERE ou.Name = @OUName", _cnDB)
        cmdOU.Parameters.AddWithValue("@OUName", _outunit)
        Dim rdrOU As SQLiteDataReader = cmdOU.ExecuteReader

        If rdrOU.Read Then
            _ashp.ManufacturerName = rdrOU.GetValue(0)
            _ashp.ManufacturerLogo = GetManufacturerIconIndex(_ashp.ManufacturerName)
            ' The stored value is scaled by 1000 before assignment, e.g. 0.025 becomes 25.
            _ashp.StandbyPower = rdrOU.GetValue(1) * 1000
            intMaxIndoorUnits = rdrOU.GetValue(2)
            ' The flag columns are read as text and only a case-insensitive "true" sets the flag;
            ' any other text, such as "1", leaves it False.
            If LCase(rdrOU.GetString(3)) = "true" Then
                isHeatRecovery = True
            End If
            If LCase(rdrOU.GetString(4)) = "true" Then
                isHVRF = True
            End If
            rdrOU.Close()
            cmdOU.Dispose()
        Else
            ' The message goes to the shared strDebugMessages list. The component keeps the
            ' ProductName set above, but no manufacturer data is written.
            strDebugMessages.Add("Outdoor unit '" & _outunit & "' not found in database - aborted")
            rdrOU.Close()
            cmdOU.Dispose()
            Return -1
        End If

        'set ashp type based on heat pump and indoor units database values
        Dim iHeatPumpType As TPD.tpdHeatPumpType = TPD.tpdHeatPumpType.HeatPump
        ' The single-unit test is checked first, so a unit with MaxNoIndoorUnits = 1 is MonoSplit
        ' even when HeatRecovery is true. Multi-unit heat recovery gives ComData, and everything
        ' else gives HeatPump.
        If intMaxIndoorUnits = 1 Then
            iHeatPumpType = TPD.tpdHeatPumpType.MonoSplit
        ElseIf isHeatRecovery = True Then
            iHeatPumpType = TPD.tpdHeatPumpType.ComData
        End If
        ' Type is only written when it differs from the current value.
        If _ashp.Type <> iHeatPumpType Then _ashp.Type = iHeatPumpType

        ' Prefix match on the lowercased name, so "Mitsubishi Electric" also matches. Port powers
        ' are fixed at 8.5 and 17.7 for this manufacturer only.
        If _ashp.ManufacturerName.ToLower.StartsWith("mitsubishi") Then
            _ashp.PowHeatPort = 8.5
            _ashp.PowCoolPort = 17.7
            ' Trace: MaxNoIndoorUnits 50, HeatRecovery "true", HVRF "true", manufacturer
            ' "Mitsubishi…". The unit becomes ComData, then HiHeatPump, then VRVHeatPump. Without
            ' HVRF it stays HiHeatPump.
            If _ashp.Type = TPD.tpdHeatPumpType.ComData Then
                _ashp.Type = TPD.tpdHeatPumpType.HiHeatPump
                If isHVRF = True Then _ashp.Type = TPD.tpdHeatPumpType.VRVHeatPump
            End If
        End If

        ' The capacity corrections receive isHVRF, while the power corrections do not.
        Dim intCapCorr As Integer = CorrectASHPCoolingCapacity(_ashp, _outunit, _cnDB, isHVRF)
        If intCapCorr > 0 Then
            intcorrected += intCapCorr
        End If

        Dim intPowCorr As Integer = CorrectASHPCoolingPower(_ashp, _outunit, _cnDB)
        If intPowCorr > 0 Then
            intcorrected += intPowCorr
        End If

        Dim intHeatCapCorr As Integer = CorrectASHPHeatingCapacity(_ashp, _outunit, _cnDB, isHVRF)
        If intHeatCapCorr > 0 Then
            intcorrected += intHeatCapCorr
        End If

        Dim intHeatPowCorr As Integer = CorrectASHPHeatingPower(_ashp, _outunit, _cnDB)
        If intHeatPowCorr > 0 Then
            intcorrected += intHeatPowCorr
        End If

        ' Pump power is only corrected for HVRF outdoor units.
        If isHVRF = True Then
            Dim intPumpPowCorr As Integer = CorrectASHPPumpPower(_ashp, _outunit, _cnDB)
            If intPumpPowCorr > 0 Then
                intcorrected += intPumpPowCorr
            End If
        End If

        ' Runs after every correction, whatever their results. Modifiers are cleared and the
        ' condenser fan load is zeroed, and the description is set from the resource string for
        ' fan consumption.
        _ashp.CondenserFanLoad.ClearModifiers()
        _ashp.CondenserFanLoad.Value = 0
        _ashp.Description = rm.GetString("STR_FanConsumptionAccountedFor")

        Return intcorrected

    End Function

    ''' <summary>
    ''' Mirrors the air source flow on a TPD.HeatPump. It also sets the design pressure drop and
    ''' runs cooling and heating pressure drop corrections, and it has no HVRF or pump step. Returns
    ''' -1 when the outdoor unit is missing.
    ''' </summary>
    Private Function ImportWaterSourceHeatPump(_wshp As TPD.HeatPump, _outunit As String, _cnDB As SQLiteConnection) As Integer

        _wshp.ProductName = _outunit
        Dim intcorrected As Integer = 0
        Dim intMaxIndoorUnits As Integer = 0
        Dim isHeatRecovery As Boolean = False

        Dim cmdOU As New SQLiteCommand("SELECT m.Name, ou.WaterFlowRate, ou.PressureDrop, " & _
                                       "ou.StandByPowerInput, ou.MaxNoIndoorUnits, ou.HeatRecovery " & _
                                       "FROM OutdoorUnit ou " & _
                                       "JOIN Manufacturer m ON ou.Manufacturer_ManufacturerID = m.ManufacturerID " & _
                                       "WHERE ou.Name = @OUName", _cnDB)
        cmdOU.Parameters.AddWithValue("@OUName", _outunit)
        Dim rdrOU As SQLiteDataReader = cmdOU.ExecuteReader

        If rdrOU.Read Then
            _wshp.ManufacturerName = rdrOU.GetValue(0)
            _wshp.ManufacturerLogo = GetManufacturerIconIndex(_wshp.ManufacturerName)
            ' The column indexes follow the SELECT order, so pressure drop is 2, standby power 3,
            ' max indoor units 4 and heat recovery 5.
            _wshp.DesignPressureDrop = rdrOU.GetValue(2)
            _wshp.StandbyPower = rdrOU.GetValue(3) * 1000
            intMaxIndoorUnits = rdrOU.GetValue(4)
            ' Same text test as the air source flags: only a case-insensitive "true" sets heat
            ' recovery.
            If LCase(rdrOU.GetString(5)) = "true" Then isHeatRecovery = True
            rdrOU.Close()
            cmdOU.Dispose()
        Else
            strDebugMessages.Add("Outdoor unit '" & _outunit & "' not found in database - aborted")
            rdrOU.Close()
            cmdOU.Dispose()
            Return -1
        End If

        Dim iHeatPumpType As TPD.tpdHeatPumpType = TPD.tpdHeatPumpType.HeatPump
        If intMaxIndoorUnits = 1 Then
            iHeatPumpType = TPD.tpdHeatPumpType.MonoSplit
        ElseIf isHeatRecovery = True Then
            iHeatPumpType = TPD.tpdHeatPumpType.ComData
        End If
        If _wshp.Type <> iHeatPumpType Then _wshp.Type = iHeatPumpType

        If _wshp.ManufacturerName.ToLower.StartsWith("mitsubishi") Then
            _wshp.PowHeatPort = 8.5
            _wshp.PowCoolPort = 17.7
            ' Unlike the air source path, a Mitsubishi heat recovery unit here only becomes
            ' HiHeatPump and never VRVHeatPump.
            If _wshp.Type = TPD.tpdHeatPumpType.ComData Then _wshp.Type = TPD.tpdHeatPumpType.HiHeatPump
        End If

        Dim intWSHPCapCorr As Integer = CorrectWSHPCoolingCapacity(_wshp, _outunit, _cnDB)
        If intWSHPCapCorr > 0 Then
            intcorrected += intWSHPCapCorr
        End If

        Dim intWSHCPowCorr As Integer = CorrectWSHPCoolingPower(_wshp, _outunit, _cnDB)
        If intWSHCPowCorr > 0 Then
            intcorrected += intWSHCPowCorr
        End If

        Dim intWSPDCorr As Integer = CorrectWSHPCoolingPressureDrop(_wshp, _outunit, _cnDB)
        If intWSPDCorr > 0 Then
            intcorrected += intWSPDCorr
        End If

        Dim intHeatCapCorr As Integer = CorrectWSHPHeatingCapacity(_wshp, _outunit, _cnDB)
        If intHeatCapCorr > 0 Then
            intcorrected += intHeatCapCorr
        End If

        Dim intHeatPowCorr As Integer = CorrectWSHPHeatingPower(_wshp, _outunit, _cnDB)
        If intHeatPowCorr > 0 Then
            intcorrected += intHeatPowCorr
        End If

        Dim intHeatPDCorr As Integer = CorrectWSHPHeatingPressureDrop(_wshp, _outunit, _cnDB)
        If intHeatPDCorr > 0 Then
            intcorrected += intHeatPDCorr
        End If

        Return intcorrected

    End Function

    ''' <summary>
    ''' Stamps every DX coil unit in the list with the indoor unit's manufacturer, logo, product
    ''' name and chilled-secondary control method, then runs capacity, fan and bypass corrections.
    ''' An empty list still runs all the corrections.
    ''' </summary>
    Private Function ImportDXCoilUnitList(_listdxunit As List(Of TPD.DXCoilUnit), _inunit As String, _outunit As String, _cnDB As SQLiteConnection) As Integer

        Dim intcorrected As Integer = 0

        Dim cmdIU As New SQLiteCommand("SELECT m.Name " & _
                                       "FROM IndoorUnit iu " & _
                                       "JOIN Manufacturer m ON iu.Manufacturer_ManufacturerID = m.ManufacturerID " & _
                                       "WHERE iu.Name = @IUName", _cnDB)
        cmdIU.Parameters.AddWithValue("@IUName", _inunit)
        Dim rdrIU As SQLiteDataReader = cmdIU.ExecuteReader

        If rdrIU.Read Then
            ' The manufacturer is read once and shared by all units in the list.
            Dim strManName As String = rdrIU.GetValue(0)
            For Each thedxunit As TPD.DXCoilUnit In _listdxunit
                thedxunit.ManufacturerName = strManName
                thedxunit.ManufacturerLogo = GetManufacturerIconIndex(thedxunit.ManufacturerName)
                thedxunit.ProductName = _inunit
                thedxunit.ControlMethod = TPD.tpdFancoilControlMethod.tpdFancoilControlMethodChilledSecondary
            Next
            rdrIU.Close()
            cmdIU.Dispose()
        Else
            strDebugMessages.Add("Indoor unit '" & _inunit & "' not found in database - aborted")
            rdrIU.Close()
            cmdIU.Dispose()
            Return -1
        End If

        Dim intDXICapCorr As Integer = CorrectDXCoilUnitCoolingCapacityList(_listdxunit, _inunit, _outunit, _cnDB)
        If intDXICapCorr > 0 Then
            intcorrected += intDXICapCorr
        End If

        Dim intDXIHeatCapCorr As Integer = CorrectDXCoilUnitHeatingCapacityList(_listdxunit, _inunit, _outunit, _cnDB)
        If intDXIHeatCapCorr > 0 Then
            intcorrected += intDXIHeatCapCorr
        End If


        ' Starts at 0. The same variable is passed to the fan correction and then to the bypass
        ' correction, and that order is kept.
        Dim dblDXIBypass As Double = 0

        Dim intSFail As Integer = CorrectDXCoilUnitFanList(_listdxunit, _inunit, _cnDB, dblDXIBypass)
        If intSFail > 0 Then
            intcorrected += intSFail
        End If

        Dim intDXIBypassCorr As Integer = CorrectDXCoilUnitBypassList(_listdxunit, _inunit, _outunit, _cnDB, dblDXIBypass)
        If intDXIBypassCorr > 0 Then
            intcorrected += intDXIBypassCorr
        End If

        Return intcorrected

    End Function

    ''' <summary>
    ''' Handles plain DX coils, which have no fan of their own. Each coil's adjacent fan is found
    ''' through its ducts and collected for the fan correction. fanfails is overwritten with the
    ''' number of coils where no fan was found.
    ''' </summary>
    Private Function ImportDXCoilList(_listdxcoil As List(Of TPD.DXCoil), _inunit As String, _outunit As String, _cnDB As SQLiteConnection, ByRef fanfails As Integer) As Integer
        Dim intcorrected As Integer = 0
        Dim cmdIU As New SQLiteCommand("SELECT m.Name " & _
                                       "FROM IndoorUnit iu " & _
                                       "JOIN Manufacturer m ON iu.Manufacturer_ManufacturerID = m.ManufacturerID " & _
                                       "WHERE iu.Name = @IUName", _cnDB)
        cmdIU.Parameters.AddWithValue("@IUName", _inunit)
        Dim rdrIU As SQLiteDataReader = cmdIU.ExecuteReader

        If rdrIU.Read Then
            Dim strManName As String = rdrIU.GetValue(0)
            For Each thedxunit As TPD.DXCoil In _listdxcoil
                thedxunit.ManufacturerName = strManName
                thedxunit.ManufacturerLogo = GetManufacturerIconIndex(thedxunit.ManufacturerName)
                thedxunit.ProductName = _inunit
                ' DX coils get on/off cooling control, where DX coil units get chilled-secondary
                ' fancoil control.
                thedxunit.ControlMethod = TPD.tpdCoolingControlMethod.tpdCoolingControlMethodOnOff
            Next
            rdrIU.Close()
            cmdIU.Dispose()
        Else
            strDebugMessages.Add("Indoor unit '" & _inunit & "' not found in database - aborted")
            rdrIU.Close()
            cmdIU.Dispose()
            Return -1
        End If

        Dim intDXICapCorr As Integer = CorrectDXCoilCoolingCapacityList(_listdxcoil, _inunit, _outunit, _cnDB)
        If intDXICapCorr > 0 Then
            intcorrected += intDXICapCorr
        End If

        Dim intDXIHeatCapCorr As Integer = CorrectDXCoilHeatingCapacityList(_listdxcoil, _inunit, _outunit, _cnDB)
        If intDXIHeatCapCorr > 0 Then
            intcorrected += intDXIHeatCapCorr
        End If

        ' Reset so the caller's incoming value is discarded.
        fanfails = 0
        Dim iListFans As New List(Of TPD.Fan)
        ' Looks for a fan downstream on the first duct of output port 1, else upstream on the
        ' first duct of input port 1. Trace: three coils, one with a fan after it, one with a fan
        ' before it, one with neither gives two fans in the list and fanfails = 1. A fan adjacent
        ' to two coils is added twice.
        For Each iCoil As TPD.DXCoil In _listdxcoil
            Dim iFan As TPD.Fan = Nothing
            If iCoil.GetOutPutPortCount > 0 And iCoil.GetOutputDuctCount(1) > 0 Then
                iFan = TryCast(iCoil.GetOutputDuct(1, 1).GetDownstreamComponent, TPD.Fan)
            End If
            If iFan Is Nothing AndAlso iCoil.GetInputPortCount > 0 AndAlso iCoil.GetInputDuctCount(1) > 0 Then
                iFan = TryCast(iCoil.GetInputDuct(1, 1).GetUpstreamComponent, TPD.Fan)
            End If
            If Not iFan Is Nothing Then
                iListFans.Add(iFan)
            Else
                fanfails += 1
            End If
        Next
        ' Missing fans are always added to the returned count, unlike the helper results, which
        ' are only added when positive.
        intcorrected += fanfails

        Dim dblDXIBypass As Double = 0

        ' Only the fans that were found are corrected. Coils without a fan are already counted in
        ' fanfails.
        Dim intSFail As Integer = CorrectDXCoilFanList(iListFans, _inunit, _cnDB, dblDXIBypass)
        If intSFail > 0 Then
            intcorrected += intSFail
        End If

        Dim intDXIBypassCorr As Integer = CorrectDXCoilBypassList(_listdxcoil, _inunit, _outunit, _cnDB, dblDXIBypass)
        If intDXIBypassCorr > 0 Then
            intcorrected += intDXIBypassCorr
        End If

        Return intcorrected

    End Function

    ''' <summary>
    ''' Reads the manufacturer and optional pressure drop from the HeatPumpBoiler table, then
    ''' corrects capacity, power and, when a pressure drop is set, pressure drop. Returns -1 if the
    ''' boiler name is missing.
    ''' </summary>
    Private Function ImportSingleBoiler(_boiler As TPD.BoilerPlant, _boilerunit As String, _cnDB As SQLiteConnection) As Integer

        _boiler.ProductName = _boilerunit
        Dim intcorrected As Integer = 0

        Dim cmdB As New SQLiteCommand("SELECT m.Name, b.PressureDrop " & _
                                      "FROM HeatPumpBoiler b " & _
                                      "JOIN Manufacturer m ON b.Manufacturer_ManufacturerID = m.ManufacturerID " & _
                                      "WHERE b.Name = @BoilerName", _cnDB)
        cmdB.Parameters.AddWithValue("@BoilerName", _boilerunit)
        Dim rdrB As SQLiteDataReader = cmdB.ExecuteReader

        If rdrB.Read Then
            _boiler.ManufacturerName = rdrB.GetValue(0)
            _boiler.ManufacturerLogo = GetManufacturerIconIndex(_boiler.ManufacturerName)
            ' A NULL pressure drop leaves the boiler's existing DesignPressureDrop unchanged.
            If rdrB.GetValue(1) IsNot DBNull.Value Then _boiler.DesignPressureDrop = rdrB.GetValue(1)
        Else
            strDebugMessages.Add("Boiler '" & _boilerunit & "' not found in database - aborted")
            rdrB.Close()
            cmdB.Dispose()
            Return -1
        End If
        ' On the found path the reader is only closed here, after the If block, before any
        ' correction query runs.
        rdrB.Close()
        cmdB.Dispose()

        Dim intBCapCorr As Integer = CorrectSingleBoilerCapacity(_boiler, _boilerunit, _cnDB)
        If intBCapCorr > 0 Then
            intcorrected += intBCapCorr
        End If

        Dim intBPowCorr As Integer = CorrectSingleBoilerPower(_boiler, _boilerunit, _cnDB)
        If intBPowCorr > 0 Then
            intcorrected += intBPowCorr
        End If

        ' The test uses whatever DesignPressureDrop now holds, either the database value or a
        ' value already on the boiler. A zero value skips the pressure drop correction.
        If _boiler.DesignPressureDrop <> 0 Then
            Dim intBPDCorr As Integer = CorrectSingleBoilerPressureDrop(_boiler, _boilerunit, _cnDB)
            If intBPDCorr > 0 Then
                intcorrected += intBPDCorr
            End If
        End If

        Return intcorrected

    End Function

    ''' <summary>
    ''' Same flow as ImportSingleBoiler on the same HeatPumpBoiler table, but applied to a
    ''' TPD.MultiBoiler with the multi-boiler correction helpers.
    ''' </summary>
    Private Function ImportMultiBoiler(_boiler As TPD.MultiBoiler, _boilerunit As String, _cnDB As SQLiteConnection) As Integer

        _boiler.ProductName = _boilerunit
        Dim intcorrected As Integer = 0

        Dim cmdB As New SQLiteCommand("SELECT m.Name, b.PressureDrop " & _
                                      "FROM HeatPumpBoiler b " & _
                                      "JOIN Manufacturer m ON b.Manufacturer_ManufacturerID = m.ManufacturerID " & _
                                      "WHERE b.Name = @BoilerName", _cnDB)
        cmdB.Parameters.AddWithValue("@BoilerName", _boilerunit)
        Dim rdrB As SQLiteDataReader = cmdB.ExecuteReader

        If rdrB.Read Then
            _boiler.ManufacturerName = rdrB.GetValue(0)
            _boiler.ManufacturerLogo = GetManufacturerIconIndex(_boiler.ManufacturerName)
            ' A NULL pressure drop keeps the current value, which then decides whether the
            ' pressure drop correction runs.
            If rdrB.GetValue(1) IsNot DBNull.Value Then _boiler.DesignPressureDrop = rdrB.GetValue(1)
        Else
            strDebugMessages.Add("Boiler '" & _boilerunit & "' not found in database - aborted")
            rdrB.Close()
            cmdB.Dispose()
            Return -1
        End If
        rdrB.Close()
        cmdB.Dispose()

        Dim intBCapCorr As Integer = CorrectMultiBoilerCapacity(_boiler, _boilerunit, _cnDB)
        If intBCapCorr > 0 Then
            intcorrected += intBCapCorr
        End If

        Dim intBPowCorr As Integer = CorrectMultiBoilerPower(_boiler, _boilerunit, _cnDB)
        If intBPowCorr > 0 Then
            intcorrected += intBPowCorr
        End If

        If _boiler.DesignPressureDrop <> 0 Then
            Dim intBPDCorr As Integer = CorrectMultiBoilerPressureDrop(_boiler, _boilerunit, _cnDB)
            If intBPDCorr > 0 Then
                intcorrected += intBPDCorr
            End If
        End If

        Return intcorrected

    End Function

    ''' <summary>
    ''' Looks up a RecoveryVentilator by name and gives its manufacturer to the exchanger and both
    ''' fans. It then corrects exchanger efficiency and supply and extract fan efficiency.
    ''' </summary>
    Private Function ImportExchanger(_exchanger As TPD.Exchanger, _supplyFan As TPD.Fan, _extractFan As TPD.Fan, _rvunit As String, _cnDB As SQLiteConnection) As Integer

        _exchanger.ProductName = _rvunit
        Dim intcorrected As Integer = 0

        Dim cmdRV As New SQLiteCommand("SELECT m.Name " & _
                                       "FROM RecoveryVentilator rv " & _
                                       "JOIN Manufacturer m ON rv.Manufacturer_ManufacturerID = m.ManufacturerID " & _
                                       "WHERE rv.Name = @RVName", _cnDB)
        cmdRV.Parameters.AddWithValue("@RVName", _rvunit)
        Dim rdrRV As SQLiteDataReader = cmdRV.ExecuteReader

        If rdrRV.Read Then
            _exchanger.ManufacturerName = rdrRV.GetValue(0)
            _exchanger.ManufacturerLogo = GetManufacturerIconIndex(_exchanger.ManufacturerName)
            _supplyFan.ManufacturerName = rdrRV.GetValue(0)
            ' Both fan logos are derived from the exchanger's manufacturer name, which holds the
            ' same value just read.
            _supplyFan.ManufacturerLogo = GetManufacturerIconIndex(_exchanger.ManufacturerName)
            _extractFan.ManufacturerName = rdrRV.GetValue(0)
            _extractFan.ManufacturerLogo = GetManufacturerIconIndex(_exchanger.ManufacturerName)
            rdrRV.Close()
            cmdRV.Dispose()
        Else
            strDebugMessages.Add("Recovery Ventilator '" & _rvunit & "' not found in database - aborted")
            rdrRV.Close()
            cmdRV.Dispose()
            Return -1
        End If

        Dim intRECorr As Integer = CorrectExchangerEfficiency(_exchanger, _rvunit, _cnDB)
        If intRECorr > 0 Then
            intcorrected += intRECorr
        End If

        ' Both fans are corrected in one call against the same ventilator name.
        Dim intFECorr As Integer = CorrectFanEfficiency(_supplyFan, _extractFan, _rvunit, _cnDB)
        If intFECorr > 0 Then
            intcorrected += intFECorr
        End If

        ' The sum of positive counts from the two efficiency corrections, or 0 if neither reported
        ' any.
        Return intcorrected

    End Function

End Class

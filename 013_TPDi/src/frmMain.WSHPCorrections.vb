Option Explicit On

Imports System.Data.SQLite
Imports SQLDB = System.Data.SQLite
Imports System.Text
Imports System.Resources


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "Single File Applies"

#Region "ASHP Only"

    ''' <summary>
    ''' Rebuilds the pump power input as two correction tables, one for heating-only and mixed mode
    ''' and one for cooling-only and mixed mode. It returns how many of the two failed (0 to 2), and
    ''' each failure is also logged.
    ''' </summary>
    Private Function CorrectASHPPumpPower(_ashp As TPD.AirSourceHeatPump, _outunit As String, _cnDB As SQLiteConnection) As Integer
        Dim intMisses As Integer = 0
        'air cooled/water cooled heat pump only

        'Reset pump power input to 0
        _ashp.AncillaryLoad.Value = 0
        ' Existing modifiers are cleared first, so running this again for the same unit replaces
        ' the tables instead of stacking new ones on top of old ones.
        _ashp.AncillaryLoad.ClearModifiers()

        'create the modifier table to hold the corrected pump power input
        Dim mtPumpPowHeating As TPD.ProfileDataModifierTable = _ashp.AncillaryLoad.AddModifierTable() 'create the modifier table to hold the corrected pump power input
        mtPumpPowHeating.Name = "Pump Power Input Correction for Heating Only and Mixed Mode"
        ' Mode 1 selects the heating-only and mixed-mode pump data, and mode 2 below selects
        ' cooling-only and mixed mode.
        If Not CorrectASHPPumpLoad(_cnDB, mtPumpPowHeating, _outunit, 1) Then
            ' The current modifier count is passed as the index, which targets the table added
            ' just above. This holds only while each failure is undone right after its own
            ' AddModifierTable, before any other table is added.
            _ashp.AncillaryLoad.RemoveModifier(_ashp.AncillaryLoad.GetModifierCount)
            strDebugMessages.Add("Power Input Correction for Heating Only and Mixed Mode'" & _outunit & "'")
            intMisses += 1
        End If


        Dim mtPumpPowCooling As TPD.ProfileDataModifierTable = _ashp.AncillaryLoad.AddModifierTable() 'create the modifier table to hold the corrected pump power input
        mtPumpPowCooling.Name = "Pump Power Input Correction for Cooling Only and Mixed Mode"
        If Not CorrectASHPPumpLoad(_cnDB, mtPumpPowCooling, _outunit, 2) Then
            _ashp.AncillaryLoad.RemoveModifier(_ashp.AncillaryLoad.GetModifierCount)
            strDebugMessages.Add("Power Input Correction for Cooling Only and Mixed Mode'" & _outunit & "'")
            intMisses += 1
        End If

        Return intMisses

    End Function

#End Region

#Region "WSHP only"

    ''' <summary>
    ''' Sets the nominal cooling capacity as the base value, then adds corrections in this order:
    ''' air temperature, water temperature, total index or attached capacity, pipe length and water
    ''' volume. Each failed step removes its empty table, logs a message and adds one to the
    ''' returned miss count.
    ''' </summary>
    Private Function CorrectWSHPCoolingCapacity(_wshp As TPD.HeatPump, _outunit As String, _cnDB As SQLiteConnection) As Integer
        Dim intMisses As Integer = 0

        _wshp.CoolingCapacity.Value = 0
        _wshp.CoolingCapacity.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
        ' Clearing before adding keeps one set of correction tables per run.
        _wshp.CoolingCapacity.ClearModifiers()

        '--get nominal cooling capacity for base of table
        Dim nomcmd As New SQLiteCommand("SELECT ou.NominalCoolingCapacity FROM OutdoorUnit ou WHERE ou.Name = @OUName", _cnDB)
        nomcmd.Parameters.AddWithValue("@OUName", _outunit)
        Dim nomrdr As SQLiteDataReader = nomcmd.ExecuteReader


        'set value for the base capacity
        If nomrdr.Read Then
            ' The database value is scaled by 1000, so a nominal 12.5 is stored as 12500.
            _wshp.CoolingCapacity.Value = nomrdr.GetValue(0) * 1000

        Else
            ' With no matching row the base stays 0, but the correction tables below are still
            ' added, and the index, demand and pipe-length steps then receive 0 as their base.
            strDebugMessages.Add("No cooling capacity found for WSHP '" & _outunit & "'")
            intMisses += 1
        End If
        nomrdr.Close()
        nomcmd.Dispose()

        '--air temp correction
        Dim mtCoolCapTemp As TPD.ProfileDataModifierTable = _wshp.CoolingCapacity.AddModifierTable() 'create the modifier table to hold the corrected cooling capacity
        mtCoolCapTemp.Name = rm.GetString("LBL_CoolingCapacityCorrectionAirTemperature")
        ' The arguments follow the pattern used throughout these calls. The first number is 1 for
        ' capacity and 2 for power input, the second is 2 for cooling and 1 for heating, and the
        ' last is 0 for air temperature and 1 for water temperature.
        If Not CorrectWSHPByTemperature(_cnDB, mtCoolCapTemp, _outunit, 1, 2, 0) Then
            _wshp.CoolingCapacity.RemoveModifier(_wshp.CoolingCapacity.GetModifierCount)
            strDebugMessages.Add("Cooling Capacity Correction for Air Temperature failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If

        '--water temp correction
        Dim mtCoolCapWatTemp As TPD.ProfileDataModifierTable = _wshp.CoolingCapacity.AddModifierTable() 'create the modifier table to hold the corrected cooling capacity
        mtCoolCapWatTemp.Name = rm.GetString("LBL_CoolingCapacityCorrectionWaterTemperature")
        If Not CorrectWSHPByTemperature(_cnDB, mtCoolCapWatTemp, _outunit, 1, 2, 1) Then
            _wshp.CoolingCapacity.RemoveModifier(_wshp.CoolingCapacity.GetModifierCount)
            strDebugMessages.Add("Cooling Capacity Correction for Water Temperature failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If

        Dim btotalindexcorr As Boolean = True
        ' COUNT always yields a number, and whether it is zero decides which correction is applied
        ' next. A unit with any total index rows is corrected by total index; otherwise it is
        ' corrected by attached capacity.
        Dim totindxcmd As New SQLiteCommand("SELECT COUNT(DISTINCT ci.TotalIndexValue) FROM OutdoorUnit ou JOIN OU_CTI ci ON ou.OutdoorUnitID = ci.OutdoorUnit_OutdoorUnitID WHERE ou.Name = @OUName", _cnDB)
        totindxcmd.Parameters.AddWithValue("@OUName", _outunit)
        Dim totindxrdr As SQLiteDataReader = totindxcmd.ExecuteReader


        'check whether total index data exists
        If totindxrdr.Read Then
            ' No distinct total index values means no index table for this unit, so the attached
            ' capacity correction is used instead.
            If totindxrdr.GetValue(0) = 0 Then
                btotalindexcorr = False
            End If
        Else
            strDebugMessages.Add("Somehow failed to count Total Index for ASHP '" & _outunit & "'")
            intMisses += 1
        End If

        totindxrdr.Close()
        totindxcmd.Dispose()

        If btotalindexcorr Then
            '--total index correction
            Dim mtTotIndx As TPD.ProfileDataModifierTable = _wshp.CoolingCapacity.AddModifierTable() 'create the modifier table to hold the corrected cooling capacity
            mtTotIndx.Name = rm.GetString("LBL_CoolingCapacityCorrectionTotalIndex")
            ' The base capacity set above is passed in, so this step must come after the nominal
            ' value has been read.
            If Not CorrectHPByIndex(_cnDB, mtTotIndx, _outunit, 1, 2, _wshp.CoolingCapacity.Value, True) Then
                _wshp.CoolingCapacity.RemoveModifier(_wshp.CoolingCapacity.GetModifierCount)
                strDebugMessages.Add("Cooling Capacity Correction for Total Index failed for outdoor unit '" & _outunit & "'")
                intMisses += 1
            End If
        Else
            '--attached capacity correction
            Dim mtAttCap As TPD.ProfileDataModifierTable = _wshp.CoolingCapacity.AddModifierTable() 'create the modifier table to hold the corrected cooling capacity
            mtAttCap.Name = rm.GetString("LBL_CoolingCapacityCorrectionAttachedCap")

            If Not CorrectHPByDemand(_cnDB, mtAttCap, _outunit, 1, 2, _wshp.CoolingCapacity.Value, True) Then
                _wshp.CoolingCapacity.RemoveModifier(_wshp.CoolingCapacity.GetModifierCount)
                strDebugMessages.Add("Cooling Capacity Correction for Attached Capacity failed for outdoor unit '" & _outunit & "'")
                intMisses += 1
            End If
        End If

        '--pipe length correction
        Dim mtPipeLen As TPD.ProfileDataModifierTable = _wshp.CoolingCapacity.AddModifierTable() 'create the modifier table to hold the corrected cooling capacity
        mtPipeLen.Name = rm.GetString("LBL_CoolingCapacityCorrectionPipeLength")

        ' Pipe length takes only the mode: 2 for cooling here and 1 for heating in the heating
        ' capacity method.
        If Not CorrectHPByPipeLength(_cnDB, mtPipeLen, _outunit, 2, _wshp.CoolingCapacity.Value) Then
            _wshp.CoolingCapacity.RemoveModifier(_wshp.CoolingCapacity.GetModifierCount)
            strDebugMessages.Add("Cooling Capacity Correction for Pipe Length failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If

        '--water volume correction
        Dim mtWatVol As TPD.ProfileDataModifierTable = _wshp.CoolingCapacity.AddModifierTable() 'create the modifier table to hold the corrected cooling capacity
        mtWatVol.Name = rm.GetString("LBL_CoolingCapacityCorrrectionWaterVolume")
        If Not CorrectWSHPByWaterVolume(_cnDB, mtWatVol, _outunit, 1, 2) Then
            _wshp.CoolingCapacity.RemoveModifier(_wshp.CoolingCapacity.GetModifierCount)
            strDebugMessages.Add("Cooling Capacity Correction for Water Volume failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If
        Return intMisses
    End Function

    ''' <summary>
    ''' Builds the cooling power input the same way as cooling capacity, without a pipe length step.
    ''' The total index and demand steps take the cooling capacity value rather than the power
    ''' value, so CorrectWSHPCoolingCapacity must run first for the same unit, or those steps get a
    ''' base of 0 or a value from an earlier state.
    ''' </summary>
    Private Function CorrectWSHPCoolingPower(_wshp As TPD.HeatPump, _outunit As String, _cnDB As SQLiteConnection) As Integer
        Dim intMisses As Integer = 0

        _wshp.CoolingPower.Value = 0
        ' Clearing before adding keeps one set of correction tables per run.
        _wshp.CoolingPower.ClearModifiers()

        '--get nominal cooling power input for base of table
        Dim nomcmd As New SQLiteCommand("SELECT ou.NominalCoolingPowerInput FROM OutdoorUnit ou WHERE ou.Name = @OUName", _cnDB)
        nomcmd.Parameters.AddWithValue("@OUName", _outunit)
        Dim nomrdr As SQLiteDataReader = nomcmd.ExecuteReader


        'set value for the base power input
        If nomrdr.Read Then
            ' Scaled by 1000 like the capacity, so 3.2 becomes 3200.
            _wshp.CoolingPower.Value = CDbl(nomrdr.GetValue(0) * 1000)
        Else
            ' The base stays 0 here, yet the corrections are still added.
            strDebugMessages.Add("No cooling power found for WSHP '" & _outunit & "'")
            intMisses += 1
        End If
        nomrdr.Close()
        nomcmd.Dispose()

        '--air temp correction
        Dim mtCoolPowTemp As TPD.ProfileDataModifierTable = _wshp.CoolingPower.AddModifierTable() 'create the modifier table to hold the corrected cooling power input
        mtCoolPowTemp.Name = rm.GetString("LBL_CoolingPowerCorrectionAirTemperature")
        ' Power input (2) for cooling (2), corrected for air temperature (0).
        If Not CorrectWSHPByTemperature(_cnDB, mtCoolPowTemp, _outunit, 2, 2, 0) Then
            _wshp.CoolingPower.RemoveModifier(_wshp.CoolingPower.GetModifierCount)
            strDebugMessages.Add("Cooling Power Input Correction for Air Temperature failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If

        '--water temp correction
        Dim mtCoolPowWatTemp As TPD.ProfileDataModifierTable = _wshp.CoolingPower.AddModifierTable() 'create the modifier table to hold the corrected cooling power input
        mtCoolPowWatTemp.Name = rm.GetString("LBL_CoolingPowerCorrectionWaterTemperature")
        If Not CorrectWSHPByTemperature(_cnDB, mtCoolPowWatTemp, _outunit, 2, 2, 1) Then
            _wshp.CoolingPower.RemoveModifier(_wshp.CoolingPower.GetModifierCount)
            strDebugMessages.Add("Cooling Power Input Correction for Water Temperature failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If

        Dim btotalindexcorr As Boolean = True
        Dim totindxcmd As New SQLiteCommand("SELECT COUNT(DISTINCT ci.TotalIndexValue) FROM OutdoorUnit ou JOIN OU_CTI ci ON ou.OutdoorUnitID = ci.OutdoorUnit_OutdoorUnitID WHERE ou.Name = @OUName", _cnDB)
        totindxcmd.Parameters.AddWithValue("@OUName", _outunit)
        Dim totindxrdr As SQLiteDataReader = totindxcmd.ExecuteReader


        'check whether total index data exists
        If totindxrdr.Read Then
            If totindxrdr.GetValue(0) = 0 Then
                btotalindexcorr = False
            End If
        Else
            strDebugMessages.Add("Somehow failed to count Total Index for ASHP '" & _outunit & "'")
            intMisses += 1
        End If

        totindxrdr.Close()
        totindxcmd.Dispose()

        If btotalindexcorr Then
            '--total index correction
            Dim mtTotIndx As TPD.ProfileDataModifierTable = _wshp.CoolingPower.AddModifierTable() 'create the modifier table to hold the corrected cooling power input
            mtTotIndx.Name = rm.GetString("LBL_CoolingPowerCorrectionTotalIndex")
            ' The base here is the cooling capacity, not the power input.
            If Not CorrectHPByIndex(_cnDB, mtTotIndx, _outunit, 2, 2, _wshp.CoolingCapacity.Value, True) Then
                _wshp.CoolingPower.RemoveModifier(_wshp.CoolingPower.GetModifierCount)
                strDebugMessages.Add("Cooling Power Input Correction for Total Index failed for outdoor unit '" & _outunit & "'")
                intMisses += 1
            End If

        Else
            '--attached capacity correction
            Dim mtAttDem As TPD.ProfileDataModifierTable = _wshp.CoolingPower.AddModifierTable() 'create the modifier table to hold the corrected cooling power input
            mtAttDem.Name = rm.GetString("LBL_CoolingPowerCorrectionInternalDemand")

            If Not CorrectHPByDemand(_cnDB, mtAttDem, _outunit, 2, 2, _wshp.CoolingCapacity.Value, True) Then
                ' This removes the table added for this step, in the same way as the other failure
                ' branches.
                Dim intlastmodifier As Integer = _wshp.CoolingPower.GetModifierCount
                _wshp.CoolingPower.RemoveModifier(intlastmodifier)
                strDebugMessages.Add("Cooling Power Correction for Internal Demand failed for outdoor unit '" & _outunit & "'")
                intMisses += 1
            End If
        End If

        '--water volume correction
        Dim mtWatVol As TPD.ProfileDataModifierTable = _wshp.CoolingPower.AddModifierTable() 'create the modifier table to hold the corrected cooling power input
        mtWatVol.Name = rm.GetString("LBL_CoolingPowerCorrectionWaterVolume")
        If Not CorrectWSHPByWaterVolume(_cnDB, mtWatVol, _outunit, 2, 2) Then
            _wshp.CoolingPower.RemoveModifier(_wshp.CoolingPower.GetModifierCount)
            strDebugMessages.Add("Cooling Power Input Correction for Water Volume failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If

        Return intMisses
    End Function

    Private Function CorrectWSHPCoolingPressureDrop(_wshp As TPD.HeatPump, _outunit As String, _cnDB As SQLiteConnection) As Integer

        'Not handling this for the time being.

        Return -1
    End Function


    ''' <summary>
    ''' Heating counterpart of the cooling capacity method, using heating mode 1 in every correction
    ''' call. Its steps run in the same order and are counted the same way.
    ''' </summary>
    Private Function CorrectWSHPHeatingCapacity(_wshp As TPD.HeatPump, _outunit As String, _cnDB As SQLiteConnection) As Integer
        Dim intMisses As Integer = 0

        'reset capacity to 0 and remove existing modifiers
        _wshp.HeatingCapacity.Value = 0
        ' Without this clear, a second run would apply every correction twice.
        _wshp.HeatingCapacity.ClearModifiers()

        '--get nominal heating capacity for base of table
        Dim nomcmd As New SQLiteCommand("SELECT ou.NominalHeatingCapacity FROM OutdoorUnit ou WHERE ou.Name = @OUName", _cnDB)
        nomcmd.Parameters.AddWithValue("@OUName", _outunit)
        Dim nomrdr As SQLiteDataReader = nomcmd.ExecuteReader


        'set value for the base capacity
        If nomrdr.Read Then
            ' For example, a nominal 14 becomes 14000.
            _wshp.HeatingCapacity.Value = CDbl(nomrdr.GetValue(0) * 1000)
        Else
            strDebugMessages.Add("No heating capacity found for WSHP '" & _outunit & "'")
            intMisses += 1
        End If
        nomrdr.Close()
        nomcmd.Dispose()

        '--air temp correction
        Dim mtHeatCapTemp As TPD.ProfileDataModifierTable = _wshp.HeatingCapacity.AddModifierTable() 'create the modifier table to hold the corrected heating capacity
        mtHeatCapTemp.Name = rm.GetString("LBL_HeatingCapacityCorrectionAirTemperature")
        ' Capacity (1) for heating (1), corrected for air temperature (0).
        If Not CorrectWSHPByTemperature(_cnDB, mtHeatCapTemp, _outunit, 1, 1, 0) Then
            _wshp.HeatingCapacity.RemoveModifier(_wshp.HeatingCapacity.GetModifierCount)
            strDebugMessages.Add("Heating Capacity Correction for Air Temperature failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If


        '--water temp correction
        Dim mtHeatCapWatTemp As TPD.ProfileDataModifierTable = _wshp.HeatingCapacity.AddModifierTable() 'create the modifier table to hold the corrected heating capacity
        mtHeatCapWatTemp.Name = rm.GetString("LBL_HeatingCapacityCorrectionWaterTemperature")
        If Not CorrectWSHPByTemperature(_cnDB, mtHeatCapWatTemp, _outunit, 1, 1, 1) Then
            _wshp.HeatingCapacity.RemoveModifier(_wshp.HeatingCapacity.GetModifierCount)
            strDebugMessages.Add("Heating Capacity Correction for Water Temperature failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If


        '--total index correction
        Dim mtTotIndx As TPD.ProfileDataModifierTable

        Dim btotalindexcorr As Boolean = True
        ' The same zero test as in the cooling methods picks total index or attached capacity.
        Dim totindxcmd As New SQLiteCommand("SELECT COUNT(DISTINCT ci.TotalIndexValue) FROM OutdoorUnit ou JOIN OU_CTI ci ON ou.OutdoorUnitID = ci.OutdoorUnit_OutdoorUnitID WHERE ou.Name = @OUName", _cnDB)
        totindxcmd.Parameters.AddWithValue("@OUName", _outunit)
        Dim totindxrdr As SQLiteDataReader = totindxcmd.ExecuteReader


        'check whether total index data exists
        If totindxrdr.Read Then
            If totindxrdr.GetValue(0) = 0 Then
                btotalindexcorr = False
            End If
        Else
            strDebugMessages.Add("Somehow failed to count Total Index for ASHP '" & _outunit & "'")
            intMisses += 1
        End If

        totindxrdr.Close()
        totindxcmd.Dispose()

        If btotalindexcorr Then
            mtTotIndx = _wshp.HeatingCapacity.AddModifierTable() 'create the modifier table to hold the corrected heating capacity
            mtTotIndx.Name = rm.GetString("LBL_HeatingCapacityCorrectionTotalIndex")
            ' The heating base set above is passed, so it must stay before this step.
            If Not CorrectHPByIndex(_cnDB, mtTotIndx, _outunit, 1, 1, _wshp.HeatingCapacity.Value, True) Then
                _wshp.HeatingCapacity.RemoveModifier(_wshp.HeatingCapacity.GetModifierCount)
                strDebugMessages.Add("Heating Capacity Correction for Total Index failed for outdoor unit '" & _outunit & "'")
                intMisses += 1
            End If
        Else

            '--attached capacity correction
            Dim mtAttCap As TPD.ProfileDataModifierTable = _wshp.HeatingCapacity.AddModifierTable() 'create the modifier table to hold the corrected heating capacity
            mtAttCap.Name = rm.GetString("LBL_HeatingCapacityCorrectionAttachedCap")
            If Not CorrectHPByDemand(_cnDB, mtAttCap, _outunit, 1, 1, _wshp.HeatingCapacity.Value, True) Then
                Dim intlastmodifier As Integer = _wshp.HeatingCapacity.GetModifierCount
                _wshp.HeatingCapacity.RemoveModifier(intlastmodifier)
                strDebugMessages.Add("Heating Capacity Correction for Attached Capacity failed for outdoor unit '" & _outunit & "'")
                intMisses += 1
            End If
        End If

        '--pipe length correction
        Dim mtPipeLen As TPD.ProfileDataModifierTable = _wshp.HeatingCapacity.AddModifierTable() 'create the modifier table to hold the corrected heating capacity
        mtPipeLen.Name = rm.GetString("LBL_HeatingCapacityCorrectionPipeLength")
        ' Mode 1 selects the heating pipe length data.
        If Not CorrectHPByPipeLength(_cnDB, mtPipeLen, _outunit, 1, _wshp.HeatingCapacity.Value) Then
            _wshp.HeatingCapacity.RemoveModifier(_wshp.HeatingCapacity.GetModifierCount)
            strDebugMessages.Add("Heating Capacity Correction for Pipe Length failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If

        '--water volume correction
        Dim mtWatVol As TPD.ProfileDataModifierTable = _wshp.HeatingCapacity.AddModifierTable() 'create the modifier table to hold the corrected heating capacity
        mtWatVol.Name = rm.GetString("LBL_HeatingCapacityCorrectionWaterVolume")
        ' Water volume is the last table added, so on failure the last index is this table.
        If Not CorrectWSHPByWaterVolume(_cnDB, mtWatVol, _outunit, 1, 1) Then
            _wshp.HeatingCapacity.RemoveModifier(_wshp.HeatingCapacity.GetModifierCount)
            strDebugMessages.Add("Heating Capacity Correction for Water Volume failed for outdoor unit '" & _outunit & "'")
            intMisses += 1
        End If
        Return intMisses
    End Function


#End Region
#End Region
End Class

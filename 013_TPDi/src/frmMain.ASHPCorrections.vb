Imports EDSL
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SQLite

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Correct Air Source Heat Pump Settings"
    ''' <summary>
    ''' Sets the nominal cooling capacity of the named outdoor unit and adds its correction tables.
    ''' Returns how many steps failed, and each failure is also logged in strDebugMessages, so 0
    ''' means every table was applied. Call it before CorrectASHPCoolingPower, which reads
    ''' CoolingCapacity.Value.
    ''' </summary>
    Private Function CorrectASHPCoolingCapacity(_ashp As TPD.AirSourceHeatPump, _outunit As String, _cnDB As SQLiteConnection, _bHVRF As Boolean) As Integer
        Dim iNErr As Integer = 0

        'Reset capacity to zero and remove any modifiers
        _ashp.CoolingCapacity.Value = 0
        _ashp.CoolingCapacity.Type = TPD.tpdSizedVariable.Actual
        ' Clearing first means repeated calls rebuild the tables instead of stacking new ones onto
        ' old ones.
        _ashp.CoolingCapacity.ClearModifiers()

        'Retrieve nominal Capacity from DB
        Dim s_GetHPSpecs As SQLiteCommand = New SQLiteCommand("SELECT ou.NominalCoolingCapacity FROM OutdoorUnit ou WHERE ou.Name = @OUName", _cnDB)
        s_GetHPSpecs.Parameters.AddWithValue("@OUName", _outunit)
        Dim r_HPspec As SQLiteDataReader = s_GetHPSpecs.ExecuteReader()

        'Read values from database: Capacity
        If r_HPspec.Read() Then
            ' The stored value is scaled by 1000, so 22.4 becomes 22400. If no row matches, the
            ' value stays 0 and the corrections below still run with that 0 as reference.
            _ashp.CoolingCapacity.Value = r_HPspec.GetValue(0) * 1000
        Else
            strDebugMessages.Add("No cooling capacity found for ASHP '" & _outunit & "'")
            iNErr += 1
        End If
        r_HPspec.Close()
        s_GetHPSpecs.Dispose()

        '1. CORRECT FOR TEMPERATURE
        'Create new modifier table for temperature modifiers for Capacity
        Dim TblT_Cooling_Cap As TPD.ProfileDataModifierTable = _ashp.CoolingCapacity.AddModifierTable()
        TblT_Cooling_Cap.Name = rm.GetString("LBL_CoolingCapacityCorrectionTemperature")

        'Correct capacity using outdoor temp.
        If (Not CorrectASHPByTemperature(_cnDB, TblT_Cooling_Cap, _outunit, 1, 2)) Then
            ' The modifier count is passed as the index of the table added just above, so a failed
            ' correction removes only its own table and keeps the earlier ones. This holds only
            ' while each failure is handled before the next AddModifierTable call.
            Dim iMod As Integer = _ashp.CoolingCapacity.GetModifierCount()
            _ashp.CoolingCapacity.RemoveModifier(iMod)
            strDebugMessages.Add("Cooling Capacity Correction for Temperature failed " &
                                 "for outdoor unit '" & _outunit & "'")
            iNErr += 1
        End If

        '2. CORRECT FOR TOTAL INDEX
        'Certain outdoor units may not have a Total Connectable Index graph: In this case
        'Try correction by attached demand

        'SQL Query to count number of distinct total index values for this outdoor unit
        Dim bCTIList As Boolean = True
        ' COUNT returns one row even for an unknown outdoor unit. A unit missing from the database
        ' therefore counts 0 and takes the attached-demand branch.
        Dim s_CTICount As SQLiteCommand = New SQLiteCommand("SELECT COUNT(DISTINCT ci.TotalIndexValue) " &
        "FROM OutdoorUnit ou JOIN OU_CTI ci ON ou.OutdoorUnitID = ci.OutdoorUnit_OutdoorUnitID " &
        "WHERE ou.Name = @OUName", _cnDB)
        s_CTICount.Parameters.AddWithValue("@OUName", _outunit)

        Dim r_CTIcount As SQLiteDataReader = s_CTICount.ExecuteReader()
        If r_CTIcount.Read Then
            If r_CTIcount.GetValue(0) = 0 Then
                bCTIList = False
            End If
        Else
            strDebugMessages.Add("Somehow failed to count Total Index for ASHP '" & _outunit & "'")
            iNErr += 1
        End If
        r_CTIcount.Close()
        s_CTICount.Dispose()

        If bCTIList Then
            'Correct capacity using total connectable index
            Dim TblCTI As TPD.ProfileDataModifierTable = _ashp.CoolingCapacity.AddModifierTable()
            TblCTI.Name = rm.GetString("LBL_CoolingCapacityCorrectionTotalIndex")
            ' Passes the nominal capacity read above, so this step must come after that read.
            If (Not CorrectHPByIndex(_cnDB, TblCTI, _outunit, 1, 2, _ashp.CoolingCapacity.Value, False)) Then
                Dim iMod As Integer = _ashp.CoolingCapacity.GetModifierCount()
                _ashp.CoolingCapacity.RemoveModifier(iMod)
                strDebugMessages.Add("Cooling Capacity Correction for Total Index failed " &
                                     "for outdoor unit '" & _outunit & "'")
                iNErr += 1
            End If

        Else
            'Correct capacity using inner demand
            Dim TblID As TPD.ProfileDataModifierTable = _ashp.CoolingCapacity.AddModifierTable()
            TblID.Name = rm.GetString("LBL_CoolingCapacityCorrectionAttachedCap")
            If (Not CorrectHPByDemand(_cnDB, TblID, _outunit, 1, 2, _ashp.CoolingCapacity.Value, False)) Then
                Dim iMod As Integer = _ashp.CoolingCapacity.GetModifierCount()
                _ashp.CoolingCapacity.RemoveModifier(iMod)
                strDebugMessages.Add("Cooling Capacity Correction for Attached Capacity failed " &
                                     "for outdoor unit '" & _outunit & "'")
                iNErr += 1
            End If
        End If

        '3. CORRECT FOR EQUIVALENT (CHECK IF NEEDED) PIPE LENGTH
        Dim TblLn As TPD.ProfileDataModifierTable = _ashp.CoolingCapacity.AddModifierTable()
        TblLn.Name = rm.GetString("LBL_CoolingCapacityCorrectionPipeLength")
        'Correct effective cooling capacity dependent on equivalent pipe length
        If (Not CorrectHPByPipeLength(_cnDB, TblLn, _outunit, 2, _ashp.CoolingCapacity.Value)) Then
            Dim iMod As Integer = _ashp.CoolingCapacity.GetModifierCount()
            _ashp.CoolingCapacity.RemoveModifier(iMod)
            strDebugMessages.Add("Cooling Capacity Correction for Refrigerant Pipe Length failed " &
                                 "for outdoor unit '" & _outunit & "'")
            iNErr += 1
        End If

        'CORRECT FOR WATER PIPE LENGTH (If HVRF)
        If _bHVRF Then
            Dim TblLnWH As TPD.ProfileDataModifierTable = _ashp.CoolingCapacity.AddModifierTable()
            TblLnWH.Name = "Cooling Capacity Correction for Water Pipe Length"

            'Correct effective cooling capacity dependent on equivalent pipe length
            If (Not CorrectHPByWaterPipeLength(_cnDB, TblLnWH, _outunit, 2, _ashp.CoolingCapacity.Value)) Then
                Dim iMod As Integer = _ashp.CoolingCapacity.GetModifierCount()
                _ashp.CoolingCapacity.RemoveModifier(iMod)
                strDebugMessages.Add("Cooling Capacity Correction for Water Pipe Length failed " &
                                     "for outdoor unit '" & _outunit & "'")
                iNErr += 1
            End If
        End If

        ' A failed correction step adds 1. A missing nominal value also adds 1, even though the
        ' later steps still run.
        Return iNErr
    End Function
    ''' <summary>
    ''' Sets the nominal cooling power and adds temperature and index or demand tables. Power gets
    ''' no pipe length table. Returns the number of failed steps.
    ''' </summary>
    Private Function CorrectASHPCoolingPower(_ashp As TPD.AirSourceHeatPump, _outunit As String, _cnDB As SQLiteConnection) As Integer
        Dim iNErr As Integer = 0

        'Reset power to zero and remove any modifiers
        _ashp.CoolingPower.Value = 0
        ' Clears old tables so a rerun does not duplicate them.
        _ashp.CoolingPower.ClearModifiers()

        'Retrieve nominal Power from DB
        Dim s_GetHPSpecs As SQLiteCommand = New SQLiteCommand("SELECT ou.NominalCoolingPowerInput FROM OutdoorUnit ou WHERE ou.Name = @OUName", _cnDB)
        s_GetHPSpecs.Parameters.AddWithValue("@OUName", _outunit)
        Dim r_HPspec As SQLiteDataReader = s_GetHPSpecs.ExecuteReader()

        'Read values from database: Power
        If r_HPspec.Read() Then
            ' Same scaling by 1000 as the capacity, e.g. 3.5 becomes 3500. If no row matches, the
            ' value stays 0.
            _ashp.CoolingPower.Value = r_HPspec.GetValue(0) * 1000
        Else
            strDebugMessages.Add("No cooling power found for ASHP '" & _outunit & "'")
            iNErr += 1
        End If
        r_HPspec.Close()
        s_GetHPSpecs.Dispose()

        '1. CORRECT FOR TEMPERATURE
        'Create new modifier table for temperature modifiers for Power
        Dim TblT_Cooling_Pow As TPD.ProfileDataModifierTable = _ashp.CoolingPower.AddModifierTable()
        TblT_Cooling_Pow.Name = rm.GetString("LBL_CoolingPowerCorrectionTemperature")

        'Correct Power using outdoor temp.
        If (Not CorrectASHPByTemperature(_cnDB, TblT_Cooling_Pow, _outunit, 2, 2)) Then
            _ashp.CoolingPower.RemoveModifier(_ashp.CoolingPower.GetModifierCount)
            strDebugMessages.Add("Cooling Power Input Correction for Temperature failed " &
                                 "for outdoor unit '" & _outunit & "'")
            iNErr += 1
        End If

        '2. CORRECT FOR TOTAL INDEX
        'Certain outdoor units may not have a Total Connectable Index graph: In this case
        'Try correction by attached demand

        'SQL Query to count number of distinct total index values for this outdoor unit
        Dim bCTIList As Boolean = True
        Dim s_CTICount As SQLiteCommand = New SQLiteCommand("SELECT COUNT(DISTINCT ci.TotalIndexValue) " &
        "FROM OutdoorUnit ou JOIN OU_CTI ci ON ou.OutdoorUnitID = ci.OutdoorUnit_OutdoorUnitID " &
        "WHERE ou.Name = @OUName", _cnDB)
        s_CTICount.Parameters.AddWithValue("@OUName", _outunit)

        Dim r_CTIcount As SQLiteDataReader = s_CTICount.ExecuteReader()
        If r_CTIcount.Read Then
            ' A zero count means the unit has no total index data, so the power is corrected by
            ' attached demand instead.
            If r_CTIcount.GetValue(0) = 0 Then
                bCTIList = False
            End If
        Else
            strDebugMessages.Add("Somehow failed to count Total Index for ASHP '" & _outunit & "'")
            iNErr += 1
        End If
        r_CTIcount.Close()
        s_CTICount.Dispose()

        If bCTIList Then
            'Correct Power using total connectable index
            Dim TblCTI_Pow As TPD.ProfileDataModifierTable = _ashp.CoolingPower.AddModifierTable()
            TblCTI_Pow.Name = rm.GetString("LBL_CoolingPowerCorrectionTotalIndex")

            ' The reference value is the cooling capacity, not the power.
            ' CorrectASHPCoolingCapacity must already have run for this unit, or a stale or zero
            ' capacity is used.
            If (Not CorrectHPByIndex(_cnDB, TblCTI_Pow, _outunit, 2, 2, _ashp.CoolingCapacity.Value, False)) Then
                _ashp.CoolingPower.RemoveModifier(_ashp.CoolingPower.GetModifierCount())
                strDebugMessages.Add("Cooling Power Input Correction for Total Index failed " &
                                     "for outdoor unit '" & _outunit & "'")
                iNErr += 1
            End If

        Else
            'Correct Power using inner demand
            Dim TblID_Pow As TPD.ProfileDataModifierTable = _ashp.CoolingPower.AddModifierTable()
            TblID_Pow.Name = rm.GetString("LBL_CoolingPowerCorrectionInternalDemand")

            If (Not CorrectHPByDemand(_cnDB, TblID_Pow, _outunit, 2, 2, _ashp.CoolingCapacity.Value, False)) Then
                Dim iMod As Integer = _ashp.CoolingPower.GetModifierCount()
                _ashp.CoolingPower.RemoveModifier(iMod)
                strDebugMessages.Add("Cooling Power Correction for Internal Demand failed " &
                                     "for outdoor unit '" & _outunit & "'")
                iNErr += 1
            End If
        End If

        Return iNErr
    End Function
    ''' <summary>
    ''' Sets the nominal heating capacity and adds temperature, index or demand, defrost, and pipe
    ''' length tables, plus water pipe length for HVRF. Returns the number of failed steps. Call it
    ''' before CorrectASHPHeatingPower, which reads HeatingCapacity.Value.
    ''' </summary>
    Private Function CorrectASHPHeatingCapacity(_ashp As TPD.AirSourceHeatPump, _outunit As String, _cnDB As SQLiteConnection, _bHVRF As Boolean) As Integer
        Dim iNErr As Integer = 0

        'Reset capacity to zero and remove any modifiers
        _ashp.HeatingCapacity.Value = 0
        _ashp.HeatingCapacity.ClearModifiers()

        'Retrieve nominal Capacity from DB
        Dim s_GetHPSpecs As SQLiteCommand = New SQLiteCommand("SELECT ou.NominalHeatingCapacity FROM OutdoorUnit ou WHERE ou.Name = @OUName", _cnDB)
        s_GetHPSpecs.Parameters.AddWithValue("@OUName", _outunit)
        Dim r_HPspec As SQLiteDataReader = s_GetHPSpecs.ExecuteReader()

        'Read values from database: Capacity
        If r_HPspec.Read() Then
            ' Same scaling by 1000 as for cooling. If no row matches, the value stays 0.
            _ashp.HeatingCapacity.Value = r_HPspec.GetValue(0) * 1000
        Else
            strDebugMessages.Add("No heating capacity found for ASHP '" & _outunit & "'")
            iNErr += 1
        End If
        r_HPspec.Close()
        s_GetHPSpecs.Dispose()

        '1. CORRECT FOR TEMPERATURE
        'Create new modifier table for temperature modifiers for Capacity
        Dim Tbl_Heating_Cap As TPD.ProfileDataModifierTable = _ashp.HeatingCapacity.AddModifierTable()
        Tbl_Heating_Cap.Name = rm.GetString("LBL_HeatingCapacityCorrectionTemperature")

        'Correct capacity using outdoor temp.
        If (Not CorrectASHPByTemperature(_cnDB, Tbl_Heating_Cap, _outunit, 1, 1)) Then
            _ashp.HeatingCapacity.RemoveModifier(_ashp.HeatingCapacity.GetModifierCount)
            strDebugMessages.Add("Heating Capacity Correction for Temperature failed " &
                                 "for outdoor unit '" & _outunit & "'")
            iNErr += 1
        End If

        '2. CORRECT FOR TOTAL INDEX
        'Certain outdoor units may not have a Total Connectable Index graph: In this case
        'Try correction by attached demand

        'SQL Query to count number of distinct total index values for this outdoor unit
        Dim bCTIList As Boolean = True
        Dim s_CTICount As SQLiteCommand = New SQLiteCommand("SELECT COUNT(DISTINCT ci.TotalIndexValue) " &
        "FROM OutdoorUnit ou JOIN OU_CTI ci ON ou.OutdoorUnitID = ci.OutdoorUnit_OutdoorUnitID " &
        "WHERE ou.Name = @OUName", _cnDB)
        s_CTICount.Parameters.AddWithValue("@OUName", _outunit)

        Dim r_CTIcount As SQLiteDataReader = s_CTICount.ExecuteReader()
        If r_CTIcount.Read Then
            If r_CTIcount.GetValue(0) = 0 Then
                bCTIList = False
            End If
        Else
            strDebugMessages.Add("Somehow failed to count Total Index for ASHP '" & _outunit & "'")
            iNErr += 1
        End If
        r_CTIcount.Close()
        s_CTICount.Dispose()

        If bCTIList Then
            'Correct capacity using total connectable index
            Dim tblHeatingCap_CTI As TPD.ProfileDataModifierTable = _ashp.HeatingCapacity.AddModifierTable()
            tblHeatingCap_CTI.Name = rm.GetString("LBL_HeatingCapacityCorrectionTotalIndex")

            ' Passes the nominal heating capacity read above as the reference value.
            If (Not CorrectHPByIndex(_cnDB, tblHeatingCap_CTI, _outunit, 1, 1, _ashp.HeatingCapacity.Value, False)) Then
                _ashp.HeatingCapacity.RemoveModifier(_ashp.HeatingCapacity.GetModifierCount)
                strDebugMessages.Add("Heating Capacity Correction for Total Index failed " &
                                     "for outdoor unit '" & _outunit & "'")
                iNErr += 1
            End If
        Else
            'Correct capacity using inner demand
            Dim tblHeatingCap_ID As TPD.ProfileDataModifierTable = _ashp.HeatingCapacity.AddModifierTable()
            tblHeatingCap_ID.Name = rm.GetString("LBL_HeatingCapacityCorrectionAttachedCap")

            If (Not CorrectHPByDemand(_cnDB, tblHeatingCap_ID, _outunit, 1, 1, _ashp.HeatingCapacity.Value, False)) Then
                Dim iMod As Integer = _ashp.HeatingCapacity.GetModifierCount()
                _ashp.HeatingCapacity.RemoveModifier(iMod)
                strDebugMessages.Add("Heating Capacity Correction for Attached Capacity failed " &
                                     "for outdoor unit '" & _outunit & "'")
                iNErr += 1
            End If
        End If

        '  CORRECT FOR DEFROST

        Dim tblHeatingCap_DF As TPD.ProfileDataModifierTable = _ashp.HeatingCapacity.AddModifierTable()
        tblHeatingCap_DF.Name = rm.GetString("LBL_HeatingCapacityCorrectionDefrost")

        ' Defrost is applied only to heating capacity and takes no reference value.
        If (Not CorrectHPByDefrost(_cnDB, tblHeatingCap_DF, _outunit)) Then
            _ashp.HeatingCapacity.RemoveModifier(_ashp.HeatingCapacity.GetModifierCount)
            strDebugMessages.Add("Heating Capacity Correction for Defrost failed " &
                                 "for outdoor unit '" & _outunit & "'")
            iNErr += 1
        End If

        '3. CORRECT FOR EQUIVALENT PIPE LENGTH
        'Create new modifier table for equiv. pipe length modifiers for Capacity
        Dim tblHeatingPow_Ln As TPD.ProfileDataModifierTable = _ashp.HeatingCapacity.AddModifierTable()
        tblHeatingPow_Ln.Name = rm.GetString("LBL_HeatingCapacityCorrectionPipeLength")

        'Correct effective heating capacity dependent on equivalent pipe length
        If (Not CorrectHPByPipeLength(_cnDB, tblHeatingPow_Ln, _outunit, 1, _ashp.HeatingCapacity.Value)) Then
            _ashp.HeatingCapacity.RemoveModifier(_ashp.HeatingCapacity.GetModifierCount())
            strDebugMessages.Add("Heating Capacity Correction for Refrigerant Pipe Length failed " &
                                 "for outdoor unit '" & _outunit & "'")
            iNErr += 1
        End If

        'CORRECT FOR WATER PIPE LENGTH (If HVRF)
        If _bHVRF Then
            Dim TblLnWH As TPD.ProfileDataModifierTable = _ashp.HeatingCapacity.AddModifierTable()
            TblLnWH.Name = "Heating Capacity Correction for Water Pipe Length"

            'Correct effective heating capacity dependent on equivalent pipe length
            If (Not CorrectHPByWaterPipeLength(_cnDB, TblLnWH, _outunit, 1, _ashp.HeatingCapacity.Value)) Then
                _ashp.HeatingCapacity.RemoveModifier(_ashp.HeatingCapacity.GetModifierCount)
                strDebugMessages.Add("Heating Capacity Correction for Water Pipe Length failed " &
                                     "for outdoor unit '" & _outunit & "'")
                iNErr += 1
            End If
        End If

        Return iNErr
    End Function
    ''' <summary>
    ''' Sets the nominal heating power and adds temperature and index or demand tables. Returns the
    ''' number of failed steps.
    ''' </summary>
    Private Function CorrectASHPHeatingPower(_ashp As TPD.AirSourceHeatPump, _outunit As String, _cnDB As SQLiteConnection) As Integer
        Dim iNErr As Integer = 0

        'Reset power to zero and remove any modifiers
        _ashp.HeatingPower.Value = 0
        _ashp.HeatingPower.ClearModifiers()

        'Retrieve nominal Power from DB
        Dim s_GetHPSpecs As SQLiteCommand = New SQLiteCommand("SELECT ou.NominalHeatingPowerInput FROM OutdoorUnit ou WHERE ou.Name = @OUName", _cnDB)
        s_GetHPSpecs.Parameters.AddWithValue("@OUName", _outunit)
        Dim r_HPspec As SQLiteDataReader = s_GetHPSpecs.ExecuteReader()

        'Read values from database: Power
        If r_HPspec.Read() Then
            ' Same scaling by 1000 as the other nominal values. If no row matches, the value stays
            ' 0.
            _ashp.HeatingPower.Value = r_HPspec.GetValue(0) * 1000
        Else
            strDebugMessages.Add("No heating power found for ASHP '" & _outunit & "'")
            iNErr += 1
        End If
        r_HPspec.Close()
        s_GetHPSpecs.Dispose()

        '1. CORRECT FOR TEMPERATURE
        'Create new modifier table for temperature modifiers for Power
        Dim TblT_Heating_Pow As TPD.ProfileDataModifierTable = _ashp.HeatingPower.AddModifierTable()
        TblT_Heating_Pow.Name = rm.GetString("LBL_HeatingPowerCorrectionTemperature")

        'Correct Power using outdoor temp.
        If (Not CorrectASHPByTemperature(_cnDB, TblT_Heating_Pow, _outunit, 2, 1)) Then
            _ashp.HeatingPower.RemoveModifier(_ashp.HeatingPower.GetModifierCount)
            strDebugMessages.Add("Heating Power Input Correction for Temperature failed " &
                                 "for outdoor unit '" & _outunit & "'")
            iNErr += 1
        End If

        '2. CORRECT FOR TOTAL INDEX
        'Certain outdoor units may not have a Total Connectable Index graph: In this case
        'Try correction by attached demand

        'SQL Query to count number of distinct total index values for this outdoor unit
        Dim bCTIList As Boolean = True
        Dim s_CTICount As SQLiteCommand = New SQLiteCommand("SELECT COUNT(DISTINCT ci.TotalIndexValue) " &
        "FROM OutdoorUnit ou JOIN OU_CTI ci ON ou.OutdoorUnitID = ci.OutdoorUnit_OutdoorUnitID " &
        "WHERE ou.Name = @OUName", _cnDB)
        s_CTICount.Parameters.AddWithValue("@OUName", _outunit)

        Dim r_CTIcount As SQLiteDataReader = s_CTICount.ExecuteReader()
        If r_CTIcount.Read Then
            ' A zero count sends the heating power to the attached-demand correction, the same
            ' branch the heating capacity takes for this unit.
            If r_CTIcount.GetValue(0) = 0 Then
                bCTIList = False
            End If
        Else
            strDebugMessages.Add("Somehow failed to count Total Index for ASHP '" & _outunit & "'")
            iNErr += 1
        End If
        r_CTIcount.Close()
        s_CTICount.Dispose()

        If bCTIList Then
            'Correct Power using total connectable index
            Dim TblCTI_Pow As TPD.ProfileDataModifierTable = _ashp.HeatingPower.AddModifierTable()
            TblCTI_Pow.Name = rm.GetString("LBL_HeatingPowerCorrectionTotalIndex")

            ' The reference value is the heating capacity, not the power.
            ' CorrectASHPHeatingCapacity must already have run for this unit, or a stale or zero
            ' capacity is used.
            If (Not CorrectHPByIndex(_cnDB, TblCTI_Pow, _outunit, 2, 1, _ashp.HeatingCapacity.Value, False)) Then
                _ashp.HeatingPower.RemoveModifier(_ashp.HeatingPower.GetModifierCount)
                strDebugMessages.Add("Heating Power Input Correction for Total Index failed " &
                                     "for outdoor unit '" & _outunit & "'")
                iNErr += 1
            End If
        Else
            'Correct Power using inner demand
            Dim TblID_Pow As TPD.ProfileDataModifierTable = _ashp.HeatingPower.AddModifierTable()
            TblID_Pow.Name = rm.GetString("LBL_HeatingPowerCorrectionInternalDemand")

            If (Not CorrectHPByDemand(_cnDB, TblID_Pow, _outunit, 2, 1, _ashp.HeatingCapacity.Value, False)) Then
                Dim iMod As Integer = _ashp.HeatingPower.GetModifierCount()
                _ashp.HeatingPower.RemoveModifier(iMod)
                strDebugMessages.Add("Heating Power Correction for Internal Demand failed " &
                                     "for outdoor unit '" & _outunit & "'")
                iNErr += 1
            End If
        End If

        Return iNErr
    End Function


#End Region

End Class

' Builds coil correction tables for one outdoor/indoor unit pair from the SQLite capacity data,
' and derives coil bypass factors from that same data. Each builder first queries the joined
' cooling rows (mode 2, variable 1) to collect the distinct ODB, IDB and IWB values. A second
' query then places each row's values into a 1-based array, indexed by each value's position in
' the sorted axis lists. The finished grid is written into every ProfileDataModifierTable in the
' list, in this order: SetSize, Multiplier and SetVariable, then SetAxisValue, then SetDataValue.
' The bypass calculations turn capacity into leaving-air conditions through svp, humratFromWetbulb
' and rhfunc.
Imports System.Data.SQLite
Imports EDSL.Controls.Tree
Imports TPD

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False, leaving the tables untouched, when the pair has no matching rows. Otherwise
    ''' it fills every table with CA divided by dNominal/1000; for example, CA 3.5 with dNominal
    ''' 3500 gives 1.0. The grid is ODB by IDB, plus an IWB axis only when some IDB appears with
    ''' more than one IWB.
    ''' </summary>
    Private Function CorrectCoilByCoolingList(cnDB As SQLiteConnection, listMod As List(Of ProfileDataModifierTable), _
                                               strIndoorName As String, strOutdoorName As String, dNominal As Double) As Boolean

        Dim Is3D As Boolean = False
        ' Set when any row's outdoor unit type ID is 2; it is never cleared, and it only changes
        ' which variable goes into slot 1.
        Dim IsDEH As Boolean = False

        ' Only the axis values and the unit type are read from this query; the capacities come
        ' from the second query below.
        Dim sqlCmd As New SQLiteCommand("SELECT ct.ODB, ct.IDB, ct.IWB, ou.OutdoorUnitType_OutdoorUnitTypeID " &
                                        "FROM OutdoorUnit ou JOIN OU_IU_Pair up ON ou.OutdoorUnitID = up.OutdoorUnit_OutdoorUnitID " &
                                        "JOIN IndoorUnit iu ON iu.IndoorUnitID = up.IndoorUnit_IndoorUnitID " &
                                        "JOIN OU_IU_Pair_CapacityLookUp pl ON up.OU_IU_PairID = pl.OU_IU_Pair_OU_IU_PairID " &
                                        "JOIN IU_CT ct ON ct.IU_CTID = pl.IU_CT_IU_CTID WHERE ou.Name = @OUName AND iu.Name = @IUName AND ct.Mode_ModeID = 2 AND ct.Variable_VariableID = 1", cnDB)
        sqlCmd.Parameters.AddWithValue("@OUName", strOutdoorName)
        sqlCmd.Parameters.AddWithValue("@IUName", strIndoorName)

        Dim sqlDR As SQLiteDataReader = sqlCmd.ExecuteReader()

        Dim ODBList As New List(Of Double)
        Dim IDBList As New List(Of Double)
        Dim IWBList As New List(Of Double)
        ' Maps each IDB to the distinct IWB values seen with it, which decides whether IWB needs
        ' its own axis.
        Dim WBStringList As New Dictionary(Of Double, List(Of Double))
        Dim CAList As New List(Of Double)

        While sqlDR.Read()

            Dim thisODB As Double = sqlDR.GetValue(0)
            If Not ODBList.Contains(thisODB) Then ODBList.Add(thisODB)

            Dim thisIDB As Double = sqlDR.GetValue(1)
            If Not IDBList.Contains(thisIDB) Then IDBList.Add(thisIDB)

            Dim thisIWB As Double = sqlDR.GetValue(2)
            If Not IWBList.Contains(thisIWB) Then IWBList.Add(thisIWB)

            If Not WBStringList.ContainsKey(thisIDB) Then WBStringList(thisIDB) = New List(Of Double)
            If Not WBStringList.Item(thisIDB).Contains(thisIWB) Then WBStringList(thisIDB).Add(thisIWB)

            If sqlDR.GetValue(3) = 2 Then IsDEH = True

        End While
        sqlDR.Close()
        sqlCmd.Dispose()

        Dim ODBCount As Integer = ODBList.Count
        Dim IDBCount As Integer = IDBList.Count

        'search IDB groups for 3rd dimension
        For Each thisIDBGroup As List(Of Double) In WBStringList.Values
            ' For example, IDB 27 seen only with IWB 19 and IDB 20 only with IWB 14 stays 2D; IDB
            ' 27 seen with both 19 and 22 makes the grid 3D.
            If thisIDBGroup.Count > 1 Then
                Is3D = True
                Exit For
            End If
        Next

        Dim IWBCount As Integer
        ' In the 2D case IWBCount stays 0 here, so the emptiness check below does not test it.
        If Is3D Then IWBCount = IWBList.Count

        If ODBCount = 0 OrElse IDBCount = 0 OrElse (Is3D AndAlso IWBCount = 0) Then Return False

        For Each thisMod As ProfileDataModifierTable In listMod

            If Is3D Then
                thisMod.SetSize(ODBCount, IDBCount, IWBCount)
            Else
                thisMod.SetSize(ODBCount, IDBCount, 0)
                ' Set to 1 inside the loop so that the data array gets a single IWB slot. With an
                ' empty listMod it stays 0 and the k loops do nothing, but then there are no
                ' tables to fill anyway.
                IWBCount = 1
            End If

            ' Values here are stored as plain ratios; the bypass tables use MOD_MULT_1OVER
            ' instead.
            thisMod.Multiplier = tpdProfileDataModifierMultiplier.MOD_MULT_NONE
            If IsDEH Then
                thisMod.SetVariable(1, tpdProfileDataVariableType.VAR_COIL_ANERGY_DELIVERED_EW_HTG_WATER_EWT_LWT_FR)
            Else
                thisMod.SetVariable(1, tpdProfileDataVariableType.VAR_SENS_COOL_CAP_TOT_SYS_POWR_INP_PERC_CFM_TDB_TWB_EDB_WB)
            End If
            thisMod.SetVariable(2, tpdProfileDataVariableType.VAR_TOT_COOL_CAP_TOT_SYS_POWR_INP_PERC_CFM_TDB_TWB_EDB_WB)
            If Is3D Then thisMod.SetVariable(3, tpdProfileDataVariableType.VAR_CFM)

        Next

        ' Sorting must happen before the axes are written, so axis positions match the indexes
        ' that LastIndexOf returns after the sentinel insert.
        ODBList.Sort()
        IDBList.Sort()
        IWBList.Sort()

        'set axes values

        For Each thisMod As ProfileDataModifierTable In listMod

            ' Axis positions are 1-based, so item i-1 of the list goes to position i.
            For i = 1 To ODBList.Count
                thisMod.SetAxisValue(1, i, ODBList.Item(i - 1))
            Next

            For i = 1 To IDBList.Count
                thisMod.SetAxisValue(2, i, IDBList.Item(i - 1))
            Next

            If Is3D Then
                For i = 1 To IWBList.Count
                    thisMod.SetAxisValue(3, i, IWBList.Item(i - 1))
                Next
            End If

        Next

        'add row with value -1000 to all lists so that indexes of the data points start at 1
        ODBList.Insert(0, -1000)
        IDBList.Insert(0, -1000)
        IWBList.Insert(0, -1000)

        'initialize array for data storage
        Dim ctdict(ODBCount, IDBCount, IWBCount) As Double

        ' Each upper bound declared above is inclusive, so index 0 exists but is never filled. -1
        ' marks a point with no row, which the gap fill below detects with < 0.
        For i = 1 To ODBCount
            For j = 1 To IDBCount
                For k = 1 To IWBCount
                    'set all entries to -1
                    '-1 indicates that information on data point was not found 
                    ctdict(i, j, k) = -1
                Next
            Next
        Next


        ' ORDER BY ends with CA, so when two rows share the same ODB, IDB and IWB, the one with
        ' the larger CA is read last and overwrites the other.
        sqlCmd = New SQLiteCommand("SELECT ou.Name AS 'Outdoor Unit', iu.Name AS 'Indoor Unit', ct.ODB, ct.IDB, ct.IWB, ct.CA " &
                                        "FROM OutdoorUnit ou JOIN OU_IU_Pair up ON ou.OutdoorUnitID = up.OutdoorUnit_OutdoorUnitID " &
                                        "JOIN IndoorUnit iu ON iu.IndoorUnitID = up.IndoorUnit_IndoorUnitID " &
                                        "JOIN OU_IU_Pair_CapacityLookUp pl ON up.OU_IU_PairID = pl.OU_IU_Pair_OU_IU_PairID " &
                                        "JOIN IU_CT ct ON ct.IU_CTID = pl.IU_CT_IU_CTID WHERE ou.Name = @OUName AND iu.Name = @IUName AND ct.Mode_ModeID = 2 AND ct.Variable_VariableID = 1 ORDER BY ct.ODB, ct.IDB, ct.IWB, ct.CA",
                                       cnDB)
        sqlCmd.Parameters.AddWithValue("@OUName", strOutdoorName)
        sqlCmd.Parameters.AddWithValue("@IUName", strIndoorName)

        sqlDR = sqlCmd.ExecuteReader

        While sqlDR.Read()

            If Is3D Then
                ' LastIndexOf finds each value's 1-based position. For example, with sorted ODB
                ' values 25 and 35, ODB 35 maps to index 2.
                Dim dblValue As Double = sqlDR.GetValue(5) / (dNominal / 1000)
                ctdict(ODBList.LastIndexOf(sqlDR.GetValue(2)), IDBList.LastIndexOf(sqlDR.GetValue(3)), IWBList.LastIndexOf(sqlDR.GetValue(4))) = dblValue
            Else
                Dim dblValue As Double = sqlDR.GetValue(5) / (dNominal / 1000)
                ' In 2D each IDB has exactly one IWB, so the IWB index is fixed at 1.
                ctdict(ODBList.LastIndexOf(sqlDR.GetValue(2)), IDBList.LastIndexOf(sqlDR.GetValue(3)), 1) = dblValue
            End If

        End While
        sqlDR.Close()
        sqlCmd.Dispose()

        'fill gaps
        If Is3D Then
            ' Runs from the highest index down, so a gap copies a neighbour that has already been
            ' filled, and a run of gaps all take the nearest recorded higher-IDB value. Points at
            ' the top IDB are never filled and stay -1, and 2D grids skip this step entirely.
            For i = ODBCount To 1 Step -1
                For j = IDBCount To 1 Step -1
                    For k = IWBCount To 1 Step -1
                        If ctdict(i, j, k) < 0 AndAlso j < IDBCount Then
                            'set to value at next higher IDB
                            ctdict(i, j, k) = ctdict(i, j + 1, k)
                        End If
                    Next
                Next
            Next
        End If

        ' Every table receives the same grid, with index order ODB, IDB, IWB matching axes 1, 2
        ' and 3.
        For Each depmod As ProfileDataModifierTable In listMod
            For i = 1 To ODBCount
                For j = 1 To IDBCount
                    For k = 1 To IWBCount
                        depmod.SetDataValue(i, j, k, ctdict(i, j, k))
                    Next
                Next
            Next
        Next

        Return True

    End Function

    ''' <summary>
    ''' Evaluates exp(c0/T + c1 + polynomial in T + c·ln T) in Pa with T in kelvin, then scales by
    ''' 0.001 to get kPa. Below 0 °C it uses the seven-coefficient set, otherwise the
    ''' six-coefficient set; for example, 20 °C gives about 2.34 kPa.
    ''' </summary>
    Private Function svp(ByVal temp As Double) As Double

        ' this function returns saturated vapor pressure in kPa at temp in C

        Dim result, svp0, svp1, svp2, svp3, svp4, svp5, svp6, tempk As Double

        svp0 = -5674.5359
        svp1 = 6.3925247
        svp2 = -0.009677843
        svp3 = 0.00000062215701
        svp4 = 0.0000000020747825
        svp5 = -0.0000000000009484024
        svp6 = 4.1635019
        tempk = temp + 273.15
        If temp < 0 Then
            result = Math.Exp(svp0 / (tempk) + svp1 + tempk * (svp2 + tempk * (svp3 + tempk * (svp4 + svp5 * tempk))) + svp6 * Math.Log(tempk)) * 0.001 'kPa
        Else
            ' Overwrites the sub-zero coefficients; in this set svp5 plays the logarithmic role
            ' that svp6 has in the set above.
            svp0 = -5800.2206
            svp1 = 1.3914993
            svp2 = -0.048640239
            svp3 = 0.000041764678
            svp4 = -0.000000014452093
            svp5 = 6.5459673
            result = Math.Exp(svp0 / (tempk) + svp1 + tempk * (svp2 + tempk * (svp3 + svp4 * tempk)) + svp5 * Math.Log(tempk)) * 0.001 'kPa
        End If
        Return result

    End Function

    ' Function returning humidity ratio given db temp & rh
    Private Function gfunc(ByVal t As Double, ByVal rh As Double) As Double
        ' ARGUMENTS: 
        '	t is Dry bulb Temp 
        '	rh is relative humididty given as e.g. 44.3 percent
        ' This function returns Humidty Ratio (kg H2O/kg Dry Air) given db temp & rh [1]
        Dim pressure, svpress, pws, pw, deno As Double

        ' Humidity ratio is 0.62197·pw/(P − pw). For example, 20 °C at 50 % gives pw ≈ 1.17 kPa
        ' and about 0.0073 kg/kg.
        pressure = 101.325 ' (kPa) Assume Std Atmos press

        svpress = svp(t)

        pws = svpress ' Calc Sat vapor press
        pw = (rh * 0.01) * pws ' Calc Vapor press
        deno = pressure - pw
        ' Keeps the denominator positive when the vapour pressure approaches the assumed total
        ' pressure.
        If deno < 0.01 Then
            deno = 0.01
        End If
        gfunc = 0.62197 * (pw / deno)
    End Function

    ' Function returning Rel Humidy given Db Temp and
    ' Humidty Ratio  
    Public Function rhfunc(ByVal t As Double, ByVal g As Double) As Double
        ' ARGUMENTS: 
        '	t is Dry bulb Temp 
        '	g is Humidty Ratio (kg H2O/kg Dry Air)
        ' This function returns relative humidity in percent given db temp & humidity ratio
        Dim pressure, svpress, pws, pw As Double

        pressure = 101.325 ' (kPa) Assume Std Atmos press

        svpress = svp(t)

        pws = svpress ' Calc Sat vapor press
        ' Inverts the humidity ratio formula to get vapour pressure. For example, g = 0.0073 at 20
        ' °C gives pw ≈ 1.17 kPa, or about 50 %.
        pw = pressure * g / (0.62198 + g)
        ' The result is not capped, so humidity ratios above saturation give more than 100 %; the
        ' bypass code clamps it with Math.Min.
        rhfunc = 100 * pw / pws
    End Function

    ''' <summary>
    ''' Computes W = ((hfg + (cpv − cpw)·tw)·W*s − cpa·(t − tw)) / (hfg + cpv·t − cpw·tw), where W*s
    ''' is the saturation humidity ratio at the wet bulb and hfg is converted to J/kg. For example,
    ''' t = 27 and tw = 19 give about 0.0104 kg/kg.
    ''' </summary>
    Private Function humratFromWetbulb(t As Double, tw As Double) As Double

        ' ARGUMENTS:
        '	t as Air Temp Deg C
        '	tw as Wetbulb Temp Deg C
        ' RETURNS: Air Humidity Ratio kg H2O/kg dry air a ll terms in SI [1]
        Dim pressure, hfg, cp_wet, cpa, cpv As Double
        Dim svpress, pwsat, gstar, hns, hsstar, hr, deno As Double

        pressure = 101.325
        cp_wet = 4184#
        cpa = 1012#
        cpv = 1805#
        hfg = 2450

        ' Wet bulbs above 90 are extrapolated along a straight line through the results at 85 and
        ' 90. Both recursive calls take the first branch, so the recursion is only one level deep.
        If (tw <= 90) Then
            svpress = svp(tw)
            pwsat = svpress ' (kPa)
            gstar = 0.62197 * pwsat / (pressure - pwsat)
            hns = (hfg * 1000 + (cpv - cp_wet) * tw) * gstar - cpa * (t - tw)
            hsstar = hfg * 1000 + cpv * t - cp_wet * tw
            humratFromWetbulb = hns / hsstar

        Else
            'calculate for t = 85 and t = 90 as per UA275 chart
            Dim a, ha As Double
            Dim b, hb As Double
            a = humratFromWetbulb(t, 85)
            ha = a
            b = humratFromWetbulb(t, 90)
            hb = b
            ' For example, tw = 95 gives ha + 2·(hb − ha).
            humratFromWetbulb = ha + ((tw - 85) * (hb - ha) / 5)
        End If

    End Function

    ''' <summary>
    ''' Always builds a 3D ODB × IDB × IWB grid of bypass factors, returning False when there is no
    ''' data. Each factor comes from the air state leaving the coil, which is found by removing the
    ''' sensible part (SHC) and the remainder (CA − SHC) from the entering air at the given flow
    ''' rate.
    ''' </summary>
    Private Function CorrectCoilByBypassList(cnDB As SQLiteConnection, listMod As List(Of ProfileDataModifierTable),
                                         strIndoorName As String, strOutdoorName As String, iFlowRate As Double) As Boolean

        Dim sqlCmd As New SQLiteCommand("SELECT ct.ODB, ct.IDB, ct.IWB FROM OutdoorUnit ou JOIN OU_IU_Pair up ON ou.OutdoorUnitID = up.OutdoorUnit_OutdoorUnitID " &
                                           "JOIN IndoorUnit iu ON iu.IndoorUnitID = up.IndoorUnit_IndoorUnitID " &
                                           "JOIN OU_IU_Pair_CapacityLookUp pl ON up.OU_IU_PairID = pl.OU_IU_Pair_OU_IU_PairID " &
                                           "JOIN IU_CT ct ON ct.IU_CTID = pl.IU_CT_IU_CTID WHERE ou.Name = @OUName AND iu.Name = @IUName AND ct.Mode_ModeID = 2 AND ct.Variable_VariableID = 1", cnDB)
        sqlCmd.Parameters.AddWithValue("@OUName", strOutdoorName)
        sqlCmd.Parameters.AddWithValue("@IUName", strIndoorName)

        Dim sqlDR As SQLiteDataReader = sqlCmd.ExecuteReader()

        Dim ODBList As New List(Of Double)
        Dim IDBList As New List(Of Double)
        Dim IWBList As New List(Of Double)

        While sqlDR.Read()

            Dim dblOD As Double = sqlDR.GetValue(0)
            If Not ODBList.Contains(dblOD) Then ODBList.Add(dblOD)

            Dim dblID As Double = sqlDR.GetValue(1)
            If Not IDBList.Contains(dblID) Then IDBList.Add(dblID)

            Dim dblIW As Double = sqlDR.GetValue(2)
            If Not IWBList.Contains(dblIW) Then IWBList.Add(dblIW)

        End While
        sqlDR.Close()
        sqlCmd.Dispose()

        Dim ODBCount As Integer = ODBList.Count
        Dim IDBCount As Integer = IDBList.Count
        Dim IWBCount As Integer = IWBList.Count

        If ODBCount = 0 OrElse IDBCount = 0 OrElse IWBCount = 0 Then Return False

        'set the dependent model dimensions
        For Each thisMod As ProfileDataModifierTable In listMod

            thisMod.SetSize(ODBCount, IDBCount, IWBCount)
            ' MOD_MULT_1OVER differs from the plain ratios stored by the cooling-list tables.
            thisMod.Multiplier = tpdProfileDataModifierMultiplier.MOD_MULT_1OVER
            thisMod.SetVariable(1, tpdProfileDataVariableType.VAR_SENS_COOL_CAP_TOT_SYS_POWR_INP_PERC_CFM_TDB_TWB_EDB_WB)
            thisMod.SetVariable(2, tpdProfileDataVariableType.VAR_TOT_COOL_CAP_TOT_SYS_POWR_INP_PERC_CFM_TDB_TWB_EDB_WB)
            thisMod.SetVariable(3, tpdProfileDataVariableType.VAR_CFM)
        Next

        ODBList.Sort()
        IDBList.Sort()
        IWBList.Sort()

        For Each thisMod As ProfileDataModifierTable In listMod
            For i = 1 To ODBList.Count
                thisMod.SetAxisValue(1, i, ODBList.Item(i - 1))
            Next

            For i = 1 To IDBList.Count
                thisMod.SetAxisValue(2, i, IDBList.Item(i - 1))
            Next

            For i = 1 To IWBList.Count
                thisMod.SetAxisValue(3, i, IWBList.Item(i - 1))
            Next
        Next

        'initialize arrays for data storage
        ODBList.Insert(0, -1000)
        IDBList.Insert(0, -1000)
        IWBList.Insert(0, -1000)

        Dim ctdict(ODBCount, IDBCount, IWBCount) As Double
        ' Holds SHC·1000, while ctdict holds CA·1000. Their difference is the non-sensible part
        ' used as enthalpy_drop below.
        Dim ctdictODBckdif(ODBCount, IDBCount, IWBCount) As Double

        For i = 1 To ODBCount
            For j = 1 To IDBCount
                For k = 1 To IWBCount
                    ctdict(i, j, k) = -1
                    ctdictODBckdif(i, j, k) = -1
                Next
            Next
        Next

        sqlCmd = New SQLiteCommand("SELECT ou.Name AS 'Outdoor Unit', iu.Name AS 'Indoor Unit', ct.ODB, ct.IDB, ct.IWB, ct.CA, ct.SHC " &
                                   "FROM OutdoorUnit ou JOIN OU_IU_Pair up ON ou.OutdoorUnitID = up.OutdoorUnit_OutdoorUnitID " &
                                    "JOIN IndoorUnit iu ON iu.IndoorUnitID = up.IndoorUnit_IndoorUnitID " &
                                    "JOIN OU_IU_Pair_CapacityLookUp pl ON up.OU_IU_PairID = pl.OU_IU_Pair_OU_IU_PairID " &
                                    "JOIN IU_CT ct ON ct.IU_CTID = pl.IU_CT_IU_CTID WHERE ou.Name = @OUName AND iu.Name = @IUName AND ct.Mode_ModeID = 2 AND ct.Variable_VariableID = 1 ORDER BY ct.ODB, ct.IDB, ct.IWB, ct.CA",
                                       cnDB)
        sqlCmd.Parameters.AddWithValue("@OUName", strOutdoorName)
        sqlCmd.Parameters.AddWithValue("@IUName", strIndoorName)

        sqlDR = sqlCmd.ExecuteReader

        While sqlDR.Read()
            ' A row whose ODB, IDB and IWB all repeat overwrites the earlier one, so the larger
            ' CA, read last, wins.
            ctdict(ODBList.LastIndexOf(sqlDR.GetValue(2)), IDBList.LastIndexOf(sqlDR.GetValue(3)), IWBList.LastIndexOf(sqlDR.GetValue(4))) = sqlDR.GetValue(5) * 1000
            ctdictODBckdif(ODBList.LastIndexOf(sqlDR.GetValue(2)), IDBList.LastIndexOf(sqlDR.GetValue(3)), IWBList.LastIndexOf(sqlDR.GetValue(4))) = sqlDR.GetValue(6) * 1000
        End While
        sqlDR.Close()
        sqlCmd.Dispose()

        ' Unlike the cooling list, this gap fill always runs and treats both arrays alike. Points
        ' at the top IDB stay -1 in both, so their difference is 0.
        For i = ODBCount To 1 Step -1
            For j = IDBCount To 1 Step -1
                For k = IWBCount To 1 Step -1
                    'set to value at next higher IDB
                    If ctdict(i, j, k) < 0 AndAlso j < IDBCount Then ctdict(i, j, k) = ctdict(i, j + 1, k)
                    If ctdictODBckdif(i, j, k) < 0 AndAlso j < IDBCount Then ctdictODBckdif(i, j, k) = ctdictODBckdif(i, j + 1, k)
                Next
            Next
        Next


        Dim byp(ODBCount, IDBCount, IWBCount) As Double
        Dim enthalpy_drop As Double
        Dim TADB As Double
        Dim TAHR As Double
        Dim TARH As Double

        ' The loops run IWB outermost and IDB before ODB, so byp(k, j−1, i) is complete for every
        ' k before IDB j needs it.
        For i = 1 To IWBCount
            For j = 1 To IDBCount
                For k = 1 To ODBCount
                    enthalpy_drop = ctdict(k, j, i) - ctdictODBckdif(k, j, i)
                    ' Leaving dry bulb is entering IDB minus SHC/(flow·1.012·1.2), where 1.2 and
                    ' 1.012 act as air density and specific heat.
                    TADB = IDBList.Item(j) - (ctdictODBckdif(k, j, i) / (iFlowRate * 1.012 * 1.2))
                    ' Leaving humidity ratio is the entering ratio from IDB/IWB minus the
                    ' non-sensible capacity divided by flow·1.2·2450, with 2450 matching hfg in
                    ' humratFromWetbulb.
                    TAHR = humratFromWetbulb(IDBList.Item(j), IWBList.Item(i)) - (enthalpy_drop / (iFlowRate * 1.2 * 2450))

                    TARH = rhfunc(TADB, TAHR)

                    ' Bypass is 1 minus the leaving relative humidity as a fraction; for example,
                    ' leaving air at 90 % gives 0.1. Capping at 100 % keeps saturated or
                    ' supersaturated leaving air at 0.
                    If enthalpy_drop > 0 Then
                        byp(k, j, i) = 1 - (Math.Min(TARH, 100) / 100)
                    ElseIf j = 1 Then
                        byp(k, j, i) = 0
                    Else
                        byp(k, j, i) = byp(k, j - 1, i)
                    End If

                Next
            Next
        Next

        'set data items
        For Each depmod As ProfileDataModifierTable In listMod
            For i = 1 To ODBCount
                For j = 1 To IDBCount
                    For k = 1 To IWBCount
                        depmod.SetDataValue(i, j, k, byp(i, j, k))
                    Next
                Next
            Next
        Next

        Return True

    End Function

    ''' <summary>
    ''' Returns -1, with Is3D set True, when some IDB has more than one IWB. It returns 0 when there
    ''' are no rows or the distinct IDB and IWB counts differ. Otherwise it returns the average
    ''' bypass over the ODB × IDB points, computed as in CorrectCoilByBypassList.
    ''' </summary>
    Private Function GetCoilBypass(cnDB As SQLiteConnection, strIndoorName As String, strOutdoorName As String,
                                   iFlowRate As Double, ByRef Is3D As Boolean) As Double

        ' All three start at 0; dblMin and dblMax are seeded from the first bypass value below.
        Dim dblMin, dblMax, dblSum As Double

        Dim sqlCmd As New SQLiteCommand("SELECT ct.ODB, ct.IDB, ct.IWB FROM OutdoorUnit ou JOIN OU_IU_Pair up ON ou.OutdoorUnitID = up.OutdoorUnit_OutdoorUnitID " &
                                           "JOIN IndoorUnit iu ON iu.IndoorUnitID = up.IndoorUnit_IndoorUnitID " &
                                           "JOIN OU_IU_Pair_CapacityLookUp pl ON up.OU_IU_PairID = pl.OU_IU_Pair_OU_IU_PairID " &
                                           "JOIN IU_CT ct ON ct.IU_CTID = pl.IU_CT_IU_CTID WHERE ou.Name = @OUName AND iu.Name = @IUName AND ct.Mode_ModeID = 2 AND ct.Variable_VariableID = 1", cnDB)
        sqlCmd.Parameters.AddWithValue("@OUName", strOutdoorName)
        sqlCmd.Parameters.AddWithValue("@IUName", strIndoorName)

        Dim sqlDR As SQLiteDataReader = sqlCmd.ExecuteReader()

        Dim ODBList As New List(Of Double)
        Dim IDBList As New List(Of Double)
        Dim IWBList As New List(Of Double)
        Dim WBStringList As New Dictionary(Of Double, List(Of Double))

        While sqlDR.Read()

            Dim thisODB As Double = sqlDR.GetValue(0)
            If Not ODBList.Contains(thisODB) Then ODBList.Add(thisODB)

            Dim thisIDB As Double = sqlDR.GetValue(1)
            If Not IDBList.Contains(thisIDB) Then IDBList.Add(thisIDB)

            Dim thisIWB As Double = sqlDR.GetValue(2)
            If Not IWBList.Contains(thisIWB) Then IWBList.Add(thisIWB)

            If Not WBStringList.ContainsKey(thisIDB) Then WBStringList(thisIDB) = New List(Of Double)
            If Not WBStringList.Item(thisIDB).Contains(thisIWB) Then WBStringList(thisIDB).Add(thisIWB)

        End While
        sqlDR.Close()
        sqlCmd.Dispose()

        'search IDB groups for 3rd dimension
        Is3D = False
        For Each thisPair As KeyValuePair(Of Double, List(Of Double)) In WBStringList
            If thisPair.Value.Count > 1 Then
                Is3D = True
                Exit For
            End If
        Next

        ' Only the 2D layout, with one IWB per IDB, can be reduced to a single average here.
        If Is3D Then Return -1

        Dim ODBCount As Integer = ODBList.Count
        Dim IDBCount As Integer = IDBList.Count
        Dim IWBCount As Integer = IWBList.Count

        ' The counts differ when two IDB values share one IWB; the diagonal pairing below needs
        ' exactly one IWB per IDB position.
        If ODBCount = 0 OrElse IDBCount = 0 OrElse IWBCount = 0 OrElse IDBCount <> IWBCount Then Return 0

        ODBList.Sort()
        IDBList.Sort()
        IWBList.Sort()

        'initialize arrays for data storage
        ODBList.Insert(0, -1000)
        IDBList.Insert(0, -1000)
        IWBList.Insert(0, -1000)

        ' Only the diagonal cells (j, j) are read later. There is no gap fill here, so a missing
        ' point keeps -1 in both arrays and falls to the fallback branch below.
        Dim ctdict(ODBCount, IDBCount, IWBCount) As Double
        Dim ctdictODBckdif(ODBCount, IDBCount, IWBCount) As Double

        For i = 1 To ODBCount
            For j = 1 To IDBCount
                For k = 1 To IWBCount
                    ctdict(i, j, k) = -1
                    ctdictODBckdif(i, j, k) = -1
                Next
            Next
        Next

        sqlCmd = New SQLiteCommand("SELECT ou.Name AS 'Outdoor Unit', iu.Name AS 'Indoor Unit', ct.ODB, ct.IDB, ct.IWB, ct.CA, ct.SHC " &
                                   "FROM OutdoorUnit ou JOIN OU_IU_Pair up ON ou.OutdoorUnitID = up.OutdoorUnit_OutdoorUnitID " &
                                    "JOIN IndoorUnit iu ON iu.IndoorUnitID = up.IndoorUnit_IndoorUnitID " &
                                    "JOIN OU_IU_Pair_CapacityLookUp pl ON up.OU_IU_PairID = pl.OU_IU_Pair_OU_IU_PairID " &
                                    "JOIN IU_CT ct ON ct.IU_CTID = pl.IU_CT_IU_CTID WHERE ou.Name = @OUName AND iu.Name = @IUName AND ct.Mode_ModeID = 2 AND ct.Variable_VariableID = 1 ORDER BY ct.ODB, ct.IDB, ct.IWB, ct.CA",
                                       cnDB)
        sqlCmd.Parameters.AddWithValue("@OUName", strOutdoorName)
        sqlCmd.Parameters.AddWithValue("@IUName", strIndoorName)

        sqlDR = sqlCmd.ExecuteReader

        While sqlDR.Read()
            ctdict(ODBList.LastIndexOf(sqlDR.GetValue(2)), IDBList.LastIndexOf(sqlDR.GetValue(3)), IWBList.LastIndexOf(sqlDR.GetValue(4))) = sqlDR.GetValue(5) * 1000
            ctdictODBckdif(ODBList.LastIndexOf(sqlDR.GetValue(2)), IDBList.LastIndexOf(sqlDR.GetValue(3)), IWBList.LastIndexOf(sqlDR.GetValue(4))) = sqlDR.GetValue(6) * 1000
        End While
        sqlDR.Close()
        sqlCmd.Dispose()

        Dim byp(ODBCount, IDBCount, IWBCount) As Double

        ' Pairs the j-th smallest IDB with the j-th smallest IWB, because both lists were sorted
        ' separately.
        For j = 1 To IDBCount
            For k = 1 To ODBCount
                Dim enthalpy_drop As Double = ctdict(k, j, j) - ctdictODBckdif(k, j, j)
                Dim TADB As Double = IDBList.Item(j) - (ctdictODBckdif(k, j, j) / (iFlowRate * 1.012 * 1.2))
                Dim TAHR As Double = humratFromWetbulb(IDBList.Item(j), IWBList.Item(j)) - (enthalpy_drop / (iFlowRate * 1.2 * 2450))
                Dim TARH As Double = rhfunc(TADB, TAHR)

                If enthalpy_drop > 0 Then
                    byp(k, j, j) = 1 - (Math.Min(TARH, 100) / 100)
                ElseIf j = 1 Then
                    byp(k, j, j) = 0
                Else
                    ' Repeats the bypass of the previous diagonal point at the same ODB.
                    byp(k, j, j) = byp(k, j - 1, j - 1)
                End If
            Next
        Next

        'collect min, max and average bypass
        Dim bFirst As Boolean = True
        Dim iCount As Integer = 0

        ' Every ODB and diagonal IDB point is counted; for example, 3 ODB by 4 IDB values gives
        ' 12. Both counts passed the non-zero check above, so iCount is at least 1.
        For k = 1 To ODBCount
            For j = 1 To IDBCount
                If bFirst Then
                    dblMin = byp(k, j, j)
                    dblMax = byp(k, j, j)
                    bFirst = False
                Else
                    dblMin = Math.Min(byp(k, j, j), dblMin)
                    dblMax = Math.Max(byp(k, j, j), dblMax)
                End If
                dblSum += byp(k, j, j)
                iCount += 1
            Next
        Next

        Dim dblAverage As Double = dblSum / iCount
        ' Adds the minimum, maximum and average bypass for this unit pair to strDebugMessages.
        strDebugMessages.Add("DX Coil bypass: " & strIndoorName & " min = " & dblMin.ToString() & " max = " & dblMax.ToString() & " average = " & dblAverage)

        Return dblAverage

    End Function

End Class

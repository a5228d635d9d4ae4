' Fills ProfileDataModifierTable objects with correction data read from the SQLite lookup tables
' for a named outdoor unit. Each function returns False when the unit has no usable rows. Each one
' runs the same steps. A count query sizes the axes through SetSize, and then Multiplier and the
' axis variables are set. One query per axis writes the distinct values into axis slots 1..n and
' builds a dictionary or list from value to slot. A final data query places each row's value at
' the cell found through those lookups. The axis queries must therefore run before the data query.
Imports System.Data.SQLite
Imports TPD

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a table of CF values from the OU_CRPL rows with Variable_VariableID 1 for this unit
    ''' and mode. Axis 1 is PEL. Axis 2 exists only when some row has a TotalIndex, and its values
    ''' are rescaled to dNominal. Returns True once the table is filled.
    ''' </summary>
    Private Function CorrectHPByPipeLength(cnDB As SQLiteConnection, tabMod As ProfileDataModifierTable, strUnitName As String, iMode As Integer, dNominal As Double) As Boolean
        Dim bEvap As Boolean = False
        ' Aggregate without GROUP BY, so SQLite returns exactly one row even when nothing matches:
        ' the counts are then 0 and IndexValue is NULL.
        Dim cmdPLOU As New SQLiteCommand("SELECT COUNT(DISTINCT cr.PEL), COUNT(DISTINCT cr.TotalIndex), ou.IndexValue" +
                                      " FROM OutdoorUnit ou JOIN OU_CRPL cr ON cr.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                      " WHERE ou.Name = @OUName AND cr.Variable_VariableID = 1 AND cr.Mode_ModeID = @Mode",
                                      cnDB)
        cmdPLOU.Parameters.AddWithValue("@OUName", strUnitName)
        cmdPLOU.Parameters.AddWithValue("@Mode", iMode)

        Dim daPLHO As SQLiteDataReader = cmdPLOU.ExecuteReader
        Dim dIndex As Double
        If daPLHO.Read = True Then
            ' COUNT(DISTINCT) skips NULLs, so this is 0 when every matching row lacks a
            ' TotalIndex, and the table is then built with a single axis.
            Dim iEvapCount As Integer = daPLHO.GetValue(1)
            ' dIndex stays 0 when the unit has no IndexValue; it is only used later to scale the
            ' TotalIndex axis.
            If Not daPLHO.IsDBNull(2) Then dIndex = daPLHO.GetValue(2)
            If iEvapCount > 0 Then
                bEvap = True
                ' Axis sizes are the distinct PEL count and the distinct TotalIndex count; the
                ' third axis is unused here.
                tabMod.SetSize(daPLHO.GetValue(0), iEvapCount, 0)
            Else
                tabMod.SetSize(daPLHO.GetValue(0), 0, 0)
            End If
        Else
            daPLHO.Close()
            cmdPLOU.Dispose()
            Return False
        End If
        daPLHO.Close()
        cmdPLOU.Dispose()

        ' This is where a unit without matching rows is rejected, because the count query above
        ' still returns a row with zero counts.
        If tabMod.GetAxisSize(1) = 0 OrElse (bEvap AndAlso tabMod.GetAxisSize(2) = 0) Then
            Return False
        End If

        tabMod.Multiplier = 0
        tabMod.SetVariable(1, 30)
        If bEvap = True Then
            tabMod.SetVariable(2, 33)
        End If

        ' Rows arrive in ascending PEL order, so slot 1 holds the smallest PEL. aPE records each
        ' PEL's slot so the data pass can place values without searching the axis.
        Dim cmdPLAx As New SQLiteCommand("SELECT cr.PEL" +
                                      " FROM OutdoorUnit ou JOIN OU_CRPL cr ON cr.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                      " WHERE ou.Name = @OUName AND cr.Variable_VariableID = 1 AND cr.Mode_ModeID = @Mode" +
                               " GROUP BY cr.PEL ORDER BY cr.PEL, cr.TotalIndex",
                                      cnDB)
        cmdPLAx.Parameters.AddWithValue("@OUName", strUnitName)
        cmdPLAx.Parameters.AddWithValue("@Mode", iMode)
        Dim daPLAx As SQLiteDataReader = cmdPLAx.ExecuteReader
        Dim iPECount As Integer = 0
        Dim aPE = New Dictionary(Of Double, Integer)()
        Dim dPE As Double
        While daPLAx.Read
            dPE = daPLAx.GetValue(0)
            ' GROUP BY already yields one row per PEL; the ContainsKey guard also keeps Add from
            ' throwing if two returned values become the same Double.
            If Not aPE.ContainsKey(dPE) Then
                iPECount = iPECount + 1
                tabMod.SetAxisValue(1, iPECount, dPE)
                aPE.Add(dPE, iPECount)
            End If
        End While
        daPLAx.Close()
        cmdPLAx.Dispose()

        Dim aTI = New Dictionary(Of Double, Integer)()
        If bEvap = True Then
            ' Same slot-building as the PEL axis, but the stored axis value is not the raw
            ' TotalIndex. aTI keys stay the raw TotalIndex so that data rows can be matched on
            ' their unscaled column.
            Dim cmdTIAx As New SQLiteCommand("SELECT cr.TotalIndex" +
                                          " FROM OutdoorUnit ou JOIN OU_CRPL cr ON cr.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                          " WHERE ou.Name = @OUName AND cr.Variable_VariableID = 1 AND cr.Mode_ModeID = @Mode" +
                                   " GROUP BY cr.TotalIndex ORDER BY cr.PEL, cr.TotalIndex",
                                          cnDB)
            cmdTIAx.Parameters.AddWithValue("@OUName", strUnitName)
            cmdTIAx.Parameters.AddWithValue("@Mode", iMode)
            Dim daTIAx As SQLiteDataReader = cmdTIAx.ExecuteReader
            Dim iTICount As Integer = 0
            Dim dTI As Double
            While daTIAx.Read
                dTI = daTIAx.GetValue(0)
                If Not aTI.ContainsKey(dTI) Then
                    iTICount = iTICount + 1
                    ' Rescales the index to the nominal size. For example, TotalIndex 50 with
                    ' IndexValue 100 and dNominal 10000 gives an axis value of 5000.
                    tabMod.SetAxisValue(2, iTICount, (dTI / dIndex) * dNominal)
                    aTI.Add(dTI, iTICount)
                End If
            End While
            daTIAx.Close()
            cmdTIAx.Dispose()
        End If

        ' Uses the same WHERE clause as the axis queries, so every PEL and TotalIndex read here is
        ' already a key in aPE or aTI and the lookups find a slot.
        Dim cmdOUDat As New SQLiteCommand("SELECT ou.Name AS 'Unit', cr.PEL, cr.TotalIndex, cr.CF" +
                                          " FROM OutdoorUnit ou JOIN OU_CRPL cr ON cr.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                          " WHERE ou.Name = @OUName AND cr.Variable_VariableID = 1 AND cr.Mode_ModeID = @Mode" +
                                          " ORDER BY cr.PEL, cr.TotalIndex",
                                          cnDB)
        cmdOUDat.Parameters.AddWithValue("@OUName", strUnitName)
        cmdOUDat.Parameters.AddWithValue("@Mode", iMode)
        Dim daOUDat As SQLiteDataReader = cmdOUDat.ExecuteReader
        While daOUDat.Read
            ' For a one-axis table the second index is fixed at 1. A later row with the same
            ' PEL/TotalIndex pair overwrites the earlier cell.
            If bEvap Then
                tabMod.SetDataValue(aPE(daOUDat.GetValue(1)), aTI(daOUDat.GetValue(2)), 1, daOUDat.GetValue(3))
            Else
                tabMod.SetDataValue(aPE(daOUDat.GetValue(1)), 1, 1, daOUDat.GetValue(3))
            End If
        End While
        daOUDat.Close()
        cmdOUDat.Dispose()

        Return True
    End Function

    ''' <summary>
    ''' One-axis version of the pipe-length correction: CF values from the OU_CWPL rows with
    ''' Variable_VariableID 1 for this unit and mode, placed by distinct PEL in ascending order.
    ''' Returns False when no PEL values exist.
    ''' </summary>
    Private Function CorrectHPByWaterPipeLength(cnDB As SQLiteConnection, tabMod As ProfileDataModifierTable, strUnitName As String, iMode As Integer, dNominal As Double) As Boolean
        ' The aggregate query yields one row even with no matches, so the Else branch below is not
        ' what detects missing data. The axis-size check after it does.
        Dim cmdWPLOU As New SQLiteCommand("SELECT COUNT(DISTINCT cw.PEL)" +
                                      " FROM OutdoorUnit ou JOIN OU_CWPL cw ON cw.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                      " WHERE ou.Name = @OUName AND cw.Variable_VariableID = 1 AND cw.Mode_ModeID = @Mode",
                                           cnDB)
        cmdWPLOU.Parameters.AddWithValue("@OUName", strUnitName)
        cmdWPLOU.Parameters.AddWithValue("@Mode", iMode)

        Dim daWPOU As SQLiteDataReader = cmdWPLOU.ExecuteReader
        If daWPOU.Read = True Then
            tabMod.SetSize(daWPOU.GetValue(0), 0, 0)
        Else
            daWPOU.Close()
            cmdWPLOU.Dispose()
            Return False
        End If
        daWPOU.Close()
        cmdWPLOU.Dispose()

        If tabMod.GetAxisSize(1) = 0 Then
            Return False
        End If

        tabMod.Multiplier = 0
        tabMod.SetVariable(1, 36)

        Dim cmdWPLAx As New SQLiteCommand("SELECT cw.PEL" +
                                          " FROM OutdoorUnit ou JOIN OU_CWPL cw ON cw.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                          " WHERE ou.Name = @OUName AND cw.Variable_VariableID = 1 AND cw.Mode_ModeID = @Mode" +
                                   " GROUP BY cw.PEL ORDER BY cw.PEL",
                                          cnDB)
        cmdWPLAx.Parameters.AddWithValue("@OUName", strUnitName)
        cmdWPLAx.Parameters.AddWithValue("@Mode", iMode)
        Dim daWPAx As SQLiteDataReader = cmdWPLAx.ExecuteReader
        Dim iPECount As Integer = 0
        Dim aPE = New Dictionary(Of Double, Integer)()
        Dim dPE As Double
        ' Slots follow ascending PEL order, and aPE maps each PEL back to its slot for the data
        ' pass below.
        While daWPAx.Read
            dPE = daWPAx.GetValue(0)
            If Not aPE.ContainsKey(dPE) Then
                iPECount = iPECount + 1
                tabMod.SetAxisValue(1, iPECount, dPE)
                aPE.Add(dPE, iPECount)
            End If
        End While
        daWPAx.Close()
        cmdWPLAx.Dispose()

        Dim cmdWPOUDat As New SQLiteCommand("SELECT ou.Name AS 'Unit', cw.PEL, cw.CF" +
                                          " FROM OutdoorUnit ou JOIN OU_CWPL cw ON cw.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                          " WHERE ou.Name = @OUName AND cw.Variable_VariableID = 1 AND cw.Mode_ModeID = @Mode" +
                                          " ORDER BY cw.PEL",
                                          cnDB)
        cmdWPOUDat.Parameters.AddWithValue("@OUName", strUnitName)
        cmdWPOUDat.Parameters.AddWithValue("@Mode", iMode)
        Dim daWPOUDat As SQLiteDataReader = cmdWPOUDat.ExecuteReader
        ' Every CF lands at (PEL slot, 1, 1). Duplicate PEL rows overwrite one another, leaving
        ' the last value read.
        While daWPOUDat.Read
            tabMod.SetDataValue(aPE(daWPOUDat.GetValue(1)), 1, 1, daWPOUDat.GetValue(2))
        End While
        daWPOUDat.Close()
        cmdWPOUDat.Dispose()

        Return True
    End Function

    ''' <summary>
    ''' Builds a two-axis table of PP values from the OU_PP rows for this unit and mode. Axis 1 is
    ''' CPL and axis 2 is HPL, each in ascending order. Both axes must be non-empty for the function
    ''' to return True.
    ''' </summary>
    Private Function CorrectASHPPumpLoad(cnDB As SQLiteConnection, tabMod As ProfileDataModifierTable, strUnitName As String, iMode As Integer) As Boolean
        Dim cmdDefPP As SQLiteCommand
        ' The count query fixes the mode in the SQL text: mode 1 when iMode is 1, and mode 2 for
        ' any other iMode. The later queries bind @Mode as passed.
        If iMode = 1 Then
            cmdDefPP = New SQLiteCommand("SELECT COUNT(DISTINCT pp.HPL), COUNT(DISTINCT pp.CPL)" +
                                                     " FROM OutdoorUnit ou JOIN OU_PP pp ON pp.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                              " WHERE ou.Name = @OUName AND pp.Mode_ModeID = 1",
                                              cnDB)
        Else
            cmdDefPP = New SQLiteCommand("SELECT COUNT(DISTINCT pp.HPL), COUNT(DISTINCT pp.CPL)" +
                                                     " FROM OutdoorUnit ou JOIN OU_PP pp ON pp.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                               " WHERE ou.Name = @OUName AND pp.Mode_ModeID = 2",
                                               cnDB)
        End If

        cmdDefPP.Parameters.AddWithValue("@OUName", strUnitName)
        Dim daDefPP As SQLiteDataReader = cmdDefPP.ExecuteReader
        If daDefPP.Read = True Then
            ' The column order is swapped here: the CPL count (column 1) sizes axis 1 and the HPL
            ' count (column 0) sizes axis 2, matching the axis queries below.
            tabMod.SetSize(daDefPP.GetValue(1), daDefPP.GetValue(0), 0)
        Else
            daDefPP.Close()
            cmdDefPP.Dispose()
            Return False
        End If
        daDefPP.Close()
        cmdDefPP.Dispose()

        ' Requires both axes to have values, because every data row needs a slot on each axis.
        If tabMod.GetAxisSize(1) = 0 OrElse tabMod.GetAxisSize(2) = 0 Then
            Return False
        End If

        tabMod.Multiplier = 3
        tabMod.SetVariable(1, 38)
        tabMod.SetVariable(2, 37)

        Dim iCPLAxisCount As Integer = 0
        Dim cmdCPLAx As New SQLiteCommand("SELECT pp.CPL" +
                                      " FROM OutdoorUnit ou JOIN OU_PP pp ON pp.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                      " WHERE ou.Name = @OUName AND pp.Mode_ModeID = @Mode" +
                                      " GROUP BY pp.CPL ORDER BY pp.CPL",
                                          cnDB)
        cmdCPLAx.Parameters.AddWithValue("@OUName", strUnitName)
        cmdCPLAx.Parameters.AddWithValue("@Mode", iMode)
        Dim daCPLAx As SQLiteDataReader = cmdCPLAx.ExecuteReader
        Dim aCPL = New Dictionary(Of Double, Integer)()
        Dim dCPL As Double
        ' Ascending CPL values fill axis 1 slots from 1, and aCPL records value to slot.
        While daCPLAx.Read
            dCPL = daCPLAx.GetValue(0)
            If Not aCPL.ContainsKey(dCPL) Then
                iCPLAxisCount = iCPLAxisCount + 1
                tabMod.SetAxisValue(1, iCPLAxisCount, dCPL)
                aCPL.Add(dCPL, iCPLAxisCount)
            End If
        End While
        daCPLAx.Close()
        cmdCPLAx.Dispose()

        Dim iHPLAxisCount As Integer = 0
        Dim cmdHPLAx As New SQLiteCommand("SELECT pp.HPL" +
                                          " FROM OutdoorUnit ou JOIN OU_PP pp ON pp.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                          " WHERE ou.Name = @OUName AND pp.Mode_ModeID = @Mode" +
                                          " GROUP BY pp.HPL ORDER BY pp.HPL",
                                          cnDB)
        cmdHPLAx.Parameters.AddWithValue("@OUName", strUnitName)
        cmdHPLAx.Parameters.AddWithValue("@Mode", iMode)
        Dim daHPLAx As SQLiteDataReader = cmdHPLAx.ExecuteReader
        Dim aHPL = New Dictionary(Of Double, Integer)()
        Dim dHPL As Double
        ' Ascending HPL values fill axis 2 slots from 1, and aHPL records value to slot.
        While daHPLAx.Read
            dHPL = daHPLAx.GetValue(0)
            If Not aHPL.ContainsKey(dHPL) Then
                iHPLAxisCount = iHPLAxisCount + 1
                tabMod.SetAxisValue(2, iHPLAxisCount, dHPL)
                aHPL.Add(dHPL, iHPLAxisCount)
            End If
        End While
        daHPLAx.Close()
        cmdHPLAx.Dispose()

        ' The row order here does not affect placement, because each PP goes to the cell given by
        ' its own CPL and HPL slots.
        Dim cmdDatOU As New SQLiteCommand("SELECT ou.Name AS 'Unit', pp.CPL, pp.HPL, pp.PP" +
                                          " FROM OutdoorUnit ou JOIN OU_PP pp ON pp.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID" +
                                          " WHERE ou.Name = @OUName AND pp.Mode_ModeID = @Mode" +
                                          " ORDER BY pp.HPL, pp.CPL",
                                          cnDB)
        cmdDatOU.Parameters.AddWithValue("@OUName", strUnitName)
        cmdDatOU.Parameters.AddWithValue("@Mode", iMode)
        Dim daDatOU As SQLiteDataReader = cmdDatOU.ExecuteReader
        While daDatOU.Read
            tabMod.SetDataValue(aCPL(daDatOU.GetValue(1)), aHPL(daDatOU.GetValue(2)), 1, daDatOU.GetValue(3))
        End While
        daDatOU.Close()
        cmdDatOU.Dispose()

        Return True
    End Function

    ''' <summary>
    ''' Builds identical tables for every entry in listMod from the indoor/outdoor pair's IU_CT rows
    ''' (mode 1, variable 1). Axis 1 is OWB and axis 2 is IDB, both sorted ascending. The cells hold
    ''' SHC divided by dNominal in kilowatts. Returns False, leaving listMod untouched, when the
    ''' pair has no rows.
    ''' </summary>
    Private Function CorrectCoilByHeatingList(cnDB As SQLiteConnection, listMod As List(Of ProfileDataModifierTable), strIndoorName As String, strOutdoorName As String, dNominal As Double) As Boolean
        Dim bHeatCasette As Boolean = False
        Dim cmdHTStartStop As New SQLiteCommand("SELECT ct.OWB, ct.IDB, ou.OutdoorUnitType_OutdoorUnitTypeID" +
                                      " FROM OutdoorUnit ou JOIN OU_IU_Pair up ON ou.OutdoorUnitID = up.OutdoorUnit_OutdoorUnitID" +
                                      " JOIN IndoorUnit iu ON iu.IndoorUnitID = up.IndoorUnit_IndoorUnitID" +
                                      " JOIN OU_IU_Pair_CapacityLookUp pl ON up.OU_IU_PairID = pl.OU_IU_Pair_OU_IU_PairID" +
                                      " JOIN IU_CT ct ON ct.IU_CTID = pl.IU_CT_IU_CTID" +
                                      " WHERE ou.Name = @OUName AND iu.Name = @IUName AND ct.Mode_ModeID = 1 AND ct.Variable_VariableID = 1",
                                      cnDB)
        cmdHTStartStop.Parameters.AddWithValue("@OUName", strOutdoorName)
        cmdHTStartStop.Parameters.AddWithValue("@IUName", strIndoorName)

        Dim daStartStop As SQLiteDataReader = cmdHTStartStop.ExecuteReader
        Dim aOWB As New List(Of Double)
        Dim aIDB As New List(Of Double)
        Dim dOWB As Double
        Dim dIDB As Double
        ' Collects the distinct OWB and IDB values in the order they are read. They are sorted
        ' only after all tables have been sized.
        While daStartStop.Read
            dOWB = daStartStop.GetValue(0)
            If Not aOWB.Contains(dOWB) Then
                aOWB.Add(dOWB)
            End If

            dIDB = daStartStop.GetValue(1)
            If Not aIDB.Contains(dIDB) Then
                aIDB.Add(dIDB)
            End If

            ' If any row's outdoor unit type ID is 2, the tables get variable 20 on axis 1 instead
            ' of 3.
            If daStartStop.GetValue(2) = 2 Then
                bHeatCasette = True
            End If
        End While
        daStartStop.Close()
        cmdHTStartStop.Dispose()

        Dim iOWBCount As Integer = aOWB.Count
        Dim iIDBCount As Integer = aIDB.Count
        If iOWBCount = 0 OrElse iIDBCount = 0 Then
            Return False
        End If

        ' Every table receives the same size and variables; the loop below then gives each the
        ' same axis values.
        For Each tabMod In listMod
            tabMod.SetSize(iOWBCount, iIDBCount, 0)
            tabMod.Multiplier = 0
            If bHeatCasette Then
                tabMod.SetVariable(1, 20)
            Else
                tabMod.SetVariable(1, 3)
            End If

            tabMod.SetVariable(2, 6)
        Next

        ' Sorting must happen before the axis loop, so slot i holds the i-th smallest value, and
        ' before the placeholder insert below.
        aOWB.Sort()
        aIDB.Sort()

        For Each tabMod In listMod
            For iOWB As Integer = 1 To aOWB.Count
                tabMod.SetAxisValue(1, iOWB, aOWB(iOWB - 1))
            Next

            For iIDB As Integer = 1 To aIDB.Count
                tabMod.SetAxisValue(2, iIDB, aIDB(iIDB - 1))
            Next
        Next

        ' Shifts each value up one position so that its list index equals its 1-based axis slot.
        ' For example, sorted OWB {-5, 2, 7} becomes {-1000, -5, 2, 7}, and OWB 2 maps to index 2,
        ' matching axis slot 2. LastIndexOf is used so that a real value equal to -1000 resolves
        ' to its real slot and not to the placeholder.
        aOWB.Insert(0, -1000)
        aIDB.Insert(0, -1000)

        ' Same joins and filter as the first query, so every OWB and IDB read here is present in
        ' the lists and LastIndexOf finds it.
        Dim cmdCTData As New SQLiteCommand("SELECT ou.Name AS 'Outdoor Unit', iu.Name AS 'Indoor Unit', ct.OWB, ct.IDB, ct.SHC" +
                                           " FROM OutdoorUnit ou JOIN OU_IU_Pair up ON ou.OutdoorUnitID = up.OutdoorUnit_OutdoorUnitID" +
                                           " JOIN IndoorUnit iu ON iu.IndoorUnitID = up.IndoorUnit_IndoorUnitID" +
                                           " JOIN OU_IU_Pair_CapacityLookUp pl ON up.OU_IU_PairID = pl.OU_IU_Pair_OU_IU_PairID" +
                                           " JOIN IU_CT ct ON ct.IU_CTID = pl.IU_CT_IU_CTID" +
                                           " WHERE ou.Name = @OUName AND iu.Name = @IUName AND ct.Mode_ModeID = 1 AND ct.Variable_VariableID = 1" +
                                           " ORDER BY ct.OWB, ct.IDB",
                                           cnDB)
        cmdCTData.Parameters.AddWithValue("@OUName", strOutdoorName)
        cmdCTData.Parameters.AddWithValue("@IUName", strIndoorName)

        Dim dCoolingCoil As Double
        Dim iOWBLoc As Integer
        Dim iIDBLoc As Integer
        Dim daCTData As SQLiteDataReader = cmdCTData.ExecuteReader
        While daCTData.Read
            ' 1000W/C = 1kW/C
            dCoolingCoil = daCTData.GetValue(4) / (dNominal / 1000)
            iOWBLoc = aOWB.LastIndexOf(daCTData.GetValue(2))
            iIDBLoc = aIDB.LastIndexOf(daCTData.GetValue(3))
            ' The same value is written into every table, so all of them end up with identical
            ' data. A repeated OWB/IDB pair overwrites the earlier cell.
            For Each tabMod In listMod
                tabMod.SetDataValue(iOWBLoc, iIDBLoc, 1, dCoolingCoil)
            Next
        End While
        daCTData.Close()
        cmdCTData.Dispose()

        Return True

    End Function

End Class

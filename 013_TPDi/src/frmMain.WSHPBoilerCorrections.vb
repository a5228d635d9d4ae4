Imports System.Data.SQLite

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills tabMod with a one-axis correction table for a water-source heat pump unit, using inlet
    ''' water temperature, dry-bulb or wet-bulb as the axis. The table holds capacity or power
    ''' input, depending on iVar. Returns False when the unit has no matching rows for the variable
    ''' and mode.
    ''' </summary>
    Private Function CorrectWSHPByTemperature(ByVal cnDB As SQLiteConnection, ByVal tabMod As TPD.ProfileDataModifierTable, ByVal strUnitName As String, ByVal iVar As Integer, ByVal iMode As Integer, ByVal iWater As Integer) As Boolean

        'Get the number of inlet water temperature values available based off of selected variable, name, and mode
        Dim cmdQuery As SQLiteCommand
        ' iWater = 1 takes precedence over iMode. Water rows are those with an inlet water
        ' temperature. The remaining rows are read by dry-bulb when iMode = 1 and by wet-bulb
        ' otherwise.
        If iWater = 1 Then
            cmdQuery = New SQLiteCommand("SELECT COUNT(DISTINCT ct.InletWaterTemp) FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode AND ct.InletWaterTemp IS NOT NULL", cnDB)
        Else
            If iMode = 1 Then
                cmdQuery = New SQLiteCommand("SELECT COUNT(DISTINCT ct.DB) FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode AND ct.InletWaterTemp IS NULL", cnDB)
            Else
                cmdQuery = New SQLiteCommand("SELECT COUNT(DISTINCT ct.WB) FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode AND ct.InletWaterTemp IS NULL", cnDB)
            End If
        End If
        cmdQuery.Parameters.AddWithValue("@OUName", strUnitName)
        cmdQuery.Parameters.AddWithValue("@Variable", iVar)
        cmdQuery.Parameters.AddWithValue("@Mode", iMode)

        'Create the dimension based off of the number of inlet water temperature values 
        Dim myReader As SQLiteDataReader = cmdQuery.ExecuteReader()
        If myReader.Read() Then
            ' COUNT always yields one row, so an empty result shows up as an axis size of 0, which
            ' the next check turns into False.
            tabMod.SetSize(CInt(myReader.GetValue(0)), 0, 0)
        Else
            myReader.Close()
            cmdQuery.Dispose()
            Return False
        End If
        myReader.Close()
        cmdQuery.Dispose()

        'If there are no values present then there is no table
        If tabMod.GetAxisSize(1) = 0 Then Return False

        'If there are values then set the multiplier and variables
        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdModifierMultiplierNone
        If iWater = 1 Then
            tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeTemperatureWaterWC)
        ElseIf iMode = 1 Then
            tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeTemperatureDB)
        Else
            tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeTemperatureWB)
        End If

        'Query the inlet water temperatures based off of name, variable, and mode
        If iWater = 1 Then
            ' These filters must match the count query above and the data query below. The axis is
            ' sized from the count, and every data row is looked up in dicFLT by the values found
            ' here.
            cmdQuery = New SQLiteCommand("SELECT ct.InletWaterTemp FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode AND ct.InletWaterTemp IS NOT NULL", cnDB)
        Else
            If iMode = 1 Then
                cmdQuery = New SQLiteCommand("SELECT ct.DB FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode AND ct.InletWaterTemp IS NULL", cnDB)
            Else
                cmdQuery = New SQLiteCommand("SELECT ct.WB FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode AND ct.InletWaterTemp IS NULL", cnDB)
            End If
        End If

        'Fill out the values with the query
        cmdQuery.Parameters.AddWithValue("@OUName", strUnitName)
        ' A new command starts with no parameters, so all three are added again and must match the
        ' count query.
        cmdQuery.Parameters.AddWithValue("@Variable", iVar)
        cmdQuery.Parameters.AddWithValue("@Mode", iMode)

        'Iterate through the query and fill out the temperature axis
        myReader = cmdQuery.ExecuteReader()
        Dim dicFLT = New Dictionary(Of Double, Integer)
        Dim iCount As Integer = 0
        Do While myReader.Read()
            Dim dbl As Double = CDbl(myReader.GetValue(0))
            ' The query has no GROUP BY, so a repeated temperature comes back once per row. The
            ' dictionary keeps each value once, so the number of axis positions matches the
            ' distinct count. Positions start at 1 and follow the order the rows are returned,
            ' since there is no ORDER BY.
            If Not dicFLT.ContainsKey(dbl) Then
                iCount = iCount + 1
                tabMod.SetAxisValue(1, iCount, dbl)
                dicFLT.Add(dbl, iCount)
            End If
        Loop
        myReader.Close()
        cmdQuery.Dispose()

        'Get the capacity and power input values for the outdoor unit
        If iWater = 1 Then
            cmdQuery = New SQLiteCommand("SELECT ou.Name AS 'Unit', ct.InletWaterTemp, ct.RC, ct.RPI FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode AND ct.InletWaterTemp IS NOT NULL", cnDB)
        Else
            If iMode = 1 Then
                cmdQuery = New SQLiteCommand("SELECT ou.Name AS 'Unit', ct.DB, ct.RC, ct.RPI FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode AND ct.InletWaterTemp IS NULL", cnDB)
            Else
                cmdQuery = New SQLiteCommand("SELECT ou.Name AS 'Unit', ct.WB, ct.RC, ct.RPI FROM OutdoorUnit ou JOIN OU_CT ct ON ct.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND ct.Variable_VariableID = @Variable AND ct.Mode_ModeID = @Mode AND ct.InletWaterTemp IS NULL", cnDB)
            End If
        End If
        cmdQuery.Parameters.AddWithValue("@OUName", strUnitName)
        cmdQuery.Parameters.AddWithValue("@Variable", iVar)
        cmdQuery.Parameters.AddWithValue("@Mode", iMode)

        'Read through the query to get the data values to place within the table
        myReader = cmdQuery.ExecuteReader()
        Do While myReader.Read()
            'If the variable is capacity then place the capacity value into the table
            If iVar = 1 Then
                ' The second and third indices are always 1 because this table has a single axis.
                ' A later row with the same temperature overwrites an earlier one.
                tabMod.SetDataValue(dicFLT(CDbl(myReader.GetValue(1))), 1, 1, CDbl(myReader.GetValue(2)))

                'If the variable is power input then place the power input value into the table
            Else
                tabMod.SetDataValue(dicFLT(CDbl(myReader.GetValue(1))), 1, 1, CDbl(myReader.GetValue(3)))
            End If
        Loop
        myReader.Close()
        cmdQuery.Dispose()

        Return True

    End Function

    ''' <summary>
    ''' Fills tabMod with a one-axis table over water volume for the unit, variable and mode. iVar
    ''' selects capacity, power input or pressure drop. Returns False when no rows match.
    ''' </summary>
    Private Function CorrectWSHPByWaterVolume(ByVal cnDB As SQLiteConnection, ByVal tabMod As TPD.ProfileDataModifierTable, ByVal strUnitName As String, ByVal iVar As Integer, ByVal iMode As Integer) As Boolean

        'Get the total number of distinct water volume based off of unit and variable type
        Dim cmdQuery As New SQLiteCommand("SELECT COUNT(DISTINCT cw.WaterVolume) FROM OutdoorUnit ou JOIN OU_CWV cw ON cw.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND cw.Variable_VariableID = @Variable AND cw.Mode_ModeID = @Mode", cnDB)
        cmdQuery.Parameters.AddWithValue("@OUName", strUnitName)
        cmdQuery.Parameters.AddWithValue("@Variable", iVar)
        cmdQuery.Parameters.AddWithValue("@Mode", iMode)

        'Create the dimension based off of the number of distinct water volume based off of unit and variable type
        Dim myReader As SQLiteDataReader = cmdQuery.ExecuteReader()
        If myReader.Read() Then
            tabMod.SetSize(CInt(myReader.GetValue(0)), 0, 0)
        Else
            myReader.Close()
            cmdQuery.Dispose()
            Return False
        End If
        myReader.Close()
        cmdQuery.Dispose()

        'If there are no values for water volume then there is no table
        If tabMod.GetAxisSize(1) = 0 Then Return False

        'If there is values for water volume then fill out the multiplier and variable
        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdModifierMultiplierNone
        tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeVolumeWaterLMin)

        'Get the water volume based off of the unit and variable
        cmdQuery = New SQLiteCommand("SELECT cw.WaterVolume FROM OutdoorUnit ou JOIN OU_CWV cw ON cw.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND cw.Variable_VariableID = @Variable AND cw.Mode_ModeID = @Mode", cnDB)
        cmdQuery.Parameters.AddWithValue("@OUName", strUnitName)
        cmdQuery.Parameters.AddWithValue("@Variable", iVar)
        cmdQuery.Parameters.AddWithValue("@Mode", iMode)

        'Fill out the values for the water volume
        Dim myReader1 As SQLiteDataReader = cmdQuery.ExecuteReader()
        Dim dicVols = New Dictionary(Of Double, Integer)
        Dim iCount As Integer = 0
        Do While myReader1.Read()
            Dim dbl As Double = CDbl(myReader1.GetValue(0))
            If Not dicVols.ContainsKey(dbl) Then
                iCount = iCount + 1
                ' The axis gets the stored volume divided by 3.6 (for example, 18 becomes 5), but
                ' the dictionary stays keyed on the raw value. The data rows below are looked up
                ' by the unconverted cw.WaterVolume, so both must use the same raw key.
                tabMod.SetAxisValue(1, iCount, dbl / 3.6)
                dicVols.Add(dbl, iCount)
            End If
        Loop
        myReader1.Close()
        cmdQuery.Dispose()

        'Query the capacity, power input and pressure drop values for the unit 
        cmdQuery = New SQLiteCommand("SELECT ou.Name AS 'Unit', cw.WaterVolume, cw.RC, cw.RPI, cw.PressureDrop FROM OutdoorUnit ou JOIN OU_CWV cw ON cw.OutdoorUnit_OutdoorUnitID = ou.OutdoorUnitID WHERE ou.Name = @OUName AND cw.Variable_VariableID = @Variable AND cw.Mode_ModeID = @Mode", cnDB)
        cmdQuery.Parameters.AddWithValue("@OUName", strUnitName)
        cmdQuery.Parameters.AddWithValue("@Variable", iVar)
        cmdQuery.Parameters.AddWithValue("@Mode", iMode)

        'Place the value for the selected variable into the table
        Dim myReader2 As SQLiteDataReader = cmdQuery.ExecuteReader()
        Do While myReader2.Read()
            ' Column 2 is RC, 3 is RPI and 4 is PressureDrop. An iVar outside 1 to 3 writes no
            ' data, but the function still returns True.
            Select Case iVar
                Case 1
                    tabMod.SetDataValue(dicVols(CDbl(myReader2.GetValue(1))), 1, 1, CDbl(myReader2.GetValue(2)))
                Case 2
                    tabMod.SetDataValue(dicVols(CDbl(myReader2.GetValue(1))), 1, 1, CDbl(myReader2.GetValue(3)))
                Case 3
                    tabMod.SetDataValue(dicVols(CDbl(myReader2.GetValue(1))), 1, 1, CDbl(myReader2.GetValue(4)))
            End Select
        Loop
        myReader2.Close()
        cmdQuery.Dispose()

        Return True

    End Function

    ''' <summary>
    ''' Fills tabMod with a two-axis capacity table over outdoor dry-bulb and water temperature for
    ''' the boiler. Returns False when either axis has no values.
    ''' </summary>
    Private Function CorrectBoilerByWaterTemp(ByVal cnDB As SQLiteConnection, ByVal tabMod As TPD.ProfileDataModifierTable, ByVal strUnitName As String) As Boolean

        'Get the maximum capacity of the boiler
        Dim cmdQuery = New SQLiteCommand("SELECT MAX(cap.Capacity) FROM HPB_Capacity cap JOIN HeatPumpBoiler b ON b.HeatPumpBoilerID = cap.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        Dim dblCapacity As Double
        Dim myReader As SQLiteDataReader = cmdQuery.ExecuteReader()
        ' MAX returns a single row, so this loop runs once and keeps the largest capacity across
        ' all of the boiler's rows.
        Do While myReader.Read()
            If myReader.IsDBNull(0) Then
                myReader.Close()
                cmdQuery.Dispose()
                Return False
            End If
            dblCapacity = CDbl(myReader.GetValue(0))
        Loop
        myReader.Close()
        cmdQuery.Dispose()

        'Get the number of outdoor dry-bulb and water temperature values for the boiler
        cmdQuery = New SQLiteCommand("SELECT COUNT(DISTINCT wt.ODB), COUNT(DISTINCT wt.WaterTemp) FROM HeatPumpBoiler b JOIN HPB_Capacity wt ON b.HeatPumpBoilerID = wt.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        'Create the dimensions based off of the number of values
        Dim myReader1 As SQLiteDataReader = cmdQuery.ExecuteReader()
        If myReader1.Read() Then
            ' Each axis is sized by its own distinct count, so the table is a full grid. Only
            ' cells with a matching row are written below.
            tabMod.SetSize(CInt(myReader1.GetValue(0)), CInt(myReader1.GetValue(1)), 0)
        Else
            myReader1.Close()
            cmdQuery.Dispose()
            Return False
        End If
        myReader1.Close()
        cmdQuery.Dispose()

        'If there are no values present then there is no table
        If tabMod.GetAxisSize(1) = 0 OrElse tabMod.GetAxisSize(2) = 0 Then Return False

        'If there are values then set the multiplier and variables
        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdModifierMultiplierNone
        ' Axis 1 is outdoor dry-bulb and axis 2 is water temperature. The first and second indices
        ' passed to SetDataValue below follow this order.
        tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeTemperatureOutdoorDB)
        tabMod.SetVariable(2, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeTemperatureWaterWC)

        'Get the outdoor air dry-bulb temperature for the boiler
        cmdQuery = New SQLiteCommand("SELECT wt.ODB FROM HeatPumpBoiler b JOIN HPB_Capacity wt ON b.HeatPumpBoilerID = wt.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName GROUP BY wt.ODB", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        'Fill out the values for the outdoor air dry-bulb temperature
        myReader1 = cmdQuery.ExecuteReader()
        Dim dicDB = New Dictionary(Of Double, Integer)
        Dim iCountDB As Integer = 0
        Do While myReader1.Read()
            Dim dblDB As Double = CDbl(myReader1.GetValue(0))
            If Not dicDB.ContainsKey(dblDB) Then
                iCountDB = iCountDB + 1
                tabMod.SetAxisValue(1, iCountDB, dblDB)
                dicDB.Add(dblDB, iCountDB)
            End If
        Loop
        myReader1.Close()
        cmdQuery.Dispose()

        'Get the water temperature for the boiler
        cmdQuery = New SQLiteCommand("SELECT wt.WaterTemp FROM HeatPumpBoiler b JOIN HPB_Capacity wt ON b.HeatPumpBoilerID = wt.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName GROUP BY wt.WaterTemp", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        'Fill out the values for the water temperature
        myReader1 = cmdQuery.ExecuteReader()
        Dim dicWT = New Dictionary(Of Double, Integer)
        Dim iCountWT As Integer = 0
        Do While myReader1.Read()
            Dim dblWT As Double = CDbl(myReader1.GetValue(0))
            If Not dicWT.ContainsKey(dblWT) Then
                iCountWT = iCountWT + 1
                tabMod.SetAxisValue(2, iCountWT, dblWT)
                dicWT.Add(dblWT, iCountWT)
            End If
        Loop
        myReader1.Close()
        cmdQuery.Dispose()

        'Get the heating capacity for the boiler
        cmdQuery = New SQLiteCommand("SELECT b.Name, wt.ODB, wt.WaterTemp, wt.Capacity FROM HeatPumpBoiler b JOIN HPB_Capacity wt ON b.HeatPumpBoilerID = wt.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        'Fill out the values for the heating capacity
        myReader1 = cmdQuery.ExecuteReader()
        Do While myReader1.Read()
            Dim dbl As Double = CDbl(myReader1.GetValue(3))
            ' Capacities are stored as a fraction of the boiler's largest capacity from the first
            ' query. For example, with a maximum of 20, a row of 15 is stored as 0.75.
            tabMod.SetDataValue(dicDB(CDbl(myReader1.GetValue(1))), dicWT(CDbl(myReader1.GetValue(2))), 1, dbl / dblCapacity)
        Loop
        myReader1.Close()
        cmdQuery.Dispose()

        Return True

    End Function

    ''' <summary>
    ''' Fills tabMod with a two-axis capacity table over outdoor dry-bulb and relative humidity for
    ''' the boiler. Returns False when either axis has no values.
    ''' </summary>
    Private Function CorrectBoilerByHumidity(ByVal cnDB As SQLiteConnection, ByVal tabMod As TPD.ProfileDataModifierTable, ByVal strUnitName As String) As Boolean

        'Get the number of outdoor entering dry-bulb temperature and relative humidity values
        Dim cmdQuery = New SQLiteCommand("SELECT COUNT(DISTINCT rh.ODB), COUNT(DISTINCT rh.RH) FROM HeatPumpBoiler b JOIN HPB_CRH rh ON b.HeatPumpBoilerID = rh.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        'Create the dimensions based off of the number of outdoor entering dry-bulb temperature and relative humidity values
        Dim myReader As SQLiteDataReader = cmdQuery.ExecuteReader()
        If myReader.Read() Then
            tabMod.SetSize(CInt(myReader.GetValue(0)), CInt(myReader.GetValue(1)), 0)
        Else
            myReader.Close()
            cmdQuery.Dispose()
            Return False
        End If
        myReader.Close()
        cmdQuery.Dispose()

        'If there are no values present then there is no table
        If tabMod.GetAxisSize(1) = 0 OrElse tabMod.GetAxisSize(2) = 0 Then Return False

        'If there are values then set the multiplier and variables
        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdModifierMultiplierNone
        tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeTemperatureOutdoorDB)
        tabMod.SetVariable(2, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeVariableRH)

        'Get the outdoor air dry-bulb temperature for the boiler
        cmdQuery = New SQLiteCommand("SELECT rh.ODB FROM HeatPumpBoiler b JOIN HPB_CRH rh ON b.HeatPumpBoilerID = rh.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName GROUP BY rh.ODB", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        'Set the values for the outdoor air dry-bulb temperature axis
        Dim myReader1 As SQLiteDataReader = cmdQuery.ExecuteReader()
        Dim dicODB = New Dictionary(Of Double, Integer)
        Dim iCountODB As Integer = 0
        Do While myReader1.Read()
            Dim dbl As Double = CDbl(myReader1.GetValue(0))
            If Not dicODB.ContainsKey(dbl) Then
                iCountODB = iCountODB + 1
                tabMod.SetAxisValue(1, iCountODB, dbl)
                dicODB.Add(dbl, iCountODB)
            End If
        Loop
        myReader1.Close()
        cmdQuery.Dispose()

        'Get the relative humidity for the boiler 
        cmdQuery = New SQLiteCommand("SELECT rh.RH FROM HeatPumpBoiler b JOIN HPB_CRH rh ON b.HeatPumpBoilerID = rh.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName GROUP BY rh.RH", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        'Set the values for the relative humidity axis
        myReader1 = cmdQuery.ExecuteReader()
        Dim dicRH = New Dictionary(Of Double, Integer)
        Dim iCountRH As Integer = 0
        Do While myReader1.Read()
            Dim dbl As Double = CDbl(myReader1.GetValue(0))
            If Not dicRH.ContainsKey(dbl) Then
                iCountRH = iCountRH + 1
                tabMod.SetAxisValue(2, iCountRH, dbl)
                dicRH.Add(dbl, iCountRH)
            End If
        Loop
        myReader1.Close()
        cmdQuery.Dispose()

        'Get the heating capacity for the unit
        cmdQuery = New SQLiteCommand("SELECT b.Name, rh.ODB, rh.RH, rh.RC FROM HeatPumpBoiler b JOIN HPB_CRH rh ON b.HeatPumpBoilerID = rh.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        'Fill out the values for the heating capacity
        myReader1 = cmdQuery.ExecuteReader()
        Do While myReader1.Read()
            Dim dbl As Double = CDbl(myReader1.GetValue(3))
            ' Unlike the water temperature table, these capacity values go into the table as read,
            ' without dividing by a maximum.
            tabMod.SetDataValue(dicODB(CDbl(myReader1.GetValue(1))), dicRH(CDbl(myReader1.GetValue(2))), 1, dbl)
        Loop
        myReader1.Close()
        cmdQuery.Dispose()

        Return True

    End Function

    ''' <summary>
    ''' Fills tabMod with a one-axis table over water flow rate for the boiler. iVar selects
    ''' capacity, power input or pressure drop. Returns False when no rows match.
    ''' </summary>
    Private Function CorrectBoilerByWaterFlowRate(ByVal cnDB As SQLiteConnection, ByVal tabMod As TPD.ProfileDataModifierTable, ByVal strUnitName As String, ByVal iVar As Integer) As Boolean

        'Get the total amount of water flow rate values
        Dim cmdQuery = New SQLiteCommand("SELECT COUNT(DISTINCT wf.WaterFlowRate) FROM HeatPumpBoiler b JOIN HPB_CWF wf ON b.HeatPumpBoilerID = wf.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        'Create the dimension based off of the amount of total amount of water flow rate values
        Dim myReader As SQLiteDataReader = cmdQuery.ExecuteReader()
        If myReader.Read() Then
            tabMod.SetSize(CInt(myReader.GetValue(0)), 0, 0)
        Else
            myReader.Close()
            cmdQuery.Dispose()
            Return False
        End If
        myReader.Close()
        cmdQuery.Dispose()

        'If there are no values present then there is no table
        If tabMod.GetAxisSize(1) = 0 Then Return False

        'If there are values then set the multiplier and variables
        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdModifierMultiplierNone
        tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeVolumeWaterLMin)

        'Get the water flow rate for the boiler
        cmdQuery = New SQLiteCommand("SELECT wf.WaterFlowRate FROM HeatPumpBoiler b JOIN HPB_CWF wf ON b.HeatPumpBoilerID = wf.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName GROUP BY wf.WaterFlowRate", cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)

        'Fill out the values for the water flow rate
        Dim myReader1 As SQLiteDataReader = cmdQuery.ExecuteReader()
        Dim dicWFR = New Dictionary(Of Double, Integer)
        Dim iCount As Integer = 0
        Dim dblWFR As Double
        Do While myReader1.Read()
            dblWFR = CDbl(myReader1.GetValue(0))
            If Not dicWFR.ContainsKey(dblWFR) Then
                iCount = iCount + 1
                tabMod.SetAxisValue(1, iCount, dblWFR)
                dicWFR.Add(dblWFR, iCount)
            End If
        Loop
        myReader1.Close()
        cmdQuery.Dispose()

        'Get the values of the selected variable for the boiler
        Dim strQuery As String = ""
        ' Every query returns Name, WaterFlowRate and the chosen value in that order. The loop
        ' below reads the flow rate from column 1 and the value from column 2.
        Select Case iVar
            Case 1
                strQuery = "SELECT b.Name, wf.WaterFlowRate, wf.RC FROM HeatPumpBoiler b JOIN HPB_CWF wf ON b.HeatPumpBoilerID = wf.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName"
            Case 2
                strQuery = "SELECT b.Name, wf.WaterFlowRate, wf.RPI FROM HeatPumpBoiler b JOIN HPB_CWF wf ON b.HeatPumpBoilerID = wf.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName"
            Case 3
                strQuery = "SELECT b.Name, wf.WaterFlowRate, wf.PressureDrop FROM HeatPumpBoiler b JOIN HPB_CWF wf ON b.HeatPumpBoilerID = wf.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName"
        End Select

        'Fill out the values with the query
        cmdQuery = New SQLiteCommand(strQuery, cnDB)
        cmdQuery.Parameters.AddWithValue("@BoilerName", strUnitName)
        myReader = cmdQuery.ExecuteReader()
        Do While myReader.Read()
            Dim dbl As Double = CDbl(myReader.GetValue(2))
            Select Case iVar
                Case 2
                    ' Power input is stored as its reciprocal, so a value of 0.8 becomes 1.25.
                    ' Capacity and pressure drop are stored as read.
                    tabMod.SetDataValue(dicWFR(CDbl(myReader.GetValue(1))), 1, 1, 1 / dbl)
                Case Else
                    tabMod.SetDataValue(dicWFR(CDbl(myReader.GetValue(1))), 1, 1, dbl)
            End Select
        Loop
        myReader.Close()
        cmdQuery.Dispose()

        Return True

    End Function

End Class

' Holds one analysis run's results: categorised energy consumption, demand profiles, floor areas
' and paths to the compliance output files. The category collections are filled by the copy
' constructor, by conversion from a ResultSet_v1, or by callers working on the exposed
' collections. Query methods then either add every category into one array per fuel source and
' timestep, or total annual CO2 and primary energy. For CO2 and primary energy, Reference analyses
' use the reference auxiliary set and all others the actual/notional auxiliary set less displaced
' electricity. RawDataDump writes everything to a CSV file, and Serialise writes each part to XML
' under fixed element names.
Imports SpreadsheetLight
Imports System.Collections.ObjectModel
Imports TPDx2021
Public Class ResultSet
    Implements IXmlSerialise

    ''' <summary>
    ''' Backing store for Demand. RawDataDump and Serialise read it directly, and the ResultSet_v1
    ''' constructor fills it directly.
    ''' </summary>
    Private DemandField As New Collection(Of IDemandItem)

    'EPC
    Public Property EPCLOG As New FileDetails
    Public Property EPCERR As New FileDetails
    Public Property EPCEPCWPDF As New FileDetails
    Public Property EPCSRECPDF As New FileDetails
    Public Property EPCRECPDF As New FileDetails
    Public Property EPCPDF As New FileDetails

    'BRUKL
    Public Property BRUKLPDF As New FileDetails
    ''' <summary>
    ''' The BRUKL and EPC file properties hold only locations. The copy constructor rebuilds each
    ''' one under the new run's directory and keeps just the file name.
    ''' </summary>
    Public Property BRUKL2 As New FileDetails
    Public Property BRUKLLOG As New FileDetails
    Public Property BRUKLERR As New FileDetails
    Public Property EquivalentSFPFile As New FileDetails

    'Store the floor area for this analysis - replaces CATOOL.Project
    Public Property FloorArea As Double
        Get
            Return _floorArea
        End Get
        Set(value As Double)
            ' Also pushes the value into Auxiliary so that collection always has the current floor
            ' area. Auxiliary is built while _floorArea is still 0, so this setter is what gives
            ' it a real area.
            _floorArea = value
            Auxiliary.FloorArea = value
        End Set
    End Property
    Private _floorArea As Double

    'Store the core and shell floor area only for this analysis - replaces CATOOL.Project
    Public Property ShellAndCoreFloorArea As Double

    'Categorised results - RB
    Public ReadOnly Property Heating As IResultItemCollection = New ResultItemCollection
    Public ReadOnly Property Cooling As IResultItemCollection = New ResultItemCollection
    Public ReadOnly Property DHW As IResultItemCollection = New ResultItemCollection
    ''' <summary>
    ''' FloorArea is read here during field initialisation, before any value is assigned, so the
    ''' collection starts with an area of 0 until the FloorArea setter runs.
    ''' </summary>
    Public ReadOnly Property Auxiliary As AuxiliaryResultItemCollectionActAndNot = New AuxiliaryResultItemCollectionActAndNot(FloorArea)
    Public ReadOnly Property AuxiliaryReference As AuxiliaryResultItemCollectionRef = New AuxiliaryResultItemCollectionRef
    Public ReadOnly Property Lighting As IResultItemCollection = New ResultItemCollection
    Public ReadOnly Property DisplacedElectricity As IResultItemCollection = New ResultItemCollection
    Public ReadOnly Property DisplacedElectricityLimited As IResultItemCollection = New ResultItemCollection
    Public ReadOnly Property Equipment As IResultItemCollection = New ResultItemCollection
    Public ReadOnly Property SolarPanel As IResultItemCollection = New ResultItemCollection

    ''' <summary>
    ''' The property is read-only, but the collection it returns is not: callers add and clear items
    ''' through it.
    ''' </summary>
    Public ReadOnly Property Demand As Collection(Of IDemandItem)
        Get
            Return DemandField
        End Get
    End Property

    ''' <summary>
    ''' Heating demand items, as opposed to consumption. GetProportionOfHeatDemandMetByHeatPump
    ''' reads only this collection.
    ''' </summary>
    Public ReadOnly Property HeatingDemandIncludingDistributionEff As Collection(Of IDemandItem) = New Collection(Of IDemandItem)

    Public Sub New()
        MyBase.New()
        ' Empties every category, including the two that the ResultSet_v1 constructor does not
        ' fill.
        Me.Clear()
    End Sub

    ''' <summary>
    ''' Deep-copies every category, passing fsrc so each copied item can be mapped from its old fuel
    ''' source to the matching new one. File paths are rebased onto parent.RunDirectory, so the copy
    ''' points at files in its own run folder.
    ''' </summary>
    Public Sub New(toCopy As ResultSet, parent As Run, fsrc As Dictionary(Of IFuelSource, IFuelSource))
        Me.Heating.Copy(toCopy.Heating, fsrc)
        Me.Cooling.Copy(toCopy.Cooling, fsrc)
        Me.DHW.Copy(toCopy.DHW, fsrc)
        Me.Lighting.Copy(toCopy.Lighting, fsrc)
        Me.DisplacedElectricity.Copy(toCopy.DisplacedElectricity, fsrc)
        Me.DisplacedElectricityLimited.Copy(toCopy.DisplacedElectricityLimited, fsrc)
        Me.Equipment.Copy(toCopy.Equipment, fsrc)
        Me.SolarPanel.Copy(toCopy.SolarPanel, fsrc)
        Me.Auxiliary.Copy(toCopy.Auxiliary, fsrc)
        Me.AuxiliaryReference.Copy(toCopy.AuxiliaryReference, fsrc)
        ' The loop variable is typed DemandItem, so every element of toCopy.Demand must be a
        ' DemandItem and not just an IDemandItem, or the cast fails at runtime.
        For Each item As DemandItem In toCopy.Demand
            Dim newitem As New DemandItem(item, fsrc)
            Me.Demand.Add(newitem)
        Next
        For Each item As DemandItem In toCopy.HeatingDemandIncludingDistributionEff
            Dim newitem As New DemandItem(item, fsrc)
            Me.HeatingDemandIncludingDistributionEff.Add(newitem)
        Next

        ' FloorArea is assigned after Auxiliary.Copy, so the setter's push into Auxiliary is the
        ' last write to its area.
        Me.FloorArea = toCopy.FloorArea
        Me.ShellAndCoreFloorArea = toCopy.ShellAndCoreFloorArea

        ' Only the file name is kept from each source entry. For example, a run directory
        ' "C:\runs\B" and a file name "out.pdf" give "C:\runs\B\out.pdf".
        Me.BRUKLPDF = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.BRUKLPDF.FileName)
        Me.BRUKL2 = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.BRUKL2.FileName)
        Me.BRUKLLOG = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.BRUKLLOG.FileName)
        Me.BRUKLERR = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.BRUKLERR.FileName)
        Me.EquivalentSFPFile = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EquivalentSFPFile.FileName)

        Me.EPCPDF = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCPDF.FileName)
        Me.EPCRECPDF = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCRECPDF.FileName)
        Me.EPCSRECPDF = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCSRECPDF.FileName)
        Me.EPCEPCWPDF = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCEPCWPDF.FileName)
        Me.EPCERR = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCERR.FileName)
        Me.EPCLOG = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCLOG.FileName)

    End Sub

    ''' <summary>
    ''' Converts from the earlier ResultSet_v1 layout by appending its items to the matching new
    ''' collections. DisplacedElectricityLimited is seeded from the same old DisplacedElectricity
    ''' list. HeatingDemandIncludingDistributionEff stays empty, and the SBEM auxiliary arrays are
    ''' handed over through the Set methods.
    ''' </summary>
    Public Sub New(old As ResultSet_v1)

        Me.AddRange(Me.Heating, old.Heating)
        Me.AddRange(Me.Cooling, old.Cooling)
        Me.AddRange(Me.DHW, old.DHW)
        Me.AddRange(Me.Auxiliary, old.Auxiliary)
        Me.AddRange(Me.Lighting, old.Lighting)
        Me.AddRange(Me.DisplacedElectricity, old.DisplacedElectricity)
        Me.AddRange(Me.DisplacedElectricityLimited, old.DisplacedElectricity)
        Me.AddRange(Me.Equipment, old.Equipment)
        Me.AddRange(Me.SolarPanel, old.SolarPanel)
        Me.AddRange(Me.DemandField, old.Demand)
        Me.Auxiliary.SetSBEMAuxFan(old.SBEMAuxFanField.ToArray)
        Me.Auxiliary.SetSBEMAuxPump(old.SBEMAuxPumpField.ToArray)
        Me.AuxiliaryReference.SetSBEMAuxRef(old.SBEMAuxRefField.ToArray)

    End Sub

    ''' <summary>
    ''' Items are passed as Object, so each one is converted to T at runtime. An item that cannot be
    ''' converted raises InvalidCastException partway through, leaving target partly filled.
    ''' </summary>
    Private Sub AddRange(Of T, U)(target As Collection(Of T), merge As Collection(Of U))
        For Each val As Object In merge
            target.Add(val)
        Next

    End Sub

    ''' <summary>
    ''' Overload for result item collections, with the same runtime conversion of each item on Add.
    ''' </summary>
    Private Sub AddRange(Of U)(target As IResultItemCollection, merge As Collection(Of U))
        For Each val As Object In merge
            target.Add(val)
        Next

    End Sub

    Public Sub Clear()
        Me.Heating.Clear()
        Me.Cooling.Clear()
        Me.DHW.Clear()
        Me.Auxiliary.Clear()
        Me.Lighting.Clear()
        Me.DisplacedElectricity.Clear()
        Me.DisplacedElectricityLimited.Clear()
        Me.Equipment.Clear()
        Me.SolarPanel.Clear()
        Me.Demand.Clear()
        Me.HeatingDemandIncludingDistributionEff.Clear()
        Me.AuxiliaryReference.Clear()
    End Sub

    ''' <summary>
    ''' Returns one array for fs at the given timestep, summed over Heating, Cooling, DHW, Lighting,
    ''' DisplacedElectricity, Auxiliary and AuxiliaryReference. Equipment and SolarPanel are not
    ''' included, and displaced electricity is added rather than subtracted here.
    ''' </summary>
    Public Function GetConsumptionByFuelSource(fs As IFuelSource, timestep As ResultTimeStepType) As Double()
        Dim results As Double() = ArrayHelpers.SetupNewResultsArray(timestep)

        Dim showPump As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("PumpCalc", False))
        Dim showFan As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False))

        results = Me.SumResults(Me.Heating, fs, timestep, results)
        results = Me.SumResults(Me.Cooling, fs, timestep, results)
        results = Me.SumResults(Me.DHW, fs, timestep, results)
        results = Me.SumResults(Me.Lighting, fs, timestep, results)
        results = Me.SumResults(Me.DisplacedElectricity, fs, timestep, results)
        results = Me.SumResults(Me.Auxiliary, fs, timestep, results)
        results = Me.SumResults(Me.AuxiliaryReference, fs, timestep, results)
        Return results
    End Function

    ''' <summary>
    ''' Adds the category's totals for fs into result in place and returns that same array, so the
    ''' chained calls above keep building one buffer.
    ''' </summary>
    Private Function SumResults(cat As IResultItemCollection, fs As IFuelSource, timestep As ResultTimeStepType,
                                result As Double()) As Double()
        Dim toAdd As Double() = cat.SumResultsForAFuelSource(timestep, fs)
        ArrayHelpers.AddSecondArrayValsToFirst(result, toAdd)
        Return result
    End Function

    ''' <summary>
    ''' Picks the item's series for the timestep. Annual wraps the single annual value in a
    ''' one-element array so it can be added to the one-element result.
    ''' </summary>
    Private Shared Function SumResultItemLoad(timestep As ResultTimeStepType, result As Double(), _set As IResultItem) As Double()
        Dim vals As Single()
        Select Case timestep
            Case ResultTimeStepType.Hourly : vals = _set.HourlyValues
            Case ResultTimeStepType.Daily : vals = _set.DailyValues
            Case ResultTimeStepType.Weekly : vals = _set.WeeklyValues
            Case ResultTimeStepType.Monthly : vals = _set.MonthlyValues
            Case ResultTimeStepType.Annual : vals = New Single() {_set.AnnualValue}
        End Select
        ArrayHelpers.AddSecondArrayValsToFirst(result, vals)
        Return result
    End Function

    ''' <summary>
    ''' Annual CO2 total. For example, heating 10, cooling 2, DHW 3, lighting 5, auxiliary 1 and
    ''' displaced 4 give 17 for a non-Reference analysis. A Reference analysis uses the reference
    ''' auxiliary value and subtracts no displaced electricity. DispLimited chooses which displaced
    ''' collection is subtracted.
    ''' </summary>
    Public Function TotalCO2(_type As EPCAnalysis, _actualbuilding As Building, DispLimited As Boolean) As Single
        Dim res As Single = 0
        res += Me.Heating.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
        res += Me.Cooling.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
        res += Me.DHW.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
        res += Me.Lighting.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)

        If _type = EPCAnalysis.Reference Then
            res += AuxiliaryReference.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
        Else
            res += Me.Auxiliary.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
            If DispLimited Then
                res -= Me.DisplacedElectricityLimited.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
            Else
                res -= Me.DisplacedElectricity.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' Same total as TotalCO2 without subtracting displaced electricity, so for a non-Reference
    ''' analysis it exceeds TotalCO2 by exactly the displaced amount.
    ''' </summary>
    Public Function TotalCO2_NO_DISPLACED(_type As EPCAnalysis) As Single
        Dim res As Single = 0
        res += Me.Heating.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
        res += Me.Cooling.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
        res += Me.DHW.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
        res += Me.Lighting.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
        If _type = EPCAnalysis.Reference Then
            res += AuxiliaryReference.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
        Else
            res += Me.Auxiliary.CalculateCO2Emissions(ResultTimeStepType.Annual)(0)
        End If
        Return res
    End Function

    ''' <summary>
    ''' Same branching as TotalCO2, applied to primary energy. The running sum is Single even though
    ''' the result is returned as Double.
    ''' </summary>
    Public Function TotalPrimaryEnergyConsumption(_type As EPCAnalysis, DispLimited As Boolean) As Double
        Dim res As Single = 0
        res += Me.Heating.CalculatePrimaryEnergyConsumption(ResultTimeStepType.Annual)(0)
        res += Me.Cooling.CalculatePrimaryEnergyConsumption(ResultTimeStepType.Annual)(0)
        res += Me.DHW.CalculatePrimaryEnergyConsumption(ResultTimeStepType.Annual)(0)
        res += Me.Lighting.CalculatePrimaryEnergyConsumption(ResultTimeStepType.Annual)(0)

        If _type = EPCAnalysis.Reference Then
            res += AuxiliaryReference.CalculatePrimaryEnergyConsumption(ResultTimeStepType.Annual)(0)
        Else
            res += Me.Auxiliary.CalculatePrimaryEnergyConsumption(ResultTimeStepType.Annual)(0)
            If DispLimited Then
                res -= Me.DisplacedElectricityLimited.CalculatePrimaryEnergyConsumption(ResultTimeStepType.Annual)(0)
            Else
                res -= Me.DisplacedElectricity.CalculatePrimaryEnergyConsumption(ResultTimeStepType.Annual)(0)
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' Default property: the highest hourly total for fs across the 8760 hours of the year. Because
    ''' peak starts at 0, a fuel source whose hourly values are all zero or negative reports 0. The
    ''' hourly array must hold at least 8760 entries.
    ''' </summary>
    Default Public ReadOnly Property FuelSourcePeak(fs As IFuelSource) As Single
        Get
            Dim peak As Single = 0
            Dim vals As Double() = GetConsumptionByFuelSource(fs, ResultTimeStepType.Hourly)
            For i = 0 To 8759
                If vals(i) > peak Then
                    peak = CSng(vals(i))
                End If
            Next
            Return peak
        End Get
    End Property

    ''' <summary>
    ''' Builds a text grid indexed (row, column) in memory and then writes it out. Each output line
    ''' holds one column index across every row, so in the CSV the grid's rows become columns. Any
    ''' exception is logged to the console and then rethrown, so callers still see the failure.
    ''' </summary>
    Public Sub RawDataDump(path As String, type As EPCAnalysis)

        Try
            ' Ten spare rows cover the header row, the blank separator and the SBEM section
            ' header. DisplacedElectricityLimited and AuxiliaryReference are not counted here.
            Dim rows As Integer = Me.Heating.Count _
                        + Me.Cooling.Count _
                        + Me.DHW.Count _
                        + Me.Auxiliary.Count _
                        + Me.Lighting.Count _
                        + Me.DisplacedElectricity.Count _
                        + Me.Equipment.Count _
                        + Me.SolarPanel.Count _
                        + Me.DemandField.Count + 10
            ' Hourly values start at column 10, so 8760 hours occupy columns 10 to 8769. The extra
            ' 20 columns leave room for the label columns.
            Dim cols As Integer = 8760 + 20

            Dim dump As String(,) = New String(rows, cols) {}
            Dim currentrow As Integer = 0
            ' The title and floor areas share row 0 and row 1 in columns 0 to 3 with the header
            ' labels, whose columns start at 4.
            dump(0, 0) = $"{EPCAnalysisHelperMethods.ToFullString(type)} Data Dump"
            dump(0, 1) = $"Floor Area (m²)"
            dump(1, 1) = Me.FloorArea.ToString
            dump(0, 2) = $"Shell/Core Floor Area (m²)"
            dump(1, 2) = Me.ShellAndCoreFloorArea.ToString
            dump(0, 3) = $"*SBEM Auxiliary values are only calculated on a monthly basis."

            dump(currentrow, 4) = "Annual kWh/m²"
            dump(currentrow, 5) = "Annual kWh"
            dump(currentrow, 6) = "Data Type"
            dump(currentrow, 7) = "Fuel Type"
            dump(currentrow, 8) = "CO2 Factor"
            dump(currentrow, 9) = "Unit"

            ' Hour labels 1 to 8760 go into columns 10 to 8769, matching where each category
            ' writes its hourly values.
            For i = 1 To 8760
                dump(currentrow, i + 9) = i.ToString
            Next
            currentrow += 1

            ' currentrow is passed to each category writer, and the demand rows below are written
            ' at whatever value it holds after these calls.
            Me.Heating.AddResultsToDataDump(dump, currentrow, $"Heating Consumption", CType(Me.FloorArea, Single))
            Me.Cooling.AddResultsToDataDump(dump, currentrow, $"Cooling Consumption", CType(Me.FloorArea, Single))
            Me.DHW.AddResultsToDataDump(dump, currentrow, $"DHW Consumption", CType(Me.FloorArea, Single))
            Me.Lighting.AddResultsToDataDump(dump, currentrow, $"Lighting", CType(Me.FloorArea, Single))
            Me.Equipment.AddResultsToDataDump(dump, currentrow, $"Equipment", CType(Me.FloorArea, Single))
            Me.DisplacedElectricity.AddResultsToDataDump(dump, currentrow, $"Generated Electricity", CType(Me.FloorArea, Single))
            Me.SolarPanel.AddResultsToDataDump(dump, currentrow, $"Generated: Solar Panel", CType(Me.FloorArea, Single))

            For Each item As DemandItem In Me.DemandField
                dump(currentrow, 6) = "Demand: " & item.Type.ToString
                dump(currentrow, 7) = $"N/A"
                dump(currentrow, 8) = $"N/A"
                dump(currentrow, 9) = $"Wh"
                Dim _vals As Single() = item.HourlyValues
                For i = 0 To 8759
                    ' Decimal commas are replaced with points so that, in cultures using a comma
                    ' separator, a value is not split across two CSV fields. Each demand item must
                    ' supply at least 8760 hourly values.
                    dump(currentrow, i + 10) = _vals(i).ToString.Replace(",", ".")
                Next
                currentrow += 1
            Next

            ' Leaves one blank row before the SBEM auxiliary section, whose columns 10 to 21 are
            ' month labels because those values exist only monthly.
            currentrow += 1
            dump(currentrow, 6) = "*SBEM Calculated Auxiliary"
            dump(currentrow, 7) = "Fuel Type"
            dump(currentrow, 8) = "CO2 Factor"
            dump(currentrow, 9) = "Unit"
            dump(currentrow, 10) = "Jan"
            dump(currentrow, 11) = "Feb"
            dump(currentrow, 12) = "Mar"
            dump(currentrow, 13) = "Apr"
            dump(currentrow, 14) = "May"
            dump(currentrow, 15) = "Jun"
            dump(currentrow, 16) = "Jul"
            dump(currentrow, 17) = "Aug"
            dump(currentrow, 18) = "Sep"
            dump(currentrow, 19) = "Oct"
            dump(currentrow, 20) = "Nov"
            dump(currentrow, 21) = "Dec"
            currentrow += 1
            ' Only one SBEM auxiliary set is written, chosen by analysis type. A floor area of 0
            ' is passed for these rows, unlike the categories above.
            If type = EPCAnalysis.Reference Then
                Me.AuxiliaryReference.AddResultsToDataDump(dump, currentrow, "SBEM Reference", 0.0F)
            Else
                Me.Auxiliary.AddResultsToDataDump(dump, currentrow, "SBEM Actual and Notional", 0.0F)
            End If

            'Write the output in CSV format
            Dim wr As System.IO.StreamWriter = New System.IO.StreamWriter(path)
            ' Inclusive bounds match the array dimensions (rows and cols are upper bounds, not
            ' lengths), so every cell is written, including empty ones.
            For i = 0 To cols
                For y = 0 To rows
                    wr.Write(dump(y, i) & ",")
                Next
                wr.Write(vbCrLf)
            Next
            wr.Close()
        Catch ex As Exception
            Console.WriteLine("dump failed: " & ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The five category demand getters below all filter Demand by DemandType through
    ''' GetDemandByCategory.
    ''' </summary>
    Public Function GetHeatingDemand(timestep As ResultTimeStepType) As Double()
        Return Me.GetDemandByCategory(DemandType.Heating, timestep)
    End Function

    Public Function GetCoolingDemand(timestep As ResultTimeStepType) As Double()
        Return Me.GetDemandByCategory(DemandType.Cooling, timestep)
    End Function

    Public Function GetDHWDemand(timestep As ResultTimeStepType) As Double()
        Return Me.GetDemandByCategory(DemandType.DHW, timestep)
    End Function

    Public Function GetLightingDemand(timestep As ResultTimeStepType) As Double()
        Return Me.GetDemandByCategory(DemandType.Lighting, timestep)
    End Function

    Public Function GetEquipmentDemand(timestep As ResultTimeStepType) As Double()
        Return Me.GetDemandByCategory(DemandType.Equipment, timestep)
    End Function

    ''' <summary>
    ''' Adds auxiliary demand items only when their component type is enabled in the user registry.
    ''' Pump items need PumpCalc and fan items need FanCalc, and both default to False. The SBEM
    ''' auxiliary totals are then added for the analysis type.
    ''' </summary>
    Public Function GetAuxiliaryDemand(timestep As ResultTimeStepType, analysisType As EPCAnalysis) As Double()
        Dim results As Double() = ArrayHelpers.SetupNewResultsArray(timestep)

        'this wont be needed for results in future
        Dim showPump As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("PumpCalc", False))
        Dim showFan As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False))

        'this wont be needed for results in future
        For Each gen_set As IDemandItem In Me.Demand
            If gen_set.Type = DemandType.Auxiliary Then
                Dim pump As Boolean = ((gen_set.ComponentType = ResultComponentType.Pump) And showPump)
                Dim fan As Boolean = ((gen_set.ComponentType = ResultComponentType.Fan) And showFan)

                If fan Or pump Then
                    ' SumResultItemLoad is Shared; calling it through Me still adds into results
                    ' in place.
                    results = Me.SumResultItemLoad(timestep, results, gen_set)
                End If
            End If
        Next

        ' The SBEM part is gated on Auxiliary having items even when the Reference set is the one
        ' summed. With an empty Auxiliary, Reference analyses therefore get no SBEM auxiliary
        ' contribution.
        If Me.Auxiliary.Count > 0 Then
            If analysisType = EPCAnalysis.Reference Then
                Dim aux As Double() = AuxiliaryReference.SumResults(timestep)
                ArrayHelpers.AddSecondArrayValsToFirst(results, aux)
            Else
                'this should be allready split if needed
                Dim aux As Double() = Me.Auxiliary.SumResults(timestep)
                ArrayHelpers.AddSecondArrayValsToFirst(results, aux)
            End If
        End If

        Return results
    End Function

    ''' <summary>
    ''' Sums every Demand item of the given category into a fresh array for the timestep. No matches
    ''' yield the zeroed array.
    ''' </summary>
    Private Function GetDemandByCategory(category As DemandType, timeStep As ResultTimeStepType) As Double()
        Dim results As Double() = ArrayHelpers.SetupNewResultsArray(timeStep)

        For Each item As IDemandItem In Me.Demand
            If item.Type = category Then
                results = Me.SumResultItemLoad(timeStep, results, item)
            End If
        Next
        Return results
    End Function

    ''' <summary>
    ''' Percentage of annual heating demand whose source object is a heat-pump boiler profile. For
    ''' example, a total of 200 with 50 from heat pumps gives 25. A zero total returns 0 instead of
    ''' dividing by zero.
    ''' </summary>
    Public Function GetProportionOfHeatDemandMetByHeatPump() As Double
        Dim totheat As Double = 0
        Dim toheatpump As Double = 0
        For Each item As IDemandItem In Me.HeatingDemandIncludingDistributionEff
            Dim val As Double = item.AnnualValue
            totheat += val
            ' TryCast yields Nothing for other object types, and Nothing compared to True is
            ' Nothing, which the If treats as false, so those items count only toward the total.
            If TryCast(item.GetObject(), compBoilerProfile)?.IsHeatPump = True Then
                toheatpump += val
            End If
        Next
        Dim res As Double = 0
        If totheat <> 0 Then
            res = (toheatpump / totheat) * 100
        End If
        Return res
    End Function

    ''' <summary>
    ''' Annual heating plus DHW consumption, not demand, from items whose source is a heat-pump
    ''' boiler profile. Every item in both collections must be a ResultItem for the loop casts to
    ''' succeed.
    ''' </summary>
    Public Function GetHeatPumpHeatingDHWConsumption() As Double
        Dim toheatpump As Double = 0
        For Each ri As ResultItem In Me.Heating.Collection
            Dim compHW As compBoilerProfile = TryCast(ri.GetObject(), compBoilerProfile)
            If compHW IsNot Nothing Then
                If (compHW.IsHeatPump = True) Then
                    toheatpump += ri.AnnualValue
                End If
            End If
        Next
        For Each ri As ResultItem In Me.DHW.Collection
            Dim compHW As compBoilerProfile = TryCast(ri.GetObject(), compBoilerProfile)
            If compHW IsNot Nothing Then
                If (compHW.IsHeatPump = True) Then

                    toheatpump += ri.AnnualValue
                End If
            End If
        Next

        Return toheatpump
    End Function

    ''' <summary>
    ''' Each element name is the stored key for its collection or value. Note "DisplacedElec" and
    ''' "DisplacedElecLimited" differ from the property names, and renaming any key changes the
    ''' saved file format.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseGeneric("Heating", Heating)
        node.SerialiseGeneric("Cooling", Cooling)
        node.SerialiseGeneric("DHW", DHW)
        node.SerialiseGeneric("Auxiliary", Auxiliary)
        node.SerialiseGeneric("AuxiliaryReference", AuxiliaryReference)
        node.SerialiseGeneric("Lighting", Lighting)
        node.SerialiseGeneric("DisplacedElec", DisplacedElectricity)
        node.SerialiseGeneric("DisplacedElecLimited", DisplacedElectricityLimited)
        node.SerialiseGeneric("Equipment", Equipment)
        node.SerialiseGeneric("SolarPanel", SolarPanel)
        node.SerialiseGeneric("Demand", DemandField)
        node.SerialiseGeneric("HeatingDemandIncludingDistributionEff", HeatingDemandIncludingDistributionEff)
        ' Floor areas are written as plain values after the collections, followed by the eleven
        ' file detail entries.
        node.Serialise("FloorArea", FloorArea)
        node.Serialise("ShellAndCoreFloorArea", ShellAndCoreFloorArea)
        node.Serialise(Of FileDetails)("BRUKLPDF", BRUKLPDF)
        node.Serialise(Of FileDetails)("BRUKL2", BRUKL2)
        node.Serialise(Of FileDetails)("BRUKLLOG", BRUKLLOG)
        node.Serialise(Of FileDetails)("BRUKLERR", BRUKLERR)
        node.Serialise(Of FileDetails)("EquivalentSFPFile", EquivalentSFPFile)
        node.Serialise(Of FileDetails)("EPCPDF", EPCPDF)
        node.Serialise(Of FileDetails)("EPCRECPDF", EPCRECPDF)
        node.Serialise(Of FileDetails)("EPCSRECPDF", EPCSRECPDF)
        node.Serialise(Of FileDetails)("EPCEPCWPDF", EPCEPCWPDF)
        node.Serialise(Of FileDetails)("EPCERR", EPCERR)
        node.Serialise(Of FileDetails)("EPCLOG", EPCLOG)
    End Sub

End Class

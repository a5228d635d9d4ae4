' Holds the results of one run as separate collections of result items for Heating, Cooling, DHW,
' Auxiliary, Lighting, DisplacedElectricity, Equipment and SolarPanel, plus demand items.
' Alongside them it keeps monthly SBEM auxiliary figures, ancillary loads, floor areas and the
' FileDetails entries for the run's output files. Callers fill the item collections through
' read-only properties, and the Set methods fill the SBEM lists, fixing their length at 24 or 12.
' The calculation properties combine both sources: ConsumptionByFuelSource and the CO2 totals add
' item values to SBEM and ancillary figures, choosing between metered items and SBEM estimates by
' two registry flags that are read on every call. RawDataDump writes everything as a
' comma-separated grid, and Serialise hands each field to the XML wrapper under a fixed name.
Imports System.Collections.ObjectModel
Imports TPDx2021
'*********************************************************************************************************************************
'ResultSet_v1 contains the Heating, Cooling, DHW and Auxiliary data as well as demand data for a run.
'*********************************************************************************************************************************
Public Class ResultSet_v1
    Implements IXmlSerialise

    ''' <summary>
    ''' Each category collection is created with the object and its property has no setter, so
    ''' callers change the contents in place but can never swap or null the collection. Clear, the
    ''' copy constructor and every calculation rely on that.
    ''' </summary>
    Private HeatingField As New Collection(Of ResultItem)
    Public ReadOnly Property Heating As Collection(Of ResultItem)
        Get
            Return HeatingField
        End Get
    End Property

    Private CoolingField As New Collection(Of ResultItem)
    Public ReadOnly Property Cooling As Collection(Of ResultItem)
        Get
            Return CoolingField
        End Get
    End Property

    Private DHWField As New Collection(Of ResultItem)
    Public ReadOnly Property DHW As Collection(Of ResultItem)
        Get
            Return DHWField
        End Get
    End Property

    ''' <summary>
    ''' Auxiliary(0).FuelSource supplies the fuel for every SBEM and ancillary figure in the
    ''' consumption and CO2 calculations, so the order of this collection matters and several of
    ''' those properties need it to hold at least one item.
    ''' </summary>
    Private AuxiliaryField As New Collection(Of ResultItem)
    Public ReadOnly Property Auxiliary As Collection(Of ResultItem)
        Get
            Return AuxiliaryField
        End Get
    End Property

    Private LightingField As New Collection(Of ResultItem)
    Public ReadOnly Property Lighting As Collection(Of ResultItem)
        Get
            Return LightingField
        End Get
    End Property

    ''' <summary>
    ''' Counted with a positive sign in ConsumptionByFuelSource, but subtracted in
    ''' DisplacedElectricityCO2 and, for actual analyses, in TotalC02.
    ''' </summary>
    Private DisplacedElecField As New Collection(Of ResultItem)
    Public ReadOnly Property DisplacedElectricity As Collection(Of ResultItem)
        Get
            Return DisplacedElecField
        End Get
    End Property

    ''' <summary>
    ''' Equipment and SolarPanel items take part in GetPeak, RawDataDump, copying and serialising;
    ''' ConsumptionByFuelSource and TotalC02 never read them.
    ''' </summary>
    Private EquipmentField As New Collection(Of ResultItem)
    Public ReadOnly Property Equipment As Collection(Of ResultItem)
        Get
            Return EquipmentField
        End Get
    End Property

    Private SolarPanelField As New Collection(Of ResultItem)
    Public ReadOnly Property SolarPanel As Collection(Of ResultItem)
        Get
            Return SolarPanelField
        End Get
    End Property

    ''' <summary>
    ''' Demand items are copied, cleared, dumped and serialised with the rest but take no part in
    ''' any consumption, peak or CO2 calculation.
    ''' </summary>
    Private DemandField As New Collection(Of DemandItem)
    Public ReadOnly Property Demand As Collection(Of DemandItem)
        Get
            Return DemandField
        End Get
    End Property

    '----aBSM load by month values-----
    Public SBEMAuxFanField As New Collection(Of Double) 'stores auxiliary gain for fans
    ''' <summary>
    ''' Uses the same 24-slot layout as the fan list: indices 0-11 are read by the NoMon properties
    ''' and indices 12-23 by the Mon properties. Being public fields, these lists can also be
    ''' replaced or filled from outside, and the copy constructor guards against them being Nothing.
    ''' </summary>
    Public SBEMAuxPumpField As New Collection(Of Double) 'stores auxiliary gain for pumps
    ''' <summary>
    ''' Holds 12 monthly values; SBEMAuxRef sums indices 0-11 with no scaling.
    ''' </summary>
    Public SBEMAuxRefField As New Collection(Of Double) 'stores reference case auxiliary gain
    ''' <summary>
    ''' Replaces the list with exactly the first 24 entries of vals, widened from Single to Double.
    ''' vals must hold at least 24 values; otherwise an IndexOutOfRangeException is thrown after the
    ''' list has already been cleared. The Mon properties test for a count of exactly 24, so a
    ''' shorter list put in by other means makes them return 0.
    ''' </summary>
    Public Sub SetSBEMAuxFan(vals() As Single)
        SBEMAuxFanField.Clear()
        For i = 0 To 23
            SBEMAuxFanField.Add(vals(i))
        Next
    End Sub
    ''' <summary>
    ''' Same rules as SetSBEMAuxFan: at least 24 input values, a clear first, and then the NoMon
    ''' half followed by the Mon half.
    ''' </summary>
    Public Sub SetSBEMAuxPump(vals() As Single)
        SBEMAuxPumpField.Clear()
        For i = 0 To 23
            SBEMAuxPumpField.Add(vals(i))
        Next
    End Sub
    ''' <summary>
    ''' Takes only the first 12 entries; with fewer than 12 the loop throws after the clear, leaving
    ''' a partly filled list.
    ''' </summary>
    Public Sub SetSBEMAuxRef(vals() As Single)
        SBEMAuxRefField.Clear()
        For i = 0 To 11
            SBEMAuxRefField.Add(vals(i))
        Next
    End Sub

    'November 2021: revised parasitic loads for ancillary and standby in W/m² so that they can be used in shell/core areas
    Private AncillaryFanLoadField As Double, AncillaryPumpLoadField As Double
    ''' <summary>
    ''' FloorArea alone scales the ancillary loads in ConsumptionByFuelSource and TotalC02;
    ''' ShellAndCoreFloorArea is only copied, dumped and serialised.
    ''' </summary>
    Private FloorAreaField As Double, ShellAndCoreFloorAreaField As Double

    ''' <summary>
    ''' Each entry starts as a fresh FileDetails, so the getters return an object until a caller
    ''' assigns Nothing. The copy constructor reads FileName from every one of these on its source.
    ''' </summary>
    Private BRUKLPDFField As New FileDetails
    Private BRUKL2Field As New FileDetails
    Private BRUKLLOGField As New FileDetails
    Private BRUKLERRField As New FileDetails
    Private EquivalentSFPFileField As New FileDetails
    Private EPCPDFField As New FileDetails
    Private EPCRECPDFField As New FileDetails
    Private EPCSRECPDFField As New FileDetails
    Private EPCEPCWPDFField As New FileDetails
    Private EPCERRField As New FileDetails
    Private EPCLOGField As New FileDetails
    ''' <summary>
    ''' Stored as a Double but exposed as a Single by AnnualNotionalPV. Only the property and
    ''' Serialise touch it; no calculation here reads it.
    ''' </summary>
    Private AnnualNotionalPVField As Double = 0

    ''' <summary>
    ''' Clear runs on collections that were just created, so a new set starts with nine empty item
    ''' collections, empty SBEM lists and zero areas and loads.
    ''' </summary>
    Sub New()
        Clear()
    End Sub
    ''' <summary>
    ''' Deep-copies toCopy into a set for parent. Every result and demand item is rebuilt through
    ''' its own copy constructor, which receives the fsrc map of fuel sources. SBEM lists are copied
    ''' value by value, and each file entry is rebuilt inside parent.RunDirectory. Items are
    ''' appended in source order, which keeps Auxiliary(0) the same entry as in the source.
    ''' </summary>
    Sub New(toCopy As ResultSet_v1, parent As Run, fsrc As Dictionary(Of IFuelSource, IFuelSource))
        'fix new collections of type ResultItem
        For Each rI As ResultItem In toCopy.Heating
            Dim newrI As New ResultItem(rI, fsrc)
            Heating.Add(newrI)
        Next
        For Each rI As ResultItem In toCopy.Cooling
            Dim newrI As New ResultItem(rI, fsrc)
            Cooling.Add(newrI)
        Next
        For Each rI As ResultItem In toCopy.DHW
            Dim newrI As New ResultItem(rI, fsrc)
            DHW.Add(newrI)
        Next
        For Each rI As ResultItem In toCopy.Auxiliary
            Dim newrI As New ResultItem(rI, fsrc)
            Auxiliary.Add(newrI)
        Next
        For Each rI As ResultItem In toCopy.Lighting
            Dim newrI As New ResultItem(rI, fsrc)
            Lighting.Add(newrI)
        Next
        For Each rI As ResultItem In toCopy.DisplacedElectricity
            Dim newrI As New ResultItem(rI, fsrc)
            DisplacedElectricity.Add(newrI)
        Next
        For Each rI As ResultItem In toCopy.Equipment
            Dim newrI As New ResultItem(rI, fsrc)
            Equipment.Add(newrI)
        Next
        For Each rI As ResultItem In toCopy.SolarPanel
            Dim newrI As New ResultItem(rI, fsrc)
            SolarPanel.Add(newrI)
        Next
        For Each dI As DemandItem In toCopy.Demand
            Dim newdI As New DemandItem(dI, fsrc)
            Demand.Add(newdI)
        Next

        ' A source list that is Nothing leaves this copy's list empty as created by its
        ' initialiser. Otherwise the values are copied one by one, so the two sets never share a
        ' list.
        If Not toCopy.SBEMAuxFanField Is Nothing Then
            SBEMAuxFanField.Clear()
            For Each d As Double In toCopy.SBEMAuxFanField
                SBEMAuxFanField.Add(d)
            Next
        End If
        If Not toCopy.SBEMAuxPumpField Is Nothing Then
            SBEMAuxPumpField.Clear()
            For Each d As Double In toCopy.SBEMAuxPumpField
                SBEMAuxPumpField.Add(d)
            Next
        End If
        If Not toCopy.SBEMAuxRefField Is Nothing Then
            SBEMAuxRefField.Clear()
            For Each d As Double In toCopy.SBEMAuxRefField
                SBEMAuxRefField.Add(d)
            Next
        End If

        ' Floor areas are carried over, but AncillaryFanLoad, AncillaryPumpLoad and
        ' AnnualNotionalPV are not assigned anywhere in this constructor, so a copy starts with
        ' them at 0.
        FloorArea = toCopy.FloorArea
        ShellAndCoreFloorArea = toCopy.ShellAndCoreFloorArea

        'Drop the filePath from the runDirectory
        BRUKLPDF = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.BRUKLPDF.FileName)
        ' Only FileName is taken from the source entry, so a file named out.pdf in the old run
        ' becomes RunDirectory, then the separator, then out.pdf. Every source FileDetails must be
        ' non-null, or this throws a NullReferenceException.
        BRUKL2 = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.BRUKL2.FileName)
        BRUKLLOG = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.BRUKLLOG.FileName)
        BRUKLERR = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.BRUKLERR.FileName)
        EquivalentSFPFile = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EquivalentSFPFile.FileName)
        EPCPDF = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCPDF.FileName)
        EPCRECPDF = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCRECPDF.FileName)
        EPCSRECPDF = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCSRECPDF.FileName)
        EPCEPCWPDF = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCEPCWPDF.FileName)
        EPCERR = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCERR.FileName)
        EPCLOG = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCLOG.FileName)
    End Sub

    ''' <summary>
    ''' Empties only the nine item collections. The SBEM lists, ancillary loads, floor areas,
    ''' AnnualNotionalPV and file entries keep their values.
    ''' </summary>
    Sub Clear()
        Heating.Clear()
        Cooling.Clear()
        DHW.Clear()
        Auxiliary.Clear()
        Lighting.Clear()
        DisplacedElectricity.Clear()
        Equipment.Clear()
        SolarPanel.Clear()
        Demand.Clear()
    End Sub

    '*********************************************************************************************
    'PROPERTY OVERLOADS - ALLOWS MULTI-TYPE ALTERNATIVE FILE LOCATIONS TO BE JOINED BY RESULT SET
    '*********************************************************************************************
    Property AnnualNotionalPV() As Single
        Get
            ' Narrows the Double field to Single; the setter widens again, so a value passed
            ' through this property keeps only single precision.
            Return AnnualNotionalPVField
        End Get
        Set(v As Single)
            AnnualNotionalPVField = v
        End Set
    End Property
    ''' <summary>
    ''' The file-entry properties below are plain get/set pairs over the fields declared above.
    ''' Assigning Nothing is accepted here but makes a later copy of this set fail in the copy
    ''' constructor.
    ''' </summary>
    Property EPCLOG As FileDetails
        Get
            Return EPCLOGField
        End Get
        Set(value As FileDetails)
            EPCLOGField = value
        End Set
    End Property
    Property EPCERR As FileDetails
        Get
            Return EPCERRField
        End Get
        Set(value As FileDetails)
            EPCERRField = value
        End Set
    End Property
    Property EPCEPCWPDF As FileDetails
        Get
            Return EPCEPCWPDFField
        End Get
        Set(value As FileDetails)
            EPCEPCWPDFField = value
        End Set
    End Property
    Property EPCSRECPDF As FileDetails
        Get
            Return EPCSRECPDFField
        End Get
        Set(value As FileDetails)
            EPCSRECPDFField = value
        End Set
    End Property
    Property EPCRECPDF As FileDetails
        Get
            Return EPCRECPDFField
        End Get
        Set(value As FileDetails)
            EPCRECPDFField = value
        End Set
    End Property
    Property EPCPDF As FileDetails
        Get
            Return EPCPDFField
        End Get
        Set(value As FileDetails)
            EPCPDFField = value
        End Set
    End Property
    Property BRUKLPDF As FileDetails
        Get
            Return BRUKLPDFField
        End Get
        Set(value As FileDetails)
            BRUKLPDFField = value
        End Set
    End Property
    Property BRUKL2 As FileDetails
        Get
            Return BRUKL2Field
        End Get
        Set(value As FileDetails)
            BRUKL2Field = value
        End Set
    End Property
    Property BRUKLLOG As FileDetails
        Get
            Return BRUKLLOGField
        End Get
        Set(value As FileDetails)
            BRUKLLOGField = value
        End Set
    End Property
    Property BRUKLERR As FileDetails
        Get
            Return BRUKLERRField
        End Get
        Set(value As FileDetails)
            BRUKLERRField = value
        End Set
    End Property
    Property EquivalentSFPFile As FileDetails
        Get
            Return EquivalentSFPFileField
        End Get
        Set(value As FileDetails)
            EquivalentSFPFileField = value
        End Set
    End Property
    Public Property FloorArea As Double
        Get
            Return FloorAreaField
        End Get
        Set(value As Double)
            FloorAreaField = value
        End Set
    End Property
    Public Property ShellAndCoreFloorArea As Double
        Get
            Return ShellAndCoreFloorAreaField
        End Get
        Set(value As Double)
            ShellAndCoreFloorAreaField = value
        End Set
    End Property

    '*****************
    'CONVENIENCE CALCS
    '*****************
    '--Auxiliary-------------------------------------------------------
    ReadOnly Property SBEMAuxFanNoMon() As Double
        Get
            ' Sums months 0-11 of the unmonitored half. An empty list gives 0, but a list with
            ' between 1 and 11 entries throws from the indexer, so this relies on SetSBEMAuxFan
            ' having filled all the slots.
            Dim result As Double = 0
            If SBEMAuxFanField.Count = 0 Then Return result
            For i As Integer = 0 To 11
                result += SBEMMonthlyAuxFanNoMon(i)
            Next
            Return result
        End Get
    End Property
    ReadOnly Property SBEMAuxFanMon() As Double
        Get
            Dim result As Double = 0
            ' Unlike the NoMon total, this needs exactly 24 entries and returns 0 otherwise. Each
            ' month is read through SBEMMonthlyAuxFanMon, so the result is 0.95 times the raw sum
            ' of indices 12-23: twelve raw values of 100 give 1140.
            If SBEMAuxFanField.Count <> 24 Then Return result
            For i = 0 To 11
                result += SBEMMonthlyAuxFanMon(i)
            Next
            Return result
        End Get
    End Property
    ''' <summary>
    ''' Because this is the Default property, results(3) on a ResultSet_v1 reads or writes index 3
    ''' of the fan list. There is no count check, so an index outside the stored list throws
    ''' ArgumentOutOfRangeException, and the setter can only overwrite an existing slot, never add
    ''' one.
    ''' </summary>
    Default Property SBEMMonthlyAuxFanNoMon(ByVal month As Integer) As Double
        Get
            Return SBEMAuxFanField(month)
        End Get

        Set(value As Double)
            SBEMAuxFanField(month) = value
        End Set
    End Property
    Property SBEMMonthlyAuxFanMon(ByVal month As Integer) As Double
        Get
            ' Month m maps to raw index m + 12. The 0.95 factor is applied only when reading, and
            ' the setter below stores the value unscaled, so writing 200 then reading the same
            ' month gives 190. The setter has no count check and throws if the list has fewer than
            ' m + 13 entries.
            If SBEMAuxFanField.Count <> 24 Then Return 0
            Return SBEMAuxFanField(month + 12) * 0.95
        End Get

        Set(value As Double)
            SBEMAuxFanField(month + 12) = value
        End Set
    End Property
    ReadOnly Property SBEMAuxPumpNoMon() As Double
        Get
            Dim result As Double = 0
            ' Mirrors SBEMAuxFanNoMon for the pump list: an empty list gives 0, and any non-empty
            ' list must hold at least 12 values.
            If SBEMAuxPumpField.Count = 0 Then Return result
            For i = 0 To 11
                result += SBEMMonthlyAuxPumpNoMon(i)
            Next
            Return result
        End Get
    End Property
    ReadOnly Property SBEMAuxPumpMon() As Double
        Get
            Dim result As Double = 0
            ' Mirrors SBEMAuxFanMon: it returns 0 unless there are exactly 24 entries, and each
            ' monitored month is scaled by 0.95 through SBEMMonthlyAuxPumpMon.
            If SBEMAuxPumpField.Count <> 24 Then Return result
            For i = 0 To 11
                result += SBEMMonthlyAuxPumpMon(i)
            Next
            Return result
        End Get
    End Property
    Property SBEMMonthlyAuxPumpNoMon(ByVal month As Integer) As Double
        Get
            Return SBEMAuxPumpField(month)
        End Get

        Set(value As Double)
            SBEMAuxPumpField(month) = value
        End Set
    End Property
    Property SBEMMonthlyAuxPumpMon(ByVal month As Integer) As Double
        Get
            If SBEMAuxPumpField.Count <> 24 Then Return 0
            ' As for fans, the factor applies when reading only, so a stored 80 reads back as 76.
            Return SBEMAuxPumpField(month + 12) * 0.95
        End Get

        Set(value As Double)
            SBEMAuxPumpField(month + 12) = value
        End Set
    End Property
    ReadOnly Property SBEMAuxRef As Double
        Get
            Dim result As Double = 0
            ' An empty list gives 0; a list shorter than 12 throws from the indexer.
            If SBEMAuxRefField.Count = 0 Then Return result
            For i = 0 To 11
                result += SBEMAuxRefField(i)
            Next
            Return result
        End Get
    End Property
    Property SBEMMonthlyAuxRef(ByVal month As Integer) As Double
        Get
            ' month is used directly as the index 0-11; only the collection's own bounds check
            ' applies.
            Return SBEMAuxRefField(month)
        End Get

        Set(value As Double)
            SBEMAuxRefField(month) = value
        End Set
    End Property
    ''' <summary>
    ''' Treated as a per-area figure. Both consumers multiply the sum of the fan and pump loads by
    ''' FloorArea, and ConsumptionByFuelSource also multiplies by 1000.
    ''' </summary>
    Property AncillaryFanLoad As Double
        Get
            Return AncillaryFanLoadField
        End Get
        Set(value As Double)
            AncillaryFanLoadField = value
        End Set
    End Property
    Property AncillaryPumpLoad As Double
        Get
            Return AncillaryPumpLoadField
        End Get
        Set(value As Double)
            AncillaryPumpLoadField = value
        End Set
    End Property

    ''' <summary>
    ''' Adds the hourly values of every item in the chosen category hour by hour and returns the
    ''' largest hourly total. type 1 to 8 selects Heating, Cooling, DHW, Auxiliary, Lighting,
    ''' DisplacedElectricity, Equipment or SolarPanel. Any other number, an empty category, or
    ''' totals that never rise above zero return 0, because Peak starts at 0. Each item's
    ''' HourlyValues must hold at least 8760 entries. Example: two items with 3 and 4 at hour 10,
    ''' and less everywhere else, give 7.
    ''' </summary>
    Public Function GetPeak(type As Int32) As Single
        Dim Peak As Single = 0
        Dim W(8759) As Single

        For i = 0 To 8759
            W(i) = 0
        Next

        Select Case type
            Case 1
                For Each r As ResultItem In Heating
                    Dim hValues() As Single = r.HourlyValues
                    For i = 0 To 8759
                        W(i) += hValues(i)
                    Next
                Next
            Case 2
                For Each r As ResultItem In Cooling
                    Dim hValues() As Single = r.HourlyValues
                    For i = 0 To 8759
                        W(i) += hValues(i)
                    Next
                Next
            Case 3
                For Each r As ResultItem In DHW
                    Dim hValues() As Single = r.HourlyValues
                    For i = 0 To 8759
                        W(i) += hValues(i)
                    Next
                Next
            Case 4
                For Each r As ResultItem In Auxiliary
                    Dim hValues() As Single = r.HourlyValues
                    For i = 0 To 8759
                        W(i) += hValues(i)
                    Next
                Next
            Case 5
                For Each r As ResultItem In Lighting
                    Dim hValues() As Single = r.HourlyValues
                    For i = 0 To 8759
                        W(i) += hValues(i)
                    Next
                Next
            Case 6
                For Each r As ResultItem In DisplacedElectricity
                    Dim hValues() As Single = r.HourlyValues
                    For i = 0 To 8759
                        W(i) += hValues(i)
                    Next
                Next
            Case 7
                For Each r As ResultItem In Equipment
                    Dim hValues() As Single = r.HourlyValues
                    For i = 0 To 8759
                        W(i) += hValues(i)
                    Next
                Next
            Case 8
                For Each r As ResultItem In SolarPanel
                    Dim hValues() As Single = r.HourlyValues
                    For i = 0 To 8759
                        W(i) += hValues(i)
                    Next
                Next
        End Select

        For i = 0 To 8759
            If W(i) > Peak Then Peak = W(i)
        Next

        Return Peak
    End Function

    ''' <summary>
    ''' Builds one array of consumption for fs at the requested step by adding every Heating,
    ''' Cooling, DHW, Auxiliary, Lighting and DisplacedElectricity item whose FuelSource is that
    ''' same object. On top of the items, it adds SBEM estimates, SBEM reference values and
    ''' ancillary loads, but only at the monthly or annual step and only when the first Auxiliary
    ''' item uses fs.
    ''' </summary>
    ReadOnly Property ConsumptionByFuelSource(ByVal fs As IFuelSource, ByVal timestep As ResultTimeStepType) As Single()
        Get
            'Demand processing does not need to be made specific by FuelType
            '----------------------------------------------------------------
            Dim result() As Single = Nothing
            ' Both flags are read from the per-user application registry on every call and default
            ' to False when absent. True means the metered Auxiliary items of that component give
            ' the annual figure; False means the SBEM values are added instead.
            Dim pump As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("PumpCalc", False))
            Dim fan As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False))

            ' Sizes the result for the step: 8760 hours, 365 days, 53 weeks, 12 months or one
            ' annual value. A timestep value outside these matches no case here or below, so
            ' Nothing is returned.
            Select Case timestep
                Case ResultTimeStepType.Hourly
                    ReDim result(8759)
                    For i = 0 To 8759
                        result(i) = 0
                    Next
                Case ResultTimeStepType.Daily
                    ReDim result(364)
                    For i = 0 To 364
                        result(i) = 0
                    Next
                Case ResultTimeStepType.Weekly
                    ReDim result(52)
                    For i = 0 To 52
                        result(i) = 0
                    Next
                Case ResultTimeStepType.Monthly
                    ReDim result(11)
                    For i = 0 To 11
                        result(i) = 0
                    Next
                Case ResultTimeStepType.Annual
                    ' The annual case uses a one-element array, so callers read the total from
                    ' index 0.
                    ReDim result(0)
                    result(0) = 0
            End Select

            '----------------------------------------------------------------------------------------------
            'get total consumption for the fuel
            '----------------------------------------------------------------------------------------------
            For Each r As ResultItem In Heating
                ' Is compares object identity, so an item whose fuel source is an equal but
                ' separate IFuelSource instance is skipped. Items must refer to the very instance
                ' passed in.
                If r.FuelSource Is fs Then
                    Select Case timestep
                        ' The item's array for the chosen step is added element by element, so it
                        ' must hold at least as many values as the result array.
                        Case ResultTimeStepType.Hourly
                            Dim hValues() As Single = r.HourlyValues
                            For j = 0 To 8759
                                result(j) += hValues(j)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim dValues() As Single = r.DailyValues
                            For j = 0 To 364
                                result(j) += dValues(j)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim wValues() As Single = r.WeeklyValues
                            For j = 0 To 52
                                result(j) += wValues(j)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim mValues() As Single = r.MonthlyValues
                            For j = 0 To 11
                                result(j) += mValues(j)
                            Next
                        Case ResultTimeStepType.Annual
                            result(0) += r.AnnualValue
                    End Select
                End If
            Next
            ' Cooling items are added under the same identity match and per-step rules as heating.
            For Each r As ResultItem In Cooling
                If r.FuelSource Is fs Then
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim hValues() As Single = r.HourlyValues
                            For j = 0 To 8759
                                result(j) += hValues(j)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim dValues() As Single = r.DailyValues
                            For j = 0 To 364
                                result(j) += dValues(j)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim wValues() As Single = r.WeeklyValues
                            For j = 0 To 52
                                result(j) += wValues(j)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim mValues() As Single = r.MonthlyValues
                            For j = 0 To 11
                                result(j) += mValues(j)
                            Next
                        Case ResultTimeStepType.Annual
                            result(0) += r.AnnualValue
                    End Select
                End If
            Next
            ' DHW items follow the same identity match and per-step addition.
            For Each r As ResultItem In DHW
                If r.FuelSource Is fs Then
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim hValues() As Single = r.HourlyValues
                            For j = 0 To 8759
                                result(j) += hValues(j)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim dValues() As Single = r.DailyValues
                            For j = 0 To 364
                                result(j) += dValues(j)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim wValues() As Single = r.WeeklyValues
                            For j = 0 To 52
                                result(j) += wValues(j)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim mValues() As Single = r.MonthlyValues
                            For j = 0 To 11
                                result(j) += mValues(j)
                            Next
                        Case ResultTimeStepType.Annual
                            result(0) += r.AnnualValue
                    End Select
                End If
            Next
            'Annual Sub-meters of Auxiliary
            '------------------------------
            For Each r As ResultItem In Auxiliary
                If r.FuelSource Is fs Then
                    ' At every step except Annual, all matching Auxiliary items are added whatever
                    ' their component type. At Annual, only pump items with PumpCalc set and fan
                    ' items with FanCalc set count, and no other component type is ever added to
                    ' the annual figure.
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim hValues() As Single = r.HourlyValues
                            For j = 0 To 8759
                                result(j) += hValues(j)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim dValues() As Single = r.DailyValues
                            For j = 0 To 364
                                result(j) += dValues(j)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim wValues() As Single = r.WeeklyValues
                            For j = 0 To 52
                                result(j) += wValues(j)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim mValues() As Single = r.MonthlyValues
                            For j = 0 To 11
                                result(j) += mValues(j)
                            Next
                        Case ResultTimeStepType.Annual
                            Select Case r.ComponentType
                                Case ResultComponentType.Pump
                                    If pump = True Then
                                        'no monitoring-take annual values->no monthly values
                                        result(0) += r.AnnualValue
                                    End If
                                Case ResultComponentType.Fan
                                    If fan = True Then
                                        'no monitoring-take annual values->nomonthly values
                                        result(0) += r.AnnualValue
                                    End If
                            End Select
                    End Select
                End If
            Next
            'SBEM Auxiliary Pumps if Annual Sub-meters do not exist
            '------------------------------------------------------
            If pump = False AndAlso Auxiliary.Count > 0 AndAlso Auxiliary(0).FuelSource Is fs Then
                ' Hourly, daily and weekly steps add nothing here because the SBEM figures exist
                ' only by month. Monthly adds the monitored month, already scaled by 0.95, plus
                ' the unmonitored one, and Annual adds the two totals. With an empty pump list,
                ' the monthly case throws from SBEMMonthlyAuxPumpNoMon while the annual case adds
                ' 0.
                Select Case timestep
                    Case ResultTimeStepType.Hourly
                    Case ResultTimeStepType.Daily
                    Case ResultTimeStepType.Weekly
                    Case ResultTimeStepType.Monthly
                        For j = 0 To 11
                            result(j) += SBEMMonthlyAuxPumpMon(j) + SBEMMonthlyAuxPumpNoMon(j)
                        Next
                    Case ResultTimeStepType.Annual
                        result(0) += SBEMAuxPumpMon + SBEMAuxPumpNoMon
                End Select
            End If
            'SBEM Auxiliary Fans if Annual Sub-meters do not exist
            '-----------------------------------------------------
            If fan = False AndAlso Auxiliary.Count > 0 AndAlso Auxiliary(0).FuelSource Is fs Then
                ' Same rules as the pump block, driven by the FanCalc flag and the fan list.
                Select Case timestep
                    Case ResultTimeStepType.Hourly
                    Case ResultTimeStepType.Daily
                    Case ResultTimeStepType.Weekly
                    Case ResultTimeStepType.Monthly
                        For j = 0 To 11
                            result(j) += SBEMMonthlyAuxFanMon(j) + SBEMMonthlyAuxFanNoMon(j)
                        Next
                    Case ResultTimeStepType.Annual
                        result(0) += SBEMAuxFanMon + SBEMAuxFanNoMon
                End Select
            End If
            'Auxiliary Reference Values
            '--------------------------
            If Auxiliary.Count > 0 AndAlso Auxiliary(0).FuelSource Is fs Then
                ' Reference values are added whenever the first Auxiliary item uses fs, regardless
                ' of either flag and on top of any metered or SBEM auxiliary already counted. The
                ' monthly case needs at least 12 reference values.
                Select Case timestep
                    Case ResultTimeStepType.Hourly
                    Case ResultTimeStepType.Daily
                    Case ResultTimeStepType.Weekly
                    Case ResultTimeStepType.Monthly
                        For j = 0 To 11
                            result(j) += SBEMMonthlyAuxRef(j)
                        Next
                    Case ResultTimeStepType.Annual
                        result(0) += SBEMAuxRef
                End Select
            End If
            'Auxiliary Parasitic loads [W/m² x m² = units are W]
            '------------------------------------------------------
            If Auxiliary.Count > 0 AndAlso Auxiliary(0).FuelSource Is fs Then
                Select Case timestep
                    Case ResultTimeStepType.Hourly
                    Case ResultTimeStepType.Daily
                    Case ResultTimeStepType.Weekly
                    Case ResultTimeStepType.Monthly
                    Case ResultTimeStepType.Annual
                        ' Only the annual total receives the ancillary loads. Example: a fan load
                        ' of 0.5 and a pump load of 0.3 with a FloorArea of 200 add 0.8 × 1000 ×
                        ' 200 = 160000.
                        result(0) += (AncillaryFanLoad + AncillaryPumpLoad) * 1000 * FloorArea 'to Wh
                End Select
            End If
            For Each r As ResultItem In Lighting
                If r.FuelSource Is fs Then
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim hValues() As Single = r.HourlyValues
                            For j = 0 To 8759
                                result(j) += hValues(j)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim dValues() As Single = r.DailyValues
                            For j = 0 To 364
                                result(j) += dValues(j)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim wValues() As Single = r.WeeklyValues
                            For j = 0 To 52
                                result(j) += wValues(j)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim mValues() As Single = r.MonthlyValues
                            For j = 0 To 11
                                result(j) += mValues(j)
                            Next
                        Case ResultTimeStepType.Annual
                            result(0) += r.AnnualValue
                    End Select
                End If
            Next
            ' Displaced electricity is added with a positive sign here, like every other category.
            For Each r As ResultItem In DisplacedElectricity
                If r.FuelSource Is fs Then
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim hValues() As Single = r.HourlyValues
                            For j = 0 To 8759
                                result(j) += hValues(j)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim dValues() As Single = r.DailyValues
                            For j = 0 To 364
                                result(j) += dValues(j)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim wValues() As Single = r.WeeklyValues
                            For j = 0 To 52
                                result(j) += wValues(j)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim mValues() As Single = r.MonthlyValues
                            For j = 0 To 11
                                result(j) += mValues(j)
                            Next
                        Case ResultTimeStepType.Annual
                            result(0) += r.AnnualValue
                    End Select
                End If
            Next

            Return result
        End Get
    End Property
    ''' <summary>
    ''' Each item's annual value is divided by 1000 and multiplied by its own fuel source's
    ''' CO2Factor, so 50000 with a factor of 0.2 gives 10. An empty collection returns 0, and an
    ''' item whose FuelSource is Nothing throws.
    ''' </summary>
    Public ReadOnly Property HeatingCO2 As Single
        Get
            Dim CO2 As Single
            For Each rI As ResultItem In Heating
                CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
            Next
            Return CO2
        End Get
    End Property
    ''' <summary>
    ''' Same conversion as HeatingCO2, applied to the cooling items.
    ''' </summary>
    Public ReadOnly Property CoolingCO2 As Single
        Get
            Dim CO2 As Single
            For Each rI As ResultItem In Cooling
                CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
            Next
            Return CO2
        End Get
    End Property
    ''' <summary>
    ''' Same conversion as HeatingCO2, applied to the DHW items.
    ''' </summary>
    Public ReadOnly Property DHWCO2 As Single
        Get
            Dim CO2 As Single
            For Each rI As ResultItem In DHW
                CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
            Next
            Return CO2
        End Get
    End Property
    ''' <summary>
    ''' For a reference analysis, only the SBEM reference total counts, at the factor of the first
    ''' Auxiliary item. Otherwise, metered fan and pump items count when their registry flag is
    ''' True, and the SBEM monitored plus unmonitored totals for that component count when the flag
    ''' is False, so each component is counted by one route only. Every branch that reads
    ''' Auxiliary(0) needs a non-empty Auxiliary collection.
    ''' </summary>
    ReadOnly Property AuxiliaryCO2(ByVal _type As EPCAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim CO2 As Single
            Dim pump As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("PumpCalc", False))
            Dim fan As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False))

            If _type = EPCAnalysis.Reference Then
                CO2 += (SBEMAuxRef / 1000) * (Auxiliary(0).FuelSource.CO2Factor)
            Else
                For Each rI As ResultItem In Auxiliary
                    ' And binds tighter than Or, so this reads as (fan And the item is a fan) Or
                    ' (pump And the item is a pump).
                    If fan And rI.ComponentType = ResultComponentType.Fan Or pump And rI.ComponentType = ResultComponentType.Pump Then
                        CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
                    End If
                Next

                If pump = False Then
                    CO2 += (SBEMAuxPumpNoMon / 1000) * (Auxiliary(0).FuelSource.CO2Factor)
                    CO2 += (SBEMAuxPumpMon / 1000) * (Auxiliary(0).FuelSource.CO2Factor)
                End If
                If fan = False Then
                    CO2 += (SBEMAuxFanNoMon / 1000) * (Auxiliary(0).FuelSource.CO2Factor)
                    CO2 += (SBEMAuxFanMon / 1000) * (Auxiliary(0).FuelSource.CO2Factor)
                End If
            End If
            Return CO2
        End Get
    End Property
    ''' <summary>
    ''' Same conversion as HeatingCO2, applied to the lighting items.
    ''' </summary>
    Public ReadOnly Property LightingCO2 As Single
        Get
            Dim CO2 As Single
            For Each rI As ResultItem In Lighting
                CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
            Next
            Return CO2
        End Get
    End Property
    ''' <summary>
    ''' Same conversion as HeatingCO2, applied to the equipment items; TotalC02 does not include
    ''' this figure.
    ''' </summary>
    Public ReadOnly Property EquipmentCO2 As Single
        Get
            Dim CO2 As Single
            For Each rI As ResultItem In Equipment
                CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
            Next
            Return CO2
        End Get
    End Property
    ''' <summary>
    ''' Subtracts instead of adding, so with non-negative values and factors the result is zero or
    ''' negative.
    ''' </summary>
    Public ReadOnly Property DisplacedElectricityCO2 As Single
        Get
            Dim CO2 As Single
            For Each rI As ResultItem In DisplacedElectricity
                CO2 -= (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
            Next
            Return CO2
        End Get
    End Property
    ''' <summary>
    ''' Sums the annual CO2 of heating, cooling and DHW; auxiliary by the same rules as
    ''' AuxiliaryCO2; the ancillary loads; and lighting. For an actual analysis it then subtracts
    ''' displaced electricity. The ancillary term is (fan + pump load) × FloorArea × factor with no
    ''' division by 1000, so 0.8 × 200 × 0.2 adds 32. That term reads Auxiliary(0) for every
    ''' analysis type, so Auxiliary must hold at least one item.
    ''' </summary>
    ReadOnly Property TotalC02(ByVal _type As EPCAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim CO2 As Single
            Dim pump As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("PumpCalc", False))
            Dim fan As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("FanCalc", False))

            'HEATING
            '-------
            For Each rI As ResultItem In Heating
                CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
            Next

            'COOLING
            '-------
            For Each rI As ResultItem In Cooling
                CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
            Next

            'DHW
            '---
            For Each rI As ResultItem In DHW
                CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
            Next

            'AUX
            '---
            If _type = EPCAnalysis.Reference Then
                CO2 += (SBEMAuxRef / 1000) * (Auxiliary(0).FuelSource.CO2Factor)
            Else
                For Each rI As ResultItem In Auxiliary
                    If fan And rI.ComponentType = ResultComponentType.Fan Or pump And rI.ComponentType = ResultComponentType.Pump Then
                        CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
                    End If
                Next
                If pump = False Then
                    CO2 += (SBEMAuxPumpNoMon / 1000) * (Auxiliary(0).FuelSource.CO2Factor)
                    CO2 += (SBEMAuxPumpMon / 1000) * (Auxiliary(0).FuelSource.CO2Factor)
                End If
                If fan = False Then
                    CO2 += (SBEMAuxFanNoMon / 1000) * (Auxiliary(0).FuelSource.CO2Factor)
                    CO2 += (SBEMAuxFanMon / 1000) * (Auxiliary(0).FuelSource.CO2Factor)
                End If
            End If

            'Auxiliary Parasitic (ancillary and standby)
            'Fuel source used is from Auxiliary(0).FuelSource.CO2Factor
            'Value is then multiplied by floor area
            'Needs to be added before lighting is added to total
            CO2 += (AncillaryFanLoad + AncillaryPumpLoad) * FloorArea * Auxiliary(0).FuelSource.CO2Factor

            'LIGHTING
            '---------
            For Each rI As ResultItem In Lighting
                CO2 += (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
            Next

            'DISPLACED ELECTRICITY
            '----------------------
            If _type = EPCAnalysis.Actual Then
                ' Displaced electricity lowers the total only for EPCAnalysis.Actual; every other
                ' analysis type ignores it.
                For Each rI As ResultItem In DisplacedElectricity
                    CO2 -= (rI.AnnualValue / 1000) * (rI.FuelSource.CO2Factor)
                Next
            End If
            Return CO2
        End Get
    End Property
    ''' <summary>
    ''' Returns the largest hourly value of ConsumptionByFuelSource for fs. SBEM and ancillary
    ''' figures are added only at the monthly or annual step, so they never affect this peak. A
    ''' result with no positive hour returns 0.
    ''' </summary>
    ReadOnly Property FuelSourcePeak(ByVal fs As IFuelSource) As Single
        Get
            Dim result As Single = 0
            Dim values() As Single = ConsumptionByFuelSource(fs, ResultTimeStepType.Hourly)
            For j = 0 To 8759
                If values(j) > result Then result = values(j)
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Writes the whole set to path as a comma-separated grid, with one result or demand item per
    ''' output column and one hour of the year per output row. The array is indexed (column, row):
    ''' column 0 carries labels and hour numbers, item columns start at 1 with their label, fuel,
    ''' CO2 factor and unit in rows 6-9, and the SBEM monthly block follows after one blank column.
    ''' Any failure is written to the console and rethrown.
    ''' </summary>
    Sub RawDataDump(ByVal path As String, ByVal name As String)
        Try
            'get total no of results columns
            Dim nCols As Integer = HeatingField.Count + CoolingField.Count + DHWField.Count + AuxiliaryField.Count + LightingField.Count + DisplacedElecField.Count + EquipmentField.Count + SolarPanelField.Count + DemandField.Count + 10
            ' Twenty header rows plus 8760 hours; hourly data fills rows 10 to 8769.
            Dim nRows As Integer = 20 + 365 * 24
            Dim w(nCols, nRows) As String
            Dim r As Integer
            r = 0
            w(0, 0) = name
            w(0, 1) = "Floor Area (m²)"
            w(1, 1) = FloorAreaField.ToString
            w(0, 2) = "Shell/Core Floor Area (m²)"
            w(1, 2) = ShellAndCoreFloorAreaField.ToString
            w(0, 4) = "*Auxiliary energy is as calculated by Tas (DSM) and is included for completeness.  It is not used in BRUKL generation.  See SBEM values for auxiliary values."
            w(0, 5) = "**SBEM Auxiliary values are only calculated on a monthly basis."
            ' r is still 0 here, so these labels and the hour numbers below fill column 0.
            w(r, 6) = "Data Type"
            w(r, 7) = "Fuel Type"
            w(r, 8) = "CO2 Factor"
            w(r, 9) = "Unit"
            ' Hour numbers start at 1 in row 10, level with each item's hour index 0, which is
            ' also written to row 10.
            For i = 1 To 365 * 24
                w(r, i + 9) = i.ToString
            Next
            r += 1

            Dim istr As String

            'HEATING: iterate through items in collection
            '--------------------------------------------
            For Each rI As ResultItem In HeatingField
                istr = ""
                ' A failed cast throws and is swallowed, as does reading Name when GetObject
                ' returns Nothing, so istr keeps the last name that could be read. If both casts
                ' succeed, the group name wins; if neither does, the plain label is used.
                Try
                    istr = CType(rI.GetObject, compBase).Name        'can call a named item
                Catch ex As Exception
                End Try
                Try
                    istr = CType(rI.GetObject, BaseGroup).Name       'or a group
                Catch ex As Exception
                End Try
                If istr <> "" Then
                    w(r, 6) = istr & " Heating Consumption"
                Else
                    w(r, 6) = "Heating Consumption"
                End If
                ' Commas in names become underscores, and culture-dependent decimal commas become
                ' dots, so that no value splits across two cells.
                w(r, 7) = rI.FuelSource.Name.Replace(",", "_")
                w(r, 8) = rI.FuelSource.CO2Factor.ToString().Replace(",", ".")
                w(r, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    w(r, i + 10) = rI.HourlyValues(i).ToString.Replace(",", ".")
                Next
                r += 1
            Next

            'COOLING: iterate through items in collection
            '--------------------------------------------
            For Each rI As ResultItem In CoolingField
                ' Unlike the heating loop, this cast is not wrapped, so an object that is not a
                ' compBase ends the whole dump through the outer handler. A Nothing object gives
                ' the plain label.
                Dim c As compBase = CType(rI.GetObject, compBase)
                If Not c Is Nothing Then
                    w(r, 6) = c.Name & " Cooling Consumption"
                Else
                    w(r, 6) = "Cooling Consumption"
                End If
                w(r, 7) = rI.FuelSource.Name.Replace(",", "_")
                w(r, 8) = rI.FuelSource.CO2Factor.ToString().Replace(",", ".")
                w(r, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    w(r, i + 10) = rI.HourlyValues(i).ToString.Replace(",", ".")
                Next
                r += 1
            Next

            'DHW: iterate through items in collection
            '----------------------------------------
            For Each rI As ResultItem In DHWField
                Dim c As compBase = CType(rI.GetObject, compBase)
                If Not c Is Nothing Then
                    w(r, 6) = c.Name & " DHW Consumption"
                Else
                    w(r, 6) = "DHW Consumption"
                End If
                w(r, 7) = rI.FuelSource.Name.Replace(",", "_")
                w(r, 8) = rI.FuelSource.CO2Factor.ToString().Replace(",", ".")
                w(r, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    w(r, i + 10) = rI.HourlyValues(i).ToString.Replace(",", ".")
                Next
                r += 1
            Next

            'AUXILIARY: iterate through items in collection
            '----------------------------------------------
            For Each rI As ResultItem In AuxiliaryField
                ' Auxiliary columns are labelled by component type and carry the asterisk that
                ' points to the note in row 4.
                w(r, 6) = "*Auxiliary: " & rI.ComponentType.ToString
                w(r, 7) = rI.FuelSource.Name.Replace(",", "_")
                w(r, 8) = rI.FuelSource.CO2Factor.ToString().Replace(",", ".")
                w(r, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    w(r, i + 10) = rI.HourlyValues(i).ToString.Replace(",", ".")
                Next
                r += 1
            Next

            'LIGHTING: iterate through items in collection
            '---------------------------------------------
            For Each rI As ResultItem In LightingField
                w(r, 6) = "Lighting"
                w(r, 7) = rI.FuelSource.Name.Replace(",", "_")
                w(r, 8) = rI.FuelSource.CO2Factor.ToString().Replace(",", ".")
                w(r, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    w(r, i + 10) = rI.HourlyValues(i).ToString.Replace(",", ".")
                Next
                r += 1
            Next

            'EQUIPMENT: iterate through items in collection
            '---------------------------------------------
            For Each rI As ResultItem In EquipmentField
                w(r, 6) = "Equipment"
                w(r, 7) = rI.FuelSource.Name.Replace(",", "_")
                w(r, 8) = rI.FuelSource.CO2Factor.ToString().Replace(",", ".")
                w(r, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    w(r, i + 10) = rI.HourlyValues(i).ToString.Replace(",", ".")
                Next
                r += 1
            Next

            'DISPLACED ELECTRICITY: iterate through items in collection
            '----------------------------------------------------------
            For Each rI As ResultItem In DisplacedElecField
                w(r, 6) = "Generated: " & rI.ComponentType.ToString
                w(r, 7) = rI.FuelSource.Name.Replace(",", "_")
                w(r, 8) = rI.FuelSource.CO2Factor.ToString().Replace(",", ".")
                w(r, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    w(r, i + 10) = rI.HourlyValues(i).ToString.Replace(",", ".")
                Next
                r += 1
            Next

            'SOLAR PANEL: iterate through items in collection
            '------------------------------------------------
            For Each rI As ResultItem In SolarPanelField
                w(r, 6) = "Generated: Solar Panel"
                ' Solar panel columns carry no fuel or CO2 factor; only their hourly values are
                ' written.
                w(r, 7) = "N/A"
                w(r, 8) = "N/A"
                w(r, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    w(r, i + 10) = rI.HourlyValues(i).ToString.Replace(",", ".")
                Next
                r += 1
            Next

            'DEMAND: iterate through items in collection
            '-------------------------------------------
            For Each dI As DemandItem In DemandField
                ' Demand columns are labelled by the item's Type and, like solar panels, carry no
                ' fuel or factor.
                w(r, 6) = "Demand: " & dI.Type.ToString
                w(r, 7) = "N/A"
                w(r, 8) = "N/A"
                w(r, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    w(r, i + 10) = dI.HourlyValues(i).ToString.Replace(",", ".")
                Next
                r += 1
            Next

            'AUXILIARY: SBEM values added by instance
            '----------------------------------------
            r += 1
            ' r was advanced once more just before this, leaving an empty column between the
            ' hourly data and the SBEM block. This header column puts the month names in rows 10
            ' to 21, level with the monthly values in the columns beside it.
            w(r, 6) = "**SBEM Calculated Auxiliary"
            w(r, 7) = "Fuel Type"
            w(r, 8) = "CO2 Factor"
            w(r, 9) = "Unit"
            w(r, 10) = "Jan"
            w(r, 11) = "Feb"
            w(r, 12) = "Mar"
            w(r, 13) = "Apr"
            w(r, 14) = "May"
            w(r, 15) = "Jun"
            w(r, 16) = "Jul"
            w(r, 17) = "Aug"
            w(r, 18) = "Sep"
            w(r, 19) = "Oct"
            w(r, 20) = "Nov"
            w(r, 21) = "Dec"
            r += 1
            w(r, 6) = "SBEM Fans"
            ' First throws on an empty Auxiliary collection. The outer handler then logs and
            ' rethrows, and since the writer is not yet open, no file is written.
            w(r, 7) = AuxiliaryField.First.FuelSource.Name.Replace(",", "_")
            w(r, 8) = AuxiliaryField.First.FuelSource.CO2Factor.ToString().Replace(",", ".")
            w(r, 9) = "Wh"
            For i = 0 To 11
                Try
                    ' Each month shows the raw unmonitored value plus the raw monitored value at i
                    ' + 12, without the 0.95 factor that SBEMMonthlyAuxFanMon applies. A list
                    ' shorter than 24 makes the sum throw, and the cell shows a dash.
                    w(r, i + 10) = (SBEMAuxFanField(i) + SBEMAuxFanField(i + 12)).ToString.Replace(",", ".")
                Catch ex As Exception
                    w(r, i + 10) = "-"
                End Try
            Next
            r += 1
            w(r, 6) = "SBEM Pumps"
            w(r, 7) = AuxiliaryField.First.FuelSource.Name.Replace(",", "_")
            w(r, 8) = AuxiliaryField.First.FuelSource.CO2Factor.ToString().Replace(",", ".")
            w(r, 9) = "Wh"
            For i = 0 To 11
                Try
                    ' Same raw sum for pumps, with a dash for any month the list cannot supply.
                    w(r, i + 10) = (SBEMAuxPumpField(i) + SBEMAuxPumpField(i + 12)).ToString.Replace(",", ".")
                Catch ex As Exception
                    w(r, i + 10) = "-"
                End Try
            Next
            r += 1
            w(r, 6) = "SBEM Reference"
            w(r, 7) = AuxiliaryField.First.FuelSource.Name.Replace(",", "_")
            w(r, 8) = AuxiliaryField.First.FuelSource.CO2Factor.ToString().Replace(",", ".")
            w(r, 9) = "Wh"
            For i = 0 To 11
                Try
                    ' Reference months are written as stored; a month the list cannot supply
                    ' becomes a dash.
                    w(r, i + 10) = SBEMAuxRefField(i).ToString.Replace(",", ".")
                Catch ex As Exception
                    w(r, i + 10) = "-"
                End Try
            Next

            'write all values in array out to file
            '-------------------------------------
            Dim sw As IO.StreamWriter
            ' This StreamWriter constructor creates or overwrites the file at path and writes
            ' UTF-8.
            sw = New IO.StreamWriter(path)
            ' The outer loop walks the second array index and the inner loop the first, so
            ' everything filled under one first index comes out as one column. Every cell is
            ' followed by a comma, including the last in each row, then CRLF.
            For c = 0 To nRows
                For rw = 0 To nCols
                    sw.Write(w(rw, c) & ",")
                Next
                sw.Write(vbCrLf)
            Next
            sw.Close()

        Catch ex As Exception
            Console.WriteLine("dump failed: " & ex.Message)
            ' Throw without an argument passes the original exception and stack trace on to the
            ' caller.
            Throw
        End Try

    End Sub

    '*******************
    'IXMLSERIALISE STUFF
    '*******************
    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        'the rest are dealt with automatically by the serialisation engine
        '----------------------------------------------------------------
        node.Serialise(Of ResultItem)("Heating", HeatingField)
        ' Each collection is written under a fixed name. The displaced electricity list uses
        ' "DisplacedElec", not its property name DisplacedElectricity.
        node.Serialise(Of ResultItem)("Cooling", CoolingField)
        node.Serialise(Of ResultItem)("DHW", DHWField)
        node.Serialise(Of ResultItem)("Auxiliary", AuxiliaryField)
        node.Serialise(Of ResultItem)("Lighting", LightingField)
        node.Serialise(Of ResultItem)("DisplacedElec", DisplacedElecField)
        node.Serialise(Of ResultItem)("Equipment", EquipmentField)
        node.Serialise(Of ResultItem)("SolarPanel", SolarPanelField)
        node.Serialise(Of DemandItem)("Demand", DemandField)


        ' The SBEM lists are passed whole, at whatever length they currently hold.
        node.Serialise("SBEMAuxFan", SBEMAuxFanField)
        node.Serialise("SBEMAuxPump", SBEMAuxPumpField)
        node.Serialise("SBEMAuxRef", SBEMAuxRefField)

        ' The ancillary loads are serialised here even though the copy constructor does not carry
        ' them over.
        node.Serialise("AncillaryFanLoad", AncillaryFanLoadField)
        node.Serialise("AncillaryPumpLoad", AncillaryPumpLoadField)

        node.Serialise("FloorArea", FloorAreaField)
        node.Serialise("ShellAndCoreFloorArea", ShellAndCoreFloorAreaField)

        node.Serialise(Of FileDetails)("BRUKLPDF", BRUKLPDFField)
        node.Serialise(Of FileDetails)("BRUKL2", BRUKL2Field)
        node.Serialise(Of FileDetails)("BRUKLLOG", BRUKLLOGField)
        node.Serialise(Of FileDetails)("BRUKLERR", BRUKLERRField)
        node.Serialise(Of FileDetails)("EquivalentSFPFile", EquivalentSFPFileField)
        node.Serialise(Of FileDetails)("EPCPDF", EPCPDFField)
        node.Serialise(Of FileDetails)("EPCRECPDF", EPCRECPDFField)
        node.Serialise(Of FileDetails)("EPCSRECPDF", EPCSRECPDFField)
        node.Serialise(Of FileDetails)("EPCEPCWPDF", EPCEPCWPDFField)
        node.Serialise(Of FileDetails)("EPCERR", EPCERRField)
        node.Serialise(Of FileDetails)("EPCLOG", EPCLOGField)
        ' Written from its Double field, so the stored value is narrowed to Single only if it was
        ' set through the AnnualNotionalPV property.
        node.Serialise("AnnualNotionalPV", AnnualNotionalPVField)

    End Sub

End Class

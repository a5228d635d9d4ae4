' Holds the results of one simulation run: per-item energy series grouped by end use (heating,
' cooling, hot water, auxiliary, lighting, displaced electricity, equipment, solar panel, demand),
' monthly SBEM auxiliary figures, floor areas and the paths of the report files the run produced.
' The aggregate readers (GetPeak, ConsumptionByFuelSource, the CO2 properties, FuelSourcePeak) all
' sum over the same collections. Several of them read the "PumpCalc" and "FanCalc" per-user
' registry flags to choose between the item-level auxiliary values and the SBEM monthly lists.
' SetSBEMAuxFan, SetSBEMAuxPump and SetSBEMAuxRef must be called first, or the SBEM terms add
' nothing. RawDataDump writes everything to a CSV file, and Serialise writes everything to an XML
' node.
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports TPDx

''' <summary>
''' The ComClass attribute exposes the class to COM under the three GUID constants declared below,
''' so COM clients find it by those identifiers.
''' </summary>
<ComClass(ResultSet.ClassId, ResultSet.InterfaceId, ResultSet.EventsId)>
Public Class ResultSet
    Implements IXmlSerialise

#Region "IXmlSerialise Stuff"
    ''' <summary>
    ''' Empties only the nine end-use and demand collections. The SBEM monthly lists, the ancillary
    ''' loads, the floor areas and the file details keep their current values.
    ''' </summary>
    Public Sub Clear()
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
    ''' <summary>
    ''' The field initialisers already create empty collections, so the Clear call here leaves the
    ''' same empty state.
    ''' </summary>
    Public Sub New()
        Clear()
    End Sub
    ''' <summary>
    ''' Copy constructor. It deep-copies every item through the item copy constructors, passing fsrc
    ''' so each copied item can be given a fuel source from that map. The copied ResultItems are
    ''' compared by reference in ConsumptionByFuelSource, so the map has to point at the FuelSource
    ''' instances the new run will later pass in. Report file paths are rebuilt against the run
    ''' directory of parent.
    ''' </summary>
    Public Sub New(ByVal toCopy As ResultSet, ByVal parent As Run, ByVal fsrc As Dictionary(Of FuelSource, FuelSource))
        ' Each item is rebuilt rather than shared, so changing the copy's hourly data cannot
        ' change the source ResultSet's items.
        For Each ri As ResultItem In toCopy.Heating
            Dim newI As New ResultItem(ri, fsrc)
            Heating.Add(newI)
        Next
        For Each ri As ResultItem In toCopy.Cooling
            Dim newI As New ResultItem(ri, fsrc)
            Cooling.Add(newI)
        Next
        For Each ri As ResultItem In toCopy.DHW
            Dim newI As New ResultItem(ri, fsrc)
            DHW.Add(newI)
        Next
        For Each ri As ResultItem In toCopy.Auxiliary
            Dim newI As New ResultItem(ri, fsrc)
            Auxiliary.Add(newI)
        Next
        For Each ri As ResultItem In toCopy.Lighting
            Dim newI As New ResultItem(ri, fsrc)
            Lighting.Add(newI)
        Next
        For Each ri As ResultItem In toCopy.DisplacedElectricity
            Dim newI As New ResultItem(ri, fsrc)
            DisplacedElectricity.Add(newI)
        Next
        For Each ri As ResultItem In toCopy.Equipment
            Dim newI As New ResultItem(ri, fsrc)
            Equipment.Add(newI)
        Next
        For Each ri As ResultItem In toCopy.SolarPanel
            Dim newI As New ResultItem(ri, fsrc)
            SolarPanel.Add(newI)
        Next
        ' Demand items use their own copy constructor but receive the same fuel source map.
        For Each di As DemandItem In toCopy.Demand
            Dim newI As New DemandItem(di, fsrc)
            Demand.Add(newI)
        Next
        ' Lists that are Nothing on the source are skipped, so the copy keeps its own empty list.
        ' Otherwise each list is cleared and refilled in order, which keeps the 24-value fan and
        ' pump layout (unimproved months, then improved months) intact.
        If (Not toCopy.SBEMAuxFanField Is Nothing) Then
            SBEMAuxFanField.Clear()
            For Each f As Double In toCopy.SBEMAuxFanField
                SBEMAuxFanField.Add(f)
            Next
        End If
        If (Not toCopy.SBEMAuxPumpField Is Nothing) Then
            SBEMAuxPumpField.Clear()
            For Each f As Double In toCopy.SBEMAuxPumpField
                SBEMAuxPumpField.Add(f)
            Next
        End If
        If (Not toCopy.SBEMAuxRefField Is Nothing) Then
            SBEMAuxRefField.Clear()
            For Each f As Double In toCopy.SBEMAuxRefField
                SBEMAuxRefField.Add(f)
            Next
        End If
        ' Plain Double values are copied by value.
        FloorArea = toCopy.FloorArea
        ShellAndCoreFloorArea = toCopy.ShellAndCoreFloorArea
        AncillaryFanLoad = toCopy.AncillaryFanLoad
        AncillaryPumpLoad = toCopy.AncillaryPumpLoad
        ' Only the file name of each report is kept, and it is placed under parent.RunDirectory. A
        ' source path of a\old\x.pdf with run directory c\new becomes c\new\x.pdf. A Nothing
        ' FileDetails on the source would throw here.
        BRUKLPDF = New FileDetails(parent.RunDirectory + "\" + toCopy.BRUKLPDF.FileName)
        BRUKL2 = New FileDetails(parent.RunDirectory + "\" + toCopy.BRUKL2.FileName)
        BRUKLLOG = New FileDetails(parent.RunDirectory + "\" + toCopy.BRUKLLOG.FileName)
        BRUKLERR = New FileDetails(parent.RunDirectory + "\" + toCopy.BRUKLERR.FileName)
        EquivalentSFPFile = New FileDetails(parent.RunDirectory + "\" + toCopy.EquivalentSFPFile.FileName)
        EPCPDF = New FileDetails(parent.RunDirectory + "\" + toCopy.EPCPDF.FileName)
        EPCRECPDF = New FileDetails(parent.RunDirectory + "\" + toCopy.EPCRECPDF.FileName)
        EPCSRECPDF = New FileDetails(parent.RunDirectory + "\" + toCopy.EPCSRECPDF.FileName)
        EPCEPCWPDF = New FileDetails(parent.RunDirectory + "\" + toCopy.EPCEPCWPDF.FileName)
        EPCERR = New FileDetails(parent.RunDirectory + "\" + toCopy.EPCERR.FileName)
        EPCLOG = New FileDetails(parent.RunDirectory + "\" + toCopy.EPCLOG.FileName)
    End Sub
#End Region

    ''' <summary>
    ''' These fixed COM identifiers must stay unchanged for already-registered COM clients to keep
    ''' resolving the class.
    ''' </summary>
    Public Const ClassId As String = "3e2872c1-b253-4fe0-886a-280e308461dc"
    Public Const InterfaceId As String = "a5805cc6-5737-4e48-898a-bf9046e00d76"
    Public Const EventsId As String = "705563cd-2f40-47e5-877e-6e58be27320c"

    ''' <summary>
    ''' Each end-use collection holds one ResultItem per contributing item. Every reader below
    ''' expects HourlyValues to hold at least 8760 entries.
    ''' </summary>
    Private HeatingField As New Collection(Of ResultItem)
    Private CoolingField As New Collection(Of ResultItem)
    Private DHWField As New Collection(Of ResultItem)
    Private AuxiliaryField As New Collection(Of ResultItem)
    Private LightingField As New Collection(Of ResultItem)
    Private DisplacedElecField As New Collection(Of ResultItem)
    Private EquipmentField As New Collection(Of ResultItem)
    Private SolarPanelField As New Collection(Of ResultItem)
    Private DemandField As New Collection(Of DemandItem)
    ''' <summary>
    ''' The fan and pump lists hold 24 values once set (indices 0 to 11 unimproved months, 12 to 23
    ''' improved months). The reference list holds 12 monthly values. All values are stored as
    ''' Double.
    ''' </summary>
    Private SBEMAuxFanField As New Collection(Of Double)
    Private SBEMAuxPumpField As New Collection(Of Double)
    Private SBEMAuxRefField As New Collection(Of Double)
    ''' <summary>
    ''' Ancillary loads per unit floor area. The readers scale them by FloorArea, which is 1000
    ''' times larger in ConsumptionByFuelSource than in TotalC02.
    ''' </summary>
    Private AncillaryFanLoadField As Double
    Private AncillaryPumpLoadField As Double
    Private FloorAreaField As Double
    Private ShellAndCoreFloorAreaField As Double
    ''' <summary>
    ''' File details for the compliance and certificate outputs. The copy constructor re-roots them
    ''' under a run directory, and Serialise writes each under its own element name.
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
    ''' Held as a Double but exposed through a Single property.
    ''' </summary>
    Private AnnualNotionalPVField As Double = 0

    ''' <summary>
    ''' Annual Notional PV Estimation (kWp)
    ''' </summary>
    Public Property AnnualNotionalPV As Single
        Get
            ' Narrowed to Single on read, so precision beyond single precision is lost.
            Return AnnualNotionalPVField
        End Get
        Set(ByVal value As Single)
            AnnualNotionalPVField = value
        End Set
    End Property

    ''' <summary>
    ''' The file detail properties below are plain get/set wrappers over their fields.
    ''' </summary>
    Public Property EPCLOG() As FileDetails
        Get
            Return EPCLOGField
        End Get
        Set(ByVal value As FileDetails)
            EPCLOGField = value
        End Set
    End Property
    Public Property EPCERR() As FileDetails
        Get
            Return EPCERRField
        End Get
        Set(ByVal value As FileDetails)
            EPCERRField = value
        End Set
    End Property
    Public Property EPCEPCWPDF() As FileDetails
        Get
            Return EPCEPCWPDFField
        End Get
        Set(ByVal value As FileDetails)
            EPCEPCWPDFField = value
        End Set
    End Property
    Public Property EPCSRECPDF() As FileDetails
        Get
            Return EPCSRECPDFField
        End Get
        Set(ByVal value As FileDetails)
            EPCSRECPDFField = value
        End Set
    End Property
    Public Property EPCRECPDF() As FileDetails
        Get
            Return EPCRECPDFField
        End Get
        Set(ByVal value As FileDetails)
            EPCRECPDFField = value
        End Set
    End Property
    Public Property EPCPDF() As FileDetails
        Get
            Return EPCPDFField
        End Get
        Set(ByVal value As FileDetails)
            EPCPDFField = value
        End Set
    End Property
    Public Property BRUKLPDF() As FileDetails
        Get
            Return BRUKLPDFField
        End Get
        Set(ByVal value As FileDetails)
            BRUKLPDFField = value
        End Set
    End Property

    Public Property BRUKL2() As FileDetails
        Get
            Return BRUKL2Field
        End Get
        Set(ByVal value As FileDetails)
            BRUKL2Field = value
        End Set
    End Property

    Public Property BRUKLLOG() As FileDetails
        Get
            Return BRUKLLOGField
        End Get
        Set(ByVal value As FileDetails)
            BRUKLLOGField = value
        End Set
    End Property

    Public Property BRUKLERR() As FileDetails
        Get
            Return BRUKLERRField
        End Get
        Set(ByVal value As FileDetails)
            BRUKLERRField = value
        End Set
    End Property

    Public Property EquivalentSFPFile() As FileDetails
        Get
            Return EquivalentSFPFileField
        End Get
        Set(ByVal value As FileDetails)
            EquivalentSFPFileField = value
        End Set
    End Property

    ''' <summary>
    ''' Floor area used as the multiplier for the ancillary loads in ConsumptionByFuelSource and
    ''' TotalC02, and written to the second row of the dump.
    ''' </summary>
    Public Property FloorArea() As Double
        Get
            Return FloorAreaField
        End Get
        Set(ByVal value As Double)
            FloorAreaField = value
        End Set
    End Property
    Public Property ShellAndCoreFloorArea() As Double
        Get
            Return ShellAndCoreFloorAreaField
        End Get
        Set(ByVal value As Double)
            ShellAndCoreFloorAreaField = value
        End Set
    End Property


    ''' <summary>
    ''' Each collection property returns the live collection, not a copy, so callers add and remove
    ''' items directly and every aggregate reads those changes.
    ''' </summary>
    Public ReadOnly Property Heating() As Collection(Of ResultItem)
        Get
            Return HeatingField
        End Get
    End Property
    Public ReadOnly Property Cooling() As Collection(Of ResultItem)
        Get
            Return CoolingField
        End Get
    End Property
    Public ReadOnly Property DHW() As Collection(Of ResultItem)
        Get
            Return DHWField
        End Get
    End Property
    Public ReadOnly Property Auxiliary() As Collection(Of ResultItem)
        Get
            Return AuxiliaryField
        End Get
    End Property
    Public ReadOnly Property Lighting() As Collection(Of ResultItem)
        Get
            Return LightingField
        End Get
    End Property
    Public ReadOnly Property DisplacedElectricity() As Collection(Of ResultItem)
        Get
            Return DisplacedElecField
        End Get
    End Property
    Public ReadOnly Property Equipment() As Collection(Of ResultItem)
        Get
            Return EquipmentField
        End Get
    End Property
    Public ReadOnly Property SolarPanel() As Collection(Of ResultItem)
        Get
            Return SolarPanelField
        End Get
    End Property

    Public ReadOnly Property Demand() As Collection(Of DemandItem)
        Get
            Return DemandField
        End Get
    End Property
    ''' <summary>
    ''' Set fan unimproved 
    ''' </summary>
    ''' <param name="vals">
    ''' Array of values of dimension 24, first 12 not improved, second 12 improved
    ''' </param>
    ''' <remarks>call with sbem data</remarks>
    Public Sub SetSBEMAuxFan(ByVal vals As Single())
        ' Clears and then copies exactly 24 values, widening each Single to Double. A shorter
        ' array throws after the Clear and leaves a partly filled list. Entries past index 23 are
        ' ignored.
        SBEMAuxFanField.Clear()
        For i As Integer = 0 To 23
            SBEMAuxFanField.Add(vals(i))
        Next
    End Sub
    ''' <summary>
    ''' Set pump unimproved 
    ''' </summary>
    ''' <param name="vals">
    ''' Array of values of dimension 24, first 12 not improved, second 12 improved
    ''' </param>
    ''' <remarks>call with sbem data</remarks>
    Public Sub SetSBEMAuxPump(ByVal vals As Single())
        ' Same layout and failure behaviour as SetSBEMAuxFan, applied to the pump list.
        SBEMAuxPumpField.Clear()
        For i As Integer = 0 To 23
            SBEMAuxPumpField.Add(vals(i))
        Next
    End Sub

    ''' <summary>
    ''' Set monthly auxiliary load without improvement 
    ''' </summary>
    ''' <param name="vals">Array contains 12 values January to December</param>
    ''' <remarks>call with sbem data</remarks>
    Public Sub SetSBEMAuxRef(ByVal vals As Single())
        ' Copies the first 12 values as January to December. A shorter array throws partway and
        ' leaves a partial list.
        SBEMAuxRefField.Clear()
        For i As Integer = 0 To 11
            SBEMAuxRefField.Add(vals(i))
        Next
    End Sub

    ''' <summary>
    ''' Auxiliary Fan Unimproved Load for the year (Wh)
    ''' </summary>
    Public ReadOnly Property SBEMAuxFanNoMon() As Double
        Get
            ' Returns 0 only when the list is empty. If the list has values, it sums indices 0 to
            ' 11 through the monthly getter, so it works with 12 or more entries.
            Dim accumulator As Double = 0
            If (SBEMAuxFanField.Count = 0) Then
                Return accumulator
            End If
            For m As Integer = 0 To 11
                accumulator = accumulator + SBEMMonthlyAuxFanNoMon(m)
            Next
            Return accumulator
        End Get
    End Property
    ''' <summary>
    ''' Auxiliary Fan Improved Load for the year (Wh)
    ''' </summary>
    Public ReadOnly Property SBEMAuxFanMon() As Double
        Get
            Dim accumulator As Double = 0
            ' The improved total needs all 24 values. With any other count it returns 0 rather
            ' than reading past the unimproved half.
            If (SBEMAuxFanField.Count <> 24) Then
                Return accumulator
            Else
                For m = 0 To 11
                    accumulator = accumulator + SBEMMonthlyAuxFanMon(m)
                Next
                Return accumulator
            End If
        End Get
    End Property
    Public Property SBEMMonthlyAuxFanNoMon(ByVal month As Integer) As Double
        Get
            ' Month is a zero-based index (0 is January) straight into the list, with no count
            ' check. An empty list throws.
            Return SBEMAuxFanField(month)
        End Get
        Set(ByVal value As Double)
            SBEMAuxFanField(month) = value
        End Set
    End Property
    Public Property SBEMMonthlyAuxFanMon(ByVal month As Integer) As Double
        Get
            If (SBEMAuxFanField.Count <> 24) Then
                Return 0
            Else
                ' The improved half is read at month+12 and scaled by 0.95. For example, a stored
                ' 200 Wh for January (index 12) returns 190 Wh. The setter stores the raw value,
                ' so the scaling applies on every read.
                Return SBEMAuxFanField(month + 12) * (1 - 0.05)
            End If
        End Get
        Set(ByVal value As Double)
            ' Writes the improved value for the month at index month+12 without scaling. This
            ' needs the 24-entry layout already in place, or the indexer throws.
            SBEMAuxFanField(month + 12) = value
        End Set
    End Property

    ''' <summary>
    ''' Auxiliary Pump Unimproved Load for the year (Wh)
    ''' </summary>
    Public ReadOnly Property SBEMAuxPumpNoMon() As Double
        Get
            ' Pump counterpart of SBEMAuxFanNoMon: 0 for an empty list, otherwise the sum of
            ' months 0 to 11.
            Dim accumulator As Double = 0
            If (SBEMAuxPumpField.Count = 0) Then
                Return accumulator
            End If
            For m As Integer = 0 To 11
                accumulator = accumulator + SBEMMonthlyAuxPumpNoMon(m)
            Next
            Return accumulator
        End Get
    End Property
    ''' <summary>
    ''' Auxiliary Pump Improved Load for the year (Wh)
    ''' </summary>
    Public ReadOnly Property SBEMAuxPumpMon() As Double
        Get
            Dim accumulator As Double = 0
            ' As with fans, the improved annual total is 0 unless all 24 pump values are present.
            ' Each month goes through the 0.95 scaling.
            If (SBEMAuxPumpField.Count <> 24) Then
                Return accumulator
            Else
                For m = 0 To 11
                    accumulator = accumulator + SBEMMonthlyAuxPumpMon(m)
                Next
                Return accumulator
            End If
        End Get
    End Property
    Public Property SBEMMonthlyAuxPumpNoMon(ByVal month As Integer) As Double
        Get
            Return SBEMAuxPumpField(month)
        End Get
        Set(ByVal value As Double)
            SBEMAuxPumpField(month) = value
        End Set
    End Property
    Public Property SBEMMonthlyAuxPumpMon(ByVal month As Integer) As Double
        Get
            If (SBEMAuxPumpField.Count <> 24) Then
                Return 0
            Else
                ' With 24 values, a stored 100 Wh at index month+12 is read as 95 Wh.
                Return SBEMAuxPumpField(month + 12) * (1 - 0.05)
            End If
        End Get
        Set(ByVal value As Double)
            SBEMAuxPumpField(month + 12) = value
        End Set
    End Property


    ''' <summary>
    ''' Reference Level Auxiliary Consumption for the year
    ''' </summary>
    Public ReadOnly Property SBEMAuxRef() As Double
        Get
            ' Reference annual total is the unscaled sum of the 12 monthly values. It is 0 when
            ' the list is empty, and it throws if the list has between 1 and 11 entries.
            Dim accumulator As Double = 0
            If (SBEMAuxRefField.Count = 0) Then
                Return accumulator
            End If
            For m As Integer = 0 To 11
                accumulator = accumulator + SBEMAuxRefField(m)
            Next
            Return accumulator
        End Get
    End Property
    Public Property SBEMMonthlyAuxRef(ByVal month As Integer) As Double
        Get
            ' Zero-based month index straight into the reference list, with no bounds guard.
            Return SBEMAuxRefField(month)
        End Get
        Set(ByVal value As Double)
            SBEMAuxRefField(month) = value
        End Set
    End Property

    ''' <summary>
    ''' Ancillary fan and pump loads are stored as given. Their scaling happens only in the
    ''' consumption and CO2 readers.
    ''' </summary>
    Public Property AncillaryFanLoad() As Double
        Get
            Return AncillaryFanLoadField
        End Get
        Set(ByVal value As Double)
            AncillaryFanLoadField = value
        End Set
    End Property

    Public Property AncillaryPumpLoad() As Double
        Get
            Return AncillaryPumpLoadField
        End Get
        Set(ByVal value As Double)
            AncillaryPumpLoadField = value
        End Set
    End Property


    ''' <summary>
    ''' Works out and returns the peak consumption for a type of results
    ''' </summary>
    ''' <param name="type">1=heating,2=cooling,3=dhw,4=auxiliary,5=lighting,6=displaced,7=equipment,8=solar panel</param>
    Public Function GetPeak(ByVal type As Integer) As Single
        ' Sums the hourly values of every item in the chosen category hour by hour, then returns
        ' the largest hourly total. Two heating items with 3 and 4 Wh at hour 100 give 7 there; if
        ' no other hour beats that, the result is 7. The peak starts at 0, so an empty category, a
        ' type outside 1 to 8, or all-negative totals return 0.
        Dim peak As Single = 0
        Dim tots(8759) As Single
        For i As Integer = 0 To 8759
            tots(i) = 0
        Next
        ' Each case uses the same summing loop. Only the collection read differs.
        Select Case type
            Case 1
                For Each ri As ResultItem In Heating
                    Dim hvals As Single() = ri.HourlyValues
                    For j As Integer = 0 To 8759
                        tots(j) += hvals(j)
                    Next
                Next
            Case 2
                For Each ri As ResultItem In Cooling
                    Dim hvals As Single() = ri.HourlyValues
                    For j As Integer = 0 To 8759
                        tots(j) += hvals(j)
                    Next
                Next
            Case 3
                For Each ri As ResultItem In DHW
                    Dim hvals As Single() = ri.HourlyValues
                    For j As Integer = 0 To 8759
                        tots(j) += hvals(j)
                    Next
                Next
            Case 4
                For Each ri As ResultItem In Auxiliary
                    Dim hvals As Single() = ri.HourlyValues
                    For j As Integer = 0 To 8759
                        tots(j) += hvals(j)
                    Next
                Next
            Case 5
                For Each ri As ResultItem In Lighting
                    Dim hvals As Single() = ri.HourlyValues
                    For j As Integer = 0 To 8759
                        tots(j) += hvals(j)
                    Next
                Next
            Case 6
                For Each ri As ResultItem In DisplacedElectricity
                    Dim hvals As Single() = ri.HourlyValues
                    For j As Integer = 0 To 8759
                        tots(j) += hvals(j)
                    Next
                Next
            Case 7
                For Each ri As ResultItem In Equipment
                    Dim hvals As Single() = ri.HourlyValues
                    For j As Integer = 0 To 8759
                        tots(j) += hvals(j)
                    Next
                Next
            Case 8
                For Each ri As ResultItem In SolarPanel
                    Dim hvals As Single() = ri.HourlyValues
                    For j As Integer = 0 To 8759
                        tots(j) += hvals(j)
                    Next
                Next
        End Select
        ' Scans all 8760 summed hours for the maximum. Ties keep the first value found, which is
        ' the same number anyway.
        For j As Integer = 0 To 8759
            If (tots(j) > peak) Then peak = tots(j)
        Next
        Return peak
    End Function

    ''' <summary>
    ''' Works out and returns the set of data for a particular fuel source and timestep
    ''' </summary>
    ''' <remarks>In terms of where the data comes from, Lighting, Displacement and Auxiliary energy lose the distinction of what the energy is being used for.</remarks>
    Public ReadOnly Property ConsumptionByFuelSource(ByVal fs As FuelSource, ByVal timestep As ResultTimeStepType) As Single()
        Get
            ' Sums the values of one fuel source over heating, cooling, DHW, auxiliary, lighting
            ' and displaced electricity at the requested resolution. Equipment and solar panel
            ' items are not read. Displaced electricity is added, not subtracted. The result array
            ' has 8760, 365, 53, 12 or 1 entries for hourly, daily, weekly, monthly or annual.
            Dim vals As Single() = Nothing
            ' The per-user registry flags default to False when absent. True means the auxiliary
            ' items' own pump or fan values are used. False means the SBEM monthly lists stand in
            ' for them on the monthly and annual paths.
            Dim ptag As Boolean = Application.UserAppDataRegistry.GetValue("PumpCalc", False)
            Dim ftag As Boolean = Application.UserAppDataRegistry.GetValue("FanCalc", False)

            ' ReDim already zero-fills numeric arrays, so the explicit loops only restate that
            ' starting state. Any timestep outside these five leaves vals as Nothing.
            Select Case timestep
                Case ResultTimeStepType.Hourly
                    ReDim vals(8759)
                    For i As Integer = 0 To 8759
                        vals(i) = 0
                    Next
                Case ResultTimeStepType.Daily
                    ReDim vals(364)
                    For i As Integer = 0 To 364
                        vals(i) = 0
                    Next
                Case ResultTimeStepType.Weekly
                    ReDim vals(52)
                    For i As Integer = 0 To 52
                        vals(i) = 0
                    Next
                Case ResultTimeStepType.Monthly
                    ReDim vals(11)
                    For i As Integer = 0 To 11
                        vals(i) = 0
                    Next
                Case ResultTimeStepType.Annual
                    ReDim vals(0)
                    vals(0) = 0
            End Select

            ' Fuel sources are matched with Is, by object identity. An equal but separate
            ' FuelSource instance matches no items.
            For Each ri As ResultItem In Heating
                If (ri.FuelSource Is fs) Then
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim temp = ri.HourlyValues
                            For i As Integer = 0 To 8759
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim temp = ri.DailyValues
                            For i As Integer = 0 To 364
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim temp = ri.WeeklyValues
                            For i As Integer = 0 To 52
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim temp = ri.MonthlyValues
                            For i As Integer = 0 To 11
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Annual
                            vals(0) += ri.AnnualValue
                    End Select
                End If
            Next

            For Each ri As ResultItem In Cooling
                If (ri.FuelSource Is fs) Then
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim temp = ri.HourlyValues
                            For i As Integer = 0 To 8759
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim temp = ri.DailyValues
                            For i As Integer = 0 To 364
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim temp = ri.WeeklyValues
                            For i As Integer = 0 To 52
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim temp = ri.MonthlyValues
                            For i As Integer = 0 To 11
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Annual
                            vals(0) += ri.AnnualValue
                    End Select
                End If
            Next

            For Each ri As ResultItem In DHW
                If (ri.FuelSource Is fs) Then
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim temp = ri.HourlyValues
                            For i As Integer = 0 To 8759
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim temp = ri.DailyValues
                            For i As Integer = 0 To 364
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim temp = ri.WeeklyValues
                            For i As Integer = 0 To 52
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim temp = ri.MonthlyValues
                            For i As Integer = 0 To 11
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Annual
                            vals(0) += ri.AnnualValue
                    End Select
                End If
            Next

            For Each ri As ResultItem In Auxiliary
                If (ri.FuelSource Is fs) Then
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim temp = ri.HourlyValues
                            For i As Integer = 0 To 8759
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim temp = ri.DailyValues
                            For i As Integer = 0 To 364
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim temp = ri.WeeklyValues
                            For i As Integer = 0 To 52
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim temp = ri.MonthlyValues
                            For i As Integer = 0 To 11
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Annual
                            ' For the annual total only, auxiliary items count just when they are
                            ' Pump or Fan and the matching flag is set. Other component types add
                            ' nothing to the annual figure, though they still add to the hourly,
                            ' daily, weekly and monthly sums.
                            Select Case ri.ComponentType
                                Case ResultComponentType.Pump
                                    If (ptag) Then
                                        vals(0) += ri.AnnualValue
                                    End If
                                Case ResultComponentType.Fan
                                    If (ftag) Then
                                        vals(0) += ri.AnnualValue
                                    End If
                            End Select
                    End Select
                End If
            Next
            ' The SBEM terms are tied to the fuel source of the first auxiliary item. The Count
            ' check is evaluated before AndAlso reaches Auxiliary(0), so an empty collection never
            ' indexes. Hourly, daily and weekly results get no SBEM contribution.
            If (Not ptag) And Auxiliary.Count > 0 AndAlso Auxiliary(0).FuelSource Is fs Then
                Select Case timestep
                    Case ResultTimeStepType.Monthly
                        For i As Integer = 0 To 11
                            ' Each month adds the unimproved plus the scaled improved value. For
                            ' example, unimproved January 100 Wh and stored improved 200 Wh give
                            ' 100 + 190 = 290 Wh.
                            If SBEMAuxPumpField.Count > 0 Then vals(i) += SBEMMonthlyAuxPumpMon(i) + SBEMMonthlyAuxPumpNoMon(i)
                        Next
                    Case ResultTimeStepType.Annual
                        vals(0) += SBEMAuxPumpMon + SBEMAuxPumpNoMon
                End Select
            End If

            ' Fan counterpart of the pump block, keyed on the FanCalc flag instead of PumpCalc.
            If (Not ftag) And Auxiliary.Count > 0 AndAlso Auxiliary(0).FuelSource Is fs Then
                Select Case timestep
                    Case ResultTimeStepType.Monthly
                        For i As Integer = 0 To 11
                            If SBEMAuxFanField.Count > 0 Then vals(i) += SBEMMonthlyAuxFanMon(i) + SBEMMonthlyAuxFanNoMon(i)
                        Next
                    Case ResultTimeStepType.Annual
                        vals(0) += SBEMAuxFanMon + SBEMAuxFanNoMon
                End Select
            End If

            ' The SBEM reference values are added whenever the first auxiliary item uses this fuel
            ' source, whatever the two flags say.
            If Auxiliary.Count > 0 AndAlso Auxiliary(0).FuelSource Is fs Then
                Select Case timestep
                    Case ResultTimeStepType.Monthly
                        For i As Integer = 0 To 11
                            If SBEMAuxRefField.Count > 0 Then vals(i) += SBEMMonthlyAuxRef(i)
                        Next
                    Case ResultTimeStepType.Annual
                        vals(0) += SBEMAuxRef
                End Select
            End If

            If Auxiliary.Count > 0 AndAlso Auxiliary(0).FuelSource Is fs Then
                Select Case timestep
                    Case ResultTimeStepType.Annual
                        ' Ancillary loads enter the annual total only, scaled by 1000 and by floor
                        ' area. For example, 0.5 + 0.3 with FloorArea 200 gives 0.8 × 1000 × 200 =
                        ' 160000.
                        vals(0) += (AncillaryFanLoad + AncillaryPumpLoad) * 1000 * FloorArea
                End Select
            End If


            ' Lighting and displaced electricity follow the same per-timestep summing as heating.
            For Each ri As ResultItem In Lighting
                If (ri.FuelSource Is fs) Then
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim temp = ri.HourlyValues
                            For i As Integer = 0 To 8759
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim temp = ri.DailyValues
                            For i As Integer = 0 To 364
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim temp = ri.WeeklyValues
                            For i As Integer = 0 To 52
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim temp = ri.MonthlyValues
                            For i As Integer = 0 To 11
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Annual
                            vals(0) += ri.AnnualValue
                    End Select
                End If
            Next

            ' Displaced values are added with their stored sign here, unlike
            ' DisplacedElectricityCO2 and TotalC02, which subtract them.
            For Each ri As ResultItem In DisplacedElectricity
                If (ri.FuelSource Is fs) Then
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim temp = ri.HourlyValues
                            For i As Integer = 0 To 8759
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim temp = ri.DailyValues
                            For i As Integer = 0 To 364
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim temp = ri.WeeklyValues
                            For i As Integer = 0 To 52
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim temp = ri.MonthlyValues
                            For i As Integer = 0 To 11
                                vals(i) += temp(i)
                            Next
                        Case ResultTimeStepType.Annual
                            vals(0) += ri.AnnualValue
                    End Select
                End If
            Next

            ' The caller receives a new array each call, so changing it does not alter any item's
            ' data.
            Return vals
        End Get
    End Property

    Public ReadOnly Property HeatingCO2() As Single
        Get
            ' Each item's annual value is divided by 1000 and multiplied by its own fuel source's
            ' CO2 factor. For example, 2000000 Wh at factor 0.2 gives 2000 × 0.2 = 400. The other
            ' single-category CO2 properties use the same formula.
            Dim tot As Single
            For Each ri As ResultItem In Heating
                tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
            Next
            Return tot
        End Get
    End Property

    Public ReadOnly Property CoolingCO2() As Single
        Get
            Dim tot As Single
            For Each ri As ResultItem In Cooling
                tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
            Next
            Return tot
        End Get
    End Property

    Public ReadOnly Property DHWCO2() As Single
        Get
            Dim tot As Single
            For Each ri As ResultItem In DHW
                tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
            Next
            Return tot
        End Get
    End Property

    ''' <summary>
    ''' Auxiliary CO2, split by analysis type. Both branches read Auxiliary(0).FuelSource, so at
    ''' least one auxiliary item must exist or the indexer throws. The _actualbuilding argument is
    ''' not read.
    ''' </summary>
    Public ReadOnly Property AuxiliaryCO2(ByVal _type As epcAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim tot As Single
            Dim ptag As Boolean = Application.UserAppDataRegistry.GetValue("PumpCalc", False)
            Dim ftag As Boolean = Application.UserAppDataRegistry.GetValue("FanCalc", False)
            ' The reference case uses only the SBEM reference annual total, priced at the first
            ' auxiliary item's factor. For example, 12000 Wh at factor 0.5 gives 6.
            If (_type = epcAnalysis.REFERENCE) Then
                tot += (SBEMAuxRef / 1000.0 * Auxiliary(0).FuelSource.CO2Factor)
            Else
                For Each ri As ResultItem In Auxiliary
                    ' Items count only when their component type's flag is on. When a flag is off,
                    ' the SBEM unimproved and improved totals for that type are added instead, so
                    ' fans and pumps are each counted from exactly one source.
                    If (ftag And ri.ComponentType = ResultComponentType.Fan) Or (ptag And ri.ComponentType = ResultComponentType.Pump) Then
                        tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
                    End If
                Next
                ' Both halves are priced at the first auxiliary item's factor. The improved half
                ' is already scaled by 0.95, and it is 0 unless 24 values are present.
                If (Not ptag) Then
                    tot += (SBEMAuxPumpNoMon / 1000.0 * Auxiliary(0).FuelSource.CO2Factor)
                    tot += (SBEMAuxPumpMon / 1000.0 * Auxiliary(0).FuelSource.CO2Factor)
                End If
                If (Not ftag) Then
                    tot += (SBEMAuxFanNoMon / 1000.0 * Auxiliary(0).FuelSource.CO2Factor)
                    tot += (SBEMAuxFanMon / 1000.0 * Auxiliary(0).FuelSource.CO2Factor)
                End If
            End If
            Return tot
        End Get
    End Property

    Public ReadOnly Property LightingCO2() As Single
        Get
            Dim tot As Single
            For Each ri As ResultItem In Lighting
                tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
            Next
            Return tot
        End Get
    End Property

    Public ReadOnly Property EquipmentCO2() As Single
        Get
            Dim tot As Single
            For Each ri As ResultItem In Equipment
                tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
            Next
            Return tot
        End Get
    End Property

    Public ReadOnly Property DisplacedElectricityCO2() As Single
        Get
            Dim tot As Single
            For Each ri As ResultItem In DisplacedElectricity
                ' Generation is subtracted, so a positive annual value lowers the total below
                ' zero.
                tot -= (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
            Next
            Return tot
        End Get
    End Property
    ''' <summary>
    ''' Total CO2 for the given analysis type: heating, cooling and DHW items, auxiliary chosen as
    ''' in AuxiliaryCO2, ancillary loads and lighting. Equipment and solar panel items are not
    ''' included. Auxiliary(0) is read on every path, so an empty auxiliary collection throws.
    ''' </summary>
    Public ReadOnly Property TotalC02(ByVal _type As epcAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim tot As Single
            Dim ptag As Boolean = Application.UserAppDataRegistry.GetValue("PumpCalc", False)
            Dim ftag As Boolean = Application.UserAppDataRegistry.GetValue("FanCalc", False)
            For Each ri As ResultItem In Heating
                tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
            Next
            For Each ri As ResultItem In Cooling
                tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
            Next
            For Each ri As ResultItem In DHW
                tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
            Next
            ' Same reference versus actual auxiliary selection as AuxiliaryCO2, duplicated inline.
            If (_type = epcAnalysis.REFERENCE) Then
                tot += (SBEMAuxRef / 1000.0 * Auxiliary(0).FuelSource.CO2Factor)
            Else
                For Each ri As ResultItem In Auxiliary
                    If (ftag And ri.ComponentType = ResultComponentType.Fan) Or (ptag And ri.ComponentType = ResultComponentType.Pump) Then
                        tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
                    End If
                Next
                If (Not ptag) Then
                    tot += (SBEMAuxPumpNoMon / 1000.0 * Auxiliary(0).FuelSource.CO2Factor)
                    tot += (SBEMAuxPumpMon / 1000.0 * Auxiliary(0).FuelSource.CO2Factor)
                End If
                If (Not ftag) Then
                    tot += (SBEMAuxFanNoMon / 1000.0 * Auxiliary(0).FuelSource.CO2Factor)
                    tot += (SBEMAuxFanMon / 1000.0 * Auxiliary(0).FuelSource.CO2Factor)
                End If
            End If

            ' Ancillary CO2 is (fan + pump) × FloorArea × factor, with no division by 1000. For
            ' example, (0.5 + 0.5) × 100 m² × 0.5 gives 50.
            tot += (AncillaryFanLoad + AncillaryPumpLoad) * FloorArea * Auxiliary(0).FuelSource.CO2Factor

            For Each ri As ResultItem In Lighting
                tot += (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
            Next
            ' Displaced electricity is credited only for EPC_CERTIFICATE_BER. Every other analysis
            ' type ignores it.
            If (_type = epcAnalysis.EPC_CERTIFICATE_BER) Then
                For Each ri As ResultItem In DisplacedElectricity
                    tot -= (ri.AnnualValue / 1000 * ri.FuelSource.CO2Factor)
                Next
            End If
            Return tot
        End Get
    End Property

    ''' <summary>
    ''' Peak hour for one fuel source, taken from the hourly consumption array. SBEM and ancillary
    ''' terms never reach this path because they are added only at monthly and annual resolution. A
    ''' peak below zero returns 0.
    ''' </summary>
    Public ReadOnly Property FuelSourcePeak(ByVal fs As FuelSource) As Single
        Get
            Dim peak As Single = 0
            Dim tots As Single() = ConsumptionByFuelSource(fs, ResultTimeStepType.Hourly)
            For j As Integer = 0 To 8759
                If (tots(j) > peak) Then peak = tots(j)
            Next
            Return peak
        End Get
    End Property

    ''' <summary>
    ''' Writes all series to a comma-separated file at path. Each series becomes one column and each
    ''' hour one line, because the array is filled by series and then written transposed. Any
    ''' exception is caught and reported on the console, and the file may be left partly written.
    ''' </summary>
    Public Sub RawDataDump(ByVal path As String, ByVal name As String)
        Try
            ' One array row per item, plus 10 spare rows. The array actually gets rowc + 1 rows,
            ' and the header, spacer and SBEM block need only 5 beyond the items. Columns 0 to
            ' 8780 cover 10 label cells and the 8760 hours.
            Dim rowc As Integer = HeatingField.Count + CoolingField.Count + DHWField.Count + AuxiliaryField.Count + LightingField.Count + DisplacedElecField.Count + EquipmentField.Count + SolarPanelField.Count + DemandField.Count + 10
            Dim colc As Integer = 8780
            Dim rawData(rowc, colc) As String

            Dim crow As Integer = 0
            ' Cells (0,1) and (1,1) end up on the same output line, so each label sits beside its
            ' value in the CSV.
            rawData(0, 0) = name
            rawData(0, 1) = "Floor Area (m²)"
            rawData(1, 1) = FloorAreaField.ToString
            rawData(0, 2) = "Shell/Core Floor Area (m²)"
            rawData(1, 2) = ShellAndCoreFloorAreaField.ToString
            rawData(0, 4) = "*Auxiliary energy is as calculated by Tas (DSM) and is included for completeness.  It is not used in BRUKL generation.  See SBEM values for auxiliary values."
            rawData(0, 5) = "**SBEM Auxiliary values are only calculated on a monthly basis."
            rawData(crow, 6) = "Data Type"
            rawData(crow, 7) = "Fuel Type"
            rawData(crow, 8) = "CO2 Factor"
            rawData(crow, 9) = "Unit"
            ' Hour labels 1 to 8760 fill indices 10 to 8769, matching where each series writes its
            ' hourly values (j + 10).
            For i As Integer = 1 To 8760
                rawData(crow, i + 9) = i.ToString
            Next
            crow += 1

            For Each ri As ResultItem In HeatingField
                Dim n As String = ""
                ' The name is tried first as compBase and then as BaseGroup. Each failed cast is
                ' swallowed, and a successful BaseGroup cast overwrites the compBase name.
                Try : n = DirectCast(ri.GetObject(), compBase).Name : Catch ex As Exception : End Try
                Try : n = DirectCast(ri.GetObject(), BaseGroup).Name : Catch ex As Exception : End Try
                If (n <> "") Then
                    rawData(crow, 6) = n + " Heating Consumption"
                Else
                    rawData(crow, 6) = "Heating Consumption"
                End If
                rawData(crow, 7) = ri.FuelSource.Name.Replace(",", "_")
                ' Commas in names become underscores and decimal commas become points, so locale
                ' formatting cannot add extra CSV columns.
                rawData(crow, 8) = ri.FuelSource.CO2Factor.ToString.Replace(",", ".")
                rawData(crow, 9) = "Wh"
                Dim dvals As Single() = ri.HourlyValues
                For j As Integer = 0 To 8759
                    rawData(crow, j + 10) = dvals(j).ToString.Replace(",", ".")
                Next
                crow += 1
            Next

            For Each ri As ResultItem In CoolingField
                ' CType returns Nothing for a Nothing object but throws for an object that is not
                ' compBase. That exception ends the whole dump through the outer Catch.
                Dim cb As compBase = CType(ri.GetObject, compBase)
                If (Not cb Is Nothing) Then
                    rawData(crow, 6) = cb.Name + " Cooling Consumption"
                Else
                    rawData(crow, 6) = "Cooling Consumption"
                End If
                rawData(crow, 7) = ri.FuelSource.Name.Replace(",", "_")
                rawData(crow, 8) = ri.FuelSource.CO2Factor.ToString.Replace(",", ".")
                rawData(crow, 9) = "Wh"
                Dim dvals As Single() = ri.HourlyValues
                For j As Integer = 0 To 8759
                    rawData(crow, j + 10) = dvals(j).ToString.Replace(",", ".")
                Next
                crow += 1
            Next
            For Each ri As ResultItem In DHWField
                Dim cb As compBase = CType(ri.GetObject, compBase)
                If (Not cb Is Nothing) Then
                    rawData(crow, 6) = cb.Name + " DHW Consumption"
                Else
                    rawData(crow, 6) = "DHW Consumption"
                End If
                rawData(crow, 7) = ri.FuelSource.Name.Replace(",", "_")
                rawData(crow, 8) = ri.FuelSource.CO2Factor.ToString.Replace(",", ".")
                rawData(crow, 9) = "Wh"
                Dim dvals As Single() = ri.HourlyValues
                For j As Integer = 0 To 8759
                    rawData(crow, j + 10) = dvals(j).ToString.Replace(",", ".")
                Next
                crow += 1
            Next
            For Each ri As ResultItem In AuxiliaryField
                ' Auxiliary rows are labelled by component type, and the leading asterisk points
                ' to the header note at row 4.
                rawData(crow, 6) = "*Auxiliary: " + ri.ComponentType.ToString
                rawData(crow, 7) = ri.FuelSource.Name.Replace(",", "_")
                rawData(crow, 8) = ri.FuelSource.CO2Factor.ToString.Replace(",", ".")
                rawData(crow, 9) = "Wh"
                Dim dvals As Single() = ri.HourlyValues
                For j As Integer = 0 To 8759
                    rawData(crow, j + 10) = dvals(j).ToString.Replace(",", ".")
                Next
                crow += 1
            Next
            For Each ri As ResultItem In LightingField
                rawData(crow, 6) = "Lighting"
                rawData(crow, 7) = ri.FuelSource.Name.Replace(",", "_")
                rawData(crow, 8) = ri.FuelSource.CO2Factor.ToString.Replace(",", ".")
                rawData(crow, 9) = "Wh"
                Dim dvals As Single() = ri.HourlyValues
                For j As Integer = 0 To 8759
                    rawData(crow, j + 10) = dvals(j).ToString.Replace(",", ".")
                Next
                crow += 1
            Next
            For Each ri As ResultItem In EquipmentField
                rawData(crow, 6) = "Equipment"
                rawData(crow, 7) = ri.FuelSource.Name.Replace(",", "_")
                rawData(crow, 8) = ri.FuelSource.CO2Factor.ToString.Replace(",", ".")
                rawData(crow, 9) = "Wh"
                Dim dvals As Single() = ri.HourlyValues
                For j As Integer = 0 To 8759
                    rawData(crow, j + 10) = dvals(j).ToString.Replace(",", ".")
                Next
                crow += 1
            Next
            For Each ri As ResultItem In DisplacedElecField
                rawData(crow, 6) = "Generated: " + ri.ComponentType.ToString
                rawData(crow, 7) = ri.FuelSource.Name.Replace(",", "_")
                rawData(crow, 8) = ri.FuelSource.CO2Factor.ToString.Replace(",", ".")
                rawData(crow, 9) = "Wh"
                Dim dvals As Single() = ri.HourlyValues
                For j As Integer = 0 To 8759
                    rawData(crow, j + 10) = dvals(j).ToString.Replace(",", ".")
                Next
                crow += 1
            Next
            For Each ri As ResultItem In SolarPanelField
                ' Solar panel and demand rows have no fuel source to report, so those cells hold
                ' N/A.
                rawData(crow, 6) = "Generated: Solar Panel"
                rawData(crow, 7) = "N/A"
                rawData(crow, 8) = "N/A"
                rawData(crow, 9) = "Wh"
                Dim dvals As Single() = ri.HourlyValues
                For j As Integer = 0 To 8759
                    rawData(crow, j + 10) = dvals(j).ToString.Replace(",", ".")
                Next
                crow += 1
            Next
            For Each di As DemandItem In DemandField
                rawData(crow, 6) = "Demand: " + di.type.ToString
                rawData(crow, 7) = "N/A"
                rawData(crow, 8) = "N/A"
                rawData(crow, 9) = "Wh"
                Dim dvals As Single() = di.HourlyValues
                For j As Integer = 0 To 8759
                    rawData(crow, j + 10) = dvals(j).ToString.Replace(",", ".")
                Next
                crow += 1
            Next

            ' Leaves one empty column between the hourly series and the SBEM monthly block.
            crow += 1
            rawData(crow, 6) = "**SBEM Calculated Auxiliary"
            rawData(crow, 7) = "Fuel Type"
            rawData(crow, 8) = "CO2 Factor"
            rawData(crow, 9) = "Unit"
            rawData(crow, 10) = "Jan"
            rawData(crow, 11) = "Feb"
            rawData(crow, 12) = "Mar"
            rawData(crow, 13) = "Apr"
            rawData(crow, 14) = "May"
            rawData(crow, 15) = "Jun"
            rawData(crow, 16) = "Jul"
            rawData(crow, 17) = "Aug"
            rawData(crow, 18) = "Sep"
            rawData(crow, 19) = "Oct"
            rawData(crow, 20) = "Nov"
            rawData(crow, 21) = "Dec"

            crow += 1
            rawData(crow, 6) = "SBEM Fans"
            ' First throws on an empty auxiliary collection, which skips the rest of the dump and
            ' writes no file.
            rawData(crow, 7) = AuxiliaryField.First.FuelSource.Name.Replace(",", "_")
            rawData(crow, 8) = AuxiliaryField.First.FuelSource.CO2Factor.ToString.Replace(",", ".")
            rawData(crow, 9) = "Wh"
            For j As Integer = 0 To 11
                Try
                    ' Each month shows unimproved plus raw improved, without the 0.95 scaling.
                    ' January is index 0 plus index 12. With fewer than 24 values, the failing
                    ' months show "-".
                    rawData(crow, j + 10) = (SBEMAuxFanField(j) + SBEMAuxFanField(j + 12)).ToString.Replace(",", ".")
                Catch ex As Exception
                    rawData(crow, j + 10) = "-"
                End Try
            Next
            crow += 1
            rawData(crow, 6) = "SBEM Pumps"
            rawData(crow, 7) = AuxiliaryField.First.FuelSource.Name.Replace(",", "_")
            rawData(crow, 8) = AuxiliaryField.First.FuelSource.CO2Factor.ToString.Replace(",", ".")
            rawData(crow, 9) = "Wh"
            For j As Integer = 0 To 11
                Try
                    rawData(crow, j + 10) = (SBEMAuxPumpField(j) + SBEMAuxPumpField(j + 12)).ToString.Replace(",", ".")
                Catch ex As Exception
                    rawData(crow, j + 10) = "-"
                End Try
            Next
            crow += 1

            rawData(crow, 6) = "SBEM Reference"
            rawData(crow, 7) = AuxiliaryField.First.FuelSource.Name.Replace(",", "_")
            rawData(crow, 8) = AuxiliaryField.First.FuelSource.CO2Factor.ToString.Replace(",", ".")
            rawData(crow, 9) = "Wh"
            For j As Integer = 0 To 11
                Try
                    rawData(crow, j + 10) = SBEMAuxRefField(j).ToString.Replace(",", ".")
                Catch ex As Exception
                    rawData(crow, j + 10) = "-"
                End Try
            Next

            ' The outer loop runs over columns and the inner over rows, so each output line holds
            ' one column index across all rows. Every cell gets a trailing comma, including the
            ' last.
            Dim sw As New System.IO.StreamWriter(path)
            For y As Integer = 0 To colc
                For x As Integer = 0 To rowc
                    sw.Write(rawData(x, y) + ",")
                Next
                sw.Write(vbCrLf)
            Next
            sw.Close()
        Catch ex As Exception
            ' Failures go to the console only, and the caller gets no indication.
            Console.WriteLine("dump failed: " + ex.Message)
        End Try
    End Sub

#Region "IXmlSerialise Stuff2"

    ''' <summary>
    ''' Writes every field under a fixed element name. Renaming an element changes the stored
    ''' format. The displaced electricity collection is stored as DisplacedElec.
    ''' </summary>
    Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise(Of ResultItem)("Heating", HeatingField)
        node.Serialise(Of ResultItem)("Cooling", CoolingField)
        node.Serialise(Of ResultItem)("DHW", DHWField)
        node.Serialise(Of ResultItem)("Auxiliary", AuxiliaryField)
        node.Serialise(Of ResultItem)("Lighting", LightingField)
        node.Serialise(Of ResultItem)("DisplacedElec", DisplacedElecField)
        node.Serialise(Of ResultItem)("Equipment", EquipmentField)
        node.Serialise(Of ResultItem)("SolarPanel", SolarPanelField)
        node.Serialise(Of DemandItem)("Demand", DemandField)
        ' The SBEM lists are written as they stand, so an unset list is stored empty and the
        ' readers return 0 for it after loading.
        node.Serialise("SBEMAuxFan", SBEMAuxFanField)
        node.Serialise("SBEMAuxPump", SBEMAuxPumpField)
        node.Serialise("SBEMAuxRef", SBEMAuxRefField)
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
        ' The notional PV estimate is written as its Double field, not the Single-narrowed
        ' property value.
        node.Serialise("AnnualNotionalPV", AnnualNotionalPVField)
    End Sub

#End Region

End Class

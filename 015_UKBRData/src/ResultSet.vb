' Holds one run's results as per-category collections of ResultItem series (heating, cooling, DHW,
' auxiliary, lighting, displaced electricity, equipment, solar panel), DemandItem series, monthly
' SBEM auxiliary figures, floor areas and references to report files. GetPeak and FuelSourcePeak
' scan 8760 hourly sums, ConsumptionByFuelSource totals one fuel source at a chosen time step, and
' the CO2 properties scale annual values by GetFuelFactor multipliers that depend on the
' epcAnalysis type. The PumpCalc and FanCalc registry flags decide, in the monthly, annual and CO2
' paths, whether pump and fan energy comes from the ResultItem series or from the SBEM arrays.
' RawDataDump writes everything to CSV and Serialise writes it to XML.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports TPDx

''' <summary>
''' The ComClass attribute exposes the class to COM under the three identifiers declared in the COM
''' GUIDs region; COM clients already built against them depend on these values staying the same.
''' </summary>
<ComClass(ResultSet.ClassId, ResultSet.InterfaceId, ResultSet.EventsId)>
Public Class ResultSet
    Implements IXmlSerialise

#Region "Fields"
    ' ***NB - Any new properties added must be added to the Clear method below***


    '******************************************************************************************
    ' Results are held as a value per hour, per day, per week, per month and per year for easy
    ' summation when being selected by the user for viewing.
    '
    ' Some reports may need to show them all, sum them or show a diversified demand value,
    '******************************************************************************************

    Private HeatingField As New Collection(Of ResultItem)
    ''' <summary>
    ''' Each category collection holds one ResultItem per contributing source; the hourly paths
    ''' below read exactly 8760 HourlyValues from each item, so every item must carry at least that
    ''' many hourly values.
    ''' </summary>
    Private CoolingField As New Collection(Of ResultItem)
    Private DHWField As New Collection(Of ResultItem)
    Private AuxiliaryField As New Collection(Of ResultItem)
    Private LightingField As New Collection(Of ResultItem)
    Private DisplacedElecField As New Collection(Of ResultItem)
    Private EquipmentField As New Collection(Of ResultItem)
    Private SolarPanelField As New Collection(Of ResultItem)
    ''' <summary>
    ''' Demand series are copied, dumped and serialised but take no part in the peak, consumption or
    ''' CO2 calculations.
    ''' </summary>
    Private DemandField As New Collection(Of DemandItem)

    ''' <summary>
    ''' SBEM auxiliary values: the fan and pump collections hold 24 monthly values (indices 0–11
    ''' treated as unmonitored, 12–23 as monitored by the CO2 code), the reference collection holds
    ''' 12; all start empty until the matching Set method fills them.
    ''' </summary>
    Private SBEMAuxFanField As New Collection(Of Double)
    Private SBEMAuxPumpField As New Collection(Of Double)
    Private SBEMAuxRefField As New Collection(Of Double)


    ''' <summary>
    ''' Floor areas are carried through copying, the CSV dump and serialisation only; no calculation
    ''' in this class reads them.
    ''' </summary>
    Private FloorAreaField As Double
    Private ShellAndCoreFloorAreaField As Double

    ''' <summary>
    ''' Report file references start as empty FileDetails objects so the copy constructor can always
    ''' read a FileName from them.
    ''' </summary>
    Private BRUKLPDFField As New FileDetails
    Private BRUKL2Field As New FileDetails
    Private BRUKLLOGField As New FileDetails
    Private BRUKLERRField As New FileDetails
    Private EquivalentSFPFileField As New FileDetails

    ''' <summary>
    ''' EPC report files are handled the same way as the BRUKL group: re-rooted in the copy
    ''' constructor and serialised under their own tag names.
    ''' </summary>
    Private EPCPDFField As New FileDetails
    Private EPCRECPDFField As New FileDetails
    Private EPCSRECPDFField As New FileDetails
    Private EPCEPCWPDFField As New FileDetails
    Private EPCERRField As New FileDetails
    Private EPCLOGField As New FileDetails
#End Region

#Region "COM GUIDs"
    Public Const ClassId As String = "3e2872c1-b253-4fe0-886a-280e308461dc"
    Public Const InterfaceId As String = "a5805cc6-5737-4e48-898a-bf9046e00d76"
    Public Const EventsId As String = "705563cd-2f40-47e5-877e-6e58be27320c"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Field initialisers have already created empty collections, so Clear here leaves every result
    ''' collection empty; the SBEM, floor area and file fields keep their initial values.
    ''' </summary>
    Public Sub New()
        Me.Clear()
    End Sub

    ''' <summary>
    ''' Builds an independent result set for another run: each series gets a new item built from the
    ''' source item, SBEM values are copied one by one, and every file reference is rebuilt inside
    ''' parent's run directory, so parent must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal toCopy As ResultSet, ByVal parent As Run)
        ' A new ResultItem is built from each source item rather than adding the same reference,
        ' so adding or removing items in either set never changes the other's collections.
        For Each item In toCopy.Heating
            Dim newItem = New ResultItem(item)
            Me.Heating.Add(newItem)
        Next
        For Each item In toCopy.Cooling
            Dim newItem = New ResultItem(item)
            Me.Cooling.Add(newItem)
        Next
        For Each item In toCopy.DHW
            Dim newItem = New ResultItem(item)
            Me.DHW.Add(newItem)
        Next
        For Each item In toCopy.Auxiliary
            Dim newItem = New ResultItem(item)
            Me.Auxiliary.Add(newItem)
        Next
        For Each item In toCopy.Lighting
            Dim newItem = New ResultItem(item)
            Me.Lighting.Add(newItem)
        Next
        For Each item In toCopy.DisplacedElectricity
            Dim newItem = New ResultItem(item)
            Me.DisplacedElectricity.Add(newItem)
        Next
        For Each item In toCopy.Equipment
            Dim newItem = New ResultItem(item)
            Me.Equipment.Add(newItem)
        Next
        For Each item In toCopy.SolarPanel
            Dim newItem = New ResultItem(item)
            Me.SolarPanel.Add(newItem)
        Next
        For Each item In toCopy.Demand
            Dim newItem = New DemandItem(item)
            Me.Demand.Add(newItem)
        Next

        ' A Nothing source collection is skipped and leaves this set's collection empty; otherwise
        ' its Double values are appended in order, keeping the 24/12 layout that the monthly
        ' accessors index into.
        If Not toCopy.SBEMAuxFanField Is Nothing Then
            Me.SBEMAuxFanField.Clear()
            For Each item In toCopy.SBEMAuxFanField
                Me.SBEMAuxFanField.Add(item)
            Next
        End If

        If Not toCopy.SBEMAuxPumpField Is Nothing Then
            Me.SBEMAuxPumpField.Clear()
            For Each item In toCopy.SBEMAuxPumpField
                Me.SBEMAuxPumpField.Add(item)
            Next
        End If

        If Not toCopy.SBEMAuxRefField Is Nothing Then
            Me.SBEMAuxRefField.Clear()
            For Each item In toCopy.SBEMAuxRefField
                Me.SBEMAuxRefField.Add(item)
            Next
        End If

        ' Floor areas are plain Doubles and are copied by value.
        Me.FloorArea = toCopy.FloorArea
        Me.ShellAndCoreFloorArea = toCopy.ShellAndCoreFloorArea

        ' Only the file name is kept from the source; the directory becomes parent.RunDirectory.
        ' For example RunDirectory "runA" and FileName "r.pdf" give "runA" & separator & "r.pdf",
        ' so copied reports point into the new run's folder.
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
#End Region

#Region "Methods"
    ''' <summary>
    ''' Empties the nine category and demand collections only; SBEM arrays, floor areas and file
    ''' references are left as they are, so any new field that must be reset has to be added here
    ''' explicitly.
    ''' </summary>
    Public Sub Clear()
        Me.Heating.Clear()
        Me.Cooling.Clear()
        Me.DHW.Clear()
        Me.Auxiliary.Clear()
        Me.Lighting.Clear()
        Me.DisplacedElectricity.Clear()
        Me.Equipment.Clear()
        Me.SolarPanel.Clear()
        Me.Demand.Clear()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The file-detail properties simply swap the stored reference; the copy constructor sets them
    ''' through these setters after re-rooting the paths.
    ''' </summary>
    Public Property EPCLOG() As FileDetails
        Get
            Return Me.EPCLOGField
        End Get
        Set(ByVal Value As FileDetails)
            Me.EPCLOGField = Value
        End Set
    End Property

    Public Property EPCERR() As FileDetails
        Get
            Return Me.EPCERRField
        End Get
        Set(ByVal Value As FileDetails)
            Me.EPCERRField = Value
        End Set
    End Property

    Public Property EPCEPCWPDF() As FileDetails
        Get
            Return Me.EPCEPCWPDFField
        End Get
        Set(ByVal Value As FileDetails)
            Me.EPCEPCWPDFField = Value
        End Set
    End Property

    Public Property EPCSRECPDF() As FileDetails
        Get
            Return Me.EPCSRECPDFField
        End Get
        Set(ByVal Value As FileDetails)
            Me.EPCSRECPDFField = Value
        End Set
    End Property

    Public Property EPCRECPDF() As FileDetails
        Get
            Return Me.EPCRECPDFField
        End Get
        Set(ByVal Value As FileDetails)
            Me.EPCRECPDFField = Value
        End Set
    End Property

    Public Property EPCPDF() As FileDetails
        Get
            Return Me.EPCPDFField
        End Get
        Set(ByVal Value As FileDetails)
            Me.EPCPDFField = Value
        End Set
    End Property

    Public Property BRUKLPDF() As FileDetails
        Get
            Return Me.BRUKLPDFField
        End Get
        Set(ByVal Value As FileDetails)
            Me.BRUKLPDFField = Value
        End Set
    End Property

    Public Property BRUKL2() As FileDetails
        Get
            Return Me.BRUKL2Field
        End Get
        Set(ByVal Value As FileDetails)
            Me.BRUKL2Field = Value
        End Set
    End Property

    Public Property BRUKLLOG() As FileDetails
        Get
            Return Me.BRUKLLOGField
        End Get
        Set(ByVal Value As FileDetails)
            Me.BRUKLLOGField = Value
        End Set
    End Property

    Public Property BRUKLERR() As FileDetails
        Get
            Return Me.BRUKLERRField
        End Get
        Set(ByVal Value As FileDetails)
            Me.BRUKLERRField = Value
        End Set
    End Property

    Public Property EquivalentSFPFile() As FileDetails
        Get
            Return Me.EquivalentSFPFileField
        End Get
        Set(ByVal Value As FileDetails)
            Me.EquivalentSFPFileField = Value
        End Set
    End Property

    ''' <summary>
    ''' Floor area values are stored as given; no unit conversion or range check is applied.
    ''' </summary>
    Public Property FloorArea() As Double
        Get
            Return Me.FloorAreaField
        End Get
        Set(ByVal Value As Double)
            Me.FloorAreaField = Value
        End Set
    End Property

    Public Property ShellAndCoreFloorArea() As Double
        Get
            Return Me.ShellAndCoreFloorAreaField
        End Get
        Set(ByVal Value As Double)
            Me.ShellAndCoreFloorAreaField = Value
        End Set
    End Property

    ''' <summary>
    ''' The category properties are read-only references to the live collections, so callers fill
    ''' and edit results by adding to or removing from the returned collection directly.
    ''' </summary>
    Public ReadOnly Property Heating() As Collection(Of ResultItem)
        Get
            Return Me.HeatingField
        End Get
    End Property

    Public ReadOnly Property Cooling() As Collection(Of ResultItem)
        Get
            Return Me.CoolingField
        End Get
    End Property

    Public ReadOnly Property DHW() As Collection(Of ResultItem)
        Get
            Return Me.DHWField
        End Get
    End Property

    Public ReadOnly Property Auxiliary() As Collection(Of ResultItem)
        Get
            Return Me.AuxiliaryField
        End Get
    End Property

    Public ReadOnly Property Lighting() As Collection(Of ResultItem)
        Get
            Return Me.LightingField
        End Get
    End Property

    Public ReadOnly Property DisplacedElectricity() As Collection(Of ResultItem)
        Get
            Return Me.DisplacedElecField
        End Get
    End Property

    Public ReadOnly Property Equipment() As Collection(Of ResultItem)
        Get
            Return Me.EquipmentField
        End Get
    End Property

    Public ReadOnly Property SolarPanel() As Collection(Of ResultItem)
        Get
            Return Me.SolarPanelField
        End Get
    End Property

    Public ReadOnly Property Demand() As Collection(Of DemandItem)
        Get
            Return Me.DemandField
        End Get
    End Property

    ''' <summary>
    ''' Replaces the fan values with the first 24 entries of vals converted to Double; vals needs at
    ''' least 24 elements or an IndexOutOfRangeException is thrown after the old values have already
    ''' been cleared.
    ''' </summary>
    Public Sub SetSBEMAuxFan(ByVal vals() As Single)
        Me.SBEMAuxFanField.Clear()
        For i = 0 To 23
            Me.SBEMAuxFanField.Add(CDbl(vals(i)))
        Next
    End Sub

    ''' <summary>
    ''' Same 24-entry layout and precondition as SetSBEMAuxFan, applied to the pump values.
    ''' </summary>
    Public Sub SetSBEMAuxPump(ByVal vals() As Single)
        Me.SBEMAuxPumpField.Clear()
        For i = 0 To 23
            Me.SBEMAuxPumpField.Add(CDbl(vals(i)))
        Next
    End Sub

    ''' <summary>
    ''' The reference series holds only 12 monthly values, so vals needs at least 12 entries.
    ''' </summary>
    Public Sub SetSBEMAuxRef(ByVal vals() As Single)
        Me.SBEMAuxRefField.Clear()
        For i = 0 To 11
            Me.SBEMAuxRefField.Add(CDbl(vals(i)))
        Next
    End Sub

    ''' <summary>
    ''' Sums entries 0–11; returns 0 when nothing has been set, but a collection with between 1 and
    ''' 11 entries throws.
    ''' </summary>
    Public ReadOnly Property SBEMAuxFanNoMon() As Double
        Get
            Dim sum As Double = 0
            If Me.SBEMAuxFanField.Count <> 0 Then
                For i = 0 To 11
                    sum += Me.SBEMAuxFanField(i)
                Next
            End If
            Return sum
        End Get
    End Property

    ''' <summary>
    ''' Sums entries 12–23 and returns 0 unless exactly 24 values are present, so a 12-entry
    ''' collection contributes nothing here.
    ''' </summary>
    Public ReadOnly Property SBEMAuxFanMon() As Double
        Get
            Dim sum As Double = 0
            If Me.SBEMAuxFanField.Count <> 24 Then Return sum
            If Me.SBEMAuxFanField.Count <> 0 Then
                For i = 0 To 11
                    sum += Me.SBEMAuxFanField(i + 12)
                Next
            End If
            Return sum
        End Get
    End Property

    ''' <summary>
    ''' month is a zero-based month index 0–11 into the first half; there is no guard, so an empty
    ''' collection or out-of-range month throws.
    ''' </summary>
    Public Property SBEMMonthlyAuxFanNoMon(ByVal month As Integer) As Double
        Get
            Return Me.SBEMAuxFanField(month)
        End Get
        Set(ByVal Value As Double)
            Me.SBEMAuxFanField(month) = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 unless all 24 values exist, but the setter has no such guard and throws
    ''' when the collection has fewer than month + 13 entries.
    ''' </summary>
    Public Property SBEMMonthlyAuxFanMon(ByVal month As Integer) As Double
        Get
            If Me.SBEMAuxFanField.Count <> 24 Then Return 0
            Return Me.SBEMAuxFanField(month + 12)
        End Get
        Set(ByVal Value As Double)
            Me.SBEMAuxFanField(month + 12) = Value
        End Set
    End Property

    ''' <summary>
    ''' Pump equivalent of SBEMAuxFanNoMon: sums entries 0–11, 0 when empty.
    ''' </summary>
    Public ReadOnly Property SBEMAuxPumpNoMon() As Double
        Get
            Dim sum As Double = 0
            If Me.SBEMAuxPumpField.Count <> 0 Then
                For i = 0 To 11
                    sum += Me.SBEMAuxPumpField(i)
                Next
            End If
            Return sum
        End Get
    End Property

    ''' <summary>
    ''' Pump equivalent of SBEMAuxFanMon: entries 12–23, 0 unless exactly 24 values exist.
    ''' </summary>
    Public ReadOnly Property SBEMAuxPumpMon() As Double
        Get
            Dim sum As Double = 0
            If Me.SBEMAuxPumpField.Count <> 24 Then Return sum
            If Me.SBEMAuxPumpField.Count <> 0 Then
                For i = 0 To 11
                    sum += Me.SBEMAuxPumpField(i + 12)
                Next
            End If
            Return sum
        End Get
    End Property

    ''' <summary>
    ''' Zero-based month 0–11 into the unmonitored half of the pump values, unguarded.
    ''' </summary>
    Public Property SBEMMonthlyAuxPumpNoMon(ByVal month As Integer) As Double
        Get
            Return Me.SBEMAuxPumpField(month)
        End Get
        Set(ByVal Value As Double)
            Me.SBEMAuxPumpField(month) = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero-based month into the monitored half; reading returns 0 when the collection is not 24
    ''' long.
    ''' </summary>
    Public Property SBEMMonthlyAuxPumpMon(ByVal month As Integer) As Double
        Get
            If Me.SBEMAuxPumpField.Count <> 24 Then Return 0
            Return Me.SBEMAuxPumpField(month + 12)
        End Get
        Set(ByVal Value As Double)
            Me.SBEMAuxPumpField(month + 12) = Value
        End Set
    End Property

    ''' <summary>
    ''' Annual reference total: sum of the 12 monthly entries, 0 when none have been set.
    ''' </summary>
    Public ReadOnly Property SBEMAuxRef() As Double
        Get
            Dim sum As Double = 0
            If Me.SBEMAuxRefField.Count <> 0 Then
                For i = 0 To 11
                    sum += Me.SBEMAuxRefField(i)
                Next
            End If
            Return sum
        End Get
    End Property

    ''' <summary>
    ''' Zero-based month 0–11 with no guard against an empty collection.
    ''' </summary>
    Public Property SBEMMonthlyAuxRef(ByVal month As Integer) As Double
        Get
            Return Me.SBEMAuxRefField(month)
        End Get
        Set(ByVal Value As Double)
            Me.SBEMAuxRefField(month) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the highest hourly total across all items of one category; type 1–8 selects Heating,
    ''' Cooling, DHW, Auxiliary, Lighting, DisplacedElectricity, Equipment or SolarPanel, and any
    ''' other value returns 0.
    ''' </summary>
    Public Function GetPeak(ByVal type As Integer) As Single
        Dim resultValue As Single = 0
        Dim summedvalues(0 To 8759) As Single

        ' Initialise summed values to zero
        For i = 0 To 8759
            summedvalues(i) = 0
        Next

        ' Items are summed hour by hour before the peak is taken, so two items peaking at 10 and 8
        ' in hours 5 and 6 give 10, while peaks of 10 and 8 in the same hour give 18.
        Select Case type
            Case 1
                For Each item In Me.Heating
                    Dim values = item.HourlyValues
                    For i = 0 To 8759
                        summedvalues(i) += values(i)
                    Next
                Next
            Case 2
                For Each item In Me.Cooling
                    Dim values = item.HourlyValues
                    For i = 0 To 8759
                        summedvalues(i) += values(i)
                    Next
                Next
            Case 3
                For Each item In Me.DHW
                    Dim values = item.HourlyValues
                    For i = 0 To 8759
                        summedvalues(i) += values(i)
                    Next
                Next
            Case 4
                For Each item In Me.Auxiliary
                    Dim values = item.HourlyValues
                    For i = 0 To 8759
                        summedvalues(i) += values(i)
                    Next
                Next
            Case 5
                For Each item In Me.Lighting
                    Dim values = item.HourlyValues
                    For i = 0 To 8759
                        summedvalues(i) += values(i)
                    Next
                Next
            Case 6
                For Each item In Me.DisplacedElectricity
                    Dim values = item.HourlyValues
                    For i = 0 To 8759
                        summedvalues(i) += values(i)
                    Next
                Next
            Case 7
                For Each item In Me.Equipment
                    Dim values = item.HourlyValues
                    For i = 0 To 8759
                        summedvalues(i) += values(i)
                    Next
                Next
            Case 8
                For Each item In Me.SolarPanel
                    Dim values = item.HourlyValues
                    For i = 0 To 8759
                        summedvalues(i) += values(i)
                    Next
                Next
        End Select

        'Find the new peak.
        For i = 0 To 8759
            ' The peak starts at 0, so a category whose hourly sums are all zero or negative
            ' reports 0 rather than its least negative value.
            If summedvalues(i) > resultValue Then
                resultValue = summedvalues(i)
            End If
        Next

        Return resultValue
    End Function

    ''' <summary>
    ''' Totals every matching category item for one fuel source at the requested time step and
    ''' returns a new array of 8760, 365, 53, 12 or 1 values; Equipment and SolarPanel never
    ''' contribute, and SBEM pump, fan and reference values are added only for Monthly and Annual.
    ''' </summary>
    Public ReadOnly Property ConsumptionByFuelSource(ByVal fs As TPDx.FuelSource, ByVal timestep As ResultTimeStepType) As Single()
        Get
            Dim resultValues() As Single = Nothing

            'Is sbem pump or fan consumption included in the auxiliary results that are sent to the back end?
            Dim pumpincl As Boolean = CBool(Application.UserAppDataRegistry.GetValue("PumpCalc", False))
            ' Both flags default to False when the registry value is absent; False means pump or
            ' fan energy is taken from the SBEM arrays instead of the auxiliary ResultItem series.
            Dim fanincl As Boolean = CBool(Application.UserAppDataRegistry.GetValue("FanCalc", False))

            ' Array size follows the time step: Hourly 8760, Daily 365, Weekly 53, Monthly 12,
            ' Annual a single slot; each element is set to 0 before items are added.
            Select Case timestep
                Case ResultTimeStepType.Hourly
                    resultValues = New Single(0 To 8759) {} '8759 = 365*24-1
                    For i = 0 To 8759
                        resultValues(i) = 0
                    Next
                Case ResultTimeStepType.Daily
                    resultValues = New Single(0 To 364) {} '364 = 365-1
                    For i = 0 To 364
                        resultValues(i) = 0
                    Next
                Case ResultTimeStepType.Weekly
                    resultValues = New Single(0 To 52) {}
                    For i = 0 To 52
                        resultValues(i) = 0
                    Next
                Case ResultTimeStepType.Monthly
                    resultValues = New Single(0 To 11) {}
                    For i = 0 To 11
                        resultValues(i) = 0
                    Next
                Case ResultTimeStepType.Annual
                    resultValues = New Single(0) {}
                    resultValues(0) = 0
            End Select

            ' Heating
            For Each result In Me.Heating
                ' Is this the required fuel source?
                If result.FuelSource Is fs Then

                    ' How are we collecting this data?
                    Select Case timestep
                        ' FuelSource is matched with Is, so an item counts only when it refers to
                        ' the very same FuelSource object as fs, not merely one with equal
                        ' contents.
                        Case ResultTimeStepType.Hourly
                            Dim tmpValues = result.HourlyValues
                            For i = 0 To 8759
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim tmpValues = result.DailyValues
                            For i = 0 To 364
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim tmpValues = result.WeeklyValues
                            For i = 0 To 52
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim tmpValues = result.MonthlyValues
                            For i = 0 To 11
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Annual
                            resultValues(0) += result.AnnualValue
                    End Select
                End If
            Next
            ' Cooling
            For Each result In Me.Cooling
                ' Is this the required fuel source?
                If result.FuelSource Is fs Then

                    ' How are we collecting this data?
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim tmpValues = result.HourlyValues
                            For i = 0 To 8759
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim tmpValues = result.DailyValues
                            For i = 0 To 364
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim tmpValues = result.WeeklyValues
                            For i = 0 To 52
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim tmpValues = result.MonthlyValues
                            For i = 0 To 11
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Annual
                            resultValues(0) += result.AnnualValue
                    End Select
                End If
            Next
            ' DHW
            For Each result In Me.DHW
                ' Is this the required fuel source?
                If result.FuelSource Is fs Then

                    ' How are we collecting this data?
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim tmpValues = result.HourlyValues
                            For i = 0 To 8759
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim tmpValues = result.DailyValues
                            For i = 0 To 364
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim tmpValues = result.WeeklyValues
                            For i = 0 To 52
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim tmpValues = result.MonthlyValues
                            For i = 0 To 11
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Annual
                            resultValues(0) += result.AnnualValue
                    End Select
                End If
            Next


            ' Auxiliary
            For Each result In Me.Auxiliary
                ' Is this the required fuel source?
                If result.FuelSource Is fs Then

                    ' How are we collecting this data?
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim tmpValues = result.HourlyValues
                            For i = 0 To 8759
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim tmpValues = result.DailyValues
                            For i = 0 To 364
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim tmpValues = result.WeeklyValues
                            For i = 0 To 52
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim tmpValues = result.MonthlyValues
                            ' In the monthly case a Pump item is skipped unless PumpCalc is set
                            ' and a Fan item unless FanCalc is set, so its energy is not counted
                            ' twice with the SBEM monthly values added below; other component
                            ' types always count.
                            If Not ((result.ComponentType = ResultComponentType.Pump AndAlso Not pumpincl) OrElse (result.ComponentType = ResultComponentType.Fan AndAlso Not fanincl)) Then
                                For i = 0 To 11
                                    resultValues(i) += tmpValues(i)
                                Next
                            End If
                        ' In the annual case only Pump and Fan items are added, each only when its
                        ' flag is set; auxiliary items of any other component type add nothing to
                        ' the annual figure.
                        Case ResultTimeStepType.Annual
                            'Some components are included if the user chooses (to avoid double counting)
                            Select Case result.ComponentType
                                Case ResultComponentType.Pump
                                    If pumpincl Then resultValues(0) += result.AnnualValue
                                Case ResultComponentType.Fan
                                    If fanincl Then resultValues(0) += result.AnnualValue
                            End Select
                    End Select
                End If
            Next

            ' sbem pumps (not auxiliary, but need to be grouped with to keep fuel type in sync
            If Not pumpincl AndAlso Me.Auxiliary(0).FuelSource Is fs Then
                ' SBEM pump energy stands in for the ResultItem pumps when PumpCalc is off and is
                ' attributed to the first auxiliary item's fuel source; reading Auxiliary(0) means
                ' the auxiliary collection must hold at least one item for every time step, or the
                ' indexer throws.
                Select Case timestep
                    Case ResultTimeStepType.Monthly
                        For i = 0 To 11
                            ' Each month adds monitored plus unmonitored values: with entries 100
                            ' at index 0 and 50 at index 12, January gains 150; with only 12
                            ' entries the monitored part reads as 0.
                            If Me.SBEMAuxPumpField.Count <> 0 Then resultValues(i) += Me.SBEMMonthlyAuxPumpMon(i) + Me.SBEMMonthlyAuxPumpNoMon(i)
                        Next
                    Case ResultTimeStepType.Annual
                        resultValues(0) += Me.SBEMAuxPumpMon + Me.SBEMAuxPumpNoMon
                End Select
            End If


            'sbem fans
            If (Not fanincl) AndAlso Me.Auxiliary(0).FuelSource Is fs Then
                ' SBEM fan energy follows the same rule as the pumps, gated by FanCalc and the
                ' first auxiliary item's fuel source.
                Select Case timestep
                    Case ResultTimeStepType.Monthly
                        For i = 0 To 11
                            If Me.SBEMAuxFanField.Count <> 0 Then resultValues(i) += Me.SBEMMonthlyAuxFanMon(i) + Me.SBEMMonthlyAuxFanNoMon(i)
                        Next
                    Case ResultTimeStepType.Annual
                        resultValues(0) += Me.SBEMAuxFanMon + Me.SBEMAuxFanNoMon
                End Select
            End If
            'sbem ref
            If Me.Auxiliary(0).FuelSource Is fs Then
                ' The SBEM reference values are added for the matching fuel source regardless of
                ' either flag.
                Select Case timestep
                    Case ResultTimeStepType.Monthly
                        For i = 0 To 11
                            If Me.SBEMAuxRefField.Count <> 0 Then resultValues(i) += Me.SBEMMonthlyAuxRef(i)
                        Next
                    Case ResultTimeStepType.Annual
                        resultValues(0) += Me.SBEMAuxRef
                End Select
            End If


            ' Lighting
            For Each result In Me.Lighting
                ' Is this the required fuel source?
                If result.FuelSource Is fs Then

                    ' How are we collecting this data?
                    Select Case timestep
                        Case ResultTimeStepType.Hourly
                            Dim tmpValues = result.HourlyValues
                            For i = 0 To 8759
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim tmpValues = result.DailyValues
                            For i = 0 To 364
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim tmpValues = result.WeeklyValues
                            For i = 0 To 52
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim tmpValues = result.MonthlyValues
                            For i = 0 To 11
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Annual
                            resultValues(0) += result.AnnualValue
                    End Select
                End If
            Next

            ' Electricity displaced by CHP
            For Each result In Me.DisplacedElectricity
                ' Is this the required fuel source?
                If result.FuelSource Is fs Then

                    ' How are we collecting this data?
                    Select Case timestep
                        ' Displaced electricity is added like any other consumption here; only the
                        ' CO2 properties treat it as a deduction.
                        Case ResultTimeStepType.Hourly
                            Dim tmpValues = result.HourlyValues
                            For i = 0 To 8759
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Daily
                            Dim tmpValues = result.DailyValues
                            For i = 0 To 364
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Weekly
                            Dim tmpValues = result.WeeklyValues
                            For i = 0 To 52
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Monthly
                            Dim tmpValues = result.MonthlyValues
                            For i = 0 To 11
                                resultValues(i) += tmpValues(i)
                            Next
                        Case ResultTimeStepType.Annual
                            resultValues(0) += result.AnnualValue
                    End Select
                End If
            Next

            ' For an unlisted time step the array stays Nothing.
            Return resultValues
        End Get
    End Property

    ' HVACMonitoring: Provides a factor which is used to calculate the effect of the EMS and current power factor managed within the building.
    '               0.05 - This factor comes from the SBEM manual 7.1, section 3.3 
    '               0.025 - This assumes perfect power factor correction (as per section 3.3 of the SBEM manual 7.1)
    Public Function GetFuelFactor(ByVal _type As epcAnalysis, ByVal _iselectric As Boolean, Optional ByVal _monitoring As Boolean = False, Optional ByVal _actualpowerfactor As Double = 1) As Double
        ' Returns the multiplier applied to annual energy before CO2 conversion. ACTUAL subtracts
        ' 0.05 when monitoring is set and, for electric fuel, also _actualpowerfactor; NOTIONAL
        ' always uses 0.05 and 0.025 and ignores both optional arguments; REFERENCE returns 1; any
        ' other type returns 0.
        Select Case _type
            Case epcAnalysis.ACTUAL
                Dim _bemsmanagementfactor As Double = 0
                If _monitoring = True Then
                    _bemsmanagementfactor = 0.05
                End If
                If _iselectric Then

                    ' Worked values: monitoring on and _actualpowerfactor 0.025 give 1 − (0.05 +
                    ' 0.025) = 0.925; monitoring off with the default 1 gives 1 − (0 + 1) = 0.
                    Return (1 - (_bemsmanagementfactor + _actualpowerfactor))
                Else
                    ' Non-electric fuel ignores the power factor: 0.95 with monitoring, 1 without.
                    Return (1 - _bemsmanagementfactor)
                End If
            Case epcAnalysis.NOTIONAL
                Dim _bemsmanagementfactor As Double = 0.05
                Dim _powerfactor As Double = 0.025

                If _iselectric Then
                    ' Electric notional fuel gives 0.925 and any other notional fuel 0.95.
                    Return (1 - (_bemsmanagementfactor + _powerfactor))
                Else
                    Return (1 - _bemsmanagementfactor)
                End If
            Case epcAnalysis.REFERENCE
                Return 1
            Case Else
                Return 0
        End Select

    End Function

    ''' <summary>
    ''' Sums heating CO2 as AnnualValue / 1000 × FuelSource.CO2Factor × GetFuelFactor for each item.
    ''' For ACTUAL, _actualbuilding is required and its power management factor is recalculated and
    ''' stored on the project's current run as a side effect.
    ''' </summary>
    Public ReadOnly Property HeatingCO2(ByVal _type As epcAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim result As Single
            Dim _powerfaction As Double
            Dim _fuelfactor As Double

            Select Case _type
                Case epcAnalysis.ACTUAL
                    ' Storing the factor on CurrentRun before using it means every ACTUAL CO2
                    ' property call refreshes that run-level value.
                    _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor = _actualbuilding.CalcPowerFactionManagementFactor
                    ' With an ActualPowerManagementFactor of 0.975, _powerfaction becomes 0.025,
                    ' and an electric, monitored item gets 1 − (0.05 + 0.025) = 0.925.
                    _powerfaction = 1 - _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor
                Case epcAnalysis.NOTIONAL
                    ' The NOTIONAL and REFERENCE values passed on are not used by GetFuelFactor,
                    ' which applies fixed notional factors and returns 1 for reference.
                    _powerfaction = 0.025   'From SBEM mannual
                Case epcAnalysis.REFERENCE
                    _powerfaction = 0
            End Select

            _fuelfactor = 0

            For Each _res As ResultItem In Me.Heating
                _fuelfactor = GetFuelFactor(_type, _res.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, _res.HVACMonitoring, _powerfaction)
                ' The dump labels the series in Wh, so dividing by 1000 gives the quantity the CO2
                ' factor is applied to; for example 2,000,000 × 0.2 × 0.95 / 1000 = 380. The
                ' Double product is narrowed into the Single total on each addition.
                result += (_res.AnnualValue / 1000) * _res.FuelSource.CO2Factor * _fuelfactor
            Next

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Same formula and ACTUAL side effect as HeatingCO2, applied to the cooling items.
    ''' </summary>
    Public ReadOnly Property CoolingCO2(ByVal _type As epcAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim result As Single
            Dim _powerfaction As Double
            Dim _fuelfactor As Double

            Select Case _type
                Case epcAnalysis.ACTUAL
                    _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor = _actualbuilding.CalcPowerFactionManagementFactor
                    _powerfaction = 1 - _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor
                Case epcAnalysis.NOTIONAL
                    _powerfaction = 0.025   'From SBEM mannual
                Case epcAnalysis.REFERENCE
                    _powerfaction = 0
            End Select

            _fuelfactor = 0

            For Each _res As ResultItem In Me.Cooling
                _fuelfactor = GetFuelFactor(_type, _res.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, _res.HVACMonitoring, _powerfaction)
                result += (_res.AnnualValue / 1000) * _res.FuelSource.CO2Factor * _fuelfactor
            Next

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Same formula and ACTUAL side effect as HeatingCO2, applied to the DHW items.
    ''' </summary>
    Public ReadOnly Property DHWCO2(ByVal _type As epcAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim result As Single
            Dim _powerfaction As Double
            Dim _fuelfactor As Double

            Select Case _type
                Case epcAnalysis.ACTUAL
                    _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor = _actualbuilding.CalcPowerFactionManagementFactor
                    _powerfaction = 1 - _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor
                Case epcAnalysis.NOTIONAL
                    _powerfaction = 0.025   'From SBEM mannual
                Case epcAnalysis.REFERENCE
                    _powerfaction = 0
            End Select

            _fuelfactor = 0

            For Each _res As ResultItem In Me.DHW
                _fuelfactor = GetFuelFactor(_type, _res.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, _res.HVACMonitoring, _powerfaction)
                result += (_res.AnnualValue / 1000) * _res.FuelSource.CO2Factor * _fuelfactor
            Next

            Return result
        End Get
    End Property


    ''' <summary>
    ''' REFERENCE uses only the SBEM reference total. Other types add the ResultItem fans and pumps
    ''' whose flag is on, then the SBEM pump and fan values whose flag is off, so each of pump and
    ''' fan energy is counted from exactly one source.
    ''' </summary>
    Public ReadOnly Property AuxiliaryCO2(ByVal _type As epcAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim result As Single

            Dim pumpincl As Boolean = CBool(Application.UserAppDataRegistry.GetValue("PumpCalc", False))
            Dim fanincl As Boolean = CBool(Application.UserAppDataRegistry.GetValue("FanCalc", False))

            Dim _powerfaction As Double
            Dim _fuelfactor As Double

            Select Case _type
                Case epcAnalysis.ACTUAL
                    _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor = _actualbuilding.CalcPowerFactionManagementFactor
                    _powerfaction = 1 - _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor
                Case epcAnalysis.NOTIONAL
                    _powerfaction = 0.025   'From SBEM manual
                Case epcAnalysis.REFERENCE
                    _powerfaction = 0
            End Select

            _fuelfactor = 0

            Select Case _type
                Case epcAnalysis.REFERENCE
                    ' Reference factor is always 1, so the result is SBEMAuxRef / 1000 × the first
                    ' auxiliary item's CO2 factor; Auxiliary must hold at least one item.
                    _fuelfactor = GetFuelFactor(epcAnalysis.REFERENCE, Me.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False)
                    result += (SBEMAuxRef / 1000) * Me.Auxiliary(0).FuelSource.CO2Factor * _fuelfactor
                Case Else
                    For Each _res As ResultItem In Me.Auxiliary

                        ' Auxiliary items that are neither Fan nor Pump never contribute CO2 here.
                        If (fanincl And _res.ComponentType = ResultComponentType.Fan) Or (pumpincl And _res.ComponentType = ResultComponentType.Pump) Then
                            ' The electric argument is passed as True for every included item,
                            ' whatever its fuel type.
                            _fuelfactor = GetFuelFactor(_type, True, _res.HVACMonitoring, _powerfaction)
                            result += (_res.AnnualValue / 1000) * _res.FuelSource.CO2Factor * _fuelfactor
                        End If
                    Next

                    If Not pumpincl Then
                        ' Nomon (not sure how to calculate)
                        _fuelfactor = GetFuelFactor(_type, Me.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, _powerfaction)
                        ' The unmonitored half is weighted with monitoring off, so in ACTUAL with
                        ' _powerfaction 0.025 and electric fuel its factor is 0.975.
                        result += (SBEMAuxPumpNoMon / 1000) * Me.Auxiliary(0).FuelSource.CO2Factor * _fuelfactor

                        'mon
                        _fuelfactor = GetFuelFactor(_type, Me.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, True, _powerfaction)
                        ' The monitored half is weighted with monitoring on: 1 − (0.05 + 0.025) =
                        ' 0.925 in the same case.
                        result += (SBEMAuxPumpMon / 1000) * Me.Auxiliary(0).FuelSource.CO2Factor * _fuelfactor
                    End If

                    If Not fanincl Then
                        ' Nomon (not sure how to calculate)
                        _fuelfactor = GetFuelFactor(_type, Me.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, _powerfaction)
                        result += (SBEMAuxFanNoMon / 1000) * Me.Auxiliary(0).FuelSource.CO2Factor * _fuelfactor

                        'mon
                        _fuelfactor = GetFuelFactor(_type, Me.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, True, _powerfaction)
                        result += (SBEMAuxFanMon / 1000) * Me.Auxiliary(0).FuelSource.CO2Factor * _fuelfactor
                    End If
            End Select
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Applies one multiplier to every lighting item: 1 − (_daylightingmanagementfactor +
    ''' _bemsmanagementfactor). ACTUAL derives both from the building and stores both recalculated
    ''' factors on the current run; the fuel type plays no part.
    ''' </summary>
    Public ReadOnly Property LightingCO2(ByVal _type As epcAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim result As Single
            Dim _bemsmanagementfactor, _daylightingmanagementfactor As Double
            Dim _daylightingfactor As Double

            Select Case _type
                Case epcAnalysis.ACTUAL
                    _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor = _actualbuilding.CalcPowerFactionManagementFactor
                    ' Here _bemsmanagementfactor carries the power term, one minus the stored
                    ' power management factor.
                    _bemsmanagementfactor = 1 - _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor
                    _actualbuilding.Project.CurrentRun.ActualLightingManagementFactor = _actualbuilding.CalcLightingManagementFactor
                    _daylightingmanagementfactor = 1 - _actualbuilding.Project.CurrentRun.ActualLightingManagementFactor
                Case epcAnalysis.NOTIONAL
                    _daylightingmanagementfactor = 0.05 'From SBEM mannual
                    _bemsmanagementfactor = 0.025
                Case epcAnalysis.REFERENCE
                    _daylightingmanagementfactor = 0
                    _bemsmanagementfactor = 0
            End Select

            ' Worked values: ACTUAL with management factors 0.975 and 0.9 gives 1 − (0.1 + 0.025)
            ' = 0.875; NOTIONAL gives 0.925; REFERENCE and any unlisted type give 1.
            _daylightingfactor = 1 - (_daylightingmanagementfactor + _bemsmanagementfactor)

            For Each lr As ResultItem In Me.Lighting
                result += (lr.AnnualValue / 1000) * lr.FuelSource.CO2Factor * _daylightingfactor
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Returns a CO2 credit: each displaced item subtracts its converted value, so positive
    ''' generation gives a negative result; non-ACTUAL types return 0.
    ''' </summary>
    Public ReadOnly Property DisplacedElectricityCO2(ByVal _type As epcAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim result As Single
            Dim _fuelfactor As Double = 0

            If _type = epcAnalysis.ACTUAL Then
                For Each _res As ResultItem In Me.DisplacedElectricity

                    If _res.ComponentType = ResultComponentType.CHP Then
                        ' CHP items use the non-electric branch with power factor 1, so the
                        ' multiplier is 0.95 with monitoring and 1 without; other generators use 1
                        ' directly.
                        _fuelfactor = GetFuelFactor(_type, False, _res.HVACMonitoring, 1)
                    Else
                        _fuelfactor = 1
                    End If
                    result -= (_res.AnnualValue / 1000) * _res.FuelSource.CO2Factor * _fuelfactor
                Next
            End If

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Repeats the heating, cooling, DHW, auxiliary, lighting and displaced electricity formulas in
    ''' one pass, so any change to a category property must be mirrored here for the total to match
    ''' the sum of the parts; equipment and solar panel are not included.
    ''' </summary>
    Public ReadOnly Property TotalC02(ByVal _type As epcAnalysis, Optional ByVal _actualbuilding As Building = Nothing) As Single
        Get
            Dim result As Single
            Dim pumpincl As Boolean = CBool(Application.UserAppDataRegistry.GetValue("PumpCalc", False))
            Dim fanincl As Boolean = CBool(Application.UserAppDataRegistry.GetValue("FanCalc", False))
            Dim _bemsmanagementfactor, _daylightingmanagementfactor As Double

            Dim _fuelfactor As Double
            Dim _powerfaction As Double

            Select Case _type
                Case epcAnalysis.ACTUAL
                    _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor = _actualbuilding.CalcPowerFactionManagementFactor
                    _powerfaction = 1 - _actualbuilding.Project.CurrentRun.ActualPowerManagementFactor
                    _actualbuilding.Project.CurrentRun.ActualLightingManagementFactor = _actualbuilding.CalcLightingManagementFactor
                    _daylightingmanagementfactor = 1 - _actualbuilding.Project.CurrentRun.ActualLightingManagementFactor
                Case epcAnalysis.NOTIONAL
                    _daylightingmanagementfactor = 0.05 'From SBEM mannual
                    _powerfaction = 0.025
                Case epcAnalysis.REFERENCE
                    _daylightingmanagementfactor = 0
                    _powerfaction = 0
            End Select

            ' _bemsmanagementfactor here holds the lighting multiplier, equal to LightingCO2's
            ' _daylightingfactor for the same type, e.g. 0.925 for NOTIONAL.
            _bemsmanagementfactor = 1 - (_daylightingmanagementfactor + _powerfaction)
            _fuelfactor = 0

            For Each _res As ResultItem In Me.Heating
                _fuelfactor = GetFuelFactor(_type, _res.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, _res.HVACMonitoring, _powerfaction)
                result += (_res.AnnualValue / 1000) * _res.FuelSource.CO2Factor * _fuelfactor
            Next

            'cooling
            For Each _res As ResultItem In Me.Cooling
                _fuelfactor = GetFuelFactor(_type, _res.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, _res.HVACMonitoring, _powerfaction)
                result += (_res.AnnualValue / 1000) * _res.FuelSource.CO2Factor * _fuelfactor
            Next

            'dhw
            For Each _res As ResultItem In Me.DHW
                _fuelfactor = GetFuelFactor(_type, _res.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, _res.HVACMonitoring, _powerfaction)
                result += (_res.AnnualValue / 1000) * _res.FuelSource.CO2Factor * _fuelfactor
            Next

            'Pumps fans and refrigeration
            'Auxiliary
            If (_type = epcAnalysis.REFERENCE) Then
                ' As in AuxiliaryCO2, the reference case replaces every auxiliary item with the
                ' SBEM reference total on the first auxiliary fuel source.
                _fuelfactor = GetFuelFactor(epcAnalysis.REFERENCE, Me.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False)
                result += (SBEMAuxRef / 1000) * Me.Auxiliary(0).FuelSource.CO2Factor * _fuelfactor
            Else
                For Each _res As ResultItem In Me.Auxiliary

                    If (fanincl And _res.ComponentType = ResultComponentType.Fan) Or (pumpincl And _res.ComponentType = ResultComponentType.Pump) Then
                        _fuelfactor = GetFuelFactor(_type, True, _res.HVACMonitoring, _powerfaction)
                        result += (_res.AnnualValue / 1000) * _res.FuelSource.CO2Factor * _fuelfactor
                    End If
                Next

                If Not pumpincl Then
                    ' Nomon (not sure how to calculate)
                    _fuelfactor = GetFuelFactor(_type, Me.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, _powerfaction)
                    result += (SBEMAuxPumpNoMon / 1000) * Me.Auxiliary(0).FuelSource.CO2Factor * _fuelfactor

                    'mon
                    _fuelfactor = GetFuelFactor(_type, Me.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, True, _powerfaction)
                    result += (SBEMAuxPumpMon / 1000) * Me.Auxiliary(0).FuelSource.CO2Factor * _fuelfactor
                End If

                If Not fanincl Then
                    ' Nomon (not sure how to calculate)
                    _fuelfactor = GetFuelFactor(_type, Me.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, _powerfaction)
                    result += (SBEMAuxFanNoMon / 1000) * Me.Auxiliary(0).FuelSource.CO2Factor * _fuelfactor

                    'mon
                    _fuelfactor = GetFuelFactor(_type, Me.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, True, _powerfaction)
                    result += (SBEMAuxFanMon / 1000) * Me.Auxiliary(0).FuelSource.CO2Factor * _fuelfactor
                End If
            End If

            'Lighting        
            For Each lr As ResultItem In Me.Lighting
                ' Lighting uses the shared multiplier rather than GetFuelFactor, so neither
                ' monitoring nor fuel type affects it.
                result += (lr.AnnualValue / 1000) * lr.FuelSource.CO2Factor * _bemsmanagementfactor
            Next

            'Displaced electricity
            If _type = epcAnalysis.ACTUAL Then
                For Each _res As ResultItem In Me.DisplacedElectricity

                    If _res.ComponentType = ResultComponentType.CHP Then
                        _fuelfactor = GetFuelFactor(_type, False, _res.HVACMonitoring, 1)
                    Else
                        _fuelfactor = 1
                    End If
                    ' Subtracting makes generated electricity reduce the total, matching
                    ' DisplacedElectricityCO2.
                    result -= (_res.AnnualValue / 1000) * _res.FuelSource.CO2Factor * _fuelfactor
                Next
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Highest hourly total for one fuel source across the categories summed by
    ''' ConsumptionByFuelSource; the hourly path includes every auxiliary item regardless of the
    ''' pump and fan flags and no SBEM values.
    ''' </summary>
    Public ReadOnly Property FuelSourcePeak(ByVal fs As TPDx.FuelSource) As Single
        Get
            Dim resultValue As Single = 0

            ' This needs the hourly array of 8760 values, and the call requires at least one
            ' auxiliary item; a peak starting at 0 means all-negative hours report 0.
            Dim values As Single() = Me.ConsumptionByFuelSource(fs, ResultTimeStepType.Hourly)

            'Find the new peak.
            For i = 0 To 8759
                If values(i) > resultValue Then
                    resultValue = values(i)
                End If
            Next

            Return resultValue
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Writes every series to a CSV file at path, transposed so each series is a column and each
    ''' hour a row; any exception is caught, printed to the console, and ends the dump without a
    ''' file being written.
    ''' </summary>
    Public Sub RawDataDump(ByVal path As String, ByVal name As String)
        Try
            ' One output column per item in every category plus 10 spare columns, which hold the
            ' label column, the blank separator and the SBEM header and three SBEM columns.
            Dim columns As Integer = HeatingField.Count + CoolingField.Count + DHWField.Count + AuxiliaryField.Count + LightingField.Count + DisplacedElecField.Count + EquipmentField.Count + SolarPanelField.Count + DemandField.Count + 10
            ' Rows 0–9 hold the name, floor areas, notes and series headers; hourly values fill
            ' rows 10–8769, and the extra rows leave room for the SBEM month values.
            Dim rows As Integer = 365 * 24 + 20
            ' The first index is the output column and the second the output row; the write loop
            ' reads array(j, i) with j as column.
            Dim array(columns, rows) As String

            Dim currentrow As Integer = 0

            'building name
            array(0, 0) = name
            array(0, 1) = "Floor Area (m²)"
            array(1, 1) = FloorAreaField.ToString
            array(0, 2) = "Shell/Core Floor Area (m²)"
            array(1, 2) = ShellAndCoreFloorAreaField.ToString

            array(0, 4) = "*Auxiliary energy is as calculated by Tas (DSM) and is included for completeness.  It is not used in BRUKL generation.  See SBEM values for auxiliary values."
            array(0, 5) = "**SBEM Auxiliary values are only calculated on a monthly basis."

            ' Despite its name, currentrow selects the output column; column 0 carries the header
            ' labels in rows 6–9 and hour numbers below them.
            array(currentrow, 6) = "Data Type"
            array(currentrow, 7) = "Fuel Type"
            array(currentrow, 8) = "CO2 Factor"
            array(currentrow, 9) = "Unit"
            ' Hour number i sits in row i + 9, so hour 1 lines up with HourlyValues(0) written at
            ' row 10 for each series.
            For i = 1 To 365 * 24
                array(currentrow, i + 9) = i.ToString
            Next
            currentrow += 1

            'Heating
            For Each item In HeatingField
                Dim str As String = ""
                Try
                    ' Each failed cast is swallowed; when both casts succeed the group name wins,
                    ' and when neither does the plain label is used.
                    str = DirectCast(item.GetObject, compBase).Name
                Catch ex As Exception

                End Try
                Try
                    str = DirectCast(item.GetObject, TPDx.BaseGroup).Name
                Catch ex As Exception

                End Try
                If Not str = "" Then
                    array(currentrow, 6) = str.Replace(",", "_") & " Heating Consumption"
                Else
                    array(currentrow, 6) = "Heating Consumption"
                End If

                array(currentrow, 7) = item.FuelSource.Name.Replace(",", "_")
                ' Commas in names become underscores and decimal commas become points so values
                ' from comma-decimal cultures don't split into extra CSV fields.
                array(currentrow, 8) = item.FuelSource.CO2Factor.ToString.Replace(",", ".")
                array(currentrow, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    array(currentrow, i + 10) = item.HourlyValues(i).ToString.Replace(",", ".")
                Next
                currentrow += 1
            Next

            'Cooling
            For Each item In CoolingField
                ' DirectCast returns Nothing for a Nothing object, giving the plain label, but any
                ' object that is not a compBase throws and ends the whole dump.
                Dim comp As TPDx.compBase = DirectCast(item.GetObject, compBase)
                If Not comp Is Nothing Then
                    array(currentrow, 6) = comp.Name.Replace(",", "_") & " Cooling Consumption"
                Else
                    array(currentrow, 6) = "Cooling Consumption"
                End If
                array(currentrow, 7) = item.FuelSource.Name.Replace(",", "_")
                array(currentrow, 8) = item.FuelSource.CO2Factor.ToString.Replace(",", ".")
                array(currentrow, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    array(currentrow, i + 10) = item.HourlyValues(i).ToString.Replace(",", ".")
                Next
                currentrow += 1
            Next

            'DHW
            For Each item In DHWField
                Dim comp As TPDx.compBase = DirectCast(item.GetObject, compBase)
                If Not comp Is Nothing Then
                    array(currentrow, 6) = comp.Name.Replace(",", "_") & " DHW Consumption"
                Else
                    array(currentrow, 6) = "DHW Consumption"
                End If
                array(currentrow, 7) = item.FuelSource.Name.Replace(",", "_")
                array(currentrow, 8) = item.FuelSource.CO2Factor.ToString.Replace(",", ".")
                array(currentrow, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    array(currentrow, i + 10) = item.HourlyValues(i).ToString.Replace(",", ".")
                Next
                currentrow += 1
            Next

            'Auxiliary
            For Each item In AuxiliaryField
                ' Auxiliary columns are labelled by component type and marked with the asterisk
                ' that the note in row 4 explains.
                array(currentrow, 6) = "*Auxiliary: " & item.ComponentType.ToString
                array(currentrow, 7) = item.FuelSource.Name.Replace(",", "_")
                array(currentrow, 8) = item.FuelSource.CO2Factor.ToString.Replace(",", ".")
                array(currentrow, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    array(currentrow, i + 10) = item.HourlyValues(i).ToString.Replace(",", ".")
                Next
                currentrow += 1
            Next

            'Lighting
            For Each item In LightingField
                array(currentrow, 6) = "Lighting"
                array(currentrow, 7) = item.FuelSource.Name.Replace(",", "_")
                array(currentrow, 8) = item.FuelSource.CO2Factor.ToString.Replace(",", ".")
                array(currentrow, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    array(currentrow, i + 10) = item.HourlyValues(i).ToString.Replace(",", ".")
                Next
                currentrow += 1
            Next

            'equipment
            For Each item In EquipmentField
                array(currentrow, 6) = "Equipment"
                array(currentrow, 7) = item.FuelSource.Name.Replace(",", "_")
                array(currentrow, 8) = item.FuelSource.CO2Factor.ToString.Replace(",", ".")
                array(currentrow, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    array(currentrow, i + 10) = item.HourlyValues(i).ToString.Replace(",", ".")
                Next
                currentrow += 1
            Next

            'Displaced electricity
            For Each item In DisplacedElecField
                array(currentrow, 6) = "Generated: " & item.ComponentType.ToString
                array(currentrow, 7) = item.FuelSource.Name.Replace(",", "_")
                array(currentrow, 8) = item.FuelSource.CO2Factor.ToString.Replace(",", ".")
                array(currentrow, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    array(currentrow, i + 10) = item.HourlyValues(i).ToString.Replace(",", ".")
                Next
                currentrow += 1
            Next

            ' Solar Panel
            For Each item In SolarPanelField
                ' Solar panel items have no fuel or CO2 values in the dump.
                array(currentrow, 6) = "Generated: Solar Panel"
                array(currentrow, 7) = "N/A"
                array(currentrow, 8) = "N/A"
                array(currentrow, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    array(currentrow, i + 10) = item.HourlyValues(i).ToString.Replace(",", ".")
                Next
                currentrow += 1
            Next

            ' Demand
            For Each item In Me.DemandField
                ' Demand columns are labelled by the item's type value.
                array(currentrow, 6) = "Demand: " & item.type.ToString
                array(currentrow, 7) = "N/A"
                array(currentrow, 8) = "N/A"
                array(currentrow, 9) = "Wh"
                For i = 0 To 365 * 24 - 1
                    array(currentrow, i + 10) = item.HourlyValues(i).ToString.Replace(",", ".")
                Next
                currentrow += 1
            Next

            'Sbem Aux fans
            currentrow += 1

            ' The previous increment leaves one empty column between the hourly series and this
            ' SBEM header column, whose month labels occupy rows 10–21.
            array(currentrow, 6) = "**SBEM Calculated Auxiliary"
            array(currentrow, 7) = "Fuel Type"
            array(currentrow, 8) = "CO2 Factor"
            array(currentrow, 9) = "Unit"
            array(currentrow, 10) = "Jan"
            array(currentrow, 11) = "Feb"
            array(currentrow, 12) = "Mar"
            array(currentrow, 13) = "Apr"
            array(currentrow, 14) = "May"
            array(currentrow, 15) = "Jun"
            array(currentrow, 16) = "Jul"
            array(currentrow, 17) = "Aug"
            array(currentrow, 18) = "Sep"
            array(currentrow, 19) = "Oct"
            array(currentrow, 20) = "Nov"
            array(currentrow, 21) = "Dec"
            currentrow += 1

            array(currentrow, 6) = "SBEM Fans"
            ' Fuel name and CO2 factor come from the first auxiliary item, so an empty auxiliary
            ' collection throws and ends the dump.
            array(currentrow, 7) = AuxiliaryField.First.FuelSource.Name.Replace(",", "_")
            array(currentrow, 8) = AuxiliaryField.First.FuelSource.CO2Factor.ToString.Replace(",", ".")
            array(currentrow, 9) = "Wh"
            For i = 0 To 11
                Try
                    ' Each month shows unmonitored plus monitored values, e.g. 100 + 50 = 150 for
                    ' January; a missing index is caught per cell and written as "-".
                    array(currentrow, i + 10) = (Me.SBEMAuxFanField(i) + Me.SBEMAuxFanField(i + 12)).ToString.Replace(",", ".")
                Catch ex As Exception
                    array(currentrow, i + 10) = "-"
                End Try
            Next
            currentrow += 1

            array(currentrow, 6) = "SBEM Pumps"
            array(currentrow, 7) = AuxiliaryField.First.FuelSource.Name.Replace(",", "_")
            array(currentrow, 8) = AuxiliaryField.First.FuelSource.CO2Factor.ToString.Replace(",", ".")
            array(currentrow, 9) = "Wh"
            For i = 0 To 11
                Try
                    array(currentrow, i + 10) = (Me.SBEMAuxPumpField(i) + Me.SBEMAuxPumpField(i + 12)).ToString.Replace(",", ".")
                Catch ex As Exception
                    array(currentrow, i + 10) = "-"
                End Try
            Next
            currentrow += 1

            array(currentrow, 6) = "SBEM Reference"
            array(currentrow, 7) = AuxiliaryField.First.FuelSource.Name.Replace(",", "_")
            array(currentrow, 8) = AuxiliaryField.First.FuelSource.CO2Factor.ToString.Replace(",", ".")
            array(currentrow, 9) = "Wh"
            For i = 0 To 11
                Try
                    ' The reference row has one value per month, so only indices 0–11 are read.
                    array(currentrow, i + 10) = (Me.SBEMAuxRefField(i)).ToString.Replace(",", ".")
                Catch ex As Exception
                    array(currentrow, i + 10) = "-"
                End Try
            Next

            ' StreamWriter overwrites any existing file at path.
            Dim sw As New System.IO.StreamWriter(path)
            For i = 0 To rows
                For j = 0 To columns
                    ' Every field, including the last, is followed by a comma, so each of the 8781
                    ' lines ends in a comma.
                    sw.Write(array(j, i) & ",")
                Next
                sw.Write(vbCrLf)
            Next
            sw.Close()

        Catch ex As Exception
            Console.WriteLine("dump failed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every field, including the SBEM arrays, floor areas and file references, under fixed
    ''' tag names; the tag names are the stored format, so renaming one changes what is written.
    ''' </summary>
    Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Heating", Me.HeatingField)
        node.Serialise("Cooling", Me.CoolingField)
        node.Serialise("DHW", Me.DHWField)
        node.Serialise("Auxiliary", Me.AuxiliaryField)
        node.Serialise("Lighting", Me.LightingField)
        ' The tag is DisplacedElec, matching the field name rather than the DisplacedElectricity
        ' property.
        node.Serialise("DisplacedElec", Me.DisplacedElecField)
        node.Serialise("Equipment", Me.EquipmentField)
        node.Serialise("SolarPanel", Me.SolarPanelField)
        node.Serialise("Demand", Me.DemandField)
        ' SBEM arrays are written as Double collections with the 24/24/12 layout described at
        ' their fields.
        node.Serialise("SBEMAuxFan", Me.SBEMAuxFanField)
        node.Serialise("SBEMAuxPump", Me.SBEMAuxPumpField)
        node.Serialise("SBEMAuxRef", Me.SBEMAuxRefField)
        node.Serialise("FloorArea", Me.FloorAreaField)
        node.Serialise("ShellAndCoreFloorArea", Me.ShellAndCoreFloorAreaField)

        node.Serialise("BRUKLPDF", Me.BRUKLPDFField)
        node.Serialise("BRUKL2", Me.BRUKL2Field)
        node.Serialise("BRUKLLOG", Me.BRUKLLOGField)
        node.Serialise("BRUKLERR", Me.BRUKLERRField)
        node.Serialise("EquivalentSFPFile", Me.EquivalentSFPFileField)

        node.Serialise("EPCPDF", Me.EPCPDFField)
        node.Serialise("EPCRECPDF", Me.EPCRECPDFField)
        node.Serialise("EPCSRECPDF", Me.EPCSRECPDFField)
        node.Serialise("EPCEPCWPDF", Me.EPCEPCWPDFField)
        node.Serialise("EPCERR", Me.EPCERRField)
        node.Serialise("EPCLOG", Me.EPCLOGField)
    End Sub


End Class

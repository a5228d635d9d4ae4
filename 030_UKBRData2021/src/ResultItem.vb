' Holds one series of hourly results for a 8760-hour year and derives daily, weekly, monthly,
' annual and peak figures from it, scaling every hour by 0.95 on each read when HVACMonitoring is
' set. A result can be linked to one source object, which is a component, a group or a renewable.
' Serialise stores that link as list indexes into the template of FileSet.CurrentSavingFileSet and
' rebuilds the reference on read, so the template's lists must already be loaded in the same order
' when reading. Monthly totals are cached lazily and can be overwritten, and AnnualSum adds those
' cached months rather than the hourly series.
Imports TPDx2021
Imports System.Runtime.CompilerServices

Public Class ResultItem
    Implements IResultItem

#Region "Stored data"
    ''' <summary>
    ''' Raw hourly values, kept unscaled; the monitoring factor is applied only when HourlyValues is
    ''' read. The daily, weekly and month-count aggregations index hours 0 to 8759 directly, so
    ''' fewer than 8760 entries makes them throw.
    ''' </summary>
    Private HourlyValuesField As New List(Of Single)
    ''' <summary>
    ''' Only one of these three link slots is filled by SetObject, because each TryCast yields
    ''' Nothing for an object of another type; GetObject returns the first non-null slot in the
    ''' order component, group, renewable.
    ''' </summary>
    Private tpdxCompObject As compBase
    Private tpdxGrpObject As BaseGroup
    Private tpdxRenewObject As Renewable
    ''' <summary>
    ''' Cache of monthly totals filled by MonthlySum, where 0 means not yet computed; a month whose
    ''' true total is zero is therefore recomputed on every read.
    ''' </summary>
    Private MonthlySumsField(0 To 11) As Double
    Private AnnualSumField As Double
#End Region

#Region "Constructors"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies the hourly list into a new list, so later edits to either item do not affect the
    ''' other. The fuel source is remapped through fsrc, whose Item lookup throws if the old source
    ''' has no entry. The linked source object and the monthly cache are not copied.
    ''' </summary>
    Public Sub New(toCopy As ResultItem, fsrc As Dictionary(Of IFuelSource, IFuelSource))
        HourlyValuesField = New List(Of Single)(toCopy.HourlyValuesField)
        If toCopy.FuelSource IsNot Nothing Then FuelSource = fsrc.Item(toCopy.FuelSource)
        ComponentType = toCopy.ComponentType
        HVACMonitoring = toCopy.HVACMonitoring
    End Sub
#End Region

#Region "Accessors - Reading and Writing"

    Public Property HourlyValues As Single() Implements IResultItem.HourlyValues
        Get
            ' ToArray returns a fresh array, so callers may modify the result without changing the
            ' stored series.
            Dim vals() As Single = HourlyValuesField.ToArray
            If HVACMonitoring Then
                ' The scaling covers only indexes 0 to 8759, for example a stored 100 is returned
                ' as 95; with fewer than 8760 stored values this loop throws.
                For i As Integer = 0 To 8759 'monitoring gains are added all year round (plantroom components)
                    vals(i) *= 0.95
                Next
            End If
            Return vals
        End Get
        Set(value As Single())
            ' Stores the values exactly as given, and the 0.95 factor is applied again on the next
            ' read if HVACMonitoring is true. Already-filled entries in the monthly cache are not
            ' refreshed by this setter.
            HourlyValuesField = value.ToList
        End Set
    End Property

    ''' <summary>
    ''' Passing any object resets all three slots, so a previous link is cleared; an object of none
    ''' of the three types leaves every slot as Nothing.
    ''' </summary>
    Public Sub SetObject(obj As Object) Implements IResultItem.SetObject
        tpdxCompObject = TryCast(obj, compBase)
        tpdxGrpObject = TryCast(obj, BaseGroup)
        tpdxRenewObject = TryCast(obj, Renewable)
    End Sub

    Public Function GetObject() As Object Implements IResultItem.GetObject
        If tpdxCompObject IsNot Nothing Then
            Return tpdxCompObject
        ElseIf tpdxGrpObject IsNot Nothing Then
            Return tpdxGrpObject
        ElseIf tpdxRenewObject IsNot Nothing Then
            Return tpdxRenewObject
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds on HourlyValues, so daily totals already include the monitoring factor.
    ''' </summary>
    Public ReadOnly Property DailyValues As Single() Implements IResultItem.DailyValues
        Get
            'creates an array of daily value totals from the hourly value array, assuming 24 hours per day.
            Dim hrlyVals() As Single = Me.HourlyValues
            Dim daysArr(0 To 364) As Single
            For i As Integer = 0 To 364
                daysArr(i) = 0
            Next
            ' The count starts at -1 so that hour 0 moves it to day 0; hour 24 starts day 1, and
            ' hour 8759 falls in day 364, which fills all 365 days exactly.
            Dim count As Integer = -1
            For i As Integer = 0 To 8759
                Dim val As Single = hrlyVals(i)
                If i Mod 24 = 0 Then
                    count += 1
                End If
                daysArr(count) += val
            Next
            Return daysArr
        End Get
    End Property

    Public ReadOnly Property WeeklyValues As Single() Implements IResultItem.WeeklyValues
        Get
            'creates an array of week value totals from the hourly value array, assuming we use an extra week at the end to capture the full year
            Dim hrlyVals() As Single = Me.HourlyValues
            ' Only indexes 0 to 52 receive values: 52 full weeks cover hours 0 to 8735, and hour
            ' 8736, which is 52 times 168, starts week 52 holding the last 24 hours. Entries 53 to
            ' 364 stay zero.
            Dim weeksArr(0 To 364) As Single
            For i As Integer = 0 To 364
                weeksArr(i) = 0
            Next
            Dim count As Integer = -1
            For i As Integer = 0 To 8759
                Dim val As Single = hrlyVals(i)
                If i Mod 168 = 0 Then
                    count += 1
                End If
                weeksArr(count) += val
            Next
            Return weeksArr
        End Get
    End Property


    Public ReadOnly Property MonthlyValues As Single() Implements IResultItem.MonthlyValues
        Get
            'creates an array of month total values, note assumes the UK year - NOT SUITABLE FOR OTHER LOCATIONS
            Dim monthsArr(0 To 11) As Single
            For i As Integer = 0 To 11
                monthsArr(i) = 0
            Next
            ' Monthly totals are sums of the daily totals, so they also carry the monitoring
            ' factor.
            Dim dailyVals() = Me.DailyValues
            Dim count As Integer = 0 'month count
            For i As Integer = 0 To 364
                Select Case i
                    ' These are the cumulative day counts of a non-leap year, for example 31 is 1
                    ' February and 59 is 1 March. Day 0 stays in month 0, and day 364 ends in
                    ' month 11.
                    Case 31, 59, 90, 120, 151, 181, 212, 243, 273, 304, 334 'these dates in days (indexed) are the 1st of each month
                        count += 1
                    Case Else
                        'do nothing
                End Select
                Dim val As Single = dailyVals(i)
                monthsArr(count) += val
            Next
            Return monthsArr
        End Get
    End Property

    ''' <summary>
    ''' Sums the scaled hourly array in Single precision over its actual length, not a fixed 8760.
    ''' </summary>
    Public ReadOnly Property AnnualValue As Single Implements IResultItem.AnnualValue
        Get
            'evaluates the total for all results
            Dim total As Single = 0
            Dim hrlyVals() As Single = Me.HourlyValues
            For i As Integer = 0 To hrlyVals.Count - 1
                total += hrlyVals(i)
            Next i
            Return total
        End Get
    End Property

    Public ReadOnly Property Peak As Single
        Get
            ' Starting from 0 means an empty or all-negative series reports a peak of 0.
            Dim max As Single = 0
            Dim hrlyVals() As Single = Me.HourlyValues
            For i As Integer = 0 To hrlyVals.Count - 1
                If hrlyVals(i) > max Then max = hrlyVals(i)
            Next
            Return max
        End Get
    End Property

    ''' <summary>
    ''' Counts the hours with a non-zero scaled value in each month rather than summing them, and
    ''' returns the counts as Single.
    ''' </summary>
    Public Function GetMonthlyNonZeroResults() As Single() Implements IResultItem.GetMonthlyNonZeroResults
        Dim monthlyRes(0 To 11) As Single
        For i As Integer = 0 To 11
            monthlyRes(i) = 0
        Next
        '11 month day values (approx)
        Dim hourlyVals() As Single = Me.HourlyValues
        Dim count As Integer = 0
        For i As Integer = 0 To 8759
            Select Case i
                ' Each boundary is a MonthlyValues day boundary times 24, for example 744 is 31
                ' times 24 and 1416 is 59 times 24. The hour counts therefore follow the same
                ' months as the day totals.
                Case 744, 1416, 2160, 2880, 3624, 4344, 5088, 5832, 6552, 7296, 8016 'these hours are approx. month ends
                    count += 1
                Case Else
                    'do nothing
            End Select
            Dim val As Single = hourlyVals(i)
            If val <> 0 Then
                monthlyRes(count) += 1
            End If
        Next
        Return monthlyRes
    End Function
#End Region

    ''' <summary>
    ''' Used as the callback through which SerialiseIndex assigns the fuel source when reading.
    ''' </summary>
    Public Sub SetFuelSource(y As IFuelSource) Implements IResultItem.SetFuelSource
        FuelSource = y
    End Sub

    ''' <summary>
    ''' Used as the callback through which SerialiseIndex assigns the renewable link when reading.
    ''' </summary>
    Public Sub SettpdxRenewObject(y As Renewable) Implements IResultItem.SettpdxRenewObject
        Me.tpdxRenewObject = y
    End Sub

    ''' <summary>
    ''' One routine serves both writing and reading, with node.Type choosing the direction. The key
    ''' names must match between the two branches.
    ''' </summary>
    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("HourlyValues", HourlyValuesField)
        ' Links are stored as indexes into the current template, so without a template only the
        ' hourly values, component type and monitoring flag are serialised.
        If FileSet.CurrentSavingFileSet.TPDxTemplate IsNot Nothing Then
            'serialise the fuel source
            node.SerialiseIndex("FuelSource", FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.FuelSources, FuelSource, AddressOf SetFuelSource)
            ' On write the link's exact runtime type chooses the key set, because GetType Is does
            ' not match subclasses. Any component type not listed explicitly is looked up as a
            ' direct circuit component.
            If node.Type = XmlWrapper.WRType.Write Then
                'this value is retrieved on write
                If Me.tpdxCompObject IsNot Nothing Then
                    'mark result source
                    If tpdxCompObject.GetType Is GetType(sysCompBase) Then
                        'this will likely be a system component
                        Dim c As sysCompBase = DirectCast(tpdxCompObject, sysCompBase)
                        ' A system component is located through its parent. It is written as a
                        ' system index plus component index, or with a member index too when the
                        ' parent is a member of a system.
                        Functions.TasAssert(c.ParentObject IsNot Nothing)
                        Dim ind As Integer = c.ParentObject.Components.IndexOf(tpdxCompObject)
                        Dim indS As Integer
                        Dim indM As Integer
                        ' When the parent is the system itself, indM stays -1 and the member key
                        ' is not written. The reader initialises every index to -1 and treats -1
                        ' as absent.
                        If c.ParentObject.GetType Is GetType(HVACSystem) Then
                            Dim sys As HVACBase = c.ParentObject
                            indS = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems.IndexOf(sys)
                            indM = -1
                            Functions.TasAssert(indS <> -1)
                        Else
                            Dim mem As HVACSystemMember = DirectCast(c.ParentObject, HVACSystemMember)
                            Dim sys As HVACSystem = mem.Parent
                            indS = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems.IndexOf(sys)
                            indM = sys.Members.IndexOf(mem)
                            Functions.TasAssert(indS <> -1)
                            Functions.TasAssert(indM <> -1)
                        End If
                        node.Serialise("tpdxCompObject_System", indS)
                        If indM <> -1 Then node.Serialise("tpdxCompObject_Member", indM)
                        node.Serialise("tpdxCompObject_Component", ind)
                    ElseIf tpdxCompObject.GetType Is GetType(compBoilerProfile) Then
                        'This will be a boiler profile
                        Dim cProfile As compBoilerProfile = TryCast(tpdxCompObject, compBoilerProfile)
                        ' A boiler profile is stored as three indexes: the circuit, the boiler's
                        ' position in that circuit, and the profile's position within the boiler.
                        Dim boiler As compBoiler = cProfile.Parent
                        Dim indA As Integer = boiler.BoilerProfiles.IndexOf(cProfile)
                        Dim indB As Integer = -1
                        Dim indC As Integer = -1
                        ' The inner Exit For leaves only the component loop, and the check after
                        ' it stops the circuit loop, so the first circuit containing the boiler
                        ' wins.
                        For i As Integer = 0 To FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits.Count - 1 'Circuit Indexes
                            Dim c As BaseCircuit = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(i)
                            For j As Integer = 0 To c.Components.Count - 1
                                If c.Components(j) Is boiler Then
                                    indB = j
                                    indC = i
                                    Exit For
                                End If
                            Next
                            If indB <> -1 Then Exit For
                        Next
                        Functions.TasAssert(indB <> -1 And indC <> -1 And indA <> -1)
                        node.Serialise("tpdxCompObject_Circuit", indC)
                        node.Serialise("tpdxCompObject_Component", indB)
                        node.Serialise("tpdxCompObject_SubComponent", indA)
                    ElseIf tpdxCompObject.GetType Is GetType(compChillerProfile) Then
                        'This will be a chiller profile
                        Dim cProfile As compChillerProfile = TryCast(tpdxCompObject, compChillerProfile)
                        ' This branch does the same for a chiller profile: its chiller's circuit,
                        ' the chiller's position, and the profile's position in ChillerProfiles.
                        Dim chiller As compChiller = cProfile.Parent
                        Dim indA As Integer = chiller.ChillerProfiles.IndexOf(cProfile)
                        Dim indB As Integer = -1
                        Dim indC As Integer = -1
                        For i As Integer = 0 To FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits.Count - 1 'Circuit Indexes
                            Dim c As BaseCircuit = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(i)
                            For j As Integer = 0 To c.Components.Count - 1
                                If c.Components(j) Is chiller Then
                                    indB = j
                                    indC = i
                                    Exit For
                                End If
                            Next
                            If indB <> -1 Then Exit For
                        Next
                        Functions.TasAssert(indB <> -1 And indC <> -1 And indA <> -1)
                        node.Serialise("tpdxCompObject_Circuit", indC)
                        node.Serialise("tpdxCompObject_Component", indB)
                        node.Serialise("tpdxCompObject_SubComponent", indA)
                    Else
                        'must be a circuit-level component 
                        'find the circuit and component number and store
                        Dim indB As Integer = -1
                        Dim indC As Integer = -1
                        For i As Integer = 0 To FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits.Count - 1 'Circuit Indexes
                            Dim c As BaseCircuit = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(i)
                            For j As Integer = 0 To c.Components.Count - 1
                                If c.Components(j) Is tpdxCompObject Then
                                    indB = j
                                    indC = i
                                    Exit For
                                End If
                            Next
                            If indB <> -1 Then Exit For
                        Next
                        Functions.TasAssert(indB <> -1 And indC <> -1)
                        node.Serialise("tpdxCompObject_Circuit", indC)
                        node.Serialise("tpdxCompObject_Component", indB)
                    End If
                End If
            Else
                'This is being read, need to find the component if possible
                Dim indS As Integer = -1
                Dim indS2 As Integer = -1
                Dim indC As Integer = -1
                Dim indM As Integer = -1 'group member index
                Dim indCOMP2 As Integer = -1 'sub-component index
                ' All five keys are read whether present or not, and the shared Component key
                ' lands in indS. A system index takes precedence over a circuit index. For
                ' example, system 2, member 1 and component 4 resolve to
                ' Systems(2).Members(1).Components(4).
                node.Serialise("tpdxCompObject_System", indS2)
                node.Serialise("tpdxCompObject_Circuit", indC)
                node.Serialise("tpdxCompObject_Member", indM)
                node.Serialise("tpdxCompObject_Component", indS)
                node.Serialise("tpdxCompObject_SubComponent", indCOMP2)
                If indS2 <> -1 And indS <> -1 Then
                    If indM <> -1 Then
                        Me.tpdxCompObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems(indS2).Members(indM).Components(indS)
                    Else
                        Me.tpdxCompObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems(indS2).Components(indS)
                    End If
                ElseIf indC <> -1 And indS <> -1 Then
                    ' A sub-component index means the circuit component is a boiler or chiller,
                    ' and the profile is fetched from that parent's list.
                    If indCOMP2 <> -1 Then
                        'must be sub-component
                        Dim parentX As compBase = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(indC).Components(indS)
                        Functions.TasAssert(parentX.GetType Is GetType(compBoiler) OrElse parentX.GetType Is GetType(compChiller))
                        If parentX.GetType Is GetType(compBoiler) Then
                            Dim bRun As compBoiler = DirectCast(parentX, compBoiler)
                            Me.tpdxCompObject = bRun.BoilerProfiles(indCOMP2)
                        ElseIf parentX.GetType Is GetType(compChiller) Then
                            Dim cRun As compChiller = DirectCast(parentX, compChiller)
                            Me.tpdxCompObject = cRun.ChillerProfiles(indCOMP2)
                        End If
                    Else
                        Me.tpdxCompObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(indC).Components(indS)
                    End If
                End If
            End If
            ' Each group is written under a key named for its exact type, holding its index in the
            ' matching plantroom list. A group of any other type writes no key.
            If node.Type = XmlWrapper.WRType.Write Then
                'this value is retrieved on write
                If Me.tpdxGrpObject IsNot Nothing Then
                    'mark result source
                    If tpdxGrpObject.GetType Is GetType(HeatGroup) Then
                        Dim x As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.HeatGroups.IndexOf(tpdxGrpObject)
                        Functions.TasAssert(x <> -1)
                        node.Serialise("HeatGroup", x)
                    ElseIf tpdxGrpObject.GetType Is GetType(CoolGroup) Then
                        Dim x As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.CoolGroups.IndexOf(tpdxGrpObject)
                        Functions.TasAssert(x <> -1)
                        node.Serialise("CoolGroup", x)
                    ElseIf tpdxGrpObject.GetType Is GetType(RefGroup) Then
                        Dim x As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.RefrigerantGroups.IndexOf(tpdxGrpObject)
                        Functions.TasAssert(x <> -1)
                        node.Serialise("RefGroup", x)
                    ElseIf tpdxGrpObject.GetType Is GetType(DHWGroup) Then
                        Dim x As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.DHWGroups.IndexOf(tpdxGrpObject)
                        Functions.TasAssert(x <> -1)
                        node.Serialise("DHWGroup", x)
                    ElseIf tpdxGrpObject.GetType Is GetType(ElecGroup) Then
                        Dim x As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.ElectricGroups.IndexOf(tpdxGrpObject)
                        Functions.TasAssert(x <> -1)
                        node.Serialise("ElecGroup", x)
                    ElseIf tpdxGrpObject.GetType Is GetType(FuelGroup) Then
                        Dim x As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.FuelGroups.IndexOf(tpdxGrpObject)
                        Functions.TasAssert(x <> -1)
                        node.Serialise("FuelGroup", x)
                    End If
                End If
            Else
                'This is being read, need to find the group if possible
                Dim ind As Integer = -1
                ' Keys are tried in a fixed order, and the first one that yields an index other
                ' than -1 sets the group; later keys are then skipped.
                If ind = -1 Then
                    node.Serialise("HeatGroup", ind)
                    If ind <> -1 Then Me.tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.HeatGroups(ind)
                End If
                If ind = -1 Then
                    node.Serialise("CoolGroup", ind)
                    If ind <> -1 Then Me.tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.CoolGroups(ind)
                End If
                If ind = -1 Then
                    node.Serialise("RefGroup", ind)
                    If ind <> -1 Then Me.tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.RefrigerantGroups(ind)
                End If
                If ind = -1 Then
                    node.Serialise("DHWGroup", ind)
                    If ind <> -1 Then Me.tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.DHWGroups(ind)
                End If
                If ind = -1 Then
                    node.Serialise("ElecGroup", ind)
                    If ind <> -1 Then Me.tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.ElectricGroups(ind)
                End If
                If ind = -1 Then
                    node.Serialise("FuelGroup", ind)
                    If ind <> -1 Then Me.tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.FuelGroups(ind)
                End If
            End If
            'serialise the renewable object
            node.SerialiseIndex("tpdxRenewObject", FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Renewables, tpdxRenewObject, AddressOf SettpdxRenewObject)
        End If
        ' The component type and monitoring flag are written and read whether or not a template
        ' exists.
        node.SerialiseEnum("SourceComponentType", ComponentType)
        node.Serialise("HVACMonitoring", HVACMonitoring)
    End Sub

    ''' <summary>
    ''' Lazily fills the cache from MonthlyValues when the stored value is 0. A value set to 0 is
    ''' therefore recomputed on the next read. m must be 0 to 11 or the array access throws.
    ''' </summary>
    Public Property MonthlySum(m As Integer) As Double Implements IResultItem.MonthlySum
        Get
            If Me.MonthlySumsField(m) = 0 Then
                Me.MonthlySumsField(m) = Me.MonthlyValues(m)
            End If
            Return Me.MonthlySumsField(m)
        End Get
        Set(value As Double)
            Me.MonthlySumsField(m) = value
        End Set
    End Property

    ''' <summary>
    ''' Adds the twelve MonthlySum values in Double, so overridden months are included. The result
    ''' can differ from AnnualValue, which sums the hourly series.
    ''' </summary>
    Public ReadOnly Property AnnualSum As Double
        Get
            Dim total As Double = 0
            For i As Integer = 0 To 11
                total += Me.MonthlySum(i)
            Next
            Return total
        End Get
    End Property

    Public Property FuelSource As IFuelSource Implements IResultItem.FuelSource

    Public Property ComponentType As ResultComponentType Implements IResultItem.ComponentType

    ''' <summary>
    ''' When true, every read of HourlyValues, and everything derived from it, is scaled by 0.95.
    ''' </summary>
    Public Property HVACMonitoring As Boolean
End Class

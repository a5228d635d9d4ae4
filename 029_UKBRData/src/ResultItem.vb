' Holds one year of hourly result values, optionally tied to a fuel source and to one plant object
' of the TPDx template, and derives daily, weekly, monthly, annual and peak figures from it. The
' hourly list is the only stored series, and every aggregate reads it through HourlyValues, so the
' HVACMonitoring 0.95 factor reaches all of them. Serialise both writes and reads the same layout,
' storing linked objects as index paths into the template held by FileSet.CurrentSavingFileSet,
' which is consulted in both directions.
Imports TPDx2013
Imports TPDx

''' <summary>
''' The three GUID constants fix the COM identity of the class and its interfaces, so changing them
''' breaks existing COM clients.
''' </summary>
<ComClass(ResultItem.ClassId, ResultItem.InterfaceId, ResultItem.EventsId)>
Public Class ResultItem
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Raw, unscaled hourly series; the monitoring getter and the aggregates index it as hours 0 to
    ''' 8759, so they expect 8760 entries.
    ''' </summary>
    Private HourlyValuesField As New List(Of Single)
    Private FuelSourceField As TPDx.FuelSource
    Private SourceComponentType As ResultComponentType
    ''' <summary>
    ''' SetObject assigns these three from one object, leaving Nothing in those whose type does not
    ''' match; Serialise can also set the component and group references on read.
    ''' </summary>
    Dim tpdxCompObject As TPDx.compBase
    Dim tpdxGrpObject As TPDx.BaseGroup
    Dim tpdxRenewObject As Renewable
    ''' <summary>
    ''' When True, HourlyValues returns every hour at 95 percent; the stored list is never scaled.
    ''' </summary>
    Dim HVACMonitoringField As Boolean
    Public Const ClassId As String = "4b858104-efea-4c4e-b887-1382b6a5f413"
    Public Const InterfaceId As String = "b4c0dda4-2e2e-49f5-a756-212573934da0"
    Public Const EventsId As String = "ae4d7076-97f9-48c2-84df-0f5b13378a4d"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies the raw list into a new list, so later edits to either series stay separate, and
    ''' keeps the monitoring flag. The fuel source is mapped through fsrc, whose indexer throws if
    ''' the source is not a key. The linked TPDx object is not copied.
    ''' </summary>
    Public Sub New(toCopy As ResultItem, fsrc As Dictionary(Of TPDx.FuelSource, TPDx.FuelSource))
        HourlyValuesField = New List(Of Single)(toCopy.HourlyValuesField)
        If toCopy.FuelSource IsNot Nothing Then FuelSource = fsrc(toCopy.FuelSource)
        SourceComponentType = toCopy.SourceComponentType
        HVACMonitoringField = toCopy.HVACMonitoring
    End Sub

    Public Property HourlyValues As Single()
        Get
            ' ToArray gives a fresh array, so the scaling below leaves the stored list untouched
            ' and callers may modify the result.
            Dim value() As Single = HourlyValuesField.ToArray
            ' With monitoring on, each hour drops to 95 percent, e.g. 200 becomes 190; a list
            ' shorter than 8760 entries makes this loop throw, while without monitoring any length
            ' is returned as is.
            If HVACMonitoring Then
                For i As Integer = 0 To 8759
                    value(i) *= 0.95
                Next
            End If
            Return value
        End Get
        Set(value As Single())
            ' Stores a new list from the array, so later changes to the caller's array do not
            ' reach the field; Nothing makes ToList throw.
            HourlyValuesField = value.ToList
        End Set
    End Property

    Public Property FuelSource As TPDx.FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As TPDx.FuelSource)
            FuelSourceField = value
        End Set
    End Property

    ''' <summary>
    ''' An object of none of the three types clears all three references, so GetObject then returns
    ''' Nothing.
    ''' </summary>
    Public Sub SetObject(obj As Object)
        tpdxCompObject = TryCast(obj, compBase)
        tpdxGrpObject = TryCast(obj, BaseGroup)
        tpdxRenewObject = TryCast(obj, Renewable)
    End Sub

    ''' <summary>
    ''' Checks component, then group, then renewable, and returns the first reference that is set.
    ''' </summary>
    Public Function GetObject() As Object
        If tpdxCompObject IsNot Nothing Then
            Return tpdxCompObject
        ElseIf tpdxGrpObject IsNot Nothing Then
            Return tpdxGrpObject
        ElseIf tpdxRenewObject IsNot Nothing Then
            Return tpdxRenewObject
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Sums each run of 24 hours into one of 365 days of a non-leap year; hours 0 to 23 go to day 0
    ''' and hour 8759 to day 364.
    ''' </summary>
    Public ReadOnly Property DailyValues As Single()
        Get
            Dim value(364) As Single
            For i As Integer = 0 To 364
                value(i) = 0
            Next
            ' j starts at -1 so that hour 0 moves it to day 0; e.g. hour 49 lands in day 2.
            Dim j As Integer = -1
            Dim hourly() As Single = HourlyValues
            For i As Integer = 0 To 8759
                Dim val As Single = hourly(i)
                If (i Mod 24) = 0 Then
                    j += 1
                End If
                value(j) += val
            Next
            Return value
        End Get
    End Property

    ''' <summary>
    ''' Sums 168-hour weeks: 8760 hours give 52 full weeks in indexes 0 to 51 plus 24 hours in index
    ''' 52, while indexes 53 to 364 of the 365-element array stay zero.
    ''' </summary>
    Public ReadOnly Property WeeklyValues As Single()
        Get
            Dim value(364) As Single
            For i As Integer = 0 To 364
                value(i) = 0
            Next
            Dim j As Integer = -1
            Dim hourly() As Single = HourlyValues
            For i As Integer = 0 To 8759
                Dim val As Single = hourly(i)
                If (i Mod 168) = 0 Then
                    j += 1
                End If
                value(j) += val
            Next
            Return value
        End Get
    End Property

    ''' <summary>
    ''' Groups the daily totals into the 12 months of a non-leap year, so it relies on DailyValues
    ''' and the same 8760-hour series.
    ''' </summary>
    Public ReadOnly Property MonthlyValues As Single()
        Get
            Dim value(11) As Single
            For i As Integer = 0 To 11
                value(i) = 0
            Next
            Dim j As Integer = 0
            Dim daily() As Single = DailyValues
            For i As Integer = 0 To 364
                Select Case i
                    ' Each case is the zero-based day that starts a month, the sum of the days
                    ' before it; e.g. day 31 (1 February) moves j to 1 and day 334 (1 December)
                    ' moves it to 11.
                    Case 31, 59, 90, 120, 151, 181, 212, 243, 273, 304, 334
                        j += 1
                End Select
                Dim val As Single = daily(i)
                value(j) += val
            Next
            Return value
        End Get
    End Property

    ''' <summary>
    ''' Total of the hourly values as returned by HourlyValues, so including the monitoring factor;
    ''' an empty series gives 0.
    ''' </summary>
    Public ReadOnly Property AnnualValue As Single
        Get
            Dim value As Single = 0
            For Each val In HourlyValues
                value += val
            Next
            Return value
        End Get
    End Property

    ''' <summary>
    ''' Starts from 0, so an empty series or one with no positive value reports 0.
    ''' </summary>
    Public ReadOnly Property Peak As Single
        Get
            Dim value As Single = 0
            For Each val In HourlyValues
                If val > value Then
                    value = val
                End If
            Next
            Return value
        End Get
    End Property

    Public Property ComponentType As ResultComponentType
        Get
            Return SourceComponentType
        End Get
        Set(value As ResultComponentType)
            SourceComponentType = value
        End Set
    End Property
    Public Property HVACMonitoring As Boolean
        Get
            Return HVACMonitoringField
        End Get
        Set(value As Boolean)
            HVACMonitoringField = value
        End Set
    End Property
    ''' <summary>
    ''' Passed to SerialiseIndex as the setter through which the resolved fuel source is assigned.
    ''' </summary>
    Public Sub SetFuelSource(y As TPDx.FuelSource)
        FuelSourceField = y
    End Sub
    ''' <summary>
    ''' Passed to SerialiseIndex as the setter for the renewable reference.
    ''' </summary>
    Public Sub SettpdxRenewObject(y As TPDx.Renewable)
        tpdxRenewObject = y
    End Sub
    ''' <summary>
    ''' The same method reads or writes depending on node.Type, so keys and their order must match
    ''' on both sides. The raw list is written, and the 0.95 factor returns after loading only
    ''' through the saved HVACMonitoring flag.
    ''' </summary>
    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("HourlyValues", HourlyValuesField)
        ' Template links are handled only when a template exists; without one only the hourly
        ' values, component type and monitoring flag are serialised.
        If FileSet.CurrentSavingFileSet.TPDxTemplate IsNot Nothing Then
            node.SerialiseIndex(Of TPDx.FuelSource)("FuelSource", FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
            If node.Type = XmlWrapper.WRType.Write Then
                If tpdxCompObject IsNot Nothing Then
                    ' Compares exact types, so a subclass of sysCompBase does not take this
                    ' branch.
                    If tpdxCompObject.GetType Is GetType(sysCompBase) Then
                        Dim scb As sysCompBase = DirectCast(tpdxCompObject, sysCompBase)
                        TasAssert(scb.ParentObject IsNot Nothing)
                        Dim comp_i As Integer = scb.ParentObject.Components.IndexOf(tpdxCompObject)
                        Dim sys_i As Integer
                        Dim memb_i As Integer
                        ' A system component sits either directly on an HVACSystem or on one of
                        ' its members; the path is system index, optional member index and index
                        ' within the parent's Components.
                        If scb.ParentObject.GetType Is GetType(HVACSystem) Then
                            Dim syscomp As HVACBase = scb.ParentObject
                            sys_i = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems.IndexOf(DirectCast(syscomp, HVACSystem))
                            memb_i = -1
                            TasAssert(sys_i <> -1)
                        Else
                            Dim sysmb As HVACSystemMember = scb.ParentObject
                            Dim syscomp As HVACSystem = sysmb.Parent
                            sys_i = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems.IndexOf(syscomp)
                            memb_i = syscomp.Members.IndexOf(sysmb)
                            TasAssert(sys_i <> -1)
                            TasAssert(memb_i <> -1)
                        End If
                        node.Serialise("tpdxCompObject_System", sys_i)
                        ' The member key is omitted for components held directly by the system,
                        ' which the read side treats as member -1.
                        If memb_i <> -1 Then node.Serialise("tpdxCompObject_Member", memb_i)
                        node.Serialise("tpdxCompObject_Component", comp_i)
                    ElseIf tpdxCompObject.GetType Is GetType(compBoilerProfile) Then
                        Dim prof As compBoilerProfile = DirectCast(tpdxCompObject, compBoilerProfile)
                        Dim boiler As compBoiler = prof.Parent
                        Dim prof_i As Integer = boiler.BoilerProfiles.IndexOf(prof)
                        Dim comp_i As Integer = -1
                        Dim circ_i As Integer = -1
                        For i As Integer = 0 To FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits.Count - 1
                            Dim ccc As BaseCircuit = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(i)
                            For j As Integer = 0 To ccc.Components.Count - 1
                                If ccc.Components(j) Is boiler Then
                                    comp_i = j
                                    circ_i = i
                                    ' Exit For leaves only the inner loop; the check after it ends
                                    ' the outer search once a match is found.
                                    Exit For
                                End If
                            Next
                            If comp_i <> -1 Then Exit For
                        Next
                        TasAssert(comp_i <> -1 And circ_i <> -1 And prof_i <> -1)
                        node.Serialise("tpdxCompObject_Circuit", circ_i)
                        node.Serialise("tpdxCompObject_Component", comp_i)
                        node.Serialise("tpdxCompObject_SubComponent", prof_i)
                    ElseIf tpdxCompObject.GetType Is GetType(compChillerProfile) Then
                        Dim prof As compChillerProfile = DirectCast(tpdxCompObject, compChillerProfile)
                        Dim boiler As compChiller = prof.Parent
                        Dim prof_i As Integer = boiler.ChillerProfiles.IndexOf(prof)
                        Dim comp_i As Integer = -1
                        Dim circ_i As Integer = -1
                        For i As Integer = 0 To FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits.Count - 1
                            Dim ccc As BaseCircuit = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(i)
                            For j As Integer = 0 To ccc.Components.Count - 1
                                If ccc.Components(j) Is boiler Then
                                    comp_i = j
                                    circ_i = i
                                    Exit For
                                End If
                            Next
                            If comp_i <> -1 Then Exit For
                        Next
                        TasAssert(comp_i <> -1 And circ_i <> -1 And prof_i <> -1)
                        node.Serialise("tpdxCompObject_Circuit", circ_i)
                        node.Serialise("tpdxCompObject_Component", comp_i)
                        node.Serialise("tpdxCompObject_SubComponent", prof_i)
                    Else
                        Dim comp_i As Integer = -1
                        Dim circ_i As Integer = -1
                        For i As Integer = 0 To FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits.Count - 1
                            Dim ccc As BaseCircuit = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(i)
                            For j As Integer = 0 To ccc.Components.Count - 1
                                If ccc.Components(j) Is tpdxCompObject Then
                                    comp_i = j
                                    circ_i = i
                                    Exit For
                                End If
                            Next
                            If comp_i <> -1 Then Exit For
                        Next
                        TasAssert(comp_i <> -1 And circ_i <> -1)
                        node.Serialise("tpdxCompObject_Circuit", circ_i)
                        node.Serialise("tpdxCompObject_Component", comp_i)
                    End If

                End If
            Else
                ' Read side: each index starts at -1 before node.Serialise reads its key, so a key
                ' the writer did not emit leaves -1.
                Dim comp_i As Integer = -1
                Dim sys_i As Integer = -1
                Dim circ_i As Integer = -1
                Dim memb_i As Integer = -1
                Dim prof_i As Integer = -1
                node.Serialise("tpdxCompObject_System", sys_i)
                node.Serialise("tpdxCompObject_Circuit", circ_i)
                node.Serialise("tpdxCompObject_Member", memb_i)
                node.Serialise("tpdxCompObject_Component", comp_i)
                node.Serialise("tpdxCompObject_SubComponent", prof_i)
                ' The system route takes precedence; the circuit route is used only when no system
                ' index is present.
                If sys_i <> -1 And comp_i <> -1 Then
                    ' Member -1 means the component belongs to the system itself, matching the
                    ' write side that omits the member key.
                    If memb_i = -1 Then
                        tpdxCompObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems(sys_i).Components(comp_i)
                    Else
                        tpdxCompObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems(sys_i).Members(memb_i).Components(comp_i)
                    End If
                ElseIf circ_i <> -1 And comp_i <> -1 Then
                    ' A profile index means the circuit component is a boiler or chiller, and the
                    ' target is that entry in its profile list.
                    If prof_i <> -1 Then
                        Dim boiler As compBase = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(circ_i).Components(comp_i)
                        TasAssert(boiler.GetType Is GetType(compBoiler) OrElse boiler.GetType Is GetType(compChiller))
                        If boiler.GetType Is GetType(compBoiler) Then
                            Dim b As compBoiler = DirectCast(boiler, compBoiler)
                            tpdxCompObject = b.BoilerProfiles(prof_i)
                        ElseIf boiler.GetType Is GetType(compChiller) Then
                            Dim b As compChiller = DirectCast(boiler, compChiller)
                            tpdxCompObject = b.ChillerProfiles(prof_i)
                        End If
                    Else
                        tpdxCompObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(circ_i).Components(comp_i)
                    End If
                End If
            End If
            ' Groups are matched by exact type and stored as an index under a tag named after the
            ' group kind, so at most one group tag is written.
            If node.Type = XmlWrapper.WRType.Write Then
                If tpdxGrpObject IsNot Nothing Then
                    If tpdxGrpObject.GetType Is GetType(HeatGroup) Then
                        Dim grp_i As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.HeatGroups.IndexOf(DirectCast(tpdxGrpObject, HeatGroup))
                        TasAssert(grp_i <> -1)
                        node.Serialise("HeatGroup", grp_i)
                    ElseIf tpdxGrpObject.GetType Is GetType(CoolGroup) Then
                        Dim grp_i As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.CoolGroups.IndexOf(DirectCast(tpdxGrpObject, CoolGroup))
                        TasAssert(grp_i <> -1)
                        node.Serialise("CoolGroup", grp_i)
                    ElseIf tpdxGrpObject.GetType Is GetType(RefGroup) Then
                        Dim grp_i As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.RefrigerantGroups.IndexOf(DirectCast(tpdxGrpObject, RefGroup))
                        TasAssert(grp_i <> -1)
                        node.Serialise("RefGroup", grp_i)
                    ElseIf tpdxGrpObject.GetType Is GetType(DHWGroup) Then
                        Dim grp_i As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.DHWGroups.IndexOf(DirectCast(tpdxGrpObject, DHWGroup))
                        TasAssert(grp_i <> -1)
                        node.Serialise("DHWGroup", grp_i)
                    ElseIf tpdxGrpObject.GetType Is GetType(ElecGroup) Then
                        Dim grp_i As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.ElectricGroups.IndexOf(DirectCast(tpdxGrpObject, ElecGroup))
                        TasAssert(grp_i <> -1)
                        node.Serialise("ElecGroup", grp_i)
                    ElseIf tpdxGrpObject.GetType Is GetType(FuelGroup) Then
                        Dim grp_i As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.FuelGroups.IndexOf(DirectCast(tpdxGrpObject, FuelGroup))
                        TasAssert(grp_i <> -1)
                        node.Serialise("FuelGroup", grp_i)
                    End If

                End If
            Else
                ' Tries the group tags in the same order as the write side and stops at the first
                ' that yields an index, since the writer emits at most one.
                Dim grp_i As Integer = -1
                If grp_i = -1 Then
                    node.Serialise("HeatGroup", grp_i)
                    If grp_i <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.HeatGroups(grp_i)
                End If
                If grp_i = -1 Then
                    node.Serialise("CoolGroup", grp_i)
                    If grp_i <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.CoolGroups(grp_i)
                End If
                If grp_i = -1 Then
                    node.Serialise("RefGroup", grp_i)
                    If grp_i <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.RefrigerantGroups(grp_i)
                End If
                If grp_i = -1 Then
                    node.Serialise("DHWGroup", grp_i)
                    If grp_i <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.DHWGroups(grp_i)
                End If
                If grp_i = -1 Then
                    node.Serialise("ElecGroup", grp_i)
                    If grp_i <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.ElectricGroups(grp_i)
                End If
                If grp_i = -1 Then
                    node.Serialise("FuelGroup", grp_i)
                    If grp_i <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.FuelGroups(grp_i)
                End If
            End If
            ' Renewables are stored as an index into Plantroom.Renewables, with SettpdxRenewObject
            ' as the setter.
            node.SerialiseIndex(Of TPDx.Renewable)("tpdxRenewObject", FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Renewables, tpdxRenewObject, AddressOf SettpdxRenewObject)
        End If
        ' Component type and monitoring flag are serialised even when no template is present.
        node.SerialiseEnum(Of ResultComponentType)("SourceComponentType", SourceComponentType)
        node.Serialise("HVACMonitoring", HVACMonitoringField)
    End Sub

End Class

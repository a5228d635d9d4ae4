' Holds a year of hourly results as single-precision values, with a fuel source, a component type
' and a link to the TPDx object that produced them. From that series it derives daily, weekly,
' monthly, annual and peak figures. The link sits in one of three fields: SetObject fills them by
' trying the component, group and renewable types in that order, and GetObject reads them back in
' the same order. Serialise writes and reads everything through an XmlWrapper and turns object
' links into list indices within the TPDx template of FileSet.CurrentSavingFileSet, so that
' template must hold the same objects in the same order when reading as when writing. DemandItem
' adds a demand type and serialises it after the base fields.
Imports TPDx

''' <summary>
''' A class to store an instantaneous demand value for a 
''' timestep.
''' </summary>
Public Class DemandItem
    Inherits ResultItem

    ''' <summary>
    ''' Demand category for this series; the parameterless constructor leaves it at the enum's zero
    ''' value.
    ''' </summary>
    Public type As DemandType

    Public Sub New()

    End Sub

    Public Sub New(ByVal e As DemandType)
        type = e
    End Sub

    ''' <summary>
    ''' Copies the series through the HourlyValues property, whose getter returns a new array and
    ''' whose setter builds a new list, so the copy's values are separate from the source's. The
    ''' linked TPDx object and the HVACMonitoring flag are not copied and start as Nothing and
    ''' False.
    ''' </summary>
    Sub New(ByVal toCopy As DemandItem)
        HourlyValues = toCopy.HourlyValues
        FuelSource = toCopy.FuelSource
        ComponentType = toCopy.ComponentType
        type = toCopy.type
    End Sub

    ''' <summary>
    ''' Base fields go first and the type last, and the same call serves both writing and reading,
    ''' so both directions handle the keys in the same order.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.SerialiseEnum(Of DemandType)("type", type)
    End Sub

End Class

''' <summary>
''' A class to store the hourly results for a particular timestep.
''' </summary>
<ComClass(ResultItem.ClassId, ResultItem.InterfaceId, ResultItem.EventsId)>
Public Class ResultItem
    Implements IXmlSerialise

#Region "COM GUIDs"
    ''' <summary>
    ''' Identities under which ComClass exposes the class, its interface and its events to COM;
    ''' changing them gives COM clients a different class.
    ''' </summary>
    Public Const ClassId As String = "4b858104-efea-4c4e-b887-1382b6a5f413"
    Public Const InterfaceId As String = "b4c0dda4-2e2e-49f5-a756-212573934da0"
    Public Const EventsId As String = "ae4d7076-97f9-48c2-84df-0f5b13378a4d"
#End Region

    ''' <summary>
    ''' Backing list for the series. DailyValues, WeeklyValues, MonthlyValues and MultiplyBy index
    ''' hours 0 to 8759 directly, so they need at least 8760 entries (one 365-day year) or the list
    ''' indexer throws.
    ''' </summary>
    Private HourlyValuesField As New List(Of Single)
    ''' <summary>
    ''' Both accessors copy: reading gives a fresh array, so changing that array does not change
    ''' this item, and assigning replaces the whole list with one built from the given array.
    ''' </summary>
    Public Property HourlyValues As Single()
        Get
            Return HourlyValuesField.ToArray
        End Get
        Set(value As Single())
            HourlyValuesField = value.ToList
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies only the series, the fuel source and the component type, like the DemandItem copy
    ''' constructor.
    ''' </summary>
    Sub New(ToCopy As ResultItem)
        HourlyValues = ToCopy.HourlyValues
        FuelSource = ToCopy.FuelSource
        ComponentType = ToCopy.ComponentType
    End Sub

    Private FuelSourceField As FuelSource
    Public Property FuelSource As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As FuelSource)
            FuelSourceField = value
        End Set
    End Property

    ''' <summary>
    ''' Backing field for ComponentType; Serialise reads and writes it directly as an enum.
    ''' </summary>
    Dim SourceComponentType As ResultComponentType

    ' One of these will contain the real item, but it will be returned as a base object.
    Dim tpdxCompObject As compBase
    Dim tpdxGrpObject As BaseGroup
    Dim tpdxRenewObject As Renewable


    ''' <summary>
    ''' Given an Object, determine which type it is, and set the appropriate TPDx results object.
    ''' </summary>
    ''' <param name="obj">TPDx component / group to link to.</param>
    ''' <remarks></remarks>
    Public Sub SetObject(obj As Object)
        ' All three links are cleared first, so at most one is set afterwards and an object of
        ' none of the three types leaves the item with no link.
        tpdxCompObject = Nothing
        tpdxGrpObject = Nothing
        tpdxRenewObject = Nothing
        ' Each Dim assignment is a runtime conversion that throws InvalidCastException when obj is
        ' not of that type, which moves on to the next type; the first type that converts wins. A
        ' Nothing argument converts to compBase, so all three fields stay Nothing.
        Try
            Dim Test As compBase = obj
            tpdxCompObject = obj
        Catch ex As Exception
            Try
                Dim Test As BaseGroup = obj
                tpdxGrpObject = obj
            Catch ex2 As Exception
                Try
                    Dim test As Renewable = obj
                    tpdxRenewObject = obj
                Catch ex3 As Exception
                    ' Do nothing.
                End Try
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Get the TPDx object in the result item.
    ''' </summary>
    ''' <returns>Input TPDx component - type "object".</returns>
    ''' <remarks></remarks>
    Public Function GetObject() As Object
        ' Checks in the same order that SetObject fills. Serialise's read path can set both the
        ' component and a group link, and in that case the component is returned.
        If tpdxCompObject IsNot Nothing Then Return tpdxCompObject
        If tpdxGrpObject IsNot Nothing Then Return tpdxGrpObject
        If tpdxRenewObject IsNot Nothing Then Return tpdxRenewObject
        Return Nothing
    End Function


    ReadOnly Property DailyValues As Single()
        Get
            ' One total per day for 365 days; an 8784-hour leap-year series is only read up to
            ' hour 8759.
            Dim results(364) As Single
            'Initialising the array.
            For i As Integer = 0 To 364
                results(i) = 0
            Next
            ' j starts at -1 because hour 0 passes the test below and moves it to day 0. For
            ' example, hour 30 gives 30 Mod 24 = 6, so it adds to day 1, which began at hour 24.
            Dim j As Integer = -1
            For i As Integer = 0 To 8759
                Dim value As Single = HourlyValuesField(i)
                If i Mod 24 = 0 Then j += 1
                results(j) += value
            Next
            Return results
        End Get
    End Property

    ReadOnly Property WeeklyValues As Single()
        Get
            ' Sized like DailyValues, but 168-hour weeks over 8760 hours only reach index 52, so
            ' entries 53 to 364 stay 0.
            Dim results(364) As Single
            'Initialising the array.
            For i As Integer = 0 To 364
                results(i) = 0
            Next
            Dim j As Integer = -1
            For i As Integer = 0 To 8759
                Dim value As Single = HourlyValuesField(i)
                ' Hour 8736 starts index 52, which therefore holds only the last 24 hours (8736 to
                ' 8759) rather than a full week.
                If i Mod 168 = 0 Then j += 1
                results(j) += value
            Next
            Return results
        End Get
    End Property
    ReadOnly Property MonthlyValues As Single()
        Get
            Dim results(11) As Single
            For i As Integer = 0 To 11
                results(i) = 0
            Next

            Dim j = 0
            ' Built from DailyValues, so it needs the same 8760 hourly entries.
            Dim DailyHours() As Single = DailyValues()
            For i As Integer = 0 To 364
                Select Case i
                    ' Day-of-year indices of the first day of February to December in a non-leap
                    ' year: day 31 is 1 February, after January's 31 days, and day 334 is 1
                    ' December. Reaching each one moves j to the next month before that day is
                    ' added.
                    Case 31, 59, 90, 120, 151, 181, 212, 243, 273, 304, 334
                        j += 1
                End Select
                results(j) += DailyHours(i)
            Next
            Return results
        End Get
    End Property

    ReadOnly Property AnnualValue As Single
        Get
            Dim Results As Single
            Results = 0
            ' Unlike the daily, weekly and monthly totals, this sums however many entries the list
            ' holds, so an empty series gives 0.
            For i As Integer = 0 To HourlyValuesField.Count - 1
                Results += HourlyValuesField(i)
            Next
            Return Results
        End Get
    End Property

    ReadOnly Property Peak As Single
        Get
            ' The running maximum starts at 0, so a series that is empty or entirely negative
            ' reports a peak of 0.
            Dim Results As Single = 0
            For i As Integer = 0 To HourlyValuesField.Count - 1
                If HourlyValuesField(i) > Results Then Results = HourlyValuesField(i)
            Next
            Return Results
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

    ''' <summary>
    ''' Perform a multiplier on all values in te timestep to get a specific contribution.
    ''' </summary>
    ''' <param name="val"></param>
    ''' <remarks></remarks>
    Public Sub MultiplyBy(val As Double)
        ' Scales exactly the first 8760 entries; each product is computed as Double and narrowed
        ' back to Single when stored.
        For i As Integer = 0 To 8759
            HourlyValuesField(i) *= val
        Next
    End Sub



    Dim HVACMonitoringField As Boolean
    Public Property HVACMonitoring As Boolean
        Get
            Return HVACMonitoringField
        End Get
        Set(value As Boolean)
            HVACMonitoringField = value
        End Set
    End Property

    ''' <summary>
    ''' Setter handed to SerialiseIndex so the fuel source can be assigned when it is read back by
    ''' index.
    ''' </summary>
    Public Sub SetFuelSource(y As FuelSource)
        FuelSourceField = y
    End Sub
    ''' <summary>
    ''' Callback that SerialiseIndex uses for the renewable link, as SetFuelSource is for the fuel
    ''' source.
    ''' </summary>
    Public Sub SettpdxRenewObject(y As Renewable)
        tpdxRenewObject = y
    End Sub
    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        ' The series is written or read whatever the template state.
        node.Serialise("HourlyValues", HourlyValuesField)
        ' Every object link is stored as an index into this template, so links are handled only
        ' when a template exists. Without one, only the series, the component type and the
        ' monitoring flag are kept.
        If FileSet.CurrentSavingFileSet.TPDxTemplate IsNot Nothing Then
            node.SerialiseIndex(Of FuelSource)("FuelSource", FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
            ' WRITE turns the component link into indices; any other node type takes the reading
            ' branch.
            If node.Type = XmlWrapper.WRType.WRITE Then
                If Me.tpdxCompObject IsNot Nothing Then
                    ' A component that belongs to a system is located by its system index, an
                    ' optional member index and its position in the parent's Components list.
                    If Me.tpdxCompObject.ParentObject IsNot Nothing Then
                        ' This component is in a System.
                        Dim comp_number As Integer = Me.tpdxCompObject.ParentObject.Components.IndexOf(Me.tpdxCompObject)
                        Dim sys_number As Integer
                        Dim memb_number As Integer
                        ' Exact type test. A direct HVACSystem parent stores no member index (-1);
                        ' any other parent is cast to HVACSystemMember, and the DirectCast throws
                        ' if it is neither.
                        If Me.tpdxCompObject.ParentObject.GetType = GetType(HVACSystem) Then
                            Dim Parent = Me.tpdxCompObject.ParentObject
                            sys_number = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems.IndexOf(Parent)
                            memb_number = -1
                            Functions.TasAssert(sys_number <> -1)
                        Else
                            Dim ParentMember = DirectCast(Me.tpdxCompObject.ParentObject, HVACSystemMember)
                            Dim ParentSystem As HVACSystem = ParentMember.Parent
                            sys_number = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems.IndexOf(ParentSystem)
                            memb_number = ParentSystem.Members.IndexOf(ParentMember)
                            Functions.TasAssert(sys_number <> -1)
                            Functions.TasAssert(memb_number <> -1)
                        End If

                        node.Serialise("tpdxCompObject_System", sys_number)
                        ' The member key is written only for components inside a member; the
                        ' reader then gets -1 for the member and looks the component up directly
                        ' under the system.
                        If memb_number <> -1 Then node.Serialise("tpdxCompObject_Member", memb_number)
                        node.Serialise("tpdxCompObject_Component", comp_number)
                    ElseIf Me.tpdxCompObject.GetType() Is GetType(compBoilerProfile) Then
                        Dim Parent As compBoilerProfile = DirectCast(Me.tpdxCompObject, compBoilerProfile)
                        Dim ParentComponent As compBoiler = Parent.Parent
                        Dim MyBoilerProfile = ParentComponent.BoilerProfiles.IndexOf(Parent)
                        Dim component = -1
                        Dim circuit = -1
                        ' Linear search by reference over every circuit. The inner Exit For leaves
                        ' only the component loop, so the outer check is what stops at the first
                        ' match. If no circuit holds the boiler, circuit and component stay -1 and
                        ' are written as -1.
                        For i = 0 To FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits.Count - 1
                            Dim CurrentCircuit = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(i)
                            For x = 0 To CurrentCircuit.Components.Count - 1
                                If CurrentCircuit.Components(x) Is ParentComponent Then
                                    component = x
                                    circuit = i
                                    Exit For
                                End If
                            Next
                            If component <> -1 Then Exit For
                        Next
                        Functions.TasAssert(component <> -1 And circuit <> -1 And MyBoilerProfile <> -1)
                        node.Serialise("tpdxCompObject_Circuit", circuit)
                        node.Serialise("tpdxCompObject_Component", component)
                        node.Serialise("tpdxCompObject_SubComponent", MyBoilerProfile)
                    ElseIf Me.tpdxCompObject.GetType() Is GetType(compChillerProfile) Then
                        Dim Parent As compChillerProfile = DirectCast(Me.tpdxCompObject, compChillerProfile)
                        Dim ParentComponent As compChiller = Parent.Parent
                        Dim MyChillerProfile = ParentComponent.ChillerProfiles.IndexOf(Parent)
                        Dim component = -1
                        Dim circuit = -1
                        For i = 0 To FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits.Count - 1
                            Dim CurrentCircuit = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(i)
                            For x = 0 To CurrentCircuit.Components.Count - 1
                                If CurrentCircuit.Components(x) Is ParentComponent Then
                                    component = x
                                    circuit = i
                                    Exit For
                                End If
                            Next
                            If component <> -1 Then Exit For
                        Next
                        Functions.TasAssert(component <> -1 And circuit <> -1 And MyChillerProfile <> -1)
                        node.Serialise("tpdxCompObject_Circuit", circuit)
                        node.Serialise("tpdxCompObject_Component", component)
                        node.Serialise("tpdxCompObject_SubComponent", MyChillerProfile)
                    Else
                        ' Try a circuit? Is this the best way? Probably not, if we have lots of components. Faster to search, probably.
                        Dim component = -1
                        Dim circuit = -1
                        ' Any other component with no parent is looked for directly in the
                        ' circuits and is stored as circuit and component indices.
                        For i = 0 To FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits.Count - 1
                            Dim CurrentCircuit = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(i)
                            For x = 0 To CurrentCircuit.Components.Count - 1
                                If CurrentCircuit.Components(x) Is Me.tpdxCompObject Then
                                    component = x
                                    circuit = i
                                    Exit For
                                End If
                            Next
                            If component <> -1 Then Exit For
                        Next
                        Functions.TasAssert(component <> -1 And circuit <> -1)
                        node.Serialise("tpdxCompObject_Circuit", circuit)
                        node.Serialise("tpdxCompObject_Component", component)
                    End If
                End If
            Else
                ' Reading.
                Dim component_number As Integer = -1
                ' Each index starts at -1, which the tests below take to mean that part of the
                ' reference was not stored.
                Dim sys_number As Integer = -1
                Dim circuit_number As Integer = -1
                Dim memb_number As Integer = -1
                Dim profile As Integer = -1
                node.Serialise("tpdxCompObject_System", sys_number)
                node.Serialise("tpdxCompObject_Circuit", circuit_number)
                node.Serialise("tpdxCompObject_Member", memb_number)
                node.Serialise("tpdxCompObject_Component", component_number)
                node.Serialise("tpdxCompObject_SubComponent", profile)
                ' A system reference is tried before a circuit reference. A member number of -1
                ' means the component sits directly in the system's Components list.
                If sys_number <> -1 And component_number <> -1 Then
                    If memb_number = -1 Then
                        tpdxCompObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems(sys_number).Components(component_number)
                    Else
                        tpdxCompObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Systems(sys_number).Members(memb_number).Components(component_number)
                    End If
                ElseIf circuit_number <> -1 And component_number <> -1 Then
                    ' Do profile crap.
                    If profile <> -1 Then
                        ' A sub-component index means the circuit component is the owning boiler
                        ' or chiller, and the index selects one of its profiles. The tests are on
                        ' exact type, so a subclass of either matches neither branch.
                        Dim ParentComponent = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(circuit_number).Components(component_number)
                        Functions.TasAssert(ParentComponent.GetType Is GetType(compBoiler) OrElse ParentComponent.GetType Is GetType(compChiller))
                        If ParentComponent.GetType Is GetType(compBoiler) Then
                            Dim MyboilerParent As compBoiler = ParentComponent
                            tpdxCompObject = MyboilerParent.BoilerProfiles(profile)
                        ElseIf ParentComponent.GetType Is GetType(compChiller) Then
                            Dim MychillerParent As compChiller = ParentComponent
                            tpdxCompObject = MychillerParent.ChillerProfiles(profile)
                        End If
                    Else
                        tpdxCompObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Circuits(circuit_number).Components(component_number)
                    End If
                End If
            End If

            ' A group is written under a key naming its exact type, with its index in the matching
            ' plant-room list; a group of any other type writes nothing.
            If node.Type = XmlWrapper.WRType.WRITE Then
                If tpdxGrpObject IsNot Nothing Then
                    If tpdxGrpObject.GetType Is GetType(HeatGroup) Then
                        Dim MyGroup As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.HeatGroups.IndexOf(Me.tpdxGrpObject)
                        Functions.TasAssert(MyGroup <> -1)
                        node.Serialise("HeatGroup", MyGroup)
                    ElseIf tpdxGrpObject.GetType Is GetType(CoolGroup) Then
                        Dim MyGroup As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.CoolGroups.IndexOf(Me.tpdxGrpObject)
                        Functions.TasAssert(MyGroup <> -1)
                        node.Serialise("CoolGroup", MyGroup)
                    ElseIf tpdxGrpObject.GetType Is GetType(RefGroup) Then
                        Dim MyGroup As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.RefrigerantGroups.IndexOf(Me.tpdxGrpObject)
                        Functions.TasAssert(MyGroup <> -1)
                        node.Serialise("RefGroup", MyGroup)
                    ElseIf tpdxGrpObject.GetType Is GetType(DHWGroup) Then
                        Dim MyGroup As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.DHWGroups.IndexOf(Me.tpdxGrpObject)
                        Functions.TasAssert(MyGroup <> -1)
                        node.Serialise("DHWGroup", MyGroup)
                    ElseIf tpdxGrpObject.GetType Is GetType(ElecGroup) Then
                        Dim MyGroup As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.ElectricGroups.IndexOf(Me.tpdxGrpObject)
                        Functions.TasAssert(MyGroup <> -1)
                        node.Serialise("ElecGroup", MyGroup)
                    ElseIf tpdxGrpObject.GetType Is GetType(FuelGroup) Then
                        Dim MyGroup As Integer = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.FuelGroups.IndexOf(Me.tpdxGrpObject)
                        Functions.TasAssert(MyGroup <> -1)
                        node.Serialise("FuelGroup", MyGroup)
                    End If
                End If
            Else
                ' Reading tries the six group keys in the same order as the write chain and stops
                ' at the first that yields an index other than -1, so at most one group list is
                ' used.
                Dim Group As Integer = -1
                If Group = -1 Then
                    node.Serialise("HeatGroup", Group)
                    If Group <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.HeatGroups(Group)
                End If
                If Group = -1 Then
                    node.Serialise("CoolGroup", Group)
                    If Group <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.CoolGroups(Group)
                End If
                If Group = -1 Then
                    node.Serialise("RefGroup", Group)
                    If Group <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.RefrigerantGroups(Group)
                End If
                If Group = -1 Then
                    node.Serialise("DHWGroup", Group)
                    If Group <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.DHWGroups(Group)
                End If
                If Group = -1 Then
                    node.Serialise("ElecGroup", Group)
                    If Group <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.ElectricGroups(Group)
                End If
                If Group = -1 Then
                    node.Serialise("FuelGroup", Group)
                    If Group <> -1 Then tpdxGrpObject = FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.FuelGroups(Group)
                End If
            End If
            ' SerialiseIndex handles the renewable link in both directions and assigns it through
            ' SettpdxRenewObject. This step runs after the component and group steps whatever they
            ' found.
            node.SerialiseIndex(Of Renewable)("tpdxRenewObject", FileSet.CurrentSavingFileSet.TPDxTemplate.Plantroom.Renewables, tpdxRenewObject, AddressOf SettpdxRenewObject)


        End If
        ' These two fields are kept even without a template. They come last, so DemandItem's type
        ' key follows them.
        node.SerialiseEnum(Of ResultComponentType)("SourceComponentType", SourceComponentType)
        node.Serialise("HVACMonitoring", HVACMonitoringField)
    End Sub
End Class

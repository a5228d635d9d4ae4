' Models a chiller plant component that keeps its own design settings plus a collection of
' per-chiller profiles, each with a capacity share, a part-load efficiency curve and a fuel
' source. Export writes these onto a TPD MultiChiller, one numbered slot per profile, and stores
' that object in TPDObject. GetResults and GetDemand read hourly series from TPDObject, so they
' need Export to have run first. Clone and Serialise copy or persist the same fields, mapping fuel
' sources and design conditions through lookup dictionaries or plant-room index lists. After a
' read, each profile's Parent is pointed back at the owning chiller.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class compChiller
    Inherits plantCompBase

    Private SupplyTempResetField As Boolean = False
    Private SetpointField As Double = 10
    ''' <summary>
    ''' Minus one is the "sized" marker: the Duty getter shows the sized label for it, and Export
    ''' exports a sized duty instead of a fixed value.
    ''' </summary>
    Private DutyField As Double = -1
    Private CapacityField As Double = 0
    Private DesignDeltaTField As Double = 6
    Private FuelSourceField As IFuelSource
    Private PressureDropField As Double = 25
    Private ProfileField As New List(Of COPPoint)
    Private DesignConditionField As DesignCondition = Nothing
    Private ChillerProfilesField As Collection(Of compChillerProfile) = Nothing
    ''' <summary>
    ''' Stored as an Integer but exposed through Sequence as a BoilerControlStrategy value, so the
    ''' zero default maps to that enum's zero member.
    ''' </summary>
    Private SequenceField As Integer = 0
    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        If LCUKBR() Then
            Name = RM.GetString("LBL_CoolingSource")
        Else
            Name = RM.GetString("LBL_Chiller")
        End If
        ' Field initialisers have already run here, so this chiller's own efficiency profile is
        ' still empty. The evolved profile therefore takes the name set above and the default flat
        ' curve.
        ChillerProfilesField = New Collection(Of compChillerProfile)
        ChillerProfilesField.Add(New compChillerProfile(Me, True))
        Init()
    End Sub
    Protected Overrides Sub Init()

    End Sub

    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

    End Sub

    <Browsable(False)> Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Chiller
        End Get
    End Property

    ' new sequencing between chillers
    <Browsable(False)> Public Property Sequence As tpdxEnums.BoilerControlStrategy
        Get
            Return SequenceField
        End Get
        Set(value As tpdxEnums.BoilerControlStrategy)
            SequenceField = value
        End Set
    End Property
    <Browsable(False), OurDisplayName("LBL_ChillerProfile"), Editor(GetType(ChillerProfileEditor), GetType(Drawing.Design.UITypeEditor))> Public ReadOnly Property ChillerProfiles As Collection(Of compChillerProfile)   'New in 2020.1
        Get
            ' The constructor creates this collection, and Serialise fills it on read, so it is
            ' not expected to be Nothing.
            TasAssert(ChillerProfilesField IsNot Nothing)
            Return ChillerProfilesField
        End Get
    End Property

    <Browsable(False)> Public Property FuelSource() As IFuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal value As IFuelSource)
            FuelSourceField = value
        End Set
    End Property
    <Browsable(False)> Public Property DesignCondition() As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(ByVal value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property

    <Browsable(False), OurDisplayName("LBL_DesignDeltaTDegC")> Public Property DesignDeltaT() As Double
        Get
            Return DesignDeltaTField
        End Get
        Set(ByVal value As Double)
            DesignDeltaTField = value
        End Set
    End Property

    <Browsable(False)> Public Property Capacity() As Double
        Get
            Return CapacityField
        End Get
        Set(ByVal value As Double)
            CapacityField = value
        End Set
    End Property

    <Browsable(False), [ReadOnly](True), OurDisplayName("LBL_DesignPressureDropKPA")> Public Property DesignPressureDrop() As Double
        Get
            Return PressureDropField
        End Get
        Set(ByVal value As Double)
            PressureDropField = value
        End Set
    End Property

    <Browsable(False), OurDisplayName("LBL_SupplyTempReset")> Public Property SupplyTempReset() As Boolean
        Get
            Return SupplyTempResetField
        End Get
        Set(ByVal value As Boolean)
            SupplyTempResetField = value
        End Set
    End Property

    <Browsable(False), OurDisplayName("LBL_SetpointDegC"), DefaultValue(GetType(Double), "12.0")> Public Property Setpoint() As Double
        Get
            Return SetpointField
        End Get
        Set(ByVal value As Double)
            SetpointField = value
        End Set
    End Property

    <OurDisplayName("LBL_Duty"), Editor(GetType(SizedCombo), GetType(Drawing.Design.UITypeEditor))> Public Property Duty() As String
        Get
            Dim res As String = ""
            ' A fixed duty is turned into display text in the current power unit; only the sized
            ' marker gets a label instead of a number.
            If DutyField = -1 Then
                res = RM.GetString("LBL_Sized")
            Else
                res = Converter.GetStringByValue(DutyField, TasConv.tpdxUNIT_TYPE.ILU_UNIT_TYPE_POWER, 0, -1)
            End If
            Return res
        End Get
        Set(ByVal value As String)
            ' How the text is handled depends on the launching client. Systems and NPOStudio parse
            ' it, UKBRStudio forces the duty back to sized, and any other client leaves the stored
            ' duty unchanged.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    If value = RM.GetString("LBL_Sized") Then
                        DutyField = -1
                    Else
                        ' Picking the generic "Value" entry from the combo starts the duty at 5000
                        ' for the user to edit. Any other text is parsed as a power in the current
                        ' display unit.
                        If value = RM.GetString("LBL_Value") Then DutyField = 5000 Else DutyField = Converter.GetValueByString(value, TasConv.tpdxUNIT_TYPE.ILU_UNIT_TYPE_POWER, -1, 0)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                        DutyField = -1
            End Select


        End Set
    End Property

    <Browsable(False)> Public ReadOnly Property EfficiencyProfile() As List(Of COPPoint)
        Get
            Return ProfileField
        End Get
    End Property

    ''' <summary>
    ''' Duty is copied as text, so the value goes through unit conversion and the setter's
    ''' launch-client rules. Under UKBRStudio, for example, a fixed duty comes back sized. The srcs
    ''' and dcs dictionaries map the source's fuel sources and design conditions to their
    ''' counterparts in the copy.
    ''' </summary>
    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of IFuelSource, IFuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim comp As New compChiller(parent)
        comp.Name = Name
        comp.Capacity = Capacity
        comp.DesignDeltaT = DesignDeltaT
        comp.Duty = Duty
        comp.DesignPressureDrop = DesignPressureDrop
        comp.Setpoint = Setpoint
        comp.SupplyTempReset = SupplyTempReset
        comp.EfficiencyProfile.Clear()
        ' The new chiller's constructor has already added a default profile, so it is removed to
        ' leave only copies of this chiller's profiles.
        comp.ChillerProfiles.Clear()
        comp.Sequence = Sequence    ' New in 2020.1
        For Each col As compChillerProfile In ChillerProfiles
            Dim cprofile As compChillerProfile = col.CloneProfile(comp, srcs)
            cprofile.Parent = comp
            comp.ChillerProfiles.Add(cprofile)
        Next
        ' When dcs is given, it must hold an entry for this design condition, or the dictionary
        ' lookup throws.
        If DesignCondition IsNot Nothing And dcs IsNot Nothing Then
            comp.DesignCondition = dcs.Item(DesignCondition)
        End If
        If FuelSource IsNot Nothing AndAlso srcs IsNot Nothing Then comp.FuelSource = srcs(FuelSource)
        Return comp
    End Function

    ''' <summary>
    ''' With bAdd true, obj must be a PlantRoom and a new MultiChiller is added to it. Otherwise obj
    ''' must be an existing MultiChiller, which is overwritten in place.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim comp As TPD.MultiChiller
        Dim plantRoom As TPD.PlantRoom
        If bAdd Then
            comp = CType(obj, TPD.PlantRoom).AddMultiChiller
        Else
            comp = CType(obj, TPD.MultiChiller)
            plantRoom = comp.GetPlantRoom
        End If
        comp.Name = Name
        comp.DesignDeltaT = Me.DesignDeltaT
        comp.DesignPressureDrop = Me.DesignPressureDrop
        comp.Setpoint.Value = Me.Setpoint
        comp.DesignDeltaT = Me.DesignDeltaT
        ' Sequence values other than these three leave the MultiChiller's existing sequence
        ' untouched.
        Select Case Sequence
            Case tpdxEnums.BoilerControlStrategy.Parallel
                comp.Sequence = TPD.tpdBoilerSequence.tpdBoilerSequenceParallel
            Case tpdxEnums.BoilerControlStrategy.Serial
                comp.Sequence = TPD.tpdBoilerSequence.tpdBoilerSequenceSerial
            Case tpdxEnums.BoilerControlStrategy.SerialPlus
                comp.Sequence = TPD.tpdBoilerSequence.tpdBoilerSequenceSerialPlus
        End Select

        ' A fixed duty is exported as a value. A sized duty is exported as sized and, if a design
        ' condition is set, tied to that condition's TPD object.
        If Not DutyField = -1 Then
            comp.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
            comp.Duty.Value = Me.DutyField
        Else
            comp.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
            If Not DesignCondition Is Nothing Then
                comp.Duty.AddDesignCondition(DesignCondition.TPDObject)
            End If
        End If

        ' TPD chiller slots are numbered from 1, one per profile, in collection order.
        comp.Multiplicity = ChillerProfiles.Count
        Dim index As Integer = 1
        For Each chillerprofile In ChillerProfiles
            comp.SetChillerPercentage(index, chillerprofile.Capacity)
            comp.SetChillerThreshold(index, 100.0) 'hard coded to pre multiple chiller sequence 
            ' The base efficiency is set to 1.0 and old modifiers are cleared. A fresh absolute
            ' table keyed on percent part load is then filled from the profile's points, so the
            ' curve alone sets the efficiency.
            comp.GetChillerEfficiency(index).Value = 1.0
            comp.GetChillerEfficiency(index).ClearModifiers()
            Dim ptable As TPD.ProfileDataModifierTable = comp.GetChillerEfficiency(index).AddModifierTable()
            ptable.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierAbsolute
            ptable.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypePercentPart)
            ptable.Clear()
            For Each c As COPPoint In chillerprofile.EfficiencyProfile
                ptable.AddPoint(c.X, c.Y)
            Next
            ' Fuel sources go into odd slots only: profile 1 uses slot 1, profile 2 uses slot 3,
            ' and profile 3 uses slot 5.
            If Not chillerprofile.FuelSource Is Nothing Then comp.SetFuelSource(2 * index - 1, chillerprofile.FuelSource.TPDObject)
            index += 1
        Next
        ' Keeping the exported object lets GetResults and GetDemand query it later.
        Me.GUID = comp.GUID
        Me.TPDObject = comp
        Return comp
    End Function

    Public Overrides Function GetResults() As Object
        Dim collection As New Collection(Of ResultContainer)
        For Each chillerprofile In ChillerProfiles
            Dim index As Integer = ChillerProfiles.IndexOf(chillerprofile)
            ' For zero-based profile i, the series number is 5 + 4i, so profile 0 reads series 5
            ' and profile 1 reads series 9. Each read covers 8760 hourly values starting at hour
            ' 1, with period and combiner both cast from 0.
            Dim r As Array = CType(Me.TPDObject, TPD.MultiChiller).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 5 + index * 4, 1, 8760)
            collection.Add(New ResultContainer(chillerprofile, ResultCategoryType.ChillerCoolingConsumption, chillerprofile.FuelSource, r))
        Next
        Return collection
    End Function
    Public Function GetDemand() As Object
        Dim collection As New Collection(Of ResultContainer)
        For Each chillerprofile In ChillerProfiles
            Dim index As Integer = ChillerProfiles.IndexOf(chillerprofile)
            ' Demand uses series 4 + 4i, one below the matching consumption series: 4, 8, 12 and
            ' so on.
            Dim r As Array = CType(Me.TPDObject, TPD.MultiChiller).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4 + index * 4, 1, 8760)
            collection.Add(New ResultContainer(chillerprofile, ResultCategoryType.CoolingDemand, Nothing, r))
        Next
        Return collection
    End Function

    ''' <summary>
    ''' Each read builds a new wrapper around the project and the live profile collection, so edits
    ''' made through the editor change ChillerProfiles directly.
    ''' </summary>
    <OurDisplayName("LBL_ChillerProfile"), Editor(GetType(ChillerProfileEditor), GetType(Drawing.Design.UITypeEditor))> Public ReadOnly Property Profiles() As ChillerProfilesObject
        Get
            Return New ChillerProfilesObject(ParentCircuit.PlantRoom.Project, ChillerProfiles)
        End Get
    End Property

    Public Sub SetDesignCondition(y As DesignCondition)
        DesignConditionField = y
    End Sub

    Public Sub SetFuelSource(y As IFuelSource)
        FuelSourceField = y
    End Sub

    ''' <summary>
    ''' Lightweight holder passed to the profile editor; ToString gives the property grid a
    ''' click-to-edit label instead of a type name.
    ''' </summary>
    Public Class ChillerProfilesObject
        Public Project As Model
        Public profiles As Collection(Of compChillerProfile)
        Public Sub New(proj As Model, prof As Collection(Of compChillerProfile))
            Project = proj
            profiles = prof
        End Sub
        Public Overrides Function ToString() As String
            Return RM.GetString("LBL_ClickToEdit")
        End Function
    End Class

    ''' <summary>
    ''' The same routine both reads and writes, depending on node.Type. Fuel source and design
    ''' condition are stored as indexes into the plant room's lists and restored through the Set
    ''' callbacks.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("SupplyTempReset", SupplyTempResetField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("Duty", DutyField)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("DesignDeltaT", DesignDeltaTField)
        node.SerialiseIndex(Of IFuelSource)("FuelSource", ParentCircuit.PlantRoom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("PressureDrop", PressureDropField)
        node.Serialise(Of COPPoint)("Profile", ProfileField)
        node.SerialiseIndex(Of DesignCondition)("DesignCondition", ParentCircuit.PlantRoom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        node.Serialise(Of compChillerProfile)("ChillerProfile", ChillerProfilesField, Me)      ' cant call it collection as thats the old design dia stuff
        node.Serialise("Sequence", SequenceField)
        ' Loaded profiles are re-parented to this instance so later lookups through Parent reach
        ' the right chiller and plant room.
        If node.Type = XmlWrapper.WRType.Read Then
            For Each cprofile As compChillerProfile In ChillerProfilesField
                cprofile.Parent = Me
            Next
        End If
    End Sub

End Class

''' <summary>
''' One chiller inside a multi-chiller. Its capacity is exported as a percentage share, and its
''' efficiency curve and fuel source go to its own TPD slot.
''' </summary>
Public Class compChillerProfile
    Inherits plantCompBase

    Private FuelSourceField As IFuelSource = Nothing
    Private ParField As compChiller = Nothing  'new for multiple chiller profiles
    ''' <summary>
    ''' Creates a fresh, non-evolved profile with a new-chiller name and the default curve.
    ''' </summary>
    Public Sub New(ByVal par As compChiller)
        Me.New(par, False)
    End Sub


    Private ProfileField As New List(Of COPPoint)
    Private CapacityField As Double = 100
    ''' <summary>
    ''' With evolve true, the profile takes the parent's name, a 100 percent share and a
    ''' point-by-point copy of the parent's curve, or the default curve if that is empty. With
    ''' evolve false, it gets a new name and the default curve of COP 3.6 at both 0 and 100.
    ''' </summary>
    Public Sub New(ByVal par As compChiller, ByVal evolve As Boolean)
        ' par must not be Nothing, because its circuit is read before anything else.
        MyBase.New(par.ParentCircuit)
        ParField = par
        If evolve Then
            Name = par.Name
            Capacity = 100
            If par.EfficiencyProfile.Count = 0 Then
                EfficiencyProfile.Add(New COPPoint(0, 3.6))
                EfficiencyProfile.Add(New COPPoint(100, 3.6))
            Else
                For Each cp In par.EfficiencyProfile
                    EfficiencyProfile.Add(New COPPoint(cp.X, cp.Y))
                Next
            End If
        Else
            If LCUKBR() Then
                Name = RM.GetString("LBL_NewCS")
            Else
                Name = RM.GetString("LBL_NewChiller")
            End If
            ProfileField.Add(New COPPoint(0, 3.6))
            ProfileField.Add(New COPPoint(100, 3.6))
        End If
    End Sub

    Public Property Parent() As compChiller
        Get
            Return ParField
        End Get
        Set(ByVal y As compChiller)
            ParField = y
        End Set
    End Property
    Public Property Capacity() As Double
        Get
            Return CapacityField
        End Get
        Set(ByVal y As Double)
            CapacityField = y
        End Set
    End Property
    Public ReadOnly Property EfficiencyProfile() As List(Of COPPoint)
        Get
            Return ProfileField
        End Get
    End Property

    <Browsable(False), OurDisplayName("LBL_FuelSource")> Public Property FuelSource() As IFuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal value As IFuelSource)
            FuelSourceField = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor adds default points, so they are cleared before this profile's points are
    ''' copied as new COPPoint objects. If a fuel source is set, srcs must be non-null and contain
    ''' it.
    ''' </summary>
    Public Function CloneProfile(parent As compChiller, srcs As Dictionary(Of IFuelSource, IFuelSource)) As compBase
        Dim comp As New compChillerProfile(parent)
        comp.EfficiencyProfile.Clear()
        comp.Name = Name
        comp.Capacity = Capacity
        For Each cp As COPPoint In EfficiencyProfile
            comp.EfficiencyProfile.Add(New COPPoint(cp.X, cp.Y))
        Next

        If FuelSource IsNot Nothing Then
            comp.FuelSource = srcs.Item(FuelSource)
        End If

        Return comp
    End Function

    ''' <summary>
    ''' Profiles are cloned only through CloneProfile, which links them to a chiller, so reaching
    ''' this override trips the assertion.
    ''' </summary>
    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of IFuelSource, IFuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase   'dont use this one...
        TasAssert(False)
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs a bubble-sort pass on X, moving each out-of-order point one place later. It then
    ''' recurses until a pass makes no moves. For X values [100, 0, 50], the first pass gives [0,
    ''' 100, 50] and then [0, 50, 100], and a second pass confirms the order.
    ''' </summary>
    Public Sub SortProfile()
        Dim sorted As Boolean = True
        For i As Integer = 0 To EfficiencyProfile.Count - 2
            Dim cp1 As COPPoint = EfficiencyProfile.Item(i)
            Dim cp2 As COPPoint = EfficiencyProfile.Item(i + 1)
            ' This is cp2's index before cp1 is removed. Reinserting cp1 there puts it just after
            ' cp2, which swaps the pair.
            Dim cpi2 As Integer = EfficiencyProfile.IndexOf(cp2)
            If cp1.X > cp2.X Then
                sorted = False
                EfficiencyProfile.Remove(cp1)
                EfficiencyProfile.Insert(cpi2, cp1)
            End If
        Next
        If Not sorted Then SortProfile()
    End Sub

    Public Sub SetFuelSource(y As IFuelSource)
        FuelSourceField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' The fuel-source index list is reached through ParField, so Parent must be set before
        ' this runs.
        node.SerialiseIndex(Of IFuelSource)("FuelSource", ParField.ParentCircuit.PlantRoom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise(Of COPPoint)("Profile", ProfileField)
        node.Serialise("Capacity", CapacityField)
    End Sub

End Class

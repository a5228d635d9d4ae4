' Models a group of boilers. It holds the group's setpoint, minimum temperature, duty, design
' delta T, pressure drop, control strategy and a list of per-boiler profiles, and shows them in a
' property grid. Export writes this state into a TPD MultiBoiler, turning profile capacities into
' percentages and adding each profile's fuel source and efficiency curve, then keeps that object
' in TPDObject. GetResults and GetDemand read per-boiler result columns from TPDObject, so Export
' must run before them. Clone and Serialise copy the same state and point every profile's Parent
' back at the owning boiler.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class compBoiler
    Inherits compBase

    Private SupplyTempResetField As Boolean = False
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Boiler
        End Get
    End Property
    Private SetpointField As Double = 0
    ''' <summary>
    ''' A value of -1 means the duty is sized rather than specified, and the Duty property and
    ''' Export both test for it.
    ''' </summary>
    Private DutyField As Double = 0
    Private PressureDropField As Double = 0
    Private DesignDeltaTField As Double = 0
    Private ControlStrategyField As Integer = 0
    ''' <summary>
    ''' Init adds one default profile, so a new boiler group starts with exactly one boiler.
    ''' </summary>
    Private ProfileField As New Collection(Of compBoilerProfile)
    Private CustomProfileField As New Collection(Of compBoilerProfile) 'This is a just a store for custom profiles.

    Private MinTempField As Double = 0
    Private DesignConditionField As DesignCondition = Nothing
    <Browsable(False)>
    Public Property DesignCondition() As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager
    Public Sub New()
        MyBase.New()
        Name = rm.GetString("LBL_BoilerGroup")
        Init()
    End Sub
    Protected Overrides Sub Init()
        SupplyTempResetField = False
        ' Setpoint is set while MinTemp is still 0, so 60 is kept; setting MinTemp to 50
        ' afterwards leaves it unchanged because 60 is not below 50.
        Setpoint = 60
        DutyField = -1
        PressureDropField = 25
        DesignDeltaT = 11
        ControlStrategy = tpdxEnums.BoilerControlStrategy.Parallel
        MinTemp = 50
        ProfileField.Add(New compBoilerProfile(Me))
    End Sub
    <Browsable(False)>
    Public Property MinTemp As Double
        Get
            Return MinTempField
        End Get
        Set(value As Double)
            ' Raising the minimum pulls the setpoint up with it, so the setpoint never stays below
            ' the minimum. Lowering the minimum does not lower the setpoint: with setpoint 60, a
            ' minimum of 70 gives 70, and a later minimum of 50 keeps 70.
            If Setpoint < value Then
                Setpoint = value
            End If
            MinTempField = value
        End Set
    End Property
    <Browsable(False)>
    Public Property ControlStrategy() As tpdxEnums.BoilerControlStrategy
        Get
            Return ControlStrategyField
        End Get
        Set(ByVal value As tpdxEnums.BoilerControlStrategy)
            ControlStrategyField = value
        End Set
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_SupplyTempReset")>
    Public Property SupplyTempReset As Boolean
        Get
            Return SupplyTempResetField
        End Get
        Set(value As Boolean)
            SupplyTempResetField = value
        End Set
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_SetpointDegC")>
    Public Property Setpoint() As Double
        Get
            Return SetpointField
        End Get
        Set(ByVal value As Double)

            ' Values below the current minimum are clamped up to it, so any code setting both must
            ' set MinTemp first.
            If value < MinTemp Then value = MinTemp
            SetpointField = value
        End Set
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_DesignDeltaTDegC")>
    Public Property DesignDeltaT() As Double
        Get
            Return DesignDeltaTField
        End Get
        Set(ByVal value As Double)
            DesignDeltaTField = value
        End Set
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_DesignPressureDropKPA")>
    <[ReadOnly](True)>
    Public Property DesignPressureDrop() As Double
        Get
            Return PressureDropField
        End Get
        Set(ByVal value As Double)
            PressureDropField = value
        End Set
    End Property
    <OurDisplayName("LBL_Duty")>
    <Editor(GetType(TPDx.SizedCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property Duty() As String
        Get
            ' The getter returns the localised "sized" label for the -1 sentinel and a converted,
            ' formatted number otherwise, which the SizedCombo editor shows.
            Dim s = ""
            If DutyField = -1 Then
                s = rm.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If
            Return s
        End Get
        Set(ByVal value As String)
            ' Under Systems and NPOStudio, the "sized" label gives -1, the "value" label gives a
            ' starting duty of 5000, and any other text is parsed as a number. UKBRStudio always
            ' forces sizing, and other launch clients leave the duty unchanged.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    If value = rm.GetString("LBL_Sized") Then
                        DutyField = -1
                    ElseIf value = rm.GetString("LBL_Value") Then
                        DutyField = 5000
                    Else
                        DutyField = Converter.GetValueByString(value, 51, -1, 0)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    DutyField = -1
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Wraps the profile collection so the property grid shows a "click to edit" label and opens
    ''' BoilerEditor. It holds the same collection instance, not a copy.
    ''' </summary>
    Public Class BoilerProfilesObject
        Public Sub New(prof As Collection(Of compBoilerProfile))
            profiles = prof
        End Sub
        Public profiles As Collection(Of compBoilerProfile)
        Dim rm As Resources.ResourceManager = My.Resources.ResourceManager
        Public Overrides Function ToString() As String
            Return rm.GetString("LBL_ClickToEdit")
        End Function
    End Class
    <OurDisplayName("LBL_BoilerProfile")>
    <Editor(GetType(BoilerEditor), GetType(Drawing.Design.UITypeEditor))>
    Public ReadOnly Property Profiles As BoilerProfilesObject

        Get
            ' A new wrapper is built on each read, but each one refers to the live BoilerProfiles
            ' collection, so edits made through it change this boiler.
            Return New BoilerProfilesObject(BoilerProfiles)
        End Get
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_BoilerProfile")>
    <Editor(GetType(BoilerEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property BoilerProfiles As Collection(Of compBoilerProfile)

        Get
            Return ProfileField
        End Get
        Set(value As Collection(Of compBoilerProfile))
            ProfileField = value
        End Set
    End Property
    <Browsable(False)>
    <Editor(GetType(BoilerEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property CustomBoilerProfiles As Collection(Of compBoilerProfile)

        Get
            Return CustomProfileField
        End Get
        Set(value As Collection(Of compBoilerProfile))
            CustomProfileField = value
        End Set
    End Property
    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim bnew As New compBoiler
        bnew.Name = Name
        bnew.GroupType = GroupType
        bnew.DesignDeltaT = DesignDeltaT
        ' Duty is copied through its display string, so the copy goes through the same conversion
        ' and launch-client rules as user input.
        bnew.Duty = Duty
        bnew.DesignPressureDrop = DesignPressureDrop
        bnew.ControlStrategy = ControlStrategy
        ' This removes the default profile that the new instance's constructor added, so the copy
        ' has only the cloned profiles.
        bnew.BoilerProfiles.Clear()
        For Each profile In BoilerProfiles
            Dim bp As compBoilerProfile = profile.Clone(sys, srcs, dcs, grps)
            bp.Parent = bnew
            bnew.BoilerProfiles.Add(bp)
        Next
        For Each profile In CustomBoilerProfiles
            Dim bp As compBoilerProfile = profile.Clone(sys, srcs, dcs, grps)
            bp.Parent = bnew
            bnew.CustomBoilerProfiles.Add(bp)
        Next
        bnew.GUID = GUID
        ' MinTemp has to be copied before Setpoint. The new instance starts with a minimum of 50,
        ' so copying a setpoint of 45 first would clamp it to 50 even when the source minimum is
        ' 40.
        bnew.MinTemp = MinTemp
        bnew.Setpoint = Setpoint
        bnew.SupplyTempReset = SupplyTempReset
        ' The design condition is swapped for its counterpart in the dcs map. A condition that is
        ' not a key there makes the dictionary lookup throw.
        If DesignCondition IsNot Nothing And dcs IsNot Nothing Then
            bnew.DesignCondition = dcs(DesignCondition)
        End If
        Return bnew
    End Function
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim bg As TPD.MultiBoiler
        ' When bAdd is true, a new MultiBoiler is created in the given plant room; otherwise obj
        ' must already be a MultiBoiler, which is then overwritten.
        If bAdd Then
            bg = DirectCast(obj, TPD.PlantRoom).AddMultiBoiler()
        Else
            bg = DirectCast(obj, TPD.MultiBoiler)
            Dim pr As TPD.PlantRoom = bg.GetPlantRoom()
        End If
        bg.Name = Name


        bg.DesignDeltaT = DesignDeltaT
        bg.DesignPressureDrop = DesignPressureDrop

        bg.Setpoint.Value = Setpoint
        bg.DesignDeltaT = DesignDeltaT
        ' A specified duty is sent as a fixed value. The -1 sentinel makes TPD size the duty from
        ' the design condition, when one is set.
        If DutyField <> -1 Then
            bg.Duty.Type = TPD.tpdSizedVariable.tpdSV_Specified
            bg.Duty.Value = DutyField
        Else
            bg.Duty.Type = TPD.tpdSizedVariable.tpdSV_Design
            If DesignCondition IsNot Nothing Then
                bg.Duty.AddDesignCondition(DesignCondition.TPDObject)
            End If
        End If

        'HACK: convert the new UI data to fit what TPD expects
        Dim totper As Double = 0
        For Each profile As compBoilerProfile In BoilerProfiles
            totper += profile.Capacity
        Next
        For Each profile As compBoilerProfile In BoilerProfiles
            If totper <> 0 Then
                ' Capacities are rescaled to percentages of their total and written back to the
                ' profiles, so the stored values change. For example, 30 and 10 total 40 and
                ' become 75 and 25. A total of 0 leaves them as they were.
                profile.Capacity = profile.Capacity / totper * 100
            End If
        Next
        If BoilerProfiles.Count = 1 Then
            ' A single boiler always takes the full 100 percent, whatever its capacity was.
            BoilerProfiles.First.Capacity = 100
        End If

        bg.Multiplicity = BoilerProfiles.Count

        For Each profile In BoilerProfiles
            Dim idx = BoilerProfiles.IndexOf(profile) + 1
            If profile.FuelSource IsNot Nothing Then
                ' Fuel sources go into odd slots by 1-based boiler position: the first boiler uses
                ' slot 1 and the second uses slot 3.
                bg.SetFuelSource(idx * 2 - 1, profile.FuelSource.TPDObject)
            End If
            bg.SetBoilerPercentage(idx, profile.Capacity)
            bg.SetBoilerThreshold(idx, 100)
            ' The base efficiency is set to 1 and its old modifiers are cleared, so the new table
            ' built from the profile's efficiency points alone sets the efficiency.
            bg.GetBoilerEfficiency(idx).Value = 1
            bg.GetBoilerEfficiency(idx).ClearModifiers()
            Dim m = bg.GetBoilerEfficiency(idx).AddModifierTable()
            m.SetVariable(1, 24)
            m.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdPDF_DesignOverOutput
            m.Clear()
            For Each ep As EfficiencyPoint In profile.EfficiencyProfile
                m.AddPoint(ep.X, ep.Y)
            Next
        Next

        ' A strategy outside these three cases leaves the exported sequence as it already was.
        Select Case ControlStrategy
            Case tpdxEnums.BoilerControlStrategy.Parallel
                bg.Sequence = TPD.tpdBoilerSequence.tpdBS_Parallel
            Case tpdxEnums.BoilerControlStrategy.Serial
                bg.Sequence = TPD.tpdBoilerSequence.tpdBS_Serial
            Case tpdxEnums.BoilerControlStrategy.SerialPlus
                bg.Sequence = TPD.tpdBoilerSequence.tpdBS_SerialPlus
        End Select


        ' The TPD object's GUID and reference are kept here; GetResults and GetDemand rely on
        ' TPDObject.
        GUID = bg.GUID
        TPDObject = bg
        Return bg
    End Function


    Public Overrides Function GetResults() As Object
        Dim resultDictionary As New Collection(Of ResultContainer)

        For Each profile In BoilerProfiles
            Dim bIdx = BoilerProfiles.IndexOf(profile)
            ' Each boiler has its own block of four columns. Consumption is the column at 5 plus
            ' four times the 0-based position, so the first boiler reads column 5 and the second
            ' reads column 9.
            Dim boilerConsumption As Array = ((DirectCast(TPDObject, TPD.MultiBoiler)).GetResultsData(0, TPD.tpdCombinerType.tpdC_Conditioned, 5 + (bIdx * 4), 1, 8760))
            ' Consumption results are tagged with the profile's fuel source, so they can be
            ' grouped by fuel.
            resultDictionary.Add(New ResultContainer(profile, ResultCategoryType.BoilerHeatingConsumption, profile.FuelSource, boilerConsumption))
        Next
        Return resultDictionary
    End Function
    Public Function GetDemand() As Object
        Dim resultDictionary As New Collection(Of ResultContainer)

        For Each profile In BoilerProfiles
            Dim bIdx = BoilerProfiles.IndexOf(profile)
            ' Demand is read one column before consumption in the same block, so the first boiler
            ' reads column 4 and the second reads column 8. The result carries no fuel source.
            Dim boilerDemand As Array = ((DirectCast(TPDObject, TPD.MultiBoiler)).GetResultsData(0, TPD.tpdCombinerType.tpdC_Conditioned, 4 + (bIdx * 4), 1, 8760))
            resultDictionary.Add(New ResultContainer(profile, ResultCategoryType.HeatingDemand, Nothing, boilerDemand))
        Next
        Return resultDictionary
    End Function
    ''' <summary>
    ''' SerialiseIndex calls this back on load. It writes the field directly, with no other side
    ''' effects.
    ''' </summary>
    Public Sub SetDesignCondition(y As DesignCondition)
        DesignConditionField = y
    End Sub
    ''' <summary>
    ''' The same method reads or writes depending on node.Type. Fields are used directly, so the
    ''' MinTemp and Setpoint clamping in the property setters does not run on load.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("SupplyTempReset", SupplyTempResetField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("Duty", DutyField)
        node.Serialise("PressureDrop", PressureDropField)
        node.Serialise("DesignDeltaT", DesignDeltaTField)
        node.Serialise("ControlStrategy", ControlStrategyField)
        node.Serialise(Of compBoilerProfile)("Profile", ProfileField)
        node.Serialise(Of compBoilerProfile)("CustomProfile", CustomProfileField)
        node.Serialise("MinTemp", MinTempField)
        ' The design condition is stored as its index in the project's plant-room design condition
        ' list, and SetDesignCondition restores it from that index on load.
        node.SerialiseIndex(Of DesignCondition)("DesignCondition", TheProject.Plantroom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        ' Loaded profiles in both collections are attached to this boiler through Parent, just as
        ' Clone does for copies.
        If node.Type = XmlWrapper.WRType.Read Then
            For Each prof In ProfileField
                prof.Parent = Me
            Next
            For Each prof In CustomBoilerProfiles
                prof.Parent = Me
            Next
        End If
    End Sub
End Class

' Models a boiler group in a plant room: its control settings, duty, temperatures and two lists of
' boiler profiles. The property grid edits it through string wrappers such as Duty and
' NewDistrictHeatingConv. Serialise saves and loads it, Clone duplicates it, and Export pushes it
' into a TPD MultiBoiler. Export keeps that object in TPDObject, and GetResults and GetDemand read
' hourly arrays from it, so they only work after an export. Through the properties, Setpoint is
' kept at or above MinTemp.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class compBoiler
    Inherits plantCompBase


    ''' <summary>
    ''' Replaces the main profiles with new profiles built from bpc and makes this boiler their
    ''' parent. Profiles wraps the same collection as BoilerProfiles, so Clear empties it directly.
    ''' Passing BoilerProfiles itself as bpc would therefore leave the list empty.
    ''' </summary>
    Public Sub SetBoilerProfiles(bpc As Collection(Of compBoilerProfile))
        Profiles.profiles.Clear()
        For Each bp In bpc
            Profiles.profiles.Add(New compBoilerProfile(bp))
        Next
        For Each bcp In Profiles.profiles
            bcp.Parent = Me
        Next
    End Sub

    ''' <summary>
    ''' Same as SetBoilerProfiles but for the custom list, with the same result if the list itself
    ''' is passed in.
    ''' </summary>
    Public Sub SetCustomBoilerProfiles(bpc As Collection(Of compBoilerProfile))
        CustomBoilerProfiles.Clear()
        For Each bcp In bpc
            CustomBoilerProfiles.Add(New compBoilerProfile(bcp))
        Next
        For Each bcp In CustomBoilerProfiles
            bcp.Parent = Me
        Next
    End Sub

    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        If LCUKBR() Then
            Name = RM.GetString("LBL_HSGroup")
        Else
            Name = RM.GetString("LBL_BoilerGroup")
        End If
        Init()
    End Sub



    Protected Overrides Sub Init()
        SupplyTempResetField = False
        ' Setpoint is assigned while MinTempField is still 0, so 60 is not clamped. MinTemp = 50
        ' then leaves it alone because 60 is not below 50.
        Setpoint = 60
        ' A DutyField of -1 marks the duty as sized rather than fixed; Duty, Export and Clone all
        ' depend on it.
        DutyField = -1
        PressureDropField = 25
        DesignDeltaT = 11
        ControlStrategy = tpdxEnums.BoilerControlStrategy.Parallel
        MinTemp = 50
        Dim bpx As New compBoilerProfile(Me)
        ' A new boiler starts with one default profile; Clone clears it before copying.
        ProfileField.Add(bpx)
        NewDistrictHeatingField = False

    End Sub
    <Browsable(False)>
    Public Overloads Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Boiler
        End Get
    End Property
    <Browsable(False)>
    Public Property DesignCondition As DesignCondition
        Set(ByVal value As DesignCondition)
            DesignConditionField = value
        End Set
        Get
            Return DesignConditionField
        End Get
    End Property
    <Browsable(False)>
    Public Property MinTemp() As Double
        Set(ByVal value As Double)
            ' Raising the minimum drags the setpoint up with it: with Setpoint 45, setting MinTemp
            ' = 50 makes Setpoint 50. Lowering the minimum leaves the setpoint where it is.
            If Setpoint < value Then Setpoint = value
            MinTempField = value
        End Set
        Get
            Return MinTempField
        End Get
    End Property
    <Browsable(False)>
    Public Property ControlStrategy() As tpdxEnums.BoilerControlStrategy
        Set(ByVal value As tpdxEnums.BoilerControlStrategy)
            ControlStrategyField = value
        End Set
        Get
            Return CType(ControlStrategyField, tpdxEnums.BoilerControlStrategy)
        End Get
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_SupplyTempReset")>
    Public Property SupplyTempReset() As Boolean
        Set(ByVal value As Boolean)
            SupplyTempResetField = value
        End Set
        Get
            Return SupplyTempResetField
        End Get
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_SetpointDegC")>
    Public Property Setpoint() As Double
        Set(ByVal value As Double)
            If value < MinTemp Then value = MinTemp
            SetpointField = value
        End Set
        Get
            Return SetpointField
        End Get
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_DesignDeltaTDegC")>
    Public Property DesignDeltaT() As Double
        Set(ByVal value As Double)
            DesignDeltaTField = value
        End Set
        Get
            Return DesignDeltaTField
        End Get
    End Property
    ''' <summary>
    ''' The ReadOnly attribute only locks the grid editor. Code can still assign through the setter,
    ''' as Clone does.
    ''' </summary>
    <Browsable(False)>
    <[ReadOnly](True)>
    <OurDisplayName("LBL_DesignPressureDropKPA")>
    Public Property DesignPressureDrop() As Double
        Set(ByVal value As Double)
            PressureDropField = value
        End Set
        Get
            Return PressureDropField
        End Get
    End Property
    <OurDisplayName("LBL_Duty")>
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Duty() As String
        Set(ByVal xValue As String)
            ' The grid sends a label or a formatted number. In Systems and NPOStudio, the Sized
            ' label stores -1, the Value label stores 5000, and anything else is parsed by
            ' Converter. UKBRStudio always forces sizing, and any other client leaves DutyField
            ' unchanged.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    If xValue = RM.GetString("LBL_Sized") Then
                        DutyField = -1
                    ElseIf xValue = RM.GetString("LBL_Value") Then
                        DutyField = 5000
                    Else
                        DutyField = Converter.GetValueByString(xValue, 51, -1, 0)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    DutyField = -1
            End Select
        End Set
        Get
            Dim rvalue As String = ""
            If DutyField = -1 Then
                rvalue = RM.GetString("LBL_Sized")
            Else
                rvalue = Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If
            Return rvalue
        End Get
    End Property
    <OurDisplayName("LBL_BoilerProfile")>
    <Editor(GetType(BoilerEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public ReadOnly Property Profiles As BoilerProfilesObject
        Get
            ' A new wrapper is built on each read, but around the same BoilerProfiles collection,
            ' so edits through Profiles.profiles change this boiler. Reading it requires
            ' ParentCircuit.PlantRoom.Project to be reachable.
            Return New BoilerProfilesObject(ParentCircuit.PlantRoom.Project, BoilerProfiles)
        End Get
    End Property

    ''' <summary>
    ''' Carries the profiles together with the project for the profile editor. ToString gives the
    ''' grid a click-to-edit label instead of a type name.
    ''' </summary>
    Public Class BoilerProfilesObject
        Public Project As Model
        Public profiles As Collection(Of compBoilerProfile)
        Public Sub New(proj As Model, prof As Collection(Of compBoilerProfile))
            Project = proj
            profiles = prof

        End Sub
        ''' <summary>
        ''' Builds a separate collection of new profiles made from the originals, so adding or
        ''' removing entries here leaves the source collection alone.
        ''' </summary>
        Public Sub New(bpo As BoilerProfilesObject)
            Project = bpo.Project
            profiles = New Collection(Of compBoilerProfile)
            For Each bp In bpo.profiles
                profiles.Add(New compBoilerProfile(bp))
            Next
        End Sub
        Public Overrides Function ToString() As String
            Return RM.GetString("LBL_ClickToEdit")
        End Function
    End Class
    <Browsable(False)>
    <OurDisplayName("LBL_BoilerProfile")>
    <Editor(GetType(BoilerEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public ReadOnly Property BoilerProfiles() As Collection(Of compBoilerProfile)
        Get
            Return ProfileField
        End Get
    End Property
    <Browsable(False)>
    <Editor(GetType(BoilerEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public ReadOnly Property CustomBoilerProfiles() As Collection(Of compBoilerProfile)
        Get
            Return CustomProfileField
        End Get
    End Property
    Private ProfileField As New Collection(Of compBoilerProfile)
    Private SupplyTempResetField As Boolean = False
    Private SetpointField As Double = 0
    Private DutyField As Double = 0
    Private PressureDropField As Double = 0
    Private DesignDeltaTField As Double = 0
    Private ControlStrategyField As Integer = 0
    Private CustomProfileField As New Collection(Of compBoilerProfile)
    Private MinTempField As Double = 0
    Private DesignConditionField As DesignCondition = Nothing
    Private NewDistrictHeatingField As Boolean = False

    Public Property NewDistrictHeating As Boolean
        Set(ByVal value As Boolean)
            NewDistrictHeatingField = value
        End Set
        Get
            Return NewDistrictHeatingField
        End Get
    End Property

    <OurDisplayName("LBL_NewDistrictHeatingSystem")>
    <Editor(GetType(NewDHCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property NewDistrictHeatingConv() As String
        Set(ByVal Value As String)
            ' Only the exact new-system label sets the flag; any other text clears it.
            If Value = RM.GetString("LBL_NewDHSystem") Then
                Me.NewDistrictHeating = True
            Else
                Me.NewDistrictHeating = False
            End If
        End Set
        Get
            If Me.NewDistrictHeating Then
                Return RM.GetString("LBL_NewDHSystem")
            Else
                Return RM.GetString("LBL_ExistingOrNotDH")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Copies settings onto a fresh boiler built for the target circuit. srcs is handed to each
    ''' profile's CloneProfile, and dcs maps the design condition; a design condition missing from
    ''' dcs makes the dictionary lookup throw.
    ''' </summary>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim newitem = New compBoiler(parent)
        newitem.Name = Me.Name
        newitem.GroupType = Me.GroupType

        newitem.DesignDeltaT = DesignDeltaT
        ' Duty is copied through its string form, so the result depends on LaunchClient: under
        ' UKBRStudio the copy is always sized.
        newitem.Duty = Duty
        newitem.DesignPressureDrop = DesignPressureDrop
        newitem.ControlStrategy = ControlStrategy
        newitem.NewDistrictHeating = NewDistrictHeating

        ' Removes the default profile that Init added, so the copy holds exactly the source's
        ' profiles, cloned with this boiler as parent and then reparented.
        newitem.BoilerProfiles.Clear()
        For Each profile In BoilerProfiles
            Dim newprofile As compBoilerProfile = DirectCast(profile.CloneProfile(Me, srcs), compBoilerProfile)
            newprofile.Parent = newitem
            newitem.BoilerProfiles.Add(newprofile)
        Next
        For Each profile In CustomBoilerProfiles
            Dim newprofile As compBoilerProfile = DirectCast(profile.CloneProfile(Me, srcs), compBoilerProfile)
            newprofile.Parent = newitem
            newitem.CustomBoilerProfiles.Add(newprofile)
        Next

        newitem.GUID = Me.GUID

        ' MinTemp must be set before Setpoint. With a source MinTemp of 40 and Setpoint of 45,
        ' setting Setpoint first would meet the copy's Init minimum of 50, and the setpoint would
        ' become 50.
        newitem.MinTemp = Me.MinTemp
        newitem.Setpoint = Me.Setpoint
        newitem.SupplyTempReset = Me.SupplyTempReset
        If Me.DesignCondition IsNot Nothing AndAlso dcs IsNot Nothing Then newitem.DesignCondition = dcs(Me.DesignCondition)
        Return newitem

    End Function


    ''' <summary>
    ''' When bAdd is True, obj is the PlantRoom and a new MultiBoiler is added to it. Otherwise obj
    ''' is the existing MultiBoiler, which is overwritten. Either way that object is returned.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object

        'We are either adding a new hot/cold water plant group, rebuilding an existing one, or hopefully not updating the version number of the TPD dll.

        Dim mb As TPD.MultiBoiler
        If bAdd Then
            mb = DirectCast(obj, TPD.PlantRoom).AddMultiBoiler
        Else
            mb = DirectCast(obj, TPD.MultiBoiler)
            Dim pr As TPD.PlantRoom = mb.GetPlantRoom()
        End If
        mb.Name = Name

        mb.DesignDeltaT = DesignDeltaT
        mb.DesignPressureDrop = DesignPressureDrop
        mb.Setpoint.Value = Setpoint
        mb.DesignDeltaT = DesignDeltaT
        ' A fixed duty is sent as a value. -1 sends the duty as sized, attached to the design
        ' condition when one is set.
        If DutyField <> -1 Then
            mb.Duty.Type = TPD.tpdSizedVariable.stValue
            mb.Duty.Value = DutyField
        Else
            mb.Duty.Type = TPD.tpdSizedVariable.stSized
            If DesignCondition IsNot Nothing Then mb.Duty.AddDesignCondition(DesignCondition.TPDObject)
        End If

        'Normalise the capacity percentages.
        Dim totcap As Double = 0
        ' Capacities are rescaled to sum to 100 and written back to the profiles themselves. For
        ' example, 30 and 90 (total 120) become 25 and 75. A total of 0 leaves them unchanged, and
        ' a single profile is set to 100.
        For Each bp In BoilerProfiles
            totcap += bp.Capacity
        Next
        For Each bp In BoilerProfiles
            If totcap <> 0 Then bp.Capacity = bp.Capacity / totcap * 100
        Next
        If BoilerProfiles.Count = 1 Then BoilerProfiles.First.Capacity = 100

        mb.Multiplicity = BoilerProfiles.Count
        For Each boilerprofile In BoilerProfiles
            ' TPD boiler indexes start at 1, while IndexOf starts at 0. The fuel source slot is
            ' 2*bindex-1, so the second boiler uses slot 3.
            Dim bindex = BoilerProfiles.IndexOf(boilerprofile) + 1
            If boilerprofile.FuelSource IsNot Nothing Then mb.SetFuelSource(2 * bindex - 1, boilerprofile.FuelSource.TPDObject)
            mb.SetBoilerPercentage(bindex, boilerprofile.Capacity)
            mb.SetBoilerThreshold(bindex, 100)

            'Clear the efficiency profiles and reset them as + considerations can't cope with large multiples.
            mb.GetBoilerEfficiency(bindex).Value = 1
            mb.GetBoilerEfficiency(bindex).ClearModifiers()
            ' Efficiency becomes a base value of 1 scaled by a lookup table on a percentage
            ' variable, filled with the profile's X and Y points.
            Dim efficiencyModifier = mb.GetBoilerEfficiency(bindex).AddModifierTable()
            efficiencyModifier.SetVariable(1, TPD.tpdProfileDataVariableType.dvtPercent)
            efficiencyModifier.Multiplier = TPD.tpdProfileDataModifierMultiplier.tmTable
            efficiencyModifier.Clear()
            For Each point In boilerprofile.EfficiencyProfile
                efficiencyModifier.AddPoint(point.X, point.Y)
            Next

        Next

        ' Strategies other than these three leave the MultiBoiler's sequence as it was.
        Select Case ControlStrategy
            Case tpdxEnums.BoilerControlStrategy.Parallel
                mb.Sequence = TPD.tpdBoilerSequence.bsParallel
            Case tpdxEnums.BoilerControlStrategy.Serial
                mb.Sequence = TPD.tpdBoilerSequence.bsSerial
            Case tpdxEnums.BoilerControlStrategy.SerialPlus
                mb.Sequence = TPD.tpdBoilerSequence.bsSerialPlus
        End Select

        'Record the GUID.
        GUID = mb.GUID

        TPDObject = mb

        Return mb

    End Function

    ''' <summary>
    ''' Returns one container per profile holding hours 1 to 8760 of hourly data from TPDObject,
    ''' which must already be the MultiBoiler set by Export. Each boiler spans four result columns:
    ''' profile 0 reads column 5, and profile 1 reads column 9.
    ''' </summary>
    Public Overrides Function GetResults() As Object
        Dim results As New Collection(Of ResultContainer)
        For Each bprofile In BoilerProfiles
            Dim index As Integer = BoilerProfiles.IndexOf(bprofile)
            Dim vals As Array = DirectCast(TPDObject, TPD.MultiBoiler).GetResultsData(TPD.tpdResultsPeriod.tpHour, 0, 5 + index * 4, 1, 8760)
            results.Add(New ResultContainer(bprofile, ResultCategoryType.BoilerHeatingConsumption, bprofile.FuelSource, vals))
        Next
        Return results
    End Function

    ''' <summary>
    ''' Works like GetResults, but reads the column just before each boiler's consumption column (4,
    ''' 8, ...). The values are heating demand, with no fuel source attached.
    ''' </summary>
    Public Function GetDemand()
        Dim results As New Collection(Of ResultContainer)
        For Each bprofile In BoilerProfiles
            Dim index As Integer = BoilerProfiles.IndexOf(bprofile)
            Dim vals As Array = DirectCast(TPDObject, TPD.MultiBoiler).GetResultsData(TPD.tpdResultsPeriod.tpHour, 0, 4 + (index * 4), 1, 8760)
            results.Add(New ResultContainer(bprofile, ResultCategoryType.HeatingDemand, Nothing, vals))
        Next

        Return results
    End Function

    ''' <summary>
    ''' Setter passed as the SerialiseIndex callback when a design condition is read back.
    ''' </summary>
    Public Sub SetDesignCondition(y As DesignCondition)
        DesignConditionField = y
    End Sub

    ''' <summary>
    ''' The same method writes or reads, depending on node.Type. It handles fields directly, so a
    ''' loaded Setpoint and MinTemp skip the clamping in their setters. The design condition is
    ''' stored as its position in the plant room's DesignConditions list.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("SupplyTempReset", SupplyTempResetField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("Duty", DutyField)
        node.Serialise("PressureDrop", PressureDropField)
        node.Serialise("DesignDeltaT", DesignDeltaTField)
        node.Serialise("ControlStrategy", ControlStrategyField)
        node.Serialise("Profile", ProfileField, Me)
        node.Serialise("CustomProfile", CustomProfileField, Me)
        node.Serialise("MinTemp", MinTempField)
        node.Serialise("NewDistrictHeating", NewDistrictHeatingField)
        node.SerialiseIndex(Of DesignCondition)("DesignCondition", ParentCircuit.PlantRoom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        ' After a read, every loaded profile in both lists is pointed back at this boiler.
        If node.Type = XmlWrapper.WRType.Read Then
            For Each bp In ProfileField
                bp.Parent = Me
            Next
            For Each bp In CustomBoilerProfiles
                bp.Parent = Me
            Next
        End If

    End Sub

    Public Function IsNewDistrictHeating() As Boolean
        Return Me.NewDistrictHeating
    End Function

End Class

' Models a chiller plant component made of one or more chiller profiles, edits it through
' property-grid editors, and carries it into the TPD model. Clone copies the settings and profiles
' into a new chiller, remapping fuel sources and design conditions through the supplied
' dictionaries. Export writes the settings to a TPD MultiChiller, adding one chiller slot per
' profile, and keeps that object in TPDObject. GetResults and GetDemand then read per-profile
' result columns from that object, so Export has to run first. Serialise reads and writes the
' fields in one fixed order and points each profile's Parent back to this chiller.
Imports CYDAFEN.DynamicPropertyHolder
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports TPD
Imports System.ComponentModel.DesignerSerializationVisibility
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports Microsoft.VisualBasic.CallType

Public Class compChiller
    Inherits compBase


    Private SupplyTempResetField As Boolean = False
    Private SetpointField As Double = 10
    ''' <summary>
    ''' Duty in stored form. The value -1 marks a sized duty, which Duty shows as the sized label
    ''' and Export turns into a sized TPD variable.
    ''' </summary>
    Private DutyField As Double = -1
    Private CapacityField As Double = 0
    Private DesignDeltaTField As Double = 6
    Private FuelSourceField As FuelSource
    Private PressureDropField As Double = 25
    Private ProfileField As New List(Of COPPoint)
    Private DesignConditionField As DesignCondition = Nothing
    ''' <summary>
    ''' Created lazily by the ChillerProfiles getter, so it stays Nothing until that getter runs or
    ''' Serialise fills it.
    ''' </summary>
    Private ChillerProfilesField As Collection(Of compChillerProfile) = Nothing
    ''' <summary>
    ''' Held as an Integer but exposed through Sequence as a BoilerControlStrategy value, which
    ''' Export maps to a TPD sequence.
    ''' </summary>
    Private SequenceField As Integer = 0
    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    <Browsable(False)>
    Public Property DesignCondition As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(ByVal value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        Name = rm.GetString("LBL_Chiller")
        Init()
    End Sub

    Protected Overrides Sub Init()

        Return

    End Sub

    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        Return

    End Sub

    <Browsable(False)> Public Property Sequence As tpdxEnums.BoilerControlStrategy
        Get
            Return SequenceField
        End Get
        Set(ByVal value As tpdxEnums.BoilerControlStrategy)
            SequenceField = value
        End Set
    End Property

    <Browsable(False), OurDisplayName("LBL_ChillerProfile"), Editor(GetType(ChillerProfileEditor), GetType(UITypeEditor))>
    Public ReadOnly Property ChillerProfiles As Collection(Of compChillerProfile)
        Get
            ' The first access builds a list with one profile that takes over this chiller's name
            ' and efficiency points (evolve = True). A chiller therefore reports at least one
            ' profile unless a caller clears the list.
            If ChillerProfilesField Is Nothing Then
                ChillerProfilesField = New Collection(Of compChillerProfile)
                ChillerProfilesField.Add(New compChillerProfile(Me, True))
            End If
            Return ChillerProfilesField
        End Get
    End Property

    <Browsable(False)> Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Chiller
        End Get
    End Property

    <Browsable(False)> Public Property FuelSource As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal nv As FuelSource)
            FuelSourceField = nv
        End Set
    End Property

    <OurDisplayName("LBL_DesignDeltaTDegC"), Browsable(False)> Public Property DesignDeltaT As Double
        Get
            Return DesignDeltaTField
        End Get
        Set(ByVal value As Double)
            DesignDeltaTField = value
        End Set
    End Property

    <Browsable(False)> Public Property Capacity As Double
        Get
            Return CapacityField
        End Get
        Set(ByVal value As Double)
            CapacityField = value
        End Set
    End Property

    <OurDisplayName("LBL_DesignPressureDropKPA"), Browsable(False), [ReadOnly](True)> Public Property DesignPressureDrop As Double
        Get
            Return PressureDropField
        End Get
        Set(ByVal nv As Double)
            PressureDropField = nv
        End Set
    End Property

    <OurDisplayName("LBL_SupplyTempReset"), Browsable(False)> Public Property SupplyTempReset As Boolean
        Get
            Return SupplyTempResetField
        End Get
        Set(
     ByVal value As Boolean)
            SupplyTempResetField = value
        End Set
    End Property

    <OurDisplayName("LBL_SetpointDegC"), Browsable(False)>
    <DefaultValue(GetType(Double), "12.0")>
    Public Property Setpoint As Double
        Get
            Return SetpointField
        End Get
        Set(
     ByVal value As Double)
            SetpointField = value
        End Set
    End Property

    <OurDisplayName("LBL_Duty"), Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property Duty As String
        Get
            Dim rv As String = ""
            ' A sized duty shows the localized label. Any other value is formatted by Converter
            ' with the fixed arguments shown.
            If DutyField = -1 Then
                rv = rm.GetString("LBL_Sized")
            Else
                rv = Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If
            Return rv
        End Get
        Set(ByVal value As String)
            ' Under Systems and NPOStudio the text decides the value: the sized label gives -1,
            ' the value label starts from 5000, and other text is parsed by Converter. Under
            ' UKBRStudio every input resets the duty to sized. Any other client leaves DutyField
            ' unchanged.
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

    <Browsable(False)>
    Property EfficiencyProfile As List(Of COPPoint)
        Get
            Return ProfileField
        End Get
        Set(ByVal value As List(Of COPPoint))
            ProfileField = value
        End Set
    End Property

    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' The new chiller gets no profiles linked to this one. Each profile is cloned and
        ' re-parented below.
        Dim cc As New compChiller
        cc.Name = Name
        cc.Capacity = Capacity
        cc.DesignDeltaT = DesignDeltaT
        ' Duty is copied through its text form, so the clone's DutyField is rebuilt by the setter
        ' for the current LaunchClient. For example, under UKBRStudio the copy ends up sized.
        cc.Duty = Duty
        cc.DesignPressureDrop = DesignPressureDrop
        cc.Setpoint = Setpoint
        cc.SupplyTempReset = SupplyTempReset
        cc.EfficiencyProfile.Clear()
        ' Reading ChillerProfiles on the new chiller creates its default profile, so the list is
        ' cleared before the copies are added.
        cc.ChillerProfiles.Clear()
        cc.Sequence = Sequence
        Dim cp As compChillerProfile
        For Each cp In ChillerProfiles
            Dim cp2 As compChillerProfile
            cp2 = cp.Clone(sys, srcs, dcs, grps)
            cp2.Parent = cc
            cc.ChillerProfiles.Add(cp2)
        Next
        ' Both dictionaries map originals to copies. A design condition or fuel source missing
        ' from its map makes the lookup throw KeyNotFoundException.
        If DesignCondition IsNot Nothing And dcs IsNot Nothing Then
            cc.DesignCondition = dcs(DesignCondition)
        End If
        If FuelSource IsNot Nothing And srcs IsNot Nothing Then
            cc.FuelSource = srcs(FuelSource)
        End If
        Return cc
    End Function

    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim ch As TPD.MultiChiller
        Dim pr As TPD.PlantRoom
        ' With bAdd the object is a PlantRoom, and a new MultiChiller is added to it. Otherwise
        ' the object is already the MultiChiller to update.
        If bAdd Then
            ch = CType(obj, TPD.PlantRoom).AddMultiChiller
        Else
            ch = obj
            pr = ch.GetPlantRoom
        End If

        ch.Name = Name
        ch.DesignDeltaT = DesignDeltaT
        ch.DesignPressureDrop = DesignPressureDrop
        ch.Setpoint.Value = Setpoint
        ch.DesignDeltaT = DesignDeltaT
        ' Only the three strategies listed are mapped. Any other stored value leaves the TPD
        ' sequence as it was.
        Select Case Sequence
            Case tpdxEnums.BoilerControlStrategy.Parallel
                ch.Sequence = TPD.tpdBoilerSequence.tpdBlr_Parallel
            Case tpdxEnums.BoilerControlStrategy.Serial
                ch.Sequence = TPD.tpdBoilerSequence.tpdBlr_Serial
            Case tpdxEnums.BoilerControlStrategy.SerialPlus
                ch.Sequence = TPD.tpdBoilerSequence.tpdBlr_SerialPlus
        End Select
        ' A sized duty is linked to the chiller's design condition when one is set. A fixed duty
        ' passes the stored number directly.
        If DutyField = -1 Then
            ch.Duty.Type = TPD.tpdSizedVariable.tpdSize_Sized
            If DesignCondition IsNot Nothing Then
                ch.Duty.AddDesignCondition(DesignCondition.TPDObject)
            End If
        Else
            ch.Duty.Type = TPD.tpdSizedVariable.tpdSize_Set
            ch.Duty.Value = DutyField
        End If
        ' There is one TPD chiller slot per profile, numbered from 1. Each slot gets the profile's
        ' capacity as a percentage, a threshold of 100, and an efficiency of 1 scaled by a COP
        ' modifier table. That table plots the profile's (X, Y) points against part-load ratio.
        ch.Multiplicity = ChillerProfiles.Count
        Dim index As Integer = 1
        For Each chp As compChillerProfile In ChillerProfiles
            ch.SetChillerPercentage(index, chp.Capacity)
            ch.SetChillerThreshold(index, 100)
            ch.GetChillerEfficiency(index).Value = 1
            ch.GetChillerEfficiency(index).ClearModifiers()
            Dim pdmt As TPD.ProfileDataModifierTable = ch.GetChillerEfficiency(index).AddModifierTable()
            pdmt.Multiplier = tpdProfileDataModifierMultiplier.tpdPDATMulti_COP
            pdmt.SetVariable(1, tpdProfileDataVariableType.tpdPDATType_PLR)
            pdmt.Clear()
            For Each cp As COPPoint In chp.EfficiencyProfile
                pdmt.AddPoint(cp.X, cp.Y)
            Next
            If chp.FuelSource IsNot Nothing Then
                ' Fuel sources go into odd slots: profile 1 uses slot 1, profile 2 uses slot 3,
                ' and profile 3 uses slot 5.
                ch.SetFuelSource((2 * index) - 1, chp.FuelSource.TPDObject)
            End If
            index += 1
        Next
        ' Storing the exported object lets GetResults and GetDemand read from it later.
        GUID = ch.GUID
        TPDObject = ch
        Return ch
    End Function


    Public Overrides Function GetResults() As Object
        Dim rv As New Collection(Of ResultContainer)
        For Each cp As compChillerProfile In ChillerProfiles
            ' Consumption for the profile at zero-based position n is read from variable 5 + 4n,
            ' so the second profile reads 9. Periods 1 to 8760 are requested with no combining.
            ' TPDObject must already hold the exported MultiChiller.
            Dim chiIndex As Integer = ChillerProfiles.IndexOf(cp)
            Dim thearray As Array = CType(TPDObject, TPD.MultiChiller).GetResultsData(tpdResultsPeriod.tpdResultsPeriod_EveryPeriod, tpdCombinerType.tpdCombinerNone, 5 + (chiIndex * 4), 1, 8760)
            rv.Add(New ResultContainer(cp, ResultCategoryType.ChillerCoolingConsumption, cp.FuelSource, thearray))
        Next
        Return rv
    End Function

    Public Function GetDemand() As Object
        Dim rv As New Collection(Of ResultContainer)
        For Each cp As compChillerProfile In ChillerProfiles
            Dim chiIndex As Integer = ChillerProfiles.IndexOf(cp)
            ' Demand is read one variable below consumption, at 4 + 4n, so the second profile
            ' reads 8. No fuel source is attached to demand results.
            Dim thearray As Array = CType(TPDObject, TPD.MultiChiller).GetResultsData(tpdResultsPeriod.tpdResultsPeriod_EveryPeriod, tpdCombinerType.tpdCombinerNone, 4 + (chiIndex * 4), 1, 8760)
            rv.Add(New ResultContainer(cp, ResultCategoryType.CoolingDemand, Nothing, thearray))
        Next
        Return rv
    End Function

    <OurDisplayName("LBL_ChillerProfile"), Editor(GetType(ChillerProfileEditor), GetType(UITypeEditor))>
    Public ReadOnly Property Profiles As ChillerProfilesObject
        Get
            ' Wraps the live collection, so edits made through the editor change this chiller's
            ' profiles in place. A new wrapper is made on every read.
            Return New ChillerProfilesObject(ChillerProfiles)
        End Get
    End Property

    ''' <summary>
    ''' Gives the property grid a value that displays as a localized click-to-edit label, while the
    ''' editor reaches the collection through profiles.
    ''' </summary>
    Public Class ChillerProfilesObject
        Public profiles As Collection(Of compChillerProfile)
        Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

        Public Sub New(prof As Collection(Of compChillerProfile))
            profiles = prof
        End Sub

        Public Overrides Function ToString() As String
            Return rm.GetString("LBL_ClickToEdit")
        End Function

    End Class

    ''' <summary>
    ''' Passed to SerialiseIndex as the setters for the referenced design condition and fuel source.
    ''' </summary>
    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        DesignConditionField = y
    End Sub
    Public Sub SetFuelSource(ByVal y As FuelSource)
        FuelSourceField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        ' Before writing, each profile is pointed back at this chiller.
        ' ChillerProfiles creates the default profile when none was read yet, so the list written
        ' below is never Nothing.
        If node.Type = XmlWrapper.WRType.Write Then
            For Each cp As compChillerProfile In ChillerProfiles
                cp.Parent = Me
            Next
        End If
        MyBase.Serialise(node)
        node.Serialise("SupplyTempReset", SupplyTempResetField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("Duty", DutyField)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("DesignDeltaT", DesignDeltaTField)
        ' Fuel source and design condition are serialised against the project's plant-room lists
        ' rather than written out as their own fields.
        node.SerialiseIndex(Of FuelSource)("FuelSource", TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("PressureDrop", PressureDropField)
        node.Serialise(Of COPPoint)("Profile", ProfileField)
        node.SerialiseIndex(Of DesignCondition)("DesignCondition", TheProject.Plantroom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        ' The field itself is passed, not the property. On write, the loop above has already made
        ' the property create the default profile if needed.
        node.Serialise(Of compChillerProfile)("ChillerProfile", ChillerProfilesField)
        node.Serialise("Sequence", SequenceField)
        If node.Type = XmlWrapper.WRType.Read Then
            For Each cp As compChillerProfile In ChillerProfilesField
                cp.Parent = Me
            Next
        End If
    End Sub
End Class

''' <summary>
''' Modal property-grid editor that opens frmChillerEditor on the profiles member of the edited
''' value. The value is accessed late-bound, so it must expose profiles.
''' </summary>
Public Class ChillerEditor
    Inherits UITypeEditor
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim sGrid As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If sGrid IsNot Nothing Then
            ' The edited value is returned unchanged. Any effect comes from the form acting on the
            ' collection it received.
            Using edit As New frmChillerEditor(value.profiles)
                sGrid.ShowDialog(edit)
            End Using
        End If
        Return value
    End Function
End Class

' Holds one building zone's name, GUID, floor area, volume, display flag and two limit values, and
' links the zone to an HVACSystem, a DHW group and a set of ZoneGroups in the owning Model. The
' Browsable and OurDisplayName attributes decide which properties appear in a property grid, and
' the attribute classes below look up their captions in tpdxGlobals.RM. Clone copies a zone into
' another Model and takes dictionaries that map old groups to new ones. Export writes the zone
' into a TPD system zone: it attaches the zone load found by GUID, then the DHW group, then flow
' rate sizing and then fresh air sizing. Export reads System.ExcludeFromExport, so System must be
' set before Export is called.
Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' A presentation class that represents a system zone.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))>
<Editor(GetType(EmptyEditor), GetType(UITypeEditor))>
Public Class Zone
        Inherits Object
        Implements IXmlSerialise
        ''' <summary>
        ''' Owning model whose Systems, ZoneGroups and Plantroom.DHWGroups collections Serialise
        ''' resolves references against, so it must not be Nothing when Serialise runs.
        ''' </summary>
        Private ProjectField As Model
        Dim NameField As String = ""
        Dim GUIDField As String = ""
        Dim SystemField As HVACSystem = Nothing
        Dim ZoneGroupsField As New ObjectModel.Collection(Of ZoneGroup)
        Dim DHWGroupField As DHWGroup = Nothing
        ''' <summary>
        ''' Holds the TPD system zone that the last Export call created or updated.
        ''' </summary>
        Dim TPDObjectField = Nothing
        Dim AreaField As Double = 0 '[m2]
        Dim VolumeField As Double = 0 '[m3]
        Dim ShowZoneField As Boolean = True
    ''' <summary>
    ''' Defaults for UpperLimit and LowerLimit; Clone copies them and Serialise writes them.
    ''' </summary>
    Dim UpperLimitField As Double = 150
    Dim LowerLimitField As Double = -50
    Public Overrides Function ToString() As String
        Return Name
    End Function
    ''' <summary>
    ''' Leaves the name, GUID, area and volume at their empty or zero defaults; only the model is
    ''' stored.
    ''' </summary>
    Public Sub New(model As Model)
            MyBase.New
            Me.ProjectField = model
        End Sub
    ''' <summary>
    ''' Does not set the GUID, so a zone made here matches no zone load in GetZoneLoad until a GUID
    ''' is assigned, as Clone does next.
    ''' </summary>
    Public Sub New(model As Model, _name As String, _volume As Double, _area As Double)
        Me.ProjectField = model
        NameField = _name
        VolumeField = _volume
        AreaField = _area
    End Sub
    <OurDisplayName("LBL_Name")>
    ReadOnly Property Name As String
        Get
            Return NameField
        End Get
    End Property
    <Browsable(False)>
    ReadOnly Property Volume As Double
        '[m3]
        Get
            Return VolumeField
        End Get
    End Property
    <OurDisplayName("LBL_Volume")>
    ReadOnly Property VolumeConv As String
        Get
            ' Formats the stored cubic metre value as display text through Converter; the raw
            ' number stays available through the hidden Volume property.
            Return Converter.GetStringByValue(VolumeField, 82, 0, -1)
        End Get
    End Property
    <Browsable(False)>
    ReadOnly Property Area As Double
        Get
            Return AreaField
        End Get
    End Property
    <OurDisplayName("LBL_FloorArea")>
    ReadOnly Property AreaConv As String
        Get
            ' Display text for the area, built through Converter in the same way as VolumeConv.
            Return Converter.GetStringByValue(AreaField, 81, 0, -1)
        End Get
    End Property

    <Browsable(False)>
    Property UpperLimit As Double
        Get
            Return UpperLimitField
        End Get
        Set
            UpperLimitField = value
        End Set
    End Property
    <Browsable(False)>
    Property LowerLimit As Double
        Get
            Return LowerLimitField
        End Get
        Set
            LowerLimitField = value
        End Set
    End Property

    <Browsable(False)>
    Property GUID As String
            Get
                Return GUIDField
            End Get
            Set
                GUIDField = value
            End Set
        End Property


        ' Set and unset user-defined show/hide flag
        ' Default value is True
        <Browsable(False)>
        Property Visible As Boolean
            Get
                Return ShowZoneField
            End Get
            Set
                ShowZoneField = value
            End Set
        End Property


        <Browsable(False)>
        Property DHWGroup As DHWGroup
            Get
                Return DHWGroupField
            End Get
            Set
                DHWGroupField = value
                ' Under LCUKBR the DHW circuit is also copied onto the system's BRUKL record,
                ' which only happens when System is already set; assigning DHWGroup before System
                ' updates only the field.
                If LCUKBR() AndAlso System IsNot Nothing Then
                    ' A Nothing group clears the circuit on the system's BRUKL record instead of
                    ' leaving the old one.
                    If value IsNot Nothing Then
                        CType(System.RegsObject, BRUKL_System).BRUKL_DHWCirc = CType(value.RegsObject, BRUKL_DHWCirc)
                    Else
                        CType(System.RegsObject, BRUKL_System).BRUKL_DHWCirc = Nothing
                    End If
                End If
        End Set
        End Property

        <Browsable(False)>
        Property System As HVACSystem
            Get
                Return SystemField
            End Get
            Set
                SystemField = value
            End Set
        End Property

        <Browsable(False)>
        ReadOnly Property ZoneGroups As ObjectModel.Collection(Of ZoneGroup)
            Get
                Return ZoneGroupsField
            End Get
        End Property
        ''' <summary>
        ''' Changes only the name and skips any other state.
        ''' </summary>
        Sub SetName(_name As String)
            NameField = _name
    End Sub
    Public Sub SetVolume(_volume As String)
        ' The String argument is converted to Double on assignment, so the text must be numeric.
        VolumeField = _volume
    End Sub
    Public Sub SetArea(_area As String)
        AreaField = _area
    End Sub
    <Browsable(False)>
    Property TPDObject As TPD.SystemZone
        Get
            Return TPDObjectField
        End Get
        Set
            TPDObjectField = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the values and GUID but not System, ZoneGroups or DHWGroup, so the copy starts
    ''' detached from the other model objects.
    ''' </summary>
    Public Function Clone(proj As Model) As Zone
        Dim clonedZone As New Zone(proj, Name, Volume, Area)
        clonedZone.GUID = GUID
        clonedZone.UpperLimit = UpperLimit
        clonedZone.LowerLimit = LowerLimit
        ' The copy has no System yet, so this call through the property skips the BRUKL update.
        clonedZone.DHWGroup = Nothing
        clonedZone.ShowZoneField = ShowZoneField

        Return clonedZone
    End Function

    ''' <summary>
    ''' grps maps source DHW groups to their clones, and groups maps source zone groups to their
    ''' clones.
    ''' </summary>
    Public Function Clone(proj As Model, grps As Dictionary(Of BaseGroup, BaseGroup), groups As Dictionary(Of ZoneGroup, ZoneGroup)) As Zone
        Dim clonedZone = Clone(proj)
        If DHWGroup IsNot Nothing Then
            ' A DHW group that is not in the map leaves the copy without one and raises no error.
            If grps.ContainsKey(DHWGroup) Then
                clonedZone.DHWGroup = DirectCast(grps(DHWGroup), DHWGroup)
            Else
                clonedZone.DHWGroup = Nothing
            End If
        End If
        clonedZone.System = Nothing

        For Each grp In ZoneGroups
            ' Every zone group of this zone must be a key in groups; a missing key throws
            ' KeyNotFoundException.
            Dim newGroup = groups(grp)
            clonedZone.ZoneGroups.Add(newGroup)
        Next

        Return clonedZone
    End Function

    Public Function Export(obj As Object, bAdd As Boolean, Optional freshAir As compBase = Nothing, Optional flowRate As compBase = Nothing) As TPD.SystemZone
        Dim temp As TPD.SystemZone
        Dim sys As TPD.System

        ' With bAdd, obj must be a TPD.System and a new system zone is added to it; otherwise obj
        ' is an existing system zone, and its system is fetched through a late-bound call.
        If bAdd Then
        sys = DirectCast(obj, TPD.System)
        temp = sys.AddSystemZone
    Else
        temp = DirectCast(obj, TPD.SystemZone)
            sys = CObj(temp).GetSystem
    End If

    Try
        ' Looks up the zone load by GUID in the plant room's energy centre; any exception from the
        ' lookup or from AddZoneLoad is replaced by one that names this zone.
        CObj(temp).AddZoneLoad(GetZoneLoad(sys.GetPlantRoom.GetEnergyCentre()))
        Catch
            Throw New Exception(FmtStr("FMT_NoZoneLoadFoundForX", Name))
        End Try

        ' System is read without a null check here, so it must be set before Export.
        If Not System.ExcludeFromExport AndAlso DHWGroup IsNot Nothing Then
            CObj(temp).SetDHWGroup(DHWGroup.TPDObject)

            If LCUKBR() Then
                Dim dhwTPD As BRUKL_DHWCirc = CType(DHWGroup.RegsObject, BRUKL_DHWCirc)
                Dim sysTPD As BRUKL_System = CType(System.RegsObject, BRUKL_System)
                ' Copies the DHW type from the system's BRUKL circuit onto the group's own circuit
                ' record.
                dhwTPD.DHWType = sysTPD.BRUKL_DHWCirc.DHWType
            End If
        End If

        TPDObject = temp

        'First do flow rate because fresh air can be a multiple of flow rate.
        If LCUKBR() OrElse IsNothing(flowRate) Then
            temp.FlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableUnsized
            temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableUnsized
        ElseIf CType(flowRate, compFan).FanType = FanType.Sized Then
            temp.FlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
            temp.FlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFixedLoadDerived
            Dim ec As TPD.EnergyCentre = sys.GetPlantRoom.GetEnergyCentre
            ' An entry of Nothing is added before the energy centre's design conditions, which are
            ' read with 1-based indexes from 1 to the count.
            temp.FlowRate.AddDesignCondition(Nothing)
            For n As Integer = 1 To ec.GetDesignConditionCount
                temp.FlowRate.AddDesignCondition(ec.GetDesignCondition(n))
            Next
        ElseIf CType(flowRate, compFan).FanType = FanType.AirChangesPerHour Then
            temp.FlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
            temp.FlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowVolumetricRate
            temp.FlowRate.SizeValue1 = CType(flowRate, compFan).FlowRateACH
        ElseIf CType(flowRate, compFan).FanType = FanType.LitrePerSecPerMetreSq Then
            temp.FlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
            temp.FlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowPerArea
            temp.FlowRate.SizeValue1 = CType(flowRate, compFan).FlowRatePerMetreSq
        Else
            ' A fixed flow that belongs to a system is split evenly across the system's members;
            ' for example, 600 with 3 members gives each zone 200.
            temp.FlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableFixed
            If TypeOf (CType(flowRate, compFan).ParentObject) Is HVACSystem Then
                Dim y As HVACSystem = CType(CType(flowRate, compFan).ParentObject, HVACSystem)
                temp.FlowRate.Value = CType(flowRate, compFan).FlowRate / y.Members.Count
            Else
                temp.FlowRate.Value = CType(flowRate, compFan).FlowRate
            End If
        End If

        ' Only Fan and Optimiser components set fresh air here; with any other component type,
        ' FreshAir keeps whatever the flow rate branch left.
        If LCUKBR() OrElse IsNothing(freshAir) Then
            temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableUnsized
            temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableUnsized
        ElseIf freshAir.ComponentType = ComponentType.Fan Then
            Dim fan = CType(freshAir, compFan)
            If fan.FanType = FanType.Sized Then
                temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                ' A sized fan gives fresh air as a fraction of the parent flow, which is why the
                ' flow rate has to be set first.
                temp.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFractionOfParentFlow
            ElseIf fan.FanType = FanType.AirChangesPerHour Then
                temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                temp.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowVolumetricRate
                temp.FreshAir.SizeValue1 = fan.FlowRateACH
            ElseIf fan.FanType = FanType.LitrePerSecPerMetreSq Then
                temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                temp.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowPerArea
                temp.FreshAir.SizeValue1 = fan.FlowRatePerMetreSq
            Else
                temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableFixed
                If TypeOf (fan.ParentObject) Is HVACSystem Then
                    Dim y As HVACSystem = CType(fan.ParentObject, HVACSystem)
                    ' Splits a system-level fixed fresh air rate evenly across the system's
                    ' members, in the same way as the fixed flow rate.
                    temp.FreshAir.Value = fan.FlowRate / y.Members.Count
                Else
                    temp.FreshAir.Value = fan.FlowRate
                End If
            End If

        ElseIf freshAir.ComponentType = ComponentType.Optimiser Then
            ' For an optimiser, the minimum fresh air values are used as the fresh air size.
            Dim opt = CType(freshAir, compOptimiser)
            If opt.FlowType = FanType.Sized Then
                temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                temp.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFractionOfParentFlow
            ElseIf opt.FlowType = FanType.AirChangesPerHour Then
                temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                temp.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowVolumetricRate
                temp.FreshAir.SizeValue1 = opt.MinFreshAirACH
            ElseIf opt.FlowType = FanType.LitrePerSecPerMetreSq Then
                temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                temp.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowPerArea
                temp.FreshAir.SizeValue1 = opt.MinFreshAirPerMetreSq
            Else
                temp.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableFixed
                If TypeOf (opt.ParentObject) Is HVACSystem Then
                    Dim y As HVACSystem = CType(opt.ParentObject, HVACSystem)
                    ' Splits the optimiser's minimum fresh air across the system's members; for
                    ' example, 90 with 3 members gives 30 each.
                    temp.FreshAir.Value = opt.MinFreshAir / y.Members.Count
                Else
                    temp.FreshAir.Value = opt.MinFreshAir
                End If
            End If

        End If

        Return temp
    End Function

    Public Function GetZoneLoad(ec As TPD.EnergyCentre) As TPD.ZoneLoad
        Dim result As TPD.ZoneLoad = Nothing
        ' Scans the TSD data sets with 1-based indexes and keeps the first zone load whose GUID
        ' matches; it returns Nothing when none match or when there are no data sets.
        For n As Integer = 1 To ec.GetTSDDataCount
            Dim ld As TPD.ZoneLoad = ec.GetTSDData(n).GetZoneLoadForGuid(GUID)
            If ld IsNot Nothing Then
                result = ld
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    '''     Calculates the supply air flow rate that gives this zone the given air changes per hour.
    ''' </summary>
    ''' <returns>
    ''' Flow rate in litres per second.
    ''' </returns>
    Public Function CalcFlowRate(ach As Double) As Double
        ' Volume in cubic metres times air changes per hour gives cubic metres per hour; times
        ' 1000 gives litres, and dividing by 3600 gives per second. For example, 90 m3 at 2 ach
        ' gives 50 L/s.
        Return Volume * ach * 1000 / 3600
    End Function
    Public Sub SetSystem(y As HVACSystem)
        ' Sets the field directly and skips any property setter logic; Serialise passes it as a
        ' callback.
        SystemField = y
    End Sub
    Public Sub SetDHWGroup(y As DHWGroup)
        ' Unlike the DHWGroup property setter, this does not update the system's BRUKL circuit.
        DHWGroupField = y
    End Sub
    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("GUID", GUIDField)
        ' System and DHW group references are resolved against the model's collections and
        ' assigned through the setter callbacks, so loading never runs the DHWGroup property's
        ' BRUKL update.
        node.SerialiseIndex("System", ProjectField.Systems, SystemField, AddressOf SetSystem)
        ' ZoneGroups is passed as the collection itself, with no setter callback.
        node.SerialiseIndex("ZoneGroup", ProjectField.ZoneGroups, ZoneGroupsField)
        node.SerialiseIndex("DHWGroup", ProjectField.Plantroom.DHWGroups, DHWGroupField, AddressOf SetDHWGroup)
        node.Serialise("Area", AreaField)
        node.Serialise("Volume", VolumeField)
        node.Serialise("ShowZone", ShowZoneField)
        node.Serialise("UpperLimit", UpperLimitField)
        node.Serialise("LowerLimit", LowerLimitField)
    End Sub
End Class
<AttributeUsage(AttributeTargets.All)>Public Class OurDisplayNameAttribute
    Inherits DisplayNameAttribute
    Sub New(str As String)
        MyBase.New(str)
    End Sub


    ''' <summary>
    ''' DisplayNameValue holds the resource key given to the constructor; under LCUKBR, six keys are
    ''' swapped for different keys before the lookup.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get

            If LCUKBR() Then
                Select Case DisplayNameValue
                    Case "LBL_Boiler"
                        Return tpdxGlobals.RM.GetString("LBL_HeatingSource")
                    Case "LBL_BoilerProfile"
                        Return tpdxGlobals.RM.GetString("LBL_HSProfile")
                    Case "LBL_DHWGroup"
                        Return tpdxGlobals.RM.GetString("LBL_HWSGroup")    'User text in BRUKL is HWS Group at zone level
                    Case "LBL_BackupChiller"
                        Return tpdxGlobals.RM.GetString("LBL_BackupCS")
                    Case "LBL_ChillerProfile"
                        Return tpdxGlobals.RM.GetString("LBL_CSProfile")
                    Case "LBL_Chiller"
                        Return tpdxGlobals.RM.GetString("LBL_CoolingSource")
                End Select
            End If

            ' Every other key, or any key outside LCUKBR, is looked up as it is.
            Return tpdxGlobals.RM.GetString(Me.DisplayNameValue)
        End Get
    End Property
End Class
''' <summary>
''' Ignores the string given to its constructor.
''' </summary>
<AttributeUsage(AttributeTargets.All)>Public Class OptimiserDescriptionAttribute
    Inherits DescriptionAttribute
    Sub New(str As String)
        MyBase.New(str)
    End Sub


    Public Overrides ReadOnly Property Description() As String
        Get
            ' Always returns three fixed resource texts: the first, then a blank line, then the
            ' second and third on separate lines.
            Return tpdxGlobals.RM.GetString("STR_DefinesHowTheMixingBoxWillOperate") & vbCrLf & vbCrLf &
                        tpdxGlobals.RM.GetString("STR_FreshAirOnlyTheFreshAirRateEtc") & vbCrLf &
                        tpdxGlobals.RM.GetString("STR_OptimiserFreshAirAndRecirculatedEtc")
        End Get
    End Property
End Class
<AttributeUsage(AttributeTargets.All)>Public Class OurDescriptionAttribute
    Inherits DescriptionAttribute
    Sub New(str As String)
        MyBase.New(str)
    End Sub


    Public Overrides ReadOnly Property Description() As String
        Get
            ' Treats the constructor string as a resource key and returns the text looked up for
            ' it.
            Return tpdxGlobals.RM.GetString(Me.DescriptionValue)
        End Get
    End Property
End Class
<AttributeUsage(AttributeTargets.All)>Public Class OurCategoryAttribute
    Inherits CategoryAttribute
    Sub New(str As String)
        MyBase.New(str)
    End Sub
    Protected Overrides Function GetLocalizedString(value As String) As String
        'Tell the super class to look in my resource file and not the system one.
        Return tpdxGlobals.RM.GetString(value)
    End Function
End Class
''' <summary>
''' Named group of zones with a GUID, an IsSystem flag and an optional HVACSystem link; a Zone holds
''' references to these in its ZoneGroups list.
''' </summary>
Public Class ZoneGroup
    Inherits Object
    Implements IXmlSerialise
    Private ProjectField As Model
    Dim NameField As String = ""
    Dim IsSystemField As Boolean = False
    Dim GUIDField As String = ""
    Dim sysField As HVACSystem = Nothing
    Public Sub New(proj As Model)
        MyBase.New()
        ProjectField = proj
        ' A group made with only the model gets the localised default name, an empty GUID and
        ' IsSystem False.
        NameField = RM.GetString("LBL_NewZoneGroup")
    End Sub
    Public Sub New(proj As Model, nm As String, isSys As Boolean, _guid As String)
        MyBase.New()
        ProjectField = proj
        NameField = nm
        IsSystemField = isSys
        GUIDField = _guid
    End Sub

    Property Name As String
        Get
            Return NameField
        End Get
        Set
            NameField = value
        End Set
    End Property
    Property GUID As String
        Get
            Return GUIDField
        End Get
        Set
            GUIDField = value
        End Set
    End Property
    Property System As HVACSystem
        Get
            Return sysField
        End Get
        Set
            sysField = value
        End Set
    End Property

    ReadOnly Property IsSystem As Boolean
        Get
            Return IsSystemField
        End Get
    End Property
    Function Clone(proj As Model) As ZoneGroup
        ' Only the name is copied; the clone gets a fresh default state for IsSystem, GUID and the
        ' system link.
        Dim grp As New ZoneGroup(proj)
        grp.Name = Name
        Return grp
    End Function
    Sub SetSys(y As HVACSystem)
        ' Callback used by Serialise to assign the resolved system reference.
        sysField = y
    End Sub

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("IsSystem", IsSystemField)
        node.Serialise("GUID", GUIDField)
        ' The system reference is resolved against the owning model's Systems collection and
        ' assigned through SetSys.
        node.SerialiseIndex("sys", ProjectField.Systems, sysField, AddressOf SetSys)
    End Sub
End Class

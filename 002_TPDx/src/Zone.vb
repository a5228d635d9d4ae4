' Represents a building zone in an HVAC model. It holds a name, GUID, volume and floor area, and
' links to at most one HVACSystem, any number of ZoneGroups and an optional DHWGroup, showing
' selected values in a property grid through the localising attributes defined below it. Export
' turns the zone into a TPD SystemZone: it attaches the zone load found by GUID in the energy
' centre's TSD data, then configures flow rate and fresh air from the fan or optimiser passed in.
' Clone copies the scalar data, and its dictionary overload re-points group links at groups that
' have already been cloned. Serialise reads and writes the fields through XmlWrapper, resolving
' links against the owning Model's collections.
Imports System.Collections.ObjectModel
Imports System.Drawing.Design
Imports System.ComponentModel
Imports TPD

''' <summary>
''' ExpandableObjectConverter lets a property grid expand a zone into its browsable properties, and
''' EmptyEditor is registered as its UITypeEditor.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))> <Editor(GetType(EmptyEditor), GetType(UITypeEditor))>
Public Class Zone
    Implements IXmlSerialise

    ''' <summary>
    ''' Owning model; Serialise resolves the System, zone group and DHW group links against its
    ''' collections, so it must be set before Serialise runs.
    ''' </summary>
    Private ProjectField As Model
    Private NameField As String = ""
    Private GUIDField As String = ""
    Private SystemField As HVACSystem = Nothing
    ''' <summary>
    ''' The collection object is never replaced, only filled; the dictionary overload of Clone adds
    ''' the cloned groups into it in place.
    ''' </summary>
    Private ZoneGroupsField As New Collection(Of ZoneGroup)
    Private DHWGroupField As DHWGroup = Nothing
    ''' <summary>
    ''' Declared as Object but read and written through TPDObject as a SystemZone; Export stores the
    ''' system zone it produces here.
    ''' </summary>
    Private TPDObjectField As Object = Nothing
    Private AreaField As Double = 0
    Private VolumeField As Double = 0
    Private ShowZoneField As Boolean = True
    ''' <summary>
    ''' The defaults of 150 and -50 are kept by Clone and round-tripped by Serialise; nothing else
    ''' in this class reads them.
    ''' </summary>
    Private UpperLimitField As Double = 150
    Private LowerLimitField As Double = -50

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Public Sub New(model As Model)
        ProjectField = model
    End Sub

    Public Sub New(model As Model, _name As String, _volume As Double, _area As Double)
        ProjectField = model
        NameField = _name
        VolumeField = _volume
        AreaField = _area
    End Sub

    <OurDisplayName("LBL_Name")> Public ReadOnly Property Name As String
        Get
            Return NameField
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property Volume As Double
        Get
            Return VolumeField
        End Get

    End Property

    ''' <summary>
    ''' Unit-converted display text for the property grid, while the raw cubic-metre value stays
    ''' hidden behind Volume.
    ''' </summary>
    <OurDisplayName("LBL_Volume")> Public ReadOnly Property VolumeConv As String
        Get
            Return Converter.GetStringByValue(VolumeField, TasConv.MeasurementType.tasVOLUME, 0, -1)
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property Area As Double
        Get
            Return AreaField

        End Get

    End Property
    <OurDisplayName("LBL_FloorArea")> Public ReadOnly Property AreaConv As String
        Get
            Return Converter.GetStringByValue(AreaField, TasConv.MeasurementType.tasAREA, 0, -1)
        End Get
    End Property

    <Browsable(False)> Property UpperLimit As Double
        Get
            Return UpperLimitField
        End Get
        Set(ByVal value As Double)
            UpperLimitField = value
        End Set
    End Property

    <Browsable(False)> Property LowerLimit As Double
        Get
            Return LowerLimitField
        End Get
        Set(ByVal value As Double)
            LowerLimitField = value
        End Set
    End Property

    <Browsable(False)> Public Property GUID As String
        Get
            Return GUIDField
        End Get
        Set(ByVal value As String)
            GUIDField = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by the same field that Serialise stores as ShowZone.
    ''' </summary>
    <Browsable(False)> Public Property Visible As Boolean Implements IXmlSerialise.Visible
        Get
            Return ShowZoneField
        End Get
        Set(ByVal value As Boolean)
            ShowZoneField = value
        End Set
    End Property

    ''' <summary>
    ''' Circulation can not been any where other then the system level in BRUKL
    ''' </summary>
    <Browsable(False)>
    Public Property DHWGroup As DHWGroup
        Get
            Return DHWGroupField
        End Get
        Set(ByVal value As DHWGroup)
            DHWGroupField = value
            ' The field is stored first. Only when tpdxMisc.LCUKBR holds and a System is attached
            ' is the choice mirrored onto that system's BRUKL_System: BRUKL_DHWCirc becomes the
            ' group's RegsObject, or is cleared for Nothing. Assigning while System is Nothing
            ' changes only the field.
            If tpdxMisc.LCUKBR AndAlso (Not Me.System Is Nothing) Then
                If Not value Is Nothing Then
                    Dim bsys As BRUKL_System = Me.System.RegsObject
                    bsys.BRUKL_DHWCirc = value.RegsObject
                Else
                    Dim bsys As BRUKL_System = Me.System.RegsObject
                    bsys.BRUKL_DHWCirc = Nothing
                End If
            End If

        End Set
    End Property

    <Browsable(False)> Property System As HVACSystem
        Get
            Return SystemField
        End Get
        Set(ByVal value As HVACSystem)
            SystemField = value
        End Set
    End Property

    <Browsable(False)> Public ReadOnly Property ZoneGroups As Collection(Of ZoneGroup)
        Get
            Return ZoneGroupsField
        End Get
    End Property

    Public Sub SetName(_name As String)
        NameField = _name
    End Sub

    ''' <summary>
    ''' CDbl converts using the current culture and throws InvalidCastException for text that is not
    ''' a number, leaving the old volume in place.
    ''' </summary>
    Public Sub SetVolume(_volume As String) ' Volume In m3
        VolumeField = CDbl(_volume)
    End Sub

    Public Sub SetArea(_area As String) ' Area In m2
        AreaField = CDbl(_area)
    End Sub

    <Browsable(False)> Public Property TPDObject As SystemZone
        Get
            Return TPDObjectField
        End Get
        Set(ByVal value As SystemZone)
            TPDObjectField = value
        End Set
    End Property

    ''' <summary>
    ''' Copies name, volume, area, GUID, limits and visibility into a zone owned by the given model;
    ''' the copy has no System, no zone groups and no TPDObject.
    ''' </summary>
    Public Function Clone(proj As Model) As Zone
        Dim y As New Zone(proj, Name, Volume, Area)
        y.GUID = GUID
        y.UpperLimit = UpperLimit
        y.LowerLimit = LowerLimit
        ' This goes through the DHWGroup setter, but the new zone has no System yet, so no
        ' BRUKL_System is touched.
        y.DHWGroup = Nothing
        y.ShowZoneField = ShowZoneField
        Return y

    End Function
    ''' <summary>
    ''' grps maps original groups to their clones, and groups does the same for zone groups. Every
    ''' zone group of this zone must be a key in groups, or the indexer throws KeyNotFoundException.
    ''' A DHW group missing from grps just leaves the clone without one.
    ''' </summary>
    Public Function Clone(proj As Model, grps As Dictionary(Of BaseGroup, BaseGroup), groups As Dictionary(Of ZoneGroup, ZoneGroup)) As Zone
        Dim z As Zone = Clone(proj)
        If Me.DHWGroup IsNot Nothing Then
            If grps.ContainsKey(Me.DHWGroup) Then
                z.DHWGroup = grps(Me.DHWGroup)
            Else
                z.DHWGroup = Nothing
            End If
        End If
        ' The clone stays detached from any system, so the caller has to attach it.
        z.System = Nothing
        For Each g As ZoneGroup In Me.ZoneGroups
            z.ZoneGroups.Add(groups(g))
        Next

        Return z
    End Function

    ''' <summary>
    ''' When bAdd is True, obj must be a TPD.System and a new SystemZone is added to it. Otherwise
    ''' obj is an existing SystemZone and its system is looked up from it. A flowRate, when given,
    ''' must be a compFan.
    ''' </summary>
    Public Function Export(obj As Object, bAdd As Boolean, Optional freshAir As compBase = Nothing, Optional flowRate As compBase = Nothing) As SystemZone

        Dim szn As SystemZone
        Dim sys As TPD.System

        If bAdd Then
            sys = obj
            szn = sys.AddSystemZone
        Else
            szn = obj
            sys = szn.GetSystem
        End If

        ' Any failure while reaching the energy centre, finding the zone load or attaching it is
        ' replaced by a single exception whose message names this zone.
        Try
            szn.AddZoneLoad(GetZoneLoad(sys.GetPlantRoom.GetEnergyCentre))
        Catch
            Throw New Exception(FmtStr("FMT_NoZoneLoadFoundForX", Name))
        End Try

        ' System must be set at this point. When its ExcludeFromExport is set, the DHW group link
        ' is not exported; otherwise whatever the DHW group's TPDObject holds at this moment is
        ' passed on.
        If Not Me.System.ExcludeFromExport Then
            If Not DHWGroup Is Nothing Then
                szn.SetDHWGroup(DHWGroup.TPDObject)
            End If
        End If

        TPDObject = szn

        ' Under LCUKBR(), or when no flow component is given, both sized variables are left not
        ' set; fresh air is decided again in the block further down.
        If LCUKBR() OrElse flowRate Is Nothing Then
            szn.FlowRate.Type = tpdSizedVariable.tpdVariableNotSet
            szn.FreshAir.Type = tpdSizedVariable.tpdVariableNotSet
        Else

            Dim fl As compFan = flowRate
            ' The fan type picks the sizing. Sized uses summer-best sizing against every design
            ' condition of the energy centre. AirChangesPerHour and LitrePerSecPerMetreSq pass the
            ' fan's rate as SizeValue1. Any other type becomes a fixed value.
            If fl.FanType = FanType.Sized Then
                szn.FlowRate.Type = TPD.tpdSizedVariable.tpdVariableCalc

                szn.FlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowSummerBest
                Dim ec As EnergyCentre = sys.GetPlantRoom.GetEnergyCentre
                szn.FlowRate.AddDesignCondition(Nothing)
                ' Design conditions are indexed from 1; with a count of zero, only the Nothing
                ' entry added just above is present.
                For cnt = 1 To ec.GetDesignConditionCount
                    szn.FlowRate.AddDesignCondition(ec.GetDesignCondition(cnt))
                Next
            ElseIf fl.FanType = FanType.AirChangesPerHour Then
                szn.FlowRate.Type = TPD.tpdSizedVariable.tpdVariableCalc
                szn.FlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlow
                szn.FlowRate.SizeValue1 = fl.FlowRateACH
            ElseIf fl.FanType = FanType.LitrePerSecPerMetreSq Then
                szn.FlowRate.Type = TPD.tpdSizedVariable.tpdVariableCalc
                szn.FlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowSummerBestAreaAverage
                szn.FlowRate.SizeValue1 = fl.FlowRatePerMetreSq
            Else
                szn.FlowRate.Type = TPD.tpdSizedVariable.tpdVariableValue
                ' A fan owned by an HVACSystem carries the flow for the whole system, so it is
                ' split evenly over the system's members: 600 over 3 members gives each zone 200.
                ' A fan with any other parent gives its full flow to this zone.
                If TypeOf fl.ParentObject Is HVACSystem Then
                    Dim s As HVACSystem = fl.ParentObject
                    szn.FlowRate.Value = fl.FlowRate / s.Members.Count
                Else

                    szn.FlowRate.Value = fl.FlowRate
                End If
            End If
        End If

        ' Fresh air follows the same pattern as flow rate. The differences are that Sized uses
        ' unit-fresh summer sizing with no design conditions, and a compOptimiser supplies its
        ' minimum fresh-air values in place of fan rates.
        If LCUKBR() OrElse freshAir Is Nothing Then
            szn.FreshAir.Type = TPD.tpdSizedVariable.tpdVariableNotSet
            szn.FreshAir.Type = TPD.tpdSizedVariable.tpdVariableNotSet
        Else
            ' A component that is neither a fan nor an optimiser leaves FreshAir as it already was
            ' on the system zone.
            If freshAir.ComponentType = ComponentType.Fan Then
                Dim fl As compFan = freshAir
                If fl.FanType = FanType.Sized Then
                    szn.FreshAir.Type = TPD.tpdSizedVariable.tpdVariableCalc
                    szn.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowSummerUnitFresh
                ElseIf fl.FanType = FanType.AirChangesPerHour Then
                    szn.FreshAir.Type = TPD.tpdSizedVariable.tpdVariableCalc
                    szn.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlow
                    szn.FreshAir.SizeValue1 = fl.FlowRateACH
                ElseIf fl.FanType = FanType.LitrePerSecPerMetreSq Then
                    szn.FreshAir.Type = TPD.tpdSizedVariable.tpdVariableCalc
                    szn.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowSummerBestAreaAverage
                    szn.FreshAir.SizeValue1 = fl.FlowRatePerMetreSq
                Else
                    szn.FreshAir.Type = TPD.tpdSizedVariable.tpdVariableValue
                    If TypeOf fl.ParentObject Is HVACSystem Then
                        Dim s As HVACSystem = fl.ParentObject
                        szn.FreshAir.Value = fl.FlowRate / s.Members.Count
                    Else

                        szn.FreshAir.Value = fl.FlowRate
                    End If
                End If
            ElseIf freshAir.ComponentType = ComponentType.Optimiser Then
                Dim o As compOptimiser = freshAir
                If o.FlowType = FanType.Sized Then
                    szn.FreshAir.Type = TPD.tpdSizedVariable.tpdVariableCalc
                    szn.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowSummerUnitFresh
                ElseIf o.FlowType = FanType.AirChangesPerHour Then
                    szn.FreshAir.Type = TPD.tpdSizedVariable.tpdVariableCalc
                    szn.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlow
                    szn.FreshAir.SizeValue1 = o.MinFreshAirACH
                ElseIf o.FlowType = FanType.LitrePerSecPerMetreSq Then
                    szn.FreshAir.Type = TPD.tpdSizedVariable.tpdVariableCalc
                    szn.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowSummerBestAreaAverage
                    szn.FreshAir.SizeValue1 = o.MinFreshAirPerMetreSq
                Else
                    szn.FreshAir.Type = TPD.tpdSizedVariable.tpdVariableValue
                    ' As with fans, an optimiser on an HVACSystem shares MinFreshAir evenly over
                    ' the system's members.
                    If TypeOf o.ParentObject Is HVACSystem Then
                        Dim s As HVACSystem = o.ParentObject
                        szn.FreshAir.Value = o.MinFreshAir / s.Members.Count
                    Else

                        szn.FreshAir.Value = o.MinFreshAir
                    End If
                End If
            End If
        End If
        Return szn
    End Function

    ''' <summary>
    ''' Walks the energy centre's TSD data sets in order from index 1 and returns the first zone
    ''' load matching this zone's GUID. It returns Nothing when none matches or when there is no TSD
    ''' data.
    ''' </summary>
    Public Function GetZoneLoad(ec As EnergyCentre) As ZoneLoad
        Dim zoneloadfound As ZoneLoad = Nothing
        For count As Integer = 1 To ec.GetTSDDataCount

            Dim load As ZoneLoad = ec.GetTSDData(count).GetZoneLoadForGuid(GUID)
            If Not load Is Nothing Then
                zoneloadfound = load
                Exit For
            End If
        Next
        Return zoneloadfound
    End Function

    ''' <summary>
    ''' Calc Zone Flow rate based on Air Change Per Hour. 
    ''' Flow Rate = Zone Volume * ACH * 1000 (To convert Cub meter to Litre) / 3600 (To convert per hour to Per scond)
    ''' </summary>
    ''' <param name="ach"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcFlowRate(ach As Double) As Double
        ' Example: a 360 m3 zone at 2 air changes per hour gives 360 × 2 × 1000 / 3600 = 200 L/s.
        Dim FlowRate As Double = Volume * ach * 1000 / 3600
        Return FlowRate
    End Function

    ''' <summary>
    ''' Assigns the field directly and is passed to Serialise as the setter for the System link.
    ''' </summary>
    Public Sub SetSystem(y As HVACSystem)
        SystemField = y
    End Sub

    ''' <summary>
    ''' Unlike the DHWGroup property, this only sets the field, so it never updates the BRUKL_System
    ''' circulation; Serialise uses it as the setter for the DHW group link.
    ''' </summary>
    Public Sub SetDHWGroup(y As DHWGroup)
        DHWGroupField = y
    End Sub

    ''' <summary>
    ''' Links are handled by SerialiseIndex against the model's Systems, ZoneGroups and
    ''' Plantroom.DHWGroups collections. SetSystem and SetDHWGroup are the setters there, so
    ''' restoring a link runs no BRUKL side effect, and zone groups are handled through the
    ''' collection itself.
    ''' </summary>
    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("GUID", GUIDField)
        node.SerialiseIndex(Of HVACSystem)("System", ProjectField.Systems, SystemField, AddressOf SetSystem)
        node.SerialiseIndex(Of ZoneGroup)("ZoneGroup", ProjectField.ZoneGroups, ZoneGroupsField)
        node.SerialiseIndex(Of DHWGroup)("DHWGroup", ProjectField.Plantroom.DHWGroups, DHWGroupField, AddressOf SetDHWGroup)
        node.Serialise("Area", AreaField)
        node.Serialise("Volume", VolumeField)
        node.Serialise("ShowZone", ShowZoneField)
        node.Serialise("UpperLimit", UpperLimitField)
        node.Serialise("LowerLimit", LowerLimitField)
    End Sub

End Class

''' <summary>
''' Holds a resource key rather than display text; DisplayName looks the key up in RM each time it
''' is read.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class OurDisplayNameAttribute
    Inherits DisplayNameAttribute

    Public Sub New(str As String)

        MyBase.New(str)

    End Sub

    Public Overrides ReadOnly Property DisplayName As String
        Get
            ' Under LCUKBR(), six keys are redirected to alternative resource keys; for example,
            ' LBL_Boiler reads LBL_HeatingSource. Any other key, and every key when LCUKBR() is
            ' false, is looked up as given.
            If LCUKBR() Then
                Select Case DisplayNameValue
                    Case "LBL_Boiler"
                        Return RM.GetString("LBL_HeatingSource")

                    Case "LBL_BoilerProfile"
                        Return RM.GetString("LBL_HSProfile")

                    Case "LBL_DHWGroup"
                        Return RM.GetString("LBL_HWSGroup")

                    Case "LBL_BackupChiller"
                        Return RM.GetString("LBL_BackupCS")

                    Case "LBL_ChillerProfile"
                        Return RM.GetString("LBL_CSProfile")

                    Case "LBL_Chiller"
                        Return RM.GetString("LBL_CoolingSource")
                End Select
            End If
            Return RM.GetString(DisplayNameValue)

        End Get
    End Property
End Class
''' <summary>
''' Ignores the string passed to its constructor. Description always joins three resource strings,
''' with a blank line after the first and a line break before the third.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class OptimiserDescriptionAttribute
    Inherits DescriptionAttribute

    Public Sub New(str As String)

        MyBase.New(str)

    End Sub

    Public Overrides ReadOnly Property Description As String
        Get
            Return RM.GetString("STR_DefinesHowTheMixingBoxWillOperate") _
                & vbCrLf _
                & vbCrLf _
                & RM.GetString("STR_FreshAirOnlyTheFreshAirRateEtc") _
                & vbCrLf _
                & RM.GetString("STR_OptimiserFreshAirAndRecirculatedEtc")

        End Get
    End Property
End Class

''' <summary>
''' Treats its constructor argument as a resource key and looks it up in RM whenever Description is
''' read.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class OurDescriptionAttribute
    Inherits DescriptionAttribute

    Public Sub New(str As String)

        MyBase.New(str)

    End Sub

    Public Overrides ReadOnly Property Description As String
        Get
            Return RM.GetString(DescriptionValue)

        End Get
    End Property
End Class
''' <summary>
''' CategoryAttribute calls GetLocalizedString when the category is read, so the constructor
''' argument acts as a resource key translated through RM.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class OurCategoryAttribute
    Inherits CategoryAttribute

    Public Sub New(str As String)

        MyBase.New(str)

    End Sub

    Protected Overrides Function GetLocalizedString(value As String) As String
        Return RM.GetString(value)

    End Function

End Class

' Models a water-source chiller in a plant-room circuit. It holds left and right sides, each with
' a capacity, design ΔT and pressure drop, plus a setpoint, a duty that is either sized or fixed,
' a motor efficiency and a profile of COPPoint (X, Y) pairs. The string properties convert user
' text through Converter and RM labels into raw fields, which Clone, Export and Serialise use
' directly. Export writes everything to a TPD water-source chiller, turning the profile into a
' modifier table keyed on load, and stores the resulting GUID and object. The design-condition and
' fuel-source links are remapped by Clone through dictionaries and saved by Serialise against the
' plant room's lists.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class compWSChiller
    Inherits plantCompBase

    Private SupplyTempResetField As Boolean = False
    Private SetpointField As Double = 10
    ''' <summary>
    ''' If this value is -1 then it is sized
    ''' </summary>
    Private DutyField As Double = -1
    ''' <summary>
    ''' Capacities are carried through Clone and Serialise but are not written by Export.
    ''' </summary>
    Private CapacityLeftField As Double = 0
    Private CapacityRightField As Double = 0
    ''' <summary>
    ''' Left and right map to TPD's DesignDeltaT1/2 and DesignPressureDrop1/2 in Export.
    ''' </summary>
    Private DesignDeltaTLeftField As Double = 6
    Private DesignDeltaTRightField As Double = 6
    Private FuelSourceField As IFuelSource
    Private PressureDropLeftField As Double = 25
    Private PressureDropRightField As Double = 25
    ''' <summary>
    ''' This list is owned by the chiller; EfficiencyProfile hands out this same instance, so
    ''' callers edit it in place.
    ''' </summary>
    Private ProfileField As New List(Of COPPoint)
    Private DesignConditionField As DesignCondition = Nothing
    Private MotorEfficiencyField As Double = 85

    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        Name = RM.GetString("LBL_WaterSourceChiller")

        ' Seeds a flat profile of 2 from X = 0 to X = 100, so a new chiller exports an
        ' Efficiency.Value of 2.
        EfficiencyProfile.Add(New COPPoint(0, 2))
        EfficiencyProfile.Add(New COPPoint(100, 2))

        Init()
    End Sub

    Protected Overrides Sub Init()

    End Sub

    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.WSChiller
        End Get
    End Property

#Region "Properties"

    <Browsable(False)>
    Public Property DesignCondition() As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(ByVal Value As DesignCondition)
            DesignConditionField = Value
        End Set
    End Property

    <OurDisplayName("LBL_ChillerProfile")>
    <Editor(GetType(ChillerEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public ReadOnly Property Profiles() As WSChillerProfilesObject
        Get
            ' A new wrapper is built on each read, but it holds this chiller's own list rather
            ' than a copy, so changes to the wrapper's profiles list change EfficiencyProfile.
            Return New WSChillerProfilesObject(ParentCircuit.PlantRoom.Project, EfficiencyProfile)
        End Get
    End Property
    <Browsable(False)>
    Public Property FuelSource() As IFuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal Value As IFuelSource)
            FuelSourceField = Value
        End Set
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_DesignDeltaTLeftDegC")>
    Public Property DesignDeltaTLeft() As Double
        Get
            Return DesignDeltaTLeftField
        End Get
        Set(ByVal Value As Double)
            DesignDeltaTLeftField = Value
        End Set
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_DesignDeltaTRightDegC")>
    Public Property DesignDeltaTRight() As Double
        Get
            Return DesignDeltaTRightField
        End Get
        Set(ByVal Value As Double)
            DesignDeltaTRightField = Value
        End Set
    End Property
    <Browsable(False)>
    Public Property CapacityLeft() As Double
        Get
            Return CapacityLeftField
        End Get
        Set(ByVal Value As Double)
            CapacityLeftField = Value
        End Set
    End Property
    <Browsable(False)>
    Public Property CapacityRight() As Double
        Get
            Return CapacityRightField
        End Get
        Set(ByVal Value As Double)
            CapacityRightField = Value
        End Set
    End Property
    <Browsable(False)>
    <[ReadOnly](True)>
    <OurDisplayName("LBL_DesignPressureDropLeftKPA")>
    Public Property DesignPressureDropLeft() As Double
        Get
            Return PressureDropLeftField
        End Get
        Set(ByVal Value As Double)
            PressureDropLeftField = Value
        End Set
    End Property
    <Browsable(False)>
    <[ReadOnly](True)>
    <OurDisplayName("LBL_DesignPressureDropRightKPA")>
    Public Property DesignPressureDropRight() As Double
        Get
            Return PressureDropRightField
        End Get
        Set(ByVal Value As Double)
            PressureDropRightField = Value
        End Set
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_SupplyTempReset")>
    Public Property SupplyTempReset() As Boolean
        Get
            Return SupplyTempResetField
        End Get
        Set(ByVal Value As Boolean)
            SupplyTempResetField = Value
        End Set
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_SetpointDegC")>
    <System.ComponentModel.DefaultValue(GetType(Double), "12.0")>
    Public Property Setpoint() As Double
        Get
            Return SetpointField
        End Get
        Set(ByVal Value As Double)
            SetpointField = Value
        End Set
    End Property
    ''' <summary>
    ''' If this value is -1 then it is sized
    ''' </summary>
    <OurDisplayName("LBL_Duty")>
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Duty() As String
        Get
            Dim str As String = ""

            ' -1 is the sized marker; any other value, including 0, is a fixed duty shown through
            ' the converter.
            If DutyField = -1 Then
                str = RM.GetString("LBL_Sized")
            Else
                str = Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If

            Return str
        End Get

        Set(ByVal Value As String)
            ' Only the Systems and NPOStudio clients accept a value, UKBRStudio always forces
            ' sized, and any other client leaves the duty unchanged. For example, choosing the
            ' Value label stores 5000.0, which the getter then shows as a number instead of Sized.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    If Value = RM.GetString("LBL_Sized") Then
                        DutyField = -1
                    ElseIf Value = RM.GetString("LBL_Value") Then
                        DutyField = 5000.0
                    Else
                        DutyField = Converter.GetValueByString(Value, 51, -1, 0)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    DutyField = -1
            End Select
        End Set
    End Property


    <Browsable(False)>
    Public ReadOnly Property EfficiencyProfile() As List(Of COPPoint)
        Get
            Return ProfileField
        End Get
    End Property


    <Browsable(False)>
    Public Property MotorEfficiency As Double
        Get
            Return MotorEfficiencyField
        End Get
        Set(value As Double)
            MotorEfficiencyField = value
        End Set
    End Property


    ''' <summary>
    ''' Text form of MotorEfficiency, converted with code 202 in both directions; the raw
    ''' MotorEfficiency is what Clone and Export use.
    ''' </summary>
    <OurDisplayName("LBL_MotorEfficiency")>
    Public Property MotorEfficiencyConv() As String
        Get
            Return Converter.GetStringByValue(MotorEfficiencyField, 202, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim dTemp As Double

            dTemp = Converter.GetValueByString(Value, 202, -1, 0)

            MotorEfficiencyField = dTemp
        End Set
    End Property
#End Region

    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim chiller As New compWSChiller(parent)

        chiller.Name = Name
        chiller.CapacityLeft = CapacityLeft
        chiller.CapacityRight = CapacityRight
        chiller.DesignDeltaTLeft = DesignDeltaTLeft
        chiller.DesignDeltaTRight = DesignDeltaTRight
        ' Duty is copied as the raw field, so a fixed or sized duty is kept under every client.
        chiller.DutyField = DutyField
        chiller.DesignPressureDropLeft = DesignPressureDropLeft
        chiller.DesignPressureDropRight = DesignPressureDropRight
        chiller.Setpoint = Setpoint
        chiller.SupplyTempReset = SupplyTempReset
        chiller.MotorEfficiency = MotorEfficiency

        ' The constructor already seeded two default points, so the list is emptied before the
        ' source points are copied. Each point is rebuilt from X and Y, so the clone's list shares
        ' no items with the source.
        chiller.EfficiencyProfile.Clear()

        chiller.EfficiencyProfile.Clear()
        For Each pt As COPPoint In EfficiencyProfile
            chiller.EfficiencyProfile.Add(New COPPoint(pt.X, pt.Y))
        Next

        ' The maps must contain the source's design condition and fuel source, or the Dictionary
        ' lookup throws; with a null map the link is left unset.
        If DesignCondition IsNot Nothing AndAlso dcs IsNot Nothing Then chiller.DesignCondition = dcs(DesignCondition)

        If FuelSource IsNot Nothing AndAlso srcs IsNot Nothing Then chiller.FuelSource = srcs(FuelSource)

        Return chiller
    End Function

    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim wsc As TPD.WaterSourceChiller
        Dim pr As TPD.PlantRoom

        ' With bAdd, obj is the plant room and a new chiller is added to it; otherwise obj is an
        ' existing TPD chiller that is overwritten.
        If bAdd Then
            wsc = CType(obj, TPD.PlantRoom).AddWaterSourceChiller
        Else
            wsc = CType(obj, TPD.WaterSourceChiller)
            pr = wsc.GetPlantRoom
        End If

        wsc.Name = Name
        wsc.DesignDeltaT1 = DesignDeltaTLeft
        wsc.DesignDeltaT2 = DesignDeltaTRight
        wsc.DesignPressureDrop1 = DesignPressureDropLeft
        wsc.DesignPressureDrop2 = DesignPressureDropRight
        wsc.Setpoint.Value = Setpoint
        wsc.MotorEfficiency.Value = MotorEfficiency

        ' A sized duty is left to TPD, tied to the design condition if one is set; otherwise
        ' DutyField becomes a fixed limit.
        If DutyField = -1 Then
            wsc.Duty.Type = TPD.tpdSizedVariable.ST_SIZED
            If DesignCondition IsNot Nothing Then wsc.Duty.AddDesignCondition(DesignCondition.TPDObject)
        Else
            wsc.Duty.Type = TPD.tpdSizedVariable.ST_LIMIT
            wsc.Duty.Value = DutyField

        End If


        Dim ChVal As Integer = 1

        ' Existing modifiers are cleared first, so exporting into an existing chiller ends with
        ' one table rather than adding another.
        wsc.Efficiency.ClearModifiers()
        Dim pdmt As TPD.ProfileDataModifierTable = wsc.Efficiency.AddModifierTable
        pdmt.Multiplier = TPD.tpdProfileDataModifierMultiplier.PM_MULT_AVG
        ' Variable 1 of the table is chiller load, so each profile point maps a load X to a value
        ' Y, combined by the PM_MULT_AVG multiplier.
        pdmt.SetVariable(1, TPD.tpdProfileDataVariableType.PV_CHILLER_LOAD)

        pdmt.Clear()
        ' dVal ends as the Y of the last point and becomes the base efficiency: the default
        ' profile gives 2, and an empty profile leaves 1.0.
        Dim dVal As Double = 1.0
        For Each pt As COPPoint In EfficiencyProfile
            pdmt.AddPoint(pt.X, pt.Y)
            dVal = pt.Y
        Next

        wsc.Efficiency.Value = dVal
        If FuelSource IsNot Nothing Then wsc.SetFuelSource(ChVal, FuelSource.TPDObject)

        ' Kept so that later exports can link to this chiller through TPDObject.
        GUID = wsc.GUID
        TPDObject = wsc

        Return wsc
    End Function

    ''' <summary>
    ''' No results are gathered for this component; this method and GetDemand each return an empty
    ''' collection.
    ''' </summary>
    Public Overrides Function GetResults() As Object
        Return New Collection(Of ResultContainer)
    End Function

    Public Function GetDemand() As Object
        Return New Collection(Of ResultContainer)
    End Function

#Region "Link"

    ''' <summary>
    ''' These setters are passed to SerialiseIndex in Serialise for assigning a link found by its
    ''' index in the plant room's lists.
    ''' </summary>
    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        DesignConditionField = y
    End Sub
    Public Sub SetFuelSource(ByVal y As IFuelSource)
        FuelSourceField = y
    End Sub

#End Region

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("SupplyTempReset", SupplyTempResetField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("Duty", DutyField)
        node.Serialise("CapacityLeft", CapacityLeftField)
        node.Serialise("CapacityRight", CapacityRightField)
        node.Serialise("DesignDeltaTLeft", DesignDeltaTLeftField)
        node.Serialise("DesignDeltaTRight", DesignDeltaTRightField)
        ' The fuel source is tied to ParentCircuit.PlantRoom.FuelSources, so the circuit and its
        ' plant room must be set before saving or loading.
        node.SerialiseIndex("FuelSource", ParentCircuit.PlantRoom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("PressureDropLeft", PressureDropLeftField)
        node.Serialise("PressureDropRight", PressureDropRightField)
        node.Serialise("Profile", ProfileField)

        ' The design condition is handled the same way, against the plant room's DesignConditions
        ' list.
        node.SerialiseIndex("DesignCondition", ParentCircuit.PlantRoom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        node.Serialise("MotorEfficiency",MotorEfficiencyField )

    End Sub
End Class

''' <summary>
''' Carrier for the chiller profile editor, pairing the project with the chiller's live profile
''' list.
''' </summary>
Public Class WSChillerProfilesObject
    Public Project As Model
    Public profiles As List(Of COPPoint)


    Public Sub New(ByVal proj As Model, ByVal prof As List(Of COPPoint))
        Project = proj
        profiles = prof
    End Sub

    ''' <summary>
    ''' The property grid shows this label in place of a type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return RM.GetString("LBL_ClickToEdit")
    End Function


End Class

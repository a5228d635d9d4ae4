' Models a combined heat and power unit for the property grid and carries it to a TPD plant room.
' Settings live in private fields, and the grid-facing properties convert them to and from display
' strings: Duty uses -1 as a sized marker, and SizeMethodEx maps localized labels onto
' CHPSizeMethod. Export writes the fields into a new or existing TPD.CHP and keeps it in
' TPDObject. GetResults and GetDemand read that object, so Export must run before either of them.
' Clone and Serialise copy or persist the same fields, while CHPEditor and SizeCHPCombo supply the
' grid editors for the efficiency profile and the sizing basis.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Public Class compCHP
	Inherits compBase

    Private HeatPowerRatioField As Double = 1.2
    Private SetpointField As Double = 200
    ''' <summary>
    ''' Holds either a fixed duty or -1 as the marker meaning the duty is sized; Duty, Clone and
    ''' Export all test for that exact value.
    ''' </summary>
    Private DutyField As Double = -1
    Private CapacityField As Double = 0
    Private DesignDeltaTField As Double = 11
    Private FuelSourceField As FuelSource = Nothing
    Private ElecSourceField As FuelSource = Nothing
    Private PressureDropField As Double = 25
    Private SizeFractionField As Double = 0.7
    Private ProportionDHWField As Double = 0
    Private ProportionHeatingField As Double = 0
    ''' <summary>
    ''' Efficiency points are edited through Profiles and exported as modifier-table points; the
    ''' list starts empty and gets its default points from Init.
    ''' </summary>
    Private ProfileField As New List(Of EfficiencyPoint)
    Private DesignConditionField As DesignCondition = Nothing
    ''' <summary>
    ''' Stored as an Integer holding a CHPSizeMethod value so it can be serialised directly;
    ''' SizeMethod exposes it as the enum.
    ''' </summary>
    Private SizeMethodField As Integer = 0

    Private rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager

    <Browsable(False)>
    Public Property DesignCondition As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property
    Public Sub New()

        ' Name is set from resources before Init and is not copied by Clone, so a clone keeps this
        ' default name.
        Me.Name = rm.GetString("LBL_CHP")
        Init()


    End Sub

    Protected Overrides Sub Init()

        ' Init appends rather than replaces, giving the flat default profile (0, 90) and (100,
        ' 90); Clone clears these two points before copying the source points.
        ProfileField.Add(New EfficiencyPoint(0, 90))
        ProfileField.Add(New EfficiencyPoint(100, 90))

    End Sub

    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
    End Sub

    <OurDisplayName("LBL_SizeCHPBasedUpon"), Editor(GetType(SizeCHPCombo), GetType(UITypeEditor))>
    Public Property SizeMethodEx As String
        Get
            Dim strReturn As String = ""
            ' Maps the stored method to its localized label; a value outside the four cases yields
            ' an empty string.
            Select Case SizeMethod
                Case tpdxEnums.CHPSizeMethod.All : strReturn = rm.GetString("LBL_All")
                Case tpdxEnums.CHPSizeMethod.Cooling : strReturn = rm.GetString("LBL_Cooling")
                Case tpdxEnums.CHPSizeMethod.DHW : strReturn = rm.GetString("LBL_DHW")
                Case tpdxEnums.CHPSizeMethod.Heating : strReturn = rm.GetString("LBL_Heating")
            End Select
            Return strReturn
        End Get
        Set(value As String)
            ' Labels are compared with the current resource strings, so only an exact localized
            ' label changes SizeMethod; any other text leaves it unchanged.
            Select Case value
                Case rm.GetString("LBL_All") : SizeMethod = tpdxEnums.CHPSizeMethod.All
                Case rm.GetString("LBL_Cooling")
                    ' Cooling is accepted only when GroupType has the Cooling bit, matching the
                    ' list SizeCHPCombo offers; otherwise the previous method stays.
                    If (Me.GroupType And tpdxEnums.GroupType.Cooling) <> 0 Then
                        SizeMethod = tpdxEnums.CHPSizeMethod.Cooling
                    End If
                Case rm.GetString("LBL_DHW") : SizeMethod = tpdxEnums.CHPSizeMethod.DHW
                Case rm.GetString("LBL_Heating") : SizeMethod = tpdxEnums.CHPSizeMethod.Heating
            End Select
        End Set
    End Property

    <Browsable(False)>
    Public Property SizeMethod As tpdxEnums.CHPSizeMethod
        Get
            Return SizeMethodField
        End Get
        Set(value As tpdxEnums.CHPSizeMethod)
            SizeMethodField = value
        End Set
    End Property
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.CHP
        End Get
    End Property
    <Browsable(False)>
    Public Property FuelSource As FuelSource
        Set
            FuelSourceField = Value
        End Set
        Get
            Return FuelSourceField
        End Get
    End Property
    <Browsable(False)>
    Public Property ElecSource As FuelSource
        Set
            ElecSourceField = Value
        End Set
        Get
            Return ElecSourceField
        End Get
    End Property
    <Browsable(False)>
    <OurDisplayName("LBL_DesignDeltaTDegC")> Public Property DesignDeltaT As Double
        Set(value As Double)
            DesignDeltaTField = value
        End Set
        Get
            Return DesignDeltaTField
        End Get
    End Property

    <Browsable(False)>
    Public Property Capacity As Double
        Set(value As Double)
            CapacityField = value
        End Set
        Get
            Return CapacityField
        End Get
    End Property
    <Browsable(False), [ReadOnly](True)>
    <OurDisplayName("LBL_DesignPressureDropKPA")> Public Property DesignPressureDrop As Double
        Set(value As Double)
            PressureDropField = value
        End Set
        Get
            Return PressureDropField
        End Get
    End Property
    <OurDisplayName("LBL_HeatPowerRatio")>
    Public Property HeatPowerRatio As Double
        Set(value As Double)
            HeatPowerRatioField = value
        End Set
        Get
            Return HeatPowerRatioField
        End Get
    End Property
    <Browsable(False), OurDisplayName("LBL_SetpointDegC")>
    Public Property Setpoint As Double
        Set(value As Double)
            SetpointField = value
        End Set
        Get
            Return SetpointField
        End Get
    End Property
    <Browsable(False)>
    Public Property SizeFraction As Double
        Get
            Return SizeFractionField
        End Get
        Set(value As Double)
            SizeFractionField = value
        End Set
    End Property
    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFractionConv As String
        Get
            Return Converter.GetStringByValue(SizeFractionField, 213, 0, -1)
        End Get
        Set(value As String)
            ' Parsed text goes straight into the field with no range check, so whatever Converter
            ' returns becomes the SizeFraction that Export sends for a sized duty.
            Dim val As Double = Converter.GetValueByString(value, 213, -1, 0)
            SizeFractionField = val
        End Set
    End Property
    <Browsable(False)>
    Public Property ProportionDHW As Double
        Get
            Return ProportionDHWField
        End Get
        Set(value As Double)
            ProportionDHWField = value
        End Set
    End Property
    <Browsable(False)>
    Public Property ProportionHeating As Double
        Get
            Return ProportionHeatingField
        End Get
        Set(value As Double)
            ProportionHeatingField = value
        End Set
    End Property

    <OurDisplayName("LBL_Duty"), Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property Duty As String
        Set
            ' Only the Systems and NPOStudio clients accept a typed duty, and UKBRStudio always
            ' forces the sized marker; any other launch client leaves DutyField unchanged.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    ' The localized Sized label stores -1 and any other text is converted with
                    ' Converter, so a converted value of exactly -1 also reads back as sized.
                    If Value = rm.GetString("LBL_Sized") Then
                        DutyField = -1
                    Else
                        DutyField = Converter.GetValueByString(Value, 51, -1, 0)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    DutyField = -1
            End Select
        End Set
        Get
            Dim strReturn As String = ""
            If DutyField = -1 Then
                strReturn = rm.GetString("LBL_Sized")
            Else
                strReturn = Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If
            Return strReturn
        End Get
    End Property

    <OurDisplayName("LBL_EfficiencyProfile"), Editor(GetType(CHPEditor), GetType(UITypeEditor))>
    Public ReadOnly Property Profiles As CHPProfileObject
        Get
            ' Wraps the component's own list rather than a copy, so any in-place change the editor
            ' form makes to that list changes this component's profile; each read builds a new
            ' wrapper.
            Return New CHPProfileObject(EfficiencyProfile)
        End Get
    End Property

    <Browsable(False), OurDisplayName("LBL_EfficiencyProfile"), Editor(GetType(CHPEditor), GetType(UITypeEditor))>
    Public Property EfficiencyProfile As List(Of EfficiencyPoint)
        Get
            Return ProfileField
        End Get
        Set(value As List(Of EfficiencyPoint))
            ProfileField = value
        End Set
    End Property
    ''' <summary>
    ''' Gives the property grid a one-line click-to-edit text and carries the profile list reference
    ''' to CHPEditor.
    ''' </summary>
    Public Class CHPProfileObject
        Public profiles As List(Of EfficiencyPoint)
        Private rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager
        Public Sub New(ByVal prof As List(Of EfficiencyPoint))
            profiles = prof
        End Sub

        Public Overrides Function ToString() As String
            Return rm.GetString("LBL_ClickToEdit")
        End Function
    End Class
    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase

        ' A new CHP already holds the default name and profile; name, GUID and GroupType are not
        ' copied here.
        Dim cloned As New compCHP

        cloned.Capacity = Me.Capacity
        cloned.DesignDeltaT = Me.DesignDeltaT
        ' Duty is copied as its stored value. It therefore keeps a fixed duty or the sized marker
        ' exactly, whatever the launch client.
        cloned.DutyField = Me.DutyField
        cloned.DesignPressureDrop = Me.DesignPressureDrop
        cloned.Setpoint = Me.Setpoint
        cloned.HeatPowerRatio = Me.HeatPowerRatio
        cloned.SizeFraction = Me.SizeFraction
        cloned.SizeMethod = Me.SizeMethod
        cloned.ProportionDHW = Me.ProportionDHW
        cloned.ProportionHeating = Me.ProportionHeating

        ' Removes the two default points the constructor added, which would otherwise come before
        ' the copied points.
        cloned.EfficiencyProfile.Clear()
        For Each point As EfficiencyPoint In Me.EfficiencyProfile
            ' Each point is copied into a new EfficiencyPoint, so editing the clone's profile
            ' leaves the source's points untouched.
            Dim newPoint As New EfficiencyPoint
            newPoint.X = point.X
            newPoint.Y = point.Y

            cloned.EfficiencyProfile.Add(newPoint)
        Next


        ' Each source is replaced by its counterpart from srcs; the dictionary indexer throws
        ' KeyNotFoundException if the source is not a key.
        If Me.FuelSource IsNot Nothing Then cloned.FuelSource = srcs(FuelSource)
        If Me.ElecSource IsNot Nothing Then cloned.ElecSource = srcs(ElecSource)


        ' The design condition is mapped only when a dcs map is given; without one the clone has
        ' no design condition.
        If Me.DesignCondition IsNot Nothing And dcs IsNot Nothing Then
            cloned.DesignCondition = dcs(DesignCondition)
        End If


        Return cloned
    End Function
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object

        Dim OUT_CHP As TPD.CHP
        ' With bAdd, obj is a plant room and a new CHP is added to it; otherwise obj is the
        ' existing TPD.CHP to overwrite.
        If bAdd Then
            OUT_CHP = DirectCast(obj, TPD.PlantRoom).AddChp
        Else
            OUT_CHP = DirectCast(obj, TPD.CHP)
            Dim plantroom As TPD.PlantRoom = OUT_CHP.GetPlantRoom

        End If

        OUT_CHP.Capacity = Me.Capacity
        OUT_CHP.DesignDeltaT = Me.DesignDeltaT
        OUT_CHP.DesignPressureDrop = Me.DesignPressureDrop
        OUT_CHP.Setpoint.Value = Me.Setpoint
        OUT_CHP.DesignDeltaT = Me.DesignDeltaT
        OUT_CHP.HeatPowerRatio.Value = Me.HeatPowerRatio

        ' A fixed duty is written as a value, while the sized marker exports SizeFraction instead,
        ' plus the design condition's TPD object when one is set.
        If DutyField <> -1 Then
            OUT_CHP.Duty.Type = CType(1, TPD.tpdSizedVariable)
            OUT_CHP.Duty.Value = DutyField
        Else
            OUT_CHP.Duty.Type = CType(2, TPD.tpdSizedVariable)

            OUT_CHP.Duty.SizeFraction = Me.SizeFraction
            If Me.DesignCondition IsNot Nothing Then
                OUT_CHP.Duty.AddDesignCondition(DesignCondition.TPDObject)
            End If
        End If

        ' Each of the four CHPSizeMethod values maps to a numeric tpdSizeMethod; any other value
        ' leaves Duty.Method as TPD had it.
        Select Case SizeMethod
            Case tpdxEnums.CHPSizeMethod.All : OUT_CHP.Duty.Method = CType(1, TPD.tpdSizeMethod)
            Case tpdxEnums.CHPSizeMethod.Heating : OUT_CHP.Duty.Method = CType(3, TPD.tpdSizeMethod)
            Case tpdxEnums.CHPSizeMethod.DHW : OUT_CHP.Duty.Method = CType(4, TPD.tpdSizeMethod)
            Case tpdxEnums.CHPSizeMethod.Cooling : OUT_CHP.Duty.Method = CType(5, TPD.tpdSizeMethod)
        End Select

        ' Fuel goes to slot 1 and electricity to slot 2; a missing source leaves that slot unset.
        If FuelSource IsNot Nothing Then OUT_CHP.SetFuelSource(1, FuelSource.TPDObject)
        If ElecSource IsNot Nothing Then OUT_CHP.SetFuelSource(2, ElecSource.TPDObject)

        ' Efficiency is a base of 1 shaped by one modifier table built from the profile; with the
        ' default profile both points are 90, so the table is flat from X 0 to 100.
        OUT_CHP.Efficiency.Value = 1
        OUT_CHP.Efficiency.ClearModifiers()

        Dim modtab As TPD.ProfileDataModifierTable = OUT_CHP.Efficiency.AddModifierTable
        modtab.Multiplier = CType(2, TPD.tpdProfileDataModifierMultiplier)
        modtab.SetVariable(1, CType(24, TPD.tpdProfileDataVariableType))
        modtab.Clear()

        ' Points are added in list order, with X and Y passed unchanged.
        For Each point As EfficiencyPoint In EfficiencyProfile
            modtab.AddPoint(point.X, point.Y)
        Next

        ' GetResults and GetDemand cast TPDObject to TPD.CHP, so they rely on this assignment from
        ' a prior export.
        GUID = OUT_CHP.GUID
        TPDObject = OUT_CHP

        Return OUT_CHP
    End Function
    Public Overrides Function GetResults() As Object
        Dim licResults As TPD.CHP = TPDObject
        Dim input As New System.Collections.ObjectModel.Collection(Of ResultContainer)

        ' Both series use the same period, combiner and range arguments and differ only in the
        ' result variable code, 5 and 6.
        Dim heatingcons As Array = licResults.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 5, 1, 8760)

        Dim heatinggene As Array = licResults.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 6, 1, 8760)

        ' Consumption is tagged with the fuel source and generated electricity with the
        ' electricity source; either may be Nothing if unset.
        input.Add(New ResultContainer(Me, ResultCategoryType.CHPHeatingConsumption, FuelSource, heatingcons))
        input.Add(New ResultContainer(Me, ResultCategoryType.CHPGeneratedElec, ElecSource, heatinggene))

        Return input
    End Function
    Public Function GetDemand() As Object
        Dim licResults As TPD.CHP = TPDObject


        ' Uses variable code 4 with the same other arguments as GetResults, and returns one
        ' container with no source instead of a collection.
        Dim heatingcons As Array = licResults.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)


        Dim rc As New ResultContainer(Me, ResultCategoryType.HeatingDemand, Nothing, heatingcons)


        Return rc
    End Function
    ''' <summary>
    ''' These setters exist as the callbacks SerialiseIndex receives for the design condition and
    ''' the two sources.
    ''' </summary>
    Public Sub SetDesignCondition(y As DesignCondition)
        DesignConditionField = y
    End Sub
    Public Sub SetFuelSource(y As FuelSource)
        FuelSource = y
    End Sub
    Public Sub SetElecSource(y As FuelSource)
        ElecSource = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)

        MyBase.Serialise(node)

        node.Serialise("HeatPowerRatio", HeatPowerRatioField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("Duty", DutyField)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("DesignDeltaT", DesignDeltaTField)
        ' Sources and the design condition go through the project's plant-room lists plus a setter
        ' callback instead of being written as plain values.
        node.SerialiseIndex(Of FuelSource)("FuelSource", TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.SerialiseIndex(Of FuelSource)("ElecSource", TheProject.Plantroom.FuelSources, ElecSourceField, AddressOf SetElecSource)
        node.Serialise("PressureDrop", PressureDropField)
        node.Serialise("SizeFraction", SizeFractionField)
        node.Serialise("ProportionDHW", ProportionDHWField)
        node.Serialise("ProportionHeating", ProportionHeatingField)
        node.Serialise(Of EfficiencyPoint)("Profile", ProfileField)

        node.SerialiseIndex(Of DesignCondition)("DesignCondition", TheProject.Plantroom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)

        node.Serialise("SizeMethod", SizeMethodField)

    End Sub
End Class
''' <summary>
''' Modal property-grid editor for Profiles that opens frmCHPEditor on the wrapper's profile list.
''' </summary>
Public Class CHPEditor
    Inherits UITypeEditor

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetEditStyle(context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(context As System.ComponentModel.ITypeDescriptorContext, provider As System.IServiceProvider, value As Object) As Object

        ' Without an editor service no dialog opens; the same value object is returned either way,
        ' so the grid keeps the same wrapper.
        Dim edsvc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If edsvc IsNot Nothing Then
            ' value is read late-bound through its profiles field, so it must expose one, as
            ' CHPProfileObject does; the form is disposed once the dialog closes.
            Using frm As New frmCHPEditor(value.profiles)
                edsvc.ShowDialog(frm)
            End Using
        End If

        Return value
    End Function

End Class

''' <summary>
''' Drop-down editor for SizeMethodEx that lists only the labels its setter accepts.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class SizeCHPCombo
    Inherits GridComboBox

    Private Shadows rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        ' Returns the chosen label string, which becomes the SizeMethodEx value.
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim items As New List(Of String)

        ' The edited instance must be a compCHP, or DirectCast throws.
        Dim component As compCHP = DirectCast(context.Instance, compCHP)

        items.Add(rm.GetString("LBL_All"))
        items.Add(rm.GetString("LBL_Heating"))
        items.Add(rm.GetString("LBL_DHW"))
        ' Cooling is offered only when GroupType has the Cooling bit, the same test the
        ' SizeMethodEx setter applies.
        If (component.GroupType And tpdxEnums.GroupType.Cooling) <> 0 Then
            items.Add(rm.GetString("LBL_Cooling"))
        End If


        DataList = items


    End Sub

End Class

' Models a combined heat and power plant component: it holds sizing, duty, fuel and electricity
' sources and an efficiency curve, edits them in a property grid, and writes them to a TPD CHP
' object. Export creates or updates that object and stores it in TPDObject and GUID. GetResults
' and GetDemand read those back, so Export has to run before either of them. Clone copies the
' settings into a new component and remaps fuel sources and design conditions through the caller's
' dictionaries. Serialise handles the fields, and SizeCHPCombo and CHPEditor supply the grid's
' drop-down and modal editor.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing.Design
Public Class compCHP
    Inherits plantCompBase

    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        Name = RM.GetString("LBL_CHP")
        Init()
    End Sub

    ''' <summary>
    ''' Seeds a flat default efficiency curve with two points, X 0 and X 100, both with Y 90. The
    ''' constructor calls this, and Clone clears the list before copying, so these defaults never
    ''' end up in a copy.
    ''' </summary>
    Protected Overrides Sub Init()
        ProfileField.Add(New EfficiencyPoint(0, 90))
        ProfileField.Add(New EfficiencyPoint(100, 90))
    End Sub

    ''' <summary>
    ''' No type-specific initialisation is needed, so this is empty for every InitType.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
    End Sub

#Region "PropertyGridProperties"
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.CHP
        End Get
    End Property

    ''' <summary>
    ''' Used only when duty is sized: Export then adds this condition's TPD object to the sized
    ''' duty.
    ''' </summary>
    Private DesignConditionField As DesignCondition = Nothing
    <Browsable(False)>
    Public Property DesignCondition() As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(ByVal _y As DesignCondition)
            DesignConditionField = _y
        End Set
    End Property

    ''' <summary>
    ''' Held as an Integer holding a tpdxEnums.CHPSizeMethod value; the SizeMethod property converts
    ''' to and from the enum, and Serialise writes this raw number.
    ''' </summary>
    Private SizeMethodField As Integer = 0
    <OurDisplayName("LBL_SizeCHPBasedUpon")>
    <EditorAttribute(GetType(SizeCHPCombo), GetType(UITypeEditor))>
    Public Property SizeMethodEx() As String
        Get
            Dim disStr As String = ""

            Select Case SizeMethod
                Case tpdxEnums.CHPSizeMethod.All
                    disStr = RM.GetString("LBL_All")
                Case tpdxEnums.CHPSizeMethod.Cooling
                    disStr = RM.GetString("LBL_Cooling")
                Case tpdxEnums.CHPSizeMethod.DHW
                    disStr = RM.GetString("LBL_DHW")
                Case tpdxEnums.CHPSizeMethod.Heating
                    disStr = RM.GetString("LBL_Heating")
            End Select

            Return disStr
        End Get
        Set(ByVal strValue As String)
            Dim disStr As String = strValue

            Select Case disStr
                Case RM.GetString("LBL_All")
                    SizeMethod = tpdxEnums.CHPSizeMethod.All
                Case RM.GetString("LBL_Cooling")
                    ' GroupType is a flag set, and the And is nonzero only when Cooling is among
                    ' its flags; otherwise the previous method is kept without notice, matching
                    ' the list SizeCHPCombo offers.
                    If (GroupType And tpdxEnums.GroupType.Cooling) Then
                        SizeMethod = tpdxEnums.CHPSizeMethod.Cooling
                    End If
                Case RM.GetString("LBL_DHW")
                    SizeMethod = tpdxEnums.CHPSizeMethod.DHW
                Case RM.GetString("LBL_Heating")
                    SizeMethod = tpdxEnums.CHPSizeMethod.Heating
            End Select
        End Set
    End Property

    <Browsable(False)>
    Public Property SizeMethod() As tpdxEnums.CHPSizeMethod
        Get
            Return SizeMethodField
        End Get
        Set(ByVal _y As tpdxEnums.CHPSizeMethod)
            SizeMethodField = _y
        End Set
    End Property

    Private FuelSourceField As IFuelSource = Nothing
    <Browsable(False)>
    Public Property FuelSource() As IFuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal _y As IFuelSource)
            FuelSourceField = _y
        End Set
    End Property

    Private ElecSourceField As IFuelSource = Nothing
    <Browsable(False)>
    Public Property ElecSource() As IFuelSource
        Get
            Return ElecSourceField
        End Get
        Set(ByVal _y As IFuelSource)
            ElecSourceField = _y
        End Set
    End Property

    Private DesignDeltaTField As Double = 11
    <Browsable(False)>
    <OurDisplayName("LBL_DesignDeltaTDegC")>
    Public Property DesignDeltaT() As Double
        Get
            Return DesignDeltaTField
        End Get
        Set(ByVal _y As Double)
            DesignDeltaTField = _y
        End Set
    End Property

    Private CapacityField As Double = 0
    <Browsable(False)>
    Public Property Capacity() As Double
        Get
            Return CapacityField
        End Get
        Set(ByVal _y As Double)
            CapacityField = _y
        End Set
    End Property

    Private PressureDropField As Double = 25
    <Browsable(False)>
    <[ReadOnly](True)>
    <OurDisplayName("LBL_DesignPressureDropKPA")>
    Public Property DesignPressureDrop() As Double
        Get
            Return PressureDropField
        End Get
        Set(ByVal _y As Double)
            PressureDropField = _y
        End Set
    End Property

    Private HeatPowerRatioField As Double = 1.2
    <OurDisplayName("LBL_HeatPowerRatio")>
    Public Property HeatPowerRatio() As Double
        Get
            Return HeatPowerRatioField
        End Get
        Set(ByVal _y As Double)
            HeatPowerRatioField = _y
        End Set
    End Property

    Private SetpointField As Double = 200
    <Browsable(False)>
    <OurDisplayName("LBL_SetpointDegC")>
    Public Property Setpoint() As Double
        Get
            Return SetpointField
        End Get
        Set(ByVal _y As Double)
            SetpointField = _y
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain fraction, default 0.7; Export uses it only when the duty is sized, and
    ''' SizeFractionConv is its visible text form.
    ''' </summary>
    Private SizeFractionField As Double = 0.7
    <Browsable(False)>
    Public Property SizeFraction() As Double
        Get
            Return SizeFractionField
        End Get
        Set(ByVal _y As Double)
            SizeFractionField = _y
        End Set
    End Property

    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFractionConv() As String
        Get
            ' Converter is given 213 both when formatting and when parsing, so the text shown and
            ' the text read back go through the same conversion.
            Return Converter.GetStringByValue(SizeFractionField, 213, 0)
        End Get
        Set(ByVal value As String)
            Dim dblCnv As Double = Converter.GetValueByString(value, 213)
            SizeFractionField = dblCnv
        End Set
    End Property

    Private ProportionDHWField As Double = 0
    <Browsable(False)>
    Public Property ProportionDHW() As Double
        Get
            Return ProportionDHWField
        End Get
        Set(ByVal _y As Double)
            ProportionDHWField = _y
        End Set
    End Property

    Private ProportionHeatingField As Double = 0
    <Browsable(False)>
    Public Property ProportionHeating() As Double
        Get
            Return ProportionHeatingField
        End Get
        Set(ByVal _y As Double)
            ProportionHeatingField = _y
        End Set
    End Property

    ''' <summary>
    ''' -1 marks a sized duty and any other value is a fixed duty; Duty, Clone and Export all test
    ''' this marker, so a fixed duty of exactly -1 cannot be held.
    ''' </summary>
    Private DutyField As Double = -1
    <OurDisplayName("LBL_Duty")>
    <EditorAttribute(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property Duty() As String
        Get
            Dim disStr As String = ""

            If DutyField = -1 Then
                disStr = RM.GetString("LBL_Sized")
            Else
                disStr = Converter.GetStringByValue(DutyField, 51)
            End If

            Return disStr
        End Get
        Set(ByVal value As String)
            ' What the setter accepts depends on the launch client. Systems and NPOStudio take
            ' either the localised Sized label, which restores -1, or a number parsed by Converter
            ' with 51. UKBRStudio always forces sized. For any other client the stored value stays
            ' as it was.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    If (value = RM.GetString("LBL_Sized")) Then
                        DutyField = -1
                    Else
                        DutyField = Converter.GetValueByString(value, 51)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    DutyField = -1  'by default!
            End Select
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The efficiency curve itself; EfficiencyProfile returns this same list, so callers that
    ''' change it change the component, and Export and Serialise read it.
    ''' </summary>
    Private ProfileField As New List(Of EfficiencyPoint)

    <OurDisplayName("LBL_OverallCHPEfficiency")>
    <EditorAttribute(GetType(CHPEditor), GetType(UITypeEditor))>
    Public ReadOnly Property Profiles() As CHPProfileObject
        Get
            Return New CHPProfileObject(ParentCircuit.PlantRoom.Project, EfficiencyProfile)
        End Get
    End Property

    <Browsable(False)>
    <OurDisplayName("LBL_OverallCHPEfficiency")>
    <EditorAttribute(GetType(CHPEditor), GetType(UITypeEditor))>
    Public ReadOnly Property EfficiencyProfile() As List(Of EfficiencyPoint)
        Get
            Return ProfileField
        End Get
    End Property

    ''' <summary>
    ''' Copies the settings under the given parent. The profile is rebuilt with new EfficiencyPoint
    ''' objects, so editing the copy's curve leaves this one alone. References go through the maps:
    ''' srcs must contain each non-null source or the indexer throws, while dcs may be Nothing,
    ''' which leaves the design condition unset.
    ''' </summary>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim comp As New compCHP(parent)
        comp.GroupType = GroupType
        comp.Capacity = Capacity
        comp.DesignDeltaT = DesignDeltaT
        ' Duty is copied as its stored value, so a fixed duty or the sized marker is kept exactly,
        ' whatever the launch client.
        comp.DutyField = DutyField
        comp.DesignPressureDrop = DesignPressureDrop
        comp.Setpoint = Setpoint
        comp.HeatPowerRatio = HeatPowerRatio
        comp.SizeFraction = SizeFraction
        comp.SizeMethod = SizeMethod
        comp.ProportionDHW = ProportionDHW
        comp.ProportionHeating = ProportionHeating

        ' Cleared first because the constructor has already seeded the two default points.
        comp.EfficiencyProfile.Clear()
        For Each e As EfficiencyPoint In EfficiencyProfile
            Dim ef As New EfficiencyPoint
            ef.X = e.X
            ef.Y = e.Y
            comp.EfficiencyProfile.Add(ef)
        Next

        If FuelSource IsNot Nothing Then comp.FuelSource = srcs(FuelSource)
        If ElecSource IsNot Nothing Then comp.ElecSource = srcs(ElecSource)
        If DesignCondition IsNot Nothing AndAlso dcs IsNot Nothing Then comp.DesignCondition = dcs(DesignCondition)
        Return comp
    End Function

    ''' <summary>
    ''' Value handed to CHPEditor: it holds the project and the live profile list, not a copy, so
    ''' dialog edits change the component's curve; ToString gives the grid a click-to-edit caption.
    ''' </summary>
    Public Class CHPProfileObject
        Public Project As Model
        Public profiles As List(Of EfficiencyPoint)
        Public Sub New(ByVal proj As Model, ByVal prof As List(Of EfficiencyPoint))
            Project = proj
            profiles = prof
        End Sub

        Public Overrides Function ToString() As String
            Return RM.GetString("LBL_ClickToEdit")
        End Function
    End Class

    ''' <summary>
    ''' With bAdd, obj is a TPD.PlantRoom and a new CHP is added to it; otherwise obj is the TPD.CHP
    ''' to update, and DirectCast throws on the wrong type. The result is stored in TPDObject and
    ''' GUID for later result reads.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim CHP As TPD.CHP
        If bAdd Then
            Dim tpdPlantRoom As TPD.PlantRoom = DirectCast(obj, TPD.PlantRoom)
            CHP = tpdPlantRoom.AddChp
        Else
            CHP = DirectCast(obj, TPD.CHP)
            Dim tpdPR As TPD.PlantRoom = CHP.GetPlantRoom
        End If

        CHP.Capacity = Capacity
        CHP.DesignDeltaT = DesignDeltaT
        CHP.DesignPressureDrop = DesignPressureDrop
        CHP.Setpoint.Value = Setpoint
        CHP.DesignDeltaT = DesignDeltaT
        CHP.HeatPowerRatio.Value = HeatPowerRatio

        ' A fixed duty is sent as a value; the -1 marker switches to sized, where the size
        ' fraction and the optional design condition take over, passed as its TPDObject.
        If DutyField <> -1 Then
            CHP.Duty.Type = TPD.tpdSizedVariable.tpdSIZEDVARIABLEVALUE
            CHP.Duty.Value = DutyField
        Else
            CHP.Duty.Type = TPD.tpdSizedVariable.tpdSIZEDVARIABLESIZED
            CHP.Duty.SizeFraction = SizeFraction
            If (DesignCondition IsNot Nothing) Then CHP.Duty.AddDesignCondition(DesignCondition.TPDObject)
        End If

        ' The size method is written in both duty cases; a SizeMethod value with no case leaves
        ' whatever the TPD object already held.
        Select Case SizeMethod
            Case tpdxEnums.CHPSizeMethod.All
                CHP.Duty.Method = TPD.tpdSizeMethod.tpdSIZEMETHODALL
            Case tpdxEnums.CHPSizeMethod.Heating
                CHP.Duty.Method = TPD.tpdSizeMethod.tpdSIZEMETHODHEATING
            Case tpdxEnums.CHPSizeMethod.DHW
                CHP.Duty.Method = TPD.tpdSizeMethod.tpdSIZEMETHODDHW
            Case tpdxEnums.CHPSizeMethod.Cooling
                CHP.Duty.Method = TPD.tpdSizeMethod.tpdSIZEMETHODCOOLING
        End Select

        ' Fuel and electricity sources go into slots 1 and 2 of SetFuelSource, each skipped when
        ' unset.
        If FuelSource IsNot Nothing Then CHP.SetFuelSource(1, FuelSource.TPDObject)

        If ElecSource IsNot Nothing Then CHP.SetFuelSource(2, ElecSource.TPDObject)

        ' Base efficiency is 1, so the table added below supplies the efficiency as a multiplier;
        ' clearing modifiers first keeps a re-export of an existing CHP from stacking tables.
        CHP.Efficiency.Value = 1

        CHP.Efficiency.ClearModifiers()
        Dim peff As TPD.ProfileDataModifierTable = CHP.Efficiency.AddModifierTable

        peff.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierTable

        ' The table's variable 1 is set to hours, and the profile points are then added in list
        ' order after emptying the table.
        peff.SetVariable(1, TPD.tpdProfileDataVariableType.tpdPROFILEDATAVARIABLEHOURS)

        peff.Clear()

        For Each pt As EfficiencyPoint In EfficiencyProfile
            peff.AddPoint(pt.X, pt.Y)
        Next

        GUID = CHP.GUID

        TPDObject = CHP

        Return CHP
    End Function

    ''' <summary>
    ''' Reads two annual hourly series, result indices 5 and 6 over entries 1 to 8760, and pairs
    ''' them with the fuel source and the electricity source. TPDObject must be a TPD.CHP, so Export
    ''' has to have run; DirectCast fails otherwise.
    ''' </summary>
    Public Overrides Function GetResults() As Object
        Dim r As TPD.CHP = DirectCast(TPDObject, TPD.CHP)
        Dim rv As New Collection(Of ResultContainer)

        Dim HeatData As Array = r.GetResultsData(TPD.tpdResultsPeriod.tpdANNUALRESULTS, TPD.tpdCombinerType.tpdHOURLYCOMBINER, 5, 1, 8760)
        Dim GenData As Array = r.GetResultsData(TPD.tpdResultsPeriod.tpdANNUALRESULTS, TPD.tpdCombinerType.tpdHOURLYCOMBINER, 6, 1, 8760)

        rv.Add(New ResultContainer(Me, ResultCategoryType.CHPHeatingConsumption, FuelSource, HeatData))
        rv.Add(New ResultContainer(Me, ResultCategoryType.CHPGeneratedElec, ElecSource, GenData))

        Return rv
    End Function

    ''' <summary>
    ''' Same read for result index 4, returned as one HeatingDemand container with no fuel source.
    ''' </summary>
    Public Function GetDemand() As Object
        Dim r As TPD.CHP = DirectCast(TPDObject, TPD.CHP)

        Dim HeatData As Array = r.GetResultsData(TPD.tpdResultsPeriod.tpdANNUALRESULTS, TPD.tpdCombinerType.tpdHOURLYCOMBINER, 4, 1, 8760)

        Return New ResultContainer(Me, ResultCategoryType.HeatingDemand, Nothing, HeatData)
    End Function

    ''' <summary>
    ''' These three setters are the callbacks Serialise passes to SerialiseIndex; they write the
    ''' fields directly.
    ''' </summary>
    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        DesignConditionField = y
    End Sub

    Public Sub SetFuelSource(ByVal y As IFuelSource)
        FuelSourceField = y
    End Sub

    Public Sub SetElecSource(ByVal y As IFuelSource)
        ElecSourceField = y
    End Sub

    ''' <summary>
    ''' Base fields come first, then this type's fields under fixed key strings, which must match
    ''' between saving and loading. Fuel sources and the design condition are handled by index into
    ''' the plant room's lists, with the Set methods to assign the reference.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("HeatPowerRatio", HeatPowerRatioField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("Duty", DutyField)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("DesignDeltaT", DesignDeltaTField)
        node.SerialiseIndex("FuelSource", ParentCircuit.PlantRoom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.SerialiseIndex("ElecSource", ParentCircuit.PlantRoom.FuelSources, ElecSourceField, AddressOf SetElecSource)
        node.Serialise("PressureDrop", PressureDropField)
        node.Serialise("SizeFraction", SizeFractionField)
        node.Serialise("ProportionDHW", ProportionDHWField)
        node.Serialise("ProportionHeating", ProportionHeatingField)
        node.Serialise(Of EfficiencyPoint)("Profile", ProfileField)
        node.SerialiseIndex("DesignCondition", ParentCircuit.PlantRoom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        node.Serialise("SizeMethod", SizeMethodField)
    End Sub
End Class

#Region "Editors"

''' <summary>
''' Modal editor for the Profiles property.
''' </summary>
Public Class CHPEditor
    Inherits UITypeEditor

    Public Sub New()
    End Sub

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' value is expected to be a CHPProfileObject; its profiles member is reached late-bound, so
    ''' another type fails at run time. The dialog edits that live list in place, so the same value
    ''' is returned; with no editor service nothing is shown.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim svc As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If svc IsNot Nothing Then
            Using f As New frmCHPEditor(value.profiles)
                svc.ShowDialog(f)
            End Using
        End If

        Return value
    End Function
End Class

<System.Runtime.InteropServices.ComVisibleAttribute(False)>
Public Class SizeCHPCombo
    Inherits GridComboBox

    ''' <summary>
    ''' Returns the selected label text, which goes to the SizeMethodEx setter.
    ''' </summary>
    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    ''' <summary>
    ''' Always offers All, Heating and DHW, and adds Cooling only when the component's GroupType has
    ''' the Cooling flag, matching the setter's check; context.Instance must be a compCHP.
    ''' </summary>
    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        Dim comboList As New List(Of String)
        Dim comp As compCHP = DirectCast(context.Instance, compCHP)

        comboList.Add(RM.GetString("LBL_All"))
        comboList.Add(RM.GetString("LBL_Heating"))
        comboList.Add(RM.GetString("LBL_DHW"))
        If (comp.GroupType And tpdxEnums.GroupType.Cooling) Then
            comboList.Add(RM.GetString("LBL_Cooling"))
        End If

        DataList = comboList
    End Sub
End Class

#End Region

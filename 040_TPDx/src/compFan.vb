' Models a fan component that belongs to an HVAC system or zone. It keeps the design flow rate,
' efficiency, heat gain factor, pressure and sizing settings, shows them in a property grid as
' unit-converted strings, copies itself, writes itself to XML and pushes its values to a TPD fan.
' The raw numeric properties are hidden from the grid, while the matching string properties
' convert through tpdxGlobals.Converter and write the same backing fields. The flow rate is kept
' in a single field; FanType only chooses how it is shown and entered, either as a plain rate, per
' floor area or as air changes, using the parent's zone area or volume. FanTypeItem wraps a fan
' type for the FanTypeCombo drop-down and refreshes the grid after a change.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class compFan
    Inherits compBase
    Private FlowRateField As Double = 0
    Private EfficiencyField As Double = 0
    Private HeatGainFactorField As Double = 0
    Private PressureField As Double = 0
    ''' <summary>
    ''' Electrical group that the fan is assigned to. Init fills it with the project's shared fans
    ''' group, and Export links it only when SFP is not zero.
    ''' </summary>
    Private ElecGroupField As ElecGroup = Nothing
    ''' <summary>
    ''' Stored as Integer although it is exposed through the FanType enum; its value decides which
    ''' unit FlowRateConv shows and parses.
    ''' </summary>
    Private FanTypeField As Integer = 0
    ''' <summary>
    ''' Multiplier that defaults to 1.0; this class only stores, converts, clones and serialises it.
    ''' </summary>
    Private SizeFractionField As Double = 1.0
    ''' <summary>
    ''' Backs TerminalFanSizeType, so a fresh instance starts at the enum's zero value.
    ''' </summary>
    Private SizeMethodField As Integer = 0
    ''' <summary>
    ''' These three flags are set only by the four-argument constructor and by Clone, and are read
    ''' back through ShowFlow, IsStaticSizing and IsFreshAir.
    ''' </summary>
    Private showFlowField As Boolean = False
    Private allowSizedField As Boolean = False
    Private isFreshAirField As Boolean = False
    ''' <summary>
    ''' Same default as the DefaultValue attribute on SizingDeltaT.
    ''' </summary>
    Private SizingDeltaTField As Double = 8.0
    ''' <summary>
    ''' Resource strings serve both as display text and as the values that setters compare against,
    ''' so grid values must match the current resource text exactly.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets the parent and flags first, then Init applies the defaults and the electrical group.
    ''' </summary>
    Public Sub New(ByVal sys As HVACBase, ByVal showFlow As Boolean, ByVal allowSized As Boolean, ByVal isFreshAir As Boolean)
        MyBase.New()
        ParentObject = sys
        showFlowField = showFlow
        allowSizedField = allowSized
        isFreshAirField = isFreshAir
        Init()
    End Sub


    ''' <summary>
    ''' Resets the numeric values and takes the name from resources; a Pressure of 1000 reads as an
    ''' SFP of 1.0. When a project is open, it reuses the first plantroom electrical group named by
    ''' LBL_ElectricalGroupFans and creates and adds one if none exists. As a result, fans
    ''' initialised in one project end up sharing that group.
    ''' </summary>
    Protected Overrides Sub Init()
        FlowRate = 0.0
        Efficiency = 1.0
        HeatGainFactor = 0.0
        Pressure = 1000.0
        Name = rm.GetString("LBL_Fan") ' "Fan"
        'grab elec group:
        If tpdxGlobals.TheProject IsNot Nothing Then
            Dim elec As ElecGroup = Nothing

            For Each item As ElecGroup In tpdxGlobals.TheProject.Plantroom.ElectricGroups
                If item.Name = rm.GetString("LBL_ElectricalGroupFans") Then ' "Fans" Then
                    elec = item
                    Exit For
                End If
            Next

            If elec Is Nothing Then
                elec = New ElecGroup
                elec.Name = rm.GetString("LBL_ElectricalGroupFans") ' "Fans"
                tpdxGlobals.TheProject.Plantroom.ElectricGroups.Add(elec)
            End If
            Me.ElecGroup = elec
        End If
    End Sub

    ''' <summary>
    ''' Only the Notional type resets efficiency and heat gain factor; any other InitType leaves the
    ''' values as they are.
    ''' </summary>
    Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        Select Case type
            Case tpdxEnums.InitType.Notional
                Efficiency = 1.0
                HeatGainFactor = 0.0
        End Select
    End Sub


    <Browsable(False)>
    Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Fan
        End Get
    End Property

    <Browsable(False)>
    Public Property SizeFraction As Double
        Get
            Return SizeFractionField
        End Get
        Set(ByVal value As Double)
            SizeFractionField = value
        End Set
    End Property

    ''' <summary>
    ''' Grid-facing twin of SizeFraction. The value is formatted and parsed through the converter
    ''' with code 213, the same code that EfficiencyConv uses.
    ''' </summary>
    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFractionEx As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(SizeFractionField, 213, 0, -1)
        End Get
        Set(ByVal value As String)
            SizeFractionField = tpdxGlobals.Converter.GetValueByString(value, 213)
        End Set
    End Property
    <Browsable(False)>
    Public Property FanType As tpdxEnums.FanType
        Get
            Return FanTypeField
        End Get
        Set(ByVal value As tpdxEnums.FanType)
            FanTypeField = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the display text of the current type rather than a FanTypeItem, while the
    ''' setter expects the FanTypeItem chosen in FanTypeCombo. The grid held by that item is
    ''' refreshed only when the type really changes, so FlowRateConv redraws in the new unit.
    ''' </summary>
    <OurDisplayName("LBL_FlowRateUnits")>
    <Editor(GetType(FanTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property FanTypeEx As Object
        Get
            Dim myFanType As New FanTypeItem(FanTypeField)
            Return myFanType.ToString
        End Get
        Set(ByVal value As Object)
            Dim myFanType As FanTypeItem = value

            If FanTypeField <> myFanType.Type Then
                FanTypeField = myFanType.Type
                myFanType.RefreshGrid()
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property TerminalFanSizeType As tpdxEnums.FanSizeMethod
        Get
            Return SizeMethodField
        End Get
        Set(ByVal value As tpdxEnums.FanSizeMethod)
            SizeMethodField = value
        End Set
    End Property

    ''' <summary>
    ''' Maps between the size-method enum and its resource label, in both directions.
    ''' </summary>
    <OurDisplayName("LBL_SizeMethod")>
    <Editor(GetType(TerminalFanSizeTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property TerminalFanSizeTypeEx As String
        Get
            Select Case TerminalFanSizeType
                Case tpdxEnums.FanSizeMethod.DeltaT
                    Return rm.GetString("LBL_DeltaT") ' "Delta T"
                Case tpdxEnums.FanSizeMethod.MinFreshAir
                    Return rm.GetString("LBL_MinimumFreshAir") ' "Minimum Fresh Air"
                Case Else
                    Return -1
            End Select
        End Get
        Set(ByVal value As String)
            ' If the text matches neither label, newValue keeps the enum's zero value, and that
            ' value is what gets compared and stored.
            Dim newValue As tpdxEnums.FanSizeMethod
            Select Case value
                Case rm.GetString("LBL_MinimumFreshAir") ' "Minimum Fresh Air"
                    newValue = tpdxEnums.FanSizeMethod.MinFreshAir
                Case rm.GetString("LBL_DeltaT") ' "Delta T"
                    newValue = tpdxEnums.FanSizeMethod.DeltaT
            End Select

            ' The active grid is refreshed only on a real change.
            If TerminalFanSizeType <> newValue Then
                TerminalFanSizeType = newValue
                If tpdxGlobals.ActiveGrid IsNot Nothing Then
                    tpdxGlobals.ActiveGrid.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter shows FlowRateField in the unit chosen by FanType, and a FanType not listed below
    ''' yields an empty string. The setter parses text in that unit and turns it back into the
    ''' stored rate.
    ''' </summary>
    <OurDisplayName("LBL_DesignFlowRate")>
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property FlowRateConv As String
        Get
            Dim myString As String = ""
            Select Case FanType
                Case tpdxEnums.FanType.Sized
                    myString = rm.GetString("LBL_Sized") ' "Sized"
                Case tpdxEnums.FanType.LitrePerSec, tpdxEnums.FanType.LitrePerSecForced
                    myString = tpdxGlobals.Converter.GetStringByValue(FlowRateField, 153, 0, -1)
                Case tpdxEnums.FanType.LitrePerSecPerMetreSq
                    ' An HVACSystem parent sums the area of all its zones, while any other parent
                    ' uses the area of its single Zone. For example, a stored 50 over zones of 10
                    ' and 15 gives 50 / 25 = 2 before conversion.
                    If TypeOf (ParentObject) Is HVACSystem Then
                        Dim mysys As HVACSystem = ParentObject
                        Dim tempArea As Double = 0
                        For Each item As Zone In mysys.Zones
                            tempArea += item.Area
                        Next
                        myString = tpdxGlobals.Converter.GetStringByValue(FlowRateField / tempArea, 104, 0, -1)
                    Else
                        myString = tpdxGlobals.Converter.GetStringByValue(FlowRateField / ParentObject.Zone.Area, 104, 0, -1)
                    End If
                Case tpdxEnums.FanType.AirChangesPerHour
                    ' Example: a stored 100 with a total volume of 90 gives 100 / 1000 / 90 * 3600
                    ' = 4 before conversion.
                    If TypeOf (ParentObject) Is HVACSystem Then
                        Dim mysys As HVACSystem = ParentObject
                        Dim tempVolume As Double = 0
                        For Each item As Zone In mysys.Zones
                            tempVolume += item.Volume
                        Next
                        myString = tpdxGlobals.Converter.GetStringByValue(FlowRateField / 1000 / tempVolume * 3600, 212, 0, -1)    'l/m^3 to l/s.m^3
                    Else
                        myString = tpdxGlobals.Converter.GetStringByValue(FlowRateField / 1000 / ParentObject.Zone.Volume * 3600, 212, 0, -1)    'l/m^3 to l/s.m^3
                    End If
            End Select

            Return myString
        End Get
        Set(ByVal value As String)
            Dim newValue As Double = 0.0
            Select Case FanType
                ' While the fan is Sized, any text other than the Sized label only switches the
                ' type to LitrePerSec. The typed number is not stored, so it has to be entered
                ' again once the grid shows the new unit.
                Case tpdxEnums.FanType.Sized
                    If value <> rm.GetString("LBL_Sized") AndAlso FanType <> tpdxEnums.FanType.LitrePerSec Then ' "Sized" Then
                        FanType = tpdxEnums.FanType.LitrePerSec
                        If tpdxGlobals.ActiveGrid IsNot Nothing Then
                            tpdxGlobals.ActiveGrid.Refresh()
                        End If
                    End If
                    Exit Property
                Case tpdxEnums.FanType.LitrePerSec, tpdxEnums.FanType.LitrePerSecForced
                    newValue = tpdxGlobals.Converter.GetValueByString(value, 153)
                Case tpdxEnums.FanType.LitrePerSecPerMetreSq
                    If TypeOf (ParentObject) Is HVACSystem Then
                        Dim mysys As HVACSystem = ParentObject
                        Dim tempArea As Double = 0
                        For Each item As Zone In mysys.Zones
                            tempArea += item.Area
                        Next
                        ' Inverse of the getter: 2 per unit area over a total area of 25 stores
                        ' 50.
                        newValue = tpdxGlobals.Converter.GetValueByString(value, 104) * tempArea
                    Else
                        newValue = tpdxGlobals.Converter.GetValueByString(value, 104) * ParentObject.Zone.Area
                    End If
                Case tpdxEnums.FanType.AirChangesPerHour
                    If TypeOf (ParentObject) Is HVACSystem Then
                        Dim mysys As HVACSystem = ParentObject
                        Dim tempVolume As Double = 0
                        For Each item As Zone In mysys.Zones
                            tempVolume += item.Volume
                        Next
                        ' Inverse of the getter: 4 air changes over a volume of 90 stores 4 * 90 *
                        ' 1000 / 3600 = 100.
                        newValue = tpdxGlobals.Converter.GetValueByString(value, 212) * tempVolume * 1000 / 3600    'l/s.m^3 to l/m^3
                    Else
                        newValue = tpdxGlobals.Converter.GetValueByString(value, 212) * ParentObject.Zone.Volume * 1000 / 3600   'l/s.m^3 to l/m^3
                    End If
            End Select

            ' Choosing the Sized label never writes a number. When static sizing is off and the
            ' launch client matches the one checked here, the change is refused and a warning may
            ' be shown; otherwise the type becomes Sized and the grid is refreshed.
            If value = rm.GetString("LBL_Sized") Then ' "Sized" Then
                'check if there's an HP active-- changing to sized will toggle off delta T, so show warning in this scenario
                If IsStaticSizing = False And tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                    If tpdxGlobals.FanWarningShown = False Then
                        MsgBox(rm.GetString("STR_CannotSetTerminalRecirculationFansToSized") & Chr(13) & Chr(10) &
                               rm.GetString("STR_IfUnsureAboutFlowRate8ACH") & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                               rm.GetString("STR_ThisMessageWillOnlyAppearOnce"), MsgBoxStyle.OkOnly,
                               rm.GetString("LBL_FanWarning")) ' "Fan Warning")
                    End If
                    Exit Property
                ElseIf FanType <> tpdxEnums.FanType.Sized Then
                    FanType = tpdxEnums.FanType.Sized
                    If tpdxGlobals.ActiveGrid IsNot Nothing Then
                        tpdxGlobals.ActiveGrid.Refresh()
                    End If
                    Exit Property
                End If
            Else
                ' Only non-Sized text reaches this point. No negative check is made here, whereas
                ' the FlowRate setter ignores negative values.
                FlowRateField = newValue
            End If

        End Set
    End Property

    ''' <summary>
    ''' Negative values are ignored, so the previous rate stays. Init's reset goes through this
    ''' setter, and FlowRatePerMetreSq and FlowRateACH write the same field.
    ''' </summary>
    <Browsable(False)>
    Public Property FlowRate As Double
        Get
            Return FlowRateField
        End Get
        Set(ByVal value As Double)
            If value >= 0 Then
                FlowRateField = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike FlowRateConv, this uses ParentObject.Zone alone rather than a sum over the system's
    ''' zones, and the getter rounds to six decimals while the setter does not round.
    ''' </summary>
    <Browsable(False)>
    Public Property FlowRatePerMetreSq As Double
        Get
            Return Math.Round(FlowRateField / ParentObject.Zone.Area, 6)
        End Get
        Set(ByVal value As Double)
            If value >= 0 Then
                FlowRateField = value * ParentObject.Zone.Area
            End If
        End Set
    End Property


    ''' <summary>
    ''' Uses the same air-change formula as FlowRateConv, but on ParentObject.Zone alone and rounded
    ''' to six places: a stored 100 over a volume of 90 reads back as 4.
    ''' </summary>
    <Browsable(False)>
    Public Property FlowRateACH As Double
        Get
            Return Math.Round(FlowRateField / 1000 / ParentObject.Zone.Volume * 3600, 6)
        End Get
        Set(ByVal value As Double)
            If value >= 0 Then
                FlowRateField = ParentObject.Zone.Volume * value * 1000 / 3600
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored without range checks, whether set through this property or through EfficiencyConv.
    ''' </summary>
    <Browsable(False)>
    <DefaultValue(GetType(Double), "1.0")>
    Public Property Efficiency As Double
        Get
            Return EfficiencyField
        End Get
        Set(ByVal value As Double)
            EfficiencyField = value
        End Set
    End Property

    <OurDisplayName("LBL_Efficiency")>
    Public Property EfficiencyConv As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(EfficiencyField, 213, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim newValue As Double = tpdxGlobals.Converter.GetValueByString(value, 213)
            EfficiencyField = newValue
        End Set
    End Property


    <Browsable(False)>
    <DefaultValue(GetType(Double), "0.0")>
    Public Property HeatGainFactor As Double
        Get
            Return HeatGainFactorField
        End Get
        Set(ByVal value As Double)
            HeatGainFactorField = value
        End Set
    End Property


    <OurDisplayName("LBL_HeatGainFactor")>
    <DefaultValue(GetType(Double), "0.0")>
    Public Property HeatGainFactorConv As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(HeatGainFactorField, 201, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim newValue As Double = tpdxGlobals.Converter.GetValueByString(value, 201)
            HeatGainFactorField = newValue
        End Set
    End Property

    <Browsable(False)>
    <DefaultValue(GetType(Double), "8.0")>
    Public Property SizingDeltaT As Double
        Get
            Return SizingDeltaTField
        End Get
        Set(ByVal value As Double)
            SizingDeltaTField = value
        End Set
    End Property

    <OurDisplayName("LBL_DeltaT")>
    Public Property SizingDeltaTConv As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(SizingDeltaTField, 22, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim newValue As Double = tpdxGlobals.Converter.GetValueByString(value, 22)
            SizingDeltaTField = newValue
        End Set
    End Property


    ''' <summary>
    ''' Negative values are ignored. SFP is this value divided by 1000, so the default of 1000 reads
    ''' as an SFP of 1.
    ''' </summary>
    <Browsable(False)>
    Public Property Pressure As Double
        Get
            Return PressureField
        End Get
        Set(ByVal value As Double)
            If value >= 0 Then
                PressureField = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Has no field of its own: reads and writes pass through Pressure, and a negative value is
    ''' dropped by both setters.
    ''' </summary>
    <Browsable(False)>
    Public Property SFP As Double
        Get
            Return Pressure / 1000.0
        End Get
        Set(ByVal value As Double)
            If value >= 0 Then
                Pressure = value * 1000.0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Parsed text lands in SFP, which stores it in Pressure multiplied by 1000.
    ''' </summary>
    <OurDisplayName("LBL_SFP")>
    Public Property SFPConv As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(SFP, 151, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim newValue As Double = tpdxGlobals.Converter.GetValueByString(value, 151)
            SFP = newValue
        End Set
    End Property

    <Browsable(False)>
    Public Property ElecGroup As ElecGroup
        Get
            Return ElecGroupField
        End Get
        Set(ByVal value As ElecGroup)
            ElecGroupField = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new fan under the given system, copying the values and flags and keeping the same
    ''' GUID. Pressure is set twice, directly and then through SFP, and ends at the same value. The
    ''' electrical group is mapped through grps to its copy; a group missing from the dictionary
    ''' makes the indexer throw, and with no group or no dictionary the copy's group is not assigned
    ''' here.
    ''' </summary>
    Overrides Function Clone(ByVal sys As HVACBase, ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim myComp As New compFan
        myComp.ParentObject = sys
        myComp.Name = Name
        myComp.GroupType = GroupType
        myComp.Efficiency = Efficiency
        myComp.FlowRate = FlowRate
        myComp.GUID = GUID
        myComp.HeatGainFactor = HeatGainFactor
        myComp.Pressure = Pressure
        myComp.SFP = SFP
        myComp.FanType = FanType
        myComp.SizeFraction = SizeFraction
        myComp.SizingDeltaT = SizingDeltaT
        myComp.TerminalFanSizeType = TerminalFanSizeType
        myComp.showFlowField = showFlowField
        myComp.allowSizedField = allowSizedField
        myComp.isFreshAirField = isFreshAirField
        If Me.ElecGroup IsNot Nothing And grps IsNot Nothing Then
            myComp.ElecGroup = grps(Me.ElecGroup)
        End If

        Return myComp
    End Function

    ''' <summary>
    ''' With bAdd set, a new fan is created on the TPD system passed in obj; otherwise obj is taken
    ''' as an existing TPD fan and overwritten. The values are copied and the part-load modifiers
    ''' are replaced by a fixed curve. The fan's GUID and TPD object are then stored back on this
    ''' component.
    ''' </summary>
    Public Overrides Function [Export](ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim myComp As TPD.Fan = Nothing
        If bAdd Then
            myComp = CType(obj, TPD.System).AddFan
        Else
            myComp = obj
        End If

        myComp.Name = Name
        myComp.DesignFlowRate.Value = FlowRate
        myComp.OverallEfficiency.Value = Efficiency
        ' A zero SFP exports a fan with no electrical group link, a pressure of 1000 and no heat
        ' gain, and it also clears this component's own ElecGroup.
        If SFP = 0 Then
            ElecGroup = Nothing
            myComp.Pressure = 1000.0
            myComp.HeatGainFactor = 0.0
        Else
            If ElecGroup IsNot Nothing Then
                myComp.SetElectricalGroup1(ElecGroup.TPDObject)
            End If
            myComp.Pressure = Pressure
            myComp.HeatGainFactor = HeatGainFactor
        End If
        ' Part load is rebuilt on every export: the value is zeroed and the modifiers are cleared
        ' before a single curve table is added.
        myComp.PartLoad.Value = 0
        myComp.PartLoad.ClearModifiers()
        Dim pl As TPD.ProfileDataModifierTable = myComp.PartLoad.AddModifierTable
        pl.Name = rm.GetString("LBL_PartLoad") ' "Part Load"
        pl.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariablePartLoad)
        pl.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataMultiplierCurve
        pl.Clear()
        ' Eleven points from 0 to 100 in steps of 10, where input 50 maps to 30. Every point
        ' between the two ends lies below a straight line.
        pl.AddPoint(0, 0)
        pl.AddPoint(10, 3)
        pl.AddPoint(20, 7)
        pl.AddPoint(30, 13)
        pl.AddPoint(40, 21)
        pl.AddPoint(50, 30)
        pl.AddPoint(60, 41)
        pl.AddPoint(70, 54)
        pl.AddPoint(80, 68)
        pl.AddPoint(90, 83)
        pl.AddPoint(100, 100)

        GUID = myComp.GUID
        TPDObject = myComp
        Return CType(myComp, TPD.SystemComponent)
    End Function

    <Browsable(False)>
    Public ReadOnly Property ShowFlow() As Boolean
        Get
            Return showFlowField
        End Get
    End Property

    ''' <summary>
    ''' Exposes allowSizedField. The FlowRateConv setter treats False as the case in which Sized may
    ''' be refused.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property IsStaticSizing As Boolean
        Get
            Return allowSizedField
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property IsFreshAir As Boolean
        Get
            Return isFreshAirField
        End Get
    End Property
    ''' <summary>
    ''' Sub target for the AddressOf callback in Serialise; it writes the field directly, just as
    ''' the ElecGroup setter does.
    ''' </summary>
    Sub SetElecGroup(ByVal y As ElecGroup)
        ElecGroupField = y
    End Sub

    ''' <summary>
    ''' Writes the base data first, then each field under a fixed key. The electrical group is
    ''' passed to SerialiseIndex together with the project's group list and SetElecGroup, rather
    ''' than written as a plain value. Unlike Init, this method expects tpdxGlobals.TheProject to be
    ''' set.
    ''' </summary>
    Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("FlowRate", FlowRateField)
        node.Serialise("Efficiency", EfficiencyField)
        node.Serialise("HeatGainFactor", HeatGainFactorField)
        node.Serialise("Pressure", PressureField)
        node.SerialiseIndex(Of ElecGroup)("ElecGroup", tpdxGlobals.TheProject.Plantroom.ElectricGroups, ElecGroupField, AddressOf SetElecGroup)
        node.Serialise("FanType", FanTypeField)
        node.Serialise("SizeFraction", SizeFractionField)
        node.Serialise("SizeMethod", SizeMethodField)
        node.Serialise("showFlow", showFlowField)
        node.Serialise("allowSized", allowSizedField)
        node.Serialise("isFreshAir", isFreshAirField)
        node.Serialise("SizingDeltaT", SizingDeltaTField)
    End Sub

End Class

''' <summary>
''' Wraps one fan type for the FanTypeCombo list. Its ToString is the text that the list and
''' FanTypeEx show, and it may carry the grid to refresh once the user's choice is applied.
''' </summary>
Public Class FanTypeItem
    Private valueField As Integer
    Private propGrid As PropertyGrid
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Sub New()

    End Sub


    ''' <summary>
    ''' The grid is optional; items made without one, as in FanTypeEx's getter, only supply text.
    ''' </summary>
    Sub New(ByVal value As tpdxEnums.FanType, Optional grid As PropertyGrid = Nothing)
        valueField = value
        propGrid = grid
    End Sub

    ''' <summary>
    ''' Values 1 to 3 give a format string filled with the unit text for converter codes 153, 104
    ''' and 212, the same codes FlowRateConv uses. Any other value gives the error label.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim ReturnValue As String = rm.GetString("LBL_Error") ' "Error"
        Select Case valueField
            Case 1
                ReturnValue = String.Format(rm.GetString("FMT_FlowRateNum"), tpdxGlobals.Converter.GetUnitString(tpdxGlobals.Converter.GetUnitMeasure(153)))
            Case 2
                ReturnValue = String.Format(rm.GetString("FMT_FlowRatePerFloorAreaNum"), tpdxGlobals.Converter.GetUnitString(tpdxGlobals.Converter.GetUnitMeasure(104)))
            Case 3
                ReturnValue = String.Format(rm.GetString("FMT_AirChangesNum"), tpdxGlobals.Converter.GetUnitString(tpdxGlobals.Converter.GetUnitMeasure(212)))
            Case Else
                ReturnValue = rm.GetString("LBL_Error") ' "Error"
        End Select
        Return ReturnValue
    End Function

    Property Type As tpdxEnums.FanType
        Get
            Return valueField
        End Get
        Set(ByVal value As tpdxEnums.FanType)
            valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing when the item was made without a grid.
    ''' </summary>
    Sub RefreshGrid()
        If propGrid IsNot Nothing Then
            propGrid.Refresh()
        End If
    End Sub
End Class

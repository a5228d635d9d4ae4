' Models a fan component of an HVAC system. It holds flow, efficiency, pressure, heat gain and
' sizing settings, shows them in a property grid as unit-converted strings, and copies them into a
' TPD fan on export. Flow is stored only as an absolute value in FlowRate. The per-area and
' air-change forms are worked out on every read and write from the parent's summed zone area or
' volume: all zones of an HVACSystem, or the single zone otherwise. Construction ends in Init,
' which finds or creates the project's fans electrical group and attaches it. FanTypeItem and
' FanTypeCombo supply the drop-down for the flow-rate mode, and each item carries the grid it
' refreshes after a change.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports TasConv
Imports TPD
Imports TPDx2021.tpdxEnums

Public Class compFan
    Inherits sysCompBase
    ''' <summary>
    ''' Backing store for Pressure. The Pressure and SFP setters only ever write non-negative values
    ''' here, and SFP reads it divided by 1000.
    ''' </summary>
    Private PressureField As Double = 0.0
    ''' <summary>
    ''' Held as an Integer but exposed as FanType. It decides how FlowRateConv converts text and
    ''' which label FanTypeEx shows.
    ''' </summary>
    Private FanTypeField As Integer = 0
    Private SizeMethodField As Integer = 0
    ''' <summary>
    ''' These three flags are fixed by the constructor and then copied by Clone and written by
    ''' Serialise. allowSizedField is exposed as IsStaticSizing and controls whether FlowRateConv
    ''' accepts the Sized label.
    ''' </summary>
    Private showFlowField As Boolean = False
    Private allowSizedField As Boolean = False
    Private isFreshAirField As Boolean = False

    <Browsable(False)>
    Public Property SizeFraction As Double = 1
    ''' <summary>
    ''' Init sets this to 1 on construction, which matches the declared default of 1.0 rather than
    ''' the initializer.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(Double), "1.0")>
    Public Property Efficiency As Double = 0
    <Browsable(False)>
    Public Property FlowRate As Double = 0
    <Browsable(False), DefaultValue(GetType(Double), "0.0")>
    Public Property HeatGainFactor As Double = 0
    <Browsable(False), DefaultValue(GetType(Double), "8.0")>
    Public Property SizingDeltaT As Double = 8
    <Browsable(False)>
    Public Property ElecGroup As ElecGroup = Nothing

    ''' <summary>
    ''' Uses showFlow off, allowSized on and isFreshAir off.
    ''' </summary>
    Public Sub New(sys As HVACBase)
        Me.New(sys, False, True, False)
    End Sub
    ''' <summary>
    ''' Init runs last, so the values it assigns replace the property initializers.
    ''' </summary>
    Public Sub New(sys As HVACBase, showFlow As Boolean, allowSized As Boolean, isFreshAir As Boolean)
        MyBase.New(sys)
        showFlowField = showFlow
        allowSizedField = allowSized
        isFreshAirField = isFreshAir
        Init()
    End Sub

    ''' <summary>
    ''' Pressure 1000 makes SFP read 1. With no project, ElecGroup stays Nothing. Otherwise every
    ''' fan created in the same project ends up sharing one fans group.
    ''' </summary>
    Protected Overrides Sub Init()
        Dim oEg As ElecGroup = Nothing
        FlowRate = 0
        Efficiency = 1
        HeatGainFactor = 0
        Pressure = 1000

        Name = RM.GetString("LBL_Fan")

        If Not ParentObject.Project Is Nothing Then
            ' The lookup matches the localized label, so a group that was renamed, or created
            ' under another resource language, is not found, and a new group is added.
            For Each eg As ElecGroup In ParentObject.Project.Plantroom.ElectricGroups
                If eg.Name = RM.GetString("LBL_ElectricalGroupFans") Then
                    oEg = eg
                    Exit For
                End If
            Next

            If oEg Is Nothing Then
                oEg = New ElecGroup(ParentObject.Project.Plantroom)
                oEg.Name = RM.GetString("LBL_ElectricalGroupFans")
                oEg.ElectricalGroupType = CType(1, TPD.tpdElectricalGroupType)
                ParentObject.Project.Plantroom.ElectricGroups.Add(oEg)
            End If
            ElecGroup = oEg
        End If
    End Sub

    ''' <summary>
    ''' Only the Notional case changes anything; it resets efficiency to 1 and heat gain to 0. Every
    ''' other InitType leaves the fan as it is.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As InitType)
        Select Case type
            Case InitType.Notional
                Efficiency = 1
                HeatGainFactor = 0
        End Select
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As ComponentType
        Get
            Return tpdxEnums.ComponentType.Fan
        End Get
    End Property

    ''' <summary>
    ''' The getter and setter use the same unit code with the extra arguments swapped, so a value
    ''' shown in the grid converts back to the same stored number.
    ''' </summary>
    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFractionEx As String
        Get
            Return Converter.GetStringByValue(SizeFraction, 213, 0, -1)
        End Get
        Set(ByVal value As String)
            SizeFraction = Converter.GetValueByString(value, 213, -1, 0)
        End Set
    End Property

    <Browsable(False)>
    Public Property FanType As FanType
        Get
            Return FanTypeField
        End Get
        Set(value As FanType)
            FanTypeField = value
        End Set
    End Property
    ''' <summary>
    ''' Fan Sizing Method: Sized, Litre per second per square metre, etc
    ''' </summary>
    <OurDisplayName("LBL_FlowRateUnits"), Editor(GetType(FanTypeCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property FanTypeEx As Object
        Get
            Return (New FanTypeItem(FanTypeField)).ToString()
        End Get
        Set(ByVal value As Object)
            Dim val As FanTypeItem = CType(value, FanTypeItem)
            If FanTypeField <> val.Type Then
                FanTypeField = val.Type
                val.RefreshGrid()
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property TerminalFanSizeType As FanSizeMethod
        Get
            Return SizeMethodField
        End Get
        Set(value As FanSizeMethod)
            SizeMethodField = value
        End Set
    End Property
    ''' <summary>
    ''' Terminal Fan Sizing Method: Delta-T or Minimum Fresh Air
    ''' </summary>
    <OurDisplayName("LBL_SizeMethod"), Editor(GetType(TerminalFanSizeTypeCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property TerminalFanSizeTypeEx As String
        Get
            Select Case TerminalFanSizeType
                Case FanSizeMethod.DeltaT
                    Return RM.GetString("LBL_DeltaT")
                Case FanSizeMethod.MinFreshAir
                    Return RM.GetString("LBL_MinimumFreshAir")
                Case Else
                    Return -1
            End Select
        End Get
        Set(val As String)
            Dim tmp As FanSizeMethod
            Select Case val
                Case RM.GetString("LBL_MinimumFreshAir")
                    tmp = FanSizeMethod.MinFreshAir
                Case RM.GetString("LBL_DeltaT")
                    tmp = FanSizeMethod.DeltaT
            End Select

            If TerminalFanSizeType <> tmp Then
                TerminalFanSizeType = tmp
                If ActiveGrid IsNot Nothing Then
                    ActiveGrid.Refresh()
                End If
            End If
        End Set
    End Property

    <OurDisplayName("LBL_DesignFlowRate")>
    <Editor(GetType(SizedCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property FlowRateConv As String
        Get
            Dim ret As String = ""
            Select Case FanType
                Case tpdxEnums.FanType.Sized
                    ret = RM.GetString("LBL_Sized")
                Case tpdxEnums.FanType.LitrePerSec, tpdxEnums.FanType.LitrePerSecForced
                    ret = Converter.GetStringByValue(FlowRate, 153, 0, -1)
                Case tpdxEnums.FanType.LitrePerSecPerMetreSq
                    If TypeOf ParentObject Is HVACSystem Then
                        Dim hs As HVACSystem = CType(ParentObject, HVACSystem)
                        Dim area As Double = 0
                        For Each z In hs.Zones
                            area = area + z.Area
                        Next

                        ret = Converter.GetStringByValue(FlowRate / area, 104, 0, -1)
                    Else
                        ret = Converter.GetStringByValue(FlowRate / ParentObject.Zone.Area, 104, 0, -1)
                    End If
                Case tpdxEnums.FanType.AirChangesPerHour
                    If TypeOf ParentObject Is HVACSystem Then
                        Dim hs As HVACSystem = CType(ParentObject, HVACSystem)
                        Dim vol As Double = 0
                        For Each z In hs.Zones
                            vol = vol + z.Volume
                        Next

                        ret = Converter.GetStringByValue(FlowRate / 1000 / vol * 3600, 212, 0, -1)
                    Else
                        ret = Converter.GetStringByValue(FlowRate / 1000 / ParentObject.Zone.Volume * 3600, 212, 0, -1)
                    End If
            End Select
            Return ret
        End Get
        Set(val As String)
            ' While the fan is Sized, re-entering the Sized label changes nothing. Any other text
            ' switches the mode to LitrePerSec and exits before storing a number, so the user must
            ' enter the flow again in the new mode.
            Dim tmp As Double = 0
            Select Case FanType
                Case tpdxEnums.FanType.Sized
                    If val = RM.GetString("LBL_Sized") Then
                        Exit Property
                    Else
                        If FanType <> tpdxEnums.FanType.LitrePerSec Then
                            FanType = tpdxEnums.FanType.LitrePerSec
                            If ActiveGrid IsNot Nothing Then
                                ActiveGrid.Refresh()
                            End If
                        End If
                        Exit Property
                    End If
                ' Each mode multiplies back by the same area or volume sum the getter divides by,
                ' so FlowRate always stays absolute.
                Case tpdxEnums.FanType.LitrePerSec, tpdxEnums.FanType.LitrePerSecForced
                    tmp = Converter.GetValueByString(val, 153, -1, 0)
                Case tpdxEnums.FanType.LitrePerSecPerMetreSq
                    If TypeOf ParentObject Is HVACSystem Then
                        Dim hs As HVACSystem = CType(ParentObject, HVACSystem)
                        Dim area As Double = 0
                        For Each z In hs.Zones
                            area = area + z.Area
                        Next

                        tmp = Converter.GetValueByString(val, 104, -1, 0) * area
                    Else
                        tmp = Converter.GetValueByString(val, 104, -1, 0) * ParentObject.Zone.Area
                    End If
                Case tpdxEnums.FanType.AirChangesPerHour
                    If TypeOf ParentObject Is HVACSystem Then
                        Dim sys As HVACSystem = CType(ParentObject, HVACSystem)

                        Dim tempVol As Double = 0
                        For Each z In sys.Zones
                            tempVol = tempVol + z.Volume
                        Next

                        tmp = Converter.GetValueByString(val, 212, -1, 0) * tempVol * 1000 / 3600
                    Else
                        tmp = Converter.GetValueByString(val, 212, -1, 0) * ParentObject.Zone.Volume * 1000 / 3600
                    End If
            End Select

            ' A Sized label entered in a numeric mode never touches FlowRate. If static sizing is
            ' off and LCUKBR() holds, the user may get a warning and the mode stays as it is.
            ' Otherwise the mode becomes Sized and the grid is refreshed.
            If val = RM.GetString("LBL_Sized") Then
                If IsStaticSizing = False AndAlso LCUKBR() Then
                    If Not FanWarningShown Then
                        MsgBox(RM.GetString("STR_CannotSetTerminalRecirculationFansToSized") & vbNewLine & RM.GetString("STR_IfUnsureAboutFlowRate8ACH") & vbNewLine & vbNewLine & RM.GetString("STR_ThisMessageWillOnlyAppearOnce"), vbOKOnly, RM.GetString("LBL_FanWarning"))
                    End If
                Else
                    If FanType <> tpdxEnums.FanType.Sized Then
                        FanType = tpdxEnums.FanType.Sized
                        If ActiveGrid IsNot Nothing Then
                            ActiveGrid.Refresh()
                        End If
                    End If
                End If
            Else
                ' Only non-Sized text reaches this point, with tmp already converted to an
                ' absolute flow.
                FlowRate = tmp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sums the zone areas the same way FlowRateConv does. The getter rounds to 6 decimals, while
    ''' the setter stores val times area unrounded.
    ''' </summary>
    <Browsable(False)>
    Public Property FlowRatePerMetreSq As Double
        Get
            Dim tmp As Double = 0
            If TypeOf ParentObject Is HVACSystem Then
                Dim hs As HVACSystem = CType(ParentObject, HVACSystem)
                For Each z In hs.Zones
                    tmp = tmp + z.Area
                Next
            Else
                tmp = ParentObject.Zone.Area
            End If

            Return Math.Round(FlowRate / tmp, 6)
        End Get
        Set(val As Double)
            Dim tmp As Double = 0
            If TypeOf ParentObject Is HVACSystem Then
                Dim hs As HVACSystem = CType(ParentObject, HVACSystem)
                For Each z In hs.Zones
                    tmp = tmp + z.Area
                Next
            Else
                tmp = ParentObject.Zone.Area
            End If

            FlowRate = val * tmp
        End Set
    End Property

    ''' <summary>
    ''' Setter example: 3 air changes in 300 cubic metres gives 300*3*1000/3600 = 250 for FlowRate.
    ''' The getter reverses this and rounds to 6 decimals.
    ''' </summary>
    <Browsable(False)>
    Public Property FlowRateACH As Double
        Get
            Dim tmp As Double = 0
            If TypeOf ParentObject Is HVACSystem Then
                Dim hs As HVACSystem = CType(ParentObject, HVACSystem)
                For Each z In hs.Zones
                    tmp = tmp + z.Volume
                Next
            Else
                tmp = ParentObject.Zone.Volume
            End If

            Return Math.Round(FlowRate / 1000 / tmp * 3600, 6)
        End Get
        Set(val As Double)
            Dim tmp As Double = 0
            If TypeOf ParentObject Is HVACSystem Then
                Dim hs As HVACSystem = CType(ParentObject, HVACSystem)
                For Each z In hs.Zones
                    tmp = tmp + z.Volume
                Next
            Else
                tmp = ParentObject.Zone.Volume
            End If

            FlowRate = tmp * val * 1000 / 3600
        End Set
    End Property

    ''' <summary>
    ''' Efficiency is converted in both directions with the same unit code that SizeFractionEx uses.
    ''' </summary>
    <OurDisplayName("LBL_Efficiency")>
    Public Property EfficiencyConv As String
        Get
            Return Converter.GetStringByValue(Efficiency, 213, 0, -1)
        End Get
        Set(ByVal val As String)
            Dim tmp As Double = Converter.GetValueByString(val, 213, -1, 0)
            Efficiency = tmp
        End Set
    End Property

    ''' <summary>
    ''' Heat gain factor is converted to and from grid text with its own unit code.
    ''' </summary>
    <OurDisplayName("LBL_HeatGainFactor"), DefaultValue(GetType(Double), "0.0")>
    Public Property HeatGainFactorConv As String
        Get
            Return Converter.GetStringByValue(HeatGainFactor, 201, 0, -1)
        End Get
        Set(ByVal val As String)
            Dim tmp As Double = Converter.GetValueByString(val, 201, -1, 0)
            HeatGainFactor = tmp
        End Set
    End Property

    ''' <summary>
    ''' SizingDeltaT is converted to and from grid text. Init does not reset it, so it keeps the
    ''' initializer value of 8 until it is set.
    ''' </summary>
    <OurDisplayName("LBL_DeltaT")>
    Public Property SizingDeltaTConv As String
        Get
            Return Converter.GetStringByValue(SizingDeltaT, 22, 0, -1)
        End Get
        Set(ByVal val As String)
            Dim tmp As Double = Converter.GetValueByString(val, 22, -1, 0)
            SizingDeltaT = tmp
        End Set
    End Property

    <Browsable(False)>
    Public Property Pressure As Double
        Get
            Return PressureField
        End Get
        Set(value As Double)
            ' A negative value is dropped silently and the previous pressure is kept.
            If value >= 0 Then
                PressureField = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Example: setting 1.5 stores a Pressure of 1500. A negative value is rejected here before
    ''' scaling, and again by Pressure.
    ''' </summary>
    <Browsable(False)>
    Public Property SFP As Double
        Get
            Return Pressure / 1000
        End Get
        Set(val As Double)
            If val >= 0 Then
                Pressure = val * 1000
            End If
        End Set
    End Property

    <OurDisplayName("LBL_SFP")>
    Public Property SFPConv As String
        Get
            Return Converter.GetStringByValue(SFP, 151, 0, -1)
        End Get
        Set(ByVal val As String)
            Dim tmp As Double = Converter.GetValueByString(val, 151, -1, 0)
            SFP = tmp
        End Set
    End Property

    ''' <summary>
    ''' Stored as extra option 1. Any text other than the localized Yes clears the option.
    ''' </summary>
    <OurDisplayName("LBL_SupplyPressureReset"), Editor(GetType(YesNoCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property SupplyPressureReset As String
        Get
            If UsesExtraOption(1) Then
                Return RM.GetString("LBL_Yes")
            Else
                Return RM.GetString("LBL_No")
            End If
        End Get
        Set(ByVal val As String)
            If val = RM.GetString("LBL_Yes") Then
                SetExtraOption(1, True)
            Else
                SetExtraOption(1, False)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as extra option 3, which HasRemoteExtractFan also reads. Any text other than the
    ''' localized Yes clears it.
    ''' </summary>
    <OurDisplayName("LBL_ExtractFanIsRemote"), Editor(GetType(YesNoCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property RemoteExtractFan As String
        Get
            If UsesExtraOption(3) Then
                Return RM.GetString("LBL_Yes")
            Else
                Return RM.GetString("LBL_No")
            End If
        End Get
        Set(ByVal val As String)
            If val = RM.GetString("LBL_Yes") Then
                SetExtraOption(3, True)
            Else
                SetExtraOption(3, False)
            End If
        End Set
    End Property

    Public ReadOnly Property HasRemoteExtractFan As Boolean
        Get
            Return IIf(UsesExtraOption(3), True, False)
        End Get
    End Property

    ''' <summary>
    ''' The new fan is built with the same flags, so its constructor runs Init against the project
    ''' of sys before the values below overwrite it. Setting SFP after Pressure writes back the same
    ''' pressure. The GUID is copied, so the clone keeps this fan's identity.
    ''' </summary>
    Public Overrides Function Clone(sys As HVACBase, dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim ret As New compFan(sys, showFlowField, allowSizedField, isFreshAirField)

        ret.Name = Name
        ret.GroupType = GroupType
        ret.Efficiency = Efficiency
        ret.FlowRate = FlowRate
        ret.GUID = GUID
        ret.HeatGainFactor = HeatGainFactor
        ret.Pressure = Pressure
        ret.SFP = SFP
        ret.FanType = FanType
        ret.SizeFraction = SizeFraction
        ret.SizingDeltaT = SizingDeltaT
        ret.SizeMethodField = SizeMethodField
        ret.showFlowField = showFlowField
        ret.allowSizedField = allowSizedField
        ret.isFreshAirField = isFreshAirField
        ret.SpecialOptions = SpecialOptions

        ' grps must contain this fan's group as a key. When grps is Nothing, the clone keeps
        ' whatever group its own Init attached.
        If Not ElecGroup Is Nothing AndAlso Not grps Is Nothing Then
            ret.ElecGroup = grps(ElecGroup)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' With bAdd set, obj must be a TPD.System and a new fan is added to it. Otherwise obj must
    ''' already be a Fan, which is overwritten.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim ret As Fan
        If bAdd Then
            ret = CType(obj, TPD.System).AddFan()
        Else
            ret = CType(obj, Fan)
        End If

        ret.Name = Name

        CType(ret.DesignFlowRate, SizedFlowVariable).Value = FlowRate
        CType(ret.OverallEfficiency, ProfileData).Value = Efficiency
        ' A zero SFP also clears this component's own ElecGroup, so the fan is left without a
        ' group after export. The TPD fan then gets pressure 1000 and heat gain 0 instead of the
        ' stored values.
        If SFP = 0 Then
            ElecGroup = Nothing
            ret.Pressure = 1000
            ret.HeatGainFactor = 0
        Else
            If Not ElecGroup Is Nothing Then
                ret.SetElectricalGroup1(ElecGroup.TPDObject)
            End If

            ret.Pressure = Pressure
            ret.HeatGainFactor = HeatGainFactor
        End If

        ' The part-load profile is rebuilt from scratch on every export. The base value is zeroed,
        ' old modifiers are removed, and a single table of 11 points rising from (0,0) to
        ' (100,100) is added.
        CType(ret.PartLoad, ProfileData).Value = 0
        CType(ret.PartLoad, ProfileData).ClearModifiers()
        Dim pdm As ProfileDataModifierTable = CType(ret.PartLoad, ProfileData).AddModifierTable()
        pdm.Name = RM.GetString("LBL_PartLoad")
        pdm.SetVariable(1, 24)
        pdm.Multiplier = 2
        pdm.Clear()
        pdm.AddPoint(0, 0)
        pdm.AddPoint(10, 3)
        pdm.AddPoint(20, 7)
        pdm.AddPoint(30, 13)
        pdm.AddPoint(40, 21)
        pdm.AddPoint(50, 30)
        pdm.AddPoint(60, 41)
        pdm.AddPoint(70, 54)
        pdm.AddPoint(80, 68)
        pdm.AddPoint(90, 83)
        pdm.AddPoint(100, 100)

        ' The GUID and object are taken back from the TPD fan, so later code can find this export
        ' by either one.
        GUID = ret.GUID
        TPDObject = ret
        Return ret
    End Function

    <Browsable(False)>
    Public ReadOnly Property ShowFlow As Boolean
        Get
            Return showFlowField
        End Get
    End Property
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
    ''' Passed to SerialiseIndex as the callback that assigns the group.
    ''' </summary>
    Public Sub SetElecGroup(y As ElecGroup)
        ElecGroup = y
    End Sub

    ''' <summary>
    ''' ElecGroup is stored as a position in the plantroom's group list, so ParentObject.Project
    ''' must be set when this runs. Pressure is written from its backing field.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("FlowRate", FlowRate)
        node.Serialise("Efficiency", Efficiency)
        node.Serialise("HeatGainFactor", HeatGainFactor)
        node.Serialise("Pressure", PressureField)
        node.SerialiseIndex(Of ElecGroup)("ElecGroup", ParentObject.Project.Plantroom.ElectricGroups, ElecGroup, AddressOf SetElecGroup)
        node.Serialise("FanType", FanTypeField)
        node.Serialise("SizeFraction", SizeFraction)
        node.Serialise("SizeMethod", SizeMethodField)
        node.Serialise("showFlow", showFlowField)
        node.Serialise("allowSized", allowSizedField)
        node.Serialise("isFreshAir", isFreshAirField)
        node.Serialise("SizingDeltaT", SizingDeltaT)
    End Sub

End Class

''' <summary>
''' Wraps a FanType, plus an optional grid to refresh, for the FanTypeCombo drop-down. ToString
''' builds a label with the current unit string. Sized, LitrePerSecForced and any other value show
''' the error label.
''' </summary>
Public Class FanTypeItem
    Private valueField As Integer
    Private propGrid As PropertyGrid

    Public Sub New()
    End Sub
    Public Sub New(value As tpdxEnums.FanType, Optional grid As PropertyGrid = Nothing)
        valueField = value
        propGrid = grid
    End Sub

    Public Overrides Function ToString() As String
        Dim ret As String = RM.GetString("LBL_Error")
        Select Case valueField
            Case FanType.LitrePerSec
                ret = FmtStr("FMT_FlowRateNum", Converter.GetUnitString(Converter.GetUnitMeasure(153, -1)))
            Case FanType.LitrePerSecPerMetreSq
                ret = FmtStr("FMT_FlowRatePerFloorAreaNum", Converter.GetUnitString(Converter.GetUnitMeasure(104, -1)))
            Case FanType.AirChangesPerHour
                ret = FmtStr("FMT_AirChangesNum", Converter.GetUnitString(Converter.GetUnitMeasure(212, -1)))
            Case Else
                ret = RM.GetString("LBL_Error")
        End Select

        Return ret
    End Function

    Public Property Type() As tpdxEnums.FanType
        Get
            Return valueField
        End Get
        Set
            valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing when the item was built without a grid.
    ''' </summary>
    Public Sub RefreshGrid()
        If propGrid IsNot Nothing Then
            propGrid.Refresh()
        End If
    End Sub
End Class

''' <summary>
''' Offers only the three numeric flow modes. The Sized mode is reached through the label typed into
''' FlowRateConv instead.
''' </summary>
<ComVisible(False)>
Public Class FanTypeCombo
    Inherits GridComboBox

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The selected FanTypeItem is handed to the FanTypeEx setter, which casts it back.
    ''' </summary>
    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim visualeditorservice As Object = CType(context.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        Dim gr As PropertyGrid
        ' Reads the Parent property of the editor service through reflection to get the hosting
        ' PropertyGrid. Each item keeps that grid so the FanTypeEx setter can refresh it.
        gr = visualeditorservice.GetType.GetProperty("Parent").GetValue(visualeditorservice, Nothing)

        Dim fanTyp As New List(Of FanTypeItem)
        fanTyp.Add(New FanTypeItem(tpdxEnums.FanType.LitrePerSec, gr))
        fanTyp.Add(New FanTypeItem(tpdxEnums.FanType.LitrePerSecPerMetreSq, gr))
        fanTyp.Add(New FanTypeItem(tpdxEnums.FanType.AirChangesPerHour, gr))

        Me.DataList = fanTyp
        Return
    End Sub
End Class

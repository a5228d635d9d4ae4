' Models a fan component of an HVAC system, holding one stored flow rate in litres per second plus
' efficiency, heat gain factor, pressure and an electrical group, and showing them in a property
' grid as localized, unit-converted text. FanType picks how the flow is shown and typed; the text
' properties convert between that unit and the one stored flow, using the area or volume of the
' parent's zones. FanTypeCombo fills a drop-down with FanTypeItem entries that carry the grid, so
' a choice made through FanTypeEx can refresh it. Export writes the fan into a TPD system object,
' Clone copies it into another system, and Serialise passes each backing field to an XmlWrapper.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports Microsoft.VisualBasic
Imports TPD

Public Class compFan
    Inherits sysCompBase

    ''' <summary>
    ''' Convenience constructor: no flow display, sizing allowed, not fresh air.
    ''' </summary>
    Public Sub New(sys As HVACBase)
        Me.New(sys, False, True, False)
    End Sub

    ''' <summary>
    ''' The three flags are stored before Init runs, so Init and anything it triggers already see
    ''' them.
    ''' </summary>
    Public Sub New(sys As HVACBase, showFlow As Boolean, allowSized As Boolean, isFreshAir As Boolean)
        MyBase.New(sys)
        showFlowField = showFlow
        allowSizedField = allowSized
        isFreshAirField = isFreshAir
        Init()
    End Sub

    ''' <summary>
    ''' Runs from the constructor, so every new fan, clones included, gets these defaults and a fans
    ''' electrical group before any caller sets values.
    ''' </summary>
    Protected Overrides Sub Init()
        ' set defaults
        Me.FlowRate = 0.0
        ' Efficiency and Pressure start at 0 in their field declarations; these assignments are
        ' what give a new fan efficiency 1 and pressure 1000 (SFP 1).
        Me.Efficiency = 1
        Me.HeatGainFactor = 0.0
        Me.Pressure = 1000.0
        Me.Name = RM.GetString("LBL_Fan")

        Dim proj As Project = ParentObject.Project
        ' Without a project there is no plantroom to search, so the fan is left with no electrical
        ' group.
        If proj Is Nothing Then
            Return
        End If

        Dim electricGroup As ElecGroup = Nothing
        ' Groups are matched by their localized label text; if several share that name, Exit For
        ' keeps the first.
        For Each grp As ElecGroup In proj.Plantroom.ElectricGroups
            If grp.Name = RM.GetString("LBL_ElectricalGroupFans") Then
                electricGroup = grp
                Exit For
            End If
        Next

        ' Creates the fans group once per project: later fans in the same project find this one by
        ' name and share it.
        If electricGroup Is Nothing Then
            ' add the default grp
            electricGroup = New ElecGroup(proj.Plantroom)
            electricGroup.Name = RM.GetString("LBL_ElectricalGroupFans")
            electricGroup.ElectricalGroupType = tpdElectricalGroupType.tpdEGTVentFans
            proj.Plantroom.ElectricGroups.Add(electricGroup)
        End If

        ElecGroup = electricGroup
    End Sub

    ''' <summary>
    ''' Only the Notional init type changes anything, resetting efficiency to 1 and heat gain factor
    ''' to 0; other types leave the fan as it is.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        Select Case type
            Case tpdxEnums.InitType.Notional
                Me.Efficiency = 1
                Me.HeatGainFactor = 0
        End Select
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Fan
        End Get
    End Property

    ''' <summary>
    ''' Plain numeric value behind SizeFractionEx; defaults to 1.
    ''' </summary>
    Dim SizeFractionField As Double = 1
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
    Public Property SizeFractionEx As String
        Get
            ' The getter and setter use the same unit code, so text shown in the grid reads back
            ' to the same stored number.
            Return Converter.GetStringByValue(SizeFractionField, CType(213, UnitMeasure), 0, -1)
        End Get
        Set(value As String)
            SizeFractionField = Converter.GetValueByString(value, CType(213, UnitMeasure), -1, 0)
        End Set
    End Property

    ''' <summary>
    ''' Stored as an Integer so it can be passed straight to the XmlWrapper in Serialise; the
    ''' FanType property casts it to and from the enum.
    ''' </summary>
    Private FanTypeField As Integer = 0
    <Browsable(False)>
    Public Property FanType As FanType
        Get
            Return CType(FanTypeField, FanType)
        End Get
        Set(value As FanType)
            FanTypeField = value
        End Set
    End Property

    <OurDisplayName("LBL_FlowRateUnits")>
    <Editor(GetType(FanTypeCombo), GetType(UITypeEditor))>
    Public Property FanTypeEx() As Object
        Get
            ' Shows the current type with FanTypeItem's text; types with no entry there, such as
            ' Sized, show the error label.
            Return New FanTypeItem(CType(FanTypeField, FanType), Nothing).ToString()
        End Get

        Set(value As Object)
            ' The value arrives from the FanTypeCombo drop-down as a FanTypeItem; choosing the
            ' type already set returns early and does not refresh the grid.
            Dim item As FanTypeItem = CType(value, FanTypeItem)
            If (FanTypeField = item.Type) Then
                Return
            End If

            FanTypeField = item.Type
            ' The grid refresh goes through the item because the item holds the PropertyGrid that
            ' FanTypeCombo found.
            item.RefreshGrid()
        End Set
    End Property
    ''' <summary>
    ''' Integer field behind TerminalFanSizeType, serialised under the key "SizeMethod".
    ''' </summary>
    Private SizeMethodField As Integer = 0
    <Browsable(False)>
    Public Property TerminalFanSizeType As FanSizeMethod
        Get
            Return CType(SizeMethodField, FanSizeMethod)
        End Get
        Set(value As FanSizeMethod)
            SizeMethodField = value
        End Set
    End Property

    <OurDisplayName("LBL_SizeMethod")>
    <Editor(GetType(TerminalFanSizeTypeCombo), GetType(UITypeEditor))>
    Public Property TerminalFanSizeTypeEx As String
        Get
            Select Case (TerminalFanSizeType)
                Case FanSizeMethod.DeltaT
                    Return RM.GetString("LBL_DeltaT")
                Case FanSizeMethod.MinFreshAir
                    Return RM.GetString("LBL_MinimumFreshAir")
                Case Else
                    ' Any method other than the two with labels is shown as the text "-1".
                    Return "-1"
            End Select
        End Get
        Set(value As String)
            ' If the text matches neither label, st keeps the enum's zero value and that is what
            ' gets compared and stored.
            Dim st As FanSizeMethod
            Select Case (value)
                Case RM.GetString("LBL_MinimumFreshAir")
                    st = FanSizeMethod.MinFreshAir

                Case RM.GetString("LBL_DeltaT")
                    st = FanSizeMethod.DeltaT
            End Select

            If (TerminalFanSizeType = st) Then
                Return
            End If

            TerminalFanSizeType = st
            ' Refreshes the active grid only on a real change, so dependent rows redraw after the
            ' method changes.
            If (Not ActiveGrid Is Nothing) Then ActiveGrid.Refresh()
        End Set
    End Property


    ''' <summary>
    ''' Shows and accepts the design flow in the unit chosen by FanType, always storing litres per
    ''' second in FlowRateField.
    ''' </summary>
    <OurDisplayName("LBL_DesignFlowRate")>
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property FlowRateConv() As String
        Get
            Dim flowStr As String = ""
            Select Case (Me.FanType)
                Case tpdxEnums.FanType.Sized
                    flowStr = RM.GetString("LBL_Sized")

                ' Both litres-per-second types show the stored value directly with no conversion.
                Case tpdxEnums.FanType.LitrePerSecForced, tpdxEnums.FanType.LitrePerSec
                    flowStr = Converter.GetStringByValue(Me.FlowRateField, UnitMeasure.tpdUMLitresPerSec, 0, -1)

                Case tpdxEnums.FanType.LitrePerSecPerMetreSq ' l/s/m^2
                    ' A system takes the total area of all its zones; any other parent uses the
                    ' area of its single zone.
                    If TypeOf (ParentObject) Is HVACSystem Then
                        Dim sys As HVACSystem = CType(ParentObject, HVACSystem)
                        Dim area As Double = 0.0
                        For Each z As Zone In sys.Zones
                            area += z.Area
                        Next
                        ' Stored flow divided by total floor area, e.g. 100 l/s over zones of 30
                        ' and 20 m² gives 2 l/s/m²; if the zones add up to 0 m², the Double
                        ' division gives infinity or NaN, not an exception.
                        flowStr = Converter.GetStringByValue(Me.FlowRateField / area, UnitMeasure.tpdUMLitresPerSecPerMetreSq, 0, -1)
                    Else
                        flowStr = Converter.GetStringByValue(Me.FlowRateField / ParentObject.Zone.Area, UnitMeasure.tpdUMLitresPerSecPerMetreSq, 0, -1)
                    End If

                Case tpdxEnums.FanType.AirChangesPerHour ' ACH
                    If TypeOf (ParentObject) Is HVACSystem Then
                        Dim sys As HVACSystem = CType(ParentObject, HVACSystem)
                        Dim vol As Double = 0.0
                        For Each z As Zone In sys.Zones
                            vol += z.Volume
                        Next
                        ' Dividing by 1000 turns litres into cubic metres (taking volume in m³),
                        ' dividing by volume gives changes per second, and times 3600 gives per
                        ' hour, e.g. 100 l/s in 360 m³ gives 0.1 / 360 * 3600 = 1 ACH.
                        flowStr = Converter.GetStringByValue(Me.FlowRateField / 1000 / vol * 3600, UnitMeasure.tpdUMAirChangesPerHour, 0, -1)
                    Else
                        flowStr = Converter.GetStringByValue(Me.FlowRateField / 1000 / ParentObject.Zone.Volume * 3600, UnitMeasure.tpdUMAirChangesPerHour, 0, -1)
                    End If
            End Select
            Return flowStr
        End Get
        Set(value As String)
            Dim flow As Double = 0.0
            Select Case (Me.FanType)
                ' While Sized, typing anything other than the Sized label only switches the type
                ' to litres per second and returns; the number typed is not stored, so it has to
                ' be entered again in the new unit.
                Case tpdxEnums.FanType.Sized
                    If (value = RM.GetString("LBL_Sized")) Then
                        Return
                    End If
                    If Me.FanType <> tpdxEnums.FanType.LitrePerSec Then
                        Me.FanType = tpdxEnums.FanType.LitrePerSec
                        If Not ActiveGrid Is Nothing Then ActiveGrid.Refresh()
                    End If
                    Return
                Case tpdxEnums.FanType.LitrePerSecForced, tpdxEnums.FanType.LitrePerSec
                    flow = Converter.GetValueByString(value, UnitMeasure.tpdUMLitresPerSec, -1, 0)
                Case tpdxEnums.FanType.LitrePerSecPerMetreSq ' l/s/m^2
                    If TypeOf (ParentObject) Is HVACSystem Then
                        Dim sys As HVACSystem = CType(ParentObject, HVACSystem)
                        Dim area As Double = 0.0
                        For Each z As Zone In sys.Zones
                            area += z.Area
                        Next
                        ' The inverse of the getter: a rate per m² times the summed zone area
                        ' gives l/s, e.g. 2 l/s/m² over 50 m² gives 100 l/s.
                        flow = Converter.GetValueByString(value, UnitMeasure.tpdUMLitresPerSecPerMetreSq, -1, 0) * area
                    Else
                        flow = Converter.GetValueByString(value, UnitMeasure.tpdUMLitresPerSecPerMetreSq, -1, 0) * ParentObject.Zone.Area
                    End If

                Case tpdxEnums.FanType.AirChangesPerHour ' ACH
                    If TypeOf (ParentObject) Is HVACSystem Then
                        Dim sys As HVACSystem = CType(ParentObject, HVACSystem)
                        Dim vol As Double = 0.0
                        For Each z As Zone In sys.Zones
                            vol += z.Volume
                        Next
                        ' The inverse of the getter: ACH times volume times 1000 / 3600 gives l/s,
                        ' e.g. 1 ACH in 360 m³ gives 100 l/s.
                        flow = Converter.GetValueByString(value, UnitMeasure.tpdUMAirChangesPerHour, -1, 0) * vol * 1000 / 3600
                    Else
                        flow = Converter.GetValueByString(value, UnitMeasure.tpdUMAirChangesPerHour, -1, 0) * ParentObject.Zone.Volume * 1000 / 3600
                    End If

            End Select
            ' The Sized label is checked after the conversion above, so when the user picks Sized
            ' the converted flow is thrown away and FlowRateField stays as it was.
            If (value = RM.GetString("LBL_Sized")) Then
                ' When static sizing is not allowed and LCUKBR() returns True, the type stays
                ' unchanged and a warning may be shown; FanWarningShown is read here, not set.
                If (Not Me.IsStaticSizing AndAlso LCUKBR()) Then
                    If Not FanWarningShown Then
                        MsgBox(RM.GetString("STR_CannotSetTerminalRecirculationFansToSized") & vbNewLine &
                        RM.GetString("STR_IfUnsureAboutFlowRate8ACH") & vbNewLine & vbNewLine &
                        RM.GetString("STR_ThisMessageWillOnlyAppearOnce"), MsgBoxStyle.OkOnly,
                        RM.GetString("LBL_FanWarning"))
                    End If
                Else
                    ' In every other case choosing Sized switches FanType to Sized and refreshes
                    ' the grid.
                    If FanType <> tpdxEnums.FanType.Sized Then
                        FanType = tpdxEnums.FanType.Sized
                        If Not ActiveGrid Is Nothing Then ActiveGrid.Refresh()
                    End If
                End If
            Else
                ' Reached only for non-Sized text, so the flow converted above becomes the stored
                ' value.
                Me.FlowRateField = flow
            End If
        End Set
    End Property
    ''' <summary>
    ''' The single stored flow value in litres per second; every other flow property is derived from
    ''' it.
    ''' </summary>
    Private FlowRateField As Double = 0.0
    <Browsable(False)>
    Public Property FlowRate() As Double
        Get
            Return FlowRateField
        End Get
        Set(value As Double)
            FlowRateField = value
        End Set
    End Property

    ''' <summary>
    ''' Numeric form of the per-area flow using the same area rule as FlowRateConv; the getter
    ''' rounds to 6 decimal places, the setter stores the product as is.
    ''' </summary>
    <Browsable(False)>
    Public Property FlowRatePerMetreSq() As Double
        Get
            Dim area As Double = 0.0#
            If TypeOf (ParentObject) Is HVACSystem Then
                Dim sys As HVACSystem = CType(ParentObject, HVACSystem)
                For Each z As Zone In sys.Zones
                    area += z.Area
                Next
            Else
                area = ParentObject.Zone.Area
            End If

            Return Math.Round(FlowRateField / area, 6)
        End Get

        Set(value As Double)
            Dim area As Double = 0.0#
            If TypeOf (ParentObject) Is HVACSystem Then
                Dim sys As HVACSystem = CType(ParentObject, HVACSystem)
                For Each z As Zone In sys.Zones
                    area += z.Area
                Next
            Else
                area = ParentObject.Zone.Area
            End If
            FlowRateField = value * area
        End Set
    End Property

    ''' <summary>
    ''' Numeric ACH form with the same litre-to-cubic-metre and per-hour conversion as FlowRateConv,
    ''' rounded to 6 decimals on read.
    ''' </summary>
    <Browsable(False)>
    Public Property FlowRateACH() As Double
        Get
            Dim vol As Double = 0.0#
            If TypeOf (ParentObject) Is HVACSystem Then
                Dim sys As HVACSystem = CType(ParentObject, HVACSystem)
                For Each z As Zone In sys.Zones
                    vol += z.Volume
                Next
            Else
                vol = ParentObject.Zone.Volume
            End If

            Return Math.Round(FlowRateField / 1000 / vol * 3600, 6)
        End Get

        Set(value As Double)
            Dim vol As Double = 0.0#
            If TypeOf (ParentObject) Is HVACSystem Then
                Dim sys As HVACSystem = CType(ParentObject, HVACSystem)
                For Each z As Zone In sys.Zones
                    vol += z.Volume
                Next
            Else
                vol = ParentObject.Zone.Volume
            End If
            ' E.g. value 2 ACH in a 180 m³ zone gives 180 * 2 * 1000 / 3600 = 100 l/s.
            FlowRateField = vol * value * 1000 / 3600
        End Set
    End Property

    Dim EfficiencyField As Double = 0.0
    <Browsable(False)>
    <DefaultValue(GetType(Double), "1.0")>
    Public Property Efficiency As Double
        Get
            Return EfficiencyField
        End Get
        Set(value As Double)
            EfficiencyField = value
        End Set
    End Property

    ''' <summary>
    ''' Grid text for Efficiency, converted through unit code 213 like SizeFractionEx.
    ''' </summary>
    <OurDisplayName("LBL_Efficiency")>
    Public Property EfficiencyConv As String
        Get
            Return Converter.GetStringByValue(EfficiencyField, CType(213, UnitMeasure), 0, -1)
        End Get
        Set(value As String)
            Dim val As Double = Converter.GetValueByString(value, CType(213, UnitMeasure), -1, 0)
            EfficiencyField = val
        End Set
    End Property

    Private HeatGainFactorField As Double = 0.0
    <Browsable(False)>
    <DefaultValue(GetType(Double), "0.0")>
    Public Property HeatGainFactor As Double
        Get
            Return HeatGainFactorField
        End Get
        Set(value As Double)
            HeatGainFactorField = value
        End Set
    End Property

    <OurDisplayName("LBL_HeatGainFactor")>
    <DefaultValue(GetType(Double), "0.0")>
    Public Property HeatGainFactorConv As String
        Get
            ' Converted with unit code 201, so it can show in a different unit from efficiency.
            Return Converter.GetStringByValue(HeatGainFactorField, CType(201, UnitMeasure), 0, -1)
        End Get
        Set(value As String)
            Dim val As Double = Converter.GetValueByString(value, CType(201, UnitMeasure), -1, 0)
            HeatGainFactorField = val
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 8; shown in the grid as a temperature difference through SizingDeltaTConv.
    ''' </summary>
    Private SizingDeltaTField As Double = 8.0
    <Browsable(False)>
    <DefaultValue(GetType(Double), "8.0")>
    Public Property SizingDeltaT As Double
        Get
            Return SizingDeltaTField
        End Get
        Set(value As Double)
            SizingDeltaTField = value
        End Set
    End Property
    <OurDisplayName("LBL_DeltaT")>
    Public Property SizingDeltaTConv As String
        Get
            Return Converter.GetStringByValue(SizingDeltaTField, UnitMeasure.tpdUMDifferentialTemperature, 0, -1)
        End Get
        Set(value As String)
            Dim val As Double = Converter.GetValueByString(value, UnitMeasure.tpdUMDifferentialTemperature, -1, 0)
            SizingDeltaTField = val
        End Set
    End Property

    ''' <summary>
    ''' Negative values are ignored by the setter, so the field keeps its last value.
    ''' </summary>
    Private PressureField As Double = 0.0
    <Browsable(False)>
    Public Property Pressure As Double
        Get
            Return PressureField
        End Get
        Set(value As Double)
            If (value >= 0) Then
                PressureField = value
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property SFP As Double
        Get
            ' SFP is Pressure / 1000, e.g. pressure 1000 gives SFP 1; it has no field of its own,
            ' so setting either one changes both.
            Return Me.Pressure / 1000.0
        End Get
        Set(value As Double)
            ' Negative SFP is ignored, as in Pressure, so the pressure is left untouched.
            If (value >= 0) Then
                Me.Pressure = value * 1000.0
            End If
        End Set
    End Property

    <OurDisplayName("LBL_SFP")>
    Public Property SFPConv As String
        Get
            Return Converter.GetStringByValue(Me.SFP, UnitMeasure.tpdUMSpecificFanPower, 0, -1)
        End Get
        Set(value As String)
            ' The text is converted in the specific fan power unit and then goes through SFP, so
            ' it lands in Pressure multiplied by 1000.
            Dim val As Double = Converter.GetValueByString(value, UnitMeasure.tpdUMSpecificFanPower, -1, 0)
            Me.SFP = val
        End Set
    End Property

    Dim ElecGroupField As ElecGroup = Nothing
    <Browsable(False)>
    Public Property ElecGroup As ElecGroup
        Get
            Return ElecGroupField
        End Get
        Set(value As ElecGroup)
            ElecGroupField = value
        End Set
    End Property

    <OurDisplayName("LBL_SupplyPressureReset")>
    <Editor(GetType(YesNoCombo), GetType(UITypeEditor))>
    Public Property SupplyPressureReset As String
        Get
            ' Supply pressure reset is kept as base-class extra option 1 rather than in a field of
            ' this class.
            If Me.UsesExtraOption(1) Then
                Return RM.GetString("LBL_Yes")
            Else
                Return RM.GetString("LBL_No")
            End If
        End Get
        Set(value As String)
            ' Only the exact localized Yes label turns the option on; any other text turns it off.
            If value = RM.GetString("LBL_Yes") Then
                Me.SetExtraOption(1, True)
            Else
                Me.SetExtraOption(1, False)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The three flags are set only by the constructor and Clone and are read through ShowFlow,
    ''' IsStaticSizing and IsFreshAir.
    ''' </summary>
    Private showFlowField As Boolean = False
    Private allowSizedField As Boolean = False
    Private isFreshAirField As Boolean = False

    Public Overrides Function Clone(sys As HVACBase, dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' The constructor runs Init, so the clone first takes the fans group of the target
        ' system's project before the copied settings are applied.
        Dim c As New compFan(sys, showFlowField, allowSizedField, isFreshAirField)
        c.Name = Name
        c.GroupType = GroupType
        c.Efficiency = Efficiency
        c.FlowRate = FlowRate
        ' The clone keeps the source GUID.
        c.GUID = GUID
        c.HeatGainFactor = HeatGainFactor
        c.Pressure = Pressure
        ' SFP is derived from Pressure, so this writes the same pressure again.
        c.SFP = SFP
        c.FanType = FanType
        c.SizeFraction = SizeFraction
        c.SizingDeltaT = SizingDeltaT
        c.TerminalFanSizeType = TerminalFanSizeType
        c.showFlowField = Me.showFlowField
        c.allowSizedField = Me.allowSizedField
        c.isFreshAirField = Me.isFreshAirField
        c.SpecialOptions = SpecialOptions

        ' The group is remapped through grps, so the clone points at the copied group and not the
        ' original; the Dictionary indexer throws if the group is not a key, so grps has to hold
        ' every group in use.
        If Not Me.ElecGroup Is Nothing AndAlso Not grps Is Nothing Then
            c.ElecGroup = CType(grps(Me.ElecGroup), ElecGroup)
        End If
        Return c
    End Function

    ''' <summary>
    ''' When bAdd is True, obj has to be a TPD.System and a new fan is added to it; otherwise obj
    ''' has to be the existing TPD.Fan, which is then overwritten.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim f As TPD.Fan
        If bAdd Then
            f = CType(obj, TPD.System).AddFan()
        Else
            f = CType(obj, TPD.Fan)
        End If

        f.Name = Name
        CType(f.DesignFlowRate, TPD.ISizedFlowVariable).Value = FlowRate
        CType(f.OverallEfficiency, TPD.IProfileData).Value = Efficiency
        ' An SFP of 0 also clears this object's ElecGroup, so after export the fan has no group,
        ' and the TPD fan gets pressure 1000 and heat gain factor 0 instead of the zero values.
        If SFP = 0 Then
            Me.ElecGroup = Nothing
            CType(f, IFan).Pressure = 1000
            CType(f, IFan).HeatGainFactor = 0
        Else
            ' The TPD electrical group is taken from the group's TPDObject, so the group must
            ' already be exported for a valid link.
            If Not Me.ElecGroup Is Nothing Then
                f.SetElectricalGroup1(Me.ElecGroup.TPDObject)
            End If
            CType(f, IFan).Pressure = Me.Pressure
            CType(f, IFan).HeatGainFactor = Me.HeatGainFactor
        End If
        ' The part-load base value is reset and existing modifiers cleared before the table is
        ' added, so exporting again onto the same fan does not stack tables.
        CType(f.PartLoad, IProfileData).Value = 0
        CType(f.PartLoad, IProfileData).ClearModifiers()
        ' Fixed curve of part load in percent against percentage of design, e.g. 50% load maps to
        ' 30% and 100% to 100%.
        With CType(f.PartLoad, IProfileData).AddModifierTable()
            .Name = RM.GetString("LBL_PartLoad")
            .SetVariable(1, tpdProfileDataVariableType.tpdPDVTPartLoad)
            .Multiplier = tpdProfileDataModifierMultiplier.tpdPDMMPercentageOfDesign
            .Clear()
            .AddPoint(0, 0)
            .AddPoint(10, 3)
            .AddPoint(20, 7)
            .AddPoint(30, 13)
            .AddPoint(40, 21)
            .AddPoint(50, 30)
            .AddPoint(60, 41)
            .AddPoint(70, 54)
            .AddPoint(80, 68)
            .AddPoint(90, 83)
            .AddPoint(100, 100)
        End With

        ' Takes the GUID and object from the exported fan so later operations on this component
        ' refer to the TPD fan.
        Me.GUID = f.GUID
        Me.TPDObject = f
        Return CType(f, TPD.SystemComponent)
    End Function

    <Browsable(False)>
    Public ReadOnly Property ShowFlow As Boolean
        Get
            Return Me.showFlowField
        End Get
    End Property

    ''' <summary>
    ''' Returns the allowSized flag given to the constructor; FlowRateConv reads it before letting a
    ''' fan be set to Sized.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property IsStaticSizing As Boolean
        Get
            Return Me.allowSizedField
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property IsFreshAir As Boolean
        Get
            Return Me.isFreshAirField
        End Get
    End Property

    ''' <summary>
    ''' A method form of the ElecGroup setter, so Serialise can pass it by AddressOf to
    ''' SerialiseIndex.
    ''' </summary>
    Public Sub SetElecGroup(y As ElecGroup)
        ElecGroupField = y
    End Sub

    ''' <summary>
    ''' The base fields go first, then each field of this class under a fixed key.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("FlowRate", FlowRateField)
        node.Serialise("Efficiency", EfficiencyField)
        node.Serialise("HeatGainFactor", HeatGainFactorField)
        node.Serialise("Pressure", PressureField)
        ' The group is passed with the plantroom's group list and SetElecGroup as the callback, so
        ' it is handled as an entry in that list instead of as a full object; it needs
        ' ParentObject.Project to be set.
        node.SerialiseIndex(Of ElecGroup)("ElecGroup", ParentObject.Project.Plantroom.ElectricGroups, ElecGroupField, AddressOf SetElecGroup)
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
''' A drop-down entry for FanTypeEx, pairing a fan type with the PropertyGrid to refresh after it is
''' picked.
''' </summary>
Public Class FanTypeItem
    Private valueField As Integer
    Private propGrid As PropertyGrid

    Public Sub New()

    End Sub

    Public Sub New(value As FanType, Optional grid As PropertyGrid = Nothing)
        valueField = value
        propGrid = grid
    End Sub

    ''' <summary>
    ''' Only litres per second, per floor area and air changes per hour have text; every other type,
    ''' Sized included, gives the localized error label.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim str As String = RM.GetString("LBL_Error")
        Select Case (valueField)
            Case FanType.LitrePerSec
                ' The unit text comes from the user's current unit setting, so the label follows
                ' the chosen unit system.
                str = FmtStr("FMT_FlowRateNum", Converter.GetUnitString(Converter.GetUnitMeasure(UnitMeasure.tpdUMLitresPerSec, -1)))

            Case FanType.LitrePerSecPerMetreSq
                str = FmtStr("FMT_FlowRatePerFloorAreaNum", Converter.GetUnitString(Converter.GetUnitMeasure(UnitMeasure.tpdUMLitresPerSecPerMetreSq, -1)))

            Case FanType.AirChangesPerHour
                str = FmtStr("FMT_AirChangesNum", Converter.GetUnitString(Converter.GetUnitMeasure(UnitMeasure.tpdUMAirChangesPerHour, -1)))

            Case Else
                str = RM.GetString("LBL_Error")

        End Select
        Return str
    End Function

    Public Property Type As FanType
        Get
            Return CType(valueField, FanType)
        End Get
        Set(value As FanType)
            valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Without a grid, as with the parameterless constructor or FanTypeEx's getter, this does
    ''' nothing.
    ''' </summary>
    Public Sub RefreshGrid()
        If (Not propGrid Is Nothing) Then
            propGrid.Refresh()
        End If
    End Sub
End Class

''' <summary>
''' Property-grid drop-down editor behind FanTypeEx.
''' </summary>
<ComVisible(False)>
Public Class FanTypeCombo
    Inherits GridComboBox


    Public Sub New()
    End Sub

    ''' <summary>
    ''' The selected FanTypeItem is the object that FanTypeEx's setter casts.
    ''' </summary>
    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        ' The editor service is kept as Object so that its Parent property can be read by
        ' reflection below.
        Dim obj As Object = CType(context.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        ' Reads the non-public Parent through reflection to get the hosting PropertyGrid, so that
        ' each item can refresh it.
        Dim propGrid As PropertyGrid = CType(obj.GetType().GetProperty("Parent").GetValue(obj, Nothing), PropertyGrid)

        ' Only three types are offered; Sized is set through FlowRateConv's Sized label instead.
        Dim l As New List(Of FanTypeItem)
        l.Add(New FanTypeItem(FanType.LitrePerSec, propGrid))
        l.Add(New FanTypeItem(FanType.LitrePerSecPerMetreSq, propGrid))
        l.Add(New FanTypeItem(FanType.AirChangesPerHour, propGrid))

        Me.DataList = l
    End Sub


End Class

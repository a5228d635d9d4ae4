' Holds the design and control settings of a cooling tower plant component, lets a property grid
' edit them, and copies them to a TPD cooling tower object, a clone or an XML node. Each setting
' lives in a Double field with a raw property, and most also have a string Conv property that
' formats and parses through tpdxGlobals.Converter. Init fills the defaults at construction.
' Picking an NPO version through NPOTowerTypeDisplay stores it in the inherited SpecialOptions and
' overwrites the settings with a preset. Two fields use negative marker values, -2000 and -1000,
' which the Conv properties show as localised labels and which Export and Serialise pass on
' unchanged.
Imports System.ComponentModel

Public Class compCoolingTower
    Inherits plantCompBase
    ''' <summary>
    ''' Nothing means no fuel source is attached, and Clone and Export then skip their fuel-source
    ''' step.
    ''' </summary>
    Private FuelSourceField As IFuelSource = Nothing
    Private CoolingSetpointField As Double = 0
    Private FanModeTwoFlowRateField As Double = 0
    Private DesignExternalWetBulbField As Double = 0
    Private MinSetpointDeltaTField As Double = 0
    ''' <summary>
    ''' Holds -2000 when the user picks the localised not-used label in AirWaterFlowRatioConv;
    ''' otherwise it holds a parsed number.
    ''' </summary>
    Private AirWaterFlowRatioField As Double = 0
    Private MaxAirFlowRateField As Double = 0
    Private FanModeTwoRatioField As Double = 0
    Private SFPField As Double = 0
    Private DesignDeltaTField As Double = 0
    ''' <summary>
    ''' Holds -1000 while the flow follows the pump design flow rate, which DesignWaterFlowRateConv
    ''' shows as a label instead of a number.
    ''' </summary>
    Private DesignWaterFlowRateField As Double = 0
    Private DesignApproachField As Double = 0

    ''' <summary>
    ''' Sets the localised default name, then calls Init, so a new tower starts with real defaults
    ''' rather than the zero field initialisers.
    ''' </summary>
    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        Name = tpdxGlobals.RM.GetString("LBL_CoolingTower")
        Init()
    End Sub

    ''' <summary>
    ''' The setpoint (70 F) and the wet bulb (75 F) go through Temperature_CfromF, while the range,
    ''' the approach and the minimum approach (10 F each) go through DeltaT_CfromF.
    ''' FanModeTwoFlowRate 1540 equals FanModeTwoRatio 0.2 times MaxAirFlowRate 7700, but no setter
    ''' keeps these three in step. DesignWaterFlowRate starts at the -1000 marker, so the grid first
    ''' shows the as-pump-design-flow label.
    ''' </summary>
    Protected Overrides Sub Init()
        FuelSourceField = Nothing
        CoolingSetpointField = tpdxMisc.Temperature_CfromF(70)
        MinSetpointDeltaTField = tpdxMisc.DeltaT_CfromF(10)
        AirWaterFlowRatioField = 1000
        MaxAirFlowRateField = 7700
        FanModeTwoFlowRateField = 1540
        FanModeTwoRatio = 0.2
        SFP = 0.31
        DesignDeltaTField = tpdxMisc.DeltaT_CfromF(10)
        DesignExternalWetBulbField = tpdxMisc.Temperature_CfromF(75)
        DesignWaterFlowRateField = -1000
        DesignApproachField = tpdxMisc.DeltaT_CfromF(10)
    End Sub

    ''' <summary>
    ''' Browsable(False) hides this from the property grid, and it always returns CoolingTower.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.CoolingTower
        End Get
    End Property

    Public Property FuelSource() As IFuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As IFuelSource)
            FuelSourceField = value
        End Set
    End Property

    Public Property CoolingSetpoint() As Double
        Get
            Return CoolingSetpointField
        End Get
        Set(value As Double)
            CoolingSetpointField = value
        End Set
    End Property

    ''' <summary>
    ''' This is the grid-facing string form of CoolingSetpoint: the getter formats the stored value
    ''' with converter code 21 and the setter parses it back with the same code. Code 21 is also
    ''' used for DesignExternalWetBulb, the other field that Init fills with Temperature_CfromF.
    ''' </summary>
    <OurDisplayName("LBL_CoolingSetpoint")>
    Public Property CoolingSetpointConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(CoolingSetpointField, 21, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 21, -1, 0)
            CoolingSetpointField = d
        End Set
    End Property

    Public Property MinSetpointDeltaT() As Double
        Get
            Return MinSetpointDeltaTField
        End Get
        Set(value As Double)
            MinSetpointDeltaTField = value
        End Set
    End Property

    ''' <summary>
    ''' Shown as the minimum approach, it uses converter code 22 like DesignApproach and
    ''' DesignDeltaT, the fields that Init fills with DeltaT_CfromF.
    ''' </summary>
    <OurDisplayName("LBL_MinimumApproach")>
    Public Property MinSetpointDeltaTConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(MinSetpointDeltaTField, 22, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 22, -1, 0)
            MinSetpointDeltaTField = d
        End Set
    End Property

    Public Property AirWaterFlowRatio() As Double
        Get
            Return AirWaterFlowRatioField
        End Get
        Set(value As Double)
            AirWaterFlowRatioField = value
        End Set
    End Property

    ''' <summary>
    ''' The ValueNotUsedCombo editor offers the not-used label. The incoming text is compared with
    ''' the localised resource string, so only that exact text maps to -2000; any other string is
    ''' parsed as a number.
    ''' </summary>
    <OurDisplayName("LBL_AirFlowWaterFlowRatio")>
    <Editor(GetType(ValueNotUsedCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property AirWaterFlowRatioConv() As String
        Get
            If AirWaterFlowRatioField = -2000 Then Return tpdxGlobals.RM.GetString("LBL_NotUsed")
            Return tpdxGlobals.Converter.GetStringByValue(AirWaterFlowRatioField, 0, -1, 0)
        End Get
        Set(value As String)
            If value = tpdxGlobals.RM.GetString("LBL_NotUsed") Then
                AirWaterFlowRatioField = -2000
            Else
                AirWaterFlowRatioField = tpdxGlobals.Converter.GetValueByString(value, 0, 0, -1)
            End If
            ' Redraws the active grid, when one is set, so the changed row shows its new text.
            If tpdxGlobals.ActiveGrid IsNot Nothing Then tpdxGlobals.ActiveGrid.Refresh()
        End Set
    End Property

    Public Property MaxAirFlowRate() As Double
        Get
            Return MaxAirFlowRateField
        End Get
        Set(value As Double)
            MaxAirFlowRateField = value
        End Set
    End Property

    ''' <summary>
    ''' Converter code 153 is shared with FanModeTwoFlowRate and DesignWaterFlowRate.
    ''' </summary>
    <OurDisplayName("LBL_MaxAirFlowRate")>
    Public Property MaxAirFlowRateConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(MaxAirFlowRateField, 153, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 153, -1, 0)
            MaxAirFlowRateField = d
        End Set
    End Property

    Public Property FanModeTwoFlowRate() As Double
        Get
            Return FanModeTwoFlowRateField
        End Get
        Set(value As Double)
            FanModeTwoFlowRateField = value
        End Set
    End Property

    <OurDisplayName("LBL_FanModeTwoAirFlowRate")>
    Public Property FanModeTwoFlowRateConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(FanModeTwoFlowRateField, 153, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 153, -1, 0)
            FanModeTwoFlowRateField = d
        End Set
    End Property

    ''' <summary>
    ''' Unlike most settings, FanModeTwoRatio and SFP carry their display labels directly, and the
    ''' grid edits them as plain Doubles with no unit conversion.
    ''' </summary>
    <OurDisplayName("LBL_FanModeTwoRatio")>
    Public Property FanModeTwoRatio() As Double
        Get
            Return FanModeTwoRatioField
        End Get
        Set(value As Double)
            FanModeTwoRatioField = value
        End Set
    End Property

    <OurDisplayName("LBL_SFP")>
    Public Property SFP() As Double
        Get
            Return SFPField
        End Get
        Set(value As Double)
            SFPField = value
        End Set
    End Property

    Public Property DesignApproach() As Double
        Get
            Return DesignApproachField
        End Get
        Set(value As Double)
            DesignApproachField = value
        End Set
    End Property

    <OurDisplayName("LBL_DesignApproach")>
    Public Property DesignApproachConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(DesignApproachField, 22, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 22, -1, 0)
            DesignApproachField = d
        End Set
    End Property

    Public Property DesignDeltaT() As Double
        Get
            Return DesignDeltaTField
        End Get
        Set(value As Double)
            DesignDeltaTField = value
        End Set
    End Property

    <OurDisplayName("LBL_DesignRange")>
    Public Property DesignDeltaTConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(DesignDeltaTField, 22, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 22, -1, 0)
            DesignDeltaTField = d
        End Set
    End Property

    Public Property DesignExternalWetbulb() As Double
        Get
            Return DesignExternalWetBulbField
        End Get
        Set(value As Double)
            DesignExternalWetBulbField = value
        End Set
    End Property

    <OurDisplayName("LBL_DesignExternalWetBulb")>
    Public Property DesignExternalWetBulbConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(DesignExternalWetBulbField, 21, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 21, -1, 0)
            DesignExternalWetBulbField = d
        End Set
    End Property

    Public Property DesignWaterFlowRate() As Double
        Get
            Return DesignWaterFlowRateField
        End Get
        Set(value As Double)
            DesignWaterFlowRateField = value
        End Set
    End Property

    ''' <summary>
    ''' The ValuePumpDFRCombo editor offers the as-pump-design-flow label. Picking that label stores
    ''' -1000 and returns before any parsing. Any other string is parsed with code 153, so a typed
    ''' value replaces the marker.
    ''' </summary>
    <OurDisplayName("LBL_DesignWaterFlowRate")>
    <Editor(GetType(ValuePumpDFRCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property DesignWaterFlowRateConv() As String
        Get
            If DesignWaterFlowRateField = -1000 Then
                Return tpdxGlobals.RM.GetString("LBL_AsPumpDesignFlowRate")
            Else
                Return tpdxGlobals.Converter.GetStringByValue(DesignWaterFlowRateField, 153, 0, -1)
            End If
        End Get
        Set(value As String)
            If value = tpdxGlobals.RM.GetString("LBL_AsPumpDesignFlowRate") Then
                DesignWaterFlowRateField = -1000
                Return
            End If
            DesignWaterFlowRateField = tpdxGlobals.Converter.GetValueByString(value, 153, -1, 0)
        End Set
    End Property

    ''' <summary>
    ''' This is a typed view of the inherited SpecialOptions. Setting it here stores the version
    ''' without applying a preset and without refreshing the grid, unlike NPOTowerTypeDisplay.
    ''' </summary>
    Public Property NPOTowerType() As tpdxEnums.NPOVersion
        Get
            Return CType(SpecialOptions, tpdxEnums.NPOVersion)
        End Get
        Set(value As tpdxEnums.NPOVersion)
            SpecialOptions = value
        End Set
    End Property

    <OurDisplayName("LBL_AshraeNPOVersion")>
    <Editor(GetType(NPOVersionCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property NPOTowerTypeDisplay() As String
        Get
            Return tpdxEnums.NPOVersionEnumToString(CType(SpecialOptions, tpdxEnums.NPOVersion))
        End Get
        Set(value As String)
            ' The order matters: SpecialOptions must hold the new version before ApplyNPOSettings
            ' reads it, and the grid refresh comes last so every overwritten field is redrawn.
            SpecialOptions = tpdxEnums.NPOVersionStrToEnum(value)
            ApplyNPOSettings()
            If tpdxGlobals.ActiveGrid IsNot Nothing Then tpdxGlobals.ActiveGrid.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Overwrites every design setting except the fuel source with a preset chosen by
    ''' SpecialOptions. A value outside 1 to 6 matches no Case, so the fields stay as they are.
    ''' Every preset sets MinSetpointDeltaT to 0 and MaxAirFlowRate to 3000, and resets
    ''' DesignWaterFlowRate to the -1000 marker.
    ''' </summary>
    Public Sub ApplyNPOSettings()
        Select Case SpecialOptions
            Case 1, 2
                CoolingSetpointField = tpdxMisc.Temperature_CfromF(70)
                MinSetpointDeltaTField = 0.0
                AirWaterFlowRatioField = 1000
                MaxAirFlowRateField = 3000
                FanModeTwoFlowRateField = 2000
                FanModeTwoRatio = 0.66666
                SFP = 0.31
                DesignDeltaTField = tpdxMisc.DeltaT_CfromF(10)
                DesignExternalWetBulbField = tpdxMisc.Temperature_CfromF(75)
                DesignWaterFlowRateField = -1000
                DesignApproachField = tpdxMisc.DeltaT_CfromF(10)
            ' Case 3 differs from cases 1 and 2 only in SFP (0.294 instead of 0.31) and in the
            ' approach (7.72 F instead of 10 F).
            Case 3
                CoolingSetpointField = tpdxMisc.Temperature_CfromF(70)
                MinSetpointDeltaTField = 0.0
                AirWaterFlowRatioField = 1000
                MaxAirFlowRateField = 3000
                FanModeTwoFlowRateField = 2000
                FanModeTwoRatio = 0.66666
                SFP = 0.294
                DesignDeltaTField = tpdxMisc.DeltaT_CfromF(10)
                DesignExternalWetBulbField = tpdxMisc.Temperature_CfromF(75)
                DesignWaterFlowRateField = -1000
                DesignApproachField = tpdxMisc.DeltaT_CfromF(7.72)
            ' Cases 4 to 6 keep the SFP and approach of case 3 but lower fan mode two to 1500 of
            ' 3000, which gives the ratio 0.5; cases 1 to 3 use 2000 of 3000, about 0.66666.
            Case 4, 5, 6
                CoolingSetpointField = tpdxMisc.Temperature_CfromF(70)
                MinSetpointDeltaTField = 0.0
                AirWaterFlowRatioField = 1000
                MaxAirFlowRateField = 3000
                FanModeTwoFlowRateField = 1500
                FanModeTwoRatio = 0.5
                SFP = 0.294
                DesignDeltaTField = tpdxMisc.DeltaT_CfromF(10)
                DesignExternalWetBulbField = tpdxMisc.Temperature_CfromF(75)
                DesignWaterFlowRateField = -1000
                DesignApproachField = tpdxMisc.DeltaT_CfromF(7.72)
        End Select
    End Sub

    ''' <summary>
    ''' Copies the fields directly, so no preset is reapplied and the grid is not refreshed. The
    ''' fuel source is looked up in srcs, which maps original sources to their copies, and the
    ''' Dictionary indexer throws KeyNotFoundException if the original is not a key.
    ''' </summary>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim t As New compCoolingTower(parent)
        t.Name = Name
        t.GroupType = GroupType
        If FuelSourceField IsNot Nothing Then
            t.FuelSourceField = srcs(FuelSourceField)
        End If
        t.AirWaterFlowRatioField = AirWaterFlowRatioField
        t.CoolingSetpointField = CoolingSetpointField
        t.DesignDeltaTField = DesignDeltaTField
        t.DesignExternalWetBulbField = DesignExternalWetBulbField
        t.DesignWaterFlowRateField = DesignWaterFlowRateField
        t.FanModeTwoFlowRateField = FanModeTwoFlowRateField
        t.FanModeTwoRatioField = FanModeTwoRatioField
        t.MaxAirFlowRateField = MaxAirFlowRateField
        t.MinSetpointDeltaTField = MinSetpointDeltaTField
        t.SFPField = SFPField
        t.SpecialOptions = SpecialOptions
        t.DesignApproachField = DesignApproachField
        Return t
    End Function

    ''' <summary>
    ''' When bAdd is True, obj must be a TPD.PlantRoom, and a new cooling tower is added to it.
    ''' Otherwise obj must be an existing TPD.CoolingTower to overwrite. An object of the wrong type
    ''' makes CType throw InvalidCastException.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim t As TPD.CoolingTower
        If bAdd Then
            t = CType(obj, TPD.PlantRoom).AddCoolingTower()
        Else
            t = CType(obj, TPD.CoolingTower)
            Dim pr As TPD.PlantRoom = t.GetPlantRoom()
        End If
        t.Name = Name
        t.Setpoint.Value = CoolingSetpointField
        t.MinApproach = MinSetpointDeltaTField
        t.FanSFP.Value = SFPField
        ' The sizing and source kinds are fixed enum values written alongside the values they
        ' govern.
        t.HeatTransSurfArea.Type = CType(2, TPD.tpdSizedVariable)
        t.FanSizingType = CType(0, TPD.tpdSizedVariable)
        t.AirWaterFlowRatio = AirWaterFlowRatioField
        t.MaxAirFlowRate.Value = MaxAirFlowRateField
        ' FanModeTwoFlowRate is written to the TPD property MinAirFlowRate.
        t.MinAirFlowRate = FanModeTwoFlowRateField
        t.FanMode2Ratio = FanModeTwoRatioField
        t.WaterFlowSizingType = CType(2, TPD.tpdSizedVariable)
        ' Both marker values go to TPD as they are: -1000 here, and -2000 for the air-water ratio
        ' above.
        t.DesignWaterFlowRate = DesignWaterFlowRateField
        t.DesignExternalWetbulbSource = CType(1, TPD.tpdSizedVariable)
        t.DesignExternalWetbulb = DesignExternalWetBulbField
        t.DesignApproach = DesignApproachField
        t.DesignRange = DesignDeltaTField
        If FuelSource IsNot Nothing Then
            ' Reads the TPDObject of the fuel source at this moment and passes it as slot 1.
            t.SetFuelSource(1, FuelSource.TPDObject)
        End If
        ' Keeps the GUID of the exported object and a reference to it on this component.
        Me.GUID = t.GUID
        Me.TPDObject = t
        Return t
    End Function

    ''' <summary>
    ''' Gives Serialise a method it can hand to SerialiseIndex with AddressOf.
    ''' </summary>
    Public Sub SetFuelSource(y As IFuelSource)
        FuelSourceField = y
    End Sub

    ''' <summary>
    ''' Writes the base data first, then each setting under a fixed element name, so renaming a key
    ''' changes the saved format. The fuel source goes through SerialiseIndex with the FuelSources
    ''' list of the plant room, so ParentCircuit and its PlantRoom must be set before this is
    ''' called.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.SerialiseIndex(Of IFuelSource)("FuelSource", ParentCircuit.PlantRoom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("CoolingSetpoint", CoolingSetpointField)
        node.Serialise("FanModeTwoFlowRate", FanModeTwoFlowRateField)
        node.Serialise("DesignExternalWetBulb", DesignExternalWetBulbField)
        node.Serialise("MinSetpointDeltaT", MinSetpointDeltaTField)
        node.Serialise("AirWaterFlowRatio", AirWaterFlowRatioField)
        node.Serialise("MaxAirFlowRate", MaxAirFlowRateField)
        node.Serialise("FanModeTwoRatio", FanModeTwoRatioField)
        node.Serialise("SFP", SFPField)
        node.Serialise("DesignDeltaT", DesignDeltaTField)
        node.Serialise("DesignWaterFlowRate", DesignWaterFlowRateField)
        node.Serialise("DesignApproach", DesignApproachField)
    End Sub
End Class

' Holds the editable settings of a cooling tower component and carries them to three places: a
' property grid, a TPD plant room object and an XML project node. Each setting lives in a private
' Double field with a raw Double property, and most also have a Conv string property that the grid
' edits, which formats and parses through Converter with a numeric code. The constructor calls
' Init to seed defaults. Clone copies every field into a new instance and remaps the fuel source.
' Export pushes the fields onto a TPD.CoolingTower and records its GUID and object. Serialise
' writes the fields after the base class state.
Option Strict Off
Option Explicit On

Imports System.Drawing.Design
Imports System.ComponentModel

Public Class compCoolingTower
    Inherits compBase

    ''' <summary>
    ''' Supplies the default name and the two sentinel labels. The Conv setters compare user text
    ''' against rm.GetString results, which follow the current UI culture, so a label is recognised
    ''' only as the current language spells it.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Init runs here, so every new instance starts from the defaults. That includes the instance
    ''' built inside Clone, which then overwrites them field by field.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Name = rm.GetString("LBL_CoolingTower")
        Init()
    End Sub
    ''' <summary>
    ''' Browsable(False) keeps ComponentType out of the property grid. The value only identifies
    ''' this component as the CoolingTower kind.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.CoolingTower
        End Get
    End Property

    ''' <summary>
    ''' Temperatures go through Temperature_CfromF, while differences such as the minimum setpoint
    ''' delta and design range go through DeltaT_CfromF, so the two kinds are converted by separate
    ''' functions. DesignWaterFlowRate starts at -1000, the sentinel shown as the
    ''' as-pump-design-flow-rate label. AirWaterFlowRatio starts at a real 1000, not at its -2000
    ''' not-used sentinel.
    ''' </summary>
    Protected Overrides Sub Init()
        FuelSourceField = Nothing
        CoolingSetpointField = Temperature_CfromF(70)
        MinSetpointDeltaTField = DeltaT_CfromF(10)
        AirWaterFlowRatioField = 1000.0#
        MaxAirFlowRateField = 7700.0#
        FanModeTwoFlowRateField = 1540.0#
        ' FanModeTwoRatio and SFP are set through their properties rather than their fields. This
        ' has the same effect, since those setters only store the value.
        FanModeTwoRatio = 0
        SFP = 0.31
        DesignSupplyTempField = Temperature_CfromF(95)
        DesignDeltaTField = DeltaT_CfromF(10)
        DesignExternalWetBulbField = Temperature_CfromF(75)
        DesignWaterFlowRateField = -1000
    End Sub


    ''' <summary>
    ''' Nothing means no fuel source is attached. Clone, Export and Serialise all tolerate that
    ''' state: Clone skips the remap and Export skips the SetFuelSource call.
    ''' </summary>
    Private FuelSourceField As FuelSource = Nothing
    Public Property FuelSource() As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal value As FuelSource)
            FuelSourceField = value
        End Set
    End Property

    Private CoolingSetpointField As Double
    Public Property CoolingSetpoint() As Double
        Get
            Return CoolingSetpointField
        End Get
        Set(ByVal Value As Double)
            CoolingSetpointField = Value
        End Set
    End Property
    ''' <summary>
    ''' Grid-facing text view of CoolingSetpointField. Both directions use converter code 21, the
    ''' same code as the other two temperature fields, with the last two arguments in opposite order
    ''' for formatting and parsing.
    ''' </summary>
    <OurDisplayName("LBL_CoolingSetpoint")>
    Public Property CoolingSetpointConv() As String
        Get
            Return Converter.GetStringByValue(CoolingSetpointField, 21, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 21, -1, 0)
            CoolingSetpointField = v
        End Set
    End Property

    Private MinSetpointDeltaTField As Double
    Public Property MinSetpointDeltaT() As Double
        Get
            Return MinSetpointDeltaTField
        End Get
        Set(ByVal Value As Double)
            MinSetpointDeltaTField = Value
        End Set
    End Property
    ''' <summary>
    ''' Uses converter code 22, shared with DesignDeltaTConv; the display label for this field is
    ''' the minimum approach.
    ''' </summary>
    <OurDisplayName("LBL_MinimumApproach")>
    Public Property MinSetpointDeltaTConv() As String
        Get
            Return Converter.GetStringByValue(MinSetpointDeltaTField, 22, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 22, -1, 0)
            MinSetpointDeltaTField = v
        End Set
    End Property

    Private AirWaterFlowRatioField As Double
    Public Property AirWaterFlowRatio() As Double
        Get
            Return AirWaterFlowRatioField
        End Get
        Set(ByVal Value As Double)
            AirWaterFlowRatioField = Value
        End Set
    End Property

    ''' <summary>
    ''' -2000 is a sentinel for "not used". Choosing the not-used entry in the ValueNotUsedCombo
    ''' editor stores -2000, and the getter then returns the label instead of formatting the number.
    ''' Any other text is parsed with converter code 0.
    ''' </summary>
    <OurDisplayName("LBL_AirFlowWaterFlowRatio"), Editor(GetType(ValueNotUsedCombo), GetType(UITypeEditor))>
    Public Property AirWaterFlowRatioConv() As String
        Get
            If AirWaterFlowRatioField = -2000 Then
                Return rm.GetString("LBL_NotUsed")
            Else
                Return Converter.GetStringByValue(AirWaterFlowRatioField, 0, -1, 0)
            End If
        End Get
        Set(ByVal Value As String)
            If Value = rm.GetString("LBL_NotUsed") Then
                AirWaterFlowRatioField = -2000
            Else
                AirWaterFlowRatioField = Converter.GetValueByString(Value, 0, 0, -1)
            End If
            ' ActiveGrid is checked because no grid may be open. When one is open, it is redrawn
            ' after every set so the displayed text matches the new value.
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If
        End Set
    End Property
    Private MaxAirFlowRateField As Double
    Public Property MaxAirFlowRate() As Double
        Get
            Return MaxAirFlowRateField
        End Get
        Set(ByVal Value As Double)
            MaxAirFlowRateField = Value
        End Set
    End Property
    ''' <summary>
    ''' Converter code 153 is shared by this property, FanModeTwoFlowRateConv and the numeric branch
    ''' of DesignWaterFlowRateConv.
    ''' </summary>
    <OurDisplayName("LBL_MaxAirFlowRate")>
    Public Property MaxAirFlowRateConv() As String
        Get
            Return Converter.GetStringByValue(MaxAirFlowRateField, 153, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 153, -1, 0)
            MaxAirFlowRateField = v
        End Set
    End Property

    Private FanModeTwoFlowRateField As Double
    Public Property FanModeTwoFlowRate() As Double
        Get
            Return FanModeTwoFlowRateField
        End Get
        Set(ByVal Value As Double)
            FanModeTwoFlowRateField = Value
        End Set
    End Property
    <OurDisplayName("LBL_FanModeTwoAirFlowRate")>
    Public Property FanModeTwoFlowRateConv() As String
        Get
            Return Converter.GetStringByValue(FanModeTwoFlowRateField, 153, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 153, -1, 0)
            FanModeTwoFlowRateField = v
        End Set
    End Property

    Private FanModeTwoRatioField As Double
    ''' <summary>
    ''' Has no Conv counterpart, so the grid edits this Double directly with no converter step. SFP
    ''' below follows the same pattern.
    ''' </summary>
    <OurDisplayName("LBL_FanModeTwoRatio")>
    Public Property FanModeTwoRatio() As Double
        Get
            Return FanModeTwoRatioField
        End Get
        Set(ByVal Value As Double)
            FanModeTwoRatioField = Value
        End Set
    End Property

    Private SFPField As Double
    <OurDisplayName("LBL_SFP")>
    Public Property SFP() As Double
        Get
            Return SFPField
        End Get
        Set(ByVal Value As Double)
            SFPField = Value
        End Set
    End Property

    Private DesignSupplyTempField As Double
    Public Property DesignSupplyTemp() As Double
        Get
            Return DesignSupplyTempField
        End Get
        Set(ByVal Value As Double)
            DesignSupplyTempField = Value
        End Set
    End Property
    <OurDisplayName("LBL_DesignWaterTempIntoTower")>
    Public Property DesignSupplyTempConv() As String
        Get
            Return Converter.GetStringByValue(DesignSupplyTempField, 21, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 21, -1, 0)
            DesignSupplyTempField = v
        End Set
    End Property

    Private DesignDeltaTField As Double
    Public Property DesignDeltaT() As Double
        Get
            Return DesignDeltaTField
        End Get
        Set(ByVal Value As Double)
            DesignDeltaTField = Value
        End Set
    End Property
    <OurDisplayName("LBL_DesignRange")>
    Public Property DesignDeltaTConv() As String
        Get
            Return Converter.GetStringByValue(DesignDeltaTField, 22, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 22, -1, 0)
            DesignDeltaTField = v
        End Set
    End Property

    Private DesignExternalWetBulbField As Double
    Public Property DesignExternalWetbulb() As Double
        Get
            Return DesignExternalWetBulbField
        End Get
        Set(ByVal Value As Double)
            DesignExternalWetBulbField = Value
        End Set
    End Property
    <OurDisplayName("LBL_DesignExternalWetBulb")>
    Public Property DesignExternalWetBulbConv() As String
        Get
            Return Converter.GetStringByValue(DesignExternalWetBulbField, 21, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 21, -1, 0)
            DesignExternalWetBulbField = v
        End Set
    End Property

    Private DesignWaterFlowRateField As Double
    Public Property DesignWaterFlowRate() As Double
        Get
            Return DesignWaterFlowRateField
        End Get
        Set(ByVal Value As Double)
            DesignWaterFlowRateField = Value
        End Set
    End Property
    ''' <summary>
    ''' -1000 is a sentinel meaning the flow is taken as the pump design flow rate. For example,
    ''' picking that label in the ValuePumpDFRCombo editor stores -1000, and reading back returns
    ''' the label, not a formatted -1000. Unlike AirWaterFlowRatioConv, this setter does not refresh
    ''' the grid.
    ''' </summary>
    <OurDisplayName("LBL_DesignWaterFlowRate"), Editor(GetType(ValuePumpDFRCombo), GetType(UITypeEditor))>
    Public Property DesignWaterFlowRateConv() As String
        Get
            If DesignWaterFlowRateField = -1000 Then
                Return rm.GetString("LBL_AsPumpDesignFlowRate")
            Else
                Return Converter.GetStringByValue(DesignWaterFlowRateField, 153, 0, -1)
            End If
        End Get
        Set(ByVal Value As String)
            If Value = rm.GetString("LBL_AsPumpDesignFlowRate") Then
                DesignWaterFlowRateField = -1000
            Else
                Dim v As Double
                v = Converter.GetValueByString(Value, 153, -1, 0)
                DesignWaterFlowRateField = v
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the copy by writing backing fields directly, so no setter side effects run. The fuel
    ''' source is swapped for the one srcs pairs with it. srcs must contain the original as a key,
    ''' otherwise the Dictionary indexer throws KeyNotFoundException.
    ''' </summary>
    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim ct As New compCoolingTower
        ct.Name = Name
        ct.GroupType = GroupType
        If FuelSourceField IsNot Nothing Then
            ct.FuelSourceField = srcs(FuelSourceField)
        End If

        ct.AirWaterFlowRatioField = AirWaterFlowRatioField
        ct.CoolingSetpointField = CoolingSetpointField
        ct.DesignDeltaTField = DesignDeltaTField
        ct.DesignExternalWetBulbField = DesignExternalWetBulbField
        ct.DesignSupplyTempField = DesignSupplyTempField
        ct.DesignWaterFlowRateField = DesignWaterFlowRateField
        ct.FanModeTwoFlowRateField = FanModeTwoFlowRateField
        ct.FanModeTwoRatioField = FanModeTwoRatioField
        ct.MaxAirFlowRateField = MaxAirFlowRateField
        ct.MinSetpointDeltaTField = MinSetpointDeltaTField
        ct.SFPField = SFPField
        Return ct
    End Function


    ''' <summary>
    ''' When bAdd is True, obj must be a TPD.PlantRoom and a new tower is added to it. Otherwise obj
    ''' must be an existing TPD.CoolingTower, which is updated in place. A wrong type makes
    ''' DirectCast throw InvalidCastException.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim coolingTower As TPD.CoolingTower
        If bAdd Then
            coolingTower = (DirectCast(obj, TPD.PlantRoom)).AddCoolingTower
        Else
            coolingTower = DirectCast(obj, TPD.CoolingTower)
            Dim oPlant As TPD.PlantRoom = coolingTower.GetPlantRoom()
        End If
        coolingTower.Name = Name
        ' FixedDesignCondition is forced to True on every export, whatever the tower held before.
        coolingTower.FixedDesignCondition = True
        coolingTower.Setpoint.Value = CoolingSetpointField
        coolingTower.MinSetPDeltaT = MinSetpointDeltaTField
        ' Sentinels pass through as raw numbers: -2000 here and -1000 for DesignWaterFlowRate
        ' below. The TPD object receives the number, not the label.
        coolingTower.AirWaterFlowRatio = AirWaterFlowRatioField
        ' MaxAirFlowRate is a sized variable. Its type is set to tpdUser alongside the value, so
        ' it is exported as a user-entered figure.
        coolingTower.MaxAirFlowRate.Type = TPD.tpdSizedVariable.tpdUser
        coolingTower.MaxAirFlowRate.Value = MaxAirFlowRateField
        ' The fan mode two flow rate is written to the TPD MinAirFlowRate property; the names
        ' differ between the two sides.
        coolingTower.MinAirFlowRate = FanModeTwoFlowRateField
        coolingTower.FanMode2Ratio = FanModeTwoRatioField
        coolingTower.FanSFP.Value = SFPField
        coolingTower.DesignSupplyTemp = DesignSupplyTempField
        coolingTower.DesignDeltaT = DesignDeltaTField
        coolingTower.DesignExternalWetbulb = DesignExternalWetBulbField
        coolingTower.DesignWaterFlowRate = DesignWaterFlowRateField
        ' Passes the fuel source's own TPDObject, so that fuel source's TPD object has to exist by
        ' the time this runs.
        If Me.FuelSource IsNot Nothing Then
            coolingTower.SetFuelSource(1, Me.FuelSource.TPDObject)
        End If
        ' Storing the GUID and the exported object links this component to the TPD tower it wrote.
        GUID = coolingTower.GUID()
        TPDObject = coolingTower
        Return coolingTower
    End Function
    ''' <summary>
    ''' A method form of the FuelSource setter. It exists because AddressOf in Serialise needs a
    ''' method; a property cannot be passed as a delegate.
    ''' </summary>
    Public Sub SetFuelSource(ByVal y As FuelSource)
        FuelSourceField = y
    End Sub

    ''' <summary>
    ''' Base state is written first. The fuel source is then stored as an index into
    ''' TheProject.Plantroom.FuelSources, with SetFuelSource as the assigning delegate, rather than
    ''' as an object. Each string key ties a field to its XML entry, so renaming a key changes what
    ''' is written.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.SerialiseIndex(Of FuelSource)("FuelSource", TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("DesignSupplyTemp", DesignSupplyTempField)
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
    End Sub

End Class

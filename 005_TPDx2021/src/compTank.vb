''' <summary>
''' Models a storage tank in a plant-room circuit and writes it to an engine tank. It holds
''' insulation, volume, height, ambient-temperature and pressure-drop settings, plus a top port and
''' a bottom port. Each numeric setting has a hidden Double property and a visible string twin; the
''' twin converts through tpdxGlobals.Converter for the property grid. Export must run before either
''' result getter, because it stores the engine tank in TPDObject and the getters read it from
''' there. When the heat-loss method is Sized, Export turns the design heat loss into a loss per
''' degree against a fixed 60 setpoint.
''' </summary>
Public Class compTank
    Inherits plantCompBase
    '********************************************************************************************
    'TPD2_06
    '********************************************************************************************
    Private DescriptionField As String = ""
    ''' <summary>
    ''' Backing fields for the numeric settings. The Double properties and the converted string
    ''' properties both write straight into these, so neither path checks the range of a value.
    ''' </summary>
    Private InsulationConductivityField As Double = 0, InsulationThicknessField As Double = 0, DesignPressureDropTankField As Double = 0, VolumeField As Double = 0, HeightField As Double = 0, AmbientTemperatureOutsideTankField As Double = 0
    ''' <summary>
    ''' Stored as a raw Integer and cast to tpdxEnums.TankInsulationSizeType only when read, so
    ''' Clone and Serialise copy the bare number.
    ''' </summary>
    Private InsulationSizeTypeField As Integer
    ''' <summary>
    ''' The design heat loss. Export only uses it when the size type is Sized, dividing it by the
    ''' setpoint-to-ambient difference.
    ''' </summary>
    Private HeatLossForInsulationSizingField As Double = 0
    Private TopPortField As compPort = Nothing, BottomPortField As compPort = Nothing
    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        Init()
    End Sub
    ''' <summary>
    ''' Sets the defaults for a new tank and creates both ports with this tank as their parent. The
    ''' constructor calls it, so a clone also gets these defaults before Clone overwrites them.
    ''' </summary>
    Protected Overrides Sub Init()
        InsulationConductivity = 0.03
        InsulationThickness = 80
        DesignPressureDropTank = 25
        Volume = 1000
        Height = 2
        AmbientTemperatureOutsideTank = 21
        ' The ports must exist before the lines below set Efficiency and PressureDrop through
        ' TopPort and BottomPort, which would otherwise return Nothing.
        TopPortField = New compPort(Me)
        BottomPortField = New compPort(Me)
        TopPort.Efficiency = 1
        TopPort.PressureDrop = 25
        BottomPort.Efficiency = 1
        BottomPort.PressureDrop = 25
        Name = tpdxGlobals.RM.GetString("LBL_Tank")
        InsulationSizeTypeField = 1
        ' Starting at 0 means a Sized export sends a defined heat loss of zero until the user
        ' enters a value.
        HeatLossForInsulationSizingField = 0
    End Sub
    ''' <summary>
    ''' Tanks need no special initialisation, so every InitType keeps the defaults set by Init.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
    End Sub
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Tank
        End Get
    End Property
    <System.ComponentModel.Browsable(False)>
    Public Property Description() As String
        Get
            Return DescriptionField
        End Get
        Set(ByVal Value As String)
            DescriptionField = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Overloads Property InsulationSizeType() As tpdxEnums.TankInsulationSizeType
        Get
            Return CType(InsulationSizeTypeField, tpdxEnums.TankInsulationSizeType)
        End Get
        Set(ByVal Value As tpdxEnums.TankInsulationSizeType)
            InsulationSizeTypeField = Value
            ' Refreshes the active grid so it redraws the text shown by InsulationSizeTypeDisplay,
            ' which depends on this value.
            If tpdxGlobals.ActiveGrid IsNot Nothing Then tpdxGlobals.ActiveGrid.Refresh()
        End Set
    End Property
    <OurDisplayName("LBL_HeatLossMethod")>
    <System.ComponentModel.Editor(GetType(TankInsulationSizeTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Overloads Property InsulationSizeTypeDisplay() As String
        Get
            ' Any size type other than Sized or Value produces an empty string.
            Dim s As String = ""
            Select Case InsulationSizeType
                Case tpdxEnums.TankInsulationSizeType.Sized
                    s = tpdxGlobals.RM.GetString("LBL_SpecifyLossRate")
                Case tpdxEnums.TankInsulationSizeType.Value
                    s = tpdxGlobals.RM.GetString("LBL_SpecifyInsulation")
            End Select
            Return s
        End Get
        Set(ByVal value As String)
            ' Matching is against the localized labels, so other text, such as a label from
            ' another language, leaves the size type unchanged.
            If value = tpdxGlobals.RM.GetString("LBL_SpecifyLossRate") Then
                InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized
            ElseIf value = tpdxGlobals.RM.GetString("LBL_SpecifyInsulation") Then
                InsulationSizeType = tpdxEnums.TankInsulationSizeType.Value
            End If
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Overloads Property HeatLossForInsulationSizing() As Double
        Get
            Return HeatLossForInsulationSizingField
        End Get
        Set(ByVal Value As Double)
            HeatLossForInsulationSizingField = Value
        End Set
    End Property
    <OurDisplayName("LBL_DesignHeatLoss")>
    Public Property DesignHeatLossConv() As String
        Get
            ' Shows the stored Double as text through the shared converter. The setter parses with
            ' the same code 53, so reading and writing use the same unit.
            Return tpdxGlobals.Converter.GetStringByValue(HeatLossForInsulationSizingField, 53, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(Value, 53, -1, 0)
            ' Writes the field directly rather than through HeatLossForInsulationSizing. The Conv
            ' setters below follow the same pattern with their own converter codes.
            HeatLossForInsulationSizingField = d
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Overloads Property InsulationConductivity() As Double
        Get
            Return InsulationConductivityField
        End Get
        Set(ByVal Value As Double)
            InsulationConductivityField = Value
        End Set
    End Property
    <OurDisplayName("LBL_InsulationConductivity")>
    Public Property InsulationConductivityConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(InsulationConductivityField, 132, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(Value, 132, -1, 0)
            InsulationConductivityField = d
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Overloads Property InsulationThickness() As Double
        Get
            Return InsulationThicknessField
        End Get
        Set(ByVal Value As Double)
            InsulationThicknessField = Value
        End Set
    End Property
    <OurDisplayName("LBL_InsulationThickness")>
    Public Property InsulationThicknessConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(InsulationThicknessField, 11, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(Value, 11, -1, 0)
            InsulationThicknessField = d
        End Set
    End Property
    ''' <summary>
    ''' Hidden and read-only in the grid. Only Init (25) and Clone set it, and Export sends it as
    ''' the tank's third design pressure drop.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    <OurDisplayName("LBL_DesignPressureDopTankKPA")>
    Public Property DesignPressureDropTank() As Double
        Get
            Return DesignPressureDropTankField
        End Get
        Set(ByVal Value As Double)
            DesignPressureDropTankField = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Overloads Property Volume() As Double
        Get
            Return VolumeField
        End Get
        Set(ByVal Value As Double)
            VolumeField = Value
        End Set
    End Property
    <OurDisplayName("LBL_Volume")>
    Public Property VolumeConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(VolumeField, 83, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(Value, 83, -1, 0)
            VolumeField = d
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Overloads Property Height() As Double
        Get
            Return HeightField
        End Get
        Set(ByVal Value As Double)
            HeightField = Value
        End Set
    End Property
    <OurDisplayName("LBL_Height")>
    Public Property HeightConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(HeightField, 12, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(Value, 12, -1, 0)
            HeightField = d
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    <OurDisplayName("LBL_AmbientTemperatureOutsideTankdegC")>
    Public Property AmbientTemperatureOutsideTank() As Double
        Get
            Return AmbientTemperatureOutsideTankField
        End Get
        Set(ByVal Value As Double)
            AmbientTemperatureOutsideTankField = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    <OurDisplayName("LBL_TopPort")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property TopPort() As compPort
        Get
            Return TopPortField
        End Get
        Set(ByVal Value As compPort)
            TopPortField = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    <OurDisplayName("LBL_BottomPort")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property BottomPort() As compPort
        Get
            Return BottomPortField
        End Get
        Set(ByVal Value As compPort)
            BottomPortField = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds a new tank, whose Init creates default ports, and then overwrites every setting with
    ''' this tank's values. The GUID is copied too, so the clone carries the same identity.
    ''' </summary>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim c As New compTank(parent)
        c.AmbientTemperatureOutsideTank = AmbientTemperatureOutsideTank
        c.BottomPort = BottomPort.Clone
        c.Description = Description
        c.DesignPressureDropTank = DesignPressureDropTank
        c.GroupType = GroupType
        c.GUID = GUID
        c.Height = Height
        c.InsulationConductivity = InsulationConductivity
        c.InsulationThickness = InsulationThickness
        c.Name = Name
        c.TopPort = TopPort.Clone
        c.Volume = Volume
        ' Copies the private fields directly, which skips the InsulationSizeType setter and its
        ' grid refresh.
        c.InsulationSizeTypeField = Me.InsulationSizeTypeField
        c.HeatLossForInsulationSizingField = Me.HeatLossForInsulationSizingField
        ' Re-parents the cloned ports after all other assignments, so their Parent is the new tank
        ' whatever compPort.Clone set.
        c.TopPort.Parent = c
        c.BottomPort.Parent = c
        Return c
    End Function

    ''' <summary>
    ''' Writes this tank to the engine. When bAdd is True it adds a new tank to the plant room
    ''' passed in obj; otherwise it fills the engine tank passed in obj. Either way obj must be of
    ''' the type its cast expects.
    ''' </summary>
    Public Overrides Function [Export](ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim t As TPD.Tank

        If bAdd = True Then
            'Add the appropriate TPD comp to the Circuit
            t = CType(obj, TPD.IPlantRoom).AddTank
        Else
            'use the existing comp
            t = CType(obj, TPD.Tank)
        End If

        ' The setpoint is fixed at 60, the same value InsCondFromHeatLoss uses. The Sized
        ' conversion below depends on it.
        Dim tankSetpoint As Single = 60

        t.Name = Name
        CType(t, TPD.ITank).AmbTemp.Value = AmbientTemperatureOutsideTank
        CType(t, TPD.ITank).Height = Height
        CType(t, TPD.ITank).InsConductivity = InsulationConductivity
        CType(t, TPD.ITank).InsThickness = InsulationThickness
        CType(t, TPD.ITank).Volume = Volume
        ' The top port, bottom port and tank body map to design pressure drops 1, 2 and 3. The two
        ' port efficiencies map to heat-exchanger efficiencies 1 and 2.
        CType(t, TPD.ITank).DesignPressureDrop1 = TopPort.PressureDrop
        CType(t, TPD.ITank).DesignPressureDrop2 = BottomPort.PressureDrop
        CType(t, TPD.ITank).DesignPressureDrop3 = DesignPressureDropTank
        CType(t, TPD.ITank).HeatExEff1 = TopPort.Efficiency
        CType(t, TPD.ITank).HeatExEff2 = BottomPort.Efficiency
        CType(t, TPD.ITank).Setpoint.Value = tankSetpoint

        ' For any other size type, Flags and DefinedHeatLoss are not written and keep whatever the
        ' engine tank already had.
        If InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
            CType(t, TPD.ITank).Flags = 2
            ' Example: a heat loss of 1000 with ambient 21 gives tempDiff 39 and DefinedHeatLoss
            ' of about 25.64. An ambient of 60 makes the divisor zero, giving Infinity, or NaN
            ' when the loss is also zero.
            Dim tempDiff As Single = tankSetpoint - AmbientTemperatureOutsideTank
            'DefinedHearLoss = Heat Loss / Temperature difference between tank and ambient
            CType(t, TPD.ITank).DefinedHeatLoss = HeatLossForInsulationSizing / tempDiff
        End If

        ' Replaces the local GUID with the engine's GUID. TPDObject keeps the tank so
        ' GetResultTemperatures and GetResultStorageLoss can query it later.
        GUID = t.GUID

        TPDObject = t

        Return t
    End Function
    ''' <summary>
    ''' Works the heat-loss relation backwards into an insulation conductivity. inputLossFactor
    ''' cancels out, so the result equals 0.05 / (1 / heatLossFactor - 0.600025). Example with
    ''' Volume 1000, Height 2, ambient 21 and a heat loss of 100: surface is about 6.013,
    ''' heatLossFactor about 0.4264, its inverse about 2.345, and the result about 0.0287. A heat
    ''' loss of 0 makes the inverse Infinity, so the result is 0.
    ''' </summary>
    Private Function InsCondFromHeatLoss() As Double
        Dim tankSetpoint As Double = 60
        Dim tempDiff As Double = tankSetpoint - AmbientTemperatureOutsideTank
        Dim surface As Double = TankSurfaceArea()
        Dim inputLossFactor As Double = 0.03
        Dim heatLossFactor As Double = HeatLossForInsulationSizingField / (tempDiff * surface)
        'just reverse the original calculation
        Dim inner As Double = (1 / heatLossFactor - 0.4 - 2.493765586034913E-05 - 0.2) * inputLossFactor 'these are their thermal resistances and they;re hardcoded
        Return inputLossFactor / inner * 0.05
    End Function
    ''' <summary>
    ''' lidArea is the cross-section (lid) area: 0.001 * Volume divided by
    ''' Height. Example: Volume 1000 and Height 2 give a lid of 0.5, a radius of about 0.399, a side
    ''' of about 5.013, and a total of about 6.013. A Height of 0 gives Infinity.
    ''' </summary>
    Private Function TankSurfaceArea() As Double
        'assuming circular cross sectional tank
        'Surface area of a cylinder = lid area         side area
        'PI * r^2 + PI * r ^ 2    +   PI * r * height * 2
        Dim lidArea As Double = 0.001 * Volume / Height
        Dim radius As Double = Math.Sqrt(lidArea / Math.PI)
        Dim sideArea As Double = Math.PI * radius * 2 * Height 'both sides of cylinder
        Return lidArea + lidArea + sideArea
    End Function

    ''' <summary>
    ''' Reads annual results from the engine tank that Export stored. If Export has not run,
    ''' TPDObject is unset and the call on the cast result throws.
    ''' </summary>
    Public Function GetResultTemperatures()
        Dim res As System.Array = CType(TPDObject, TPD.Tank).GetResultsData(TPD.tpdResultsPeriod.ResultsPeriodAnnual, TPD.tpdCombinerType.CombinerTypeNone, 4, 1, 8760)

        Return New TPDx2021.ResultContainer(Me, ResultCategoryType.TankTemperature, Nothing, res)
    End Function

    ''' <summary>
    ''' Runs the same query as GetResultTemperatures with a different result selector and tags the
    ''' container as storage loss.
    ''' </summary>
    Public Function GetResultStorageLoss()
        Dim res As System.Array = CType(TPDObject, TPD.Tank).GetResultsData(TPD.tpdResultsPeriod.ResultsPeriodAnnual, TPD.tpdCombinerType.CombinerTypeNone, 5, 1, 8760)

        Return New TPDx2021.ResultContainer(Me, ResultCategoryType.TankStorageLoss, Nothing, res)
    End Function

    ''' <summary>
    ''' Writes the base fields first, then this tank's fields under fixed key names that a reader
    ''' must match. The size type is written as its raw Integer.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Description", DescriptionField)
        node.Serialise("InsulationConductivity", InsulationConductivityField)
        node.Serialise("InsulationThickness", InsulationThicknessField)
        node.Serialise("DesignPressureDropTank", DesignPressureDropTankField)
        node.Serialise("Volume", VolumeField)
        node.Serialise("Height", HeightField)
        node.Serialise("AmbientTemperatureOutsideTank", AmbientTemperatureOutsideTankField)
        ' Ports go through the generic overload with this tank supplied as an argument, matching
        ' how Init constructs them with compPort(Me).
        node.Serialise(Of compPort)("TopPort", TopPortField, New Object() {Me})
        node.Serialise(Of compPort)("BottomPort", BottomPortField, New Object() {Me})
        node.Serialise("InsulationSizeType", InsulationSizeTypeField)
        node.Serialise("HeatLossForInsulationSizing", HeatLossForInsulationSizingField)
    End Sub
End Class

' Models a hot-water storage tank in the plant room: its insulation, size, ambient temperature and
' pressure drops, plus a top port and a bottom port that it owns. Init fills in defaults and
' creates both ports with the tank as their parent. The string Conv properties let the property
' grid edit the hidden numeric fields through Converter. Export writes the values to an engine
' Tank and keeps that engine object, which the two result methods read back, so Export must run
' before either result call.
Imports System.ComponentModel

Public Class compTank
    Inherits compBase
    Dim DescriptionField As String = ""
    Dim InsulationConductivityField As Double = 0
    Dim InsulationThicknessField As Double = 0
    Dim DesignPressureDropTankField As Double = 0
    Dim VolumeField As Double = 0
    Dim HeightField As Double = 0
    Dim AmbientTemperatureOutsideTankField As Double = 0
    Dim TopPortField As compPort = Nothing
    Dim BottomPortField As compPort = Nothing
    Dim rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
        Init()
    End Sub

    ''' <summary>
    ''' Runs from the constructor after the base constructor. The thickness default works out to 80.
    ''' Both ports start with efficiency 1 and pressure drop 25, which matches the tank's own
    ''' default drop.
    ''' </summary>
    Protected Overrides Sub Init()
        InsulationConductivity = 0.03
        InsulationThickness = 0.08 * 1000
        DesignPressureDropTank = 25
        Volume = 1000
        Height = 2
        AmbientTemperatureOutsideTank = 21
        ' Each port is created with Me so it belongs to this tank. Clone later points copied ports
        ' at the new tank.
        TopPortField = New compPort(Me)
        BottomPortField = New compPort(Me)
        TopPort.Efficiency = 1
        TopPort.PressureDrop = 25
        BottomPort.Efficiency = 1
        BottomPort.PressureDrop = 25

        Name = rm.GetString("LBL_Tank")
    End Sub

    ''' <summary>
    ''' Tanks have no special initialisation, so every init type leaves the defaults untouched.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
    End Sub

    <Browsable(False)> Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Tank
        End Get
    End Property

    <Browsable(False)> Public Property Description As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property

    <Browsable(False)> Public Property InsulationConductivity As Double
        Get
            Return InsulationConductivityField
        End Get
        Set(value As Double)
            InsulationConductivityField = value
        End Set
    End Property

    ''' <summary>
    ''' The grid shows this in place of the hidden numeric property. Getter and setter pass the same
    ''' code, 132, and the setter stores the parsed value straight into the field with no range
    ''' check. The thickness, volume and height properties follow the same pattern with codes 11, 83
    ''' and 12.
    ''' </summary>
    <OurDisplayName("LBL_InsulationConductivity")> Public Property InsulationConductivityConv As String
        Get
            Return Converter.GetStringByValue(InsulationConductivityField, 132, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 132, -1, 0)
            InsulationConductivityField = d
        End Set
    End Property

    <Browsable(False)> Public Property InsulationThickness As Double
        Get
            Return InsulationThicknessField
        End Get
        Set(value As Double)
            InsulationThicknessField = value
        End Set
    End Property

    <OurDisplayName("LBL_InsulationThickness")> Public Property InsulationThicknessConv As String
        Get
            Return Converter.GetStringByValue(InsulationThicknessField, 11, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 11, -1, 0)
            InsulationThicknessField = d
        End Set
    End Property

    ''' <summary>
    ''' Hidden and read-only in the grid. In this class only Init and Clone set it, and Export sends
    ''' it as the third design pressure drop.
    ''' </summary>
    <Browsable(False), [ReadOnly](True), OurDisplayName("LBL_DesignPressureDopTankKPA")> Public Property DesignPressureDropTank As Double
        Get
            Return DesignPressureDropTankField
        End Get
        Set(value As Double)
            DesignPressureDropTankField = value
        End Set
    End Property

    <Browsable(False)> Public Property Volume As Double
        Get
            Return VolumeField
        End Get
        Set(value As Double)
            VolumeField = value
        End Set
    End Property
    <OurDisplayName("LBL_Volume")> Public Property VolumeConv As String
        Get
            Return Converter.GetStringByValue(VolumeField, 83, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 83, -1, 0)
            VolumeField = d
        End Set
    End Property

    <Browsable(False)> Public Property Height As Double
        Get
            Return HeightField
        End Get
        Set(value As Double)
            HeightField = value
        End Set
    End Property
    <OurDisplayName("LBL_Height")> Public Property HeightConv As String
        Get
            Return Converter.GetStringByValue(HeightField, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 12, -1, 0)
            HeightField = d
        End Set
    End Property

    <Browsable(False), OurDisplayName("LBL_AmbientTemperatureOutsideTankdegC")> Public Property AmbientTemperatureOutsideTank As Double
        Get
            Return AmbientTemperatureOutsideTankField
        End Get
        Set(value As Double)
            AmbientTemperatureOutsideTankField = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any compPort. Clone and Export read its members, so it must not be
    ''' Nothing when they run.
    ''' </summary>
    <Browsable(False), OurDisplayName("LBL_TopPort"), [ReadOnly](True)> Public Property TopPort As compPort
        Get
            Return TopPortField
        End Get
        Set(value As compPort)
            TopPortField = value
        End Set
    End Property

    <Browsable(False), OurDisplayName("LBL_BottomPort"), [ReadOnly](True)> Public Property BottomPort As compPort
        Get
            Return BottomPortField
        End Get
        Set(value As compPort)
            BottomPortField = value
        End Set
    End Property

    ''' <summary>
    ''' A tank refers to no system, source, condition or group, so the mapping parameters go unused.
    ''' The new tank's constructor builds default ports, and these are replaced with clones of this
    ''' tank's ports. The GUID is copied, so the copy carries the same identifier until it is
    ''' exported.
    ''' </summary>
    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim o As New compTank

        o.AmbientTemperatureOutsideTank = AmbientTemperatureOutsideTank
        o.BottomPort = BottomPort.Clone
        o.Description = Description
        o.DesignPressureDropTank = DesignPressureDropTank
        o.GroupType = GroupType
        o.GUID = GUID
        o.Height = Height
        o.InsulationConductivity = InsulationConductivity
        o.InsulationThickness = InsulationThickness
        o.Name = Name
        o.TopPort = TopPort.Clone
        o.Volume = Volume
        ' Reassigned after cloning so the copied ports belong to the new tank and not to whatever
        ' parent the port clone carried.
        o.TopPort.Parent = o
        o.BottomPort.Parent = o

        Return o
    End Function

    ''' <summary>
    ''' When bAdd is true, obj must be an IPlantRoom and a new tank is added to it. Otherwise obj is
    ''' taken as an existing engine tank and is updated in place.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim ptank As TPD.Tank
        If bAdd Then
            ptank = CType(obj, TPD.IPlantRoom).AddTank()
        Else
            ptank = obj
        End If
        ptank.Name = Name

        ptank.AmbTemp.Value = AmbientTemperatureOutsideTank
        ptank.Height = Height
        ptank.InsConductivity = InsulationConductivity
        ptank.InsThickness = InsulationThickness
        ptank.Volume = Volume
        ' Values map by position: top port to index 1, bottom port to index 2 and the tank's own
        ' drop to index 3. The efficiencies follow the same top-1, bottom-2 order.
        ptank.DesignPressureDrop1 = TopPort.PressureDrop
        ptank.DesignPressureDrop2 = BottomPort.PressureDrop
        ptank.DesignPressureDrop3 = DesignPressureDropTank
        ptank.HeatExEff1 = TopPort.Efficiency
        ptank.HeatExEff2 = BottomPort.Efficiency
        ' The setpoint is fixed at 60 on every export, and no property of this class changes it.
        ptank.Setpoint.Value = 60

        ' The engine GUID replaces the local one, and the engine object is stored for the result
        ' methods to cast back to a Tank.
        GUID = ptank.GUID
        TPDObject = ptank

        Return ptank
    End Function

    ''' <summary>
    ''' Both result methods request all data, summed, over the range 1 to 8760. They differ only in
    ''' the result index, 4 here and 5 for storage loss. TPDObject must already hold a Tank from
    ''' Export, or the cast fails.
    ''' </summary>
    Public Function GetResultTemperatures()
        Dim res As Array = CType(TPDObject, TPD.Tank).GetResultsData(TPD.tpdResultsPeriod.tpdAllData, TPD.tpdCombinerType.tpdSum, 4, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.TankTemperature, Nothing, res)
    End Function

    Public Function GetResultStorageLoss()
        Dim res As Array = CType(TPDObject, TPD.Tank).GetResultsData(TPD.tpdResultsPeriod.tpdAllData, TPD.tpdCombinerType.tpdSum, 5, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.TankStorageLoss, Nothing, res)
    End Function

    ''' <summary>
    ''' Base fields are written first, then each field under its own name. These names are the
    ''' stored keys, so renaming one changes the saved format. Ports are written as nested compPort
    ''' objects.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Description", DescriptionField)
        node.Serialise("InsulationConductivity", InsulationConductivityField)
        node.Serialise("InsulationThickness", InsulationThicknessField)
        node.Serialise("DesignPressureDropTank", DesignPressureDropTankField)
        node.Serialise("Volume", VolumeField)
        node.Serialise("Height", HeightField)
        node.Serialise("AmbientTemperatureOutsideTank", AmbientTemperatureOutsideTankField)
        node.Serialise(Of compPort)("TopPort", TopPortField)
        node.Serialise(Of compPort)("BottomPort", BottomPortField)
    End Sub
End Class

' Holds the ground, pipe and trench settings of a slinky coil component and carries them to a
' property grid, a TPD plant room object and an XML project node. Each setting is a private Double
' with a raw property. All except GroundSolarReflectance also have a Conv string property that the
' grid edits, which formats and parses through Converter with a numeric code. The constructor
' names the component and calls Init for defaults. Clone copies through the public properties,
' Export writes the fields onto a TPD.SlinkyCoil and records its GUID and object, and Serialise
' writes them after the base class state.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Public Class compSlinky
    Inherits compBase

    ''' <summary>
    ''' Used here only for the localised default name set in the constructor.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Init runs inside the constructor, so the New compSlinky in Clone starts with defaults before
    ''' its object initializer overwrites every setting.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Name = rm.GetString("LBL_SlinkyCoil")
        Init()
    End Sub

    ''' <summary>
    ''' Browsable(False) hides ComponentType from the property grid. The value only marks this
    ''' component as the Slinky kind.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Slinky
        End Get
    End Property

    ''' <summary>
    ''' Defaults are stored exactly as written, with no conversion helper applied. Converter is
    ''' called only when a Conv property is read or written. GroundSolarReflectanceField is assigned
    ''' here even though it is declared at the end of the class; declaration order does not matter
    ''' for fields.
    ''' </summary>
    Protected Overrides Sub Init()
        GroundSolarReflectanceField = 0.18
        GroundThermalConductivityField = 0.7
        GroundHeatCapacityField = 1840
        GroundDensityField = 1280.0#
        PipeInsideDiameterField = 0.024
        PipeOutsideDiameterField = 0.034
        PipeThermalConductivityField = 0.35
        LoopPitchField = 0.4
        LoopWidthField = 0.8
        TrenchLengthField = 50.0#
        TrenchDepthField = 1.0#
    End Sub
    ''' <summary>
    ''' Shares converter code 132 with PipeThermalConductivity, so both conductivities are formatted
    ''' and parsed the same way.
    ''' </summary>
    Private GroundThermalConductivityField As Double
    Public Property GroundThermalConductivity() As Double
        Get
            Return GroundThermalConductivityField
        End Get
        Set(ByVal Value As Double)
            GroundThermalConductivityField = Value
        End Set
    End Property
    ''' <summary>
    ''' Text view for the grid. The getter passes 0, -1 and the setter -1, 0 as the last two
    ''' Converter arguments, the same pattern every Conv property in this class uses.
    ''' </summary>
    <OurDisplayName("LBL_GroundThermalConductivity")>
    Public Property GroundThermalConductivityConv() As String
        Get
            Return Converter.GetStringByValue(GroundThermalConductivityField, 132, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 132, -1, 0)
            GroundThermalConductivityField = v
        End Set
    End Property
    ''' <summary>
    ''' The only setting that uses converter code 133.
    ''' </summary>
    Private GroundHeatCapacityField As Double
    Public Property GroundHeatCapacity() As Double
        Get
            Return GroundHeatCapacityField
        End Get
        Set(ByVal Value As Double)
            GroundHeatCapacityField = Value
        End Set
    End Property
    <OurDisplayName("LBL_GroundHeatCapacity")>
    Public Property GroundHeatCapacityConv() As String
        Get
            Return Converter.GetStringByValue(GroundHeatCapacityField, 133, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 133, -1, 0)
            GroundHeatCapacityField = v
        End Set
    End Property
    ''' <summary>
    ''' The only setting that uses converter code 91.
    ''' </summary>
    Private GroundDensityField As Double
    Public Property GroundDensity() As Double
        Get
            Return GroundDensityField
        End Get
        Set(ByVal Value As Double)
            GroundDensityField = Value
        End Set
    End Property
    <OurDisplayName("LBL_GroundDensity")>
    Public Property GroundDensityConv() As String
        Get
            Return Converter.GetStringByValue(GroundDensityField, 91, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 91, -1, 0)
            GroundDensityField = v
        End Set
    End Property
    ''' <summary>
    ''' Has no Conv pair, so the grid edits this Double directly. Its backing field sits at the
    ''' bottom of the class.
    ''' </summary>
    <OurDisplayName("LBL_GroundSolarReflectance")>
    Public Property GroundSolarReflectance() As Double
        Get
            Return GroundSolarReflectanceField
        End Get
        Set(ByVal Value As Double)
            GroundSolarReflectanceField = Value
        End Set
    End Property

    ''' <summary>
    ''' The defaults of 0.024 inside and 0.034 outside leave the outside diameter the larger of the
    ''' two.
    ''' </summary>
    Private PipeInsideDiameterField As Double
    Public Property PipeInsideDiameter() As Double
        Get
            Return PipeInsideDiameterField
        End Get
        Set(ByVal Value As Double)
            PipeInsideDiameterField = Value
        End Set
    End Property
    ''' <summary>
    ''' Converter code 12 is shared by both pipe diameters, loop pitch, loop width, trench length
    ''' and trench depth.
    ''' </summary>
    <OurDisplayName("LBL_PipeInsideDiameter")>
    Public Property PipeInsideDiameterConv() As String
        Get
            Return Converter.GetStringByValue(PipeInsideDiameterField, 12, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 12, -1, 0)
            PipeInsideDiameterField = v
        End Set
    End Property
    Private PipeOutsideDiameterField As Double
    Public Property PipeOutsideDiameter() As Double
        Get
            Return PipeOutsideDiameterField
        End Get
        Set(ByVal Value As Double)
            PipeOutsideDiameterField = Value
        End Set
    End Property
    <OurDisplayName("LBL_PipeOutsideDiameter")>
    Public Property PipeOutsideDiameterConv() As String
        Get
            Return Converter.GetStringByValue(PipeOutsideDiameterField, 12, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 12, -1, 0)
            PipeOutsideDiameterField = v
        End Set
    End Property
    Private PipeThermalConductivityField As Double
    Public Property PipeThermalConductivity() As Double
        Get
            Return PipeThermalConductivityField
        End Get
        Set(ByVal Value As Double)
            PipeThermalConductivityField = Value
        End Set
    End Property
    <OurDisplayName("LBL_PipeThermalConductivity")>
    Public Property PipeThermalConductivityConv() As String
        Get
            Return Converter.GetStringByValue(PipeThermalConductivityField, 132, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 132, -1, 0)
            PipeThermalConductivityField = v
        End Set
    End Property

    ''' <summary>
    ''' Read by Clone through the LoopPitch property and by Export and Serialise through this field
    ''' directly.
    ''' </summary>
    Private LoopPitchField As Double
    Public Property LoopPitch() As Double
        Get
            Return LoopPitchField
        End Get
        Set(ByVal Value As Double)
            LoopPitchField = Value
        End Set
    End Property
    <OurDisplayName("LBL_LoopPitch")>
    Public Property LoopPitchConv() As String
        Get
            Return Converter.GetStringByValue(LoopPitchField, 12, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 12, -1, 0)
            LoopPitchField = v
        End Set
    End Property
    Private LoopWidthField As Double
    Public Property LoopWidth() As Double
        Get
            Return LoopWidthField
        End Get
        Set(ByVal Value As Double)
            LoopWidthField = Value
        End Set
    End Property
    <OurDisplayName("LBL_LoopWidth")>
    Public Property LoopWidthConv() As String
        Get
            Return Converter.GetStringByValue(LoopWidthField, 12, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 12, -1, 0)
            LoopWidthField = v
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 50.0 in Init and is written to the TPD object's TrenchLength in Export.
    ''' </summary>
    Private TrenchLengthField As Double
    Public Property TrenchLength() As Double
        Get
            Return TrenchLengthField
        End Get
        Set(ByVal Value As Double)
            TrenchLengthField = Value
        End Set
    End Property
    <OurDisplayName("LBL_TrenchLength")>
    Public Property TrenchLengthConv() As String
        Get
            Return Converter.GetStringByValue(TrenchLengthField, 12, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 12, -1, 0)
            TrenchLengthField = v
        End Set
    End Property
    Private TrenchDepthField As Double
    Public Property TrenchDepth() As Double
        Get
            Return TrenchDepthField
        End Get
        Set(ByVal Value As Double)
            TrenchDepthField = Value
        End Set
    End Property
    <OurDisplayName("LBL_TrenchDepth")>
    Public Property TrenchDepthConv() As String
        Get
            Return Converter.GetStringByValue(TrenchDepthField, 12, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double
            v = Converter.GetValueByString(Value, 12, -1, 0)
            TrenchDepthField = v
        End Set
    End Property

    ''' <summary>
    ''' The object initializer runs after the constructor's Init and assigns through the public
    ''' properties. Because those setters only store, the result matches copying the fields. Nothing
    ''' here needs the srcs, dcs or grps remapping.
    ''' </summary>
    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Return New compSlinky With {
            .Name = Name,
            .GroupType = GroupType,
            .GroundThermalConductivity = GroundThermalConductivity,
            .GroundHeatCapacity = GroundHeatCapacity,
            .GroundDensity = GroundDensity,
            .PipeInsideDiameter = PipeInsideDiameter,
            .PipeOutsideDiameter = PipeOutsideDiameter,
            .PipeThermalConductivity = PipeThermalConductivity,
            .GroundSolarReflectance = GroundSolarReflectance,
            .LoopPitch = LoopPitch,
            .LoopWidth = LoopWidth,
            .TrenchLength = TrenchLength,
            .TrenchDepth = TrenchDepth
        }
    End Function

    ''' <summary>
    ''' When bAdd is True, obj must be a TPD.PlantRoom and a new slinky coil is added to it.
    ''' Otherwise obj must be an existing TPD.SlinkyCoil, which is updated in place. DirectCast
    ''' throws InvalidCastException on any other type.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim Slinky As TPD.SlinkyCoil
        If bAdd Then
            Slinky = (DirectCast(obj, TPD.PlantRoom)).AddSlinkyCoil
        Else
            Slinky = DirectCast(obj, TPD.SlinkyCoil)
            Dim oPlant As TPD.PlantRoom = Slinky.GetPlantRoom()
        End If
        'Set others
        Slinky.Name = Name
        ' Several TPD property names differ from the local ones: GroundConductivity,
        ' GroundHeatCap, PipeConductivity, PipeDiamIn and PipeDiamOut. Renaming a field here means
        ' keeping this mapping intact.
        Slinky.GroundConductivity = GroundThermalConductivityField
        Slinky.GroundDensity = GroundDensityField
        Slinky.GroundHeatCap = GroundHeatCapacityField
        Slinky.GroundSolarReflectance = GroundSolarReflectanceField
        Slinky.LoopPitch = LoopPitchField
        Slinky.LoopWidth = LoopWidthField
        Slinky.PipeConductivity = PipeThermalConductivityField
        Slinky.PipeDiamIn = PipeInsideDiameterField
        Slinky.PipeDiamOut = PipeOutsideDiameterField
        Slinky.TrenchDepth = TrenchDepthField
        Slinky.TrenchLength = TrenchLengthField

        ' Storing the GUID and the exported object ties this component to the TPD coil just
        ' written.
        GUID = Slinky.GUID()
        TPDObject = Slinky
        Return Slinky
    End Function
    ''' <summary>
    ''' Base state is written first, then each field under a fixed string key. The key, not the
    ''' field name, identifies the value in the XML, so keys must stay unchanged for existing
    ''' entries to match.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("GroundSolarReflectance", GroundSolarReflectanceField)
        node.Serialise("GroundThermalConductivity", GroundThermalConductivityField)
        node.Serialise("GroundHeatCapacity", GroundHeatCapacityField)
        node.Serialise("GroundDensity", GroundDensityField)
        node.Serialise("PipeInsideDiameter", PipeInsideDiameterField)
        node.Serialise("PipeOutsideDiameter", PipeOutsideDiameterField)
        node.Serialise("PipeThermalConductivity", PipeThermalConductivityField)
        node.Serialise("LoopPitch", LoopPitchField)
        node.Serialise("LoopWidth", LoopWidthField)
        node.Serialise("TrenchLength", TrenchLengthField)
        node.Serialise("TrenchDepth", TrenchDepthField)
    End Sub

    ''' <summary>
    ''' Backing store for GroundSolarReflectance, which has no Conv pair. Init, Export and Serialise
    ''' use this field directly, while Clone goes through the property.
    ''' </summary>
    Private GroundSolarReflectanceField As Double

End Class

' Holds the ground, pipe and trench settings of a slinky coil plant component, lets a property
' grid edit them, and copies them to a TPD slinky coil, a clone or an XML node. Each setting is a
' Double field with a raw property. All except GroundSolarReflectance also have a string Conv
' property that formats and parses through tpdxGlobals.Converter with a converter code chosen per
' quantity. Init supplies the defaults at construction, and Clone, Export and Serialise each carry
' all eleven fields, so a new setting has to be added to all three.
Imports System.ComponentModel

Public Class compSlinky
    Inherits plantCompBase
    Private GroundSolarReflectanceField As Double = 0
    Private GroundThermalConductivityField As Double = 0
    Private GroundHeatCapacityField As Double = 0
    Private GroundDensityField As Double = 0
    Private PipeInsideDiameterField As Double = 0
    Private PipeOutsideDiameterField As Double = 0
    Private PipeThermalConductivityField As Double = 0
    Private LoopPitchField As Double = 0
    Private LoopWidthField As Double = 0
    Private TrenchLengthField As Double = 0
    Private TrenchDepthField As Double = 0

    ''' <summary>
    ''' Sets the localised default name, then Init replaces the zero field initialisers with
    ''' defaults.
    ''' </summary>
    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        Name = tpdxGlobals.RM.GetString("LBL_SlinkyCoil")
        Init()
    End Sub

    ''' <summary>
    ''' These are the defaults for a new coil: inner pipe diameter 0.024 below outer 0.034 (no
    ''' setter checks that order), loops 0.4 apart and 0.8 wide, and a trench 50 long and 1 deep.
    ''' </summary>
    Protected Overrides Sub Init()
        GroundSolarReflectanceField = 0.18
        GroundThermalConductivityField = 0.7
        GroundHeatCapacityField = 1840
        GroundDensityField = 1280
        PipeInsideDiameterField = 0.024
        PipeOutsideDiameterField = 0.034
        PipeThermalConductivityField = 0.35
        LoopPitchField = 0.4
        LoopWidthField = 0.8
        TrenchLengthField = 50
        TrenchDepthField = 1
    End Sub

    ''' <summary>
    ''' Browsable(False) hides this from the property grid, and it always returns Slinky.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Slinky
        End Get
    End Property

    ''' <summary>
    ''' The raw value has no display label; the Conv property below carries the label and the
    ''' conversion.
    ''' </summary>
    Public Property GroundThermalConductivity() As Double
        Get
            Return GroundThermalConductivityField
        End Get
        Set(value As Double)
            GroundThermalConductivityField = value
        End Set
    End Property

    ''' <summary>
    ''' Converter code 132 is shared with PipeThermalConductivity, so both conductivities are
    ''' formatted and parsed the same way.
    ''' </summary>
    <OurDisplayName("LBL_GroundThermalConductivity")>
    Public Property GroundThermalConductivityConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(GroundThermalConductivityField, 132, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 132, -1, 0)
            GroundThermalConductivityField = d
        End Set
    End Property

    Public Property GroundHeatCapacity() As Double
        Get
            Return GroundHeatCapacityField
        End Get
        Set(value As Double)
            GroundHeatCapacityField = value
        End Set
    End Property

    ''' <summary>
    ''' Heat capacity uses converter code 133 in both directions.
    ''' </summary>
    <OurDisplayName("LBL_GroundHeatCapacity")>
    Public Property GroundHeatCapacityConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(GroundHeatCapacityField, 133, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 133, -1, 0)
            GroundHeatCapacityField = d
        End Set
    End Property

    Public Property GroundDensity() As Double
        Get
            Return GroundDensityField
        End Get
        Set(value As Double)
            GroundDensityField = value
        End Set
    End Property

    ''' <summary>
    ''' Density uses converter code 91 in both directions.
    ''' </summary>
    <OurDisplayName("LBL_GroundDensity")>
    Public Property GroundDensityConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(GroundDensityField, 91, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 91, -1, 0)
            GroundDensityField = d
        End Set
    End Property

    ''' <summary>
    ''' Edited directly as a Double with a display label and no Conv property, so no unit conversion
    ''' applies.
    ''' </summary>
    <OurDisplayName("LBL_GroundSolarReflectance")>
    Public Property GroundSolarReflectance() As Double
        Get
            Return GroundSolarReflectanceField
        End Get
        Set(value As Double)
            GroundSolarReflectanceField = value
        End Set
    End Property

    Public Property PipeInsideDiameter() As Double
        Get
            Return PipeInsideDiameterField
        End Get
        Set(value As Double)
            PipeInsideDiameterField = value
        End Set
    End Property

    ''' <summary>
    ''' Code 12 is used for every length in this class: both pipe diameters, the loop pitch and
    ''' width, and the trench length and depth.
    ''' </summary>
    <OurDisplayName("LBL_PipeInsideDiameter")>
    Public Property PipeInsideDiameterConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(PipeInsideDiameterField, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 12, -1, 0)
            PipeInsideDiameterField = d
        End Set
    End Property

    Public Property PipeOutsideDiameter() As Double
        Get
            Return PipeOutsideDiameterField
        End Get
        Set(value As Double)
            PipeOutsideDiameterField = value
        End Set
    End Property

    ''' <summary>
    ''' The outer diameter is parsed independently of the inner one, so nothing stops it from being
    ''' set smaller.
    ''' </summary>
    <OurDisplayName("LBL_PipeOutsideDiameter")>
    Public Property PipeOutsideDiameterConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(PipeOutsideDiameterField, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 12, -1, 0)
            PipeOutsideDiameterField = d
        End Set
    End Property

    Public Property PipeThermalConductivity() As Double
        Get
            Return PipeThermalConductivityField
        End Get
        Set(value As Double)
            PipeThermalConductivityField = value
        End Set
    End Property

    <OurDisplayName("LBL_PipeThermalConductivity")>
    Public Property PipeThermalConductivityConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(PipeThermalConductivityField, 132, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 132, -1, 0)
            PipeThermalConductivityField = d
        End Set
    End Property

    Public Property LoopPitch() As Double
        Get
            Return LoopPitchField
        End Get
        Set(value As Double)
            LoopPitchField = value
        End Set
    End Property

    <OurDisplayName("LBL_LoopPitch")>
    Public Property LoopPitchConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(LoopPitchField, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 12, -1, 0)
            LoopPitchField = d
        End Set
    End Property

    Public Property LoopWidth() As Double
        Get
            Return LoopWidthField
        End Get
        Set(value As Double)
            LoopWidthField = value
        End Set
    End Property

    <OurDisplayName("LBL_LoopWidth")>
    Public Property LoopWidthConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(LoopWidthField, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 12, -1, 0)
            LoopWidthField = d
        End Set
    End Property

    Public Property TrenchLength() As Double
        Get
            Return TrenchLengthField
        End Get
        Set(value As Double)
            TrenchLengthField = value
        End Set
    End Property

    <OurDisplayName("LBL_TrenchLength")>
    Public Property TrenchLengthConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(TrenchLengthField, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 12, -1, 0)
            TrenchLengthField = d
        End Set
    End Property

    Public Property TrenchDepth() As Double
        Get
            Return TrenchDepthField
        End Get
        Set(value As Double)
            TrenchDepthField = value
        End Set
    End Property

    <OurDisplayName("LBL_TrenchDepth")>
    Public Property TrenchDepthConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(TrenchDepthField, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 12, -1, 0)
            TrenchDepthField = d
        End Set
    End Property

    ''' <summary>
    ''' Uses an object initialiser: the constructor first runs Init, then each listed property
    ''' setter overwrites a default with this coil's value. A setting left out of this list would
    ''' silently keep its default in the copy.
    ''' </summary>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Return New compSlinky(parent) With {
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
    ''' When bAdd is True, obj must be a TPD.PlantRoom, and a new slinky coil is added to it.
    ''' Otherwise obj must be an existing TPD.SlinkyCoil to overwrite. An object of the wrong type
    ''' makes CType throw InvalidCastException.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim t As TPD.SlinkyCoil
        If bAdd Then
            t = CType(obj, TPD.PlantRoom).AddSlinkyCoil()
        Else
            t = CType(obj, TPD.SlinkyCoil)
            Dim pr As TPD.PlantRoom = t.GetPlantRoom()
        End If

        t.Name = Name
        ' Some names differ on the TPD side: GroundThermalConductivity goes to GroundConductivity,
        ' GroundHeatCapacity to GroundHeatCap, and the pipe conductivity to PipeConductivity.
        t.GroundConductivity = GroundThermalConductivityField
        t.GroundDensity = GroundDensityField
        t.GroundHeatCap = GroundHeatCapacityField
        t.GroundSolarReflectance = GroundSolarReflectanceField
        t.LoopPitch = LoopPitchField
        t.LoopWidth = LoopWidthField
        t.PipeConductivity = PipeThermalConductivityField
        ' The pipe diameters go to PipeDiamIn and PipeDiamOut.
        t.PipeDiamIn = PipeInsideDiameterField
        t.PipeDiamOut = PipeOutsideDiameterField
        t.TrenchDepth = TrenchDepthField
        t.TrenchLength = TrenchLengthField

        ' Keeps the GUID of the exported object and a reference to it on this component.
        Me.GUID = t.GUID
        Me.TPDObject = t
        Return t
    End Function

    ''' <summary>
    ''' Writes the base data first, then each field under a fixed element name; these names form the
    ''' saved format, so renaming one changes what is written.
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
End Class

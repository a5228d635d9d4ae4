' Holds the inputs for a vertical borehole ground heat exchanger and exposes them to a property
' grid. It also writes them to XML and pushes them into a TPD ground source. Each quantity lives
' in one backing field. Most have a raw Double property for code and a String twin that formats
' and parses through Converter, so code and the grid edit the same field. The constructor runs
' Init for the defaults. Clone copies through the raw properties, Export writes every field to a
' TPD.GroundSource and records its GUID and object, and Serialise writes every field after the
' base class data.
Imports System.ComponentModel
Imports System.Drawing.Design
Public Class compVerticalBorehole
    Inherits compBase
    ''' <summary>
    ''' The zero initialisers do not survive construction: Init, called from the constructor,
    ''' replaces each one.
    ''' </summary>
    Private NumberOfBoreholesField As Integer = 0
    Private BoreholeLengthField As Double = 0.0#
    Private BoreholeDiameterField As Double = 0.0#
    Private GroundThermalConductivityField As Double = 0.0#
    Private GroundHeatCapacityField As Double = 0.0#
    Private GroundDensityField As Double = 0.0#
    Private GFunctionReferenceRatioField As Double = 0.0#
    Private PipeInsideDiameterField As Double = 0.0#
    Private PipeOutsideDiameterField As Double = 0.0#
    Private PipeThermalConductivityField As Double = 0.0#
    Private GroutThermalConductivityField As Double = 0.0#
    Private AverageGroundTemperatureField As Double = 0.0#
    ''' <summary>
    ''' The AverageGroundTemperatureConv getter and setter both look up the same labels here, so a
    ''' label read from the grid matches when written back.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager
    Public Sub New()
        MyBase.New()
        ' GetString resolves against the current UI culture at construction, so the default name
        ' is fixed in that language for this instance.
        Name = rm.GetString("LBL_VerticalBorehole")   '"Borehole Heat Exchanger"

        ' Init runs after the field initialisers, so its values are the ones a new instance starts
        ' with.
        Init()
    End Sub
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.VerticalBorehole
        End Get
    End Property


    ''' <summary>
    ''' AverageGroundTemperatureField starts at the sentinel -1000, which
    ''' AverageGroundTemperatureConv shows as the as-ground-water label instead of a number.
    ''' </summary>
    Protected Overrides Sub Init()
        NumberOfBoreholesField = 1
        BoreholeLengthField = 76.2
        BoreholeDiameterField = 0.127
        GroundThermalConductivityField = 0.693
        GroundHeatCapacityField = 1000.0#
        GroundDensityField = 2347.0#
        GFunctionReferenceRatioField = 0.0005
        PipeInsideDiameterField = 0.0219
        PipeOutsideDiameterField = 0.0267
        PipeThermalConductivityField = 0.391
        GroutThermalConductivityField = 0.693
        AverageGroundTemperatureField = -1000
    End Sub	 'Init

    ''' <summary>
    ''' Nothing rejects zero or negative counts; Export passes the value to NumBoreholes unchanged.
    ''' </summary>
    <OurDisplayName("LBL_NumberOfBoreholes")>
    Public Property NumberBoreholes() As Integer
        Get
            Return NumberOfBoreholesField
        End Get
        Set(value As Integer)
            NumberOfBoreholesField = value
        End Set
    End Property

    Public Property BoreholeLength() As Double
        Get
            Return BoreholeLengthField
        End Get
        Set(value As Double)
            BoreholeLengthField = value
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter use the same Converter code, 12, with the last two arguments swapped
    ''' between directions. Text read from the grid therefore parses back to the stored value. The
    ''' borehole diameter and both pipe diameters use the same code.
    ''' </summary>
    <OurDisplayName("LBL_BoreholeLength")>
    Public Property BoreholeLengthConv() As String
        Get
            Return Converter.GetStringByValue(BoreholeLengthField, 12, 0, -1)

        End Get
        Set(value As String)
            ' The parsed result is stored without a range check, so a zero or negative length
            ' reaches Export as entered.
            Dim x As Double = Converter.GetValueByString(value, 12, -1, 0)
            BoreholeLengthField = x

        End Set
    End Property


    Public Property BoreholeDiameter() As Double
        Get
            Return BoreholeDiameterField
        End Get
        Set(value As Double)
            BoreholeDiameterField = value
        End Set
    End Property

    <OurDisplayName("LBL_BoreholeDiameter")>
    Public Property BoreholeDiameterConv() As String
        Get
            Return Converter.GetStringByValue(BoreholeDiameterField, 12, 0, -1)

        End Get
        Set(value As String)
            Dim x As Double = Converter.GetValueByString(value, 12, -1, 0)
            BoreholeDiameterField = x

        End Set
    End Property

    Public Property GroundThermalConductivity() As Double
        Get
            Return GroundThermalConductivityField
        End Get
        Set(value As Double)
            GroundThermalConductivityField = value
        End Set
    End Property

    ''' <summary>
    ''' Code 132 is shared with the pipe and grout conductivities, so all three display and parse
    ''' alike.
    ''' </summary>
    <OurDisplayName("LBL_GroundThermalConductivity")>
    Public Property GroundThermalConductivityConv() As String
        Get
            Return Converter.GetStringByValue(GroundThermalConductivityField, 132, 0, -1)

        End Get
        Set(value As String)
            Dim x As Double = Converter.GetValueByString(value, 132, -1, 0)
            GroundThermalConductivityField = x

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

    <OurDisplayName("LBL_GroundHeatCapacity")>
    Public Property GroundHeatCapacityConv() As String
        Get
            ' Heat capacity uses its own code, 133, in both directions.
            Return Converter.GetStringByValue(GroundHeatCapacityField, 133, 0, -1)

        End Get
        Set(value As String)
            Dim x As Double = Converter.GetValueByString(value, 133, -1, 0)
            GroundHeatCapacityField = x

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

    <OurDisplayName("LBL_GroundDensity")>
    Public Property GroundDensityConv() As String
        Get
            ' Density uses code 91 in both directions.
            Return Converter.GetStringByValue(GroundDensityField, 91, 0, -1)

        End Get
        Set(value As String)
            Dim x As Double = Converter.GetValueByString(value, 91, -1, 0)
            GroundDensityField = x

        End Set
    End Property


    ''' <summary>
    ''' Edited directly as a Double, with no Converter text form, unlike the lengths and
    ''' conductivities.
    ''' </summary>
    <OurDisplayName("LBL_GFunctionReferenceRatio")>
    Public Property GFunctionReferenceRatio() As Double
        Get
            Return GFunctionReferenceRatioField
        End Get
        Set(value As Double)
            GFunctionReferenceRatioField = value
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

    <OurDisplayName("LBL_PipeInsideDiameter")>
    Public Property PipeInsideDiameterConv() As String
        Get
            Return Converter.GetStringByValue(PipeInsideDiameterField, 12, 0, -1)

        End Get
        Set(value As String)
            Dim x As Double = Converter.GetValueByString(value, 12, -1, 0)
            PipeInsideDiameterField = x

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

    <OurDisplayName("LBL_PipeOutsideDiameter")>
    Public Property PipeOutsideDiameterConv() As String
        Get
            Return Converter.GetStringByValue(PipeOutsideDiameterField, 12, 0, -1)

        End Get
        Set(value As String)
            Dim x As Double = Converter.GetValueByString(value, 12, -1, 0)
            PipeOutsideDiameterField = x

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
            Return Converter.GetStringByValue(PipeThermalConductivityField, 132, 0, -1)

        End Get
        Set(value As String)
            Dim x As Double = Converter.GetValueByString(value, 132, -1, 0)
            PipeThermalConductivityField = x

        End Set
    End Property

    Public Property GroutThermalConductivity() As Double
        Get
            Return GroutThermalConductivityField
        End Get
        Set(value As Double)
            GroutThermalConductivityField = value
        End Set
    End Property

    <OurDisplayName("LBL_GroutThermalConductivity")>
    Public Property GroutThermalConductivityConv() As String
        Get
            Return Converter.GetStringByValue(GroutThermalConductivityField, 132, 0, -1)

        End Get
        Set(value As String)
            Dim x As Double = Converter.GetValueByString(value, 132, -1, 0)
            GroutThermalConductivityField = x

        End Set
    End Property

    Public Property AverageGroundTemperature() As Double
        Get
            Return AverageGroundTemperatureField
        End Get
        Set(value As Double)
            AverageGroundTemperatureField = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts three kinds of input. The as-ground-water label stores the sentinel
    ''' -1000, the LBL_Value label stores 10.0, and any other text is parsed with Converter code 21.
    ''' </summary>
    <OurDisplayName("LBL_AverageGroundTemperature")>
    <Editor(GetType(OutdoorAirtempCombo), GetType(UITypeEditor))>
    Public Property AverageGroundTemperatureConv() As String
        Get
            Dim s As String = ""
            ' Exact equality is used. A typed temperature that converts to exactly -1000 is
            ' therefore indistinguishable from the sentinel and also shows as the label.
            If AverageGroundTemperatureField = -1000 Then
                s = rm.GetString("LBL_AsGroundWaterTemperature")   '"As Ground Water"
            Else
                s = Converter.GetStringByValue(AverageGroundTemperatureField, 21, 0, -1)

            End If
            Return s

        End Get

        Set(value As String)
            ' Each Case re-reads the resource string, so input must match the current culture's
            ' text exactly. Choosing LBL_Value moves the field off the sentinel to 10.0, which
            ' then shows through code 21.
            Select Case value
                Case rm.GetString("LBL_AsGroundWaterTemperature")    '"As Ground Water"
                    AverageGroundTemperatureField = -1000

                Case rm.GetString("LBL_Value")
                    AverageGroundTemperatureField = 10.0#
                Case Else
                    Dim x As Double = Converter.GetValueByString(value, 21, -1, 0)
                    AverageGroundTemperatureField = x
            End Select

        End Set
    End Property


    ''' <summary>
    ''' The new instance has already run Init, so each assignment below overrides a default. A field
    ''' not listed here keeps its Init value in the clone. The dictionaries are not consulted
    ''' because this component holds no fuel source, design condition or group reference.
    ''' </summary>
    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim cln As New compVerticalBorehole
        cln.Name = Name
        cln.GroupType = GroupType
        cln.NumberBoreholes = NumberBoreholes
        cln.BoreholeLength = BoreholeLength
        cln.BoreholeDiameter = BoreholeDiameter
        cln.GroundThermalConductivity = GroundThermalConductivity
        cln.GroundHeatCapacity = GroundHeatCapacity
        cln.GroundDensity = GroundDensity
        cln.GFunctionReferenceRatio = GFunctionReferenceRatio
        cln.PipeInsideDiameter = PipeInsideDiameter
        cln.PipeOutsideDiameter = PipeOutsideDiameter
        cln.PipeThermalConductivity = PipeThermalConductivity
        cln.GroutThermalConductivity = GroutThermalConductivity
        cln.AverageGroundTemperature = AverageGroundTemperature

        Return cln
    End Function

    ''' <summary>
    ''' With bAdd True, obj must be a TPD.PlantRoom, and a new ground source is added to it.
    ''' Otherwise obj must already be a TPD.GroundSource, which is overwritten in place. Either
    ''' wrong type makes CType throw InvalidCastException.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim cmp As TPD.GroundSource

        If bAdd Then
            cmp = CType(obj, TPD.PlantRoom).AddGroundSource
        Else
            cmp = CType(obj, TPD.GroundSource)
            Dim p As TPD.PlantRoom = cmp.GetPlantRoom
        End If

        cmp.Name = Name
        cmp.Bhdiameter = BoreholeDiameterField
        cmp.Bhlength = BoreholeLengthField
        cmp.GfunctionReferenceRatio = GFunctionReferenceRatioField
        cmp.GroundConductivity = GroundThermalConductivityField
        cmp.GroundDensity = GroundDensityField
        cmp.GroundHeatCapacity = GroundHeatCapacityField
        cmp.GroutConductivity = GroutThermalConductivityField
        cmp.NumBoreholes = NumberOfBoreholesField
        cmp.PipeConductivity = PipeThermalConductivityField
        cmp.PipeInDiameter = PipeInsideDiameterField
        cmp.PipeOutDiameter = PipeOutsideDiameterField
        ' The -1000 sentinel is written to GroundTemp unchanged, not replaced by a temperature.
        cmp.GroundTemp = AverageGroundTemperatureField
        ' GUID and TPDObject are taken from the object just written, so after an add they refer to
        ' the newly created ground source.
        Me.GUID = cmp.GUID
        Me.TPDObject = cmp
        Return cmp

    End Function

    ''' <summary>
    ''' Base data goes first, then each field under a fixed key. Renaming a key changes what is
    ''' written for that value.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("NumberOfBoreholes", NumberOfBoreholesField)
        node.Serialise("BoreholeLength", BoreholeLengthField)
        node.Serialise("BoreholeDiameter", BoreholeDiameterField)
        node.Serialise("GroundThermalConductivity", GroundThermalConductivityField)
        node.Serialise("GroundHeatCapacity", GroundHeatCapacityField)
        node.Serialise("GroundDensity", GroundDensityField)
        node.Serialise("GFunctionReferenceRatio", GFunctionReferenceRatioField)
        node.Serialise("PipeInsideDiameter", PipeInsideDiameterField)
        node.Serialise("PipeOutsideDiameter", PipeOutsideDiameterField)
        node.Serialise("PipeThermalConductivity", PipeThermalConductivityField)
        node.Serialise("GroutThermalConductivity", GroutThermalConductivityField)
        node.Serialise("AverageGroundTemperature", AverageGroundTemperatureField)
    End Sub
End Class

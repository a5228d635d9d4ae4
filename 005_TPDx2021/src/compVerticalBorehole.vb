' Models a vertical borehole ground heat exchanger as a plant component. Twelve private fields
' hold its geometry, ground, pipe and grout properties. Each field is exposed as a raw numeric
' property, and most also have a display-named string property that converts through Converter.
' Init seeds the defaults from the constructor, Clone copies them onto a new component, Export
' writes them onto a TPD ground source, and Serialise writes them to XML under fixed names. For
' average ground temperature, the value -1000 marks the choice of using the ground water
' temperature instead of a stored value.
Imports TPD

Public Class compVerticalBorehole
	Inherits plantCompBase

#Region "Construction"

	''' <summary>
	''' Sets the localized name from the resource manager and then calls Init. The field
	''' initializers have already run by then, so Init's defaults replace their zeros.
	''' </summary>
	Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        Me.Name = RM.GetString("LBL_VerticalBorehole")
        Init()
	End Sub

	''' <summary>
	''' Defaults for a new borehole. The -1000 ground temperature is the marker that
	''' AverageGroundTemperatureConv shows as the ground-water-temperature option and that Export
	''' passes on unchanged.
	''' </summary>
	Protected Overrides Sub Init()
		NumberOfBoreholesField = 1
		BoreholeLengthField = 76.2
		BoreholeDiameterField = 0.127
		GroundThermalConductivityField = 0.693
		GroundHeatCapacityField = 1000
		GroundDensityField = 2347
		GFunctionReferenceRatioField = 0.0005
		PipeInsideDiameterField = 0.0219
		PipeOutsideDiameterField = 0.0267
		PipeThermalConductivityField = 0.391
		GroutThermalConductivityField = 0.693
		AverageGroundTemperatureField = -1000
	End Sub

	''' <summary>
	''' Hidden from the property grid, because the component kind is fixed for this class.
	''' </summary>
	<System.ComponentModel.Browsable(False)>
	Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
		Get
            Return tpdxEnums.ComponentType.VerticalBorehole
		End Get
	End Property

#End Region

#Region "Public Classes"

    ' Number of Boreholes Property
    <OurDisplayName("LBL_NumberOfBoreholes")>
    Public Property NumberBoreholes() As Integer
		Get
			Return NumberOfBoreholesField
		End Get
		Set(ByVal Value As Integer)
			' The count has no display conversion and no range check, so zero or negative values
			' are stored as given and exported as they are.
			NumberOfBoreholesField = Value
		End Set
	End Property

	''' <summary>
	''' Raw length as stored, serialised and exported. The display-named BoreholeLengthConv edits
	''' the same field through Converter.
	''' </summary>
	Public Property BoreholeLength() As Double
		Get
			Return BoreholeLengthField
		End Get
		Set(ByVal Value As Double)
			BoreholeLengthField = Value
		End Set
	End Property
    <OurDisplayName("LBL_BoreholeLength")>
	Public Property BoreholeLengthConv() As String
		Get
            ' The getter and setter pass the same code 12 with mirrored flag arguments (0, -1 out
            ' and -1, 0 in), so a value written and read back goes through the same conversion.
            ' The borehole and pipe diameters share this code.
            Return Converter.GetStringByValue(BoreholeLengthField, 12, 0, -1)
		End Get
		Set(ByVal Value As String)
            ' Parsed text overwrites the field with no range check; whatever GetValueByString
            ' returns is stored directly.
            Dim d As Double = Converter.GetValueByString(Value, 12, -1, 0)
            BoreholeLengthField = d
		End Set
    End Property

    Public Property BoreholeDiameter() As Double
    Get
        Return BoreholeDiameterField
    End Get
    Set(ByVal Value As Double)
        BoreholeDiameterField = Value
    End Set
End Property
    <OurDisplayName("LBL_BoreholeDiameter")>
    Public Property BoreholeDiameterConv() As String
    Get
        Return Converter.GetStringByValue(BoreholeDiameterField, 12, 0, -1)
    End Get
    Set(ByVal Value As String)
        Dim d As Double = Converter.GetValueByString(Value, 12, -1, 0)
        BoreholeDiameterField = d
    End Set
End Property

    Public Property GroundThermalConductivity() As Double
    Get
        Return GroundThermalConductivityField
    End Get
    Set(ByVal Value As Double)
        GroundThermalConductivityField = Value
    End Set
End Property
    <OurDisplayName("LBL_GroundThermalConductivity")>
    Public Property GroundThermalConductivityConv() As String
    Get
        ' Ground, pipe and grout conductivities all use code 132. A change to how one of them
        ' converts should be mirrored in the others' getters and setters.
        Return Converter.GetStringByValue(GroundThermalConductivityField, 132, 0, -1)
    End Get
    Set(ByVal Value As String)
        Dim d As Double = Converter.GetValueByString(Value, 132, -1, 0)
        GroundThermalConductivityField = d
    End Set
End Property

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
        ' Heat capacity uses its own code 133 in both directions.
        Return Converter.GetStringByValue(GroundHeatCapacityField, 133, 0, -1)
    End Get
    Set(ByVal Value As String)
        Dim d As Double = Converter.GetValueByString(Value, 133, -1, 0)
        GroundHeatCapacityField = d
    End Set
End Property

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
        ' Density uses code 91 in both directions.
        Return Converter.GetStringByValue(GroundDensityField, 91, 0, -1)
    End Get
    Set(ByVal Value As String)
        Dim d As Double = Converter.GetValueByString(Value, 91, -1, 0)
        GroundDensityField = d
    End Set
End Property

    ''' <summary>
    ''' Edited directly as a Double with no conversion, unlike its neighbours, so the display name
    ''' sits on the raw property itself.
    ''' </summary>
    <OurDisplayName("LBL_GFunctionReferenceRatio")>
    Public Property GFunctionReferenceRatio() As Double
    Get
        Return GFunctionReferenceRatioField
    End Get
    Set(ByVal Value As Double)
        GFunctionReferenceRatioField = Value
    End Set
End Property

    Public Property PipeInsideDiameter() As Double
	Get
		Return PipeInsideDiameterField
	End Get
	Set(ByVal Value As Double)
		PipeInsideDiameterField = Value
	End Set
End Property
    <OurDisplayName("LBL_PipeInsideDiameter")>
	Public Property PipeInsideDiameterConv() As String
		Get
            Return Converter.GetStringByValue(PipeInsideDiameterField, 12, 0, -1)
		End Get
		Set(ByVal Value As String)
            Dim d As Double = Converter.GetValueByString(Value, 12, -1, 0)
            PipeInsideDiameterField = d
		End Set
	End Property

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
            Dim d As Double = Converter.GetValueByString(Value, 12, -1, 0)
            PipeOutsideDiameterField = d
		End Set
    End Property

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
            Dim d As Double = Converter.GetValueByString(Value, 132, -1, 0)
            PipeThermalConductivityField = d
		End Set
    End Property

    Public Property GroutThermalConductivity() As Double
	Get
		Return GroutThermalConductivityField
	End Get
	Set(ByVal Value As Double)
		GroutThermalConductivityField = Value
	End Set
End Property
    <OurDisplayName("LBL_GroutThermalConductivity")>
	Public Property GroutThermalConductivityConv() As String
		Get
            Return Converter.GetStringByValue(GroutThermalConductivityField, 132, 0, -1)
        End Get

		Set(ByVal Value As String)
            Dim d As Double = Converter.GetValueByString(Value, 132, -1, 0)
            GroutThermalConductivityField = d
		End Set
    End Property

    Public Property AverageGroundTemperature() As Double
	Get
		Return AverageGroundTemperatureField
	End Get
	Set(ByVal Value As Double)
		AverageGroundTemperatureField = Value
	End Set
    End Property
    ''' <summary>
    ''' The outdoor air temperature combo editor lets the grid offer the ground-water label and the
    ''' Value label alongside typed numbers. The setter maps each of these back to the field.
    ''' </summary>
    <OurDisplayName("LBL_AverageGroundTemperature")> _
		<System.ComponentModel.Editor(GetType(OutdoorAirtempCombo), GetType(System.Drawing.Design.UITypeEditor))> _
	Public Property AverageGroundTemperatureConv() As String
		Get
            Dim str As String = ""
            ' -1000 is compared exactly. Any other value, including other negatives, is shown as a
            ' converted temperature using code 21.
            If (AverageGroundTemperatureField = -1000) Then
                str = RM.GetString("LBL_AsGroundWaterTemperature")
            Else
                str = Converter.GetStringByValue(Me.AverageGroundTemperatureField, 21, 0, -1)
            End If

            Return str

		End Get
        Set(ByVal Value As String)

            ' Labels are checked before parsing, and both getter and setter take them from RM, so
            ' they match. For example, picking the ground-water label stores -1000, and picking
            ' Value stores 10, which the getter then shows converted. Any other text is parsed
            ' with code 21.
            If Value = RM.GetString("LBL_AsGroundWaterTemperature") Then
                AverageGroundTemperatureField = -1000
            ElseIf Value = RM.GetString("LBL_Value") Then
                AverageGroundTemperatureField = 10
            Else
                Dim d As Double = Converter.GetValueByString(Value, 21, -1, 0)
                AverageGroundTemperatureField = d
            End If

        End Set
	End Property

	''' <summary>
	''' Builds a fresh component under the given parent, whose constructor runs Init, then
	''' overwrites each property through its public setter. The srcs and dcs maps are not consulted
	''' because this component holds no fuel source or design condition. GUID and TPDObject are not
	''' copied; Export sets both.
	''' </summary>
	Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As System.Collections.Generic.Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As System.Collections.Generic.Dictionary(Of DesignCondition, DesignCondition)) As compBase
		Dim ncomp As New compVerticalBorehole(parent)
		ncomp.Name = Me.Name
		ncomp.GroupType = Me.GroupType


		ncomp.NumberBoreholes = Me.NumberBoreholes
		ncomp.BoreholeLength = Me.BoreholeLength
        ncomp.BoreholeDiameter = Me.BoreholeDiameter
        ncomp.GroundThermalConductivity = Me.GroundThermalConductivity
        ncomp.GroundHeatCapacity = Me.GroundHeatCapacity
        ncomp.GroundDensity = Me.GroundDensity
        ncomp.GFunctionReferenceRatio = Me.GFunctionReferenceRatio
        ncomp.PipeInsideDiameter = Me.PipeInsideDiameter
		ncomp.PipeOutsideDiameter = Me.PipeOutsideDiameter
		ncomp.PipeThermalConductivity = Me.PipeThermalConductivity
		ncomp.GroutThermalConductivity = Me.GroutThermalConductivity
		ncomp.AverageGroundTemperature = Me.AverageGroundTemperature

		Return ncomp
    End Function

#End Region

#Region "TPD Methods"

	''' <summary>
	''' With bAdd true, obj must be a TPD.PlantRoom, and a new ground source is added to it.
	''' Otherwise obj must already be a GroundSource. A wrong type throws InvalidCastException at
	''' CType. Either way the fields are written onto the ground source, whose GUID and object are
	''' then kept on this component.
	''' </summary>
	Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object

		Dim gr As GroundSource
		Dim j As TPD.PlantRoom

		If bAdd Then
			gr = CType(obj, TPD.PlantRoom).AddGroundSource()
		Else
			gr = CType(obj, GroundSource)
			j = CType(gr.GetPlantRoom, TPD.PlantRoom)

		End If

		gr.Name = Name

        ' Each assignment goes through the IGroundSource interface, and the raw fields are written
        ' rather than the Conv strings, so values leave in their stored unit.
        CType(gr, TPD.IGroundSource).Bhdiameter = BoreholeDiameterField
        CType(gr, TPD.IGroundSource).Bhlength = BoreholeLengthField
        CType(gr, TPD.IGroundSource).GfunctionReferenceRatio = GFunctionReferenceRatioField
        CType(gr, TPD.IGroundSource).GroundConductivity = GroundThermalConductivityField
        CType(gr, TPD.IGroundSource).GroundDensity = GroundDensityField
        CType(gr, TPD.IGroundSource).GroundHeatCapacity = GroundHeatCapacityField
        CType(gr, TPD.IGroundSource).GroutConductivity = GroutThermalConductivityField
        CType(gr, TPD.IGroundSource).NumBoreholes = NumberOfBoreholesField
        CType(gr, TPD.IGroundSource).PipeConductivity = PipeThermalConductivityField
        CType(gr, TPD.IGroundSource).PipeInDiameter = PipeInsideDiameterField
        CType(gr, TPD.IGroundSource).PipeOutDiameter = PipeOutsideDiameterField
        ' The -1000 marker is passed on unchanged as GroundTemp.
        CType(gr, TPD.IGroundSource).GroundTemp = AverageGroundTemperatureField
        GUID = gr.GUID
		TPDObject = gr
		Return gr
	End Function


    ''' <summary>
    ''' Base fields are written first, then each value under a fixed element name. Renaming a key
    ''' changes the saved format.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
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
#End Region

    ''' <summary>
    ''' The zero initializers are placeholders that the constructor's Init call replaces.
    ''' </summary>
    Private NumberOfBoreholesField As Integer = 0
    Private BoreholeLengthField As Double = 0
    Private BoreholeDiameterField As Double = 0
    Private GroundThermalConductivityField As Double = 0
    Private GroundHeatCapacityField As Double = 0
    Private GroundDensityField As Double = 0
    Private GFunctionReferenceRatioField As Double = 0
    Private PipeInsideDiameterField As Double = 0
	Private PipeOutsideDiameterField As Double = 0
	Private PipeThermalConductivityField As Double = 0
	Private GroutThermalConductivityField As Double = 0
	Private AverageGroundTemperatureField As Double = 0

End Class

' Holds the settings of a solar hot water panel renewable, shows them in a property grid and
' transfers them to a TPD plant room. Each value lives in a private field. The field has a plain
' property for code and, for most values, a string "Conv" twin that the grid shows, converted
' through Converter with a fixed code. Export creates the TPD solar panel, copies the fields
' across and records its GUID and object. RetrieveResults later finds that component again by GUID
' and pulls its results. Serialise writes every field except the circuit under fixed key names.
Imports System.ComponentModel
Imports TPD

Public Class SHWPanel
    Inherits Renewable

    Private CapacityField As Double = 0
    ''' <summary>
    ''' These defaults give a new panel working collector coefficients: efficiency 0.76, first order
    ''' 1.2, second order 0.01. Export passes them on as EtaZero, AlphaOne and AlphaTwo.
    ''' </summary>
    Private MaxEfficiencyField As Double = 0.76
    Private FirstOrderField As Double = 1.2
    Private SecondOrderField As Double = 0.01
    Private DesignPressureDropField As Double = 25
    Private CircuitField As BaseCircuit = Nothing
    Private MultiplicityField As Double = 1
    Private DesignFlowRatePerM2Field As Double = 0.02
    ''' <summary>
    ''' Stored as an Integer and cast to the enum in PanelCalcType, so Serialise writes the plain
    ''' number.
    ''' </summary>
    Private PanelCalcTypeField As Integer
    ''' <summary>
    ''' Orientation and Inclination also hold -1000 when the grid's sun-tracking choice is taken;
    ''' see OrientationConv.
    ''' </summary>
    Private OrientationField As Double
    Private InclinationField As Double
    Private SurfaceAreaField As Double
    Private SolarReflectanceField As Double


    ''' <summary>
    ''' PanelCalcType is assigned through its setter, so the surface check and grid refresh already
    ''' run during construction. Orientation starts at 180, while inclination, area and reflectance
    ''' stay at 0.
    ''' </summary>
    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        Type = tpdxEnums.RenewableType.SHW
        Name = RM.GetString("LBL_NewSHWPanel")
        PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface
        Orientation = 180
    End Sub

    <Browsable(False)>
    Property Circuit As BaseCircuit
        Get
            Return CircuitField
        End Get
        Set(cir As BaseCircuit)
            CircuitField = cir
        End Set
    End Property

    <Browsable(False)>
    Property Capacity As Double
        Get
            Return CapacityField
        End Get
        Set(cap As Double)
            CapacityField = cap
        End Set
    End Property

    <Browsable(False)>
    Property MaximumEfficiency As Double
        Get
            Return MaxEfficiencyField
        End Get
        Set(cap As Double)
            MaxEfficiencyField = cap
        End Set
    End Property

    <OurDisplayName("LBL_MultiplicationFactor"), OurCategory("LBL_Renewable")>
    Property Multiplicity As Double
        Get
            Return MultiplicityField
        End Get
        Set(emitt As Double)
            MultiplicityField = emitt
        End Set
    End Property

    <OurDisplayName("LBL_DesignFlowRatePerM2LS"), OurCategory("LBL_Renewable")>
    Property DesignFlowRatePerM2 As Double
        Get
            Return DesignFlowRatePerM2Field
        End Get
        Set(emitt As Double)
            DesignFlowRatePerM2Field = emitt
        End Set
    End Property

    ''' <summary>
    ''' The grid edits the efficiency as text. Converter turns it to and from the stored field, and
    ''' both the getter and the setter use code 213.
    ''' </summary>
    <OurDisplayName("LBL_MaximumPanelEfficiencyEta0"), OurCategory("LBL_Renewable")>
    Property MaximumEfficiencyConv As String
        Get
            Return Converter.GetStringByValue(MaxEfficiencyField, 213)
        End Get
        Set(value As String)
            Dim newval As Double = Converter.GetValueByString(value, 213)
            MaxEfficiencyField = newval
        End Set
    End Property

    <Browsable(False)>
    Property AlphaOne As Double
        Get
            Return FirstOrderField
        End Get
        Set(emitt As Double)
            FirstOrderField = emitt
        End Set
    End Property

    <OurDisplayName("LBL_1stOrderHeatLossCoeffAlpha1"), OurCategory("LBL_Renewable")>
    Property AlphaOneConv As String
        Get
            Return Converter.GetStringByValue(FirstOrderField, 131)
        End Get
        Set(value As String)
            Dim newval As Double = Converter.GetValueByString(value, 131)
            FirstOrderField = newval
        End Set
    End Property

    <Browsable(False)>
    Property AlphaTwo As Double
        Get
            Return SecondOrderField
        End Get
        Set(emitt As Double)
            SecondOrderField = emitt
        End Set
    End Property

    <OurDisplayName("LBL_2ndOrderHeatLossCoeffApha2"), OurCategory("LBL_Renewable")>
    Property AlphaTwoConv As String
        Get
            Return Converter.GetStringByValue(SecondOrderField, 135)
        End Get
        Set(value As String)
            Dim newval As Double = Converter.GetValueByString(value, 135)
            SecondOrderField = newval
        End Set
    End Property

    ''' <summary>
    ''' It is read-only and hidden in the grid, so it keeps its default of 25 unless code sets it.
    ''' Export and Serialise both use it.
    ''' </summary>
    <OurDisplayName("LBL_DesignPressureDropKPA"), OurCategory("LBL_Renewable"), [ReadOnly](True), Browsable(False)>
    Property DesignPressureDrop As Double
        Get
            Return DesignPressureDropField
        End Get
        Set(dpickp As Double)
            DesignPressureDropField = dpickp
        End Set
    End Property

    <Browsable(False)>
    Property PanelCalcType As tpdxEnums.PanelCalcType
        Get
            Return CType(PanelCalcTypeField, tpdxEnums.PanelCalcType)
        End Get
        Set(value As tpdxEnums.PanelCalcType)
            ' The requested type is stored first. It is then overridden with 0 if any surface of
            ' the project points at this panel, so a panel linked to a surface cannot keep another
            ' calculation type. With no project the value is kept as given.
            PanelCalcTypeField = value
            If PlantRoom.Project IsNot Nothing Then
                For Each s In PlantRoom.Project.Surfaces
                    If s.Renewable Is Me Then
                        PanelCalcTypeField = 0
                        Exit For
                    End If
                Next s
            End If

            ' Refreshes the active grid so its rows show the value, which may have been
            ' overridden.
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If


        End Set
    End Property

    <OurDisplayName("LBL_CalculationMethod"), OurCategory("LBL_Renewable"), Editor(GetType(PanelCalcTypeCombo), GetType(Drawing.Design.UITypeEditor))>
    Property PanelCalcTypeConv As String
        Get
            ' Shows the stored type as its full label; the setter below matches label text back to
            ' a type.
            Return PanelCalcTypeHelperMethods.ToFullString(Me.PanelCalcType)

        End Get
        Set(value As String)

            ' Only these two localised labels are recognised; any other text leaves the type
            ' unchanged. Either match goes through PanelCalcType, so the surface override still
            ' applies.
            If value = RM.GetString("LBL_SpecifyValues") Then
                PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues
            ElseIf value = RM.GetString("LBL_UseZoneSurface") Then
                PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface
            End If

        End Set
    End Property

    <Browsable(False)>
    Property Orientation As Double
        Get
            Return OrientationField
        End Get
        Set(value As Double)
            OrientationField = value
        End Set
    End Property

    <OurDisplayName("LBL_PanelOrientation"), OurCategory("LBL_PanelProperties"), Editor(GetType(PanelTrackingValueCombo), GetType(Drawing.Design.UITypeEditor))>
    Property OrientationConv As String
        Get
            ' The -1000 marker shows as the sun-tracking label only when LCUKBR() is false;
            ' otherwise it is converted like any other number.
            If OrientationField = -1000 AndAlso Not LCUKBR() Then
                Return RM.GetString("LBL_SunTracking")
            Else
                Return Converter.GetStringByValue(OrientationField, 221)
            End If

        End Get
        Set(value As String)

            ' There are three inputs. The sun-tracking label stores -1000, but not when LCUKBR()
            ' is true. The Value label turns -1000 into 0 and leaves any other stored number
            ' alone. Any other text is parsed with code 221. For example, choosing Value after sun
            ' tracking gives 0.
            If value = RM.GetString("LBL_SunTracking") Then
                If Not LCUKBR() Then OrientationField = -1000
            ElseIf value = RM.GetString("LBL_Value") Then
                If OrientationField = -1000 Then OrientationField = 0
            Else
                Dim newval As Double = Converter.GetValueByString(value, 221)
                OrientationField = newval
            End If

        End Set
    End Property

    <Browsable(False)>
    Property Inclination As Double
        Get
            Return InclinationField
        End Get
        Set(value As Double)
            InclinationField = value
        End Set
    End Property

    <OurDisplayName("LBL_PanelInclination"), OurCategory("LBL_PanelProperties"), Editor(GetType(PanelTrackingValueCombo), GetType(Drawing.Design.UITypeEditor))>
    Property InclinationConv As String
        Get
            If InclinationField = -1000 AndAlso Not LCUKBR() Then
                Return RM.GetString("LBL_SunTracking")
            Else
                Return Converter.GetStringByValue(InclinationField, 221)
            End If

        End Get
        Set(value As String)

            ' Same three-way handling as OrientationConv, applied to the inclination field.
            If value = RM.GetString("LBL_SunTracking") Then
                If Not LCUKBR() Then InclinationField = -1000
            ElseIf value = RM.GetString("LBL_Value") Then
                If InclinationField = -1000 Then InclinationField = 0
            Else
                Dim newval As Double = Converter.GetValueByString(value, 221)
                InclinationField = newval
            End If

        End Set
    End Property

    <Browsable(False)>
    Property SurfaceArea As Double
        Get
            Return SurfaceAreaField
        End Get
        Set(value As Double)
            SurfaceAreaField = value
        End Set
    End Property

    <OurDisplayName("LBL_PanelSurfaceArea"), OurCategory("LBL_PanelProperties")>
    Property SurfaceAreaConv As String
        Get
            Return Converter.GetStringByValue(SurfaceAreaField, 81)
        End Get
        Set(value As String)
            SurfaceAreaField = Converter.GetValueByString(value, 81)
        End Set
    End Property

    <Browsable(False)>
    Property SolarReflectance As Double
        Get
            Return SolarReflectanceField
        End Get
        Set(value As Double)
            SolarReflectanceField = value
        End Set
    End Property

    <OurDisplayName("LBL_PanelSolarReflectance"), OurCategory("LBL_PanelProperties")>
    Property SolarReflectanceConv As String
        Get
            Return Converter.GetStringByValue(SolarReflectanceField, 201)
        End Get
        Set(value As String)
            SolarReflectanceField = Converter.GetValueByString(value, 201)
        End Set
    End Property

    ''' <summary>
    ''' Copies through the public properties, so the PanelCalcType setter runs its check against the
    ''' new panel. The GUID is copied too, so the clone matches the same TPD component in
    ''' RetrieveResults until its own Export replaces the GUID.
    ''' </summary>
    Public Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource)) As Renewable
        Return New SHWPanel(pl) With {.Name = Name, .GUID = GUID, .Capacity = CapacityField, .AlphaOne = AlphaOne, .AlphaTwo = AlphaTwo,
            .MaximumEfficiency = MaximumEfficiency, .Multiplicity = Multiplicity, .DesignFlowRatePerM2 = DesignFlowRatePerM2,
            .PanelCalcType = PanelCalcType, .Orientation = Orientation, .Inclination = Inclination,
            .SurfaceArea = SurfaceArea, .SolarReflectance = SolarReflectance}
    End Function

    ''' <summary>
    ''' Each call adds a new solar panel to the TPD plant room and copies the general coefficients
    ''' unconditionally.
    ''' </summary>
    Public Overrides Function Export(plnt As TPD.PlantRoom, offset As Point) As TPD.PlantComponent
        Dim panel = plnt.AddSolarPanel
        panel.Name = Name
        panel.AlphaOne = AlphaOne
        panel.AlphaTwo = AlphaTwo
        panel.Capacity = Capacity
        panel.DesignPressureDrop = DesignPressureDrop
        panel.EtaZero = Me.MaximumEfficiency
        panel.NoNegativeLoad = -1
        panel.Multiplicity = Multiplicity
        panel.DesignFlowPerM2 = DesignFlowRatePerM2

        ' Orientation, inclination, area and reflectance are sent only for SpecifyValues. For any
        ' other type, UseZoneSurface is left as TPD creates it.
        If PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
            panel.UseZoneSurface = False
            panel.Orientation.Value = Orientation
            panel.Inclination.Value = Inclination
            panel.Area = SurfaceArea
            panel.Reflectance = SolarReflectance
        End If

        ' Adopts the TPD-assigned GUID and keeps the component, so RetrieveResults can match it
        ' later.
        GUID = panel.GUID
        TPDObject = panel
        Return panel


    End Function

    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ResultContainer
        ' Only plant room 1 of the energy centre is searched.
        Dim plntroom As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)

        Dim r As Array

        ' Component indexes run from 1 to the count, inclusive.
        For i As Integer = 1 To plntroom.GetComponentCount

            Dim comp = plntroom.GetComponent(i)

            Dim gd = ""
            ' A component that is not a solar panel makes the cast throw. The empty catch leaves
            ' gd empty, so that component is passed over.
            Try
                gd = CType(comp, TPD.SolarPanel).GUID
            Catch ex As Exception

            End Try


            ' On a GUID match the found component replaces TPDObject. With no match, TPDObject
            ' keeps whatever Export last stored.
            If gd = GUID Then
                TPDObject = comp
                Exit For
            End If

        Next i

        ' Reads results with fixed period, combiner and index arguments. They are wrapped as
        ' SHW-generated results with no fuel source.
        r = CType(TPDObject, TPD.SolarPanel).GetResultsData(CType(0, tpdResultsPeriod), CType(0, tpdCombinerType), 4, 1, 8760)

        Return New ResultContainer(Me, ResultCategoryType.SHWGenerated, Nothing, r)
    End Function


    ''' <summary>
    ''' The base class writes its data first. Each field then goes under a fixed key, so renaming a
    ''' key changes the stored format.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("MaxEfficiency", MaxEfficiencyField)
        node.Serialise("FirstOrder", FirstOrderField)
        node.Serialise("SecondOrder", SecondOrderField)
        node.Serialise("DesignPressureDrop", DesignPressureDropField)
        node.Serialise("Multiplicity", MultiplicityField)
        node.Serialise("DesignFlowRatePerM2", DesignFlowRatePerM2Field)
        node.Serialise("PanelCalcType", PanelCalcTypeField)
        node.Serialise("Orientation", OrientationField)
        node.Serialise("Inclination", InclinationField)
        node.Serialise("SurfaceArea", SurfaceAreaField)
        node.Serialise("SolarReflectance", SolarReflectanceField)
    End Sub
End Class

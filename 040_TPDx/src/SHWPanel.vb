' Models a solar hot water panel as a Renewable: it holds collector coefficients and panel
' geometry, shows them in a property grid through localized string wrappers, and moves them into
' and out of a TPD plant room. Raw Double properties are hidden from the grid, and each visible
' Conv property formats and parses one of them through Converter with a fixed code. Export creates
' a TPD solar panel, copies the values, and stores the new component's GUID and object.
' RetrieveResults later finds that component again by the stored GUID and reads its results.
' Serialise writes the raw fields directly, so property setter side effects do not run.
Option Explicit On

Public Class SHWPanel
    Inherits Renewable

    Private CapacityField As Double = 0
    ''' <summary>
    ''' Collector defaults: Export sends MaxEfficiencyField to the TPD panel as EtaZero, and
    ''' FirstOrderField and SecondOrderField as AlphaOne and AlphaTwo.
    ''' </summary>
    Private MaxEfficiencyField As Double = 0.76
    Private FirstOrderField As Double = 1.2
    Private SecondOrderField As Double = 0.01
    ''' <summary>
    ''' DesignPressureDrop is hidden and read-only in the grid, so this default of 25 is what Export
    ''' sends unless other code assigns the property.
    ''' </summary>
    Private DesignPressureDropField As Double = 25
    Private CircuitField As BaseCircuit = Nothing
    Private MultiplicityField As Double = 1
    Private DesignFlowRatePerM2Field As Double = 0.02
    ''' <summary>
    ''' Stored as an Integer and cast to and from the enum in PanelCalcType; Serialise writes this
    ''' integer form.
    ''' </summary>
    Private PanelCalcTypeField As Integer
    ''' <summary>
    ''' Orientation and Inclination hold either a number or -1000, which the Conv properties show as
    ''' sun tracking.
    ''' </summary>
    Private OrientationField As Double
    Private InclinationField As Double
    Private SurfaceAreaField As Double
    Private SolarReflectanceField As Double
    ''' <summary>
    ''' Localized labels from this manager are both displayed and compared against in the Conv
    ''' setters, so text matching uses the same current UI culture resources as the display.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
        MyBase.Type = tpdxEnums.RenewableType.SHW
        MyBase.Name = rm.GetString("LBL_NewSHWPanel")
        ' This goes through the setter, so construction already scans the project's surfaces and
        ' refreshes the active grid; a new panel is on no surface yet, so UseZoneSurface stays.
        Me.PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface
        Me.Orientation = 180
    End Sub

    <ComponentModel.Browsable(False)>
    Public Property Circuit() As BaseCircuit
        Get
            Return CircuitField
        End Get
        Set(ByVal Value As BaseCircuit)
            CircuitField = Value
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property Capacity As Double
        Get
            Return CapacityField
        End Get
        Set(ByVal Value As Double)
            CapacityField = Value
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property MaximumEfficiency As Double
        Get
            Return MaxEfficiencyField
        End Get
        Set(ByVal Value As Double)
            MaxEfficiencyField = Value
        End Set
    End Property

    <OurDisplayName("LBL_MultiplicationFactor")>
    <OurCategory("LBL_Renewable")>
    Public Property Multiplicity As Double
        Get
            Return MultiplicityField
        End Get
        Set(ByVal Value As Double)
            MultiplicityField = Value
        End Set
    End Property

    <OurDisplayName("LBL_DesignFlowRatePerM2LS")>
    <OurCategory("LBL_Renewable")>
    Public Property DesignFlowRatePerM2 As Double
        Get
            Return DesignFlowRatePerM2Field
        End Get
        Set(ByVal Value As Double)
            DesignFlowRatePerM2Field = Value
        End Set
    End Property

    <OurDisplayName("LBL_MaximumPanelEfficiencyEta0")>
    <OurCategory("LBL_Renewable")>
    Public Property MaximumEfficiencyConv As String
        Get
            ' Getter and setter pass the same Converter code, with the last two arguments swapped
            ' between formatting and parsing; the other Conv properties follow the same pattern.
            Return Converter.GetStringByValue(Me.MaximumEfficiency, 213, 0, -1)
        End Get
        Set(value As String)
            Dim n As Double = Converter.GetValueByString(value, 213, -1, 0)
            Me.MaximumEfficiency = n
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property AlphaOne As Double
        Get
            Return FirstOrderField
        End Get
        Set(ByVal Value As Double)
            FirstOrderField = Value
        End Set
    End Property

    <OurDisplayName("LBL_1stOrderHeatLossCoeffAlpha1")>
    <OurCategory("LBL_Renewable")>
    Public Property AlphaOneConv As String
        Get
            Return Converter.GetStringByValue(Me.AlphaOne, 131, 0, -1)
        End Get
        Set(value As String)
            Dim n As Double = Converter.GetValueByString(value, 131, -1, 0)
            Me.AlphaOne = n
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property AlphaTwo As Double
        Get
            Return SecondOrderField
        End Get
        Set(ByVal Value As Double)
            SecondOrderField = Value
        End Set
    End Property

    <OurDisplayName("LBL_2ndOrderHeatLossCoeffApha2")>
    <OurCategory("LBL_Renewable")>
    Public Property AlphaTwoConv As String
        Get
            Return Converter.GetStringByValue(Me.AlphaTwo, 135, 0, -1)
        End Get
        Set(value As String)
            Dim n As Double = Converter.GetValueByString(value, 135, -1, 0)
            Me.AlphaTwo = n
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    <ComponentModel.ReadOnly(True)>
    <OurDisplayName("LBL_DesignPressureDropKPA")>
    <OurCategory("LBL_Renewable")>
    Public Property DesignPressureDrop As Double
        Get
            Return DesignPressureDropField
        End Get
        Set(ByVal Value As Double)
            DesignPressureDropField = Value
        End Set
    End Property

#Region "SHWPanel Energy Generation"

    <ComponentModel.Browsable(False)>
    Public Property PanelCalcType() As tpdxEnums.PanelCalcType
        Get
            Return CType(PanelCalcTypeField, tpdxEnums.PanelCalcType)
        End Get
        Set(ByVal Value As tpdxEnums.PanelCalcType)
            ' The requested value is stored first and can then be overridden. If any project
            ' surface references this panel, the mode is forced back to UseZoneSurface, so a
            ' surface-linked panel never keeps SpecifyValues. For example, a panel assigned to a
            ' surface that is set to SpecifyValues ends as UseZoneSurface.
            PanelCalcTypeField = CType(Value, Integer)

            If TheProject IsNot Nothing Then
                For Each Surface As Surface In TheProject.Surfaces
                    If Surface.Renewable Is Me Then
                        PanelCalcTypeField = CType(tpdxEnums.PanelCalcType.UseZoneSurface, Integer)
                        Exit For
                    End If
                Next
            End If

            ' The refresh makes PanelCalcTypeConv show the mode actually kept, which may differ
            ' from the user's choice.
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If
        End Set
    End Property

    <OurDisplayName("LBL_CalculationMethod")>
    <OurCategory("LBL_Renewable")>
    <ComponentModel.Editor(GetType(PanelCalcTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property PanelCalcTypeConv() As String
        Get
            ' Any enum value other than the two handled cases yields an empty string.
            Dim s As String = ""
            Select Case Me.PanelCalcType
                Case tpdxEnums.PanelCalcType.UseZoneSurface
                    s = rm.GetString("LBL_UseZoneSurface")
                Case tpdxEnums.PanelCalcType.SpecifyValues
                    s = rm.GetString("LBL_SpecifyValues")
            End Select
            Return s
        End Get
        Set(ByVal Value As String)
            ' Text that matches neither localized label is ignored, and the mode is left
            ' unchanged.
            If Value = rm.GetString("LBL_SpecifyValues") Then
                PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues
            ElseIf Value = rm.GetString("LBL_UseZoneSurface") Then
                PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface
            End If
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property Orientation() As Double
        Get
            Return OrientationField
        End Get
        Set(ByVal Value As Double)
            OrientationField = Value
        End Set
    End Property

    <OurDisplayName("LBL_PanelOrientation")>
    <OurCategory("LBL_PanelProperties")>
    <ComponentModel.Editor(GetType(PanelTrackingValueCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property OrientationConv() As String
        Get
            ' For the excluded launch client, -1000 is not shown as sun tracking; it passes
            ' through the converter as an ordinary number.
            If Me.Orientation = -1000 And LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                Return rm.GetString("LBL_SunTracking")
            Else
                Return Converter.GetStringByValue(Me.Orientation, 221, 0, -1)
            End If
        End Get
        Set(ByVal Value As String)
            ' Choosing tracking under the excluded launch client leaves Orientation unchanged.
            If Value = rm.GetString("LBL_SunTracking") Then
                If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                    Me.Orientation = -1000
                End If
            ElseIf Value = rm.GetString("LBL_Value") Then
                ' The Value entry only clears the tracking marker: -1000 becomes 0, while an
                ' existing numeric orientation such as 135 is kept.
                If Me.Orientation = -1000 Then
                    Me.Orientation = 0
                End If
            Else
                ' Any other text is parsed as a number.
                Me.Orientation = Converter.GetValueByString(Value, 221, -1, 0)
            End If
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property Inclination() As Double
        Get
            Return InclinationField
        End Get
        Set(ByVal Value As Double)
            InclinationField = Value
        End Set
    End Property

    <OurDisplayName("LBL_PanelInclination")>
    <OurCategory("LBL_PanelProperties")>
    <ComponentModel.Editor(GetType(PanelTrackingValueCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property InclinationConv() As String
        Get
            ' This uses the same sun-tracking and Value handling as OrientationConv, applied to
            ' Inclination.
            If Me.Inclination = -1000 And LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                Return rm.GetString("LBL_SunTracking")
            Else
                Return Converter.GetStringByValue(Me.Inclination, 221, 0, -1)
            End If
        End Get
        Set(ByVal Value As String)
            If Value = rm.GetString("LBL_SunTracking") Then
                If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                    Me.Inclination = -1000
                End If
            ElseIf Value = rm.GetString("LBL_Value") Then
                ' The Value entry turns the -1000 tracking marker into 0 and leaves a numeric
                ' inclination as it is.
                If Me.Inclination = -1000 Then
                    Me.Inclination = 0
                End If
            Else
                Me.Inclination = Converter.GetValueByString(Value, 221, -1, 0)
            End If
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property SurfaceArea() As Double
        Get
            Return SurfaceAreaField
        End Get
        Set(ByVal Value As Double)
            SurfaceAreaField = Value
        End Set
    End Property

    <OurDisplayName("LBL_PanelSurfaceArea")>
    <OurCategory("LBL_PanelProperties")>
    Public Property SurfaceAreaConv() As String
        Get
            Return Converter.GetStringByValue(Me.SurfaceArea, 81, 0, -1)
        End Get
        Set(ByVal Value As String)
            Me.SurfaceArea = Converter.GetValueByString(Value, 81, -1, 0)
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property SolarReflectance() As Double
        Get
            Return SolarReflectanceField
        End Get
        Set(ByVal Value As Double)
            SolarReflectanceField = Value
        End Set
    End Property

    <OurDisplayName("LBL_PanelSolarReflectance")>
    <OurCategory("LBL_PanelProperties")>
    Public Property SolarReflectanceConv() As String
        Get
            Return Converter.GetStringByValue(Me.SolarReflectance, 201, 0, -1)
        End Get
        Set(ByVal Value As String)
            Me.SolarReflectance = Converter.GetValueByString(Value, 201, -1, 0)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The copy gets this panel's GUID, so until the copy is exported, RetrieveResults on it would
    ''' match the same TPD component as the source.
    ''' </summary>
    Public Overrides Function Clone(ByVal srcs As Dictionary(Of FuelSource, FuelSource)) As Renewable
        Dim pan As New SHWPanel
        pan.Name = Me.Name
        pan.GUID = MyBase.GUID
        pan.Capacity = Me.Capacity
        pan.AlphaOne = Me.AlphaOne
        pan.AlphaTwo = Me.AlphaTwo
        pan.MaximumEfficiency = Me.MaximumEfficiency
        pan.Multiplicity = Me.Multiplicity
        pan.DesignFlowRatePerM2 = Me.DesignFlowRatePerM2

        ' The new copy is on no surface, so the setter's surface check keeps the copied mode.
        pan.PanelCalcType = Me.PanelCalcType
        pan.Orientation = Me.Orientation
        pan.Inclination = Me.Inclination
        pan.SurfaceArea = Me.SurfaceArea
        pan.SolarReflectance = Me.SolarReflectance

        Return pan
    End Function

    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom, ByVal offset As System.Drawing.Point) As TPD.PlantComponent
        Dim CMpanel As TPD.SolarPanel
        CMpanel = plnt.AddSolarPanel()
        CMpanel.Name = Me.Name
        CMpanel.AlphaOne = Me.AlphaOne
        CMpanel.AlphaTwo = Me.AlphaTwo
        CMpanel.Capacity = Me.Capacity
        CMpanel.DesignPressureDrop = Me.DesignPressureDrop
        CMpanel.EtaZero = Me.MaximumEfficiency
        ' NoNegativeLoad is set to -1 on every exported panel, whatever the panel's own settings.
        CMpanel.NoNegativeLoad = -1
        CMpanel.Multiplicity = Me.Multiplicity
        CMpanel.DesignFlowPerM2 = Me.DesignFlowRatePerM2

        ' Geometry is sent only in SpecifyValues mode. In UseZoneSurface mode the TPD panel keeps
        ' whatever zone-surface flag, orientation, inclination, area and reflectance it was
        ' created with.
        If Me.PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
            CMpanel.UseZoneSurface = 0
            ' A -1000 tracking marker is passed through unchanged.
            CMpanel.Orientation.Value = Me.Orientation
            CMpanel.Inclination.Value = Me.Inclination
            CMpanel.Area = Me.SurfaceArea
            CMpanel.Reflectance = Me.SolarReflectance
        End If

        ' This replaces the panel's GUID with the TPD component's GUID, which RetrieveResults
        ' later matches on; TPDObject keeps a reference to the live component.
        GUID = CStr(CMpanel.GUID)
        TPDObject = CMpanel
        Return CMpanel
    End Function

    Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As ResultContainer
        Dim Results As System.Array
        Dim plnt As TPD.PlantRoom
        Dim CompCount As Integer
        Dim CMcomponent As TPD.PlantComponent
        Dim CMpanel As TPD.SolarPanel
        Dim GUID As String
        Dim e As Exception

        ' Only the first plant room is searched.
        plnt = doc.EnergyCentre.GetPlantRoom(1)
        CompCount = plnt.GetComponentCount()
        For CompNumber As Integer = 1 To CompCount
            CMcomponent = plnt.GetComponent(CompNumber)
            GUID = ""
            Try
                ' Components that are not solar panels fail this cast; the exception is caught,
                ' GUID stays empty, and the loop moves on to the next component.
                GUID = CStr(CType(CMcomponent, TPD.SolarPanel).GUID)
            Catch ex As Exception
                e = ex
            End Try
            ' The local GUID variable shadows the inherited property, so Me.GUID is written out
            ' explicitly for the comparison.
            If GUID = Me.GUID Then
                Me.TPDObject = CMcomponent
                Exit For
            End If
        Next

        ' If no component matched, TPDObject keeps whatever an earlier Export or search stored
        ' there.
        CMpanel = CType(Me.TPDObject, TPD.SolarPanel)
        ' Requests totals combined by sum; the remaining numeric arguments are passed to TPD
        ' unchanged.
        Results = CMpanel.GetResultsData(TPD.tpdResultsPeriod.dnTotal, TPD.tpdCombinerType.dnSum, 4, 1, 8760)

        ' The results are returned under the SHWGenerated category, with Nothing as the third
        ' argument.
        Return New ResultContainer(Me, ResultCategoryType.SHWGenerated, Nothing, Results)
    End Function

    Public Overrides Sub Serialise(node As XmlWrapper)
        ' Base fields are written first, then each raw field under a fixed key; these keys and the
        ' integer form of PanelCalcTypeField must stay in step with the code that reads them back.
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

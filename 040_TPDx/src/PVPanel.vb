' Describes a photovoltaic panel as a renewable plant item and lets a property grid edit it. The
' grid edits it through localized string properties that Converter turns into the raw Double
' fields, using a numeric code per quantity. The panel can be cloned with fuel sources remapped,
' exported into a TPD plant room as a PV component, and read back as 8760 hourly results. It also
' writes and reads its fields through XmlWrapper. PVEditor opens a modal form over the panel's
' efficiency point list. ResultContainer carries one 8760-value hourly series with the object,
' fuel source and category it belongs to.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports pdChap4Table = TPDx.PlantSizeData.TableType
Imports TprsType = TPDx.tpdxEnums.TplantReportsSection
Imports TprsReportingNodeObject = TPDx.TPlantReportingNodeSelections.TplantReportsNodeSelection

''' <summary>
''' Each raw Double property is hidden from the grid with Browsable(False) and is shown through a
''' paired *Conv string property, which formats on read and parses on write.
''' </summary>
Public Class PVPanel

    Inherits Renewable

    Private SolarConversionEfficiencyField As Double = 1.0
    ''' <summary>
    ''' -1.0 marks the inverter as sized rather than given a value; ACInverterSizeConv shows it as
    ''' LBL_Sized, and Export then uses inverter type 2 with the design condition.
    ''' </summary>
    Private ACInverterSizeField As Double = -1.0
    ''' <summary>
    ''' Efficiency curve as X/Y points; Export sends them to a TPD modifier table in list order, and
    ''' the constructor seeds three of them.
    ''' </summary>
    Private EfficiencyField As New List(Of PVPoint)
    Private FuelSourceField As FuelSource = Nothing
    Private MultiplicityField As Double = 1.0
    Private designConditionField As DesignCondition = Nothing
    ''' <summary>
    ''' Held as Integer and cast to the enum on read; it is serialised as the Integer.
    ''' </summary>
    Private PanelCalcTypeField As Integer
    ''' <summary>
    ''' Orientation and Inclination use -1000.0 to mean sun tracking; the Conv properties translate
    ''' it to and from LBL_SunTracking.
    ''' </summary>
    Private OrientationField As Double
    Private InclinationField As Double
    Private SurfaceAreaField As Double
    Private SolarReflectanceField As Double
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' PanelCalcType is assigned through its setter here, so the surface scan and the ActiveGrid
    ''' refresh already run during construction.
    ''' </summary>
    Public Sub New()
        Type = tpdxEnums.RenewableType.PV
        Name = rm.GetString("LBL_NewPVPanel")

        PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface
        Orientation = 180.0
        'Default Efficiency 20%
        Dim P0 As PVPoint = New PVPoint
        Dim P1 As PVPoint = New PVPoint
        Dim P2 As PVPoint = New PVPoint

        ' All three points share Y = 20, so the curve is flat across X from 0 to 1000 until it is
        ' edited.
        P0.X = 0 : P0.Y = 20
        P1.X = 500 : P1.Y = 20
        P2.X = 1000 : P2.Y = 20

        EfficiencyField.Add(P0)
        EfficiencyField.Add(P1)
        EfficiencyField.Add(P2)
    End Sub

    <Browsable(False)> Public Property FuelSource As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As FuelSource)
            FuelSourceField = value
        End Set
    End Property

    <Browsable(False)> Public Property SolarConversionEfficiency As Double
        Get
            Return SolarConversionEfficiencyField
        End Get
        Set(value As Double)
            SolarConversionEfficiencyField = value
        End Set
    End Property
    <OurDisplayName("LBL_MultiplicationFactor"), OurCategory("LBL_Renewable")>
    Public Property Multiplicity As Double
        Get
            Return MultiplicityField
        End Get
        Set(value As Double)
            MultiplicityField = value
        End Set
    End Property

    <OurDisplayName("LBL_SolarConversionFactor"), OurCategory("LBL_Renewable")>
    Public Property SolarConversionEfficiencyConv As String
        Get
            Return Converter.GetStringByValue(SolarConversionEfficiencyField, 213, 0, -1)
        End Get
        Set(value As String)
            Dim newVal As Double = Converter.GetValueByString(value, 213)
            SolarConversionEfficiencyField = newVal
        End Set
    End Property

    <Browsable(False)> Public Property ACInverterSize As Double
        Get
            Return ACInverterSizeField
        End Get
        Set(value As Double)
            ACInverterSizeField = value
        End Set
    End Property

    <OurDisplayName("LBL_ACInverterSize"), OurCategory("LBL_Renewable"), Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property ACInverterSizeConv As String
        Get
            Dim res As String = ""
            ' Under UKBRStudio the grid always shows LBL_Sized, whatever number is stored.
            If ACInverterSizeField = -1.0 Or tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then res = rm.GetString("LBL_Sized") Else res = Converter.GetStringByValue(ACInverterSizeField, 51, 0, -1)
            Return res
        End Get
        Set(value As String)
            ' Under UKBRStudio the inverter is forced to sized. Otherwise LBL_Sized sets the -1.0
            ' marker, LBL_Value switches to a fixed numeric default, and any other text is parsed
            ' with the same code the getter formats with.
            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                ACInverterSizeField = -1.0
            ElseIf value = rm.GetString("LBL_Sized") Then
                ACInverterSizeField = -1.0
            ElseIf value = rm.GetString("LBL_Value") Then
                ACInverterSizeField = 5000.0 ' 5KW default
            Else
                ACInverterSizeField = Converter.GetValueByString(value, 51)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Wraps the live point list so the grid cell shows the LBL_ClickToEdit text instead of the
    ''' list. The wrapper holds the same list reference, so edits made through it change the panel's
    ''' own curve.
    ''' </summary>
    Public Class PVProfileObject
        Public profiles As List(Of PVPoint)
        Private rm As Resources.ResourceManager = My.Resources.ResourceManager
        Public Sub New(prof As List(Of PVPoint))
            profiles = prof
        End Sub

        Public Overrides Function ToString() As String
            Return rm.GetString("LBL_ClickToEdit")
        End Function
    End Class
    <OurDisplayName("LBL_EfficiencyProfile"), OurCategory("LBL_Renewable"), Editor(GetType(PVEditor), GetType(UITypeEditor))>
    Public ReadOnly Property Profiles As PVProfileObject
        Get
            ' A new wrapper is built on each read, but it always points at EfficiencyField itself,
            ' not at a copy.
            Return New PVProfileObject(EfficiencyProfile)
        End Get
    End Property

    <Browsable(False)>
    <OurDisplayName("LBL_EfficiencyProfile"), OurCategory("LBL_Renewable"), Editor(GetType(PVEditor), GetType(UITypeEditor))>
    Public Property EfficiencyProfile As List(Of PVPoint)
        Get
            Return EfficiencyField
        End Get
        Set(value As List(Of PVPoint))
            EfficiencyField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property DesignCondition As DesignCondition
        Get
            Return designConditionField
        End Get
        Set(value As DesignCondition)
            designConditionField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property PanelCalcType As tpdxEnums.PanelCalcType
        Get
            Return CType(PanelCalcTypeField, tpdxEnums.PanelCalcType)
        End Get
        Set(value As tpdxEnums.PanelCalcType)
            ' After storing the value, the setter scans the project's surfaces. If any surface has
            ' this panel as its Renewable, the field is reset to 0, so an attached panel keeps 0
            ' whatever is assigned. The grid is refreshed so the Conv text follows.
            PanelCalcTypeField = value
            If TheProject IsNot Nothing Then
                For Each surf As Surface In TheProject.Surfaces
                    If surf.Renewable Is Me Then
                        PanelCalcTypeField = 0
                        Exit For
                    End If
                Next
            End If
            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
        End Set
    End Property

    <OurDisplayName("LBL_CalculationMethod"), OurCategory("LBL_Renewable"), Editor(GetType(PanelCalcTypeCombo), GetType(UITypeEditor))>
    Public Property PanelCalcTypeConv As String
        Get
            Dim res As String = ""
            ' A stored value that matches neither case yields an empty string.
            Select Case PanelCalcType
                Case tpdxEnums.PanelCalcType.UseZoneSurface
                    res = rm.GetString("LBL_UseZoneSurface")
                Case tpdxEnums.PanelCalcType.SpecifyValues
                    res = rm.GetString("LBL_SpecifyValues")
            End Select
            Return res
        End Get
        Set(value As String)
            ' Text that matches neither label is ignored, and the calculation type stays as it
            ' was.
            If value = rm.GetString("LBL_SpecifyValues") Then
                PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues
            ElseIf value = rm.GetString("LBL_UseZoneSurface") Then
                PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface
            End If
        End Set
    End Property
    <Browsable(False)> Public Property Orientation As Double
        Get
            Return OrientationField
        End Get
        Set(value As Double)
            OrientationField = value
        End Set
    End Property

    <OurDisplayName("LBL_Orientation"), OurCategory("LBL_PanelProperties"), Editor(GetType(PanelTrackingValueCombo), GetType(UITypeEditor))>
    Public Property OrientationConv As String
        Get
            Dim res As String
            ' The tracking label is shown only outside UKBRStudio. There, a stored -1000.0 is
            ' formatted as a plain number instead.
            If OrientationField = -1000.0 And Not tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                res = rm.GetString("LBL_SunTracking")
            Else
                res = Converter.GetStringByValue(OrientationField, 221, 0, -1)
            End If
            Return res
        End Get
        Set(value As String)
            ' Under UKBRStudio, choosing sun tracking is ignored. LBL_Value turns a tracking
            ' marker into 0.0 but keeps an earlier number, and anything else is parsed as the
            ' angle.
            If value = rm.GetString("LBL_SunTracking") Then
                If Not tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                    OrientationField = -1000.0
                End If
            ElseIf value = rm.GetString("LBL_Value") Then
                ' Not sun tracking
                'So we are entering a numeric.  
                ' If it was tracking previously, then set to zero
                If OrientationField = -1000.0 Then OrientationField = 0.0
                'otherwise don't change the value previously set
            Else 'new value
                OrientationField = Converter.GetValueByString(value, 221)
            End If

        End Set
    End Property
    <Browsable(False)> Public Property Inclination As Double
        Get
            Return InclinationField
        End Get
        Set(value As Double)
            InclinationField = value
        End Set
    End Property

    <OurDisplayName("LBL_Inclination"), OurCategory("LBL_PanelProperties"), Editor(GetType(PanelTrackingValueCombo), GetType(UITypeEditor))>
    Public Property InclinationConv As String
        Get
            Dim res As String
            If InclinationField = -1000.0 And Not tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                res = rm.GetString("LBL_SunTracking")
            Else
                res = Converter.GetStringByValue(InclinationField, 221, 0, -1)
            End If

            Return res
        End Get
        Set(value As String)
            ' Same sentinel handling as OrientationConv, applied to the inclination field.
            If value = rm.GetString("LBL_SunTracking") Then
                If Not tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                    InclinationField = -1000.0

                End If
            ElseIf value = rm.GetString("LBL_Value") Then
                ' Not sun tracking
                'So we are entering a numeric.  
                ' If it was tracking previously, then set to zero
                If InclinationField = -1000.0 Then InclinationField = 0.0
                'otherwise don't change the value previously set
            Else
                InclinationField = Converter.GetValueByString(value, 221)
            End If

        End Set
    End Property
    <Browsable(False)> Public Property SurfaceArea As Double
        Get
            Return SurfaceAreaField
        End Get
        Set(value As Double)
            SurfaceAreaField = value
        End Set
    End Property

    <OurDisplayName("LBL_SurfaceArea"), OurCategory("LBL_PanelProperties")>
    Public Property SurfaceAreaConv As String
        Get
            Return Converter.GetStringByValue(SurfaceAreaField, 81, 0, -1)
        End Get
        Set(value As String)
            SurfaceAreaField = Converter.GetValueByString(value, 81)
        End Set
    End Property
    <Browsable(False)> Public Property SolarReflectance As Double
        Get
            Return SolarReflectanceField
        End Get
        Set(value As Double)
            SolarReflectanceField = value
        End Set
    End Property

    <OurDisplayName("LBL_SolarReflectance"), OurCategory("LBL_PanelProperties")>
    Public Property SolarReflectanceConv As String
        Get
            Return Converter.GetStringByValue(SolarReflectanceField, 201, 0, -1)
        End Get
        Set(value As String)
            SolarReflectanceField = Converter.GetValueByString(value, 201)
        End Set
    End Property


    ''' <summary>
    ''' Copies the scalar settings and the GUID, so the clone shares the source's GUID.
    ''' DesignCondition is shared by reference. FuelSource is swapped for its counterpart in srcs,
    ''' or left as Nothing when it is absent from the map. The efficiency points are copied one by
    ''' one.
    ''' </summary>
    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource)) As Renewable
        Dim R As New PVPanel
        R.Name = Name
        R.GUID = GUID
        R.SolarConversionEfficiency = SolarConversionEfficiency
        R.ACInverterSize = ACInverterSize
        R.Multiplicity = Multiplicity
        R.DesignCondition = DesignCondition

        ' Goes through the setter, but the new panel is not yet on any surface, so the value is
        ' kept.
        R.PanelCalcType = PanelCalcType
        R.Orientation = Orientation
        R.Inclination = Inclination
        R.SurfaceArea = SurfaceArea
        R.SolarReflectance = SolarReflectance

        Dim cfuel As FuelSource = Nothing
        If Me.FuelSource IsNot Nothing AndAlso srcs.ContainsKey(Me.FuelSource) Then
            cfuel = srcs(Me.FuelSource)
        End If
        R.FuelSource = cfuel

        ' The clone's constructor already added three default points; clearing them keeps them
        ' from preceding the copied curve.
        R.EfficiencyProfile.Clear()
        For Each pt As PVPoint In Me.EfficiencyProfile
            Dim newPt As New PVPoint
            newPt.X = pt.X
            newPt.Y = pt.Y
            R.EfficiencyProfile.Add(newPt)
        Next
        Return R

    End Function

    ''' <summary>
    ''' Creates a PV component in the plant room and fills it from this panel. The panel's GUID and
    ''' TPDObject are then replaced by those of the new component, which RetrieveResults later uses
    ''' to find it.
    ''' </summary>
    Public Overrides Function Export(plnt As TPD.PlantRoom, offset As Point) As TPD.PlantComponent
        Dim PV As TPD.PVPanel = plnt.AddPVPanel

        PV.SetPosition(offset.X, offset.Y)
        PV.PanelEfficiency.Value = SolarConversionEfficiency
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            PV.InverterSize.Type = 2
            If DesignCondition IsNot Nothing Then
                PV.InverterSize.AddDesignCondition(DesignCondition.TPDObject)
            End If
        Else
            ' Compares the displayed text, so it is sized exactly when the field holds the -1.0
            ' marker. Type 2 takes the design condition when one exists, and type 1 takes the
            ' stored size.
            If ACInverterSizeConv = rm.GetString("LBL_Sized") Then
                PV.InverterSize.Type = 2
                If DesignCondition IsNot Nothing Then
                    PV.InverterSize.AddDesignCondition(DesignCondition.TPDObject)
                End If
            Else
                PV.InverterSize.Type = 1
                PV.InverterSize.Value = ACInverterSize
            End If
        End If
        PV.Name = Name
        PV.Description = Description
        If FuelSource IsNot Nothing Then
            PV.SetFuelSource(1, FuelSource.TPDObject)
        End If
        PV.Multiplicity = Multiplicity
        GUID = PV.GUID
        TPDObject = PV
        ' Leaves the table added below as the efficiency's only modifier.
        PV.PanelEfficiency.ClearModifiers()

        Dim PTbl As TPD.ProfileDataModifierTable
        PTbl = PV.PanelEfficiency.AddModifierTable
        PTbl.Multiplier = CType(0, TPD.tpdProfileDataModifierMultiplier)
        PTbl.SetVariable(1, CType(26, TPD.tpdProfileDataVariableType))
        ' The table is emptied before the curve is loaded, so it holds exactly the panel's points.
        PTbl.Clear()

        For Each pt As PVPoint In EfficiencyProfile
            PTbl.AddPoint(pt.X, pt.Y)
        Next

        ' Only SpecifyValues sends orientation, inclination, area and reflectance, and it clears
        ' UseZoneSurface. In the other mode the component keeps the values it was created with.
        If Me.PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
            PV.UseZoneSurface = 0
            PV.Orientation.Value = Orientation
            PV.Inclination.Value = Inclination
            PV.Area = SurfaceArea
            PV.Reflectance = SolarReflectance
        End If
        PV.MinIrradiance = 0
        PV.PowerTempCoeff = 0

        Return PV
    End Function

    ''' <summary>
    ''' Walks the components of plant room 1 and matches them by GUID. A component that is not a
    ''' PVPanel fails the cast, which is swallowed, so its GUID stays empty. If nothing matches,
    ''' TPDObject keeps whatever it held before. Results are then read from that object.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ResultContainer
        ' This local rm shadows the resource manager field inside this method.
        Dim rm = doc.EnergyCentre.GetPlantRoom(1)
        For i As Integer = 1 To rm.GetComponentCount
            Dim comp As TPD.PlantComponent = rm.GetComponent(i)
            Dim PVGUID As String = ""
            Try
                PVGUID = CType(comp, TPD.PVPanel).GUID
            Catch ex As Exception

            End Try
            If PVGUID = GUID Then
                TPDObject = comp
                Exit For
            End If
        Next

        ' Requests the hourly series from index 1 through 8760; ResultContainer's Array
        ' constructor expects it indexed from 1.
        Dim x As Array = CType(TPDObject, TPD.PVPanel).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 1, 1, 8760)

        Return New ResultContainer(Me, ResultCategoryType.PVGenerated, FuelSource, x)
    End Function
    ''' <summary>
    ''' Callback passed to SerialiseIndex, which sets the field directly without going through the
    ''' property.
    ''' </summary>
    Public Sub SetDesignCondition(y As DesignCondition)
        designConditionField = y
    End Sub
    Public Sub SetFuelSource(y As FuelSource)
        FuelSourceField = y
    End Sub
    ''' <summary>
    ''' The base fields go first, then each field under a fixed key. FuelSource and designCondition
    ''' are written by their position in the plant room's lists and restored through the Set*
    ''' callbacks.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("SolarConversionEfficiency", SolarConversionEfficiencyField)
        node.Serialise("ACInverterSize", ACInverterSizeField)
        node.Serialise(Of PVPoint)("Efficiency", EfficiencyField)
        node.SerialiseIndex("FuelSource", TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("Multiplicity", MultiplicityField)
        node.SerialiseIndex("designCondition", TheProject.Plantroom.DesignConditions, designConditionField, AddressOf SetDesignCondition)
        node.Serialise("PanelCalcType", PanelCalcTypeField)
        node.Serialise("Orientation", OrientationField)
        node.Serialise("Inclination", InclinationField)
        node.Serialise("SurfaceArea", SurfaceAreaField)
        node.Serialise("SolarReflectance", SolarReflectanceField)

    End Sub
End Class
''' <summary>
''' Grid editor for PVPanel.Profiles. Its Modal style gives the grid cell an ellipsis button that
''' opens frmPVEditor.
''' </summary>
Public Class PVEditor
    Inherits System.Drawing.Design.UITypeEditor

    ' Indicates whether the UITypeEditor provides a form-based (modal) dialog,  
    ' drop down dialog, or no UI outside of the properties window.
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return System.Drawing.Design.UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' value is the PVProfileObject, and its profiles field is accessed late-bound. The form edits
    ''' that list in place, so the same object is returned. Without an editor service, no form is
    ''' shown.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If editorService IsNot Nothing Then
            Using frm As New frmPVEditor(value.profiles)
                editorService.ShowDialog(frm)
            End Using
        End If
        Return value
    End Function
End Class

''' <summary>
''' Holds one hourly series of 8760 values for an object, a fuel source and a result category;
''' GetAnnualValue sums the whole series.
''' </summary>
Public Class ResultContainer
    Public Sub New(obj As Object, type As ResultCategoryType, src As FuelSource, vals As Array)
        objField = obj
        fuelSourceField = src
        resultTypeField = type
        ' sval(8759) has 8760 slots, 0 to 8759. Source index i goes to i - 1, so vals(1) fills
        ' sval(0).
        Dim sval(8759) As Single
        Dim vl As Single
        For i As Integer = 1 To 8760
            vl = vals(i)
            ' NaN becomes 0 so that later sums stay finite. For example, vals = {NaN, 3, …} gives
            ' sval(0) = 0 and sval(1) = 3.
            If Single.IsNaN(vl) Then
                vl = 0.0
            End If
            sval(i - 1) = vl
        Next
        valuesField = sval
    End Sub
    ''' <summary>
    ''' Stores the caller's array as given, with no copy and no length check.
    ''' </summary>
    Public Sub New(obj As Object, type As ResultCategoryType, src As FuelSource, vals As Single())
        objField = obj
        fuelSourceField = src
        resultTypeField = type
        valuesField = vals
    End Sub


    ''' <summary>
    ''' Scales vals in place, so the caller's array is changed and then stored. For example, vals(0)
    ''' = 10 and prop(0) = 0.5 leave 5 in both vals and Values. Both arrays need at least 8760
    ''' elements.
    ''' </summary>
    Public Sub New(obj As Object, type As ResultCategoryType, src As FuelSource, vals As Single(), prop As Single())
        objField = obj
        fuelSourceField = src
        resultTypeField = type
        For i As Integer = 0 To 8759
            vals(i) *= prop(i)
        Next

        valuesField = vals
    End Sub
    ''' <summary>
    ''' The function name serves as the running total. Values must hold at least 8760 entries, or
    ''' the loop goes out of range.
    ''' </summary>
    Public Function GetAnnualValue() As Single
        GetAnnualValue = 0
        For i As Integer = 0 To 8759
            GetAnnualValue += valuesField(i)
        Next
        Return GetAnnualValue
    End Function
    Private bruklHVACMonitoringField As Boolean
    Public Property BRUKL_HVACMonitoring As Boolean
        Get
            Return Me.bruklHVACMonitoringField
        End Get
        Set(ByVal value As Boolean)
            bruklHVACMonitoringField = value
        End Set
    End Property
    Private objField As Object
    Public Property Obj() As Object
        Get
            Return Me.objField
        End Get
        Set(ByVal value As Object)
            objField = value
        End Set
    End Property
    Private resultTypeField As ResultCategoryType
    Public Property Type As ResultCategoryType
        Get
            Return Me.resultTypeField
        End Get
        Set(ByVal value As ResultCategoryType)
            resultTypeField = value
        End Set
    End Property

    Private fuelSourceField As FuelSource = Nothing
    Public Property FuelSource As FuelSource
        Get
            Return Me.fuelSourceField
        End Get
        Set(ByVal value As FuelSource)
            fuelSourceField = value
        End Set
    End Property
    Private valuesField As Single()
    Public Property Values As Single()
        Get
            Return Me.valuesField
        End Get
        Set(ByVal value As Single())
            valuesField = value
        End Set
    End Property

End Class

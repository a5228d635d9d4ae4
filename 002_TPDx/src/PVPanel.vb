' Models a photovoltaic panel as a Renewable in a plant room, keeping raw numeric fields that the
' property grid edits through string "Conv" properties converted by Converter. Sentinel values
' stand for modes: -1 in the inverter size means sized, and -1000 in orientation or inclination
' means sun tracking. Both are shown as labels unless LCUKBR() is true. Export builds the matching
' TPD.PVPanel from these fields and records its GUID and object, which RetrieveResults later uses
' to find the component again and wrap its annual results. Clone and Serialise copy or persist the
' same fields.
Imports TPDx.tpdxGlobals
Imports TPDx.tpdxMisc
Imports TPDx.tpdxEnums
Imports TPD
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Public Class PVPanel
    Inherits Renewable

#Region "Sub Types"
    ''' <summary>
    ''' Wrapper that lets the property grid show the efficiency list as one row; it holds the list
    ''' by reference, so the editor works on the panel's own points rather than a copy.
    ''' </summary>
    Public Class PVProfileObject
        Public Project As Model

        Public profiles As List(Of PVPoint)

        Public Sub New(ByVal prof As List(Of PVPoint))
            profiles = prof
        End Sub
        ''' <summary>
        ''' Shows a localised prompt in the grid cell instead of the type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return tpdxGlobals.RM.GetString("LBL_ClickToEdit")
        End Function
    End Class
#End Region

    Private SolarConversionEfficiencyField As Double = 1
    ''' <summary>
    ''' -1 is the sized sentinel; any other value is an explicit inverter size.
    ''' </summary>
    Private ACInverterSizeField As Double = -1
    ''' <summary>
    ''' The constructor fills this with three default points, and Export reads each Y as a
    ''' percentage.
    ''' </summary>
    Private EfficiencyField As New List(Of PVPoint)
    Private FuelSourceField As FuelSource = Nothing
    Private MultiplicityField As Double = 1
    Private designConditionField As DesignCondition = Nothing
    ''' <summary>
    ''' Stored as Integer but read and written through the PanelCalcType enum property.
    ''' </summary>
    Private PanelCalcTypeField As Integer
    Private OrientationField As Double
    Private InclinationField As Double
    Private SurfaceAreaField As Double
    Private SolarReflectanceField As Double

#Region "Properties"
    <Browsable(False)>
    Public Property FuelSource As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As FuelSource)
            FuelSourceField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property SolarConversionEfficiency As Double
        Get
            Return SolarConversionEfficiencyField
        End Get
        Set(value As Double)
            SolarConversionEfficiencyField = value
        End Set
    End Property

    <OurDisplayName("LBL_MultiplicationFactor")>
    <OurCategory("LBL_Renewable")>
    Public Property Multiplicity As Double
        Get
            Return MultiplicityField
        End Get
        Set(value As Double)
            MultiplicityField = value
        End Set
    End Property

    <OurDisplayName("LBL_SolarConversionFactor")>
    <OurCategory("LBL_Renewable")>
    Public Property SolarConversionEfficiencyConv As String
        Get
            ' Converter turns the stored value into display text and back using the numeric code
            ' given; the getter and setter use the same code, so a value round-trips.
            Return Converter.GetStringByValue(SolarConversionEfficiencyField, 213, 0, -1)
        End Get
        Set(value As String)
            Dim v As Double = Converter.GetValueByString(value, 213, -1, 0)
            SolarConversionEfficiencyField = v
        End Set
    End Property

    <Browsable(False)>
    Public Property ACInverterSize As Double
        Get
            Return ACInverterSizeField
        End Get
        Set(value As Double)
            ACInverterSizeField = value
        End Set
    End Property

    <OurDisplayName("LBL_ACInverterSize")>
    <OurCategory("LBL_Renewable")>
    <Editor(GetType(TPDx.SizedCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property ACInverterSizeConv As String
        Get
            Dim s As String = ""
            ' When LCUKBR() is true the cell always reads as sized, whatever number is stored,
            ' which matches Export forcing sizing in that mode.
            If ACInverterSizeField = -1 OrElse LCUKBR() Then
                s = tpdxGlobals.RM.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(ACInverterSizeField, 51, 0, -1)
            End If
            Return s
        End Get
        Set(value As String)
            ' For the UKBRStudio client every input resets the field to -1, so a typed size is
            ' discarded.
            Select Case LaunchClient
                Case LaunchClientType.UKBRStudio
                    ACInverterSizeField = -1
                Case Else
                    If value = tpdxGlobals.RM.GetString("LBL_Sized") Then
                        ACInverterSizeField = -1
                    ElseIf value = tpdxGlobals.RM.GetString("LBL_Value") Then
                        ' Choosing the value label switches from sized to an explicit size that
                        ' starts at 5000, which the getter then shows formatted by Converter; any
                        ' other text is parsed as a number.
                        ACInverterSizeField = 5000
                    Else
                        ACInverterSizeField = Converter.GetValueByString(value, 51, -1, 0)
                    End If
            End Select
        End Set
    End Property

    <OurDisplayName("LBL_EfficiencyProfile")>
    <OurCategory("LBL_Renewable")>
    <Editor(GetType(TPDx.PVEditor), GetType(Drawing.Design.UITypeEditor))>
    Public ReadOnly Property Profiles As PVPanel.PVProfileObject
        Get
            ' Builds a fresh wrapper on each read around the live EfficiencyField list, so edits
            ' made through it land directly in this panel's profile.
            Return New PVProfileObject(EfficiencyProfile)
        End Get
    End Property

    <Browsable(False)>
    <OurDisplayName("LBL_EfficiencyProfile")>
    <OurCategory("LBL_Renewable")>
    <Editor(GetType(TPDx.PVEditor), GetType(Drawing.Design.UITypeEditor))>
    Public ReadOnly Property EfficiencyProfile As List(Of PVPoint)
        Get
            Return EfficiencyField
        End Get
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
    Public Property PanelCalcType As PanelCalcType
        Get
            Return PanelCalcTypeField
        End Get
        Set(value As PanelCalcType)
            PanelCalcTypeField = value

            ' Whatever value was requested, a panel referenced by any surface of the project is
            ' forced back to UseZoneSurface; the check is skipped while the plant room has no
            ' project.
            If PlantRoom.Project IsNot Nothing Then
                For Each su As Surface In PlantRoom.Project.Surfaces
                    If su.Renewable Is Me Then
                        PanelCalcTypeField = PanelCalcType.UseZoneSurface
                        Exit For
                    End If
                Next
            End If

            ' Redraws the grid so the displayed method reflects any forced value.
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If
        End Set
    End Property

    <OurDisplayName("LBL_CalculationMethod")>
    <OurCategory("LBL_Renewable")>
    <Editor(GetType(TPDx.PanelCalcTypeCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property PanelCalcTypeConv As String
        Get
            'converts the private varibles and returns them in text 
            Dim s As String = ""
            ' Any enum value other than these two yields an empty string.
            Select Case PanelCalcType
                Case PanelCalcType.UseZoneSurface
                    s = tpdxGlobals.RM.GetString("LBL_UseZoneSurface")
                Case PanelCalcType.SpecifyValues
                    s = tpdxGlobals.RM.GetString("LBL_SpecifyValues")
            End Select
            Return s
        End Get
        Set(value As String)
            ' Text matching neither label is ignored and the current method is kept.
            If value = tpdxGlobals.RM.GetString("LBL_SpecifyValues") Then
                PanelCalcType = PanelCalcType.SpecifyValues
            ElseIf value = tpdxGlobals.RM.GetString("LBL_UseZoneSurface") Then
                PanelCalcType = PanelCalcType.UseZoneSurface
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property Orientation As Double
        Get
            Return OrientationField
        End Get
        Set(value As Double)
            OrientationField = value
        End Set
    End Property

    <OurDisplayName("LBL_Orientation")>
    <OurCategory("LBL_PanelProperties")>
    <Editor(GetType(TPDx.PanelTrackingValueCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property OrientationConv As String
        Get
            Dim s As String
            ' -1000 marks sun tracking; when LCUKBR() is true the stored value is shown as a plain
            ' number instead of the label.
            If OrientationField = -1000 AndAlso Not LCUKBR() Then
                s = tpdxGlobals.RM.GetString("LBL_SunTracking")
            Else
                s = Converter.GetStringByValue(OrientationField, 221, 0, -1)
            End If
            Return s
        End Get
        Set(value As String)
            ' When LCUKBR() is true, choosing sun tracking leaves the stored angle unchanged.
            If value = tpdxGlobals.RM.GetString("LBL_SunTracking") Then
                If Not LCUKBR() Then
                    OrientationField = -1000
                End If
            ElseIf value = tpdxGlobals.RM.GetString("LBL_Value") Then
                ' The value label replaces only the -1000 sentinel and keeps a real angle, so
                ' tracking becomes 0 while 45 stays 45.
                If OrientationField = -1000 Then
                    OrientationField = 0
                End If
            Else
                OrientationField = Converter.GetValueByString(value, 221, -1, 0)
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property Inclination As Double
        Get
            Return InclinationField
        End Get
        Set(value As Double)
            InclinationField = value
        End Set
    End Property

    <OurDisplayName("LBL_Inclination")>
    <OurCategory("LBL_PanelProperties")>
    <Editor(GetType(TPDx.PanelTrackingValueCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property InclinationConv As String
        Get
            Dim s As String
            If InclinationField = -1000 AndAlso Not LCUKBR() Then
                s = tpdxGlobals.RM.GetString("LBL_SunTracking")
            Else
                s = Converter.GetStringByValue(InclinationField, 221, 0, -1)
            End If
            Return s
        End Get
        Set(value As String)
            ' Same sentinel rules as OrientationConv, applied to the inclination field.
            If value = tpdxGlobals.RM.GetString("LBL_SunTracking") Then
                If Not LCUKBR() Then
                    InclinationField = -1000
                End If
            ElseIf value = tpdxGlobals.RM.GetString("LBL_Value") Then
                If InclinationField = -1000 Then
                    InclinationField = 0
                End If
            Else
                InclinationField = Converter.GetValueByString(value, 221, -1, 0)
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property SurfaceArea As Double
        Get
            Return SurfaceAreaField
        End Get
        Set(value As Double)
            SurfaceAreaField = value
        End Set
    End Property

    ''' <summary>
    ''' Surface area, like reflectance, orientation and inclination, is written to TPD only when the
    ''' calculation method is SpecifyValues.
    ''' </summary>
    <OurDisplayName("LBL_SurfaceArea")>
    <OurCategory("LBL_PanelProperties")>
    Public Property SurfaceAreaConv As String
        Get
            Return Converter.GetStringByValue(SurfaceAreaField, 81, 0, -1)
        End Get
        Set(value As String)
            SurfaceAreaField = Converter.GetValueByString(value, 81, -1, 0)
        End Set
    End Property

    <Browsable(False)>
    Public Property SolarReflectance As Double
        Get
            Return SolarReflectanceField
        End Get
        Set(value As Double)
            SolarReflectanceField = value
        End Set
    End Property

    <OurDisplayName("LBL_SolarReflectance")>
    <OurCategory("LBL_PanelProperties")>
    Public Property SolarReflectanceConv As String
        Get
            Return Converter.GetStringByValue(SolarReflectanceField, 201, 0, -1)
        End Get
        Set(value As String)
            SolarReflectanceField = Converter.GetValueByString(value, 201, -1, 0)
        End Set
    End Property
#End Region

#Region "Functions"
    ''' <summary>
    ''' A new panel calculates from the zone surface, faces 180 and has a flat three-point
    ''' efficiency profile.
    ''' </summary>
    Public Sub New(ByVal pl As Plantroom)
        MyBase.new(pl)
        Me.Type = RenewableType.PV
        Name = tpdxGlobals.RM.GetString("LBL_NewPVPanel")
        ' Set through the property so the surface check and grid refresh run.
        Me.PanelCalcType = PanelCalcType.UseZoneSurface
        Me.Orientation = 180

        Dim p1 As PVPoint
        Dim p2 As PVPoint
        Dim p3 As PVPoint

        p1 = New PVPoint()
        p2 = New PVPoint()
        p3 = New PVPoint()

        ' Every point has Y = 20, and Export divides Y by 100, so the curve is sent as a constant
        ' 0.2 at X 0, 500 and 1000.
        p1.X = 0
        p1.Y = 20

        p2.X = 500
        p2.Y = 20

        p3.X = 1000
        p3.Y = 20

        EfficiencyField.Add(p1)
        EfficiencyField.Add(p2)
        EfficiencyField.Add(p3)
    End Sub

    ''' <summary>
    ''' Copies each field into a new panel for plant room pl, keeping Name and GUID; the fuel source
    ''' is remapped through srcs, and a source missing from the map, or no source at all, leaves the
    ''' copy with Nothing.
    ''' </summary>
    Public Overrides Function Clone(ByVal pl As Plantroom, ByVal srcs As Dictionary(Of FuelSource, FuelSource)) As TPDx.Renewable
        Dim p As New PVPanel(pl)

        p.Name = Name
        p.GUID = GUID
        p.SolarConversionEfficiency = SolarConversionEfficiency
        p.ACInverterSize = ACInverterSize
        p.Multiplicity = Multiplicity
        p.PanelCalcType = PanelCalcType
        p.Orientation = Orientation
        p.Inclination = Inclination
        p.SurfaceArea = SurfaceArea
        p.SolarReflectance = SolarReflectance

        Dim fl As FuelSource = Nothing
        If FuelSource IsNot Nothing Then
            If srcs.ContainsKey(FuelSource) Then
                fl = srcs(FuelSource)
            End If
        End If
        p.FuelSource = fl

        ' The constructor has already added three default points, so they are cleared first; each
        ' source point is then copied into a new PVPoint, leaving the two panels with independent
        ' lists.
        p.EfficiencyProfile.Clear()
        For Each vc As PVPoint In EfficiencyProfile
            Dim pt As New PVPoint
            pt.X = vc.X
            pt.Y = vc.Y
            p.EfficiencyProfile.Add(pt)
        Next

        Return p
    End Function

    ''' <summary>
    ''' Creates a TPD.PVPanel in plnt at offset and writes this panel's settings to it; the panel
    ''' efficiency is SolarConversionEfficiency times 100, so the default of 1 is sent as 100.
    ''' </summary>
    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Drawing.Point) As TPD.PlantComponent
        Dim o As TPD.PVPanel = plnt.AddPVPanel()

        o.SetPosition(offset.X, offset.Y)

        'add solar conversion efficiency
        CType(o.PanelEfficiency, IProfileData).Value = SolarConversionEfficiency * 100

        'add ac inverter 
        If LCUKBR() Then
            ' A sized inverter takes its load from DesignCondition when one is set; otherwise the
            ' size stays sized with no design condition attached.
            CType(o.InverterSize, TPD.SizedVariable).Type = tpdSizedVariable.tpdSizedVariableSized
            If DesignCondition IsNot Nothing Then
                CType(o.InverterSize, TPD.SizedVariable).AddDesignCondition(CType(DesignCondition.TPDObject, DesignConditionLoad))
            End If
        ElseIf ACInverterSizeConv = tpdxGlobals.RM.GetString("LBL_Sized") Then
            ' Here the getter returns the sized label exactly when ACInverterSizeField is -1,
            ' because the branch above has already ruled out LCUKBR().
            CType(o.InverterSize, TPD.SizedVariable).Type = tpdSizedVariable.tpdSizedVariableSized
            If DesignCondition IsNot Nothing Then
                CType(o.InverterSize, TPD.SizedVariable).AddDesignCondition(CType(DesignCondition.TPDObject, DesignConditionLoad))
            End If
        Else
            CType(o.InverterSize, TPD.SizedVariable).Type = tpdSizedVariable.tpdSizedVariableValue
            o.InverterSize.Value = ACInverterSize
        End If

        'set the descriptions
        o.Name = Name
        o.Description = Description

        'add fuelsource
        If FuelSource IsNot Nothing Then
            ' Fuel source slot 1 is set only when a source is assigned; otherwise nothing is
            ' written.
            o.SetFuelSource(1, FuelSource.TPDObject)
        End If

        'set the multiplication factor
        o.Multiplicity = Multiplicity

        'store off the tpd object and guid
        GUID = CStr(o.GUID)
        ' Storing the new GUID and object here is what lets RetrieveResults match this component
        ' after the calculation.
        TPDObject = o

        'create the solar conversion period curve
        CType(o.PanelEfficiency, IProfileData).ClearModifiers()
        ' Earlier modifiers are removed, and one table is added that multiplies by X, keyed on the
        ' variable set below; its points are cleared before the profile is written.
        Dim efp As TPD.ProfileDataModifierTable = CType(CType(o.PanelEfficiency, IProfileData).AddModifierTable(), ProfileDataModifierTable)
        efp.Multiplier = tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplyX
        efp.SetVariable(1, CType(26, tpdProfileDataVariableType))
        efp.Clear()
        For Each v As PVPoint In EfficiencyProfile
            ' Y is held as a percentage and written as a fraction, so 20 becomes 0.2, while X
            ' passes through unchanged.
            efp.AddPoint(v.X, v.Y / 100)
        Next

        ' With UseZoneSurface none of these four values is written; a sun-tracking -1000 is passed
        ' through unchanged.
        If Me.PanelCalcType = PanelCalcType.SpecifyValues Then
            'set manual orientaiton calcualtions
            o.UseZoneSurface = 0
            CType(o.Orientation, IProfileData).Value = Orientation
            CType(o.Inclination, IProfileData).Value = Inclination
            o.Area = SurfaceArea
            o.Reflectance = SolarReflectance
        End If

        ' Minimum irradiance and the power temperature coefficient are always written as zero.
        o.MinIrradiance = 0
        o.PowerTempCoeff = 0

        Return o
    End Function

    ''' <summary>
    ''' Searches the first plant room of doc for a PVPanel whose GUID matches the one stored by
    ''' Export; if none matches, the TPDObject already held is used.
    ''' </summary>
    Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As ResultContainer
        Dim pl As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)

        'retrieve the new component
        For i As Integer = 1 To pl.GetComponentCount()
            Dim s As TPD.PlantComponent = pl.GetComponent(i)

            If TypeOf (s) Is TPD.PVPanel AndAlso CStr(CType(s, TPD.PVPanel).GUID) = GUID Then
                TPDObject = s
                Exit For
            End If
        Next

        'results
        Dim v As System.Array = CType(TPDObject, TPD.PVPanel).GetResultsData(TPD.tpdResultsPeriod.tpdAnnual, TPD.tpdCombinerType.tpdCombinerTypeNone, 1, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.PVGenerated, FuelSource, v)
    End Function

    ''' <summary>
    ''' These assign the fields directly, bypassing the property setters, and Serialise passes them
    ''' to SerialiseIndex so it can set the references.
    ''' </summary>
    Public Sub SetDesignCondition(ByVal y As TPDx.DesignCondition)
        designConditionField = y
    End Sub

    Public Sub SetFuelSource(ByVal y As TPDx.FuelSource)
        FuelSourceField = y
    End Sub

    ''' <summary>
    ''' Writes the base fields first, then each field under a fixed key; the fuel source and design
    ''' condition are stored as references into the project plant room's lists, using SetFuelSource
    ''' and SetDesignCondition to assign them.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As TPDx.XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("SolarConversionEfficiency", SolarConversionEfficiencyField)
        node.Serialise("ACInverterSize", ACInverterSizeField)
        node.Serialise("Efficiency", EfficiencyField, New Object() {})
        ' Needs PlantRoom.Project to be set, since both lists are read through it.
        node.SerialiseIndex("FuelSource", PlantRoom.Project.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("Multiplicity", MultiplicityField)
        node.SerialiseIndex("designCondition", PlantRoom.Project.Plantroom.DesignConditions, designConditionField, AddressOf SetDesignCondition)
        node.Serialise("PanelCalcType", PanelCalcTypeField)
        node.Serialise("Orientation", OrientationField)
        node.Serialise("Inclination", InclinationField)
        node.Serialise("SurfaceArea", SurfaceAreaField)
        node.Serialise("SolarReflectance", SolarReflectanceField)
    End Sub
#End Region

End Class

' Models a photovoltaic panel renewable inside a plantroom. Raw values sit in fields behind hidden
' properties, while the visible Conv properties convert them through tpdxGlobals.Converter for the
' property grid. Those properties also map sentinel values to localised labels: -1 inverter size
' means sized, and -1000 orientation or inclination means sun tracking. Export builds a
' TPD.PVPanel from these fields and adopts its GUID, which RetrieveResults later matches, so
' Export must run against the document first. Serialise stores the fuel source and design
' condition as positions in the plantroom's lists.
Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Imports EDSL.Controls
Imports TasConv
Imports Microsoft.Reporting.WinForms

Public Class PVPanel_v1
    Inherits Renewable

    ''' <summary>
    ''' Stored as a fraction; Export multiplies it by 100, so the default 1.0 goes out as 100.
    ''' </summary>
    Private SolarConversionEfficiencyField As Double = 1.0
    ''' <summary>
    ''' -1 is the sized sentinel read by ACInverterSizeConv and, through it, by Export.
    ''' </summary>
    Private ACInverterSizeField As Double = -1
    ''' <summary>
    ''' Points pair an irradiance X with an efficiency Y in percent; Export divides each Y by 100.
    ''' </summary>
    Private EfficiencyField As New List(Of PVPoint)
    Private FuelSourceField As IFuelSource = Nothing
    Private MultiplicityField As Double = 1
    Private designConditionField As DesignCondition = Nothing
    ''' <summary>
    ''' Kept as Integer so it serialises directly; PanelCalcType casts it to the enum.
    ''' </summary>
    Private PanelCalcTypeField As Integer
    Private OrientationField As Double
    Private InclinationField As Double
    Private SurfaceAreaField As Double
    Private SolarReflectanceField As Double

    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        Type = tpdxEnums.RenewableType.PV
        Name = tpdxGlobals.RM.GetString("LBL_NewPVPanel")
        ' Goes through the PanelCalcType setter, so it also scans project surfaces and refreshes
        ' the active grid.
        PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface
        Orientation = 180
        ' The three default points give a flat efficiency of 20 at X 0, 500 and 1000, which Export
        ' sends as a factor of 0.2.
        Dim t As New PVPoint
        Dim t2 As New PVPoint
        Dim t3 As New PVPoint
        t.X = 0
        t.Y = 20
        t2.X = 500
        t2.Y = 20
        t3.X = 1000
        t3.Y = 20
        EfficiencyField.Add(t)
        EfficiencyField.Add(t2)
        EfficiencyField.Add(t3)
    End Sub

    <Browsable(False)>
    Public Property FuelSource() As IFuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As IFuelSource)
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

    <OurCategory("LBL_Renewable")>
    <OurDisplayName("LBL_MultiplicationFactor")>
    Public Property Multiplicity() As Double
        Get
            Return MultiplicityField
        End Get
        Set(value As Double)
            MultiplicityField = value
        End Set
    End Property

    <OurCategory("LBL_Renewable")>
    <OurDisplayName("LBL_SolarConversionFactor")>
    Public Property SolarConversionEfficiencyConv As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(SolarConversionEfficiencyField, 213, 0, -1)
        End Get
        Set(value As String)
            Dim s As Double = tpdxGlobals.Converter.GetValueByString(value, 213, -1, 0)
            SolarConversionEfficiencyField = s
        End Set
    End Property

    <Browsable(False)>
    Public Property ACInverterSize() As Double
        Get
            Return ACInverterSizeField
        End Get
        Set(value As Double)
            ACInverterSizeField = value
        End Set
    End Property

    <OurCategory("LBL_Renewable")>
    <OurDisplayName("LBL_ACInverterSize")>
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property ACInverterSizeConv As String
        Get
            Dim s As String = ""
            ' Either the -1 sentinel or tpdxMisc.LCUKBR shows the sized label, so under LCUKBR a
            ' stored specified size is not displayed.
            If ACInverterSizeField = -1.0 OrElse tpdxMisc.LCUKBR Then
                s = tpdxGlobals.RM.GetString("LBL_Sized")
            Else
                s = tpdxGlobals.Converter.GetStringByValue(ACInverterSizeField, 51, 0, -1)
            End If

            Return s
        End Get
        Set(value As String)
            ' The setter checks tpdxGlobals.LaunchClient rather than tpdxMisc.LCUKBR as the getter
            ' does; for UKBRStudio any input is stored as sized.
            Select Case tpdxGlobals.LaunchClient
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    ACInverterSizeField = -1
                Case Else
                    If value = tpdxGlobals.RM.GetString("LBL_Sized") Then
                        ACInverterSizeField = -1

                    ElseIf value = tpdxGlobals.RM.GetString("LBL_Value") Then
                        ' Choosing the value label replaces the sentinel with a starting size of
                        ' 5000.0 that the user can then edit.
                        ACInverterSizeField = 5000.0
                    Else
                        ACInverterSizeField = tpdxGlobals.Converter.GetValueByString(value, 51, -1, 0)
                    End If
            End Select

        End Set
    End Property

    <OurCategory("LBL_Renewable")>
    <OurDisplayName("LBL_EfficiencyProfile")>
    <Editor(GetType(PVEditor), GetType(UITypeEditor))>
    Public ReadOnly Property Profiles As PVProfileObject
        Get
            ' Each read wraps the live list rather than a copy, so edits made through PVEditor
            ' change this panel's profile directly.
            Return New PVProfileObject(EfficiencyProfile)
        End Get
    End Property

    <Editor(GetType(PVEditor), GetType(UITypeEditor))>
    <OurCategory("LBL_Renewable")>
    <OurDisplayName("LBL_EfficiencyProfile")>
    <Browsable(False)>
    Public ReadOnly Property EfficiencyProfile As List(Of PVPoint)
        Get
            Return EfficiencyField
        End Get
    End Property


    <Browsable(False)>
    Public Property DesignCondition() As DesignCondition
        Get
            Return designConditionField
        End Get
        Set(value As DesignCondition)
            designConditionField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property PanelCalcType() As tpdxEnums.PanelCalcType
        Get
            Return CType(PanelCalcTypeField, tpdxEnums.PanelCalcType)
        End Get
        Set(value As tpdxEnums.PanelCalcType)
            PanelCalcTypeField = value
            ' If any project surface links to this panel through sf.Renewable, the stored value is
            ' forced to 0 whatever was requested; the first match ends the scan.
            If PlantRoom.Project IsNot Nothing Then
                For Each sf In PlantRoom.Project.Surfaces
                    If sf.Renewable Is Me Then
                        PanelCalcTypeField = 0
                        Exit For
                    End If
                Next
            End If

            ' Refreshing the active grid makes the possibly reverted value show at once.
            If tpdxGlobals.ActiveGrid IsNot Nothing Then
                tpdxGlobals.ActiveGrid.Refresh()
            End If
        End Set
    End Property

    <OurCategory("LBL_Renewable")>
    <OurDisplayName("LBL_CalculationMethod")>
    <Editor(GetType(PanelCalcTypeCombo), GetType(UITypeEditor))>
    Public Property PanelCalcTypeConv() As String
        Get
            Return PanelCalcType.ToFullString
        End Get
        Set(ByVal Value As String)
            ' Strings matching neither enum label are ignored and leave the type unchanged.
            If Value = tpdxEnums.PanelCalcType.SpecifyValues.ToFullString Then
                PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues
            ElseIf Value = tpdxEnums.PanelCalcType.UseZoneSurface.ToFullString Then
                PanelCalcType = tpdxEnums.PanelCalcType.UseZoneSurface
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property Orientation() As Double
        Get
            Return OrientationField
        End Get
        Set(value As Double)
            OrientationField = value
        End Set
    End Property

    <OurCategory("LBL_PanelProperties")>
    <OurDisplayName("LBL_Orientation")>
    <Editor(GetType(PanelTrackingValueCombo), GetType(UITypeEditor))>
    Public Property OrientationConv() As String
        Get
            Dim s As String = ""
            ' -1000 marks sun tracking; under tpdxMisc.LCUKBR the sentinel is not shown as the
            ' tracking label but formatted as a number.
            If OrientationField = -1000 AndAlso Not tpdxMisc.LCUKBR Then
                s = tpdxGlobals.RM.GetString("LBL_SunTracking")
            Else
                s = tpdxGlobals.Converter.GetStringByValue(OrientationField, 221, 0, -1)
            End If
            Return s
        End Get
        Set(value As String)
            If value = tpdxGlobals.RM.GetString("LBL_SunTracking") Then
                If Not tpdxMisc.LCUKBR Then
                    ' Under LCUKBR the tracking choice is dropped and the current orientation
                    ' stays.
                    OrientationField = -1000
                End If

            ElseIf value = tpdxGlobals.RM.GetString("LBL_Value") Then
                ' Picking the value label leaves a real orientation untouched and only replaces
                ' the tracking sentinel with 0.
                If OrientationField = -1000 Then
                    OrientationField = 0
                End If
            Else
                OrientationField = tpdxGlobals.Converter.GetValueByString(value, 221, -1, 0)
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property Inclination() As Double
        Get
            Return InclinationField
        End Get
        Set(value As Double)
            InclinationField = value
        End Set
    End Property

    <OurCategory("LBL_PanelProperties")>
    <OurDisplayName("LBL_Inclination")>
    <Editor(GetType(PanelTrackingValueCombo), GetType(UITypeEditor))>
    Public Property InclinationConv() As String
        Get
            Dim s As String = ""
            ' Same sentinel rule as OrientationConv, applied to the inclination.
            If InclinationField = -1000 AndAlso Not tpdxMisc.LCUKBR Then
                s = tpdxGlobals.RM.GetString("LBL_SunTracking")
            Else
                s = tpdxGlobals.Converter.GetStringByValue(InclinationField, 221, 0, -1)

            End If

            Return s
        End Get
        Set(value As String)
            ' Mirrors the OrientationConv setter: tracking is refused under LCUKBR, and the value
            ' label only clears the -1000 sentinel.
            If value = tpdxGlobals.RM.GetString("LBL_SunTracking") Then
                If Not tpdxMisc.LCUKBR Then
                    InclinationField = -1000
                End If

            ElseIf value = tpdxGlobals.RM.GetString("LBL_Value") Then
                If InclinationField = -1000 Then
                    InclinationField = 0
                End If
            Else

                InclinationField = tpdxGlobals.Converter.GetValueByString(value, 221, -1, 0)
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property SurfaceArea() As Double
        Get
            Return SurfaceAreaField
        End Get
        Set(value As Double)
            SurfaceAreaField = value

        End Set
    End Property

    <OurCategory("LBL_PanelProperties")>
    <OurDisplayName("LBL_SurfaceArea")>
    Public Property SurfaceAreaConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(SurfaceAreaField, 81, 0, -1)
        End Get
        Set(value As String)
            SurfaceAreaField = tpdxGlobals.Converter.GetValueByString(value, 81, -1, 0)
        End Set
    End Property

    <Browsable(False)>
    Public Property SolarReflectance() As Double
        Get
            Return SolarReflectanceField
        End Get
        Set(value As Double)
            SolarReflectanceField = value

        End Set
    End Property

    <OurCategory("LBL_PanelProperties")>
    <OurDisplayName("LBL_SolarReflectance")>
    Public Property SolarReflectanceConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(SolarReflectanceField, 201, 0, -1)
        End Get
        Set(value As String)
            SolarReflectanceField = tpdxGlobals.Converter.GetValueByString(value, 201, -1, 0)
        End Set
    End Property


    ''' <summary>
    ''' Copies settings into a new panel in pl. The fuel source is remapped through srcs, old to
    ''' new; a source missing from the dictionary leaves the clone with none.
    ''' </summary>
    Public Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource)) As Renewable
        Dim p As New PVPanel_v1(pl)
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
        Dim fs As IFuelSource = Nothing
        If FuelSource IsNot Nothing AndAlso srcs.ContainsKey(FuelSource) Then
            fs = srcs(FuelSource)
        End If
        p.FuelSource = fs
        ' The new panel's constructor already added three default points, so they are cleared, and
        ' the source points are copied into fresh PVPoint objects so the two lists stay separate.
        p.EfficiencyProfile.Clear()
        For Each pt In EfficiencyProfile
            Dim t As New PVPoint
            t.X = pt.X
            t.Y = pt.Y
            p.EfficiencyProfile.Add(t)
        Next

        Return p
    End Function

    ''' <summary>
    ''' Adds a new TPD panel on every call; offset sets its position in the TPD plantroom.
    ''' </summary>
    Public Overrides Function Export(plnt As TPD.PlantRoom, offset As Point) As TPD.PlantComponent
        Dim Pv As TPD.PVPanel = plnt.AddPVPanel()

        Pv.SetPosition(offset.X, offset.Y)
        Pv.PanelEfficiency.Value = SolarConversionEfficiency * 100.0

        ' tpdxMisc.LCUKBR forces a sized inverter even when a value is stored. Otherwise the
        ' choice follows the ACInverterSizeConv label, which reads sized for the -1 sentinel. A
        ' sized inverter takes the design condition's load when one is set.
        If tpdxMisc.LCUKBR Then

            Pv.InverterSize.Type = TPD.tpdSizedVariable.tpdSizedVariableSizedValue
            If DesignCondition IsNot Nothing Then
                Pv.InverterSize.AddDesignCondition(CType(DesignCondition.TPDObject, TPD.DesignConditionLoad))
            End If

        ElseIf ACInverterSizeConv = tpdxGlobals.RM.GetString("LBL_Sized") Then

            Pv.InverterSize.Type = TPD.tpdSizedVariable.tpdSizedVariableSizedValue
            If DesignCondition IsNot Nothing Then
                Pv.InverterSize.AddDesignCondition(CType(DesignCondition.TPDObject, TPD.DesignConditionLoad))
            End If

        Else

            Pv.InverterSize.Type = TPD.tpdSizedVariable.tpdSizedVariableSpecifiedValue
            Pv.InverterSize.Value = ACInverterSize
        End If
        Pv.Name = Name
        Pv.Description = Description
        If FuelSource IsNot Nothing Then
            Pv.SetFuelSource(1, FuelSource.TPDObject)
        End If
        Pv.Multiplicity = Multiplicity
        ' Adopting the TPD GUID is what lets RetrieveResults find this panel later.
        GUID = Pv.GUID
        TPDObject = Pv
        ' Clearing first leaves the table added below as the panel efficiency's only modifier.
        Pv.PanelEfficiency.ClearModifiers()
        Dim Eff As TPD.ProfileDataModifierTable = Pv.PanelEfficiency.AddModifierTable()
        Eff.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierFactor
        Eff.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypeIrradianceDirectSouthVertical)
        Eff.Clear()
        ' Each profile point becomes an irradiance and factor pair, so (500, 20) becomes (500,
        ' 0.2), applied as a factor to the PanelEfficiency set above.
        For Each pt In EfficiencyProfile
            Eff.AddPoint(pt.X, pt.Y / 100.0)
        Next

        ' Only SpecifyValues sends geometry; for UseZoneSurface nothing here changes
        ' UseZoneSurface, orientation, inclination, area or reflectance on the TPD panel.
        If PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
            Pv.UseZoneSurface = False
            Pv.Orientation.Value = Orientation
            Pv.Inclination.Value = Inclination
            Pv.Area = SurfaceArea
            Pv.Reflectance = SolarReflectance
        End If

        ' Both are written as zero on every export, whatever other panel settings hold.
        Pv.MinIrradiance = 0
        Pv.PowerTempCoeff = 0
        Return Pv
    End Function
    ''' <summary>
    ''' Looks only in the first plantroom and matches by the GUID Export stored. With no match
    ''' TPDObject keeps its earlier value, and the results call then uses that object.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ResultContainer
        Dim p As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        For i = 1 To p.GetComponentCount
            Dim com As TPD.PlantComponent = p.GetComponent(i)
            If TypeOf com Is TPD.PVPanel Then
                If CType(com, TPD.PVPanel).GUID = GUID Then
                    TPDObject = com
                    Exit For
                End If
            End If
        Next
        ' Requests results over the index range 1 to 8760, with period and combiner enums cast
        ' from 0. The array is then wrapped with the fuel source as PV generated results.
        Dim a As System.Array = CType(TPDObject, TPD.PVPanel).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 1, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.PVGenerated, FuelSource, a)

    End Function

    Public Sub SetDesignCondition(y As DesignCondition)
        designConditionField = y
    End Sub

    Public Sub SetFuelSource(y As IFuelSource)
        FuelSourceField = y
    End Sub

    ''' <summary>
    ''' The same calls read and write, so the key order is the file layout. Fuel source and design
    ''' condition are stored as indexes into PlantRoom.Project.Plantroom's lists and restored
    ''' through SetFuelSource and SetDesignCondition, so those lists must be loaded before this
    ''' panel is read.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("SolarConversionEfficiency", SolarConversionEfficiencyField)
        node.Serialise("ACInverterSize", ACInverterSizeField)
        node.Serialise("Efficiency", EfficiencyField)
        node.SerialiseIndex("FuelSource", PlantRoom.Project.Plantroom.FuelSources, FuelSourceField, New Action(Of IFuelSource)(AddressOf SetFuelSource))
        node.Serialise("Multiplicity", MultiplicityField)
        node.SerialiseIndex("designCondition", PlantRoom.Project.Plantroom.DesignConditions, designConditionField, New Action(Of DesignCondition)(AddressOf SetDesignCondition))
        node.Serialise("PanelCalcType", PanelCalcTypeField)
        node.Serialise("Orientation", OrientationField)
        node.Serialise("Inclination", InclinationField)
        node.Serialise("SurfaceArea", SurfaceAreaField)
        node.Serialise("SolarReflectance", SolarReflectanceField)
    End Sub

    ''' <summary>
    ''' Gives PVEditor a single grid entry showing a click-to-edit label. It shares the panel's list
    ''' rather than copying it, and its constructor leaves Project unset.
    ''' </summary>
    Public Class PVProfileObject
        Public Project As Model
        Public profiles As List(Of PVPoint)

        Public Sub New(prof As List(Of PVPoint))
            profiles = prof
        End Sub

        Public Overrides Function ToString() As String
            Return tpdxGlobals.RM.GetString("LBL_ClickToEdit")
        End Function

    End Class

End Class

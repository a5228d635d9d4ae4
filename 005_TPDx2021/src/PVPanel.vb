' Models a photovoltaic panel as a Renewable in a plantroom. It pairs raw numeric and enum
' properties, hidden from the property grid, with string "Conv" properties that the grid edits
' through Converter and combo editors. Under LCUKBR, setting the module type, overshading or
' ventilation strategy recomputes the default peak power and derating factor. Clone copies state
' into a new panel and remaps the fuel source. Export builds a TPD.PVPanel and stores its GUID and
' TPDObject, which RetrieveResults then uses to find the component and read hourly results.
' Serialise writes every field, storing the fuel source and design condition as list indices.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports TPD

Public Class PVPanel
    Inherits Renewable

    ''' <summary>
    ''' Exported as a percentage, multiplied by 100, so the default 1.0 is sent as 100.
    ''' </summary>
    Private SolarConversionEfficiencyField As Double = 1.0

    ''' <summary>
    ''' -1 marks the inverter as sized: ACInverterSizeConv shows LBL_Sized for it, and Export then
    ''' chooses tpdSized instead of a fixed value.
    ''' </summary>
    Private ACInverterSizeField As Double = -1

    ''' <summary>
    ''' Builds a new panel with defaults: zone surface geometry, orientation 180, a flat three-point
    ''' efficiency profile, the standard-test-conditions method, output 200 and derating 1.0.
    ''' </summary>
    Public Sub New(pl As Plantroom)
        MyBase.New(pl)

        Type = RenewableType.PV


        Name = RM.GetString("LBL_NewPVPanel")
        PanelCalcType = PanelCalcType.UseZoneSurface
        Orientation = 180.0
        ' The three points at X 0, 500 and 1000 all have Y 20. Export divides Y by 100, so each
        ' becomes 0.2 in the efficiency modifier table.
        Dim pnt1, pnt2, pnt3 As PVPoint

        pnt1 = New PVPoint
        pnt2 = New PVPoint
        pnt3 = New PVPoint

        pnt1.X = 0
        pnt1.Y = 20
        pnt2.X = 500
        pnt2.Y = 20
        pnt3.X = 1000
        pnt3.Y = 20
        EfficiencyField.Add(pnt1)
        EfficiencyField.Add(pnt2)
        EfficiencyField.Add(pnt3)

        EfficiencyMethod = PanelEfficiencyMethod.StandardTestConditions
        OutputAtSTC = 200
        DeratingFactor = 1.0


    End Sub

    ''' <summary>
    ''' Upgrades a PVPanel_v1 by copying its shared fields. The method is forced to Detailed so that
    ''' the copied profile, not the STC peak power, drives efficiency on export.
    ''' </summary>
    Public Sub New(pl As Plantroom, old As PVPanel_v1)
        MyBase.New(pl)

        Type = RenewableType.PV
        Name = old.Name
        GUID = old.GUID
        SolarConversionEfficiency = old.SolarConversionEfficiency
        ACInverterSize = old.ACInverterSize
        Multiplicity = old.Multiplicity
        PanelCalcType = old.PanelCalcType
        Orientation = old.Orientation
        Inclination = old.Inclination
        SurfaceArea = old.SurfaceArea
        SolarReflectance = old.SolarReflectance
        FuelSource = old.FuelSource

        ' The profile is rebuilt from new PVPoint objects, so the upgraded panel does not share
        ' point instances with the old object.
        EfficiencyProfile.Clear()
        For Each profilepair In old.EfficiencyProfile
            Dim pnt As New PVPoint
            pnt.X = profilepair.X
            pnt.Y = profilepair.Y
            EfficiencyProfile.Add(pnt)
        Next

        EfficiencyMethod = PanelEfficiencyMethod.Detailed
        OutputAtSTC = 200
        DeratingFactor = 1.0

    End Sub

    <Browsable(False)>
    Public Property EfficiencyMethod As PanelEfficiencyMethod
        Get
            ' The field is an Integer so that it serialises as a number. It is cast back to the
            ' enum on read.
            Return CType(EfficiencyMethodField, PanelEfficiencyMethod)
        End Get
        Set(value As PanelEfficiencyMethod)
            EfficiencyMethodField = value
            ' The grid is refreshed because other rows' text and editors depend on this value.
            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
        End Set
    End Property

    Private EfficiencyMethodField As Integer

    <Browsable(False)>
    Public Property ModuleType As PVModuleType
        Get
            Return CType(ModuleTypeField, PVModuleType)
        End Get
        Set(value As PVModuleType)
            ModuleTypeField = value
            ' Under LCUKBR a change here overwrites OutputAtSTC and DeratingFactor with the
            ' derived defaults, discarding any values the user typed earlier.
            If LCUKBR() Then
                UpdateSBEMDefaultPeakPower()
                UpdateSBEMDeratingFactor()
            End If
            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
        End Set
    End Property

    Private ModuleTypeField As Integer = 1

    <Browsable(False)>
    Public Property OverShading As PVOverShading
        Get
            Return CType(OverShadingField, PVOverShading)
        End Get
        Set(value As PVOverShading)
            OverShadingField = value
            If LCUKBR() Then
                UpdateSBEMDefaultPeakPower()
                UpdateSBEMDeratingFactor()
            End If
            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' A value of 1 is the "none" case in UpdateSBEMDeratingFactor and gives an overshading factor
    ''' of 1.
    ''' </summary>
    Private OverShadingField As Integer = 1

    <Browsable(False)>
    Public Property VentStrategy As PVVentStrategy
        Get
            Return CType(VentilationStrategyField, PVVentStrategy)
        End Get
        Set(value As PVVentStrategy)
            VentilationStrategyField = value
            If LCUKBR() Then
                UpdateSBEMDefaultPeakPower()
                UpdateSBEMDeratingFactor()
            End If
            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' A value of 3 gives a ventilation factor of 0.78 in UpdateSBEMDeratingFactor, or 0.76 for the
    ''' two thin-film module types.
    ''' </summary>
    Private VentilationStrategyField As Integer = 3

    <OurDisplayName("LBL_EfficiencyMethod"), OurCategory("LBL_Renewable"), System.ComponentModel.Editor(GetType(PanelEfficiencyMethodCombo), GetType(UITypeEditor))>
    Public Property EfficiencyMethodConv As String

        Get
            Return EfficiencyMethod.ToFullString
        End Get
        Set(value As String)
            ' A string that matches neither display name leaves the method unchanged.
            If value = PanelEfficiencyMethod.StandardTestConditions.ToFullString Then
                EfficiencyMethod = PanelEfficiencyMethod.StandardTestConditions
            ElseIf value = PanelEfficiencyMethod.Detailed.ToFullString Then
                EfficiencyMethod = PanelEfficiencyMethod.Detailed
            End If
        End Set
    End Property

    <OurDisplayName("LBL_PVModuleType"), OurCategory("LBL_PanelProperties"), System.ComponentModel.Editor(GetType(PVPanelModuleTypeCombo), GetType(UITypeEditor))>
    Public Property PVPanelModuleTypeConv As String

        Get
            Return ModuleType.ToFullString
        End Get
        Set(value As String)
            ' Finds the enum member whose display string equals the input. Assigning through
            ' ModuleType triggers the LCUKBR recalculation, and an unmatched string changes
            ' nothing.
            Dim ar = System.Enum.GetValues(GetType(PVModuleType))
            For Each thing As PVModuleType In ar
                If value = thing.ToFullString Then
                    ModuleType = thing
                    Exit Property
                End If
            Next
        End Set
    End Property

    <OurDisplayName("LBL_PVOverShading"), OurCategory("LBL_PanelProperties"), System.ComponentModel.Editor(GetType(PVPanelOverShadingCombo), GetType(UITypeEditor))>
    Public Property PVPanelOverShadingConv As String

        Get
            Return OverShading.ToFullString
        End Get
        Set(value As String)
            ' Works like the module type setter: the first match is assigned through OverShading,
            ' and with no match nothing changes.
            Dim ar = System.Enum.GetValues(GetType(PVOverShading))
            For Each thing As PVOverShading In ar
                If value = thing.ToFullString Then
                    OverShading = thing
                    Exit Property
                End If
            Next
        End Set
    End Property

    <OurDisplayName("LBL_PVVentilationStrategy"), OurCategory("LBL_PanelProperties"), System.ComponentModel.Editor(GetType(PVPanelVentStrategyCombo), GetType(UITypeEditor))>
    Public Property PVPanelVentStrategyConv As String

        Get
            Return VentStrategy.ToFullString
        End Get
        Set(value As String)
            ' The first matching display string is assigned through VentStrategy, so the derating
            ' factor is recomputed under LCUKBR.
            Dim ar = System.Enum.GetValues(GetType(PVVentStrategy))
            For Each thing As PVVentStrategy In ar
                If value = thing.ToFullString Then
                    VentStrategy = thing
                    Exit Property
                End If
            Next
        End Set
    End Property


    <Browsable(False)>
    Public Property OutputAtSTC As Double
        Get
            Return OutputAtSTCField
        End Get
        Set(value As Double)
            OutputAtSTCField = value
        End Set
    End Property

    Private OutputAtSTCField As Double

    <OurDisplayName("LBL_OutputAtSTC"), OurCategory("LBL_PanelProperties")>
    Public Property OutputAtSTCConv As String
        Get
            ' The getter and setter use the same converter code, 72, with the last two arguments
            ' swapped, so a parsed value mirrors its displayed form.
            Return Converter.GetStringByValue(OutputAtSTCField, 72, 0, -1)
        End Get
        Set(value As String)
            ' Writes the field directly. An edit here triggers no recalculation, but a later
            ' module type change under LCUKBR replaces it.
            OutputAtSTCField = Converter.GetValueByString(value, 72, -1, 0)
        End Set
    End Property

    ''' <summary>
    ''' Shown and edited directly in the grid. Under LCUKBR it is recomputed whenever the module
    ''' type, overshading or ventilation strategy changes.
    ''' </summary>
    <OurDisplayName("LBL_DeratingFactor"), OurCategory("LBL_PanelProperties")>
    Public Property DeratingFactor As Double
        Get
            Return DeratingFactorField
        End Get
        Set(value As Double)
            DeratingFactorField = value
        End Set
    End Property

    Private DeratingFactorField As Double


    <Browsable(False)>
    Public Property FuelSource As IFuelSource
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

    ''' <summary>
    ''' Passed unchanged to the TPD component's Multiplicity on export.
    ''' </summary>
    <OurDisplayName("LBL_MultiplicationFactor"), OurCategory("LBL_Renewable")>
    Public Property Multiplicity As Double
        Get
            Return MultiplicityField
        End Get
        Set(value As Double)
            MultiplicityField = value
        End Set
    End Property

    Private MultiplicityField As Double = 1.0

    <OurDisplayName("LBL_SolarConversionFactor"), OurCategory("LBL_Renewable")>
    Public Property SolarConversionEfficiencyConv As String
        Get
            Return Converter.GetStringByValue(SolarConversionEfficiencyField, 213, 0, -1)
        End Get
        Set(value As String)
            Dim tval As Double
            ' Parsed with converter code 213 into the stored efficiency, which Export later
            ' multiplies by 100.
            tval = Converter.GetValueByString(value, 213, -1, 0)
            SolarConversionEfficiencyField = tval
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

    <OurDisplayName("LBL_ACInverterSize"), OurCategory("LBL_Renewable"), [Editor](GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property ACInverterSizeConv As String
        Get
            Dim tstr As String = ""
            ' Under LCUKBR the inverter always shows as sized, whatever number is stored.
            If ACInverterSizeField = -1 OrElse LCUKBR() Then
                tstr = RM.GetString("LBL_Sized")
            Else
                tstr = Converter.GetStringByValue(ACInverterSizeField, 51, 0, -1)
            End If

            Return tstr
        End Get
        Set(value As String)
            ' For the UKBRStudio client the inverter is always forced back to sized, and the input
            ' string is ignored.
            Select Case LaunchClient
                Case LaunchClientType.UKBRStudio
                    ACInverterSizeField = -1
                    Exit Property
            End Select
            If value = RM.GetString("LBL_Sized") Then
                ACInverterSizeField = -1
            ElseIf value = RM.GetString("LBL_Value") Then
                ' Switching from sized to a value seeds 5000, which replaces the -1 marker so the
                ' grid shows an editable number.
                ACInverterSizeField = 5000
            Else
                ACInverterSizeField = Converter.GetValueByString(value, 51, -1, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Wraps the live EfficiencyField list rather than a copy, so edits made through PVEditor
    ''' change this panel's profile directly.
    ''' </summary>
    <OurDisplayName("LBL_EfficiencyProfile"), OurCategory("LBL_Renewable"), [Editor](GetType(PVEditor), GetType(UITypeEditor))>
    Public ReadOnly Property Profiles As PVProfileObject

        Get
            Return New PVProfileObject(EfficiencyProfile)
        End Get
    End Property

    ''' <summary>
    ''' Hidden from the grid but returns the live list. Clone and the upgrade constructor clear and
    ''' refill it in place.
    ''' </summary>
    <OurDisplayName("LBL_EfficiencyProfile"), OurCategory("LBL_Renewable"), [Editor](GetType(PVEditor), GetType(UITypeEditor)), Browsable(False)>
    Public ReadOnly Property EfficiencyProfile As List(Of PVPoint)

        Get
            Return EfficiencyField
        End Get
    End Property

    Private EfficiencyField As New List(Of PVPoint)

    <Browsable(False)>
    Public Property DesignCondition As DesignCondition

        Get
            Return designConditionField
        End Get
        Set(value As DesignCondition)
            designConditionField = value
        End Set
    End Property

    Private FuelSourceField As IFuelSource = Nothing
    Private designConditionField As DesignCondition = Nothing

    <Browsable(False)>
    Public Property PanelCalcType As PanelCalcType

        Get
            Return PanelCalcTypeField
        End Get
        Set(value As PanelCalcType)
            ' After storing the value, the setter forces UseZoneSurface if any project surface has
            ' this panel as its Renewable. SpecifyValues therefore cannot stick for a panel
            ' attached to a surface. This requires PlantRoom to be set.
            PanelCalcTypeField = value

            If PlantRoom.Project IsNot Nothing Then
                For Each zn In PlantRoom.Project.Surfaces
                    If zn.Renewable Is Me Then
                        PanelCalcTypeField = PanelCalcType.UseZoneSurface
                        Exit For
                    End If
                Next
            End If

            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
        End Set
    End Property

    <OurDisplayName("LBL_CalculationMethod"), OurCategory("LBL_Renewable"), [Editor](GetType(PanelCalcTypeCombo), GetType(UITypeEditor))>
    Public Property PanelCalcTypeConv As String
        Get
            Return PanelCalcType.ToFullString
        End Get
        Set(value As String)
            If value = PanelCalcType.SpecifyValues.ToFullString Then
                PanelCalcType = PanelCalcType.SpecifyValues
            ElseIf value = PanelCalcType.UseZoneSurface.ToFullString Then
                PanelCalcType = PanelCalcType.UseZoneSurface
            End If
        End Set
    End Property


    Private PanelCalcTypeField As Integer

    <Browsable(False)>
    Public Property Orientation As Double

        Get
            Return OrientationField
        End Get
        Set(value As Double)
            OrientationField = value
        End Set
    End Property

    <OurDisplayName("LBL_Orientation"), OurCategory("LBL_PanelProperties"), [Editor](GetType(PanelTrackingValueCombo), GetType(UITypeEditor))>
    Public Property OrientationConv As String
        Get
            Dim tstr As String
            ' -1000 marks sun tracking. The tracking label appears only outside LCUKBR; under
            ' LCUKBR the -1000 is formatted as an ordinary number.
            If OrientationField = -1000 AndAlso LCUKBR() = False Then
                tstr = RM.GetString("LBL_SunTracking")
            Else
                tstr = Converter.GetStringByValue(OrientationField, 221, 0, -1)
            End If
            Return tstr
        End Get
        Set(value As String)
            If value = RM.GetString("LBL_SunTracking") Then ' implying tracking unit
                ' Under LCUKBR, choosing tracking is ignored and the previous angle is kept.
                If Not LCUKBR() Then OrientationField = -1000
            ElseIf value = RM.GetString("LBL_Value") Then
                ' Choosing a value when the panel is tracking resets the angle to 0. An angle that
                ' is already numeric is kept.
                If OrientationField = -1000 Then OrientationField = 0
            Else
                OrientationField = Converter.GetValueByString(value, 221, -1, 0)
            End If
        End Set
    End Property

    Private OrientationField As Double

    <Browsable(False)>
    Public Property Inclination As Double

        Get
            Return InclinationField
        End Get
        Set(value As Double)
            InclinationField = value
        End Set
    End Property

    <OurDisplayName("LBL_Inclination"), OurCategory("LBL_PanelProperties"), [Editor](GetType(PanelTrackingValueCombo), GetType(UITypeEditor))>
    Public Property InclinationConv As String
        Get
            Dim tstr As String
            ' Uses the same -1000 tracking marker and LCUKBR rules as the orientation property.
            If InclinationField = -1000 AndAlso LCUKBR() = False Then
                tstr = RM.GetString("LBL_SunTracking")
            Else
                tstr = Converter.GetStringByValue(InclinationField, 221, 0, -1)
            End If
            Return tstr
        End Get
        Set(value As String)
            If value = RM.GetString("LBL_SunTracking") Then ' implying tracking unit 
                ' Under LCUKBR, choosing tracking is ignored and the previous inclination is kept.
                If Not LCUKBR() Then InclinationField = -1000
            ElseIf value = RM.GetString("LBL_Value") Then
                If InclinationField = -1000 Then InclinationField = 0
            Else
                InclinationField = Converter.GetValueByString(value, 221, -1, 0)
            End If
        End Set
    End Property

    Private InclinationField As Double

    <Browsable(False)>
    Public Property SurfaceArea As Double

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
            ' Surface area is shown and parsed with converter code 81. Export sends it only when
            ' PanelCalcType is SpecifyValues.
            Return Converter.GetStringByValue(SurfaceAreaField, 81, 0, -1)
        End Get
        Set(value As String)
            SurfaceAreaField = Converter.GetValueByString(value, 81, -1, 0)
        End Set
    End Property

    Private SurfaceAreaField As Double

    <Browsable(False)>
    Public Property SolarReflectance As Double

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
            SolarReflectanceField = Converter.GetValueByString(value, 201, -1, 0)
        End Set
    End Property

    Private SolarReflectanceField As Double

    ''' <summary>
    ''' Makes a copy for another plantroom. The constructor first fills in defaults, including the
    ''' three-point profile, and the copied values then overwrite them.
    ''' </summary>
    Public Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource)) As Renewable

        Dim rVal As New PVPanel(pl)
        rVal.Name = Name
        rVal.GUID = GUID
        rVal.SolarConversionEfficiency = SolarConversionEfficiency
        rVal.ACInverterSize = ACInverterSize
        rVal.Multiplicity = Multiplicity
        rVal.PanelCalcType = PanelCalcType
        rVal.Orientation = Orientation
        rVal.Inclination = Inclination
        rVal.SurfaceArea = SurfaceArea
        rVal.SolarReflectance = SolarReflectance

        Dim fs As IFuelSource = Nothing
        ' The fuel source is looked up in srcs. If this panel has none, or srcs has no entry for
        ' it, the clone gets Nothing.
        If FuelSource IsNot Nothing AndAlso srcs.ContainsKey(FuelSource) Then
            fs = srcs.Item(FuelSource)
        End If
        rVal.FuelSource = fs

        ' Clearing is needed to remove the three default points that the constructor added before
        ' the profile is copied.
        rVal.EfficiencyProfile.Clear()
        For Each profilepair In EfficiencyProfile
            Dim pnt As New PVPoint
            pnt.X = profilepair.X
            pnt.Y = profilepair.Y
            rVal.EfficiencyProfile.Add(pnt)
        Next

        rVal.EfficiencyMethod = EfficiencyMethod
        ' These three are copied through their fields, not their properties, so that the LCUKBR
        ' recalculation cannot overwrite the OutputAtSTC and DeratingFactor copied just below.
        rVal.ModuleTypeField = ModuleTypeField
        rVal.OverShadingField = OverShadingField
        rVal.VentilationStrategyField = VentilationStrategyField
        rVal.OutputAtSTC = OutputAtSTC
        rVal.DeratingFactor = DeratingFactor
        Return rVal
    End Function

    ''' <summary>
    ''' Creates a TPD.PVPanel in the given plant room at the offset and writes this panel's settings
    ''' into it. It then records the new component as TPDObject for later result retrieval.
    ''' </summary>
    Public Overrides Function Export(plnt As TPD.PlantRoom, offset As Point) As TPD.PlantComponent

        Dim pv As TPD.PVPanel
        pv = plnt.AddPVPanel
        pv.SetPosition(offset.X, offset.Y)

        ' Sent as a percentage: a stored value of 0.15 is exported as 15.
        pv.PanelEfficiency.Value = SolarConversionEfficiency * 100

        ' The inverter is sized under LCUKBR, or when the Conv text shows LBL_Sized, which means
        ' the field is -1. In both cases the design condition is attached only when one is set.
        ' Otherwise the stored size is exported as a fixed value.
        If LCUKBR() Then
            pv.InverterSize.Type = tpdSizedVariable.tpdSized
            If DesignCondition IsNot Nothing Then pv.InverterSize.AddDesignCondition(DesignCondition.TPDObject)
        ElseIf ACInverterSizeConv = RM.GetString("LBL_Sized") Then
            pv.InverterSize.Type = tpdSizedVariable.tpdSized
            If DesignCondition IsNot Nothing Then pv.InverterSize.AddDesignCondition(DesignCondition.TPDObject)
        Else
            pv.InverterSize.Type = tpdSizedVariable.tpdVariable
            pv.InverterSize.Value = ACInverterSize
        End If

        pv.Name = Name
        pv.Description = Description

        If FuelSource IsNot Nothing Then
            pv.SetFuelSource(1, FuelSource.TPDObject)
        End If

        pv.Multiplicity = Multiplicity

        ' The GUID is replaced by the new TPD component's GUID, because RetrieveResults finds the
        ' component by comparing GUIDs.
        GUID = pv.GUID
        TPDObject = pv

        ' Replaces any existing modifiers with one efficiency table. Each profile point passes X
        ' unchanged and divides Y by 100, so 20 becomes 0.2.
        pv.PanelEfficiency.ClearModifiers()
        Dim pvMod As TPD.ProfileDataModifierTable
        pvMod = pv.PanelEfficiency.AddModifierTable()
        pvMod.Multiplier = tpdProfileDataModifierMultiplier.tpdProfileDataModifier_Ignor
        pvMod.SetVariable(1, tpdProfileDataVariableType.tpdProfileDataVariable_Efficiency)
        pvMod.Clear()
        For Each pnt In EfficiencyProfile
            pvMod.AddPoint(pnt.X, pnt.Y / 100)
        Next

        ' Orientation, inclination, area and reflectance are written only for SpecifyValues. In
        ' zone-surface mode these fields are not set here.
        If PanelCalcType = PanelCalcType.SpecifyValues Then
            pv.UseZoneSurface = 0 'false
            pv.Orientation.Value = Orientation
            pv.Inclination.Value = Inclination
            pv.Area = SurfaceArea
            pv.Reflectance = SolarReflectance
        End If
        pv.MinIrradiance = 0 'not used: set to 0
        pv.PowerTempCoeff = 0 'not used: set to 0

        ' UseSTC takes 0 or -1, which is the VB value of True. OutputAtSTC and DeratingFactor are
        ' exported in both cases.
        If EfficiencyMethod = PanelEfficiencyMethod.Detailed Then
            pv.UseSTC = 0 ' this method requires detailed inputs
        Else
            pv.UseSTC = -1 ' this method uses the below peak power and derating values
        End If
        pv.OutputAtSTC = OutputAtSTC
        pv.DeratingFactor = DeratingFactor

        Return pv
    End Function

    ''' <summary>
    ''' Scans the components of plant room 1, using 1-based indices, for a TPD.PVPanel whose GUID
    ''' matches. If none matches, TPDObject keeps whatever Export stored earlier.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ResultContainer
        Dim plnt As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        Dim numComps As Integer = plnt.GetComponentCount
        For i As Integer = 1 To numComps
            Dim thing As TPD.PlantComponent = plnt.GetComponent(i)
            If TypeOf thing Is TPD.PVPanel Then
                If CStr(CType(thing, TPD.PVPanel).GUID) = GUID Then
                    TPDObject = thing
                    Exit For
                End If
            End If
        Next

        ' Asks for hourly data combined with tpdAdd over the range 1 to 8760. The DirectCast needs
        ' TPDObject to be a TPD.PVPanel; if it is Nothing, the call fails.
        Dim results As Array = DirectCast(TPDObject, TPD.PVPanel).GetResultsData(TPD.tpdResultsPeriod.tpdResultsHourly, TPD.tpdCombinerType.tpdAdd, 1, 1, 8760)

        ' The results are tagged with this panel's fuel source under the PVGenerated category.
        Dim report As New ResultContainer(Me, ResultCategoryType.PVGenerated, FuelSource, results)
        Return report

    End Function

    ''' <summary>
    ''' Sets the field directly, bypassing the property. Serialise passes this method as the
    ''' callback for the design condition index.
    ''' </summary>
    Public Sub SetDesignCondition(y As DesignCondition)
        designConditionField = y
    End Sub

    ''' <summary>
    ''' Sets the field directly. Serialise passes this method as the callback for the fuel source
    ''' index.
    ''' </summary>
    Public Sub SetFuelSource(y As IFuelSource)
        FuelSourceField = y
    End Sub

    ''' <summary>
    ''' Writes the base data first and then each field under a fixed key. The fuel source and design
    ''' condition are stored as indices into the project plantroom's lists, with setter callbacks
    ''' given for the resolved object. PlantRoom.Project must be set.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("SolarConversionEfficiency", SolarConversionEfficiencyField)
        node.Serialise("ACInverterSize", ACInverterSizeField)
        node.Serialise("Efficiency", EfficiencyField)
        node.SerialiseIndex("FuelSource", PlantRoom.Project.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("Multiplicity", MultiplicityField)
        node.SerialiseIndex("designCondition", PlantRoom.Project.Plantroom.DesignConditions, designConditionField, AddressOf SetDesignCondition)
        node.Serialise("PanelCalcType", PanelCalcTypeField)
        node.Serialise("Orientation", OrientationField)
        node.Serialise("Inclination", InclinationField)
        node.Serialise("SurfaceArea", SurfaceAreaField)
        node.Serialise("SolarReflectance", SolarReflectanceField)
        node.Serialise("EfficiencyMethod", EfficiencyMethodField)
        node.Serialise("OutputAtSTC", OutputAtSTCField)
        node.Serialise("DeratingFactor", DeratingFactorField)
        node.Serialise("ModuleType", ModuleTypeField)
        node.Serialise("OverShading", OverShadingField)
        node.Serialise("VentilationStrategy", VentilationStrategyField)
    End Sub

    ''' <summary>
    ''' Sets the default peak power for each listed module type. Any other module type, such as
    ''' Unknown, leaves OutputAtSTC unchanged.
    ''' </summary>
    Private Sub UpdateSBEMDefaultPeakPower()
        If Not LCUKBR() Then Exit Sub

        Select Case ModuleType
            Case PVModuleType.MonoCrystallineSi
                OutputAtSTC = 150
            Case PVModuleType.MultiCrystallineSi
                OutputAtSTC = 120
            Case PVModuleType.MultiLayerThinFilmAmorphousSi
                OutputAtSTC = 40
            Case PVModuleType.OtherThinFilmLayers
                OutputAtSTC = 35
            Case PVModuleType.ThinFilmCuInGaSe2
                OutputAtSTC = 105
            Case PVModuleType.ThinFilmCdTe
                OutputAtSTC = 95
        End Select
    End Sub

    Private Sub UpdateSBEMDeratingFactor()
        ' With Unknown module type nothing is recomputed, and the current derating factor stays.
        If Not LCUKBR() OrElse ModuleType = PVModuleType.Unknown Then Exit Sub

        Dim OverShadingFactor As Double = 1
        Dim VentilationFactor As Double = 1
        Dim thinfilm As Boolean = False

        ' Only CdTe and CuInGaSe2 count as thin film here. The amorphous and other thin-film types
        ' use the non-thin-film factors.
        Select Case ModuleType
            Case PVModuleType.ThinFilmCdTe, PVModuleType.ThinFilmCuInGaSe2
                thinfilm = True
            Case Else
        End Select

        ' Overshading levels 1 to 4 map to falling factors, with thin film lower at each level.
        ' Any other value leaves the factor at 1.
        Select Case OverShadingField
            Case 1 'None
                OverShadingFactor = 1
            Case 2
                If thinfilm Then
                    OverShadingFactor = 0.7
                Else
                    OverShadingFactor = 0.8
                End If
            Case 3
                If thinfilm Then
                    OverShadingFactor = 0.5
                Else
                    OverShadingFactor = 0.6
                End If
            Case 4
                If thinfilm Then
                    OverShadingFactor = 0.3
                Else
                    OverShadingFactor = 0.4
                End If
            Case Else
        End Select

        ' Strategies 1 to 3 map to factors. Any value outside that range leaves the ventilation
        ' factor at 1.
        Select Case VentilationStrategyField
            Case 1 'Free ventilation
                VentilationFactor = 0.82
            Case 2 'Duct ventilation, away from wall
                If thinfilm Then
                    VentilationFactor = 0.8
                Else
                    VentilationFactor = 0.81
                End If
            Case 3 'Duct ventilation, directly on wall
                If thinfilm Then
                    VentilationFactor = 0.76
                Else
                    VentilationFactor = 0.78
                End If
            Case Else
        End Select

        ' The result is the product rounded to four places. For example, overshading 2 on a
        ' non-thin-film module with strategy 3 gives 0.8 × 0.78 = 0.624. Thin film with
        ' overshading 3 and strategy 2 gives 0.5 × 0.8 = 0.4.
        DeratingFactor = Math.Round(OverShadingFactor * VentilationFactor, 4)

    End Sub

    ''' <summary>
    ''' Holds a reference to the profile list so the grid can show a "click to edit" label and hand
    ''' the list to PVEditor. The constructor leaves Project unset.
    ''' </summary>
    Public Class PVProfileObject

        Public Project As Model
        Public profiles As List(Of PVPoint)

        Public Sub New(prof As List(Of PVPoint))
            Me.profiles = prof
        End Sub

        Public Overrides Function ToString() As String
            Return RM.GetString("LBL_ClickToEdit")
        End Function
    End Class
End Class

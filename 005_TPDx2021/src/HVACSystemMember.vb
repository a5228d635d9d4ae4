' Represents one member of an HVAC system for display in a property grid, with most of its
' identity and all of its regulation data held by the parent HVACSystem. Name, description, type,
' multiplicity and project are read from and written to the parent. The BRUKL properties read and
' write fields of the parent's regulation object, cast to BRUKL_System, which is only exposed
' while LCUKBR() is true. The member itself owns an optional additional extract fan, a flag for
' it, and a monthly heating array; that array plus an equal share of the parent's AHU heating
' feeds the integral fan energy calculations. Serialise and the copy method carry the flag and fan
' to the XML node and to another member.
Option Explicit On

Imports System.ComponentModel

Public Class HVACSystemMember
    Inherits HVACBase

    ''' <summary>
    ''' Back-reference behind both ParentField and Parent. Every delegating property below
    ''' dereferences it, so it must hold a system before any of them is read. The constructor stores
    ''' whatever it is given, Nothing included.
    ''' </summary>
    Protected ParentField As HVACSystem = Nothing

    Sub New(ByVal parent As HVACSystem)
        ParentField = parent

        'Init BRUKL
        If LCUKBR() Then
            ' A default extract fan is created with this member as owner only when LCUKBR() is
            ' true; otherwise AdditionalExtract stays Nothing until assigned or copied in.
            ' Creating the fan does not set HasAdditionalExtract, which still starts False.
            AdditionalExtract = New compFan(Me, True, True, True) With {.Name = "Additional Extract Fan", .FanType = tpdxEnums.FanType.AirChangesPerHour, .SFP = 0.3}
            AdditionalExtract.SetExtraOption(4, True)
        End If
    End Sub
#Region "Properties"
    ''' <summary>
    ''' Reads and writes the same field as ParentField, so assigning a new system re-points every
    ''' delegated property at it.
    ''' </summary>
    <Browsable(False)>
    Public Property Parent As HVACSystem
        Get
            Return ParentField
        End Get
        Set(ByVal value As HVACSystem)
            ParentField = value
        End Set
    End Property

    ''' <summary>
    ''' The member has no name of its own. Reading or renaming any member reads or renames the
    ''' parent system, so every member of that system shows the change.
    ''' </summary>
    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_Name")>
    Public Overrides Property Name() As String
        Get
            Return ParentField.Name
        End Get
        Set(ByVal Value As String)
            ParentField.Name = Value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_Description")>
    Public Property Description() As String
        Get
            Return ParentField.Description
        End Get
        Set(ByVal Value As String)
            ParentField.Description = Value
        End Set
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return ParentField.Type
        End Get
    End Property

    ''' <summary>
    ''' Multiplicity is likewise stored on the parent, so it is shared by all members of the system.
    ''' </summary>
    <Browsable(True)>
    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_Multiplicity")>
    Public Property Multiplicity() As Integer
        Get
            Return ParentField.Multiplicity
        End Get
        Set(ByVal value As Integer)
            ParentField.Multiplicity = value
        End Set
    End Property

    ''' <summary>
    ''' Reads through Parent rather than ParentField; both refer to the same field, so the result is
    ''' identical.
    ''' </summary>
    Public Overrides ReadOnly Property IsAshrae() As Boolean
        Get
            Return Parent.IsAshrae
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return Parent.TypeStr
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property Project() As Model
        Get
            Return Parent.Project
        End Get
    End Property
#End Region
#Region "Init BRUKL"
    ''' <summary>
    ''' Empty in this class; any behaviour comes from overrides.
    ''' </summary>
    Public Overridable Sub InitBRUKL()

    End Sub
#End Region
#Region "Part L/BRUKL"
    <Category("BRUKL Details")>
    <DisplayName("HVAC Type")>
    <Editor(GetType(BRUKLHVACTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property HVACType() As BRUKLHVACType
        Get
            ' Returns Nothing without touching RegsObject while LCUKBR() is false, because
            ' RegsObject is Nothing then. The same guard opens every BRUKL getter below.
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).HVACType
        End Get
        Set(value As BRUKLHVACType)
            ' The BRUKL setters have no guard and require LCUKBR() to be true, so that RegsObject
            ' is a non-null BRUKL_System.
            CType(RegsObject, BRUKL_System).HVACType = value
            ' Redraws the grid so that rows showing other BRUKL values are re-read after the HVAC
            ' type changes.
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Pump Config")>
    <Editor(GetType(BRUKLPumpConfigCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property PumpConfigType() As BRUKLPumpConfigType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).PumpConfigType
        End Get
        Set(value As BRUKLPumpConfigType)
            CType(RegsObject, BRUKL_System).PumpConfigType = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Demand Control")>
    <Editor(GetType(BRUKLDemandControlTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property DemandControlType() As BRUKLDemandControlType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).DemandControlType
        End Get
        Set(value As BRUKLDemandControlType)
            CType(RegsObject, BRUKL_System).DemandControlType = value
            ' Same grid refresh as HVACType. Among the BRUKL setters, only these two refresh the
            ' grid; the additional extract flag also does.
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Air Flow Regulation")>
    <Editor(GetType(BRUKLAirFlowRegulationTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property AirFlowRegulationType() As BRUKLAirFlowRegulationType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If
            Return CType(RegsObject, BRUKL_System).AirFlowRegulationType
        End Get
        Set(value As BRUKLAirFlowRegulationType)
            CType(RegsObject, BRUKL_System).AirFlowRegulationType = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("DHW Type")>
    <Editor(GetType(BRUKLHVACDHWTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property DHWConfigType() As BRUKLDHWType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            ' The DHW type lives on a nested circuit object of the regulation system rather than
            ' on it directly. Heating type and heat source share BRUKL_HeatCirc, and cooling uses
            ' BRUKL_CoolCirc.
            Return CType(RegsObject, BRUKL_System).BRUKL_DHWCirc.DHWType
        End Get
        Set(value As BRUKLDHWType)
            CType(RegsObject, BRUKL_System).BRUKL_DHWCirc.DHWType = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Part L Heating Type")>
    <Editor(GetType(BRUKLHeatingTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property HeatingConfigType() As BRUKLHeatingType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatingType
        End Get
        Set(value As BRUKLHeatingType)
            CType(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatingType = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Heat Source Type")>
    <Editor(GetType(BRUKLHeatSourceCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property HeatSourceConfigType() As BRUKLHeatSource
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatSource
        End Get
        Set(value As BRUKLHeatSource)
            CType(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatSource = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Part L Cooling Type")>
    <Editor(GetType(BRUKLHVACCoolingTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property CoolingConfigType() As BRUKLCoolingType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).BRUKL_CoolCirc.CoolingType
        End Get
        Set(value As BRUKLCoolingType)
            CType(RegsObject, BRUKL_System).BRUKL_CoolCirc.CoolingType = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Part L SFP Type")>
    <Editor(GetType(BRUKLFanTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property FanType() As BRUKLFanType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).FanType
        End Get
        Set(value As BRUKLFanType)
            CType(RegsObject, BRUKL_System).FanType = value
        End Set
    End Property


    <Category("BRUKL Details")>
    <DisplayName("Part L Zone SFP Type (Supply/Extract)")>
    <Editor(GetType(BRUKLZoneFanTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property ZoneFanTypeSupplyExtract() As BRUKLZoneFanType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).ZoneFanTypeSupplyExtract
        End Get
        Set(value As BRUKLZoneFanType)
            CType(RegsObject, BRUKL_System).ZoneFanTypeSupplyExtract = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Part L Zone SFP Type (Terminal)")>
    <Editor(GetType(BRUKLZoneFanTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property ZoneFanTypeTerminal() As BRUKLZoneFanType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).ZoneFanTypeTerminal
        End Get
        Set(value As BRUKLZoneFanType)
            CType(RegsObject, BRUKL_System).ZoneFanTypeTerminal = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Part L Zone SFP Type (Additional Extract)")>
    <Editor(GetType(BRUKLZoneFanTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property ZoneFanTypeAdditionalExtract() As BRUKLZoneFanType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).ZoneFanTypeAdditionalExtract
        End Get
        Set(value As BRUKLZoneFanType)
            CType(RegsObject, BRUKL_System).ZoneFanTypeAdditionalExtract = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Part L Heat Recovery Type")>
    <Editor(GetType(BRUKLHeatRecTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property HeatRecType() As BRUKLHeatRecType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).HeatRecType
        End Get
        Set(value As BRUKLHeatRecType)
            CType(RegsObject, BRUKL_System).HeatRecType = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Shell or core?")>
    <Editor(GetType(BRUKLShellAssumedTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property ShellAssumedType() As BRUKLShellAssumedType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).ShellAssumed
        End Get
        Set(value As BRUKLShellAssumedType)
            CType(RegsObject, BRUKL_System).ShellAssumed = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Monitoring for out-of-range values")>
    Public Property HVACMonitoring() As Boolean
        Get
            If Not LCUKBR() Then
                ' The Boolean getter falls back to False where the others fall back to Nothing.
                Return False
            End If
            Return CType(RegsObject, BRUKL_System).HVACMonitoring
        End Get
        Set(value As Boolean)
            CType(RegsObject, BRUKL_System).HVACMonitoring = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Does the system have a HEPA Filter?")>
    <Editor(GetType(HEPAFilterTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property HEPAFilterType() As BRUKLHEPAFilterType
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return CType(RegsObject, BRUKL_System).HEPAFilter
        End Get
        Set(value As BRUKLHEPAFilterType)
            CType(RegsObject, BRUKL_System).HEPAFilter = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Integral fan power, in W, per kW of heat output by the heating system")>
    Public Property IntegralFanRatioField() As String
        Get
            If Not LCUKBR() Then
                Return Nothing
            End If
            ' Exposed as text so the grid accepts free entry; the stored value is an integer
            ' rendered with CStr.
            Return CStr(CType(RegsObject, BRUKL_System).IntegralFanRatio)
        End Get
        Set(value As String)
            Dim intVal As Integer = 0
            If IsNumeric(value) Then
                ' Parsed with CDbl first so decimal text is accepted, then CInt rounds to the
                ' nearest integer with ties to even: "12.5" stores 12 and "13.5" stores 14. A
                ' value such as "-3" is clamped to 0 and non-numeric text stores 0. Text beyond
                ' the Integer range makes CInt throw an OverflowException.
                intVal = CInt(CDbl(value))
                If intVal < 0 Then
                    intVal = 0
                End If
            End If

            CType(RegsObject, BRUKL_System).IntegralFanRatio = intVal
        End Set
    End Property

#End Region
#Region "Additional Extract"
    ''' <summary>
    ''' In this class it is set only through HasAdditionalExtractString or the copy method, and it
    ''' neither creates nor removes the fan.
    ''' </summary>
    Private _hasAdditionalExtract As Boolean = False
    Public ReadOnly Property HasAdditionalExtract As Boolean
        Get
            Return _hasAdditionalExtract
        End Get
    End Property
    <Category("Components")>
    <DisplayName("Add Additional Extract")>
    <Editor(GetType(YesNoCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property HasAdditionalExtractString As String
        Get
            If _hasAdditionalExtract Then
                Return RM.GetString("LBL_Yes")
            Else
                Return RM.GetString("LBL_No")
            End If
        End Get
        Set(value As String)
            ' Compares against the localised Yes text from RM. Any other value, the localised No
            ' included, clears the flag.
            If value = RM.GetString("LBL_Yes") Then
                _hasAdditionalExtract = True
            Else
                _hasAdditionalExtract = False
            End If
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing unless created in the constructor, assigned through the property, or cloned in by
    ''' CopyAdditionalExtractOptionsToArgObject.
    ''' </summary>
    Private _AdditionalExtract As compFan = Nothing
    <Category("Components")>
    <DisplayName("Additional Extract")>
    Public Property AdditionalExtract As compFan
        Get
            Return _AdditionalExtract
        End Get
        Set(value As compFan)
            _AdditionalExtract = value
        End Set
    End Property
#End Region

#Region "Reg Object"
    ''' <summary>
    ''' Assignments are discarded, so the parent's regulation object cannot be replaced through a
    ''' member.
    ''' </summary>
    <Browsable(False)>
    Public Overrides Property RegsObject As RegulationObject
        Get
            ' Members keep no regulation object of their own. Under LCUKBR() they hand back the
            ' parent's, so BRUKL edits made on any member land on the one shared parent object.
            If Not LCUKBR() Then
                Return Nothing
            End If

            Return Parent.RegsObject
        End Get
        Set
            'Do nothing
        End Set
    End Property
#End Region

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' Base state is written first, then the flag and the fan under the element names
        ' HasAdditionalExtract and AdditionalExtractFan, so reading code must use the same names.
        ' The fan is passed with this member as its owner.
        MyBase.Serialise(node)
        node.Serialise("HasAdditionalExtract", _hasAdditionalExtract)
        node.Serialise("AdditionalExtractFan", AdditionalExtract, Me)
    End Sub

    ''' <summary>
    ''' Monthly heating indexed 1 to 12, as the loops below read it. While it is Nothing, only the
    ''' parent's AHU share counts towards demand.
    ''' </summary>
    Protected MonthlyHeating As Array = Nothing

    ''' <summary>
    ''' Empty in this class; any behaviour comes from overrides.
    ''' </summary>
    Public Overridable Sub RetreieveHeatingDemandResults(ByVal tpdComp As TPD.SystemComponent)

    End Sub

    Private Function GetAnnualHeatingDemand() As Double
        If MonthlyHeating Is Nothing AndAlso Parent.MonthlyAHUHeating Is Nothing Then
            Return 0.0
        End If
        Dim total As Double = 0.0
        If MonthlyHeating IsNot Nothing Then
            For i = 1 To 12
                ' This member's own heating is summed in full for months 1 through 12; index 0 is
                ' never read.
                total += MonthlyHeating(i)
            Next
        End If
        If Parent.MonthlyAHUHeating IsNot Nothing Then
            For i = 1 To 12
                ' The parent's AHU heating is split equally across its members. For example, 600
                ' in a month with 3 members adds 200 to each member's total.
                total += Parent.MonthlyAHUHeating(i) / Parent.Members.Count
            Next
        End If

        Return total
    End Function

    Private Function GetMonthlyHeatingDemand(ByVal month As Integer) As Double
        If MonthlyHeating Is Nothing AndAlso Parent.MonthlyAHUHeating Is Nothing Then
            Return 0.0
        End If
        Dim total As Double = 0.0
        If MonthlyHeating IsNot Nothing Then
            total += MonthlyHeating(month)
        End If
        If Parent.MonthlyAHUHeating IsNot Nothing Then
            ' Same equal split for a single month. This is the only source when MonthlyHeating is
            ' Nothing.
            total += Parent.MonthlyAHUHeating(month) / Parent.Members.Count
        End If

        Return total
    End Function

    Public Function CalculateAnnualIntegralFanEnergy() As Double
        Dim iFanEnergy = 0
        ' Energy is counted only for these two HVAC types; every other type returns 0. Reading
        ' Me.HVACType.Type needs LCUKBR() to be true, since the getter returns Nothing otherwise.
        If Me.HVACType.Type = TPDx2021.HvacType.CentralHeatingUsingWaterConvectors _
            Or Me.HVACType.Type = TPDx2021.HvacType.OtherLocalRoomHeaterFanned Then
            ' The ratio from the text property is multiplied by the annual demand, divided by 1000
            ' and rounded by CInt. A ratio of 20 with demand 5000 gives 20 * 5000 / 1000 = 100. No
            ' early return is needed, because the demand helper yields 0 when both sources are
            ' missing.
            iFanEnergy = CInt(CDbl(IntegralFanRatioField) * GetAnnualHeatingDemand() / 1000.0)
        End If
        Return iFanEnergy
    End Function

    ''' <summary>
    ''' Like the annual figure, this returns 0 only when both this member's MonthlyHeating and the
    ''' parent's AHU heating are missing. Month is 1 to 12, matching the arrays'
    ''' indexing.
    ''' </summary>
    Public Function CaclculateMonthlyIntegralFanEnergy(ByVal month As Integer)
        Dim iFanEnergy = 0
        ' This return happens before HVACType is read, so a member with no heating data gives 0
        ' even when LCUKBR() is false.
        If MonthlyHeating Is Nothing AndAlso Parent.MonthlyAHUHeating Is Nothing Then
            Return iFanEnergy
        End If

        If Me.HVACType.Type = TPDx2021.HvacType.CentralHeatingUsingWaterConvectors _
            Or Me.HVACType.Type = TPDx2021.HvacType.OtherLocalRoomHeaterFanned Then
            ' Same formula as the annual figure, using one month's demand. A ratio of 20 with 450
            ' for the month gives 9.
            iFanEnergy = CInt(CDbl(IntegralFanRatioField) * GetMonthlyHeatingDemand(month) / 1000.0)
        End If
        Return iFanEnergy
    End Function

    ''' <summary>
    ''' Empty in this class; any behaviour comes from overrides.
    ''' </summary>
    Public Overridable Sub RetreieveResults(tpdSystem As TPD.System)

    End Sub

    Public Sub CopyAdditionalExtractOptionsToArgObject(ByRef objToCopyTo As HVACSystemMember, grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition))
        ' Writes the target's private field directly, which the read-only HasAdditionalExtract
        ' property would not allow.
        objToCopyTo._hasAdditionalExtract = HasAdditionalExtract
        If AdditionalExtract IsNot Nothing Then
            ' The fan is cloned with the target as its owner, together with the design-condition
            ' and group dictionaries. When this member has no fan, the target keeps whatever fan
            ' it already had.
            objToCopyTo.AdditionalExtract = AdditionalExtract.Clone(objToCopyTo, dcs, grps)
        End If
    End Sub
End Class

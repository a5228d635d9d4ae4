' Adapts an HVAC system for property-grid editing through two types. HVACSystemMember keeps a
' reference to its parent HVACSystem and forwards its name, description, multiplicity, type text
' and regulation object to that parent, so edits made on the member land on the parent system. Its
' BRUKL properties read and write fields of the parent's regulation object, cast to BRUKL_System.
' SystemConverter then decides, from the member's concrete type and the launch client, which of
' those properties and which component entries the grid shows. Setting the demand control
' refreshes the active grid so that the converter's filtering runs again with the new value.
Option Explicit On
Option Strict On
Option Infer Off


Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Represents an HVAC System Member in the TPDx modeling tool.
''' </summary>
Public Class HVACSystemMember
    Inherits HVACBase

    ''' <summary>
    ''' Backing store for Parent. It starts as Nothing, so Parent must be assigned before Name,
    ''' Description, Multiplicity, IsAshrae, TypeStr or RegsObject are read, because each of them
    ''' dereferences it.
    ''' </summary>
    Protected ParentField As HVACSystem = Nothing

    <Browsable(False)>
    Public Property Parent As HVACSystem
        Get
            Return ParentField
        End Get
        Set(value As HVACSystem)
            ParentField = value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_Name")>
    Public Overrides Property Name As String
        Get
            ' Name has no storage of its own here. Reads and writes go straight to the parent
            ' system, so renaming the member renames the parent system.
            Return Parent.Name
        End Get
        Set(value As String)
            Parent.Name = value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_Description")>
    Public Property Description As String
        Get
            Return Parent.Description
        End Get
        Set(value As String)
            Parent.Description = value
        End Set
    End Property

    <Browsable(True)>
    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_Multiplicity")>
    Public Property Multiplicity As Integer
        Get
            ' Multiplicity is also held only by the parent. The value is passed on unchanged, with
            ' no range check at this level.
            Return Parent.Multiplicity
        End Get
        Set(value As Integer)
            Parent.Multiplicity = value
        End Set
    End Property

    ''' <summary>
    ''' IsAshrae and TypeStr are read-only views of the parent system; the member keeps no type
    ''' information of its own.
    ''' </summary>
    Public Overrides ReadOnly Property IsAshrae As Boolean
        Get
            Return Parent.IsAshrae
        End Get
    End Property


    ''' <summary>
    ''' Provides the type description of the system member by referring to its parent system.
    ''' </summary>
    ''' <value>A string that represents the system type of the parent HVAC system.</value>
    ''' <returns>A string from the parent system indicating the HVAC system type.</returns>
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return Parent.TypeStr
        End Get
    End Property

    ''' <summary>
    ''' Empty overridable hook; calling it on this class does nothing.
    ''' </summary>
    Public Overridable Sub InitBRUKL()

    End Sub

    <Category("BRUKL Details")>
    <DisplayName("HVAC Type")>
    <Editor(GetType(BRUKLHVACTypeCombo), GetType(UITypeEditor))>
    Public Property HVACType As BRUKLHVACType
        Get
            ' Outside the UKBRStudio client there is no BRUKL regulation object to cast, so the
            ' getter answers Nothing. The other BRUKL getters below use the same guard.
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return Nothing
            Return CType(RegsObject, BRUKL_System).HVACType
        End Get

        Set(value As BRUKLHVACType)
            ' The setter has no launch-client guard. It needs RegsObject to resolve to a
            ' BRUKL_System, and the RegsObject getter supplies one only under UKBRStudio.
            CType(RegsObject, BRUKL_System).HVACType = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Pump Config")>
    <Editor(GetType(BRUKLPumpConfigCombo), GetType(UITypeEditor))>
    Public Property PumpConfigType As BRUKLPumpConfigType
        Get
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return Nothing
            Return CType(RegsObject, BRUKL_System).PumpConfigType
        End Get

        Set(value As BRUKLPumpConfigType)
            CType(RegsObject, BRUKL_System).PumpConfigType = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Demand Control")>
    <Editor(GetType(BRUKLDemandControlTypeCombo), GetType(UITypeEditor))>
    Public Property DemandControlType As BRUKLDemandControlType
        Get
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return Nothing
            Return CType(RegsObject, BRUKL_System).DemandControlType
        End Get

        Set(value As BRUKLDemandControlType)
            ' Demand control changes which properties SystemConverter exposes, notably Air Flow
            ' Regulation. The active grid, when there is one, is therefore refreshed so that it
            ' rebuilds its property list.
            CType(RegsObject, BRUKL_System).DemandControlType = value
            If tpdxGlobals.ActiveGrid IsNot Nothing Then tpdxGlobals.ActiveGrid.Refresh()
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Air Flow Regulation")>
    <Editor(GetType(BRUKLAirFlowRegulationTypeCombo), GetType(UITypeEditor))>
    Public Property AirFlowRegulationType As BRUKLAirFlowRegulationType
        Get
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return Nothing
            Return CType(RegsObject, BRUKL_System).AirFlowRegulationType
        End Get

        Set(value As BRUKLAirFlowRegulationType)
            CType(RegsObject, BRUKL_System).AirFlowRegulationType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets BRUKL Cooling type for System.
    ''' <seealso cref="RegsObject"/> 
    ''' </summary>
    <Browsable(False)>
    Public Property CoolingConfigType As BRUKLCoolingType
        Get
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                Return Nothing
            End If
            ' Cooling, DHW and heating settings live on the cooling, DHW and heating circuit
            ' objects of the BRUKL system rather than on the system itself. The getter assumes the
            ' circuit object is present.
            Return CType(RegsObject, BRUKL_System).BRUKL_CoolCirc.CoolingType
        End Get

        Set(value As BRUKLCoolingType)
            CType(RegsObject, BRUKL_System).BRUKL_CoolCirc.CoolingType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets BRUKL DHW type for System.
    ''' <seealso cref="RegsObject"/>
    ''' </summary>
    <Browsable(False)>
    Public Property DHWConfigType As BRUKLDHWType
        Get
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return Nothing
            Return CType(RegsObject, BRUKL_System).BRUKL_DHWCirc.DHWType
        End Get

        Set(value As BRUKLDHWType)
            CType(RegsObject, BRUKL_System).BRUKL_DHWCirc.DHWType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets BRUKL type for heating circuit.
    ''' <seealso cref="RegsObject"/>
    ''' </summary>
    <Browsable(False)>
    Public Property HeatingConfigType As BRUKLHeatingType
        Get
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return Nothing
            Return CType(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatingType
        End Get

        Set(value As BRUKLHeatingType)
            CType(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatingType = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Heat Source Type")>
    <Editor(GetType(BRUKLHeatSourceCombo), GetType(UITypeEditor))>
    Public Property HeatSourceConfigType As BRUKLHeatSource
        Get
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return Nothing
            ' Heat source uses the same heating circuit object as HeatingConfigType, so both
            ' properties read and write one circuit.
            Return CType(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatSource
        End Get

        Set(value As BRUKLHeatSource)
            CType(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatSource = value
        End Set

    End Property

    ''' <summary>
    ''' Gets or sets BRUKL fan type for HVAC system.
    ''' <seealso cref="RegsObject"/>
    ''' </summary>
    <Browsable(False)>
    Public Property FanType As BRUKLFanType
        Get
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return Nothing
            Return CType(RegsObject, BRUKL_System).FanType
        End Get

        Set(value As BRUKLFanType)
            CType(RegsObject, BRUKL_System).FanType = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Shell or core?")>
    <Editor(GetType(BRUKLShellAssumedTypeCombo), GetType(UITypeEditor))>
    Public Property ShellAssumedType As BRUKLShellAssumedType
        Get
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return Nothing
            Return CType(RegsObject, BRUKL_System).ShellAssumed
        End Get

        Set(value As BRUKLShellAssumedType)
            CType(RegsObject, BRUKL_System).ShellAssumed = value
        End Set
    End Property

    <Category("BRUKL Details")>
    <DisplayName("Monitoring for out-of-range values")>
    Public Property HVACMonitoring As Boolean
        Get
            ' This getter is typed Boolean, so outside UKBRStudio it returns False in place of
            ' Nothing.
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return False
            Return CType(RegsObject, BRUKL_System).HVACMonitoring
        End Get

        Set(value As Boolean)
            CType(RegsObject, BRUKL_System).HVACMonitoring = value
        End Set
    End Property

    ''' <summary>
    ''' Provides the Regulation object for this instance of system member.
    ''' </summary>
    ''' <value>A <see cref="RegulationObject"/></value>
    <Browsable(False)>
    Public Overrides Property RegsObject As RegulationObject
        Get
            ' The regulation object always comes from the parent, and under any other launch
            ' client Nothing is returned. Assignments are discarded because the setter body is
            ' empty, so the object can only change through the parent.
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Return Nothing
            Return Parent.RegsObject
        End Get
        Set(ByVal value As RegulationObject)

        End Set
    End Property

    ''' <summary>
    ''' Serialise or deserialise this instance of system member.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)

        ' This runs only when writing. Every component is pointed back at this member before the
        ' base class serialises, so the parent links are in place when the base serialisation
        ' runs. On read, the components are left as the base produces them.
        If node.Type = XmlWrapper.WRType.Write Then
            For Each comp As compBase In Components
                comp.ParentObject = Me
            Next
        End If

        MyBase.Serialise(node)
    End Sub

End Class

''' <summary>
''' Filters the property list shown for a system member in an expandable property-grid entry. It
''' first works out a flag for each BRUKL property, then keeps only those base descriptors whose
''' display names pass the flags or appear in a fixed list of component labels.
''' </summary>
Public Class SystemConverter
    Inherits ExpandableObjectConverter

    ''' <summary>
    ''' Resource manager used to look up the labels that display names and zone heating types are
    ''' compared against, so matching follows the resource text in use at run time.
    ''' </summary>
    Dim rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection

        ' get the default set, then we'll customize

        Dim ot As Type = value.GetType()
        ' Every flag starts False. Outside UKBRStudio they all stay False, so no BRUKL property is
        ' shown. For a member type not named below, only monitoring, and possibly air flow
        ' regulation, can be shown.
        Dim addHVACType As Boolean = False
        Dim addPumpConfig As Boolean = False
        Dim addDemandControl As Boolean = False
        Dim addAirFlowRegulation As Boolean = False
        Dim addCoolingType As Boolean = False
        Dim addDHWType As Boolean = False
        Dim addHeatingType As Boolean = False
        Dim addHeatSourceType As Boolean = False
        Dim addFanType As Boolean = False
        Dim addShellAssumed As Boolean = False
        Dim addHVACMonitoring As Boolean = False

        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            addHVACMonitoring = True
            ' Select Case True takes the first case whose test is true. The tests use Is on the
            ' exact runtime type, so a subclass of a listed member type matches no case.
            Select Case True
                Case ot Is GetType(sysOccupiedUnheatedMember)
                    addHVACType = True
                    addPumpConfig = False
                    addDemandControl = False
                    addAirFlowRegulation = False
                    addCoolingType = False
                    addDHWType = False
                    addHeatingType = False
                    addHeatSourceType = False
                    addFanType = False
                    addShellAssumed = True
                Case ot Is GetType(sysNatVentMember)
                    ' Heating type and heat source appear only when the zone heating text equals
                    ' the radiator label. For direct electric, or any other text, both flags stay
                    ' False.
                    Select Case CType(value, sysNatVentMember).ZoneHeating.Type
                        Case rm.GetString("LBL_Radiator")
                            addHeatingType = True
                            addHeatSourceType = True
                        Case rm.GetString("LBL_DirectElectric")
                            addHeatingType = False
                            addHeatSourceType = False
                    End Select
                    addHVACType = True
                    addPumpConfig = True
                    addDemandControl = True
                    addAirFlowRegulation = True
                    addCoolingType = False
                    addDHWType = True
                    addFanType = False
                    addShellAssumed = True
                Case ot Is GetType(sysExtractOnlyMember)
                    Select Case CType(value, sysExtractOnlyMember).ZoneHeating.Type
                        Case rm.GetString("LBL_Radiator")
                            addHeatingType = True
                            addHeatSourceType = True
                        Case rm.GetString("LBL_DirectElectric")
                            addHeatingType = False
                            addHeatSourceType = False
                    End Select
                    addHVACType = True
                    addPumpConfig = True
                    addDemandControl = False
                    addAirFlowRegulation = False
                    addCoolingType = False
                    addDHWType = True
                    addFanType = True
                    addShellAssumed = True
                ' These types differ from the next group only in hiding the cooling type.
                Case ot Is GetType(sysMechVentMember), ot Is GetType(sysMechVentRecircMember), ot Is GetType(sysFancoilHeatingOnlyMember)
                    addHVACType = True
                    addPumpConfig = True
                    addDemandControl = True
                    addAirFlowRegulation = True
                    addCoolingType = False
                    addDHWType = True
                    addHeatingType = True
                    addHeatSourceType = True
                    addFanType = True
                    addShellAssumed = True
                Case ot Is GetType(sysFancoilMember), ot Is GetType(sysCAVReheatMember), ot Is GetType(sysCAVRooftopMember), ot Is GetType(sysCAVTerminalMember), ot Is GetType(sysVAVMember), ot Is GetType(sysFATVAVMember), ot Is GetType(sysMixedModeMember), ot Is GetType(sysChilledCeilingChilledBeamMember), ot Is GetType(sysDisplacementVentMember)
                    addHVACType = True
                    addPumpConfig = True
                    addDemandControl = True
                    addAirFlowRegulation = True
                    addCoolingType = True
                    addDHWType = True
                    addHeatingType = True
                    addHeatSourceType = True
                    addFanType = True
                    addShellAssumed = True
                ' VRF members are the only group that shows both cooling and heating settings but
                ' no pump configuration.
                Case ot Is GetType(sysVRFMember), ot Is GetType(sysVRFMechVentMember)
                    addHVACType = True
                    addPumpConfig = False
                    addDemandControl = True
                    addAirFlowRegulation = True
                    addCoolingType = True
                    addDHWType = True
                    addHeatingType = True
                    addHeatSourceType = True
                    addFanType = True
                    addShellAssumed = True
            End Select
            ' This runs after the type switch and overrides the air flow flag chosen there. For
            ' example, an extract-only member with an occupancy-sensor demand control ends with
            ' addAirFlowRegulation True although its case set False, while a fan-coil member with
            ' no demand control loses the entry. Other demand control values leave the flag as the
            ' switch set it. The cast expects the regulation object to be a BRUKL_System.
            Select Case CType(CType(value, HVACBase).RegsObject, BRUKL_System).DemandControlType.Type
                Case DemandControlType.None, DemandControlType.EnhancedNaturalVentilation
                    addAirFlowRegulation = False                ' No air flow regulation without demand control.
                Case DemandControlType.ControlOccupancySensor, DemandControlType.ControlGasSensor
                    addAirFlowRegulation = True
            End Select
        End If

        ' Descriptors come from the default expandable-object behaviour. The loop below keeps a
        ' subset in their original order and discards the rest.
        Dim pdc As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)
        Dim Pds As New List(Of PropertyDescriptor)(pdc.Count)

        ' A descriptor is kept if any of the three Select blocks adds it. One whose display name
        ' matches no case in any block is dropped.
        For Each PD As PropertyDescriptor In pdc

            ' These literal names must equal the DisplayName attributes of the BRUKL properties
            ' exactly, because they are compared as plain strings.
            Select Case PD.DisplayName

                Case "HVAC Type"
                    If addHVACType Then Pds.Add(PD)

                Case "Pump Config"
                    If addPumpConfig Then Pds.Add(PD)

                Case "Demand Control"
                    If addDemandControl Then Pds.Add(PD)

                Case "Air Flow Regulation"
                    If addAirFlowRegulation Then Pds.Add(PD)

                Case "Cooling Type"
                    If addCoolingType Then Pds.Add(PD)

                Case "DHW Type"
                    If addDHWType Then Pds.Add(PD)

                Case "Heating Type"
                    If addHeatingType Then Pds.Add(PD)

                Case "Heat Source Type"
                    If addHeatSourceType Then Pds.Add(PD)

                Case "Fan Type"
                    If addFanType Then Pds.Add(PD)

                Case "Shell or core?"
                    If addShellAssumed Then Pds.Add(PD)

                Case "Monitoring for out-of-range values"
                    If addHVACMonitoring Then Pds.Add(PD)

            End Select

            Select Case PD.DisplayName
                Case rm.GetString("LBL_CoolingCoil") _
                   , rm.GetString("LBL_Exchanger") _
                   , rm.GetString("LBL_ExtractFan") _
                   , rm.GetString("LBL_FreshAirFan") _
                   , rm.GetString("LBL_HeatingCoil") _
                   , rm.GetString("LBL_MixingBox") _
                   , rm.GetString("LBL_TerminalCoolingCoil") _
                   , rm.GetString("LBL_TerminalHeatingCoil") _
                   , rm.GetString("LBL_TerminalFan") _
                   , rm.GetString("LBL_Zone")
                    Pds.Add(PD)
                ' The preheat coil and the DX terminal fan are hidden under UKBRStudio. Continue
                ' For skips the remaining block for that descriptor.
                Case rm.GetString("LBL_PreHeatCoil")
                    If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then Continue For
                    Pds.Add(PD)
                Case rm.GetString("LBL_HeatRecovery") _
                   , rm.GetString("LBL_Cooling") _
                   , rm.GetString("LBL_Heating") _
                   , rm.GetString("LBL_DXCooling") _
                   , rm.GetString("LBL_DXHeating")
                    Pds.Add(PD)
                Case rm.GetString("LBL_DXTerminalFan")
                    If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then Continue For
                    Pds.Add(PD)
                Case rm.GetString("LBL_FreshAir") _
                   , rm.GetString("LBL_Extract") _
                   , rm.GetString("LBL_ZoneHeating") _
                   , rm.GetString("LBL_ChilledBeam") _
                   , rm.GetString("LBL_DXCoolingCoil") _
                   , rm.GetString("LBL_DXHeatingCoil") _
                   , rm.GetString("LBL_Furnace") _
                   , rm.GetString("LBL_SupplyFan")
                    Pds.Add(PD)
                ' This case has an empty body, so damper and flow-rate entries are matched and
                ' then left out for every client.
                Case rm.GetString("LBL_Damper") _
                   , rm.GetString("LBL_TerminalFlowRate") _
                   , rm.GetString("LBL_FreshAirFlowRate")
                ' The Part L entries work the opposite way and are shown only under UKBRStudio.
                Case "Part L: Extract Fan Type"
                    If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Continue For
                    Pds.Add(PD)
                Case "Part L: Fresh Air is Heated"
                    If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Continue For
                    Pds.Add(PD)
                Case "Part L: Extract Fan is Remote"
                    If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then Continue For
                    Pds.Add(PD)
            End Select

            ' Name, description, multiplicity and the LBL_ECVAV entry are kept for every member
            ' type and client.
            Select Case PD.DisplayName
                Case rm.GetString("LBL_Description"), rm.GetString("LBL_Multiplicity"), rm.GetString("LBL_Name"), rm.GetString("LBL_ECVAV")
                    Pds.Add(PD)
            End Select
        Next

        ' The True argument makes the new collection read-only; it is built from the filtered
        ' list.
        GetProperties = New System.ComponentModel.PropertyDescriptorCollection(Pds.ToArray(), True)

    End Function

End Class

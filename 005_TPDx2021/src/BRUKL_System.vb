''' <summary>
''' Holds one system's regulation settings: HVAC, fan, zone-fan, heat-recovery, pump,
''' demand-control, shell, HEPA and monitoring choices, plus the heating, cooling and hot-water
''' circuits it uses. Each choice is a small wrapper around one enum value, with ToString delegating
''' to BRUKLFuncs. Unset choices get a default the first time their property is read. Serialise
''' writes each circuit either as an index into the model's plantroom group lists or inline, and on
''' read turns an index back into the group's shared object, so the plantroom groups must already
''' exist when a system is read. The grid combo classes at the end build the lists of wrapper
''' objects offered for editing.
''' </summary>
Public Class BRUKL_System
    Inherits RegulationObject

    ''' <summary>
    ''' Model passed to the constructor; Serialise reads its Plantroom group lists to resolve
    ''' circuit links, so it must be non-Nothing before Serialise runs.
    ''' </summary>
    Private ProjectField As Model
    ''' <summary>
    ''' The three circuits are created eagerly, unlike the option fields below that stay Nothing
    ''' until their getter first runs.
    ''' </summary>
    Private BRUKL_HeatCircField As New BRUKL_HeatCirc
    Private BRUKL_CoolCircField As New BRUKL_CoolCirc
    Private BRUKL_DHWCircField As New BRUKL_DHWCirc
    ''' <summary>
    ''' These wrapper fields start as Nothing; each property getter creates its default on first
    ''' read, so reading a property only yields Nothing if the getter is never reached.
    ''' </summary>
    Private HVACTypeField As BRUKLHVACType = Nothing
    Private FanTypeField As BRUKLFanType = Nothing
    Private ZoneFanTypeSupplyExtractField As BRUKLZoneFanType = Nothing
    Private ZoneFanTypeTerminalField As BRUKLZoneFanType = Nothing
    Private ZoneFanTypeAdditionalExtractField As BRUKLZoneFanType = Nothing
    Private HeatRecTypeField As BRUKLHeatRecType = Nothing
    Private PumpConfigTypeField As BRUKLPumpConfigType = Nothing
    ''' <summary>
    ''' One object backs both DemandControlType and AirFlowRegulationType, so each of those
    ''' properties edits part of the same instance.
    ''' </summary>
    Private DemandControlField As BRUKLDemandControl = Nothing
    Private ShellAssumedField As BRUKLShellAssumedType = Nothing
    ''' <summary>
    ''' Monitoring is on for a new system until a setter or a read in Serialise changes it.
    ''' </summary>
    Private HVACMonitoringField As Boolean = True
    Private HEPAFilterTypeField As BRUKLHEPAFilterType = Nothing

    Private _IntegralFanRatio As Double


    Sub New(proj As Model)
        ProjectField = proj
    End Sub

    Public Property HVACMonitoring As Boolean


        Get
            Return HVACMonitoringField
        End Get
        Set(value As Boolean)
            HVACMonitoringField = value
        End Set
    End Property

    Public Property HVACType As BRUKLHVACType
        Get
            ' Lazy default: the first read stores a new wrapper holding NoHeatingOrCooling, and
            ' later reads return that same object.
            If HVACTypeField Is Nothing Then HVACTypeField = New BRUKLHVACType(TPDx2021.HvacType.NoHeatingOrCooling)
            Return HVACTypeField
        End Get
        Set(value As BRUKLHVACType)
            ' Assigning Nothing is accepted; the next read then creates a fresh default wrapper.
            HVACTypeField = value
        End Set
    End Property

    Public Property FanType As BRUKLFanType
        Get
            If FanTypeField Is Nothing Then FanTypeField = New BRUKLFanType(hvacTypeFan.NBaocs)
            Return FanTypeField
        End Get
        Set(value As BRUKLFanType)
            FanTypeField = value
        End Set
    End Property

    Public Property ZoneFanTypeSupplyExtract As BRUKLZoneFanType
        Get
            If ZoneFanTypeSupplyExtractField Is Nothing Then ZoneFanTypeSupplyExtractField = New BRUKLZoneFanType(hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem)
            Return ZoneFanTypeSupplyExtractField
        End Get
        Set(value As BRUKLZoneFanType)
            ZoneFanTypeSupplyExtractField = value
        End Set
    End Property
    Public Property ZoneFanTypeTerminal As BRUKLZoneFanType
        Get
            If ZoneFanTypeTerminalField Is Nothing Then ZoneFanTypeTerminalField = New BRUKLZoneFanType(hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem)
            Return ZoneFanTypeTerminalField
        End Get
        Set(value As BRUKLZoneFanType)
            ZoneFanTypeTerminalField = value
        End Set
    End Property
    Public Property ZoneFanTypeAdditionalExtract As BRUKLZoneFanType
        Get
            If ZoneFanTypeAdditionalExtractField Is Nothing Then ZoneFanTypeAdditionalExtractField = New BRUKLZoneFanType(hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem)
            Return ZoneFanTypeAdditionalExtractField
        End Get
        Set(value As BRUKLZoneFanType)
            ZoneFanTypeAdditionalExtractField = value
        End Set
    End Property

    Public Property HeatRecType As BRUKLHeatRecType
        Get
            If HeatRecTypeField Is Nothing Then HeatRecTypeField = New BRUKLHeatRecType(hvacTypeHeatRec.PHE)
            Return HeatRecTypeField
        End Get
        Set(value As BRUKLHeatRecType)
            HeatRecTypeField = value
        End Set
    End Property

    Public Property PumpConfigType As BRUKLPumpConfigType
        Get
            If PumpConfigTypeField Is Nothing Then PumpConfigTypeField = New BRUKLPumpConfigType(EnumPumpConfig.CSP)
            Return PumpConfigTypeField
        End Get
        Set(value As BRUKLPumpConfigType)
            PumpConfigTypeField = value
        End Set
    End Property

    Public Property DemandControlType As BRUKLDemandControlType
        Get
            ' Either demand-control property may be touched first; whichever runs first creates
            ' the shared object that the other then reuses.
            If DemandControlField Is Nothing Then DemandControlField = New BRUKLDemandControl
            Return DemandControlField.DCType
        End Get
        Set(value As BRUKLDemandControlType)
            ' The setter also creates the shared object, so assigning DCType before any read does
            ' not fail on Nothing.
            If DemandControlField Is Nothing Then DemandControlField = New BRUKLDemandControl
            DemandControlField.DCType = value
        End Set
    End Property
    Public Property AirFlowRegulationType As BRUKLAirFlowRegulationType
        Get
            If DemandControlField Is Nothing Then DemandControlField = New BRUKLDemandControl
            Return DemandControlField.AirFlowRegulation
        End Get
        Set(value As BRUKLAirFlowRegulationType)
            If DemandControlField Is Nothing Then DemandControlField = New BRUKLDemandControl
            DemandControlField.AirFlowRegulation = value
        End Set
    End Property

    ''' <summary>
    ''' After Serialise reads an index, this holds the same object as the plantroom heat group, so
    ''' edits through either reference are seen by both.
    ''' </summary>
    Public Property BRUKL_HeatCirc As BRUKL_HeatCirc
        Get
            Return BRUKL_HeatCircField
        End Get
        Set(value As BRUKL_HeatCirc)
            BRUKL_HeatCircField = value
        End Set
    End Property
    Public Property BRUKL_CoolCirc As BRUKL_CoolCirc
        Get
            Return BRUKL_CoolCircField
        End Get
        Set(value As BRUKL_CoolCirc)
            BRUKL_CoolCircField = value
        End Set
    End Property
    Public Property BRUKL_DHWCirc As BRUKL_DHWCirc
        Get
            Return BRUKL_DHWCircField
        End Get
        Set(value As BRUKL_DHWCirc)
            BRUKL_DHWCircField = value
        End Set
    End Property

    Public Property ShellAssumed As BRUKLShellAssumedType
        Get
            If ShellAssumedField Is Nothing Then ShellAssumedField = New BRUKLShellAssumedType(ShellAssumedType.NA)
            Return ShellAssumedField
        End Get
        Set(value As BRUKLShellAssumedType)
            ShellAssumedField = value
        End Set
    End Property

    Public Property HEPAFilter As BRUKLHEPAFilterType
        Get
            If HEPAFilterTypeField Is Nothing Then HEPAFilterTypeField = New BRUKLHEPAFilterType(HEPAFilterType.HEPAFilterDefinedByActitity)
            Return HEPAFilterTypeField
        End Get
        Set(value As BRUKLHEPAFilterType)
            HEPAFilterTypeField = value
        End Set
    End Property

    Property IntegralFanRatio As Double
        Get
            Return _IntegralFanRatio
        End Get
        Set(value As Double)
            _IntegralFanRatio = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the raw field without creating it, so this is Nothing until DemandControlType or
    ''' AirFlowRegulationType has been used or a read has filled it.
    ''' </summary>
    Public ReadOnly Property DemandControl As BRUKLDemandControl
        Get
            Return DemandControlField

        End Get

    End Property



    ''' <summary>
    ''' Builds a new system bound to proj and copies every setting. Because each value is read
    ''' through a lazy getter, cloning also creates any missing default wrappers on this source
    ''' object.
    ''' </summary>
    Overrides Function Clone(proj As Model) As RegulationObject
        Dim newSystem As New BRUKL_System(proj)
        With newSystem
            ' Each circuit is cloned into a new object, so the clone's circuits are not the
            ' instances held in any plantroom group list.
            .BRUKL_CoolCirc = CType(Me.BRUKL_CoolCirc.Clone(proj), BRUKL_CoolCirc)
            .BRUKL_DHWCirc = CType(Me.BRUKL_DHWCirc.Clone(proj), BRUKL_DHWCirc)
            .BRUKL_HeatCirc = CType(Me.BRUKL_HeatCirc.Clone(proj), BRUKL_HeatCirc)
            ' Writing through the clone's getters first creates its own default wrappers, then
            ' overwrites only the enum value, so no wrapper object is shared between the two
            ' systems.
            .DemandControlType.Type = Me.DemandControlType.Type
            .AirFlowRegulationType.Type = Me.AirFlowRegulationType.Type
            .FanType.Type = Me.FanType.Type
            .HeatRecType.Type = Me.HeatRecType.Type
            .HVACType.Type = Me.HVACType.Type
            .PumpConfigType.Type = Me.PumpConfigType.Type
            .ShellAssumed.Type = Me.ShellAssumed.Type
            .HVACMonitoring = Me.HVACMonitoring
            ' These also copy only the enum value, so the clone keeps its own wrapper
            ' objects and setting .Type on one does not change the other system.
            .HEPAFilter.Type = Me.HEPAFilter.Type
            ' A plain Double, copied by value.
            .IntegralFanRatio = Me.IntegralFanRatio
            .ZoneFanTypeSupplyExtract.Type = Me.ZoneFanTypeSupplyExtract.Type
            .ZoneFanTypeTerminal.Type = Me.ZoneFanTypeTerminal.Type
            .ZoneFanTypeAdditionalExtract.Type = Me.ZoneFanTypeAdditionalExtract.Type
        End With
        Return newSystem
    End Function
    ''' <summary>
    ''' Linear search that compares each group's RegsObject to item by reference identity (Is), not
    ''' by equal settings. It returns the first matching position, or -1 when none matches or the
    ''' list is empty.
    ''' </summary>
    Private Function GetIndex(Of T As BaseGroup)(ByRef grps As System.Collections.ObjectModel.Collection(Of T), ByRef item As RegulationObject) As Integer

        For none As Integer = 0 To grps.Count - 1
            If grps(none).RegsObject Is item Then
                Return none
            End If

        Next
        Return -1

    End Function

    ''' <summary>
    ''' Writes each circuit as a link when possible. Example: if BRUKL_HeatCirc is the RegsObject of
    ''' the third heat group, the write stores BRUKL_HeatCircIndex 2, and the read sets the field to
    ''' HeatGroups(2).RegsObject instead of building a separate circuit.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        'Required for 'hard linked' items
        Dim idx As Integer
        ' Write side: link by index if the circuit belongs to a plantroom heat group, otherwise
        ' store the circuit's own settings inline.
        If node.Type = XmlWrapper.WRType.Write Then
            idx = GetIndex(ProjectField.Plantroom.HeatGroups, BRUKL_HeatCirc)
            If idx = -1 Then
                node.Serialise("BRUKL_HeatCirc", BRUKL_HeatCirc)
            Else
                node.Serialise("BRUKL_HeatCircIndex", idx)
            End If

        Else
            ' Preset to -1 so that, unless the read supplies an index, the inline branch below
            ' runs and fills the existing circuit object.
            idx = -1
            node.Serialise("BRUKL_HeatCircIndex", idx)
            If idx = -1 Then
                node.Serialise("BRUKL_HeatCirc", BRUKL_HeatCirc)
            Else
                ' The index is applied to the current model's list without a range check, so the
                ' plantroom heat groups must be loaded in the same order they were written.
                BRUKL_HeatCircField = CType(ProjectField.Plantroom.HeatGroups(idx).RegsObject, BRUKL_HeatCirc)
            End If

        End If

        If node.Type = XmlWrapper.WRType.Write Then
            ' Same link-or-inline scheme as the heat circuit, using the cooling group list.
            idx = GetIndex(ProjectField.Plantroom.CoolGroups, BRUKL_CoolCirc)
            If idx = -1 Then
                node.Serialise("BRUKL_CoolCirc", BRUKL_CoolCirc)
            Else
                node.Serialise("BRUKL_CoolCircIndex", idx)
            End If

        Else
            idx = -1
            node.Serialise("BRUKL_CoolCircIndex", idx)
            If idx = -1 Then
                node.Serialise("BRUKL_CoolCirc", BRUKL_CoolCirc)
            Else
                BRUKL_CoolCircField = CType(ProjectField.Plantroom.CoolGroups(idx).RegsObject, BRUKL_CoolCirc)
            End If
        End If

        If node.Type = XmlWrapper.WRType.Write Then
            ' Same scheme again for hot water, using the DHW group list.
            idx = GetIndex(ProjectField.Plantroom.DHWGroups, BRUKL_DHWCirc)
            If idx = -1 Then
                node.Serialise("BRUKL_DHWCirc", BRUKL_DHWCirc)
            Else
                node.Serialise("BRUKL_DHWCircIndex", idx)
            End If

        Else
            idx = -1
            node.Serialise("BRUKL_DHWCircIndex", idx)
            If idx = -1 Then
                node.Serialise("BRUKL_DHWCirc", BRUKL_DHWCirc)
            Else
                BRUKL_DHWCircField = CType(ProjectField.Plantroom.DHWGroups(idx).RegsObject, BRUKL_DHWCirc)
            End If

        End If


        ' The backing fields are passed rather than the properties, so writing does not run the
        ' lazy getters; a choice never read is handed over as Nothing.
        node.Serialise("HVACType", HVACTypeField)
        node.Serialise("FanType", FanTypeField)
        node.Serialise("ZoneFanTypeSupplyExtract", ZoneFanTypeSupplyExtractField)
        node.Serialise("ZoneFanTypeTerminal", ZoneFanTypeTerminalField)
        node.Serialise("HeatRecType", HeatRecTypeField)
        node.Serialise("PumpConfigType", PumpConfigTypeField)
        node.Serialise("DemandControlType", DemandControlField)
        node.Serialise("ShellAssumed", ShellAssumedField)
        node.Serialise("HVACMonitoring", HVACMonitoringField)
        node.Serialise("HEPAFilter", HEPAFilterTypeField)
        ' The element name here differs from the property name; any stored file must use
        ' IntegralFansRatio for the value to round-trip.
        node.Serialise("IntegralFansRatio", IntegralFanRatio)

        node.Serialise("DemandControlType", DemandControlField)
        node.Serialise("ZoneFanTypeAdditionalExtractField", ZoneFanTypeAdditionalExtractField)

    End Sub


End Class
''' <summary>
''' Heating circuit settings: a heat source and a heating type, each defaulting lazily like the
''' system's options.
''' </summary>
Public Class BRUKL_HeatCirc
    Inherits RegulationObject

    Private BRUKLHeatSourceField As BRUKLHeatSource
    Private BRUKLHeatingTypeField As BRUKLHeatingType

    Property HeatSource As BRUKLHeatSource
        Get
            ' Default source when none has been set or read.
            If BRUKLHeatSourceField Is Nothing Then BRUKLHeatSourceField = New BRUKLHeatSource(hvacHeatSource.LTHWb)
            Return BRUKLHeatSourceField
        End Get
        Set(value As BRUKLHeatSource)
            BRUKLHeatSourceField = value
        End Set
    End Property

    Property HeatingType As BRUKLHeatingType
        Get
            If BRUKLHeatingTypeField Is Nothing Then BRUKLHeatingTypeField = New BRUKLHeatingType(hvacTypeHeating.BNBNG)
            Return BRUKLHeatingTypeField
        End Get
        Set(value As BRUKLHeatingType)
            BRUKLHeatingTypeField = value
        End Set
    End Property

    ''' <summary>
    ''' proj is not used; the copy gets new wrappers holding the same enum values. Reading
    ''' HeatingType and HeatSource here also creates defaults on this source object if they were
    ''' missing.
    ''' </summary>
    Overrides Function Clone(proj As Model) As RegulationObject
        Return New BRUKL_HeatCirc With {.HeatingType = New BRUKLHeatingType With {.Type = HeatingType.Type},
                                 .HeatSource = New BRUKLHeatSource With {.Type = HeatSource.Type}
                                 }
    End Function

    ''' <summary>
    ''' Called by BRUKL_System.Serialise only when the circuit is stored inline rather than as a
    ''' plantroom index; fields are passed directly, as in the system class.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        node.Serialise("BRUKLHeatSource", BRUKLHeatSourceField)
        node.Serialise("BRUKLHeatingType", BRUKLHeatingTypeField)
    End Sub


End Class
''' <summary>
''' Cooling circuit settings, holding a single cooling type.
''' </summary>
Public Class BRUKL_CoolCirc
    Inherits RegulationObject

    Private BRUKLCoolingTypeField As BRUKLCoolingType

    Property CoolingType As BRUKLCoolingType
        Get
            ' Lazy default used until a value is set or read.
            If BRUKLCoolingTypeField Is Nothing Then BRUKLCoolingTypeField = New BRUKLCoolingType(hvacTypeCooling.Pacsdt)
            Return BRUKLCoolingTypeField
        End Get
        Set(value As BRUKLCoolingType)
            BRUKLCoolingTypeField = value
        End Set
    End Property

    ''' <summary>
    ''' proj is not used; the copy holds a new wrapper with the same cooling enum value.
    ''' </summary>
    Overrides Function Clone(proj As Model) As RegulationObject
        Return New BRUKL_CoolCirc With {.CoolingType = New BRUKLCoolingType With {.Type = CoolingType.Type}
                                 }
    End Function

    Public Overrides Sub Serialise(node As XmlWrapper)
        node.Serialise("BRUKLCoolingType", BRUKLCoolingTypeField)
    End Sub


End Class
''' <summary>
''' Hot-water circuit settings, holding a single hot-water type.
''' </summary>
Public Class BRUKL_DHWCirc
    Inherits RegulationObject

    Private BRUKLDHWTypeField As BRUKLDHWType

    Property DHWType As BRUKLDHWType
        Get
            ' This default is also the first entry offered by BRUKLHVACDHWTypeCombo.
            If BRUKLDHWTypeField Is Nothing Then BRUKLDHWTypeField = New BRUKLDHWType(hvacTypeDHW.DFng)
            Return BRUKLDHWTypeField
        End Get
        Set(value As BRUKLDHWType)
            BRUKLDHWTypeField = value
        End Set
    End Property

    ''' <summary>
    ''' proj is not used; the copy holds a new wrapper with the same hot-water enum value.
    ''' </summary>
    Overrides Function Clone(proj As Model) As RegulationObject
        Return New BRUKL_DHWCirc With {.DHWType = New BRUKLDHWType With {.Type = DHWType.Type}
                                 }
    End Function

    Public Overrides Sub Serialise(node As XmlWrapper)
        node.Serialise("BRUKLDHWType", BRUKLDHWTypeField)
    End Sub


End Class

''' <summary>
''' Wraps one heat-source enum value so it can be shown in grids by its display text and serialised
''' as an XML element.
''' </summary>
Public Class BRUKLHeatSource
    Implements IXmlSerialise

    Private valueField As hvacHeatSource

    ''' <summary>
    ''' Leaves the value at the enum's zero member; the circuit Clone methods use this constructor
    ''' with an object initialiser that then sets Type.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(value As hvacHeatSource)
        valueField = value
    End Sub

    Public Overrides Function ToString() As String
        ' Display text comes from BRUKLFuncs, which is also what BRUKLHeatSourceCombo uses to
        ' decide where its list ends.
        Return BRUKLFuncs.hvacHeatSourceToString(valueField)
    End Function
    Public Property Type As hvacHeatSource
        Get
            Return valueField
        End Get
        Set(value As hvacHeatSource)
            valueField = value
        End Set
    End Property

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        ' Stored under the element name "value" through the wrapper's enum handling, so the outer
        ' element name comes from the caller.
        node.SerialiseEnum("value", valueField)
    End Sub
End Class
''' <summary>
''' Wrapper for a heating-type enum value; same layout and serialisation as BRUKLHeatSource.
''' </summary>
Public Class BRUKLHeatingType
    Implements IXmlSerialise

    Private valueField As hvacTypeHeating

    Public Sub New()
    End Sub
    Public Sub New(value As hvacTypeHeating)
        valueField = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.hvacTypeHeatingToString(valueField)
    End Function
    Public Property Type As hvacTypeHeating
        Get
            Return valueField
        End Get
        Set(value As hvacTypeHeating)
            valueField = value
        End Set
    End Property

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub
End Class
''' <summary>
''' Wrapper for the system's fan-type value, read and written by BRUKL_System.
''' </summary>
Public Class BRUKLFanType
    Implements IXmlSerialise

    Private valueField As hvacTypeFan

    Public Sub New()
    End Sub
    Public Sub New(value As hvacTypeFan)
        valueField = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.hvacTypeFanToString(valueField)
    End Function
    Public Property Type As hvacTypeFan
        Get
            Return valueField
        End Get
        Set(value As hvacTypeFan)
            valueField = value
        End Set
    End Property

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub
End Class
''' <summary>
''' Wrapper for a zone-fan value; BRUKL_System holds three separate instances, one each for
''' supply/extract, terminal and additional extract.
''' </summary>
Public Class BRUKLZoneFanType
    Implements IXmlSerialise

    Private valueField As hvacTypeZoneFan

    Public Sub New()
    End Sub
    Public Sub New(value As hvacTypeZoneFan)
        valueField = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.hvacTypeZoneFanToString(valueField)
    End Function
    Public Property Type As hvacTypeZoneFan
        Get
            Return valueField
        End Get
        Set(value As hvacTypeZoneFan)
            valueField = value
        End Set
    End Property

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub
End Class
''' <summary>
''' Wrapper for the heat-recovery value.
''' </summary>
Public Class BRUKLHeatRecType
    Implements IXmlSerialise

    Private valueField As hvacTypeHeatRec

    Public Sub New()
    End Sub
    Public Sub New(value As hvacTypeHeatRec)
        valueField = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.hvacTypeHeatRecToString(valueField)
    End Function
    Public Property Type As hvacTypeHeatRec
        Get
            Return valueField
        End Get
        Set(value As hvacTypeHeatRec)
            valueField = value
        End Set
    End Property

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub
End Class
''' <summary>
''' Wrapper for a cooling-type value, offered by BRUKLHVACCoolingTypeCombo.
''' </summary>
Public Class BRUKLCoolingType
    Implements IXmlSerialise

    Private valueField As hvacTypeCooling

    Public Sub New()
    End Sub
    Public Sub New(value As hvacTypeCooling)
        valueField = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.hvacTypeCoolingToString(valueField)
    End Function
    Public Property Type As hvacTypeCooling
        Get
            Return valueField
        End Get
        Set(value As hvacTypeCooling)
            valueField = value
        End Set
    End Property

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub
End Class
''' <summary>
''' Wrapper for a hot-water type value, offered by BRUKLHVACDHWTypeCombo.
''' </summary>
Public Class BRUKLDHWType
    Implements IXmlSerialise

    Private valueField As hvacTypeDHW

    Public Sub New()
    End Sub
    Public Sub New(value As hvacTypeDHW)
        valueField = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.hvacTypeDHWToString(valueField)
    End Function
    Public Property Type As hvacTypeDHW
        Get
            Return valueField
        End Get
        Set(value As hvacTypeDHW)
            valueField = value
        End Set
    End Property

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub
End Class

''' <summary>
''' Wrapper for the shell-assumed value; its display text comes from BRUKLFuncs.ShellOrCoreToString.
''' </summary>
Public Class BRUKLShellAssumedType
    Implements IXmlSerialise

    Private valueField As ShellAssumedType

    Public Sub New()
    End Sub
    Public Sub New(value As ShellAssumedType)
        valueField = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.ShellOrCoreToString(valueField)
    End Function
    Public Property Type As ShellAssumedType
        Get
            Return valueField
        End Get
        Set(value As ShellAssumedType)
            valueField = value
        End Set
    End Property

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub
End Class

''' <summary>
''' Grid drop-down that offers every value of the HvacType enum as a BRUKLHVACType object.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class BRUKLHVACTypeCombo
    Inherits GridComboBox

    ''' <summary>
    ''' The selected item is the wrapper object itself, not the bare enum value.
    ''' </summary>
    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function
    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)

        ' Enum.GetValues returns every defined member, so adding a member to HvacType adds a
        ' choice here with no other change.
        Dim x = System.Enum.GetValues(GetType(HvacType))

        Dim lst As New List(Of BRUKLHVACType)
        For Each item As HvacType In x
            lst.Add(New BRUKLHVACType(item))
        Next
        DataList = lst
    End Sub


End Class
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class BRUKLHVACCoolingTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function
    ''' <summary>
    ''' Builds the cooling list from numeric enum values rather than from Enum.GetValues.
    ''' </summary>
    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)

        Dim lst As New List(Of BRUKLCoolingType)
        ' Values below 28 are never offered by this combo.
        Dim iCount As Integer = 28
        ' Adds consecutive values upward from 28 and stops at the first one whose display text
        ' comes back as the empty literal. The list therefore ends at the first numeric gap, even
        ' if higher enum members exist.
        Do While BRUKLFuncs.hvacTypeCoolingToString(CType(iCount, hvacTypeCooling)) IsNot ""
            lst.Add(New BRUKLCoolingType(CType(iCount, hvacTypeCooling)))
            iCount += 1
        Loop

        DataList = lst

    End Sub

End Class
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class BRUKLHVACDHWTypeCombo
    Inherits GridComboBox
    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function
    ''' <summary>
    ''' Fixed list in a fixed display order; hvacTypeDHW members not named here cannot be picked
    ''' from this combo.
    ''' </summary>
    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)

        Dim lst As New List(Of BRUKLDHWType)
        lst.Add(New BRUKLDHWType(hvacTypeDHW.DFng))
        lst.Add(New BRUKLDHWType(hvacTypeDHW.DFLPGf))
        lst.Add(New BRUKLDHWType(hvacTypeDHW.DFof))

        lst.Add(New BRUKLDHWType(hvacTypeDHW.IFdhwbng))
        lst.Add(New BRUKLDHWType(hvacTypeDHW.IFdhwbLPGf))
        lst.Add(New BRUKLDHWType(hvacTypeDHW.IFdhwbof))

        lst.Add(New BRUKLDHWType(hvacTypeDHW.EDHWH))
        lst.Add(New BRUKLDHWType(hvacTypeDHW.HP))


        lst.Add(New BRUKLDHWType(hvacTypeDHW.WHpbHVACSys))
        lst.Add(New BRUKLDHWType(hvacTypeDHW.NoEquivalentSys))
        lst.Add(New BRUKLDHWType(hvacTypeDHW.NoWaterHeatingNoEquivalentSys))

        DataList = lst
    End Sub


End Class

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class BRUKLPumpConfigCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function
    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)

        ' Offers every defined EnumPumpConfig member, so the list follows the enum definition.
        Dim x = System.Enum.GetValues(GetType(EnumPumpConfig))

        Dim lst As New List(Of BRUKLPumpConfigType)
        For Each item As EnumPumpConfig In x
            lst.Add(New BRUKLPumpConfigType(item))
        Next
        DataList = lst
    End Sub


End Class

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class BRUKLHeatSourceCombo
    Inherits GridComboBox
    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function
    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)


        Dim lst As New List(Of BRUKLHeatSource)
        ' Same stop-at-empty-text walk as the cooling combo, but starting from zero, so every heat
        ' source up to the first gap is listed.
        Dim iCount As Integer = 0
        Do While BRUKLFuncs.hvacHeatSourceToString(CType(iCount, hvacHeatSource)) IsNot ""
            lst.Add(New BRUKLHeatSource(CType(iCount, hvacHeatSource)))
            iCount += 1
        Loop

        DataList = lst
    End Sub
End Class

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class BRUKLHeatingTypeCombo
    Inherits GridComboBox
    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function
    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)


        Dim lst As New List(Of BRUKLHeatingType)

        ' Fixed subset in display order, starting with the same value the heating circuit uses as
        ' its default; members not listed here cannot be chosen.
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.BNBNG))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.BNBLPG))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.BNBO))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.WASgffafc))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.WASdgffch))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.WASoffc))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.RHlu))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.RHnlu))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.RHnlf))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.RHmbrh))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.HPateage))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.HPahp))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.HPgedhp))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.BNBB))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.WASLPG))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.NoHeatingAssociated))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.NoEquivalentSystem))
        lst.Add(New BRUKLHeatingType(hvacTypeHeating.NoHeatingNoEquivalentSystem))

        DataList = lst
    End Sub
End Class

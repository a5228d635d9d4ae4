' Holds the HVAC options that a system carries: a main record with three circuit objects (heating,
' cooling and DHW) and several enum-valued selections. Each selection is wrapped in a small class
' that serialises a single "value" element and shows its name through ToString. Every selection
' property creates its default wrapper the first time it is read, so a getter never returns
' Nothing even while the backing field is still empty. Cloning copies the circuits deeply and
' copies selections by value. On save, a circuit that is the same object as a plantroom group's
' circuit is stored as an index and relinked on load, and grid combo editors build their drop-down
' lists by walking enum values through the matching name lookups.
Imports System.ComponentModel

Public Class BRUKL_System
    Inherits RegulationObject
    ''' <summary>
    ''' The three circuits start as fresh objects, but Serialise can replace any of them with the
    ''' very object a plantroom group holds. They may therefore be shared references, and an edit
    ''' made through a shared circuit also changes that group.
    ''' </summary>
    Private BRUKL_HeatCircField As New BRUKL_HeatCirc
    Private BRUKL_CoolCircField As New BRUKL_CoolCirc
    Private BRUKL_DHWCircField As New BRUKL_DHWCirc
    ''' <summary>
    ''' Selection fields start as Nothing and are filled lazily by their properties. Serialise reads
    ''' and writes these fields directly, so a selection that was never touched reaches the XML
    ''' wrapper as Nothing.
    ''' </summary>
    Private HVACTypeField As BRUKLHVACType = Nothing
    Private FanTypeField As BRUKLFanType = Nothing
    Private PumpConfigTypeField As BRUKLPumpConfigType = Nothing
    Private DemandControlTypeField As BRUKLDemandControlType = Nothing
    Private AirFlowRegulationTypeField As BRUKLAirFlowRegulationType = Nothing
    Private ShellAssumedField As BRUKLShellAssumedType = Nothing
    ''' <summary>
    ''' Monitoring is on by default for a new system; both Clone and Serialise carry it across.
    ''' </summary>
    Private HVACMonitoringField As Boolean = True

    Public Property HVACMonitoring() As Boolean
        Get
            Return HVACMonitoringField
        End Get
        Set
            HVACMonitoringField = Value
        End Set
    End Property

    Public Property HVACType() As BRUKLHVACType
        Get
            ' The first read supplies the NHC default, so callers such as Clone can set .Type on
            ' the result without checking for Nothing.
            If HVACTypeField Is Nothing Then HVACTypeField = New BRUKLHVACType(TPDx.hvacType.NHC)
            Return HVACTypeField
        End Get
        Set
            HVACTypeField = Value
        End Set
    End Property

    Public Property FanType() As BRUKLFanType
        Get
            If FanTypeField Is Nothing Then FanTypeField = New BRUKLFanType(hvacTypeFan.NBcmvihchr)
            Return FanTypeField
        End Get
        Set
            FanTypeField = Value
        End Set
    End Property

    Public Property PumpConfigType() As BRUKLPumpConfigType
        Get
            If PumpConfigTypeField Is Nothing Then PumpConfigTypeField = New BRUKLPumpConfigType(enumPumpConfig.CSP)
            Return PumpConfigTypeField
        End Get
        Set
            PumpConfigTypeField = Value
        End Set
    End Property

    Public Property DemandControlType() As BRUKLDemandControlType
        Get
            If DemandControlTypeField Is Nothing Then DemandControlTypeField = New BRUKLDemandControlType(TPDx.DemandControlType.None)
            Return DemandControlTypeField
        End Get
        Set
            DemandControlTypeField = Value
        End Set
    End Property

    Public Property AirFlowRegulationType() As BRUKLAirFlowRegulationType
        Get
            If AirFlowRegulationTypeField Is Nothing Then AirFlowRegulationTypeField = New BRUKLAirFlowRegulationType(TPDx.AirFlowRegulationType.DamperControl)
            Return AirFlowRegulationTypeField
        End Get
        Set
            AirFlowRegulationTypeField = Value
        End Set
    End Property


    ''' <summary>
    ''' The setter stores the reference it is given, so assigning a plantroom group's circuit makes
    ''' the two share state.
    ''' </summary>
    Public Property BRUKL_HeatCirc() As BRUKL_HeatCirc
        Get
            Return BRUKL_HeatCircField
        End Get
        Set
            BRUKL_HeatCircField = value
        End Set
    End Property

    Public Property BRUKL_CoolCirc() As BRUKL_CoolCirc
        Get
            Return BRUKL_CoolCircField
        End Get
        Set
            BRUKL_CoolCircField = value
        End Set
    End Property


    Public Property BRUKL_DHWCirc() As BRUKL_DHWCirc
        Get
            Return BRUKL_DHWCircField
        End Get
        Set
            BRUKL_DHWCircField = value
        End Set
    End Property


    Public Property ShellAssumed() As BRUKLShellAssumedType
        Get
            If ShellAssumedField Is Nothing Then ShellAssumedField = New BRUKLShellAssumedType(TPDx.ShellAssumedType.NA)
            Return ShellAssumedField
        End Get
        Set
            ShellAssumedField = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh system and deep-copies the three circuits through their own Clone. It then
    ''' copies each selection's enum value into the copy's lazily created wrappers, so later changes
    ''' to either system do not reach the other. Because the circuits are new objects, the copy
    ''' shares no circuit with any plantroom group and writes them inline on save unless one is
    ''' assigned later.
    ''' </summary>
    Public Overrides Function Clone() As RegulationObject
        Dim copy As New BRUKL_System With {.BRUKL_CoolCirc = CType(BRUKL_CoolCirc.Clone, BRUKL_CoolCirc),
                                           .BRUKL_DHWCirc = CType(BRUKL_DHWCirc.Clone, BRUKL_DHWCirc),
                                           .BRUKL_HeatCirc = CType(BRUKL_HeatCirc.Clone, BRUKL_HeatCirc)}
        ' Reading each source property here also creates the default wrapper on the original if
        ' that field was still empty.
        copy.DemandControlType.Type = DemandControlType.Type
        copy.AirFlowRegulationType.Type = AirFlowRegulationType.Type
        copy.FanType.Type = FanType.Type
        copy.HVACType.Type = HVACType.Type
        copy.PumpConfigType.Type = PumpConfigType.Type
        copy.ShellAssumed.Type = ShellAssumed.Type
        copy.HVACMonitoring = HVACMonitoring
        Return copy
    End Function

    ''' <summary>
    ''' Searches by reference identity, not value equality, and returns the position of the first
    ''' group whose RegsObject is this exact object, or -1 if none is. Example: with groups [A, B,
    ''' C], item B gives 1, while a clone of B gives -1.
    ''' </summary>
    Private Function GetIndex(Of T As BaseGroup)(ByRef grps As ObjectModel.Collection(Of T), ByRef item As RegulationObject) As Integer
        For i As Integer = 0 To grps.Count - 1
            If grps(i).RegsObject Is item Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Works in both directions, chosen by node.Type. Each circuit is written as an index into the
    ''' matching plantroom group list when it is shared with a group, and in full otherwise; on read
    ''' the index is tried first. The plantroom groups must already be loaded in
    ''' tpdxGlobals.TheProject, in the same order as when written, before a system is read, or the
    ''' index points at the wrong group.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        ' Nothing for an Integer is 0; every branch sets index before using it.
        Dim index As Integer = Nothing
        If node.Type = XmlWrapper.WRType.Write Then
            ' Write path: a shared circuit is saved only as "BRUKL_HeatCircIndex", otherwise its
            ' full content goes under "BRUKL_HeatCirc". Exactly one of the two elements is
            ' written.
            index = GetIndex(tpdxGlobals.TheProject.Plantroom.HeatGroups, BRUKL_HeatCircField)
            If index = -1 Then node.Serialise("BRUKL_HeatCirc", BRUKL_HeatCircField) Else node.Serialise("BRUKL_HeatCircIndex", index)
        Else
            ' Preset to -1 so that, unless the read supplies an index, the inline element is read
            ' into the existing circuit. When an index is found, the field is replaced by that
            ' group's own object, which restores the sharing; for example, index 2 links to
            ' HeatGroups(2).RegsObject.
            index = -1
            node.Serialise("BRUKL_HeatCircIndex", index)
            If index = -1 Then node.Serialise("BRUKL_HeatCirc", BRUKL_HeatCircField) Else BRUKL_HeatCircField = CType(tpdxGlobals.TheProject.Plantroom.HeatGroups(index).RegsObject, BRUKL_HeatCirc)
        End If
        If node.Type = XmlWrapper.WRType.Write Then
            ' Same index-or-inline scheme as heating, matched against the plantroom cool groups.
            index = GetIndex(Of CoolGroup)(tpdxGlobals.TheProject.Plantroom.CoolGroups, BRUKL_CoolCircField)
            If index = -1 Then node.Serialise("BRUKL_CoolCirc", BRUKL_CoolCircField) Else node.Serialise("BRUKL_CoolCircIndex", index)
        Else
            ' Same -1 preset as heating, so a missing index falls back to the inline cooling
            ' element.
            index = -1
            node.Serialise("BRUKL_CoolCircIndex", index)
            If index = -1 Then node.Serialise("BRUKL_CoolCirc", BRUKL_CoolCircField) Else BRUKL_CoolCircField = CType(tpdxGlobals.TheProject.Plantroom.CoolGroups(index).RegsObject, BRUKL_CoolCirc)
        End If
        If node.Type = XmlWrapper.WRType.Write Then
            ' Same scheme again, matched against the plantroom DHW groups.
            index = GetIndex(Of DHWGroup)(tpdxGlobals.TheProject.Plantroom.DHWGroups, BRUKL_DHWCircField)
            If index = -1 Then node.Serialise("BRUKL_DHWCirc", BRUKL_DHWCircField) Else node.Serialise("BRUKL_DHWCircIndex", index)
        Else
            index = -1
            node.Serialise("BRUKL_DHWCircIndex", index)
            If index = -1 Then node.Serialise("BRUKL_DHWCirc", BRUKL_DHWCircField) Else BRUKL_DHWCircField = CType(tpdxGlobals.TheProject.Plantroom.DHWGroups(index).RegsObject, BRUKL_DHWCirc)
        End If
        ' Selections are written from the raw fields, not the properties, so saving alone never
        ' creates default wrappers.
        node.Serialise("HVACType", HVACTypeField)
        node.Serialise("FanType", FanTypeField)
        node.Serialise("PumpConfigType", PumpConfigTypeField)
        node.Serialise("DemandControlType", DemandControlTypeField)
        node.Serialise("AirFlowRegulationType", AirFlowRegulationTypeField)
        node.Serialise("ShellAssumed", ShellAssumedField)
        node.Serialise("HVACMonitoring", HVACMonitoringField)
    End Sub
End Class



''' <summary>
''' A heating circuit holds a heat source and a heating type, each defaulted lazily. It is either
''' owned by one system or shared with a plantroom heat group.
''' </summary>
Public Class BRUKL_HeatCirc
    Inherits RegulationObject
    Private BRUKLHeatSourceField As BRUKLHeatSource = Nothing
    Private BRUKLHeatingTypeField As BRUKLHeatingType = Nothing

    Public Property HeatSource() As BRUKLHeatSource
        Get
            If BRUKLHeatSourceField Is Nothing Then BRUKLHeatSourceField = New BRUKLHeatSource(hvacHeatSource.LTHWb)
            Return BRUKLHeatSourceField
        End Get
        Set
            BRUKLHeatSourceField = Value
        End Set
    End Property
    Public Property HeatingType() As BRUKLHeatingType
        Get
            If BRUKLHeatingTypeField Is Nothing Then BRUKLHeatingTypeField = New BRUKLHeatingType(hvacTypeHeating.BNBNG)
            Return BRUKLHeatingTypeField
        End Get
        Set
            BRUKLHeatingTypeField = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies both enum values into new wrappers, so the clone is independent of this circuit.
    ''' </summary>
    Public Overrides Function Clone() As RegulationObject
        Dim copy As New BRUKL_HeatCirc
        copy.HeatingType.Type = HeatingType.Type
        copy.HeatSource.Type = HeatSource.Type
        Return copy
    End Function
    ''' <summary>
    ''' Uses the raw fields, so selections that were never read are passed as Nothing. The element
    ''' names differ from the property names and must stay unchanged for saved files to read back.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        node.Serialise("BRUKLHeatSource", BRUKLHeatSourceField)
        node.Serialise("BRUKLHeatingType", BRUKLHeatingTypeField)
    End Sub
End Class


''' <summary>
''' A cooling circuit holds one selection, defaulted lazily to Pacsdt; it can be shared with a
''' plantroom cool group the same way heating circuits are.
''' </summary>
Public Class BRUKL_CoolCirc
    Inherits RegulationObject
    Private BRUKLCoolingTypeField As BRUKLCoolingType = Nothing

    Public Property CoolingType() As BRUKLCoolingType
        Get
            If BRUKLCoolingTypeField Is Nothing Then BRUKLCoolingTypeField = New BRUKLCoolingType(hvacTypeCooling.Pacsdt)
            Return BRUKLCoolingTypeField
        End Get
        Set
            BRUKLCoolingTypeField = Value
        End Set
    End Property

    Public Overrides Function Clone() As RegulationObject
        Dim copy As New BRUKL_CoolCirc
        copy.CoolingType.Type = CoolingType.Type
        Return copy
    End Function
    Public Overrides Sub Serialise(node As XmlWrapper)
        node.Serialise("BRUKLCoolingType", BRUKLCoolingTypeField)
    End Sub
End Class

''' <summary>
''' A DHW circuit holds one selection, defaulted lazily to DFng; it can be shared with a plantroom
''' DHW group.
''' </summary>
Public Class BRUKL_DHWCirc
    Inherits RegulationObject
    Private BRUKLDHWTypeField As BRUKLDHWType = Nothing

    Public Property DHWType() As BRUKLDHWType
        Get
            If BRUKLDHWTypeField Is Nothing Then BRUKLDHWTypeField = New BRUKLDHWType(hvacTypeDHW.DFng)
            Return BRUKLDHWTypeField
        End Get
        Set
            BRUKLDHWTypeField = Value
        End Set
    End Property
    Public Overrides Function Clone() As RegulationObject
        Dim copy As New BRUKL_DHWCirc
        copy.DHWType.Type = DHWType.Type
        Return copy
    End Function
    Public Overrides Sub Serialise(node As XmlWrapper)
        node.Serialise("BRUKLDHWType", BRUKLDHWTypeField)
    End Sub
End Class

''' <summary>
''' Wraps one hvacHeatSource value in an object so a grid combo can list it and XML can store it as
''' a single "value" element. The other wrapper classes in this file follow the same shape.
''' </summary>
Public Class BRUKLHeatSource
    Implements IXmlSerialise

    Private valueField As hvacHeatSource

    ''' <summary>
    ''' The parameterless constructor leaves the value at the enum's zero value, not at the default
    ''' the owning property would supply.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(value As hvacHeatSource)
        valueField = value
    End Sub
    ''' <summary>
    ''' The display text comes from the enum's name lookup; a list box shows this text for each
    ''' entry.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return hvacHeatSourceToString(valueField)
    End Function
    Public Property Type As hvacHeatSource
        Get
            Return valueField
        End Get
        Set(value As hvacHeatSource)
            valueField = value
        End Set
    End Property
    ''' <summary>
    ''' Reads or writes the single "value" element, depending on the node's direction.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub

End Class
Public Class BRUKLHeatingType
    Implements IXmlSerialise

    ''' <summary>
    ''' Same wrapper pattern; the owning circuit defaults it to BNBNG.
    ''' </summary>
    Private valueField As hvacTypeHeating

    Public Sub New()
    End Sub


    Public Sub New(value As hvacTypeHeating)
        valueField = value
    End Sub
    Public Overrides Function ToString() As String
        Return hvacTypeHeatingToString(valueField)
    End Function
    Public Property Type As hvacTypeHeating
        Get
            Return valueField
        End Get
        Set(value As hvacTypeHeating)
            valueField = value
        End Set
    End Property
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub

End Class

Public Class BRUKLFanType
    Implements IXmlSerialise

    ''' <summary>
    ''' Same wrapper pattern for fan types; BRUKL_System defaults it to NBcmvihchr.
    ''' </summary>
    Private valueField As hvacTypeFan

    Public Sub New()
    End Sub

    Public Sub New(value As hvacTypeFan)
        valueField = value
    End Sub
    Public Overrides Function ToString() As String
        Return hvacTypeFanToString(valueField)
    End Function
    Public Property Type As hvacTypeFan
        Get
            Return valueField
        End Get
        Set(value As hvacTypeFan)
            valueField = value
        End Set
    End Property
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub

End Class

Public Class BRUKLCoolingType
    Implements IXmlSerialise

    Private valueField As hvacTypeCooling

    Public Sub New()
    End Sub

    Public Sub New(value As hvacTypeCooling)
        valueField = value
    End Sub
    Public Overrides Function ToString() As String
        Return hvacTypeCoolingToString(valueField)
    End Function
    Public Property Type As hvacTypeCooling
        Get
            Return valueField
        End Get
        Set(value As hvacTypeCooling)
            valueField = value
        End Set
    End Property
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub

End Class

Public Class BRUKLDHWType
    Implements IXmlSerialise

    Private valueField As hvacTypeDHW

    Public Sub New()
    End Sub

    Public Sub New(value As hvacTypeDHW)
        valueField = value
    End Sub
    Public Overrides Function ToString() As String
        Return hvacTypeDHWToString(valueField)
    End Function
    Public Property Type As hvacTypeDHW
        Get
            Return valueField
        End Get
        Set(value As hvacTypeDHW)
            valueField = value
        End Set
    End Property
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub

End Class

Public Class BRUKLShellAssumedType
    Implements IXmlSerialise

    ''' <summary>
    ''' The display name comes from ShellOrCoreToString, whose name does not follow the enum's.
    ''' </summary>
    Private valueField As ShellAssumedType

    Public Sub New()
    End Sub

    Public Sub New(value As ShellAssumedType)
        valueField = value
    End Sub
    Public Overrides Function ToString() As String
        Return ShellOrCoreToString(valueField)
    End Function
    Public Property Type As ShellAssumedType
        Get
            Return valueField
        End Get
        Set(value As ShellAssumedType)
            valueField = value
        End Set
    End Property
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub

End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLHVACTypeCombo
    Inherits GridComboBox
    ''' <summary>
    ''' Returns the selected wrapper, which is one of the objects built in RetrieveDataList, so the
    ''' edited property receives that new instance rather than a change to its existing wrapper.
    ''' </summary>
    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    ''' <summary>
    ''' Lists hvacType values from 0 upward, one wrapper each, and stops at the first value whose
    ''' name lookup returns the empty literal. Any value without a name would therefore end the list
    ''' early.
    ''' </summary>
    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        Dim tmp As New List(Of BRUKLHVACType)
        Dim i As Integer = 0
        While hvacTypeToString(i) IsNot ""
            tmp.Add(New BRUKLHVACType(i))
            i += 1
        End While
        DataList = tmp
    End Sub

End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLHVACCoolingTypeCombo
    Inherits GridComboBox
    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        Dim tmp As New List(Of BRUKLCoolingType)
        ' Starts at 28 rather than 0, so lower cooling values are never offered in this list.
        Dim i As Integer = 28
        While hvacTypeCoolingToString(i) IsNot ""
            tmp.Add(New BRUKLCoolingType(i))
            i += 1
        End While
        DataList = tmp
    End Sub

End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLHVACDHWTypeCombo
    Inherits GridComboBox
    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        Dim tmp As New List(Of BRUKLDHWType)
        ' Starts at 21, so lower DHW values are not offered.
        Dim i As Integer = 21
        While hvacTypeDHWToString(i) IsNot ""
            tmp.Add(New BRUKLDHWType(i))
            i += 1
        End While
        DataList = tmp
    End Sub

End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLPumpConfigCombo
    Inherits GridComboBox
    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        Dim tmp As New List(Of BRUKLPumpConfigType)
        Dim i As Integer = 0
        ' Enumerates pump configurations from 0 until the name lookup comes back empty.
        While enumPumpConfigToString(i) IsNot ""
            tmp.Add(New BRUKLPumpConfigType(i))
            i += 1
        End While
        DataList = tmp
    End Sub

End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLHeatSourceCombo
    Inherits GridComboBox
    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        Dim tmp As New List(Of BRUKLHeatSource)
        Dim i As Integer = 0
        While hvacHeatSourceToString(i) IsNot ""
            tmp.Add(New BRUKLHeatSource(i))
            i += 1
        End While
        DataList = tmp
    End Sub

End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLHeatingTypeCombo
    Inherits GridComboBox
    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        Dim tmp As New List(Of BRUKLHeatingType)
        ' Starts at 1, so heating value 0 is never offered.
        Dim i As Integer = 1
        While hvacTypeHeatingToString(i) IsNot ""
            tmp.Add(New BRUKLHeatingType(i))
            i += 1
        End While
        DataList = tmp
    End Sub

End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLDemandControlTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    ''' <summary>
    ''' The choices depend on the parent system type of the edited item or items. context.Instance
    ''' is an array when several items are selected; casting a single item to Array throws, and the
    ''' Catch then reads that one item's parent type. The .Parent.Type accesses are late-bound.
    ''' </summary>
    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)

        Dim tmp As New List(Of BRUKLDemandControlType)
        Dim SystemType As SystemType = -1
        ' Stays True while every selected item shares one system type, and is set to False at the
        ' first mismatch.
        Dim FoundDifferent As Boolean = True
        Dim tmpArr As Array
        Try
            tmpArr = CType(context.Instance, Array)
            ' The first element's type becomes the reference that every element, including the
            ' first, is compared against.
            SystemType = CInt(tmpArr.GetValue(0).Parent.Type)
            For Each Curr As Object In tmpArr
                If Curr.Parent.Type <> SystemType Then
                    FoundDifferent = False
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Single-selection path: the one instance supplies the system type directly.
            SystemType = CInt(context.Instance.Parent.Type)
        End Try

        ' When the selected system types are mixed, it warns and returns an empty list so nothing
        ' can be chosen.
        If FoundDifferent = False Then
            MsgBox("Cannot set this value while different system types are selected.", MsgBoxStyle.OkOnly, "Error")
            DataList = tmp
            Exit Sub
        End If

        ' Groups system types into buckets: 1 for the first case list, 2 for the second, and 0 for
        ' the rest. Types not listed here, and the initial -1, also stay at 0.
        Dim TypeOfSystem As Integer = 0
        Select Case SystemType
            Case SystemType.sysCAVTerminal, SystemType.sysCAVReheat, SystemType.sysCAVRooftop, SystemType.sysChilledCeilingChilledBeam, SystemType.sysDisplacementVent, SystemType.sysFancoil, SystemType.sysFATVAV, SystemType.sysMechVent, SystemType.sysMechVentRecirc, SystemType.sysMixedMode, SystemType.sysVAV, SystemType.sysVRFMechVent, SystemType.sysFancoilHeatingOnly, SystemType.sysPFPVAV
                TypeOfSystem = 1 'Mechvent
            Case SystemType.sysExtractOnly, SystemType.sysNatVent, SystemType.sysVRF
                TypeOfSystem = 2 'Natvent
            Case SystemType.sysUnassigned, SystemType.sysOccupiedAndUnheated
                TypeOfSystem = 0

        End Select

        ' None is always offered first. Example: a single VAV system gives bucket 1, so the list
        ' is None, occupancy sensor and gas sensor; a natural-vent system gives None and enhanced
        ' natural ventilation; an unassigned system gives None only.
        tmp.Add(New BRUKLDemandControlType(DemandControlType.None))
        Select Case TypeOfSystem
            Case 1
                tmp.Add(New BRUKLDemandControlType(DemandControlType.ControlOccupancySensor))
                tmp.Add(New BRUKLDemandControlType(DemandControlType.ControlGasSensor))
            Case 2
                tmp.Add(New BRUKLDemandControlType(DemandControlType.EnhancedNaturalVentilation))
        End Select

        DataList = tmp
    End Sub

End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLAirFlowRegulationTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        Dim tmp As New List(Of BRUKLAirFlowRegulationType)
        Dim i As Integer = 0
        ' Enumerates airflow regulation types from 0 until the name lookup comes back empty.
        While AirFlowRegulationTypeToString(i) IsNot ""
            tmp.Add(New BRUKLAirFlowRegulationType(i))
            i += 1
        End While

        DataList = tmp
    End Sub

End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLFanTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        Dim tmp As New List(Of BRUKLFanType)
        ' Starts at 36, so fan values below 36 are not offered.
        Dim i As Integer = 36
        While hvacTypeFanToString(i) IsNot ""
            tmp.Add(New BRUKLFanType(i))
            i += 1
        End While

        DataList = tmp
    End Sub
End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLShellAssumedTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ITypeDescriptorContext)
        Dim tmp As New List(Of BRUKLShellAssumedType)
        Dim i As Integer = 0
        ' Enumerates shell-assumed values from 0 through ShellOrCoreToString.
        While ShellOrCoreToString(i) IsNot ""
            tmp.Add(New BRUKLShellAssumedType(i))
            i += 1
        End While
        DataList = tmp
    End Sub

End Class


''' <summary>
''' Wraps an hvacType value and also derives pump settings from it through a fixed table.
''' </summary>
Public Class BRUKLHVACType
    Implements IXmlSerialise

    Private valueField As hvacType

    Public Sub New()
    End Sub

    Public Sub New(value As hvacType)
        valueField = value
    End Sub
    Public Overrides Function ToString() As String
        Return hvacTypeToString(valueField)
    End Function

    Public Property Type() As hvacType
        Get
            Return valueField
        End Get
        Set(value As hvacType)
            valueField = value
        End Set
    End Property
    ''' <summary>
    ''' Both getters look up the current value in PumpPowerDataLookup; for a value outside the table
    ''' the lookup returns Nothing.
    ''' </summary>
    Public Function GetPumpPowerType() As enumPumpPower
        Dim p = PumpPowerDataLookup(valueField)
        Return p.ePumpPower
    End Function
    Public Function GetVariablePump() As Boolean
        Dim p = PumpPowerDataLookup(valueField)
        Return p.bVariablePump
    End Function

    ''' <summary>
    ''' Rebuilds the table on every call, keyed by the integer value of hvacType from 0 to 26. Each
    ''' entry pairs a pump power category with a variable-pump flag. Example: 14 gives
    ''' BothLTHWAndCHW with True, 12 gives BothLTHWAndCHW with False, and 4 gives None with False.
    ''' </summary>
    Public Function PumpPowerDataLookup(eType As hvacType) As PumpPowerData

        Dim pd As New Dictionary(Of Integer, PumpPowerData)
        pd.Add(0, New PumpPowerData(enumPumpPower.None, False))
        pd.Add(1, New PumpPowerData(enumPumpPower.LTHWOnly, True))
        pd.Add(2, New PumpPowerData(enumPumpPower.LTHWOnly, True))
        pd.Add(3, New PumpPowerData(enumPumpPower.LTHWOnly, True))
        pd.Add(4, New PumpPowerData(enumPumpPower.None, False))
        pd.Add(5, New PumpPowerData(enumPumpPower.None, False))
        pd.Add(6, New PumpPowerData(enumPumpPower.None, False))
        pd.Add(7, New PumpPowerData(enumPumpPower.None, False))
        pd.Add(8, New PumpPowerData(enumPumpPower.None, False))
        pd.Add(9, New PumpPowerData(enumPumpPower.None, False))
        pd.Add(10, New PumpPowerData(enumPumpPower.None, False))
        pd.Add(11, New PumpPowerData(enumPumpPower.None, False))
        pd.Add(12, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        pd.Add(13, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        pd.Add(14, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True))
        pd.Add(15, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True))
        pd.Add(16, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True))
        pd.Add(17, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        pd.Add(18, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        pd.Add(19, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        pd.Add(20, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        pd.Add(21, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        pd.Add(22, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True))
        pd.Add(23, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True))
        pd.Add(24, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        pd.Add(25, New PumpPowerData(enumPumpPower.None, False))
        pd.Add(26, New PumpPowerData(enumPumpPower.None, False))

        ' eType converts implicitly to its Integer key; any value outside 0 to 26, such as 27,
        ' falls through to Nothing.
        If pd.ContainsKey(eType) Then
            Return pd.Item(eType)
        End If
        Return Nothing
    End Function
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub

End Class

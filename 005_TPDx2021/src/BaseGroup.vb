' Defines plant-room groups. Each group holds design values (capacity, pressure drop, delta T,
' distribution efficiency, name and identifiers) and is tied to a Plantroom, either directly or
' through a circuit. Subclasses set the group kind by writing TypeField in their constructors, and
' they supply the real Clone and Export; the base versions of both return Nothing. Serialise
' writes the base fields before any subclass fields. The design condition is written as an index
' into the owning plant room's list, so PlantRoom must be set before serialising.
Imports System.ComponentModel
<TypeConverterAttribute(GetType(GroupConverter)), Editor(GetType(EmptyEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Runtime.InteropServices.ComVisible(False)>
Public Class BaseGroup
    Implements IXmlSerialise
    ''' <summary>
    ''' Each new instance gets a fresh random GUID string as its TPDx identifier. BaseClone then
    ''' overwrites the clone's value with the source's, so a clone shares its source's identifier.
    ''' </summary>
    Protected TPDxIDField As String = System.Guid.NewGuid.ToString 'Use this tro identify groups until TPD gives us a GUID.
    Public Sub New(ByVal pl As Plantroom)
        'if plant room passed in must be making a load or an imported legacy group
        _PlantRoom = pl
        TasAssert(PlantRoom IsNot Nothing)
    End Sub

    ''' <summary>
    ''' The plant room is taken from the circuit, so circ must not be Nothing. The circuit is kept
    ''' as well, and RefGroup.Export checks it to avoid adding a second TPD group.
    ''' </summary>
    Public Sub New(ByVal circ As BaseCircuit)
        'if circuit passed in must be an api/tpdx sourced group
        CircuitField = circ
        _PlantRoom = circ.PlantRoom
        TasAssert(PlantRoom IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Holds the group kind as an integer. It stays 0 unless a subclass constructor sets it, and it
    ''' is read back through Type and written by Serialise.
    ''' </summary>
    Protected TypeField As Integer = 0

    Private _TPDObject As Object = Nothing
    <Browsable(False)>
    Public Property TPDObject As Object
        Get
            Return _TPDObject
        End Get
        Set(value As Object)
            _TPDObject = value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return ""
    End Function

    Private _PlantRoom As Plantroom
    <Browsable(False)>
    Public ReadOnly Property PlantRoom As Plantroom
        Get
            Return _PlantRoom
        End Get
    End Property

    Private _DesignCondition As DesignCondition = Nothing
    <Browsable(False)>
    Public Property DesignCondition As DesignCondition
        Get
            Return _DesignCondition
        End Get
        Set(value As DesignCondition)
            _DesignCondition = value
        End Set
    End Property

    Protected CircuitField As BaseCircuit = Nothing
    <Browsable(False)>
    Public Property Circuit As BaseCircuit
        Get
            Return CircuitField
        End Get
        Set(value As BaseCircuit)
            CircuitField = value
        End Set
    End Property

    Private _RegsObject As RegulationObject = Nothing
    <Browsable(False)>
    Public Property RegsObject As RegulationObject
        Get
            Return _RegsObject
        End Get
        Set(value As RegulationObject)
            _RegsObject = value
        End Set
    End Property

    Private _Capacity As Double = 0
    <Browsable(False)>
    Public Property Capacity As Double
        Get
            Return _Capacity
        End Get
        Set(value As Double)
            _Capacity = value
        End Set
    End Property

    Private _DesignPressureDrop As Double = 25
    <[ReadOnly](True)>
    <Browsable(False)>
    <OurDisplayName("LBL_DesignPressureDropKPA")>
    Public Property DesignPressureDrop As Double
        Get
            Return _DesignPressureDrop
        End Get
        Set(value As Double)
            _DesignPressureDrop = value
        End Set
    End Property

    Private _DesignDeltaT As Double = 0
    <Browsable(False)>
    <OurDisplayName("LBL_DesignDeltaTDegC")>
    Public Property DesignDeltaT As Double
        Get
            Return _DesignDeltaT
        End Get
        Set(value As Double)
            _DesignDeltaT = value
        End Set
    End Property

    Private _DistributionEfficiency As Double = 100
    <Browsable(False)>
    Public Property DistributionEfficiency As Double
        Get
            Return _DistributionEfficiency
        End Get
        Set(value As Double)
            _DistributionEfficiency = value
        End Set
    End Property

    ''' <summary>
    ''' Text form of DistributionEfficiency for the grid. The getter formats the stored number
    ''' through Converter with unit code 202, and the setter parses typed text back with the same
    ''' code before storing it.
    ''' </summary>
    <OurDisplayName("LBL_DistributionEfficiency")>
    Public Property DistributionEfficiencyConv As String
        Get
            Return Converter.GetStringByValue(Me.DistributionEfficiency, 202, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 202, -1, 0)
            Me.DistributionEfficiency = d
        End Set
    End Property

    Private _Name As String = ""
    <Browsable(False)>
    <OurCategory("LBL_Circuit")>
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Private _GUID As String = ""
    <Browsable(False)>
    Public Property GUID As String
        Get
            Return Me._GUID
        End Get
        Set(value As String)
            Me._GUID = value
        End Set
    End Property
    <Browsable(False)>
    Public Property TPDxID As String
        Get
            Return TPDxIDField
        End Get
        Set(v As String)
            TPDxIDField = v
        End Set
    End Property


    ''' <summary>
    ''' The base version returns Nothing; RefGroup overrides it to build a copy bound to the plant
    ''' room passed in.
    ''' </summary>
    Public Overridable Function Clone(ByVal pl As Plantroom) As BaseGroup
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies only the value and identifier fields common to all groups, GUID and TPDxID included,
    ''' onto a group the subclass has already constructed. Circuit, design condition, regulation
    ''' object and TPD object are not copied.
    ''' </summary>
    Protected Sub BaseClone(ByRef grp As BaseGroup)
        grp.Capacity = Capacity
        grp.DesignDeltaT = DesignDeltaT
        grp.DesignPressureDrop = DesignPressureDrop
        grp.DistributionEfficiency = DistributionEfficiency
        grp.GUID = GUID
        grp.Name = Name
        grp.TPDxID = TPDxID


    End Sub

    <Browsable(False)>
    Public ReadOnly Property Type As GroupType
        Get
            Return TypeField
        End Get
    End Property

    Public Overridable Function Export(plnt As TPD.PlantRoom) As Object
        Return Nothing
    End Function

    Public Overridable Function GetResults() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Callback handed to XmlWrapper.SerialiseIndex so it can assign the design condition resolved
    ''' from its index.
    ''' </summary>
    Sub SetDesignCondition(ByVal y As DesignCondition)
        Me.DesignCondition = y
    End Sub

    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", Name)
        node.Serialise("GUID", GUID)
        node.Serialise("TPDxID", TPDxIDField)
        node.Serialise(Of RegulationObject)("RegulationsObject", RegsObject)
        node.Serialise("Capacity", Capacity)
        node.Serialise("DistributionEfficiency", DistributionEfficiency)
        node.Serialise("PressureDrop", DesignPressureDrop)
        node.Serialise("DesignDeltaT", DesignDeltaT)
        ' Stores the condition as its position in PlantRoom.DesignConditions, with
        ' SetDesignCondition as the assigning callback. This relies on PlantRoom, which both
        ' constructors assert is set.
        node.SerialiseIndex(Of DesignCondition)("DesignCondition", PlantRoom.DesignConditions, Me.DesignCondition, AddressOf SetDesignCondition)
        node.Serialise("Type", TypeField)

    End Sub
    <Browsable(False)>
    Public Property PropertyTransferStorePlant As PropertyTransferStorePlant = Nothing
End Class

Public Class RefGroup
    Inherits BaseGroup


    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        ' Both constructors run the base constructor first, then give the group a localised
        ' default name and mark it as a refrigerant group.
        Name = RM.GetString("LBL_NewRefrigerantGroup")
        TypeField = GroupType.Refrigerant
    End Sub
    Public Sub New(ByVal circ As BaseCircuit)
        MyBase.New(circ)
        Name = RM.GetString("LBL_NewRefrigerantGroup")
        TypeField = GroupType.Refrigerant
    End Sub

    ''' <summary>
    ''' The copy is built on the given plant room, which may differ from the source's. BaseClone
    ''' supplies the shared fields, and the pipe length and cooling-only flag are copied here.
    ''' </summary>
    Public Overrides Function Clone(ByVal pl As Plantroom) As BaseGroup
        'create new group requires plant room input
        Dim g As RefGroup = New RefGroup(pl)
        BaseClone(g)
        g.PipeLength = PipeLength
        g.CoolingOnly = CoolingOnly
        Return g

    End Function

    Private _PipeLength As Double = 0
    <Browsable(False)>
    Public Property PipeLength As Double
        Get
            Return _PipeLength
        End Get
        Set(value As Double)
            _PipeLength = value
        End Set
    End Property

    ''' <summary>
    ''' Shares its name with the base text property but is hidden from the grid. Reading it gives
    ''' the text 0, and assignments are discarded.
    ''' </summary>
    <Browsable(False)>
    Public Property DistributionEfficiencyConv As String
        Get
            Return 0
        End Get
        Set(value As String)
        End Set
    End Property
    ''' <summary>
    ''' Pipe length as display text, converted through Converter with unit code 12 in both
    ''' directions.
    ''' </summary>
    <OurDisplayName("LBL_PipeLength")>
    Public Property PipeLengthConv As String
        Get
            Return Converter.GetStringByValue(Me.PipeLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 12, -1, 0)
            Me.PipeLength = d
        End Set
    End Property

    Private _CoolingOnly As Boolean = False
    <Browsable(False)>
    Public Property CoolingOnly() As Boolean
        Get
            Return _CoolingOnly
        End Get
        Set(ByVal value As Boolean)
            _CoolingOnly = value
        End Set
    End Property

    Public Overrides Function Export(plnt As TPD.PlantRoom) As Object
        ' If the group's circuit was already exported, the TPD object stored then is returned
        ' instead of adding another group. A group with no circuit is always added anew.
        If Circuit IsNot Nothing AndAlso Circuit.AlreadyExported Then
            Return TPDObject
        End If

        Dim cb As TPD.RefrigerantGroup
        cb = plnt.AddRefrigerantGroup

        'Set parameters
        cb.Capacity = Me.Capacity
        cb.DesignDeltaT = Me.DesignDeltaT
        cb.DesignPressureDrop = Me.DesignPressureDrop
        cb.DistributionEfficiency.Value = Me.DistributionEfficiency
        cb.PipeLength.Value = Me.PipeLength
        cb.Name = Me.Name
        ' The GUID is read from the TPD group after it is added, replacing any earlier value.
        ' TPDObject is kept so that later exports of an already exported circuit return it.
        Me.GUID = cb.GUID

        'set global references
        Me.TPDObject = cb
        Return cb

    End Function

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("PipeLength", PipeLength)
        node.Serialise("IsCoolingOnly", CoolingOnly)

    End Sub
End Class

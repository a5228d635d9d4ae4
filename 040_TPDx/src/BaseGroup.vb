' Models the cooling, heating and refrigerant groups of a plant room, keeping their design values,
' writing them to XML and exporting them as TPD groups. BaseGroup holds the shared fields, a
' GUID-based TPDxID and the serialisation of those fields. Each subclass sets TypeField, a
' localised name and its regulation object in its constructors, builds its own Clone on top of
' BaseClone, and creates its TPD counterpart in Export. Export caches the created TPD object in
' TPDObject and copies its GUID back. GetResults reads from that cached object, so Export must run
' before GetResults.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Common base for every group type. Clone, Export and GetResults here return Nothing, so only the
''' subclass overrides give real results. The property grid shows a group as an expandable object.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter)), Editor(GetType(EmptyEditor), GetType(UITypeEditor)), ComVisible(False)>
Public Class BaseGroup
    Implements IXmlSerialise

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    <Browsable(False)> Public Property TPDObject As Object

    ''' <summary>
    ''' An empty string leaves the collapsed grid entry for this expandable object blank.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function

    ''' <summary>
    ''' Each new group gets a fresh GUID string as its TPDxID. GUID stays empty until Export copies
    ''' the TPD object's GUID into it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        TPDxIDField = System.Guid.NewGuid.ToString
    End Sub
    ''' <summary>
    ''' Same as the parameterless form, but it also binds the owning circuit. The subclass Export
    ''' methods check that circuit so a group is not exported twice.
    ''' </summary>
    Public Sub New(circ As BaseCircuit)
        MyBase.New()

        TPDxIDField = System.Guid.NewGuid.ToString
        CircuitField = circ
    End Sub

    Private DesignConditionField As DesignCondition = Nothing
    <Browsable(False)> Public Property DesignCondition() As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(ByVal value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property

    Protected CircuitField As BaseCircuit = Nothing
    <Browsable(False)> Public Property Circuit() As BaseCircuit
        Get
            Return CircuitField
        End Get
        Set(ByVal value As BaseCircuit)
            CircuitField = value
        End Set
    End Property

    Private RegulationsObjectField As RegulationObject = Nothing
    <Browsable(False)> Public Property RegsObject() As RegulationObject
        Get
            Return RegulationsObjectField
        End Get
        Set(value As RegulationObject)
            RegulationsObjectField = value
        End Set
    End Property

    ''' <summary>
    ''' A Double declared as Nothing starts at 0.
    ''' </summary>
    Private CapacityField As Double = Nothing
    <Browsable(False)> Public Property Capacity() As Double
        Get
            Return CapacityField
        End Get
        Set(ByVal value As Double)
            CapacityField = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 25. The attributes make it read-only and hidden, so it cannot be edited in the
    ''' property grid.
    ''' </summary>
    Private PressureDropField As Double = 25
    <[ReadOnly](True), Browsable(False), OurDisplayName("LBL_DesignPressureDropKPA")> Public Property DesignPressureDrop() As Double
        Get
            Return PressureDropField
        End Get
        Set(ByVal value As Double)
            PressureDropField = value
        End Set
    End Property

    Private DesignDeltaTField As Double = Nothing
    <Browsable(False), OurDisplayName("LBL_DesignDeltaTDegC")> Public Property DesignDeltaT() As Double
        Get
            Return DesignDeltaTField
        End Get
        Set(ByVal value As Double)
            DesignDeltaTField = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 100. The grid edits it through DistributionEfficiencyConv, which stays visible
    ''' while this raw value is hidden.
    ''' </summary>
    Private DistributionEfficiencyField As Double = 100
    <Browsable(False)> Public Property DistributionEfficiency() As Double
        Get
            Return DistributionEfficiencyField
        End Get
        Set(ByVal value As Double)
            DistributionEfficiencyField = value
        End Set
    End Property
    ''' <summary>
    ''' Gives the grid a string view of DistributionEfficiencyField. Converter turns the stored
    ''' number into display text, and turns edited text back into a number, both with conversion
    ''' code 202.
    ''' </summary>
    <OurDisplayName("LBL_DistributionEfficiency")>
    Public Property DistributionEfficiencyConv() As String
        Get
            Return Converter.GetStringByValue(DistributionEfficiencyField, 202)
        End Get
        Set(ByVal value As String)
            Dim d As Double = Converter.GetValueByString(value, 202)
            DistributionEfficiencyField = d
        End Set
    End Property

    Private NameField As String = ""
    <Browsable(False), OurCategory("LBL_Circuit")> Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(ByVal value As String)
            NameField = value
        End Set
    End Property

    Private GUIDField As String = ""
    <Browsable(False)> Public Property GUID() As String
        Get
            Return GUIDField
        End Get
        Set(ByVal value As String)
            GUIDField = value
        End Set
    End Property

    ''' <summary>
    ''' Each constructor sets this to a new GUID string. It is kept apart from GUID, which Export
    ''' overwrites with the TPD object's GUID.
    ''' </summary>
    Protected TPDxIDField As String = ""
    <Browsable(False)> Public Property TPDxID() As String
        Get
            Return TPDxIDField
        End Get
        Set(ByVal value As String)
            TPDxIDField = value
        End Set
    End Property

    ''' <summary>
    ''' The base version returns Nothing. Each subclass creates an instance of its own type and
    ''' fills the shared fields through BaseClone.
    ''' </summary>
    Public Overridable Function Clone() As BaseGroup
        Return Nothing
    End Function
    ''' <summary>
    ''' Copies the shared values onto grp, including TPDxID, so the clone carries the source's
    ''' TPDxID instead of the one its constructor generated. Circuit, DesignCondition, RegsObject
    ''' and TPDObject are not copied, so the clone keeps the regulation object its own constructor
    ''' created.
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

    ''' <summary>
    ''' Holds a GroupType value as an Integer. Subclass constructors set it, and Type exposes it as
    ''' the enum.
    ''' </summary>
    Protected TypeField As Integer = 0
    <Browsable(False)> Public ReadOnly Property Type() As tpdxEnums.GroupType
        Get
            Return TypeField
        End Get
    End Property

    Public Overridable Function Export(ByVal plnt As TPD.PlantRoom) As Object
        Return Nothing
    End Function

    Public Overridable Function GetResults() As Object
        Return Nothing
    End Function

    Public Sub SetDesignCondition(y As DesignCondition)
        DesignConditionField = y
    End Sub

    ''' <summary>
    ''' Writes the shared fields in a fixed order under fixed element names, and subclasses call
    ''' this first before adding their own. The design condition goes through SerialiseIndex, which
    ''' receives the project's DesignConditions list and SetDesignCondition as its setter.
    ''' </summary>
    Public Overridable Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("GUID", GUIDField)
        node.Serialise("TPDxID", TPDxIDField)
        node.Serialise(Of RegulationObject)("RegulationsObject", RegulationsObjectField)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("DistributionEfficiency", DistributionEfficiencyField)
        node.Serialise("PressureDrop", PressureDropField)
        node.Serialise("DesignDeltaT", DesignDeltaTField)
        node.SerialiseIndex(Of DesignCondition)("DesignCondition", TheProject.Plantroom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        node.Serialise("Type", TypeField)
    End Sub
End Class

''' <summary>
''' Cooling group. Each constructor gives it a new BRUKL_CoolCirc as its regulation object.
''' </summary>
Public Class CoolGroup
    Inherits BaseGroup

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()

        Me.Name = rm.GetString("LBL_NewCoolingGroup")
        TypeField = GroupType.Cooling
        RegsObject = New BRUKL_CoolCirc
    End Sub
    Public Sub New(circ As BaseCircuit)
        MyBase.New(circ)

        Me.Name = rm.GetString("LBL_NewCoolingGroup")
        TypeField = GroupType.Cooling
        RegsObject = New BRUKL_CoolCirc
    End Sub

    Public Overrides Function Clone() As BaseGroup
        Dim grp As New CoolGroup
        BaseClone(grp)
        ' Only the cooling type of the regulation object is carried over. It is rebuilt from the
        ' source's Type, so the clone gets its own BRUKLCoolingType instance instead of sharing
        ' one.
        Dim obj As BRUKL_CoolCirc = RegsObject
        CType(grp.RegsObject, BRUKL_CoolCirc).CoolingType = New BRUKLCoolingType(obj.CoolingType.Type)

        Return grp
    End Function

    ''' <summary>
    ''' If the owning circuit is already marked exported, the cached TPDObject is returned and no
    ''' second TPD group is added to the plant room. A group with no circuit is always added.
    ''' </summary>
    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
        If Not Circuit Is Nothing AndAlso Circuit.AlreadyExported Then
            Return TPDObject
        End If

        Dim grp As TPD.CoolingGroup = plnt.AddCoolingGroup
        grp.Capacity = Capacity
        grp.DesignDeltaT = DesignDeltaT
        grp.DesignPressureDrop = DesignPressureDrop
        grp.DistributionEfficiency.Value = DistributionEfficiency
        ' The value -2795 is written only when the launch client is UKBRStudio. For other clients,
        ' MaximumReturnTemp is left untouched.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then grp.MaximumReturnTemp = -2795
        grp.Name = Name

        ' Copies the GUID that TPD gave the new group into this object, and caches the TPD group
        ' for GetResults and for later Export calls.
        GUID = grp.GUID

        TPDObject = grp

        Return grp
    End Function

    ''' <summary>
    ''' Casts the cached TPDObject, so it needs a prior Export; before that, TPDObject is Nothing
    ''' and the call fails. The results array is wrapped with the CoolGroupDemand category.
    ''' </summary>
    Public Overrides Function GetResults() As Object
        Dim arr As Array = CType(TPDObject, TPD.CoolingGroup).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)

        Return New ResultContainer(Me, ResultCategoryType.CoolGroupDemand, Nothing, arr)
    End Function
End Class

''' <summary>
''' Mirrors CoolGroup, but with a TPD heating group and a BRUKL_HeatCirc regulation object.
''' </summary>
Public Class HeatGroup
    Inherits BaseGroup

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()

        Me.Name = rm.GetString("LBL_NewHeatingGroup")
        TypeField = GroupType.Heating
        RegsObject = New BRUKL_HeatCirc
    End Sub
    Public Sub New(circ As BaseCircuit)
        MyBase.New(circ)

        Me.Name = rm.GetString("LBL_NewHeatingGroup")
        TypeField = GroupType.Heating
        RegsObject = New BRUKL_HeatCirc
    End Sub

    Public Overrides Function Clone() As BaseGroup
        Dim grp As New HeatGroup
        BaseClone(grp)
        ' Copies both the heating type and the heat source, each as a new object built from the
        ' source's Type.
        Dim obj As BRUKL_HeatCirc = RegsObject
        With CType(grp.RegsObject, BRUKL_HeatCirc)
            .HeatingType = New BRUKLHeatingType(obj.HeatingType.Type)
            .HeatSource = New BRUKLHeatSource(obj.HeatSource.Type)
        End With

        Return grp
    End Function

    Public Overrides Function Export(plnt As TPD.PlantRoom) As Object
        If Not Circuit Is Nothing AndAlso Circuit.AlreadyExported Then
            Return TPDObject
        End If

        Dim grp As TPD.HeatingGroup = plnt.AddHeatingGroup
        grp.Capacity = Capacity
        grp.DesignDeltaT = DesignDeltaT
        grp.DesignPressureDrop = DesignPressureDrop
        grp.DistributionEfficiency.Value = DistributionEfficiency
        ' Heating counterpart of the cooling branch: for UKBRStudio it sets MinimumReturnTemp
        ' instead of MaximumReturnTemp.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then grp.MinimumReturnTemp = -2795
        grp.Name = Name

        GUID = grp.GUID

        TPDObject = grp

        Return grp
    End Function

    ''' <summary>
    ''' Same precondition as CoolGroup.GetResults. Here the results are labelled HeatGroupDemand.
    ''' </summary>
    Public Overrides Function GetResults() As Object
        Dim arr As Array = CType(TPDObject, TPD.HeatingGroup).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)

        Return New ResultContainer(Me, ResultCategoryType.HeatGroupDemand, Nothing, arr)
    End Function
End Class

''' <summary>
''' Refrigerant group. It adds a pipe length and a cooling-only flag, creates no regulation object,
''' and serialises its extra fields after the base ones.
''' </summary>
Public Class RefGroup
    Inherits BaseGroup

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Private PipeLengthField As Double = Nothing
    <Browsable(False)> Public Property PipeLength() As Double
        Get
            Return PipeLengthField
        End Get
        Set(ByVal value As Double)
            PipeLengthField = value
        End Set
    End Property
    ''' <summary>
    ''' Redeclared as hidden in the grid. Its getter yields the string "0" and its setter discards
    ''' the value, so for this type DistributionEfficiency is set only through the raw property.
    ''' </summary>
    <Browsable(False)> Public Property DistributionEfficiencyConv() As String
        Get
            Return 0
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    ''' <summary>
    ''' Gives the grid a string view of PipeLengthField, converted through Converter with code 12.
    ''' </summary>
    <OurDisplayName("LBL_PipeLength")>
    Public Property PipeLengthConv() As String
        Get
            Return Converter.GetStringByValue(PipeLengthField, 12)
        End Get
        Set(ByVal value As String)
            Dim d As Double = Converter.GetValueByString(value, 12)
            PipeLengthField = d
        End Set
    End Property

    Private IsCoolingOnly As Boolean = False
    <Browsable(False)> Public Property CoolingOnly() As Boolean
        Get
            Return IsCoolingOnly
        End Get
        Set(ByVal value As Boolean)
            IsCoolingOnly = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        Me.Name = rm.GetString("LBL_NewRefrigerantGroup")
        TypeField = GroupType.Refrigerant
    End Sub
    Public Sub New(circ As BaseCircuit)
        MyBase.New(circ)

        Me.Name = rm.GetString("LBL_NewRefrigerantGroup")
        TypeField = GroupType.Refrigerant
    End Sub

    ''' <summary>
    ''' Besides the shared fields, copies PipeLength and CoolingOnly. There is no regulation object
    ''' to copy.
    ''' </summary>
    Public Overrides Function Clone() As BaseGroup
        Dim grp As New RefGroup
        BaseClone(grp)
        grp.PipeLength = PipeLength
        grp.CoolingOnly = CoolingOnly
        Return grp
    End Function

    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
        If Not Circuit Is Nothing AndAlso Circuit.AlreadyExported Then
            Return TPDObject
        End If

        Dim grp As TPD.RefrigerantGroup = plnt.AddRefrigerantGroup
        grp.Capacity = Capacity
        grp.DesignDeltaT = DesignDeltaT
        grp.DesignPressureDrop = DesignPressureDrop
        grp.DistributionEfficiency.Value = DistributionEfficiency
        ' Refrigerant groups also export the pipe length, and unlike the other two groups they set
        ' no client-specific return temperature.
        grp.PipeLength.Value = PipeLength
        grp.Name = Name

        GUID = grp.GUID

        TPDObject = grp

        Return grp
    End Function

    ''' <summary>
    ''' Writes the base fields first, then PipeLength and IsCoolingOnly.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("PipeLength", PipeLengthField)
        node.Serialise("IsCoolingOnly", IsCoolingOnly)
    End Sub
End Class

''' <summary>
''' A pump component
''' </summary>
Public Class compPump
    Inherits compBase

    Private CapacityField As Double = 0.0
    Private DesignFlowRateField As Double = 0.0
    Private EfficiencyField As Double = 0.0
    Private PeakPressureField As Double = 0.0
    Private FuelSourceField As FuelSource = Nothing
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Runs Init so that every pump, including one made by Clone, starts from the same defaults
    ''' before anything else is assigned.
    ''' </summary>
    Public Sub New()
        Init()
    End Sub

    ''' <summary>
    ''' Define the component.
    ''' </summary>
    Protected Overrides Sub Init()
        ' The name comes from the resource label. Efficiency starts at 1 and PeakPressure at 100,
        ' overriding the zero field initialisers. Clone copies no Name, so a cloned pump keeps
        ' this label.
        Me.Name = rm.GetString("LBL_Pump")
        Me.Capacity = 0
        Me.DesignFlowRate = 0
        Me.Efficiency = 1
        Me.PeakPressure = 100

    End Sub

    ''' <summary>
    ''' Override here what needs to be done for special init
    ''' </summary>
    ''' <param name="type">The init type</param>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        'Nothing to do in this case
    End Sub

    ''' <summary>
    ''' The Component type
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Pump
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property FuelSource As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As FuelSource)
            FuelSourceField = value
        End Set
    End Property

    ''' <summary>
    ''' Capacity
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property Capacity As Double
        Get
            Return CapacityField
        End Get
        Set(value As Double)
            CapacityField = value
        End Set
    End Property

    ''' <summary>
    ''' Design flowrate in l/s (neutral)
    ''' </summary>
    <System.ComponentModel.Browsable(False), OurDisplayName("LBL_DesignFlowRateLS"), System.ComponentModel.DefaultValue(GetType(Double), "1.0")>
    Public Property DesignFlowRate As Double
        Get
            Return DesignFlowRateField
        End Get
        Set(value As Double)
            DesignFlowRateField = value
        End Set
    End Property

    ''' <summary>
    ''' Pump Overall Efficiency
    ''' </summary>
    <System.ComponentModel.Browsable(False), OurDisplayName("LBL_Efficiency01"), System.ComponentModel.DefaultValue(GetType(Double), "1.0")>
    Public Property Efficiency As Double
        Get
            Return EfficiencyField
        End Get
        Set(value As Double)
            EfficiencyField = value
        End Set
    End Property

    <OurDisplayName("LBL_Efficiency")>
    Public Property EfficiencyConv As String
        Get
            ' This is a text view of the same field that Efficiency uses, passed through the
            ' global converter in both directions, so editing either property changes the other.
            Return tpdxGlobals.Converter.GetStringByValue(EfficiencyField, 213, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 213, -1, 0)
            EfficiencyField = d
        End Set
    End Property

    ''' <summary>
    ''' The required peak pressure
    ''' </summary>
    <System.ComponentModel.Browsable(False), OurDisplayName("LBL_PeakPressureKPA"), System.ComponentModel.ReadOnly(True)>
    Public Property PeakPressure As Double
        Get
            Return PeakPressureField
        End Get
        Set(value As Double)
            PeakPressureField = value
        End Set
    End Property

    Public Overrides Function Clone(sys As HVACBase,
                                    srcs As Dictionary(Of FuelSource, FuelSource),
                                    dcs As Dictionary(Of DesignCondition, DesignCondition),
                                    grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' GUID and GroupType are copied, but Name and TPDObject are not, so the copy must be
        ' exported before GetResults can be used on it.
        Dim aPump As New compPump With {.Capacity = Me.Capacity, .GroupType = GroupType, .DesignFlowRate = Me.DesignFlowRate,
            .Efficiency = Me.Efficiency, .GUID = Me.GUID, .PeakPressure = Me.PeakPressure}
        If Me.FuelSource IsNot Nothing Then
            ' srcs maps each original fuel source to its copy. Dictionary.Item throws
            ' KeyNotFoundException when the pump's source is missing, so the map must already hold
            ' every source that pumps use.
            aPump.FuelSource = srcs.Item(Me.FuelSource)
        End If
        Return aPump
    End Function

    ''' <summary>
    ''' Export to TPD
    ''' </summary>
    ''' <param name="obj">A pump</param>
    Public Overrides Function Export(obj As Object, ByVal bAdd As Boolean) As Object
        Dim aPump As TPD.Pump
        ' When bAdd is True, obj must be a TPD.PlantRoom and a new pump is added to it. Otherwise
        ' obj must already be the TPD.Pump to update.
        If bAdd Then
            aPump = CType(obj, TPD.PlantRoom).AddPump
        Else
            aPump = obj
        End If
        aPump.DesignFlowRate = Me.DesignFlowRate
        aPump.Capacity = Me.Capacity
        aPump.OverallEfficiency.Value = Me.Efficiency
        aPump.Pressure = Me.PeakPressure
        If Me.FuelSource IsNot Nothing Then
            ' Links TPD fuel source slot 1 to the TPD object held by this pump's FuelSource;
            ' without a fuel source, no link is set.
            aPump.SetFuelSource(1, Me.FuelSource.TPDObject)
        End If
        ' After export, the component takes the TPD pump's GUID and keeps the pump itself, which
        ' GetResults later casts back to TPD.Pump.
        Me.GUID = aPump.GUID
        Me.TPDObject = aPump
        Return aPump
    End Function

    Public Overrides Function GetResults() As Object
        ' Works only after Export or another assignment of TPDObject, because calling
        ' GetResultsData on a Nothing TPDObject fails. The returned array is wrapped together with
        ' the fuel source and tagged as pump demand.
        Dim oValue As System.Array = CType(CType(Me.TPDObject, TPD.Pump).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760), System.Array)
        Dim rc As New ResultContainer(Me, ResultCategoryType.PumpDemand, Me.FuelSource, oValue)
        Return rc

    End Function

    ''' <summary>
    ''' Store the fuel source to use
    ''' </summary>
    Public Sub SetFuelSource(y As FuelSource)
        ' Passed to SerialiseIndex as the setter, so the XML wrapper can assign the fuel source it
        ' resolves.
        Me.FuelSource = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        ' Base fields (Name, GUID, GroupType) are written first, then the pump's own values.
        MyBase.Serialise(node)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("DesignFlowRate", DesignFlowRateField)
        node.Serialise("Efficiency", EfficiencyField)
        node.Serialise("PeakPressure", PeakPressureField)
        ' The fuel source is handled against the project's plant-room fuel-source list rather than
        ' stored inline, so that list must be available whenever a pump is serialised.
        node.SerialiseIndex("FuelSource", tpdxGlobals.TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)

    End Sub

End Class

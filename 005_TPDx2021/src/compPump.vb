' Describes a pump in a plant circuit: capacity, design flow rate, efficiency, peak pressure and
' an optional fuel source. Init sets defaults once the plantCompBase constructor has stored the
' circuit. Export copies the values to a new or existing TPD pump, keeps that object in TPDObject
' and takes its GUID, and GetResults reads results through the stored object. Clone remaps the
' fuel source through a dictionary, and Serialise writes it against the plant room's FuelSources
' list.
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class compPump
    Inherits plantCompBase

#Region "Private Variables"
    Private CapacityField As Double = 0
    Private DesignFlowRateField As Double = 0
    Private EfficiencyField As Double = 0
    Private PeakPressureField As Double = 0
    Private FuelSourceField As IFuelSource = Nothing
#End Region

    Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        Init()
    End Sub
    ''' <summary>
    ''' Efficiency starts at 1 and PeakPressure at 100, with Capacity and DesignFlowRate at 0.
    ''' </summary>
    Protected Overrides Sub Init()
        Name = RM.GetString("LBL_Pump")
        Capacity = 0
        DesignFlowRate = 0
        Efficiency = 1
        PeakPressure = 100
    End Sub
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub

#Region "Properties"
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Pump
        End Get
    End Property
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
    Public Property Capacity() As Double
        Get
            Return CapacityField
        End Get
        Set(value As Double)
            CapacityField = value
        End Set
    End Property
    <Browsable(False), OurDisplayName("LBL_DesignFlowRateLS"), System.ComponentModel.DefaultValue(GetType(Double), "1.0")>
    Public Property DesignFlowRate() As Double
        Get
            Return DesignFlowRateField
        End Get
        Set(value As Double)
            DesignFlowRateField = value
        End Set
    End Property
    <Browsable(False), OurDisplayName("LBL_Efficiency01"), System.ComponentModel.DefaultValue(GetType(Double), "1.0")>
    Public Property Efficiency() As Double
        Get
            Return EfficiencyField
        End Get
        Set(value As Double)
            EfficiencyField = value
        End Set
    End Property
    ''' <summary>
    ''' Grid text for Efficiency using conversion code 213; parsing stores the converted number back
    ''' in the raw field.
    ''' </summary>
    <OurDisplayName("LBL_Efficiency")>
    Public Property EfficiencyConv() As String
        Get
            Return Converter.GetStringByValue(EfficiencyField, 213, 0, -1)
        End Get
        Set(value As String)
            Dim val = Converter.GetValueByString(value, 213, -1, 0)
            EfficiencyField = val
        End Set
    End Property
    <Browsable(False), [ReadOnly](True), OurDisplayName("LBL_PeakPressureKPA")>
    Public Property PeakPressure() As Double
        Get
            Return PeakPressureField
        End Get
        Set(value As Double)
            PeakPressureField = value
        End Set
    End Property


#End Region

#Region "Methods"
    ''' <summary>
    ''' srcs is keyed by the original fuel source, so it must hold this pump's source or the
    ''' Dictionary indexer throws KeyNotFoundException. Name and SpecialOptions are not copied.
    ''' </summary>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim mdl As New compPump(parent)

        'copy variables

        mdl.Capacity = Capacity
        mdl.GroupType = GroupType
        mdl.DesignFlowRate = DesignFlowRate
        mdl.Efficiency = Efficiency
        mdl.GUID = GUID
        mdl.PeakPressure = PeakPressure
        If FuelSource IsNot Nothing Then
            mdl.FuelSource = srcs(FuelSource)
        End If

        Return mdl
    End Function
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim p As TPD.Pump
        ' With bAdd, obj must be a TPD.PlantRoom and a new pump is added; otherwise obj is taken
        ' as an existing TPD.Pump.
        If bAdd Then
            p = CType(obj, TPD.PlantRoom).AddPump
        Else

            p = obj
        End If
        p.DesignFlowRate = DesignFlowRate
        p.Capacity = Capacity
        p.OverallEfficiency.Value = Efficiency
        p.Pressure = PeakPressure

        ' Fuel source slot 1 receives the source's own TPDObject; with no fuel source, the TPD
        ' pump's source is not touched.
        If FuelSource IsNot Nothing Then
            p.SetFuelSource(1, FuelSource.TPDObject)
        End If


        GUID = p.GUID
        TPDObject = p
        Return p
    End Function
    ''' <summary>
    ''' TPDObject must hold a TPD.Pump, as Export leaves it, or the cast fails. The data is wrapped
    ''' with the PumpDemand category and this pump's fuel source.
    ''' </summary>
    Public Overrides Function GetResults() As Object
        'get data here
        Dim data As Array = CType(TPDObject, TPD.Pump).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.PumpDemand, FuelSource, data)
    End Function

    ''' <summary>
    ''' A plain Sub is needed because AddressOf cannot refer to a property setter; Serialise passes
    ''' this one.
    ''' </summary>
    Public Sub SetFuelSource(y As IFuelSource)
        FuelSourceField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("DesignFlowRate", DesignFlowRateField)
        node.Serialise("Efficiency", EfficiencyField)
        node.Serialise("PeakPressure", PeakPressureField)
        ' Requires ParentCircuit.PlantRoom to be reachable. The current source, the FuelSources
        ' list and SetFuelSource are handed to SerialiseIndex.
        node.SerialiseIndex(Of IFuelSource)("FuelSource", ParentCircuit.PlantRoom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
    End Sub
#End Region

End Class

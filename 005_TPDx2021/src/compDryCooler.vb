' Models a dry cooler component with design supply temperature, air flow, size fraction,
' efficiency and fan SFP, plus optional fuel source and design condition links. Text properties
' convert these values for the property grid. Clone copies the component onto another circuit by
' mapping its links through the caller's dictionaries. Export writes it into a new or existing TPD
' dry cooler and records the returned GUID and object, and Serialise writes the links as indexes
' into the parent plant room's lists. Throughout, a maximum flow rate of -1 marks the flow as
' sized rather than fixed.
Imports System.ComponentModel
Public Class compDryCooler
    Inherits plantCompBase


    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        'Set default name
        Name = RM.GetString("LBL_DryCooler")
        'Set defaults
        Init()

    End Sub

    ''' <summary>
    ''' Applies the defaults on construction. The maximum flow rate starts as a fixed 1500 rather
    ''' than sized, and no fuel source is linked.
    ''' </summary>
    Protected Overrides Sub Init()
        'Set defaults
        Me.FuelSourceField = Nothing
        Me.MaxFlowRate = 1500
        Me.SFP = 0.4
        Me.Setpoint = 10
        Me.Efficiency = 0.7
        Me.SizeFraction = 1
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.DryCooler
        End Get
    End Property


#Region "Parameters"
    Private FuelSourceField As IFuelSource = Nothing
    Public Property FuelSource As IFuelSource
        Get
            Return Me.FuelSourceField
        End Get
        Set(value As IFuelSource)
            Me.FuelSourceField = value
        End Set
    End Property

    Private DesignConditionField As DesignCondition = Nothing
    Public Property DesignCondition() As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property

    Private SetpointField As Double = 0
    Public Property Setpoint As Double
        Get
            Return Me.SetpointField
        End Get
        Set(value As Double)
            Me.SetpointField = value
        End Set
    End Property
    ''' <summary>
    ''' Text form of the setpoint using Converter unit code 21; the setter writes the field
    ''' directly.
    ''' </summary>
    <OurDisplayName("LBL_DesignSupplyTemperature")>
    Public Property SetpointConv As String
        Get
            Return Converter.GetStringByValue(Me.SetpointField, 21, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 21, -1, 0)
            Me.SetpointField = d
        End Set
    End Property

    Private MaxFlowRateField As Double = 0
    Public Property MaxFlowRate As Double
        Get
            Return Me.MaxFlowRateField
        End Get
        Set(value As Double)
            Me.MaxFlowRateField = value
        End Set
    End Property

    ''' <summary>
    ''' The getter shows the localised Sized label when the field is -1 and the converted number
    ''' otherwise. The setter maps the Sized label to -1 and the Value label to 0, so picking Value
    ''' switches the display back to a number. Any other text is parsed with unit code 153.
    ''' </summary>
    <OurDisplayName("LBL_MaxAirFlowRate")>
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property MaxFlowRateConv As String
        Get
            Dim s As String = ""
            If MaxFlowRateField = -1 Then
                s = RM.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(Me.MaxFlowRateField, 153, 0, -1)
            End If

            Return s
        End Get
        Set(value As String)
            Dim d As Double = 0
            If value = RM.GetString("LBL_Sized") Then
                d = -1
            ElseIf value = RM.GetString("LBL_Value") Then
                d = 0
            Else
                d = Converter.GetValueByString(value, 153, -1, 0)
            End If
            Me.MaxFlowRateField = d

            'Hack to get things to refresh while sized/value combo boxes are displayed.
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If
        End Set
    End Property

    Private SizeFractionField As Double = 0
    Public Property SizeFraction As Double
        Get
            Return Me.SizeFractionField
        End Get
        Set(value As Double)
            Me.SizeFractionField = value
        End Set
    End Property

    ''' <summary>
    ''' Edits SizeFraction, which Export sends only when the flow rate is sized.
    ''' </summary>
    <OurDisplayName("LBL_MaxAirFlowRateSizeFraction")>
    Public Property FanModeOneSizeFractionConv As String
        Get
            Return Converter.GetStringByValue(Me.SizeFractionField, 213, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 213, -1, 0)
            Me.SizeFractionField = d
        End Set
    End Property


    Private EfficiencyField As Double = 0
    <Browsable(False)>
    Public Property Efficiency As Double
        Get
            Return Me.EfficiencyField
        End Get
        Set(value As Double)
            Me.EfficiencyField = value
        End Set
    End Property

    <OurDisplayName("LBL_Efficiency")>
    Public Property EfficiencyConv As String
        Get
            ' Uses the same unit code 213 as the size fraction text.
            Return Converter.GetStringByValue(Me.EfficiencyField, 213, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 213, -1, 0)
            Me.EfficiencyField = d
        End Set
    End Property

    Private SFPField As Double = 0
    <Browsable(False)>
    Public Property SFP As Double
        Get
            Return Me.SFPField
        End Get
        Set(value As Double)
            Me.SFPField = value
        End Set
    End Property

    <OurDisplayName("LBL_SFP")>
    Public Property SFPConv As String
        Get
            Return Converter.GetStringByValue(Me.SFPField, 151, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 151, -1, 0)
            Me.SFPField = d
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Builds a copy on the given circuit, swapping the fuel source and design condition for their
    ''' counterparts through srcs and dcs. Each linked object must therefore be a key there, or the
    ''' dictionary lookup throws, while links that are Nothing stay Nothing. GUID and TPD object are
    ''' left at the new component's own values.
    ''' </summary>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim dest As New compDryCooler(parent)
        dest.Name = Name
        dest.GroupType = GroupType

        If FuelSourceField IsNot Nothing Then
            dest.FuelSourceField = srcs(FuelSourceField)

        End If
        If DesignConditionField IsNot Nothing Then
            dest.DesignConditionField = dcs(DesignConditionField)
        End If
        dest.EfficiencyField = EfficiencyField
        dest.SetpointField = SetpointField
        dest.MaxFlowRateField = MaxFlowRateField
        dest.SizeFractionField = SizeFractionField
        dest.SFPField = SFPField
        Return dest
    End Function

    ''' <summary>
    ''' With bAdd true, obj must be a TPD.PlantRoom and a new dry cooler is added to it. Otherwise
    ''' obj must already be a TPD.DryCooler, which is updated in place. Any other type makes the
    ''' CType cast throw.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim comp As TPD.DryCooler
        If bAdd Then
            'Add comp.
            comp = CType(obj, TPD.PlantRoom).AddDryCooler
        Else
            'Get comp
            comp = CType(obj, TPD.DryCooler)
            Dim pl As TPD.PlantRoom = comp.GetPlantRoom
        End If

        'Export properties
        comp.Name = Name

        comp.Efficiency.Value = EfficiencyField
        comp.FanSFP.Value = SFPField
        ' A stored -1 exports the flow as sized-variable type 2, together with the size fraction
        ' and, if linked, the design condition. Any other value, for example 1500, exports as type
        ' 1 with that fixed value.
        If MaxFlowRateField = -1 Then
            comp.MaxFlowRate.Type = CType(2, TPD.tpdSizedVariable)
            comp.MaxFlowRate.SizeFraction = SizeFractionField
            If Me.DesignCondition IsNot Nothing Then
                ' The design condition must already be exported, because its TPDObject is cast to
                ' a TPD.DesignConditionLoad here.
                comp.MaxFlowRate.AddDesignCondition(CType(Me.DesignCondition.TPDObject, TPD.DesignConditionLoad))
            End If
        Else
            comp.MaxFlowRate.Type = CType(1, TPD.tpdSizedVariable)
            comp.MaxFlowRate.Value = MaxFlowRateField
        End If

        'export fuel source
        If FuelSource IsNot Nothing Then
            ' The fuel source's TPD object must already exist as well; it is passed with index 1.
            comp.SetFuelSource(1, FuelSource.TPDObject)
        End If
        Me.GUID = comp.GUID
        Me.TPDObject = comp
        Return comp
    End Function

    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        DesignConditionField = y
    End Sub

    Public Sub SetFuelSource(ByVal y As IFuelSource)
        FuelSourceField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        'Plantcomp Parameters
        node.SerialiseIndex(Of IFuelSource)("FuelSource", Me.ParentCircuit.PlantRoom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.SerialiseIndex(Of DesignCondition)("DesignCondition", ParentCircuit.PlantRoom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        node.Serialise("Efficiency", EfficiencyField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("MaxFlowRate", MaxFlowRateField)
        node.Serialise("SizeFraction", SizeFractionField)
        node.Serialise("SFP", SFPField)


    End Sub
#End Region

End Class

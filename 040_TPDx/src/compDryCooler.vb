' Represents a dry cooler component. It holds its settings as raw numeric fields with string
' wrappers for the property grid, copies itself for a cloned system, exports itself to a TPD
' DryCooler and writes itself to XML. Init supplies the defaults. The fuel source and design
' condition are references: Clone remaps them through dictionaries, and Serialise handles them
' against the project's plant-room lists. Export reads the TPDObject of those referenced objects,
' so they must be exported before the cooler.
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class compDryCooler
    Inherits compBase

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Init runs after MyBase.New and after the field initialisers, so a new cooler starts with
    ''' Init's values rather than the Nothing initialisers.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Name = rm.GetString("LBL_DryCooler")

        Init()
    End Sub

    <Browsable(False)> Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.DryCooler
        End Get
    End Property

    ''' <summary>
    ''' Default settings: a fixed maximum flow of 1500 rather than a sized one, SFP 0.4, setpoint
    ''' 10, efficiency 0.7, size fraction 1 and no fuel source.
    ''' </summary>
    Protected Overrides Sub Init()
        FuelSourceField = Nothing
        MaxFlowRateField = 1500
        SFPField = 0.4
        SetpointField = 10
        EfficiencyField = 0.7
        SizeFractionField = 1
    End Sub


    Private FuelSourceField As FuelSource = Nothing
    Public Property FuelSource() As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal value As FuelSource)
            FuelSourceField = value
        End Set
    End Property

    Private DesignConditionField As DesignCondition = Nothing
    Public Property DesignCondition() As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(ByVal value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property

    Private SetpointField As Double = Nothing
    Public Property Setpoint() As Double
        Get
            Return SetpointField
        End Get
        Set(ByVal value As Double)
            SetpointField = value
        End Set
    End Property
    ''' <summary>
    ''' Gives the grid a string view of Setpoint, converted through Converter with code 21.
    ''' </summary>
    <OurDisplayName("LBL_DesignSupplyTemperature")>
    Public Property SetpointConv() As String
        Get
            Return Converter.GetStringByValue(Setpoint, 21)
        End Get
        Set(ByVal value As String)
            Dim d As Double = Converter.GetValueByString(value, 21)
            Setpoint = d
        End Set
    End Property

    ''' <summary>
    ''' A value of -1 marks the flow rate as sized, and any other value is a fixed rate.
    ''' </summary>
    Private MaxFlowRateField As Double = Nothing
    Public Property MaxFlowRate() As Double
        Get
            Return MaxFlowRateField
        End Get
        Set(ByVal value As Double)
            MaxFlowRateField = value
        End Set
    End Property
    ''' <summary>
    ''' Maps the -1 marker to the localised Sized label and back. Choosing the localised Value label
    ''' stores 0, which turns a sized rate into a fixed one the user can then type in. Any other
    ''' text is parsed with code 153. For example, picking Sized stores -1, the getter then shows
    ''' Sized, and Export marks MaxFlowRate as sized.
    ''' </summary>
    <OurDisplayName("LBL_MaxAirFlowRate"), Editor(GetType(SizedCombo), GetType(UITypeEditor))> Public Property MaxFlowRateConv() As String
        Get
            Dim str As String = ""
            If MaxFlowRateField = -1 Then
                str = rm.GetString("LBL_Sized")
            Else
                str = Converter.GetStringByValue(MaxFlowRateField, 153)
            End If

            Return str
        End Get
        Set(ByVal value As String)
            If value = rm.GetString("LBL_Sized") Then
                MaxFlowRateField = -1
            ElseIf value = rm.GetString("LBL_Value") Then
                MaxFlowRateField = 0
            Else
                MaxFlowRateField = Converter.GetValueByString(value, 153)
            End If

            ' Redraws the active grid so the row shows the new mode or value at once.
            If Not ActiveGrid Is Nothing Then
                ActiveGrid.Refresh()
            End If
        End Set
    End Property

    Private SizeFractionField As Double = Nothing
    Public Property SizeFraction() As Double
        Get
            Return SizeFractionField
        End Get
        Set(ByVal value As Double)
            SizeFractionField = value
        End Set
    End Property
    ''' <summary>
    ''' Despite its name, this edits SizeFractionField, which Export uses only when the flow rate is
    ''' sized.
    ''' </summary>
    <OurDisplayName("LBL_MaxAirFlowRateSizeFraction")>
    Public Property FanModeOneSizeFractionConv() As String
        Get
            Return Converter.GetStringByValue(SizeFractionField, 213)
        End Get
        Set(ByVal value As String)
            SizeFractionField = Converter.GetValueByString(value, 213)
        End Set
    End Property

    Private EfficiencyField As Double = Nothing
    <Browsable(False)> Public Property Efficiency() As Double
        Get
            Return EfficiencyField
        End Get
        Set(ByVal value As Double)
            EfficiencyField = value
        End Set
    End Property
    <OurDisplayName("LBL_Efficiency")>
    Public Property EfficiencyConv() As String
        Get
            Return Converter.GetStringByValue(EfficiencyField, 213)
        End Get
        Set(ByVal value As String)
            EfficiencyField = Converter.GetValueByString(value, 213)
        End Set
    End Property

    Private SFPField As Double = Nothing
    <Browsable(False)> Public Property SFP() As Double
        Get
            Return SFPField
        End Get
        Set(ByVal value As Double)
            SFPField = value
        End Set
    End Property
    <OurDisplayName("LBL_SFP")>
    Public Property SFPConv() As String
        Get
            Return Converter.GetStringByValue(SFPField, 151)
        End Get
        Set(ByVal value As String)
            SFPField = Converter.GetValueByString(value, 151)
        End Set
    End Property

    ''' <summary>
    ''' Copies the settings into a new cooler and swaps the fuel source and design condition for
    ''' their counterparts from srcs and dcs. Each referenced original must be a key in its
    ''' dictionary, or the lookup throws KeyNotFoundException. GUID and TPDObject are not carried
    ''' over.
    ''' </summary>
    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource),
                                    dcs As Dictionary(Of DesignCondition, DesignCondition),
                                    grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim d As New compDryCooler

        d.Name = Name
        d.GroupType = GroupType
        If Not FuelSourceField Is Nothing Then
            d.FuelSourceField = srcs(FuelSourceField)
        End If
        If Not DesignConditionField Is Nothing Then
            d.DesignConditionField = dcs(DesignConditionField)
        End If

        d.EfficiencyField = EfficiencyField
        d.SetpointField = SetpointField
        d.MaxFlowRateField = MaxFlowRateField
        d.SizeFractionField = SizeFractionField
        d.SFPField = SFPField

        Return d
    End Function
    ''' <summary>
    ''' When bAdd is true, obj is the plant room and a new TPD dry cooler is added to it. Otherwise
    ''' obj is an existing TPD.DryCooler, which is overwritten in place.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim dc As TPD.DryCooler
        If bAdd Then
            dc = CType(obj, TPD.PlantRoom).AddDryCooler
        Else
            dc = CType(obj, TPD.DryCooler)
            Dim plnt As TPD.PlantRoom = dc.GetPlantRoom
        End If

        'Common Tab
        dc.Name = Name
        dc.Efficiency.Value = EfficiencyField
        dc.FanSFP.Value = SFPField

        ' For a sized flow rate, the TPD value is marked sized with SizeFraction, and the design
        ' condition's TPD object is attached when one is set. Any other value is written as a
        ' fixed rate.
        If MaxFlowRateField = -1 Then
            dc.MaxFlowRate.Type = TPD.tpdSizedVariable.stSized
            dc.MaxFlowRate.SizeFraction = SizeFractionField
            If Not DesignCondition Is Nothing Then
                dc.MaxFlowRate.AddDesignCondition(DesignCondition.TPDObject)
            End If
        Else
            dc.MaxFlowRate.Type = TPD.tpdSizedVariable.stFixed
            dc.MaxFlowRate.Value = MaxFlowRateField
        End If

        If Not FuelSource Is Nothing Then
            ' The fuel source's TPD object is attached at index 1 of the TPD cooler.
            dc.SetFuelSource(1, FuelSource.TPDObject)
        End If

        ' Keeps the TPD GUID and the TPD object so that later steps can reach this cooler's TPD
        ' counterpart.
        GUID = dc.GUID
        TPDObject = dc

        Return dc
    End Function

    ''' <summary>
    ''' Setter passed to SerialiseIndex for the design condition reference.
    ''' </summary>
    Public Sub SetDesignCondition(y As DesignCondition)
        DesignConditionField = y
    End Sub

    ''' <summary>
    ''' Setter passed to SerialiseIndex for the fuel source reference.
    ''' </summary>
    Public Sub SetFuelSource(y As FuelSource)
        FuelSourceField = y
    End Sub

    ''' <summary>
    ''' Writes the base fields first. The fuel source and design condition are then handled against
    ''' the project's FuelSources and DesignConditions lists, with the matching Set methods as
    ''' setters, and the numeric fields follow.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        node.SerialiseIndex(Of FuelSource)("FuelSource", TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.SerialiseIndex(Of DesignCondition)("DesignCondition", TheProject.Plantroom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)

        node.Serialise("Efficiency", EfficiencyField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("MaxFlowRate", MaxFlowRateField)
        node.Serialise("SizeFraction", SizeFractionField)
        node.Serialise("SFP", SFPField)
    End Sub
End Class

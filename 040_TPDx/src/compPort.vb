''' <summary>
''' A connection port for system components
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
<System.ComponentModel.Editor(GetType(EmptyEditor), GetType(System.Drawing.Design.UITypeEditor))>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class compPort
    Implements IXmlSerialise

    Private PressureDropField As Double = 0
    Private EfficiencyField As Double = 0
    ''' <summary>
    ''' Links the port to the component that owns it. When that owner is a plant exchanger, the
    ''' Efficiency property reads and writes through to the exchanger, so EfficiencyField alone is
    ''' only authoritative for other owners or when there is no owner.
    ''' </summary>
    Private ParentField As compBase = Nothing
    Private PortNumberField As Integer = 0
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
    End Sub

    Public Overrides Function ToString() As String
        Return ""
    End Function

    ''' <summary>
    ''' Use this constructor when the owner is known at creation; the parameterless one leaves
    ''' Parent as Nothing until it is assigned.
    ''' </summary>
    Public Sub New(parent As compBase)
        ParentField = parent
    End Sub

    <System.ComponentModel.Browsable(False), System.ComponentModel.ReadOnly(True), OurDisplayName("LBL_DesignPressureDropKPA")>
    Public Property PressureDrop As Double
        Get
            Return PressureDropField
        End Get
        Set(value As Double)
            PressureDropField = value
        End Set
    End Property

    ''' <summary>
    ''' The Heat Exchanger efficiency
    ''' </summary>
    <System.ComponentModel.Browsable(False), OurDisplayName("LBL_ExchangerEfficiency01")>
    Public Property Efficiency As Double
        Get
            Dim d As Double = EfficiencyField
            ' An exchanger parent wins over the stored value. For example, if EfficiencyField is
            ' 0.5 and the parent exchanger's Efficiency is 0.8, the getter returns 0.8; with any
            ' other parent type, or none, it returns 0.5.
            If Parent IsNot Nothing AndAlso Parent.ComponentType = tpdxEnums.ComponentType.PlantExchanger Then
                d = CType(Parent, compPlantExchanger).Efficiency
            End If
            Return d
        End Get
        Set(value As Double)
            ' The value goes to the exchanger and is also kept locally, so Serialise and a later
            ' change of parent still see the last value set through this port.
            If Parent IsNot Nothing AndAlso Parent.ComponentType = tpdxEnums.ComponentType.PlantExchanger Then
                CType(Parent, compPlantExchanger).Efficiency = value
            End If
            EfficiencyField = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property Parent As compBase
        Get
            Return ParentField
        End Get
        Set(value As compBase)
            ParentField = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property PortNumber As Integer
        Get
            Return PortNumberField
        End Get
        Set(value As Integer)
            PortNumberField = value
        End Set
    End Property

    Public Function Clone() As compPort
        ' Parent is not copied, so the caller must set it on the copy. Efficiency is read through
        ' the getter, so an exchanger's value is captured. The copy has no parent when its setter
        ' runs, so that value is simply stored in its own field.
        Return New compPort With {.PressureDrop = Me.PressureDrop, .Efficiency = Me.Efficiency, .PortNumber = Me.PortNumber}
    End Function

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        ' Writes the backing fields, not the properties, and does not write Parent. Efficiency is
        ' therefore the last value set on this port, not a fresh read from an exchanger.
        node.Serialise("PressureDrop", PressureDropField)
        node.Serialise("Efficiency", EfficiencyField)
        node.Serialise("PortNumber", PortNumberField)

    End Sub
End Class

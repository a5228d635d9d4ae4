' Describes one connection port of a component, with its pressure drop, efficiency, port number
' and an optional link to the owning component. Efficiency is the only property that consults the
' parent: for a plant-exchanger parent, reads and writes go through that exchanger's Efficiency.
' Clone and Serialise copy or write the three values but not the parent.
Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' A port for connecting a HVAC airstream (DuctOrFitting, PlantCoil, Pump, etc.)
''' </summary>
<System.ComponentModel.TypeConverterAttribute(GetType(ExpandableObjectConverter))>
<Editor(GetType(EmptyEditor), GetType(System.Drawing.Design.UITypeEditor))>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class compPort
    Implements IXmlSerialise

#Region "Private Variables"
    Private PressureDropField As Double = 0
    Private EfficiencyField As Double = 0
    Private ParentField As compBase = Nothing
    Private PortNumberField As Integer = 0
#End Region

    ''' <summary>Construct a compPort</summary>
    Public Sub New()
    End Sub
    ''' <summary>Construct a compPort</summary>
    ''' <param name="parent">The component that this port is attached to</param>
    Public Sub New(ByVal parent As compBase)
        ' With the parameterless constructor Parent stays Nothing, and Efficiency then works on
        ' its own field alone.
        ParentField = parent
    End Sub
    ''' <summary>String representation</summary>
    ''' <returns>Blank string</returns>
    Public Overrides Function ToString() As String
        Return ""
    End Function

#Region "Properties"
    <Browsable(False), [ReadOnly](True)>
    <OurDisplayName("LBL_DesignPressureDropKPA")>
    Public Property PressureDrop() As Double
        Get
            Return PressureDropField
        End Get
        Set(value As Double)
            PressureDropField = value
        End Set
    End Property
    <Browsable(False), OurDisplayName("LBL_ExchangerEfficiency01")>
    Public Property Efficiency() As Double
        Get
            Dim result = EfficiencyField
            ' For a PlantExchanger parent the exchanger's value replaces EfficiencyField; the cast
            ' relies on that ComponentType meaning a compPlantExchanger.
            If Parent IsNot Nothing AndAlso Parent.ComponentType = tpdxEnums.ComponentType.PlantExchanger Then
                result = CType(Parent, compPlantExchanger).Efficiency
            End If
            Return result
        End Get
        Set(value As Double)
            ' Both the exchanger and the local field are written, so they agree after a set
            ' through the port.
            If Parent IsNot Nothing AndAlso Parent.ComponentType = tpdxEnums.ComponentType.PlantExchanger Then
                CType(Parent, compPlantExchanger).Efficiency = value
            End If
            EfficiencyField = value
        End Set
    End Property
    <Browsable(False)>
    Public Property Parent() As compBase
        Get
            Return ParentField
        End Get
        Set(value As compBase)
            ParentField = value
        End Set
    End Property
    ''' <summary>The one-based number of the port. For example, Port 1</summary>
    <Browsable(False)>
    Public Property PortNumber() As Integer
        Get
            Return PortNumberField
        End Get
        Set(value As Integer)
            PortNumberField = value
        End Set
    End Property
#End Region

    ''' <summary>Clone this port</summary>
    ''' <returns>New compPort object</returns>
    Public Function Clone() As compPort
        ' Reads through the Efficiency getter, so an exchanger parent's value is copied. The clone
        ' has no Parent, so its setter only stores the field.
        Return New compPort With {.PressureDrop = Me.PressureDrop, .Efficiency = Me.Efficiency, .PortNumber = Me.PortNumber}
    End Function

    ''' <summary>Serialise the properties of this port</summary>
    ''' <param name="node">XML output stream wrapper</param>
    Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("PressureDrop", PressureDropField)
        ' Writes the field rather than the getter, so for an exchanger parent this is the value
        ' last set through the port, or 0 if none.
        node.Serialise("Efficiency", EfficiencyField)
        node.Serialise("PortNumber", PortNumberField)
    End Sub

End Class

' Base for components that sit in a plant circuit: the constructor stores the circuit, which is
' read-only afterwards, and passes its presence to TasAssert. Derived types override Clone, which
' returns Nothing here.
Imports System.ComponentModel

Public Class plantCompBase
    Inherits compBase
    Sub New(parent As BaseCircuit)
        ParentCircuitField = parent
        TasAssert(parent IsNot Nothing)
    End Sub
#Region "Private Variables"
    Private ParentCircuitField As BaseCircuit = Nothing
#End Region

#Region "Properties"
    <Browsable(False)>
    Public ReadOnly Property ParentCircuit() As BaseCircuit
        Get
            Return ParentCircuitField
        End Get
    End Property
#End Region

    Public Overridable Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Return Nothing
    End Function
End Class

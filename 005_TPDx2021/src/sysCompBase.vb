' Base for components owned by an HVAC object: the constructor stores that parent, exposed
' read-only as ParentObject, and passes its presence to TasAssert. Derived types override Clone to
' copy themselves under another parent, and this version returns Nothing.
Imports System.ComponentModel

''' <summary>Parent object must be an HVAC object</summary>
Public Class sysCompBase
    Inherits compBase
    Sub New(parent As HVACBase)
        ParentObjectField = parent
        TasAssert(parent IsNot Nothing)
    End Sub

#Region "Private Variables"
    Private ParentObjectField As HVACBase = Nothing
#End Region

#Region "Properties"
    <Browsable(False)>
    Public ReadOnly Property ParentObject() As HVACBase
        Get
            Return ParentObjectField
        End Get
    End Property
#End Region

#Region "Methods"
    Public Overridable Function Clone(ByVal parent As HVACBase, dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Return Nothing
    End Function
#End Region

End Class

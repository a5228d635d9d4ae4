' Category attribute whose text is a resource key, which the overridden GetLocalizedString looks
' up in the project's resources.
Imports System.ComponentModel

<AttributeUsage(AttributeTargets.All)> _
Public Class OurCategoryAttribute
    Inherits CategoryAttribute

    Sub New(str As String)

        MyBase.New(str)

    End Sub

    Protected Overrides Function GetLocalizedString(value As String) As String

        Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

        Return rm.GetString(value)

    End Function

End Class

' Display-name attribute whose constructor text is a resource key; DisplayName returns the
' matching resource string, or Nothing if no such key exists.
Imports System.ComponentModel

<AttributeUsage(AttributeTargets.All)> _
Public Class OurDisplayNameAttribute
    Inherits DisplayNameAttribute

    Sub New(str As String)
        MyBase.New(str)
    End Sub

    Public Overrides ReadOnly Property DisplayName() As String
        Get

            Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

            Return rm.GetString(MyBase.DisplayNameValue)

        End Get
    End Property

End Class

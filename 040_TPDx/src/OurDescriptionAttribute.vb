''' <summary>
''' Description attribute whose constructor text is a resource key; Description returns that key's
''' resource string, or Nothing when the key is absent.
''' </summary>
<AttributeUsage(AttributeTargets.All)> _
Public Class OurDescriptionAttribute
    Inherits ComponentModel.DescriptionAttribute

    Sub New(str As String)
        MyBase.New(str)
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get

            Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

            Return rm.GetString(MyBase.DescriptionValue)

        End Get
    End Property

End Class

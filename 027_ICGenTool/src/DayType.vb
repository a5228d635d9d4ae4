''' <summary>
''' Holds a name and GUID that are fixed at construction, plus a Done flag that starts False and is
''' the only field callers can change afterwards.
''' </summary>
Public Class DayType
    Private NameField As String
    Private GuidField As String
    Private DoneField As Boolean

    Public ReadOnly Property Name() As String
        Get
            Return NameField
        End Get
    End Property

    Public ReadOnly Property GUID() As String
        Get
            Return GuidField
        End Get
    End Property

    Public Property Done() As Boolean
        Get
            Return DoneField
        End Get
        Set(ByVal value As Boolean)
            DoneField = value
        End Set
    End Property

    Public Sub New(ByVal name As String, ByVal guid As String)
        NameField = name
        GuidField = guid
        DoneField = False
    End Sub
End Class

''' <summary>
''' Pairs an integer value with a display name, both set only by the constructor; ToString returns
''' the name, so lists that display items through ToString show the text while EnumValue keeps the
''' number.
''' </summary>
Friend Class ComboItem
    Private NameField As String
    Private EnumValueField As Integer

    Public Sub New(EnumValue As Integer, Name As String)
        NameField = Name
        EnumValueField = EnumValue
    End Sub

    Public ReadOnly Property EnumValue As Integer
        Get
            Return EnumValueField
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return NameField
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return NameField
    End Function
End Class

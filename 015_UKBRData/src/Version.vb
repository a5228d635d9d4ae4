''' <summary>
''' Stores a file-format version as an integer, set by the constructor or SetVersion and read
''' through FileVersion, with a shared helper that turns any version value into its display label.
''' </summary>
Public Class Version
    ''' <summary>
    ''' Starts at 0, so the parameterless constructor leaves FileVersion reporting the enum value 0.
    ''' </summary>
    Private FileVersionField As Integer = 0

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Create new instance of Version class from the provided FileVersionEnum
    ''' </summary>
    Public Sub New(v As FileVersionEnum)
        FileVersionField = v
    End Sub


    Public ReadOnly Property FileVersion As FileVersionEnum
        Get
            Return FileVersionField
        End Get
    End Property

    Public Sub SetVersion(v As FileVersionEnum)
        FileVersionField = v
    End Sub

    Public Shared Function VersionToString(fv As FileVersionEnum) As String
        Dim rtnStr As String = ""

        Select Case fv
            Case FileVersionEnum.v9_2_0
                rtnStr = "v9.2.0"
            Case FileVersionEnum.v9_2_1
                rtnStr = "v9.2.1"
            Case FileVersionEnum.v9_2_1_1
                rtnStr = "v9.2.1.1"
            Case FileVersionEnum.v9_2_1_2
                rtnStr = "v9.2.1.2"
            Case FileVersionEnum.v9_2_4
                rtnStr = "v9.2.4"
            Case FileVersionEnum.v9_2_5
                rtnStr = "v9.2.5"
            ' Any value not listed, such as an undefined integer cast to the enum, returns
            ' "Unknown" rather than raising an error.
            Case Else
                rtnStr = "Unknown"
        End Select

        Return rtnStr
    End Function
End Class

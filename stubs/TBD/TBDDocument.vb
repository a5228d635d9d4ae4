' Stand-in for the host's TBD type library: a building document, kept in memory and saved to its file as plain XML.
Public Class TBDDocument
    Implements ITBD
    Private buildingField As Building
    Private pathField As String
    Private readOnlyField As Boolean

    ''' <summary>Starts a new empty document that will be saved at path.</summary>
    Public Function create(path As String) As Integer
        buildingField = New Building()
        pathField = path
        readOnlyField = False
        Return 1
    End Function

    Public Function open(path As String) As Boolean
        Return Load(path, False)
    End Function

    Public Function openReadOnly(path As String) As Boolean
        Return Load(path, True)
    End Function

    Private Function Load(path As String, asReadOnly As Boolean) As Boolean
        If Not IO.File.Exists(path) Then Return False
        Try
            Dim ser As New DataContractSerializer(GetType(Building))
            Using fs As IO.FileStream = IO.File.OpenRead(path)
                buildingField = CType(ser.ReadObject(fs), Building)
            End Using
        Catch
            Return False
        End Try
        pathField = path
        readOnlyField = asReadOnly
        Return True
    End Function

    Public Function save() As Boolean
        If buildingField Is Nothing OrElse readOnlyField OrElse String.IsNullOrEmpty(pathField) Then Return False
        Dim ser As New DataContractSerializer(GetType(Building))
        Dim settings As New Xml.XmlWriterSettings With {.Indent = True}
        Using w As Xml.XmlWriter = Xml.XmlWriter.Create(pathField, settings)
            ser.WriteObject(w, buildingField)
        End Using
        Return True
    End Function

    Public Sub close()
        buildingField = Nothing
        pathField = Nothing
    End Sub

    Public ReadOnly Property Building As Building Implements ITBD.Building
        Get
            Return buildingField
        End Get
    End Property
End Class

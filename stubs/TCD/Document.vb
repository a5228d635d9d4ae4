' Stand-in for the host's TCD type library (constructions database): a constructions database document, kept in memory and saved to its file as plain XML.
Public Class Document
    Private rootField As ConstructionFolder
    Private pathField As String
    Private readOnlyField As Boolean

    ''' <summary>Starts a new empty database that will be saved at path.</summary>
    Public Function create(path As String) As Boolean
        rootField = New ConstructionFolder()
        pathField = path
        readOnlyField = False
        Return True
    End Function

    Public Function open(path As String) As Boolean
        Return Load(path, False)
    End Function

    Public Function openReadOnly(path As String) As Boolean
        Return Load(path, True)
    End Function

    Private Function Load(path As String, asReadOnly As Boolean) As Boolean
        If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then Return False
        Try
            Dim ser As New DataContractSerializer(GetType(ConstructionFolder))
            Using fs As IO.FileStream = IO.File.OpenRead(path)
                rootField = CType(ser.ReadObject(fs), ConstructionFolder)
            End Using
        Catch
            Return False
        End Try
        pathField = path
        readOnlyField = asReadOnly
        Return True
    End Function

    Public Function save() As Boolean
        If rootField Is Nothing OrElse readOnlyField OrElse String.IsNullOrEmpty(pathField) Then Return False
        Dim ser As New DataContractSerializer(GetType(ConstructionFolder))
        Using w As Xml.XmlWriter = Xml.XmlWriter.Create(pathField, New Xml.XmlWriterSettings With {.Indent = True})
            ser.WriteObject(w, rootField)
        End Using
        Return True
    End Function

    Public Sub close()
        rootField = Nothing
        pathField = Nothing
    End Sub

    ''' <summary>The root folder of constructions; Nothing while no database is open.</summary>
    Public ReadOnly Property constructionRoot As ConstructionFolder
        Get
            Return rootField
        End Get
    End Property
End Class

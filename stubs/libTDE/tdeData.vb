' Stand-in for the host's libTDE type library: a setup file (.tde), created, opened, saved and closed; saved as the stand-in's own XML.
Public Class tdeData
    Private pathField As String

    ''' <summary>The open file's contents; Nothing until NewProject or Open, and after Close.</summary>
    Public ReadOnly Property Document As tdeDoc

    ''' <summary>Starts a new empty setup file at path and writes it.</summary>
    Public Sub NewProject(path As String)
        _Document = New tdeDoc()
        pathField = path
        Save()
    End Sub

    ''' <summary>Reads the setup file at path; throws when it is missing or not a setup file.</summary>
    Public Sub Open(path As String)
        Dim ser As New DataContractSerializer(GetType(tdeDoc))
        Using fs As IO.FileStream = IO.File.OpenRead(path)
            _Document = CType(ser.ReadObject(fs), tdeDoc)
        End Using
        pathField = path
    End Sub

    Public Sub Save()
        If _Document Is Nothing OrElse String.IsNullOrEmpty(pathField) Then Return
        Dim ser As New DataContractSerializer(GetType(tdeDoc))
        Using w As Xml.XmlWriter = Xml.XmlWriter.Create(pathField, New Xml.XmlWriterSettings With {.Indent = True})
            ser.WriteObject(w, _Document)
        End Using
    End Sub

    ''' <summary>Releases the file; what was not saved is lost.</summary>
    Public Sub Close()
        _Document = Nothing
        pathField = Nothing
    End Sub
End Class

' Stand-in for the host's TAS3D 3D model library: the 3D model document, kept in its file as plain XML.
Public Class T3DDocument

    Private buildingField As Building
    Private pathField As String

    Public ReadOnly Property Building As Building
        Get
            Return buildingField
        End Get
    End Property

    ''' <summary>The path the document was opened from or last saved to.</summary>
    Public ReadOnly Property FilePath As String
        Get
            Return pathField
        End Get
    End Property

    ''' <summary>Whether element widths shape the geometry; kept with the model.</summary>
    Public Property UseBEWidths As Boolean = True

    ''' <summary>Starts a new, empty model.</summary>
    Public Function Create() As Boolean
        buildingField = New Building
        pathField = Nothing
        Return True
    End Function

    Public Function Open(path As String) As Boolean
        If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then Return False
        buildingField = T3DFile.Load(path, Me)
        pathField = path
        Return buildingField IsNot Nothing
    End Function

    ''' <summary>Writes the model to path, or to the file it came from when path is empty.</summary>
    Public Function Save(Optional path As String = "") As Boolean
        If String.IsNullOrEmpty(path) Then path = pathField
        If buildingField Is Nothing OrElse String.IsNullOrEmpty(path) Then Return False
        T3DFile.Save(path, Me)
        pathField = path
        Return True
    End Function

    Public Function Close() As Boolean
        buildingField = Nothing
        pathField = Nothing
        Return True
    End Function

    Public Function CreateIDFImport() As WrImportIDF
        Return New WrImportIDF(buildingField)
    End Function

    Public Sub SetUseBEWidths(use As Boolean)
        UseBEWidths = use
    End Sub

    ''' <summary>
    ''' Writes the model into the TBD file at tbdPath (opened, or created when absent): building elements
    ''' (window types as "name-pane" and "name-frame"), zones, their surfaces and room surfaces with
    ''' perimeters and holes. The option flags are taken as given; the whole model is written. Elements of the same
    ''' name and zones of the same GUID already in the TBD are kept (their constructions and ICs), the zones' geometry anew.
    ''' </summary>
    Public Function Export(p1 As Integer, p2 As Integer, p3 As Integer, p4 As Integer, p5 As Integer, p6 As Integer, tbdPath As String, p8 As Integer) As Boolean
        Return TBDExport.Write(Me, tbdPath)
    End Function

End Class

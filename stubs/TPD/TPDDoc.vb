' Stand-in for the host's TPD type library: a systems document (create, open, save, close), kept as plain XML.
Public Class TPDDoc
    Implements ITPD

    Private _energyCentre As EnergyCentre
    Private _path As String
    Private _readOnly As Boolean

    Public ReadOnly Property EnergyCentre As EnergyCentre Implements ITPD.EnergyCentre
        Get
            Return _energyCentre
        End Get
    End Property

    Public ReadOnly Property FilePath As String
        Get
            Return _path
        End Get
    End Property

    ''' <summary>Starts a new, empty document that Save writes to path.</summary>
    Public Function Create(path As String) As Boolean
        _energyCentre = New EnergyCentre With {.Name = "Energy Centre"}
        _path = path
        _readOnly = False
        Return True
    End Function

    Public Function Open(path As String) As Boolean
        Return Load(path, False)
    End Function

    Public Function OpenReadOnly(path As String) As Boolean
        Return Load(path, True)
    End Function

    Private Function Load(path As String, asReadOnly As Boolean) As Boolean
        If Not Global.System.IO.File.Exists(path) Then Return False
        Try
            _energyCentre = CType(TPDXml.Read(XDocument.Load(path)), EnergyCentre)
        Catch ex As Exception
            Return False
        End Try
        _path = path
        _readOnly = asReadOnly
        Return True
    End Function

    Public Function Save() As Boolean
        If _readOnly OrElse _energyCentre Is Nothing OrElse String.IsNullOrEmpty(_path) Then Return False
        TPDXml.Write(_energyCentre).Save(_path)
        Return True
    End Function

    Public Function SaveAs(path As String) As Boolean
        If _energyCentre Is Nothing Then Return False
        _path = path
        _readOnly = False
        Return Save()
    End Function

    Public Function Close() As Boolean
        _energyCentre = Nothing
        _path = Nothing
        Return True
    End Function
End Class

' Stand-in for the host's TSD type library: a simulation results document (create, open, save, close), kept as plain XML.
Imports System.Globalization

Public Class TSDDocument

    Private _simulationData As SimulationData
    Private _path As String
    Private _readOnly As Boolean

    Public ReadOnly Property SimulationData As SimulationData
        Get
            Return _simulationData
        End Get
    End Property

    ''' <summary>Starts a new, empty results document that save writes to path.</summary>
    Public Function create(path As String) As Boolean
        _simulationData = New SimulationData
        _path = path
        _readOnly = False
        Return True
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
            _simulationData = SimulationData.FromXml(XDocument.Load(path).Root)
        Catch ex As Exception
            Return False
        End Try
        _path = path
        _readOnly = asReadOnly
        Return True
    End Function

    Public Function save() As Boolean
        If _readOnly OrElse _simulationData Is Nothing OrElse String.IsNullOrEmpty(_path) Then Return False
        Call New XDocument(_simulationData.ToXml()).Save(_path)
        Return True
    End Function

    Public Function saveAs(path As String) As Boolean
        If _simulationData Is Nothing Then Return False
        _path = path
        _readOnly = False
        Return save()
    End Function

    Public Function close() As Boolean
        _simulationData = Nothing
        _path = Nothing
        Return True
    End Function
End Class

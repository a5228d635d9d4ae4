' Stand-in for the host's GALDAVIA weather library: the weather database document, kept in its file as plain XML.
Imports System.IO
Imports System.Xml.Linq

Public Class Document

    Private pathField As String
    Private readOnlyField As Boolean
    Private rootField As WeatherFolder

    ''' <summary>The top folder; Nothing until a file is created or opened.</summary>
    Public ReadOnly Property weatherRoot As WeatherFolder
        Get
            Return rootField
        End Get
    End Property

    ''' <summary>Starts a new, empty database that save() writes to path.</summary>
    Public Function create(path As String) As Boolean
        pathField = path
        readOnlyField = False
        rootField = New WeatherFolder
        Return True
    End Function

    Public Function open(path As String) As Boolean
        Return Load(path, False)
    End Function

    Public Function openReadOnly(path As String) As Boolean
        Return Load(path, True)
    End Function

    Private Function Load(path As String, asReadOnly As Boolean) As Boolean
        If String.IsNullOrEmpty(path) OrElse Not File.Exists(path) Then Return False
        Dim x As XDocument
        Try
            x = XDocument.Load(path)
        Catch ex As Exception
            Return False
        End Try
        Dim top = x.Root.Element("WeatherFolder")
        If x.Root.Name <> "GALDAVIA" OrElse top Is Nothing Then Return False
        rootField = WeatherFolder.FromXml(top)
        pathField = path
        readOnlyField = asReadOnly
        Return True
    End Function

    ''' <summary>Writes the database to its file; False when opened read-only or nothing is open.</summary>
    Public Function save() As Boolean
        If rootField Is Nothing OrElse readOnlyField OrElse String.IsNullOrEmpty(pathField) Then Return False
        Dim x As New XDocument(New XElement("GALDAVIA", rootField.ToXml()))
        x.Save(pathField)
        Return True
    End Function

    Public Function close() As Boolean
        rootField = Nothing
        pathField = Nothing
        Return True
    End Function

End Class

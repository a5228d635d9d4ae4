' Stand-in for the host's GALDAVIA weather library: a folder of weather years and child folders, both numbered from 1.
Imports System.Xml.Linq

Public Class WeatherFolder

    Private ReadOnly folders As New List(Of WeatherFolder)
    Private ReadOnly years As New List(Of WeatherYear)

    Public Property name As String = ""

    ''' <summary>Child folder 1, 2, ...; Nothing past the last.</summary>
    Public Function childFolders(index As Integer) As WeatherFolder
        If index < 1 OrElse index > folders.Count Then Return Nothing
        Return folders(index - 1)
    End Function

    ''' <summary>Weather year 1, 2, ...; Nothing past the last.</summary>
    Public Function weatherYears(index As Integer) As WeatherYear
        If index < 1 OrElse index > years.Count Then Return Nothing
        Return years(index - 1)
    End Function

    Public Function AddChildFolder() As WeatherFolder
        Dim f As New WeatherFolder
        folders.Add(f)
        Return f
    End Function

    Public Function AddWeatherYear() As WeatherYear
        Dim wy As New WeatherYear
        years.Add(wy)
        Return wy
    End Function

    Friend Function ToXml() As XElement
        Dim e As New XElement("WeatherFolder", New XAttribute("name", name))
        For Each wy In years
            e.Add(wy.ToXml())
        Next
        For Each f In folders
            e.Add(f.ToXml())
        Next
        Return e
    End Function

    Friend Shared Function FromXml(e As XElement) As WeatherFolder
        Dim f As New WeatherFolder
        f.name = CStr(e.Attribute("name"))
        For Each y In e.Elements("WeatherYear")
            f.years.Add(WeatherYear.FromXml(y))
        Next
        For Each c In e.Elements("WeatherFolder")
            f.folders.Add(FromXml(c))
        Next
        Return f
    End Function

End Class

''' <summary>
''' Searches a GALDAVIA weather folder tree for a weather year by name, and opens a GALDAVIA
''' document from a path. The search is depth first: it checks a folder's own years, then each child
''' subtree in turn. It returns the first match it finds, or Nothing. Opening turns a False result
''' from open into an exception.
''' </summary>
Public Module GALDAVIA_Helper

    'Returns the first weather year that matches the name given by 'strWeatherYear'.
    'This method recurses until all weather folders in the tree 'curFolder' have been searched.
    Public Function FindWeatherYear(ByVal curFolder As GALDAVIA.WeatherFolder, ByVal strWeatherYear As String) _
        As GALDAVIA.WeatherYear

        Dim weatherYear As GALDAVIA.WeatherYear
        Dim nextFolder As Object
        Dim I As Integer

        ' Both collections are read from index 1 until the first entry that is Nothing, so that
        ' empty entry is what ends each scan.
        I = 1

        Do While Not (curFolder.weatherYears(I) Is Nothing)

            ' nextFolder is typed Object, so Name is resolved at run time.
            nextFolder = curFolder.weatherYears(I)

            If nextFolder.Name = strWeatherYear Then
                weatherYear = nextFolder

                Return weatherYear
            End If

            I = I + 1
        Loop

        ' Children are searched only after this folder's own years. A match here therefore beats
        ' any match deeper down.
        I = 1
        Do While Not (curFolder.childFolders(I) Is Nothing)
            nextFolder = FindWeatherYear(curFolder.childFolders(I), strWeatherYear)

            ' Nothing means that subtree had no match, so the search moves on to the next child.
            If Not nextFolder Is Nothing Then
                weatherYear = nextFolder

                Return weatherYear
            End If

            I = I + 1
        Loop

        Return Nothing
    End Function

    Public Function OpenDocument(ByVal filePath As String) As GALDAVIA.Document
        Dim galdaviaDocument As New GALDAVIA.Document

        If Not galdaviaDocument.open(filePath) Then
            Throw New Exception("Couldnt open GALDAVIA Document")
        End If

        Return galdaviaDocument
    End Function
End Module

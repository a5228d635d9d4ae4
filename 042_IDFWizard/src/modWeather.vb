''' <summary>
''' Gathers every weather year in a folder tree into a caller-supplied collection and finds one year
''' by name. Both procedures recurse the same way: they check a folder's own years first, then each
''' child folder. The module-level counter wkey is shared across calls.
''' </summary>
Module modWeather
	
	
    ''' <summary>
    ''' Each added year gets the key "k" plus this counter. The counter is not reset here, so keys
    ''' from repeated calls keep counting up.
    ''' </summary>
    Public wkey As Long

	Public Sub GetAllWeatherYears(myFolder As GALDAVIA.WeatherFolder, ByRef WeatherCol as Collection)
		Dim j As Long
        Dim li as String
        j = 1
		While Not myFolder.weatherYears(j) Is Nothing
            wkey += 1
			WeatherCol.Add((myFolder.weatherYears(j)), CStr("k" & Trim(Str(wkey))))
			j = j + 1
            li = FmtStr("LBL_PleaseWaitAccessingWeatherData")
            ' The number of dots cycles with the counter, for example wkey 13 gives 3 dots and
            ' wkey 20 gives none.
            For i as Long = wkey mod 10 to 1 Step -1
                li = li & " ."
            Next
            MainForm.SCI.Label6.Text = li
        End While
		j = 1
		While Not myFolder.childFolders(j) Is Nothing
			GetAllWeatherYears(myFolder.childFolders(j), WeatherCol)
			j = j + 1
		End While
	End Sub


    Public Function FindWeatherYearFromName(ByVal myFolder As GALDAVIA.WeatherFolder, ByVal theName As String) As GALDAVIA.WeatherYear
        Dim i As Long
        i = 1
        While myFolder.weatherYears(i) IsNot Nothing
            If CType(myFolder.weatherYears(i), GALDAVIA.IWeatherYear).name = theName Then
                FindWeatherYearFromName = myFolder.weatherYears(i)
                Exit Function
            End If
            i = i + 1
        End While

        i = 1
        While myFolder.childFolders(i) IsNot Nothing
            ' Each child's whole subtree is searched before the next child, so the first match in
            ' depth-first order is returned.
            FindWeatherYearFromName = FindWeatherYearFromName(myFolder.childFolders(i), theName)
            If (Not FindWeatherYearFromName Is Nothing) Then Exit Function
            i = i + 1
        End While

        FindWeatherYearFromName = Nothing

    End Function

End Module

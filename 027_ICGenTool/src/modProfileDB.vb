' Stores hourly profiles in a text database and reads them back. SaveToDB writes a comment header,
' then each profile between START_DATA and END_DATA as **, name;, type; and 24 values each
' followed by a semicolon. ReadFromDB joins the lines from START_DATA through END_DATA into one
' string, dropping blank and // lines. ImportFromDB splits that string on ** and ; to update the
' form's profile list.
Option Strict Off
Option Explicit On

Module modProfileDB
	
	
	Public Sub SaveToDB(ByVal filepath As String, ByRef thisForm As frmHrlyProf)
		
		Dim thisline As String
		Dim delim As String
		Dim profType As String
		
		delim = ";"
		
		thisline = "// Hourly Profile Database for IC Generation Tool"
		thisline = thisline & vbCrLf & "//"
		thisline = thisline & vbCrLf & "// Separate each profile with **"
		thisline = thisline & vbCrLf & "// Name first, then semicolon"
		thisline = thisline & vbCrLf & "// Then profile type, then semicolon"
		thisline = thisline & vbCrLf & "// Then 24 values with a semicolon after each one"
		thisline = thisline & vbCrLf & "// Lines beginning // are ignored"
		thisline = thisline & vbCrLf & "// Under other circumstances line breaks are ignored"
		thisline = thisline & vbCrLf & "// Start data with START_DATA"
		thisline = thisline & vbCrLf & "// End data with END_DATA"
		thisline = thisline & vbCrLf & "//"
		thisline = thisline & vbCrLf & vbCrLf & "START_DATA" & vbCrLf
		
		'do each profile
		Dim aProfile As clsHourlyProfile
		For Each aProfile In thisForm.profileList

			'skip any profile named Constant
			If aProfile.Name = modMisc.FmtStr("LBL_Constant") Then
				GoTo nextProf
			End If
			
			thisline = thisline & "**"
			
			thisline = thisline & vbCrLf & aProfile.Name & delim & vbCrLf
			
			profType = ""
			' An HPType outside these three cases writes an empty type, which ImportFromDB does
			' not match for Gain, Thermostat or Humidistat forms.
			Select Case aProfile.HPType
				Case HrlyProfType.GainProf
					profType = "Gain"
				Case HrlyProfType.ThermoPrf
					profType = "Thermostat"
				Case HrlyProfType.HumidPrf
					profType = "Humidistat"
			End Select
			thisline = thisline & profType & delim & vbCrLf
			
			Dim i As Short
			For i = 1 To 24
				' Values become text in the current culture, so a decimal comma may appear;
				' ImportFromDB turns commas back into points.
				thisline = thisline & aProfile.Value(i - 1) & delim
				If (i Mod 6) = 0 Then
					thisline = thisline & vbCrLf
				End If
			Next i
			
nextProf: 
			
		Next 
		
		' This closes the last profile; with no profiles written, the data is just **.
		thisline = thisline & "**"
		
		thisline = thisline & vbCrLf & "END_DATA"


        'write data into the file
        Dim msWriter As System.IO.StreamWriter = New System.IO.StreamWriter(filepath, False, System.Text.Encoding.Default)
        msWriter.Write(thisline)
        msWriter.Close()

    End Sub
	
	
	Public Function ReadFromDB(ByVal filepath As String) As String
		
		Dim i As Long
		Dim thisline As String
		Dim fulltext As String
		Dim sections As Collection
		Dim eod As Boolean
		Dim collectorStart As Boolean
		
		i = 0
		thisline = ""
		fulltext = ""
		sections = New Collection
		eod = False
		collectorStart = False
		
		'read data into the string
        Using myStream = New System.IO.StreamReader(filepath, System.Text.Encoding.Default)

            Do Until (myStream.EndOfStream = True Or eod = True)

                thisline = myStream.ReadLine

                'if we're at the end, fix things
                If collectorStart = False AndAlso Left(thisline, 10) = "START_DATA" Then
                    collectorStart = True
                ElseIf Left(thisline, 8) = "END_DATA" Then
                    eod = True
                End If

                'if we've already started the data read
                If collectorStart = True Then

                    'if the line isn't a comment or blank then add it to the string
                    If thisline <> "" Then
                        If Left(thisline, 2) <> "//" Then
                            fulltext = fulltext & thisline
                        End If
                    End If

                    ' Every 50 counted lines, the text so far is moved into sections and
                    ' recombined in order after the loop, so the result equals one continuous
                    ' string.
                    i += 1
                    If (i Mod 50) = 0 Then
                        Dim thistext As String
                        thistext = fulltext
                        sections.Add(thistext, Nothing)
                        fulltext = ""
                    End If
                End If
            Loop
            'Input loop ends

            sections.Add(fulltext, Nothing)

        End Using

        fulltext = ""
		For Each s As String In sections
			If fulltext = "" Then
				fulltext = s
			Else
				fulltext = fulltext & s
			End If
		Next 
		
		
		ReadFromDB = fulltext
		
	End Function
	''' <summary>
	''' Reads the profiles of thisForm's kind (Gain, Thermostat, Humidistat) from a database that
	''' SaveToDB wrote: a profile whose name is in the list takes the read values, any other is
	''' added. True when at least one profile of that kind was read.
	''' </summary>
	Public Function ImportFromDB(ByVal filepath As String, ByRef thisForm As frmHrlyProf) As Boolean

		Dim fulltext As String
		Try
			fulltext = ReadFromDB(filepath)
		Catch
			Return False
		End Try

		' Choose is 1-based: formType 1 gives Gain, 2 Thermostat and 3 Humidistat.
		Dim profType As String = Choose(thisForm.formType, "Gain", "Thermostat", "Humidistat")
		Dim found As Boolean = False
		For Each section As String In fulltext.Split(New String() {"**"}, StringSplitOptions.RemoveEmptyEntries)
			Dim fields() As String = section.Split(";"c)
			' Name, type and 24 values make 26 fields; the semicolon after the last value adds an
			' empty 27th, so a written profile splits into 27.
			If fields.Length < 26 OrElse fields(1).Trim() <> profType Then Continue For

			Dim aProfile As clsHourlyProfile = Nothing
			For Each testProf As clsHourlyProfile In thisForm.profileList
				' When names are duplicated in the list, the last match is the one updated.
				If testProf.Name = fields(0).Trim() Then aProfile = testProf
			Next
			If aProfile Is Nothing Then
				aProfile = New clsHourlyProfile
				aProfile.HPType = thisForm.formType
				aProfile.Name = fields(0).Trim()
				aProfile.GUID = System.Guid.NewGuid().ToString()
				thisForm.profileList.Add(aProfile, aProfile.GUID)
			End If
			For i As Short = 0 To 23
				' Val reads only a leading number with a point as decimal separator, so 0,75
				' becomes 0.75 and non-numeric text gives 0.
				aProfile.Value(i) = CSng(Val(fields(i + 2).Trim().Replace(",", ".")))
			Next i
			found = True
		Next

		Return found

	End Function
End Module

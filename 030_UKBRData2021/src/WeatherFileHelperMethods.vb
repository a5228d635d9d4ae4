''' <summary>
''' Converts between WeatherFile values and text. ToBRUKLString turns each known location into its
''' three-letter BRUKL code, and StringToWeatherFile reads a location name back into a WeatherFile.
''' Neither raises an error on unmatched input: ToBRUKLString returns an empty string, and
''' StringToWeatherFile returns WeatherFile.Unknown.
''' </summary>
Public Module WeatherFileHelperMethods
	''' <summary>
	''' Gets the 'short' prefix name for the property location
	''' </summary>
	''' <param name="value">The full name of the <see cref="WeatherFile"/></param>
	''' <returns>The short name in BRUKL format (three upper case letters)</returns>
	<Runtime.CompilerServices.Extension()>
	Public Function ToBRUKLString(value As WeatherFile) As String
		' Any value without a case here, such as Unknown, falls through to the empty string
		' returned below.
		Select Case value
			Case WeatherFile.Belfast : Return "BEL"
			Case WeatherFile.Birmingham : Return "BIR"
			Case WeatherFile.Cardiff : Return "CAR"
			Case WeatherFile.Edinburgh : Return "EDI"
			Case WeatherFile.Glasgow : Return "GLA"
			Case WeatherFile.Leeds : Return "LEE"
			Case WeatherFile.London : Return "LON"
			Case WeatherFile.Manchester : Return "MAN"
			Case WeatherFile.Newcastle : Return "NEW"
			Case WeatherFile.Norwich : Return "NOR"
			Case WeatherFile.Nottingham : Return "NOT"
			Case WeatherFile.Plymouth : Return "PLY"
			Case WeatherFile.Southampton : Return "SOU"
			Case WeatherFile.Swindon : Return "SWI"
		End Select
		Return ""
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function StringToWeatherFile(value As String) As WeatherFile
		' A null input is handled first, because LCase and Contains below need a string to work
		' on.
		If value Is Nothing Then Return WeatherFile.Unknown
		value = LCase(value)
		' Only the first word is matched. A space is checked before an underscore, so "Leeds_North
		' City" becomes "leeds_north", which matches nothing, while "Leeds_North" becomes "leeds".
		If value.Contains(" ") Then
			value = value.Split(" "c)(0)
		ElseIf value.Contains("_") Then
			value = value.Split("_"c)(0)
		End If
		Select Case value
			Case "belfast" : Return WeatherFile.Belfast
			Case "birmingham" : Return WeatherFile.Birmingham
			Case "cardiff" : Return WeatherFile.Cardiff
			Case "edinburgh" : Return WeatherFile.Edinburgh
			Case "glasgow" : Return WeatherFile.Glasgow
			Case "leeds" : Return WeatherFile.Leeds
			Case "london" : Return WeatherFile.London
			Case "manchester" : Return WeatherFile.Manchester
			Case "newcastle" : Return WeatherFile.Newcastle
			Case "norwich" : Return WeatherFile.Norwich
			Case "nottingham" : Return WeatherFile.Nottingham
			Case "plymouth" : Return WeatherFile.Plymouth
			Case "southampton" : Return WeatherFile.Southampton
			Case "swindon", "swindon_brize_norton"
				Return WeatherFile.Swindon
			' Empty or unrecognised names, including any text after the first word, end up here as
			' Unknown.
			Case Else : Return WeatherFile.Unknown
		End Select
	End Function
End Module

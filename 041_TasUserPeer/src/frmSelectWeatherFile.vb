Imports System.Windows.Forms

Public Class frmSelectWeatherFile
    Public IsCIBSE As Boolean = False

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The name is cleared first, so with no selection the wizard data holds an empty name
        ' while IsCIBSE keeps its earlier value.
        theApp.WzdData.Weather.Name = ""
        If Me.lstWeatherYears.SelectedIndex <> -1 Then
            theApp.WzdData.Weather.Name = CStr(Me.lstWeatherYears.SelectedItem)
            IsCIBSE = IsCIBSEWeather(theApp.WzdData.Weather.Name)
        End If
    End Sub

    Public Shared Function IsCIBSEWeather(weather As GALDAVIA.WeatherYear)
        If IsCIBSEWeather(weather.name) = True Then
            Return True
        ElseIf weather.description.Contains("This weather file is copyrighted material from CIBSE/Met Office") = True Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function IsCIBSEWeather(weatherName As String) As Boolean
        Select Case weatherName
            ' Only names exactly equal to one of these 15 TRY or 15 DSY entries return True; any
            ' other string reaches Case Else and returns False.
            Case "Belfast TRY", "Cardiff TRY", "Edinburgh TRY", "Glasgow TRY", "Leeds TRY", "London TRY",
                    "Manchester TRY", "Newcastle TRY", "Nottingham TRY", "Plymouth TRY", "Southampton TRY", "Birmingham TRY",
                    "Norwich TRY", "Swindon TRY", "TM33 TRY"
                Return True
            Case "Belfast DSY", "Cardiff DSY", "Edinburgh DSY", "Glasgow DSY", "Leeds DSY", "London DSY",
                    "Manchester DSY", "Newcastle DSY", "Nottingham DSY", "Plymouth DSY", "Southampton DSY", "Birmingham DSY",
                    "Norwich DSY", "Swindon DSY", "TM33 DSY"
                Return True
            Case Else
                Return False
        End Select
    End Function
End Class

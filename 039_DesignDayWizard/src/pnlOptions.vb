''' <summary>
''' Wizard page where the user chooses which design days to create (heating, cooling or both) and
''' where the weather data comes from (ASHRAE or custom). Initialise restores earlier choices from
''' saved XML when it exists, otherwise defaults to custom weather, then localizes the captions.
''' ValidatePage rejects invalid selections and publishes the choices to shared createCDD/createHDD
''' and the panel args. Initialise must run before ValidatePage, because it stores the panel args
''' that ValidatePage writes to.
''' </summary>
Public Class pnlOptions
    Inherits pnlBase
    ''' <summary>
    ''' Set by Initialise. ValidatePage dereferences it, so it must not be called first.
    ''' </summary>
    Private _m_panelArgs As frmMainPanelArgs
    Public Overrides Function Initialise(ByRef panelArgs As frmMainPanelArgs) As Boolean
        _m_panelArgs = panelArgs

        Try
            If XMLExists Then
                chkHeatingDD.Checked = savedDataFromXML.CreateHDD
                chkCoolingDD.Checked = savedDataFromXML.CreateCDD
                ' Saved ASHRAE data selects the ASHRAE source; without it, custom weather is
                ' chosen.
                If savedDataFromXML.ASHRAEData IsNot Nothing Then
                    radASHRAEWeather.Checked = True
                Else
                    radCustomWeather.Checked = True
                End If
            Else
                radCustomWeather.Checked = True
            End If
        Catch ex As Exception
            ' A failed read returns False before any caption is localized.
            MessageBox.Show(RM.GetString("WzgPgWelcome_XmlReadError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        chkHeatingDD.Text = RM.GetString("Wzd_PgChooseDD_chkHeatingDD")
        chkCoolingDD.Text = RM.GetString("Wzd_PgChooseDD_chkCoolingDD")

        grpCreateDesignDays.Text = RM.GetString("pnlOptions_grpCreateDesignDays")
        grpWeatherOptions.Text = RM.GetString("pnlOptions_grpWeatherOptions")
        radCustomWeather.Text = RM.GetString("pnlOptions_radCustomWeather")
        radASHRAEWeather.Text = RM.GetString("pnlOptions_radASHRAEWeather")

        Return True
    End Function
    Public Overrides Function ValidatePage() As Boolean
        If chkCoolingDD.Checked = False AndAlso chkHeatingDD.Checked = False Then
            MessageBox.Show(RM.GetString("Wzd_PgChooseDD_ErrorNoSelection"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        ElseIf (radASHRAEWeather.Checked = False AndAlso radCustomWeather.Checked = False) _
            Or (radASHRAEWeather.Checked = True AndAlso radCustomWeather.Checked = True) Then
            ' Reached when neither or both weather options are checked.
            MessageBox.Show(RM.GetString("pnlOptions_WeatherSelectionError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        ' Values are published only after both checks pass, so a rejected page leaves earlier
        ' values untouched.
        createCDD = chkCoolingDD.Checked
        createHDD = chkHeatingDD.Checked

        _m_panelArgs.usingAshraeAsWeatherDataSource = radASHRAEWeather.Checked
        Return True
    End Function

End Class

''' <summary>
''' Wizard page that copies daylight and CBDM settings from the shared
''' TasUserPeerGlobals.theApp.WzdData into its controls, lets the user edit them, and writes them
''' back. Initialise fills the combos and text boxes, then hides or disables the sky or CBDM groups
''' according to the work type. ValidatePage reads the controls back and rejects a missing
''' calculation name, an end time not after the start, or a bad working directory; it also raises
''' CalculationMethodChanged. Between those two calls, picker and text-box handlers keep startTime,
''' endTime and timeFraction in step and rebuild the allowed time steps. Selecting a calculation
''' type reapplies its defaults through SetDefaults and then enables or hides controls through
''' lockControls.
''' </summary>
Public Class pnlStageOptions1
    Inherits TasUserPeer.pnlBase

    Private _GALDAVIAPath As String
    Private _FRMTWD As frmSelectWeatherFile = New frmSelectWeatherFile
    Private _WeatherYear As GALDAVIA.WeatherYear = Nothing

    ''' <summary>
    ''' Time of day picked in dtStartTime and dtEndTime. SetDefaults and the pickers' ValueChanged
    ''' handlers set these; UpdateTimestep and ValidatePage read them.
    ''' </summary>
    Private startTime As New TimeSpan
    Private endTime As New TimeSpan
    ''' <summary>
    ''' Share of hours in percent, 0 to 100, shown in tbxTimeFraction. It is copied to
    ''' WzdData.TimeFraction only when ValidatePage runs for a CBDM calculation.
    ''' </summary>
    Private timeFraction As Double

    ''' <summary>
    ''' Raised near the end of ValidatePage: with Local when rbLocal is checked and with Distributed
    ''' otherwise. It is not raised when validation returns early.
    ''' </summary>
    Public Event CalculationMethodChanged(ByVal method As CalcImplementationMethod)

    ''' <summary>
    ''' The lux boxes are filled before SetDefaults runs, so for a Leed type its 300 and 100
    ''' overwrite the stored levels shown here.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean
        Dim opSuccess As Boolean = True

        txtAcceptableLux.Text = TasUserPeerGlobals.theApp.WzdData.AcceptableIlluminanceLevel
        txtTargetLux.Text = TasUserPeerGlobals.theApp.WzdData.TargetIlluminanceLevel
        txtExcessiveLux.Text = TasUserPeerGlobals.theApp.WzdData.ExcessiveIlluminanceLevel

        ' Runs before the type combo is filled, so the pickers and time step already hold the
        ' type's defaults even if no selection event fires.
        SetDefaults(TasUserPeerGlobals.theApp.WzdData.CBDMCalculationType)
        cboxCBDMCalcType.Items.Clear()

        For Each calcType As CBDMCalcType In [Enum].GetValues(GetType(CBDMCalcType))
            cboxCBDMCalcType.Items.Add(enums.GetEnumDescription(calcType))
        Next


        ' Setting SelectedItem can raise SelectedIndexChanged, which runs SetDefaults and
        ' lockControls again for the same type; lockControls is then also called directly.
        cboxCBDMCalcType.SelectedItem = enums.GetEnumDescription(TasUserPeerGlobals.theApp.WzdData.CBDMCalculationType)
        lockControls(TasUserPeerGlobals.theApp.WzdData.CBDMCalculationType)


        'Calculation Area 
        txtGridHeight.Text = TasUserPeerGlobals.theApp.WzdData.DaylightSettings.fGridHeight & " m"
        txtGridMargin.Text = TasUserPeerGlobals.theApp.WzdData.DaylightSettings.fGridMargin & " m"
        txtGridSize.Text = TasUserPeerGlobals.theApp.WzdData.DaylightSettings.fGridSize & " m"

        If TasUserPeerGlobals.theApp.WzdData.DaylightSettings.bBuildingGridAngle Then
            chkGridAngle.Checked = True
        Else
            chkGridAngle.Checked = False
        End If


        'Accuracy
        cmbAccuracy.Items.Clear()

        ' Each ComboItem pairs the stored enum value with its display text. The loop below selects
        ' by value, and ValidatePage reads the value back from SelectedItem.
        cmbAccuracy.Items.Add(New ComboItem(TAS3D.DaylightAccuracyType.daQuickScan, TasUserPeer.DaylightAccuracyTypeToString(TAS3D.DaylightAccuracyType.daQuickScan)))
        cmbAccuracy.Items.Add(New ComboItem(TAS3D.DaylightAccuracyType.daDaylightFactors, TasUserPeer.DaylightAccuracyTypeToString(TAS3D.DaylightAccuracyType.daDaylightFactors)))
        cmbAccuracy.Items.Add(New ComboItem(TAS3D.DaylightAccuracyType.daPreview, TasUserPeer.DaylightAccuracyTypeToString(TAS3D.DaylightAccuracyType.daPreview)))
        cmbAccuracy.Items.Add(New ComboItem(TAS3D.DaylightAccuracyType.daDetailed, TasUserPeer.DaylightAccuracyTypeToString(TAS3D.DaylightAccuracyType.daDetailed)))

        ' Selects the item whose value equals the saved accuracy. If none matches, the freshly
        ' cleared combo is left with no selection.
        For i As Integer = 0 To (cmbAccuracy.Items.Count - 1) Step 1
            If DirectCast(cmbAccuracy.Items(i), ComboItem).EnumValue = TasUserPeerGlobals.theApp.WzdData.DaylightSettings.Accuracy Then
                cmbAccuracy.SelectedIndex = i
                Exit For
            End If
        Next

        If TasUserPeerGlobals.theApp.WzdData.DaylightSettings.bOmitExternalSurfaces Then
            chkOmitExternalSurfaces.Checked = True
        Else
            chkOmitExternalSurfaces.Checked = False
        End If


        'Radio Controls for CIE or IESNA
        Select Case TasUserPeerGlobals.theApp.WzdData.DaylightSettings.SkyType
            Case TAS3D.DaylightSkyType.psCIE
                btnCIE.Checked = True
                btnIESNA.Checked = False

            Case TAS3D.DaylightSkyType.psIESNA
                btnCIE.Checked = False
                btnIESNA.Checked = True
        End Select

        cmbSkyClarity.Items.Clear()
        cmbSkyClarity.Items.Add(New ComboItem(TAS3D.DaylightSkyCloudiness.CLOUDY, DaylightSkyCloudinessToString(TAS3D.DaylightSkyCloudiness.CLOUDY)))
        cmbSkyClarity.Items.Add(New ComboItem(TAS3D.DaylightSkyCloudiness.TYPICAL, DaylightSkyCloudinessToString(TAS3D.DaylightSkyCloudiness.TYPICAL)))
        cmbSkyClarity.Items.Add(New ComboItem(TAS3D.DaylightSkyCloudiness.CLEAR, DaylightSkyCloudinessToString(TAS3D.DaylightSkyCloudiness.CLEAR)))
        cmbSkyClarity.Items.Add(New ComboItem(TAS3D.DaylightSkyCloudiness.UNIFORM, DaylightSkyCloudinessToString(TAS3D.DaylightSkyCloudiness.UNIFORM)))

        For i As Integer = 0 To (cmbSkyClarity.Items.Count - 1) Step 1
            If DirectCast(cmbSkyClarity.Items(i), ComboItem).EnumValue = TasUserPeerGlobals.theApp.WzdData.DaylightSettings.SkyCloudiness Then
                cmbSkyClarity.SelectedIndex = i
                Exit For
            End If
        Next

        txtDay.Text = TasUserPeerGlobals.theApp.WzdData.iDay
        cmbMonth.Items.Clear()

        ' Month values are zero-based, 0 for January to 11 for December, matching how iMonth is
        ' compared below and written back in ValidatePage.
        cmbMonth.Items.Add(New ComboItem(0, "January"))
        cmbMonth.Items.Add(New ComboItem(1, "February"))
        cmbMonth.Items.Add(New ComboItem(2, "March"))
        cmbMonth.Items.Add(New ComboItem(3, "April"))
        cmbMonth.Items.Add(New ComboItem(4, "May"))
        cmbMonth.Items.Add(New ComboItem(5, "June"))
        cmbMonth.Items.Add(New ComboItem(6, "July"))
        cmbMonth.Items.Add(New ComboItem(7, "August"))
        cmbMonth.Items.Add(New ComboItem(8, "September"))
        cmbMonth.Items.Add(New ComboItem(9, "October"))
        cmbMonth.Items.Add(New ComboItem(10, "November"))
        cmbMonth.Items.Add(New ComboItem(11, "December"))

        For i As Integer = 0 To (cmbMonth.Items.Count - 1)
            If DirectCast(cmbMonth.Items(i), ComboItem).EnumValue = TasUserPeerGlobals.theApp.WzdData.iMonth Then
                cmbMonth.SelectedIndex = i
                Exit For
            End If
        Next

        txtHour.Text = TasUserPeerGlobals.theApp.WzdData.DaylightSettings.iHour

        ' For a CBDM calculation the sky group is hidden and row 0 of the layout gets zero height,
        ' so it takes no space. A single-building job does the same to the CBDM group and row 3.
        ' Other work types keep both groups.
        Select Case TasUserPeerGlobals.theApp.wzdType
            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.CBDMCalculation
                grpSky.Visible = False
                TableLayoutPanel1.RowStyles(0).Height = 0
            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.SingleBuilding
                grpCBDM.Visible = False
                TableLayoutPanel1.RowStyles(3).Height = 0
            Case Else

        End Select

        Me.txtWorkingDirectory.Text = TasUserPeerGlobals.theApp.WzdData.UNCDirectory

        'If key value exists use it
        Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\EDSL\TasManager\Directories")
        ' When the key exists, its value replaces the UNC directory loaded above. If the
        ' SharedUNCDirectory value is missing, the loaded directory is kept.
        If key IsNot Nothing Then
            TasUserPeerGlobals.theApp.WzdData.UNCDirectory = key.GetValue("SharedUNCDirectory", TasUserPeerGlobals.theApp.WzdData.UNCDirectory)
            Me.txtWorkingDirectory.Text = TasUserPeerGlobals.theApp.WzdData.UNCDirectory
            key.Close()
        End If

        ' The enabled state follows the same split as the visibility above; for other work types
        ' the groups keep their existing state.
        Select Case TasUserPeerGlobals.theApp.wzdType
            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.CBDMCalculation
                grpSky.Enabled = False
                grpCBDM.Enabled = True
                grpCBDMDetails.Enabled = True
            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.SingleBuilding
                grpSky.Enabled = True
                grpCBDM.Enabled = False
                grpCBDMDetails.Enabled = False
            Case Else

        End Select

        Return opSuccess

    End Function

    ''' <summary>
    ''' Writes the controls back into WzdData and returns whether the page may be left. Values
    ''' written before a later check fails stay in WzdData; for example, the grid angle and accuracy
    ''' are saved even when the time check then returns False.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Dim stageValid As Boolean = True

        If TasUserPeerGlobals.theApp.wzdType = TasPeerWCFComm.TasPeerWCFComm.WorkType.CBDMCalculation Then
            ' The name is required only for a CBDM calculation, and an empty name stops validation
            ' before any setting is written.
            If txtCBDMName.Text = "" Then
                MsgBox("Enter a calculation name", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Tas User Peer")
                stageValid = False
                Return False
            Else
                TasUserPeerGlobals.theApp.WzdData.strCBDMName = txtCBDMName.Text

                'Figure out which formula to use
                TasUserPeerGlobals.theApp.WzdData.CBDMCalculationType = enums.GetValueFromDescription(Of CBDMCalcType)(cboxCBDMCalcType.SelectedItem)

                'Write this text to the Test Results as textual information about the calculation.
                TasUserPeerGlobals.theApp.WzdData.strCBDMDescription = $"{txtCBDMDescription.Text} (Start: {startTime}, End: {endTime}, Timestep: {Integer.Parse(dudTimeStep.Text)} mins, Calculation Type: {cboxCBDMCalcType.SelectedItem})"

                ' timeFraction holds the last percentage accepted by tbxTimeFraction_LostFocus, or
                ' 50 from the PrioritySchool defaults.
                TasUserPeerGlobals.theApp.WzdData.TimeFraction = timeFraction

            End If
        End If

        If chkGridAngle.Checked Then
            TasUserPeerGlobals.theApp.WzdData.DaylightSettings.bBuildingGridAngle = True
        Else
            TasUserPeerGlobals.theApp.WzdData.DaylightSettings.bBuildingGridAngle = False
        End If

        ' Stores the enum value carried by the ComboItem, not its display text.
        TasUserPeerGlobals.theApp.WzdData.DaylightSettings.Accuracy = DirectCast(cmbAccuracy.SelectedItem, ComboItem).EnumValue

        If chkOmitExternalSurfaces.Checked Then
            TasUserPeerGlobals.theApp.WzdData.DaylightSettings.bOmitExternalSurfaces = True
        Else
            TasUserPeerGlobals.theApp.WzdData.DaylightSettings.bOmitExternalSurfaces = False
        End If

        ' This check applies to every work type. Equal times such as 09:00 to 09:00 are rejected,
        ' and so is an end earlier in the day, since both values are times of day with no date.
        If endTime <= startTime Then
            MessageBox.Show("End time must be after the start time.", "CBDM Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' The range is saved only once it passes the check. The step is the value chosen in
        ' dudTimeStep, which UpdateTimestep keeps to a divisor of the minute difference.
        TasUserPeerGlobals.theApp.WzdData.setStartEndHour(startTime, endTime)
        TasUserPeerGlobals.theApp.WzdData.InterpolationIntervalMinutes = Integer.Parse(dudTimeStep.Text)

        If TasUserPeerGlobals.theApp.wzdType = TasPeerWCFComm.TasPeerWCFComm.WorkType.SingleBuilding Then
            If btnCIE.Checked = True Then
                TasUserPeerGlobals.theApp.WzdData.DaylightSettings.SkyType = TAS3D.DaylightSkyType.psCIE
            Else
                TasUserPeerGlobals.theApp.WzdData.DaylightSettings.SkyType = TAS3D.DaylightSkyType.psIESNA
            End If

            TasUserPeerGlobals.theApp.WzdData.DaylightSettings.SkyCloudiness = DirectCast(cmbSkyClarity.SelectedItem, ComboItem).EnumValue

            TasUserPeerGlobals.theApp.WzdData.iDay = CInt(txtDay.Text)

            TasUserPeerGlobals.theApp.WzdData.iMonth = DirectCast(cmbMonth.SelectedItem, ComboItem).EnumValue
            If Not T3dActiveDoc Is Nothing Then
                'Active document could be nothing if we are in setup mode only.
                TasUserPeerGlobals.theApp.WzdData.iYear = DirectCast(T3dActiveDoc, TAS3D.ITAS3D).Building.year
            End If
            ' Without an active document, iYear keeps whatever value WzdData already held. That
            ' year is passed to GetYearDay together with the day and the zero-based month.
            TasUserPeerGlobals.theApp.WzdData.DaylightSettings.iYearDay = TasUserPeerGlobals.theApp.GetYearDay(TasUserPeerGlobals.theApp.WzdData.iDay, TasUserPeerGlobals.theApp.WzdData.iMonth, TasUserPeerGlobals.theApp.WzdData.iYear)

            ' The single-building time is on the hour: minutes are set to zero and the hour comes
            ' from txtHour.
            TasUserPeerGlobals.theApp.WzdData.DaylightSettings.iMinutes = 0

            TasUserPeerGlobals.theApp.WzdData.DaylightSettings.iHour = CInt(txtHour.Text)
        End If

        If rbLocal.Checked Then
            RaiseEvent CalculationMethodChanged(CalcImplementationMethod.Local)
        Else
            If TasUserPeerGlobals.theApp.WzdData.FileShareMode = TasPeerWCFComm.TasPeerWCFComm.FileTransfers.Enums.FileSharingMode.Indirect Then
                'When sending files directly over UDP the working directory is not used so don't validate it in this instance
                If txtWorkingDirectory.Text = "" Or (Not System.IO.Directory.Exists(txtWorkingDirectory.Text)) Then
                    MessageBox.Show("Please set a valid working directory", "Invalid Working Directory", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    stageValid = False
                End If

                ' A failed directory check only sets stageValid, so the text is still stored and
                ' Distributed is still raised before False is returned.
                TasUserPeerGlobals.theApp.WzdData.UNCDirectory = txtWorkingDirectory.Text
            End If

            RaiseEvent CalculationMethodChanged(CalcImplementationMethod.Distributed)
        End If

        Return stageValid

    End Function

    ''' <summary>
    ''' Opens the folder dialog at the current directory. A local folder only draws a warning and is
    ''' still accepted; the text box then gets whatever MappedDriveResolver.ResolveToUNC returns for
    ''' the chosen path.
    ''' </summary>
    Private Sub btnDir_Click(sender As System.Object, e As System.EventArgs) Handles btnDir.Click
        FolderBrowserDialog1.SelectedPath = txtWorkingDirectory.Text
        FolderBrowserDialog1.Description = "Selected Shared UNC Directory"
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim selectedPath As String = FolderBrowserDialog1.SelectedPath

            If Not MappedDriveResolver.isNetworkDrive(selectedPath) Then
                MessageBox.Show("The selected directory does not appear to be a network drive and may not be accessible by other computers.", "Non-Network Drive", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            txtWorkingDirectory.Text = MappedDriveResolver.ResolveToUNC(selectedPath)

            'Store today's dir so it will be default next time
            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\EDSL\TasManager\Directories")
            ' CreateSubKey creates the key if it is missing, so this write also works on first
            ' use. Initialise reads SharedUNCDirectory back from the same key.
            key.SetValue("SharedUNCDirectory", txtWorkingDirectory.Text)
            key.Close()
        End If
    End Sub

    ''' <summary>
    ''' Ensures that text boxes such as "RH: Gridwidth" and "RH: Gridlength" contain only valid text.
    ''' </summary>
    ''' <param name="tbx"> The text box for which the relevant grid size value is to be validated</param>
    ''' <param name="storage"> The storage for the stage configuration object that is having it's values validated/</param>
    ''' <param name="appendStr">The units that are to be appended to the text box. (m for metres, ft for feet.</param>
    Private Sub validateDistancesLuxes(ByVal tbx As TextBox, ByRef storage As Single, ByVal appendStr As String)
        'Remove everything but digits and separators, then try to parse the value entered by the user as a double.
        Dim opSuccess As Boolean
        Dim op As Double
        Dim cleanString As String

        ' Example: "2.5 m" strips to "2.5", is stored as 2.5 and the box is reset to "2.5 m". "-3"
        ' loses its sign and becomes 3. "abc" strips to an empty string, fails to parse, and the
        ' box is reset to the stored value. Commas are kept and left to Double.TryParse under the
        ' current culture.
        cleanString = System.Text.RegularExpressions.Regex.Replace(tbx.Text, "[^0-9.,]", "")
        opSuccess = Double.TryParse(cleanString, op)

        If opSuccess Then
            tbx.Text = op & appendStr
            ' Visual Basic copies a ByRef argument back after the call even when it is a property,
            ' so the WzdData member passed by the handler is updated.
            storage = CSng(op)
        Else : tbx.Text = storage & appendStr
        End If
    End Sub

    ''' <summary>
    ''' Each of these LostFocus handlers cleans its own box and writes into the matching WzdData
    ''' member. Grid boxes get " m" appended; lux boxes get no unit.
    ''' </summary>
    Private Sub txtGridHeight_FocusLost(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGridHeight.LostFocus
        validateDistancesLuxes(CType(sender, TextBox), TasUserPeerGlobals.theApp.WzdData.DaylightSettings.fGridHeight, " m")
    End Sub

    Private Sub txtGridMargin_FocusLost(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGridMargin.LostFocus
        validateDistancesLuxes(CType(sender, TextBox), TasUserPeerGlobals.theApp.WzdData.DaylightSettings.fGridMargin, " m")
    End Sub

    Private Sub txtGridSize_FocusLost(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGridSize.LostFocus
        validateDistancesLuxes(CType(sender, TextBox), TasUserPeerGlobals.theApp.WzdData.DaylightSettings.fGridSize, " m")
    End Sub

    Private Sub txtAcceptableLux_FocusLost(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcceptableLux.LostFocus
        validateDistancesLuxes(CType(sender, TextBox), TasUserPeerGlobals.theApp.WzdData.AcceptableIlluminanceLevel, "")
    End Sub

    Private Sub txtTargetLux_FocusLost(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTargetLux.LostFocus
        validateDistancesLuxes(CType(sender, TextBox), TasUserPeerGlobals.theApp.WzdData.TargetIlluminanceLevel, "")
    End Sub

    ''' <summary>
    ''' Handles LostFocus, like the other lux boxes.
    ''' </summary>
    Private Sub txtExcessiveLux_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExcessiveLux.LostFocus
        validateDistancesLuxes(CType(sender, TextBox), TasUserPeerGlobals.theApp.WzdData.ExcessiveIlluminanceLevel, "")

    End Sub

    ''' <summary>
    ''' Only the time of day is kept; the date part of the picker's value is ignored.
    ''' </summary>
    Private Sub cbdmStartHourChanged(sender As Object, e As EventArgs) Handles dtStartTime.ValueChanged
        Dim picker As DateTimePicker = sender
        startTime = New TimeSpan(picker.Value.Hour, picker.Value.Minute, picker.Value.Second)
        UpdateTimestep()
    End Sub

    Private Sub cbdmEndHourChanged(sender As Object, e As EventArgs) Handles dtEndTime.ValueChanged
        Dim picker As DateTimePicker = sender
        endTime = New TimeSpan(picker.Value.Hour, picker.Value.Minute, picker.Value.Second)
        UpdateTimestep()
    End Sub

    ''' <summary>
    ''' Rebuilds the time-step list from the divisors of the minute difference, largest first. The
    ''' current step is kept only if it is one of those divisors.
    ''' </summary>
    Private Sub UpdateTimestep()
        Dim minuteSpan As Integer
        ' Only the minute parts are subtracted, not the total minutes. 09:15 to 16:45 gives 30,
        ' whole hours give 0 (treated as 60), and 09:45 to 16:15 gives -30, which is taken as
        ' 30.
        minuteSpan = endTime.Minutes - startTime.Minutes
        If minuteSpan < 0 Then minuteSpan += 60
        If minuteSpan = 0 Then minuteSpan = 60

        Dim factorList As List(Of Integer) = Factors(minuteSpan)

        If Not factorList Is Nothing Then
            factorList.Sort()
            factorList.Reverse()

            dudTimeStep.Items.Clear()

            Console.WriteLine($"Factors for {minuteSpan} --------")
            For Each factor As Integer In factorList
                Console.WriteLine(factor)
                dudTimeStep.Items.Add(factor)
            Next
            Console.WriteLine("--------------------------")

            ' Example: a span of 30 lists 30, 15, 10, 6, 5, 3, 2, 1. A current step of 60 is not
            ' in that list, so the step becomes 30, the first and largest item.
            Dim dudValue As Integer = Integer.Parse(dudTimeStep.Text)
            If factorList.Contains(dudValue) Then
                Return
            Else
                dudTimeStep.Text = factorList.First
            End If
        End If

    End Sub

    ''' <summary>
    ''' Enables or hides controls for each calculation type. lockTimeControls is used as the Enabled
    ''' value for the start and end pickers and the time fraction, so only Custom makes them
    ''' editable, while PrioritySchool and Leed keep their SetDefaults times. A type not listed
    ''' leaves it False.
    ''' </summary>
    Private Sub lockControls(ByVal calcType As CBDMCalcType)
        Dim lockTimeControls As Boolean = Nothing

        Select Case calcType
            Case CBDMCalcType.PrioritySchool
                lockTimeControls = False
                rbLocal.Enabled = True
                rbDistributed.Enabled = True
                dudTimeStep.Enabled = True
                lbAcceptable.Visible = True
                txtAcceptableLux.Visible = True
                txtAcceptableLux.Enabled = True
                txtTargetLux.Enabled = True
                txtExcessiveLux.Enabled = True
            Case CBDMCalcType.Custom
                lockTimeControls = True
                rbLocal.Enabled = True
                rbDistributed.Enabled = True
                dudTimeStep.Enabled = True
                lbAcceptable.Visible = True
                txtAcceptableLux.Visible = True
                txtAcceptableLux.Enabled = True
                txtTargetLux.Enabled = True
                txtExcessiveLux.Enabled = True
            Case CBDMCalcType.Leed
                lockTimeControls = False
                ' Forcing rbLocal on raises its CheckedChanged, which disables the
                ' shared-directory controls. With both radios disabled, the user cannot switch to
                ' distributed.
                rbLocal.Checked = True
                rbLocal.Enabled = False
                rbDistributed.Enabled = False
                dudTimeStep.Enabled = False
                lbAcceptable.Visible = False
                txtAcceptableLux.Visible = False
                txtAcceptableLux.Enabled = False
                txtTargetLux.Enabled = False
                txtExcessiveLux.Enabled = True
        End Select

        dtStartTime.Enabled = lockTimeControls
        dtEndTime.Enabled = lockTimeControls
        tbxTimeFraction.Enabled = lockTimeControls
    End Sub


    ''' <summary>
    ''' Pushes each type's default times, step and levels into the controls and fields. Setting a
    ''' picker's Value also fires its ValueChanged handler, which reruns UpdateTimestep, so the time
    ''' step is written after the pickers. Custom keeps whatever the user had.
    ''' </summary>
    Private Sub SetDefaults(type As CBDMCalcType)

        Select Case type
            Case CBDMCalcType.PrioritySchool
                'Prepopulate start and end hour fields
                dtStartTime.Value = New Date(2005, 1, 1, 9, 0, 0)
                ' Set directly as well, because ValueChanged does not fire when the picker already
                ' holds this time.
                startTime = New TimeSpan(9, 0, 0)
                dtEndTime.Value = New Date(2005, 1, 1, 16, 0, 0)
                endTime = New TimeSpan(16, 0, 0)

                timeFraction = 50
                tbxTimeFraction.Text = 50 & "%"
                dudTimeStep.Text = 60
            Case CBDMCalcType.Leed
                startTime = New TimeSpan(9, 0, 0)

                dtStartTime.Value = New Date(2005, 1, 1, 9, 0, 0)
                dtEndTime.Value = New Date(2005, 1, 1, 15, 0, 0)
                endTime = New TimeSpan(15, 0, 0)

                dudTimeStep.Text = 60
                ' Leed fixes target 300 and acceptable 100 both in the boxes and in WzdData.
                ' lockControls disables those boxes for this type, so their LostFocus handlers
                ' cannot store the values.
                txtTargetLux.Text = 300
                txtAcceptableLux.Text = 100
                TasUserPeerGlobals.theApp.WzdData.TargetIlluminanceLevel = 300
                TasUserPeerGlobals.theApp.WzdData.AcceptableIlluminanceLevel = 100
            Case CBDMCalcType.Custom


        End Select
    End Sub

    ''' <summary>
    ''' Maps the displayed description back to the enum, then applies defaults before lockControls
    ''' sets which controls are editable.
    ''' </summary>
    Private Sub cboxCBDMCalcType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboxCBDMCalcType.SelectedIndexChanged
        Dim calcType As CBDMCalcType = enums.GetValueFromDescription(Of CBDMCalcType)(cboxCBDMCalcType.SelectedItem)
        SetDefaults(calcType)
        lockControls(calcType)
    End Sub

    Private Sub tbxTimeFraction_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxTimeFraction.LostFocus
        Dim tbx As TextBox = CType(sender, TextBox)
        Dim userVal As Integer

        ' The percent sign is dropped before parsing, so "50%" parses as 50 and leaving the box
        ' untouched keeps the same percentage. Values 0 and 100 are accepted.
        If Integer.TryParse(tbx.Text.Replace("%", "").Trim(), userVal) Then
            ' Example: 150 or -5 is out of range, so the box reverts to the last accepted
            ' timeFraction, such as "50%".
            If userVal >= 0 AndAlso userVal <= 100 Then
                timeFraction = userVal
                tbx.Text = userVal & "%"
            Else
                tbx.Text = timeFraction & "%"
            End If
        Else : tbx.Text = timeFraction & "%"
        End If
    End Sub

    ''' <summary>
    ''' Runs on hover and on every text change. With a target of 300 and "50%", the tip reads
    ''' "sDA(300/50%)".
    ''' </summary>
    Private Sub tbxTimeFraction_TextChanged(sender As Object, e As System.EventArgs) Handles tbxTimeFraction.MouseHover, tbxTimeFraction.TextChanged
        ttTimeFraction.SetToolTip(sender, "sDA(" & txtTargetLux.Text & "/" & tbxTimeFraction.Text.Replace("%", "") & "%)")
    End Sub

    ''' <summary>
    ''' Counts whole hours only and assumes a 365-day year: 09:00 to 16:00 gives 7 × 365 = 2555
    ''' hours. Minutes are ignored, so 09:30 to 16:15 also gives 2555. An end hour not after the
    ''' start hour clears the tip.
    ''' </summary>
    Private Sub MouseOverStartEndHour(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndTime.MouseHover, dtStartTime.MouseHover
        Dim st As Integer = dtStartTime.Value.Hour
        Dim en As Integer = dtEndTime.Value.Hour

        If en <= st Then
            ttHoursPerYear.SetToolTip(sender, "")
        Else
            Dim hoursPerDay As Integer = en - st
            Dim annualHours As Integer = hoursPerDay * 365

            ttHoursPerYear.SetToolTip(sender, annualHours & " hours annually.")
        End If
    End Sub

    ''' <summary>
    ''' Direct sharing disables the directory controls, and ValidatePage checks the working
    ''' directory only in Indirect mode.
    ''' </summary>
    Private Sub chkbxSendFilesDirect_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkbxSendFilesDirect.CheckedChanged
        txtWorkingDirectory.Enabled = Not chkbxSendFilesDirect.Checked
        btnDir.Enabled = Not chkbxSendFilesDirect.Checked
        If chkbxSendFilesDirect.Checked Then
            TasUserPeerGlobals.theApp.WzdData.FileShareMode = TasPeerWCFComm.TasPeerWCFComm.FileTransfers.Enums.FileSharingMode.Direct
        Else
            TasUserPeerGlobals.theApp.WzdData.FileShareMode = TasPeerWCFComm.TasPeerWCFComm.FileTransfers.Enums.FileSharingMode.Indirect
        End If
    End Sub

    ''' <summary>
    ''' Handles only rbLocal, and CheckedChanged fires both when it is checked and when it is
    ''' cleared. Switching away from local re-enables all three controls without looking at
    ''' chkbxSendFilesDirect.
    ''' </summary>
    Private Sub CalcImplementationMethodChanged(sender As Object, args As EventArgs) Handles rbLocal.CheckedChanged
        If rbLocal.Checked Then
            chkbxSendFilesDirect.Enabled = False
            btnDir.Enabled = False
            txtWorkingDirectory.Enabled = False
        Else
            chkbxSendFilesDirect.Enabled = True
            btnDir.Enabled = True
            txtWorkingDirectory.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns every positive divisor of number, unsorted, or Nothing for zero or less. Divisors
    ''' are found in pairs up to the square root.
    ''' </summary>
    Private Function Factors(number As Integer) As List(Of Integer)
        If number <= 0 Then
            Return Nothing
        End If

        Dim result As List(Of Integer) = New List(Of Integer)
        ' Assigning the Double to an Integer rounds to the nearest whole number. For 60 the root
        ' 7.75 gives a limit of 8: the pairs (1,60), (2,30), (3,20), (4,15), (5,12) and (6,10) are
        ' found, while 7 and 8 divide nothing.
        Dim limit As Integer = Math.Sqrt(number)

        For i = 1 To limit
            If number Mod i = 0 Then
                result.Add(i)
                ' Skips the second half of a pair when i is the exact root, so 36 lists 6 only
                ' once. number / i is a Double division, exact here because i divides number.
                If i <> number / i Then
                    result.Add(number / i)
                End If
            End If
        Next

        Return result
    End Function

End Class

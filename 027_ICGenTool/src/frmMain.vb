' Prepares the zone grid form for use. On load it disables input and reads the pollutant unit
' choice from the current user's registry. It then sets every caption and column header through
' FmtStr, choosing US or metric wording and volume or mass wording. Next it runs
' Importer_DoWork_Part1 and then GetTheFormReady, which reads the Cancelled, MZIC and isSectionJ
' flags as they stand once that step returns. GetTheFormReady either closes theMainForm or lays
' out the grid for MZIC or normal use. It then passes isSectionJ to SectionJChanges, which hides
' columns and controls to suit.
Imports TBD
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Math
Imports TBDClassLibrary

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variables"

    Dim dayList As List(Of DayType) 'List of all the days of year TasManager knows about
    Public zoneDataList As Collection
    ''' <summary>
    ''' Set only in frmMain_Load from the registry and used there to pick the pollutant column
    ''' headers.
    ''' </summary>
    Dim PollutantByVolume As Boolean
    ''' <summary>
    ''' The three hourly profile forms are built by field initializers, which in VB run before the
    ''' constructor body, so each receives this form before InitializeComponent has created its
    ''' controls.
    ''' </summary>
    Dim myGainProfForm As frmHrlyProf = New frmHrlyProf(HrlyProfType.GainProf, Me)
    Dim myThermoProfForm As frmHrlyProf = New frmHrlyProf(HrlyProfType.ThermoPrf, Me)
    Dim myHumidProfForm As frmHrlyProf = New frmHrlyProf(HrlyProfType.HumidPrf, Me)
    Dim myImportForm As frmImport = New frmImport()
    Public isSectionJ As Boolean = False
    Public isPasting As Boolean = False
    Public MZIC As Boolean = False
    Public abortPasting As Boolean = False
    Public Cancelled As Boolean = False
    Dim ImportDayIndex As Integer = -1
    Dim myDayType As TBD.dayType = Nothing
    Public ZonesToUse As New List(Of TBD.zone)

#End Region

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Input stays off through the header setup, the import step and the column layout that
        ' follow.
        Me.Enabled = False
        ' Runs before every FmtStr lookup below, so all captions are fetched after it.
        SetLanguage()

        'get the pollutant type
        Dim nPollutantType As Integer = 1

        Dim myRegKey As RegistryKey
        ' A missing key leaves nPollutantType at 1, and a missing value also yields 1, so the
        ' default is by-volume; CInt raises an error if the stored value is not numeric.
        myRegKey = Registry.CurrentUser.OpenSubKey("Software\CYDAFEN\TasManager\Units")
        If myRegKey IsNot Nothing Then
            nPollutantType = CInt(myRegKey.GetValue("PollutantType", 1))
            myRegKey.Close()
        End If

        ' Only exactly 1 means by volume; any other stored number, such as 0 or 2, selects the
        ' by-mass headers.
        If nPollutantType = 1 Then
            PollutantByVolume = True
        Else
            PollutantByVolume = False
        End If

        Me.Text = FmtStr("LBL_InternalConditionGenerationTool")
        Me.btnGen.Text = FmtStr("LBL_Generate")
        Me.btnExcelOutput.Text = FmtStr("LBL_CSVOutput")
        Me.checkSolarMRT.Text = FmtStr("LBL_IncludeSolarInMRT")
        Me.checkRadPropEmit.Text = FmtStr("LBL_SpecRadPropEmit")
        Me.checkReplaceExisting.Text = FmtStr("LBL_ReplaceExistingICAssigments")
        Me.CoolEmitterRadProp.HeaderText = FmtStr("LBL_CoolEmitRadProp")
        Me.CoolEmitterViewCoeff.HeaderText = FmtStr("LBL_CoolEmitViewCoef")
        ' The pattern text is handed to FmtStr as an argument, so the localised description and
        ' the "(*.tbd)|*.tbd" pair together form the dialog's description|pattern filter.
        Me.dlgOpen.Filter = FmtStr("FMT_TBDFilter", "(*.tbd)|*.tbd")
        Me.dlgOpen.Title = FmtStr("LBL_SelectFileGenerateIC")
        Me.FreshAirACH.HeaderText = FmtStr("LBL_VentilationACH")
        Me.HeatEmitterRadProp.HeaderText = FmtStr("LBL_HeatEmitRadProp")
        Me.HeatEmitterViewCoeff.HeaderText = FmtStr("LBL_HeatEmitViewCoef")
        Me.Ignore.HeaderText = FmtStr("LBL_Skip")
        Me.InfiltrationDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_InfiltrationACH")
        Me.NumPeopleDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_HashPeople")
        Me.ZoneNameDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_Zone")
        Me.EquipmentLatentGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_ELG")
        Me.EquipmentSensibleGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_ESG")
        Me.LightAdditionalGainDataGridTextBoxColumn.HeaderText = FmtStr("LBL_LG")

        Me.EquipmentSensibleGainDataGridViewTextBoxColumn.ToolTipText = FmtStr("STR_EGTooltip")
        Me.EquipmentLatentGainDataGridViewTextBoxColumn.ToolTipText = FmtStr("STR_EGTooltip")
        Me.LightAdditionalGainDataGridTextBoxColumn.ToolTipText = FmtStr("STR_LGTooltip")

        ' A value of 1 picks the US labels (ft², ft³, CFM, gallons); any other value picks the
        ' metric ones, so an unexpected value falls back to metric.
        If myUnitsSystem = 1 Then
            Me.Area.HeaderText = FmtStr("LBL_AreaFT2")
            Me.EquipmentLatentGainArea.HeaderText = FmtStr("LBL_ELG_Area_US")
            Me.EquipmentSensibleGainArea.HeaderText = FmtStr("LBL_ESG_Area_US")
            Me.FreshAirDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_FreshAirCFMP")
            Me.LightEfficiencyDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_LightEfficiency_US")
            Me.LightLevelDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_LightLevel_US")
            ' The pollutant headers depend on both choices, giving four combinations; for example,
            ' metric units with a stored type of 2 give the by-mass metric labels.
            If (PollutantByVolume) Then
                Me.PollutantPerArea.HeaderText = FmtStr("LBL_PollutantByVolume_US")
                Me.PollutantPerPerson.HeaderText = FmtStr("LBL_PollutantPPByVolume_US")
            Else
                Me.PollutantPerArea.HeaderText = FmtStr("LBL_PollutantByMass_US")
                Me.PollutantPerPerson.HeaderText = FmtStr("LBL_PollutantPPByMass_US")
            End If
            Me.SensibleGainPerOccupantDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_SGperOccupant_US")
            Me.LatentGainPerOccupantDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_LGperOccupant_US")
            Me.Volume.HeaderText = FmtStr("LBL_VolumeFT3")
            Me.AreaPerPerson.HeaderText = FmtStr("LBL_OccupanctDensityft2p")
            Me.PersonsPerArea.HeaderText = FmtStr("LBL_OccupantDensitypft2")
            Me.LightsPerArea.HeaderText = FmtStr("LBL_LightingGainWft2")
            Me.DHWPerPerson.HeaderText = FmtStr("LBL_DHWgaldp")
            Me.DHWPerArea.HeaderText = FmtStr("LBL_DHWgaldft2")
        Else
            Me.Area.HeaderText = FmtStr("LBL_AreaM2")
            Me.EquipmentLatentGainArea.HeaderText = FmtStr("LBL_ELG_Area")
            Me.EquipmentSensibleGainArea.HeaderText = FmtStr("LBL_ESG_Area")
            Me.FreshAirDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_FreshAirLSP")
            Me.LightEfficiencyDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_LightEfficiency")
            Me.LightLevelDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_LightLevelLux")
            If (PollutantByVolume) Then
                Me.PollutantPerArea.HeaderText = FmtStr("LBL_PollutantByVolume")
                Me.PollutantPerPerson.HeaderText = FmtStr("LBL_PollutantPPByVolume")
            Else
                Me.PollutantPerArea.HeaderText = FmtStr("LBL_PollutantByMass")
                Me.PollutantPerPerson.HeaderText = FmtStr("LBL_PollutantPPByMass")
            End If
            Me.SensibleGainPerOccupantDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_SGperOccupant")
            Me.LatentGainPerOccupantDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_LGperOccupant")
            Me.Volume.HeaderText = FmtStr("LBL_VolumeM3")
            Me.AreaPerPerson.HeaderText = FmtStr("LBL_OccupanctDensitym2p")
            Me.PersonsPerArea.HeaderText = FmtStr("LBL_OccupantDensitypm2")
            Me.LightsPerArea.HeaderText = FmtStr("LBL_LightingGainWm2")
            Me.DHWPerPerson.HeaderText = FmtStr("LBL_DHWldp")
            Me.DHWPerArea.HeaderText = FmtStr("LBL_DHWldm2")
        End If

        Me.OccProfile.HeaderText = FmtStr("LBL_OccupancyProfile")
        Me.EqSensProfile.HeaderText = FmtStr("LBL_EqSensProfile")
        Me.EqLatProfile.HeaderText = FmtStr("LBL_EqLatProfile")
        Me.LightsProfile.HeaderText = FmtStr("LBL_LightProfile")
        Me.VentProfile.HeaderText = FmtStr("LBL_VentProfile")
        Me.PollProfile.HeaderText = FmtStr("LBL_PollProfile")
        Me.ThermLLProfile.HeaderText = FmtStr("LBL_HeatingProfile")
        Me.ThermULProfile.HeaderText = FmtStr("LBL_CoolingProfile")
        Me.HumProfile.HeaderText = FmtStr("LBL_HumidProf")
        Me.DehumProfile.HeaderText = FmtStr("LBL_DehumProf")

        Me.btnHrlyProf.Text = FmtStr("LBL_GainProfs")
        Me.btn_ThermoProf.Text = FmtStr("LBL_ThermProfs")
        Me.btn_HumidProf.Text = FmtStr("LBL_HumProfs")

        Me.CopyToolStripMenuItem.Text = FmtStr("LBL_Copy")
        Me.PasteToolStripMenuItem.Text = FmtStr("LBL_Paste")
        Me.btnAddIC.Text = FmtStr("LBL_AddNewIC")
        Me.checkZeroViewCoeffs.Text = FmtStr("LBL_SetViewCoefficientsToZero")
        Me.btnImportAllProfs.Text = FmtStr("LBL_ImportAllProfiles")
        Me.btnSaveAllProfs.Text = FmtStr("LBL_SaveAllProfiles")
        Me.checkBoxSimpleSchedules.Text = FmtStr("LBL_CreateSchedulesForSimpleProfiles")

        ' Keeps the first column in place while the wide grid scrolls sideways.
        dgvZones.Columns(0).Frozen = True
        ' Copies cell values without header text, so a copied block holds data rows only.
        dgvZones.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        Dim myCol As Collection = New Collection()
        myCol.Add(dgvZones)

        ' The bar runs from 0 to 10 for the import that follows.
        progBar.Value = 0
        progBar.Maximum = 10
        lblProg.Text = FmtStr("STR_StartingImport")
        isPasting = True

        ' GetTheFormReady must come after the import step, because it reads Cancelled, MZIC and
        ' isSectionJ and shapes the grid from their values at that point.
        Importer_DoWork_Part1()

        GetTheFormReady()

    End Sub

    Private Sub GetTheFormReady()

        ' On cancel it exits before any column is changed.
        If Cancelled Then
            theMainForm.Close()
            Exit Sub
        End If

        ' In MZIC mode the per-zone size, head count, absolute gain and fresh air columns are
        ' hidden, and the first named column is turned into an editable internal-condition name.
        ' btnAddIC stays visible only in this mode, and checkReplaceExisting is hidden.
        If MZIC Then
            Me.Area.Visible = False
            Me.Volume.Visible = False
            Me.NumPeopleDataGridViewTextBoxColumn.Visible = False
            Me.EquipmentSensibleGainDataGridViewTextBoxColumn.Visible = False
            Me.EquipmentLatentGainDataGridViewTextBoxColumn.Visible = False
            Me.LightAdditionalGainDataGridTextBoxColumn.Visible = False
            Me.FreshAirDataGridViewTextBoxColumn.Visible = False
            Me.checkReplaceExisting.Hide()
            Me.ZoneNameDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_InternalCondition")
            Me.ZoneNameDataGridViewTextBoxColumn.ReadOnly = False
        Else
            Me.btnAddIC.Hide()
        End If

        ' Runs after the MZIC layout, so both sets of hiding apply; with MZIC and Section J
        ' together, for example, the people column is hidden by each branch.
        SectionJChanges(isSectionJ)

        'We've completed all tasks so we need to set the form to the front.
        'Entry is re-enabled by Importer_DoWork_Part2, on Shown, once the grid is filled.
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Hides grid columns and controls for the Section J or normal layout. It only ever hides
    ''' controls, apart from adding Section J profiles to the gain and thermostat profile forms, so
    ''' what stays visible is whatever the designer and the earlier MZIC step left shown.
    ''' </summary>
    Private Sub SectionJChanges(ByVal useSectionJ As Boolean)

        If useSectionJ Then
            Me.btn_HumidProf.Hide()

            'Disable columns that aren't relevant
            Me.NumPeopleDataGridViewTextBoxColumn.Visible = False
            Me.EquipmentSensibleGainDataGridViewTextBoxColumn.Visible = False
            Me.EquipmentLatentGainDataGridViewTextBoxColumn.Visible = False
            Me.LightAdditionalGainDataGridTextBoxColumn.Visible = False
            Me.EquipmentLatentGainArea.Visible = False
            Me.EqLatProfile.Visible = False
            Me.LightLevelDataGridViewTextBoxColumn.Visible = False
            Me.LightEfficiencyDataGridViewTextBoxColumn.Visible = False
            Me.FreshAirDataGridViewTextBoxColumn.Visible = False
            Me.FreshAirACH.Visible = False
            Me.VentProfile.Visible = False
            Me.PollutantPerArea.Visible = False
            Me.PollutantPerPerson.Visible = False
            Me.PollProfile.Visible = False
            Me.HumProfile.Visible = False
            Me.DehumProfile.Visible = False

            ' Only the gain and thermostat profile forms get Section J profiles; the humidity
            ' profile button is hidden above instead.
            Me.myGainProfForm.AddSectionJProfiles()
            Me.myThermoProfForm.AddSectionJProfiles()
            'Hide controls not in Section J
            Me.checkRadPropEmit.Hide()
            Me.checkBoxSimpleSchedules.Hide()
        Else
            ' Outside Section J the occupancy density columns stay visible only in MZIC mode,
            ' while the lighting and hot water per-area columns are always hidden; the Section J
            ' branch leaves all five untouched.
            If Not MZIC Then
                Me.AreaPerPerson.Visible = False
                Me.PersonsPerArea.Visible = False
            End If
            Me.LightsPerArea.Visible = False
            Me.DHWPerPerson.Visible = False
            Me.DHWPerArea.Visible = False
        End If

    End Sub

End Class

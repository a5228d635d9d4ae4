' A Windows Forms dialog collects a source TBD file, a name for the new IDF file and a destination
' folder, along with export options, and passes them to an export routine. Choosing a source file
' fills in the name and folder, but only where those boxes are still empty. The Go handler checks
' the inputs in a fixed order. It then builds a clsOptions and a clsProjectManager, shows the
' progress form, disables this form and runs ExportTBDtoIDF, after which the process ends.
' Captions and tooltips come from FmtStr keys when the form is constructed.
Imports System.Windows.Forms
Imports System.IO
Public Class SCExport

  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    CheckBoxICs.Text = FmtStr("LBL_ExportInternalConditions")
    CheckBoxInternalMass.Text = FmtStr("LBL_ExportInternalMass")
    CheckBoxUnusedConstr.Text = FmtStr("LBL_ExportUnusedConstructions")

    lblSelectSourceFile.Text = FmtStr("LBL_SelectSourceFileTBD")
    lblSpecifyNew.Text = FmtStr("LBL_SpecifyNameForNewIDF")
    lblDestinationFolder.Text = FmtStr("LBL_SelectDestinationFolder")
    GoButton.Text = FmtStr("LBL_Export")
    CancelButton.Text = FmtStr("LBL_Cancel")
    cbZeroBEThickness.Text = FmtStr("LBL_SetBEThicknessZero")

    AddTooltips()

  End Sub

  Private Sub FolderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderButton.Click

    dialogGetDestinationFolder.ShowDialog()

    ' Only a non-empty SelectedPath replaces the folder text, so an empty selection keeps the
    ' current value.
    If dialogGetDestinationFolder.SelectedPath <> "" Then textboxDestFolder.Text = dialogGetDestinationFolder.SelectedPath

  End Sub

  Private Sub SourceButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceButton.Click

    Dim TBDPath As String

    ' The browser opens in the current directory when no source is set, otherwise in the folder of
    ' the current source file.
    If textboxSourceTBD.Text = "" Then
      TBDPath = CurDir()
    Else
      TBDPath = System.IO.Path.GetDirectoryName(textboxSourceTBD.Text)
    End If

    'must contain filenames otherwise restores previously selected file
    dialogGetTBDPath.Filter = "TBD Files (*.TBD)|*.TBD"
    dialogGetTBDPath.FileName = ""
    dialogGetTBDPath.InitialDirectory = TBDPath
    dialogGetTBDPath.ShowDialog()

    ' Because FileName was cleared first, cancelling leaves it empty and the text box keeps its
    ' previous path.
    If dialogGetTBDPath.FileName <> "" Then textboxSourceTBD.Text = dialogGetTBDPath.FileName

    ' This runs even after a cancel; GuessOutputs checks the dialog's FileName itself.
    GuessOutputs()

  End Sub

  ''' <summary>
  ''' This never overwrites text the user typed. For example, a source of proj\house.TBD fills the
  ''' name box with "house" and the folder box with "proj", each only if that box is empty.
  ''' </summary>
  Public Sub GuessOutputs()

    'Guess at what the outputs should be

    'If the TBD file has been found then guess the other properties

    If dialogGetTBDPath.FileName <> "" Then

      'Choose a sensible default
      If textboxNewIDFName.Text = "" Then textboxNewIDFName.Text = System.IO.Path.GetFileNameWithoutExtension(textboxSourceTBD.Text)

      'Choose a sensible default
      If textboxDestFolder.Text = "" Then textboxDestFolder.Text = System.IO.Path.GetDirectoryName(textboxSourceTBD.Text)

    End If

  End Sub

  Private Sub GoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoButton.Click

    Dim NewIDFPath As String

    Dim options As clsOptions
    Dim ProjectHandle As clsProjectManager
    Dim IDFFilePath As String
    Dim TBDFilePath As String

    TBDFilePath = textboxSourceTBD.Text
    IDFFilePath = textboxNewIDFName.Text

    'Ensure the IDF file has the correct extension
    If IsIDFFile(IDFFilePath) = False Then IDFFilePath = IDFFilePath & ".idf"
    ' If IsIDFFile rejects the typed name, ".idf" is appended, so "house" becomes "house.idf"
    ' before it is joined to the folder.
    NewIDFPath = IO.Path.Combine(textboxDestFolder.Text, IDFFilePath)
    'Check for obvious problems

    If textboxDestFolder.Text = "" Then
      MsgBox(FmtStr("STR_DestinationFolderNotSpecified"), MsgBoxStyle.Information, FmtStr("LBL_CannotContinue"))
      Exit Sub
    End If

    ' Dir returns an empty string when nothing matches, so an existing file of the same name stops
    ' the export instead of being overwritten.
    If Dir(NewIDFPath) <> "" Then
      MsgBox(FmtStr("FMT_FileCalledXAlreadyExistsDestFldr", IDFFilePath), MsgBoxStyle.Information, FmtStr("LBL_CannotContinue"))
      Exit Sub
    End If

    If My.Computer.FileSystem.DirectoryExists(textboxDestFolder.Text) = False Then
      MsgBox(FmtStr("STR_DestinationFolderDoesNotExist"), MsgBoxStyle.Information, FmtStr("LBL_CannotContinue"))
      Exit Sub
    End If

    If textboxNewIDFName.Text = "" Then
      MsgBox(FmtStr("STR_NameHasNotBeenSpecifiedIDF"), MsgBoxStyle.Information, FmtStr("LBL_CannotContinue"))
      Exit Sub
    End If

    If textboxSourceTBD.Text = "" Then
      MsgBox(FmtStr("STR_NoSourceTBDFileSpecified"), MsgBoxStyle.Information, FmtStr("LBL_CannotContinue"))
      Exit Sub
    End If

    If IsTBDFile(TBDFilePath) = False Then
      MsgBox(FmtStr("STR_TBDFileMustBeSpecifiedSource"), MsgBoxStyle.Information, FmtStr("LBL_CannotContinue"))
      Exit Sub
    Else
      ' The extension check comes first; only a name that passes IsTBDFile is then tested for
      ' existence on disk.
      If Dir(TBDFilePath) = "" Then
        MsgBox(FmtStr("STR_SpecifiedTBDFileDoesNotExist"), MsgBoxStyle.Information, FmtStr("LBL_CannotContinue"))
        Exit Sub
      End If
    End If

    options = New clsOptions
    options.UnusedConstructions = CheckBoxUnusedConstr.Checked
    options.InternalMass = CheckBoxInternalMass.Checked
    options.InternalConditions = CheckBoxICs.Checked
    options.ReExportZeroThicknessBE = cbZeroBEThickness.Checked
    options.Automation = False 'killed automation because error handling was a pain to do otherwise - automated export via command line run EXPORTTBD instead!

    ' The progress form is reset with blank status lines and its main, stage and step displays
    ' hidden. This form is then disabled so it cannot be used while the export runs.
    ProgFormShow(Nothing, True)
    ProgStatusText1(Nothing, "")
    ProgStatusText2(Nothing, "")
    ProgMainShow(Nothing, False)
    ProgStageShow(Nothing, False)
    ProgStepShow(Nothing, False)
    ProgRefresh(Nothing)
    Me.Enabled = False

    ProjectHandle = New clsProjectManager(False, True)
    ProjectHandle.Options = options

    ProjectHandle.IDFPath = NewIDFPath
    ProjectHandle.TBDPath = TBDFilePath

    ProgFormText(Nothing, FmtStr("LBL_IDFExportInProgress"))
    ' The End statement that follows terminates the whole application, so the dialog never returns
    ' to the user after an export.
    ExportTBDtoIDF(ProjectHandle)

    End

  End Sub

  Private Sub AddTooltips()
    AddTooltip(SourceButton, FmtStr("STR_TOOLTIP_LocateSource"))
    AddTooltip(lblSelectSourceFile, FmtStr("STR_TOOLTIP_SourcePath"))
    AddTooltip(lblSpecifyNew, FmtStr("STR_TOOLTIP_NewFileName"))
    AddTooltip(lblDestinationFolder, FmtStr("STR_TOOLTIP_NewFileFolder"))
    AddTooltip(FolderButton, FmtStr("STR_TOOLTIP_LocateDestination"))
    AddTooltip(CheckBoxICs, FmtStr("STR_TOOLTIP_TransferICInfo"))
    AddTooltip(CheckBoxInternalMass, FmtStr("STR_TOOLTIP_InternalThermalMass"))
    AddTooltip(CheckBoxUnusedConstr, FmtStr("STR_TOOLTIP_TransferUnusedConstructions1") & vbCrLf & FmtStr("STR_TOOLTIP_TransferUnusedConstructions2"))
    AddTooltip(cbZeroBEThickness, FmtStr("STR_TOOLTIP_ZeroBEThickness"))

  End Sub

  Private Sub AddTooltip(ctrl As Control, caption As String)
    ' Every call creates a separate ToolTip for one control; ShowAlways shows the tip even when
    ' the form is not active.
    Dim ToolTip1 As New ToolTip()
    ToolTip1.ShowAlways = True
    ToolTip1.SetToolTip(ctrl, caption)
  End Sub
  ''' <summary>
  ''' Cancel ends the whole application with End rather than just closing this form.
  ''' </summary>
  Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
    End
  End Sub
End Class

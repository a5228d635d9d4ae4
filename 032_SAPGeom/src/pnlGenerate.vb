' Collects export settings from the user and starts the export. Each checkbox and radio handler
' copies one control state into a flag on the shared globalOptions object as soon as it changes.
' The button handler asks for an .xlsx destination, stores it in myTargetFilepath before calling
' RunMainSub, and then closes and clears the main form.
Imports System.Windows.Forms

Public Class pnlGenerate

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblZeroBE.Text = "Set Selected Element" + vbCrLf + "Thicknesses to Zero"

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The suggested save name is taken from the path in myFilepath.
        Dim defaultFileName As String = FileNameFromPath(myFilepath)

        SaveFileDialog1.Filter = "Excel Workbooks (*.xlsx)|*.xlsx"
        ' Start the dialog in the process's current working directory.
        SaveFileDialog1.InitialDirectory = CurDir()
        SaveFileDialog1.FileName = defaultFileName

        ' On Cancel nothing is stored and no export runs.
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then

            myTargetFilepath = SaveFileDialog1.FileName
            RunMainSub()
            ' The main form is closed only after RunMainSub returns, and the reference is then set
            ' to Nothing.
            myMainForm.Close()
            myMainForm = Nothing

        End If


    End Sub

    ''' <summary>
    ''' Both radio buttons call this, so it runs twice when the choice switches; it reads only
    ''' RadioButtonSumBr, so both calls give the same result. Disabling the two checkboxes leaves
    ''' their flags in globalOptions as they were.
    ''' </summary>
    Private Sub ToggleRadio()
        globalOptions.SummariseBridges = RadioButtonSumBr.Checked
        chbxExtra.Enabled = Not RadioButtonSumBr.Checked
        chbxWireframe.Enabled = Not RadioButtonSumBr.Checked
    End Sub

    Private Sub RadioButtonDetBr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonDetBr.CheckedChanged
        ToggleRadio()
    End Sub

    Private Sub RadioButtonSumBr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSumBr.CheckedChanged
        ToggleRadio()
    End Sub

    Private Sub chbxExtra_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbxExtra.CheckedChanged
        globalOptions.ExtraBridgingInfo = chbxExtra.Checked
    End Sub

    Private Sub pnlGenerate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ToolTip1 As New ToolTip()
        ' ShowAlways lets the tips appear even when the form is not the active window.
        ToolTip1.ShowAlways = True
        ToolTip1.SetToolTip(RadioButtonDetBr, "Display each thermal bridge separately in the Excel output.")

        Dim ToolTip2 As New ToolTip()
        ToolTip2.ShowAlways = True
        ToolTip2.SetToolTip(RadioButtonSumBr, "Group similar bridges together to reduce the size of the Excel output.")

        Dim ToolTip3 As New ToolTip()
        ToolTip3.ShowAlways = True
        ToolTip3.SetToolTip(chbxExtra, "Display information on the surfaces at each thermal bridge.")

        Dim ToolTip4 As New ToolTip()
        ToolTip4.ShowAlways = True
        ToolTip3.SetToolTip(chbxWireframe, "Output wireframe images of bridges. This can slow down the export.")

        ' The checkbox is hidden on load, but its handler below still writes DesignSAPXML if the
        ' box is checked.
        CheckBoxDesignSAP.Visible = False

    End Sub

    Private Sub chbxWireframe_CheckedChanged(sender As Object, e As EventArgs) Handles chbxWireframe.CheckedChanged
        globalOptions.WireframeImages = chbxWireframe.Checked
    End Sub

    Private Sub CheckBoxNHER_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxNHER.CheckedChanged
        globalOptions.PlanAssessorXML = CheckBoxNHER.Checked
    End Sub

    Private Sub CheckBoxDesignSAP_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxDesignSAP.CheckedChanged
        globalOptions.DesignSAPXML = CheckBoxDesignSAP.Checked
    End Sub

    Private Sub CheckBoxJPADesigner_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxJPADesigner.CheckedChanged
        globalOptions.JPADesignerXML = CheckBoxJPADesigner.Checked
    End Sub

    Private Sub cbBEZERO_CheckedChanged(sender As Object, e As EventArgs) Handles cbBEZERO.CheckedChanged
        ' The zero-thickness checkbox sets the ReExport flag.
        globalOptions.ReExport = cbBEZERO.Checked
    End Sub

    Private Sub CheckBoxCreateZoneGroups_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxCreateZoneGroups.CheckedChanged
        globalOptions.CreateZoneGroups = CheckBoxCreateZoneGroups.Checked
    End Sub
End Class

''' <summary>
''' Lets the user choose which weather data groups go to an Excel workbook and set the ground solar
''' reflectance, then asks for a target file and passes everything to Form1 for the export. The
''' weather year name from the constructor serves only as the suggested file name. Nothing is
''' exported unless the save dialog returns OK.
''' </summary>
Public Class frmOutput
    Dim weatheryearname As String
    Private myTargetFilepath As String

    Public Sub New(wyName As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        weatheryearname = wyName


        Me.Text = FmtStr("LBL_OutputWeatherDataToExcel")
        cbTemperature.Text = FmtStr("LBL_Temperature")
        cbHumidity.Text = FmtStr("LBL_Humidity")
        cbCloud.Text = FmtStr("LBL_Cloud")
        cbWind.Text = FmtStr("LBL_Wind")
        cbSolarHoriz.Text = FmtStr("LBL_SolarHorizontal")
        cbSolarVertical.Text = FmtStr("LBL_SolarVertical")
        Label1.Text = FmtStr("LBL_GroundSolarReflectance")

        btnCancel.Text = FmtStr("LBL_Cancel")
        btnOutput.Text = FmtStr("LBL_Output")
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    Private Sub btnOutput_Click(sender As Object, e As EventArgs) Handles btnOutput.Click
        SaveFileDialog1.Filter = "Excel Workbooks (*.xlsx)|*.xlsx"
        ' The dialog opens in the process's current directory and offers the weather year name as
        ' the file name.
        SaveFileDialog1.InitialDirectory = CurDir()
        SaveFileDialog1.FileName = weatheryearname

        If (SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            myTargetFilepath = SaveFileDialog1.FileName

            ' Arguments go by position, so their order must match the settings constructor; nudGSR
            ' holds a Decimal, converted here to Single.
            Dim outputSettings As clsExcelOutputSettings = New clsExcelOutputSettings(myTargetFilepath,
                                                                                    cbTemperature.Checked,
                                                                                    cbHumidity.Checked,
                                                                                    cbCloud.Checked,
                                                                                    cbWind.Checked,
                                                                                    cbSolarHoriz.Checked,
                                                                                    cbSolarVertical.Checked,
                                                                                    Convert.ToSingle(nudGSR.Value))

            Form1.OutputToExcel(outputSettings)

            ' The form closes only after the export call returns, and cancelling the save dialog
            ' leaves it open.
            Me.Close()
        End If
    End Sub
End Class

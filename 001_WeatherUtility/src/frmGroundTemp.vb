''' <summary>
''' Computes a ground temperature for Form1's tbGroundTemp box from the two means passed to the
''' constructor. OK starts from the mean dry-bulb value and, only when radioDBGR is checked, adds
''' meanGR times the factor in TextBox1, then rounds to three decimals. The radio handlers enable
''' TextBox1 only for that option.
''' </summary>
Public Class frmGroundTemp
    Dim meanDB As Single
    Dim meanGR As Single

    Public Sub New(db As Single, gr As Single)
        InitializeComponent()

        meanDB = db
        meanGR = gr

        Me.Text = FmtStr("LBL_CalculateGroundTemperature")
        Button1.Text = FmtStr("LBL_Cancel")
        Button2.Text = FmtStr("LBL_OK")

        'radio buttons
        radioDB.Text = FmtStr("LBL_MeanDryBulb")
        radioDBGR.Text = FmtStr("LBL_MeanDryBulbPlus")

    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim myTempValue As Single

        myTempValue = meanDB

        If radioDBGR.Checked Then
            ' The factor text is read with a point as decimal separator, else under the current
            ' culture. Example: meanDB 10, meanGR 150, factor 0.02 gives 10 + 3 = 13.
            Dim factor As Single
            If Not Single.TryParse(TextBox1.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, factor) Then factor = TextBox1.Text
            myTempValue += (meanGR * factor)
        End If
        ' Math.Round takes the Single as a Double here, so 12.34567 becomes 12.346 before it is
        ' written out as text.
        myTempValue = Math.Round(myTempValue, 3)

        Form1.tbGroundTemp.Text = myTempValue

        Me.Close()


    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        Try
            ' The conversion only tests the text, and the value is thrown away.
            Dim tempVal As Single = TextBox1.Text
        Catch ex As Exception
            ' Writing 0 raises TextChanged once more, and that pass converts cleanly and stops.
            TextBox1.Text = 0
        End Try

    End Sub

    Private Sub UpdateUI()
        TextBox1.Enabled = radioDBGR.Checked
    End Sub
    Private Sub radioDB_CheckedChanged(sender As Object, e As EventArgs) Handles radioDB.CheckedChanged
        UpdateUI()

    End Sub

    Private Sub radioDBGR_CheckedChanged(sender As Object, e As EventArgs) Handles radioDBGR.CheckedChanged
        UpdateUI()

    End Sub
End Class

Public NotInheritable Class SplashScreen

#Region "DECLARATIONS"
    Private Sub SplashScreen1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        RichTxtBoxDisc.Text = "Warning:" & vbNewLine & "This utility relates uniquely to RALLETEC Micronal® PCM products since it utilises the performance characteristics of this specific product, which have been determined by internal and external testing and research." & vbNewLine & vbNewLine & "The results from the use of this utility are not therefore applicable, or transferable, to any other phase change material or product." & vbNewLine & vbNewLine & "Please see the Help menu for more information."

        With RichTxtBoxDisc
            ' The eight selected characters are exactly "Warning:", so only that heading becomes
            ' bold.
            .Select(0, 8)
            .SelectionFont = New Font(RichTxtBoxDisc.SelectionFont, FontStyle.Bold)
        End With

        With RichTxtBoxLabel1
            ' Character 13 moves up 4 pixels at 8 points, giving a superscript look.
            .Select(13, 1)
            .SelectionCharOffset = 4
            .SelectionFont = New Font(RichTxtBoxLabel1.SelectionFont.FontFamily, 8)
        End With

        rtbEDSLcopyright.Text = "Copyright © 2013. CYDAFEN."
        ' Selecting all text makes every character black, including the raised one.
        RichTxtBoxLabel1.SelectAll()
        RichTxtBoxLabel1.SelectionColor = Color.Black
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        mySScreen = Nothing
        Me.Close()

    End Sub
#End Region

End Class

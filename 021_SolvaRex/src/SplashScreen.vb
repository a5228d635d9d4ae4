Public NotInheritable Class SplashScreen

    Private Sub SplashScreen1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        RichTxtBoxDisc.Text = "Warning:" + vbCrLf + "This utility relates uniquely to Tornera® Thermal Mass Panel since it utilises the performance characteristics of this specific product, which have been determined by internal and external testing and research." + vbCrLf + vbCrLf + "The results from the use of this utility are not therefore applicable, or transferable, to any other phase change material or product." + vbCrLf + vbCrLf + "Please see the Help menu for more information."

        With RichTxtBoxDisc
            ' Len("Warning:") is 8, so only the heading at the start of the text just assigned is
            ' selected.
            .Select(0, (Len("Warning:")))
            ' This Font overload keeps family and size and only adds bold.
            .SelectionFont = New Font(RichTxtBoxDisc.SelectionFont, FontStyle.Bold)
        End With

        With RichTxtBoxLabel1
            ' Index 8 is the ® in the designer text "Tornera® Thermal". Raising it 4 pixels and
            ' shrinking it to 8 pt makes it superscript. Editing that text moves the index.
            .Select(8, (1))
            .SelectionCharOffset = 4
            .SelectionFont = New Font(RichTxtBoxLabel1.SelectionFont.FontFamily, 8)
        End With

        rtbEDSLcopyright.Text = "Copyright © 2011. CYDAFEN."

        ' Recolouring everything changes only colour, so the earlier offset and size on the symbol
        ' remain.
        RichTxtBoxLabel1.SelectAll()
        RichTxtBoxLabel1.SelectionColor = Color.Black

    End Sub

    Private Sub btOK_Click(sender As System.Object, e As System.EventArgs) Handles btOK.Click

        ' Drops modMain's shared reference before the form closes.
        modMain.mySScreen = Nothing
        Me.Close()

    End Sub

End Class

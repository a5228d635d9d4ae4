''' <summary>
''' A form that fills four rich text boxes with fixed rain, fire, wind and ventilation performance
''' text when it loads. Clicking the link box opens a web page. The OK button clears the
''' myAirscoopPage reference and then closes the form.
''' </summary>
Public Class AirscoopInfo
    Private Sub AirscoopPage_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        rtbRainTxt.Text = "100% performance with the patented double-bank louvre system for up to 0.5 m/s wind speed drawn through the louvre - independently tested by BSRIA to BS EN 13030: 2001 Ventilation for buildings. Terminals. Performance Testing of Louvres Subjected to Simulated Rain."
        rtbFireTxt.Text = "Independently tested by BRE to BS 476: Part 3: 2004 Fire tests o building materials and structures. Classification and method of test for external fire exposure to roofs."
        rtbWindTxt.Text = "Independently tested by BRE."
        rtbVentTxt.Text = "Continuous segregated ducting through to the internal space prevents 'short circuiting' of incoming and outgoing airflows."

        ' Selecting all of the label box's text and setting SelectionColor turns its entire
        ' contents black, whatever colours were set before.
        RichTxtBoxLabel1.SelectAll()
        RichTxtBoxLabel1.SelectionColor = Color.Black
    End Sub


    Private Sub AirscoopPage_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles rtbJalritecLink.LinkClicked
        ' Passing a URL to Process.Start hands it to the shell, which opens it with the default
        ' browser.
        Process.Start("http://www.jalritec.example/airscoop.html")
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        myAirscoopPage = Nothing
        Me.Close()

    End Sub
End Class

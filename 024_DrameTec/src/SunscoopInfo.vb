''' <summary>
''' Fills the form's text boxes with fixed warranty, U-value and help text when it loads, opens a
''' web page when the link box is clicked, and clears mySunscoopPage before closing when OK is
''' pressed.
''' </summary>
Public Class SunscoopInfo

    Private Sub SunscoopPage_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' vbCrLf splits each message into two paragraphs inside the rich text box.
        rtbSunscoopTxt.Text = "The reflective tube material is guaranteed for 25 years (conditional upon normal internal environmental conditions being maintained) not to splinter, yellow, darken, peel, blister, crack or develop any other surface deterioration." & vbCrLf & "Suncoop products also offer a 10-year post-formed warranty on the glazing against loss of impact strength, excessive yellowing and loss of light transmission."
        rtbUvalTxt.Text = "The U-value for the single dome Sunscoop (double glazed) is 3.03 W/m²K and the U-value for the twin dome Sunscoop (triple glazed) is 1.98 W/m²K. When completing a Part L assessment of spaces with large floor areas and low glazing, such as a warehouse, the U-value of the Sunscoop will have a larger impact on the area weighted U-value for that particular building component. " & vbCrLf & "Please be aware the Sunscoop U-value is not accounted for in the Tas model."
        rtbfurtherinfoTxt.Text = "For further information regarding the Sunscoop set up page please see the help file."
        ' Selecting all the text first makes the colour change below apply to every character in
        ' RichTxtBoxLabel1, not just the caret position.
        RichTxtBoxLabel1.SelectAll()
        RichTxtBoxLabel1.SelectionColor = System.Drawing.Color.Black
    End Sub

    Private Sub SunscoopPage_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles rtbJalritecLink.LinkClicked
        Process.Start("http://www.vent-products.example/sunscoop")
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        ' mySunscoopPage is set to Nothing before Close, so that reference no longer points at
        ' this form once it shuts.
        mySunscoopPage = Nothing
        Me.Close()
    End Sub
End Class

''' <summary>
''' Fills a product information form with fixed headings and descriptions when it loads, then
''' formats its rich-text labels with black text and a few raised, smaller characters. Clicking the
''' link in the link box opens the product website. The OK button clears the myPCMPage variable and
''' closes the form.
''' </summary>
Public Class PCMInfo

    Private Sub PCMInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "RalteVio™ Tornera® product information..."
        Label1.Text = "HEAT STORAGE CAPACITY:"
        rtbInf1Txt.Text = "The heat storage capacity of RalteVio™ Tornera® panels with a thickness of 5.26mm can be expressed as either 515KJ/m² or 143.06Wh/m² at 18-24°C. A comparison study between concrete vs. Tornera® run by Lyon University, France has demonstrated that 5mm of Tornera® behaves like approximately 20-40mm of concrete, depending on temperature.¹"

        Label2.Text = "SUMMER COMFORT:"
        rtbInf2Txt.Text = "Can help improve comfort by stabilising the effects on room temperature by up to 7°C*."

        Label3.Text = "ENERGY COSTS SAVING:"
        rtbInf3Txt.Text = "Can help reduce heating consumption by up to 15%* and air conditioning costs by up to 35%*." & vbCrLf & "Plus, it doesn’t require maintenance."

        Label4.Text = "FIRE CLASSIFICATION:"
        rtbInf4Txt.Text = "The product has been tested by BRE UK to a) BS 476: Part 7:1997 and as such, has been accredited a Class 1 fire rating. b) EN 13501-1:2002, and has been classified  a Class E, in relation to its reaction to fire. The product has also been tested by MFPA Germany (within 2 different wall structures) and been classified as E60 and E90 according to EN 13501-2:2003."

        Label5.Text = "PRODUCT INSTALLATION:"
        rtbInf5Txt.Text = "The product installation process and time required to install is similar to the installation of dry lining plasterboards. The panels can be installed on partition and interior walls, ceilings or exterior walls (from inside) and are fitted behind ordinary dry lining plasterboards."

        ' The ¹ and * markers here are the footnotes for the marked claims in the capacity,
        ' comfort and energy texts above.
        rtbLabelStar.Text = "¹ Study available upon request, please contact info@manufacturer.example." & vbCrLf & "* depends on multiple factors such as for example geographic location, building orientation, window surface, occupancy, etc."

        ' Each box is selected in full so the whole text is set to black. The later partial
        ' selections change only font and offset, so the black colour stays.
        RichTxtBoxLabel1.SelectAll()
        RichTxtBoxLabel1.SelectionColor = Color.Black
        RichTxtBoxLabel2.SelectAll()
        RichTxtBoxLabel2.SelectionColor = Color.Black
        rtbLabelStar.SelectAll()
        rtbLabelStar.SelectionColor = Color.Black
        With RichTxtBoxLabel1
            ' Picks the two characters at indexes 6 and 7, raises them 6 pixels and shrinks them
            ' to 5 point in the same font family, which makes them look like a superscript.
            .Select(6, 2) '- use it to select part of a string 
            .SelectionCharOffset = 6 '- sests the offset 
            .SelectionFont = New Drawing.Font(RichTxtBoxLabel1.SelectionFont.FontFamily, 5) 'string font 
        End With
        With RichTxtBoxLabel1
            ' Raises only the single character at index 17, by 4 pixels, in 8 point text.
            .Select(17, 1) '- use it to select part of a string 
            .SelectionCharOffset = 4 '- sests the offset 
            .SelectionFont = New Drawing.Font(RichTxtBoxLabel1.SelectionFont.FontFamily, 8) 'string font 
        End With
    End Sub


    Private Sub AirscoopPage_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles rtbJalritecLink.LinkClicked
        ' The address goes through Process.Start, so the system's handler for web addresses opens
        ' it.
        Process.Start("http://www.product-site.example")
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        ' The shared reference is cleared before closing, so it no longer points at this form.
        myPCMPage = Nothing
        Me.Close()
    End Sub
End Class

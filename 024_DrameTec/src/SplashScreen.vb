Public Class SplashScreen

    Private Sub SplashScreen1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Line breaks come from vbCrLf inside one concatenated string, so the box needs no other
        ' text source; the bolding below depends on this string starting with "Warning:".
        RichTxtBoxDisc.Text = "Warning:" & vbCrLf & "The CYDAFEN Jalritec Airscoop Builder for Tas relates uniquely to Jalritec Airscoop products since it utilises the flow resistance and performance characteristics of those specific products, which have been determined from independent testing and research*." & vbCrLf & vbCrLf & "The results from the use of this utility are not therefore applicable, or transferable, to other wind-driven ventilation terminals." & vbCrLf & vbCrLf & "The CYDAFEN Jalritec Sunscoop Builder for Tas relates uniquely to Jalritec Sunscoop products since it utilises the light transmittance and performance characteristics of those specific products, which have been determined from extensive testing and research**." & vbCrLf & vbCrLf & "The results from its use are not therefore applicable, or transferable, to other light-pipe or ducted daylight systems. For full details of layouts of Sunscoops required to achieve a desired average internal illuminance in a room of prescribable surface reflectances and for a given external illuminance, please contact: " & vbCrLf & vbCrLf & "Jalritec Limited" & vbCrLf & "Unit 1 Example Park" & vbCrLf & "Sample Road" & vbCrLf & "Sampletown" & vbCrLf & "County AB1 2CD" & vbCrLf & vbCrLf & "Tel: 01632 960 000" & vbCrLf & "Fax: 01632 960 001" & vbCrLf & "Email: projects@vendor.example" & vbCrLf & vbCrLf & "The reflective tube material is guaranteed for 25 years (conditional upon normal internal environmental conditions being maintained) not to splinter, yellow, darken, peel, blister, crack or develop any other surface deterioration." & vbCrLf & vbCrLf & "Suncoop products also offer a 10-year post-formed warranty on the glazing against loss of impact strength, excessive yellowing and loss of light transmission." & vbCrLf & vbCrLf & "Please see the Help menu for more information." & vbCrLf & vbCrLf & "* J.K. Doe, P.Q. Roe, L.M. Moe, R.S. Poe. The performance of a wind-driven ventilation terminal. Proceedings of Institution of Civil Engineers, Structures and Buildings, Vol. 163, Issue SB2, 2010, pp 129-136." & vbCrLf & vbCrLf & "** P.Q. Roe, T.U. Voe, R.S. Poe. Optimisation and design of ducted daylightsystems. Lighting Research & Technology, CIBSE International Journal, Vol. 42, No. 2, 2010, pp 161-181"
        With RichTxtBoxDisc
            ' The range 0 to 8 covers exactly the 8 characters of "Warning:", so changing that
            ' opening word means changing this length too.
            .Select(0, 8)
            ' The bold font is built from the current selection font, which keeps its family and
            ' size and only changes the style.
            .SelectionFont = New Font(RichTxtBoxDisc.SelectionFont, FontStyle.Bold)
        End With

        rtbEDSLcopyright.Text = "Copyright © 2011. CYDAFEN."

        ' Selecting all first makes the colour apply to every character already in the box, not
        ' just to the text typed after it.
        RichTxtBoxLabel1.SelectAll()
        RichTxtBoxLabel1.SelectionColor = Color.Black

    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click

        ' The reference is cleared before Close so that it no longer points at a form that has
        ' been closed.
        mySScreen = Nothing
        Me.Close()

    End Sub

End Class

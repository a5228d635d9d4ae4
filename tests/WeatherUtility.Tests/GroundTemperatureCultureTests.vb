''' <summary>The ground temperature dialog for a user whose numbers are written with a decimal comma.</summary>
Public Class GroundTemperatureCultureTests

    ''' <summary>The dialog's shown factor 0.02 is read as 0.02 under de-DE, not as 2.</summary>
    <Fact>
    Sub DefaultFactor_UnderADecimalCommaCulture()
        Dim saved = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim frm = MainForm()
            FillSampleYear(frm)
            Dim msgs = Answering(Sub() Click(frm, "btnCalcGroundTemp_Click"),
                                 Sub(dlg)
                                     CType(dlg, WeatherUtility.frmGroundTemp).radioDBGR.Checked = True
                                     Click(dlg, "Button2_Click")
                                 End Sub)
            Assert.Empty(msgs)
            ' Mean dry bulb 10.75 C, mean global radiation 87.5 W/m2.
            Assert.Equal(10.75 + 87.5 * 0.02, CDbl(frm.tbGroundTemp.Text), 3)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub
End Class

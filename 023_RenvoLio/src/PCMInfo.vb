''' <summary>
''' Information form that fills its caption, four headings and four rich text boxes with fixed
''' descriptive text when it loads. A click on any link in the link box opens one fixed web address.
''' The OK button sets the myPCMPage reference to Nothing and then closes the form.
''' </summary>
Public Class PCMInfo


    ''' <summary>
    ''' Runs on the form's Load event, so all text is in place before the form is first shown; each
    ''' LabelN heading is set together with its matching rtbInfNTxt body.
    ''' </summary>
    Private Sub PCMInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = "RALLETEC™ Micronal® product information..."
        Label1.Text = "About Micronal® PCM"
        rtbInf1Txt.Text = "The Micronal® PCM range of microencapsulated phase change materials can be used to create high value, differentiated construction products with phase change functionality.  Such products have significantly increased thermal mass due to their capacity to store the latent heat imparted by Micronal® PCM.  Unlike conventional, heavyweight thermal mass, building materials with Micronal® PCM are lightweight and can be installed simply and conveniently."

        Label2.Text = "Micronal® PCM Products"
        rtbInf2Txt.Text = "Two phase change (melting) temperatures are available, 23oC and 25oC, suitable for room temperature stabilisation depending on the conditions and requirements.  Micronal® PCM products are supplied in two forms, powder and water-based dispersion."

        Label3.Text = "Applications"
        rtbInf3Txt.Text = "Construction products based on Micronal® PCM can be used as part of a functional building concept to get the best results in applications such as stabilising ambient temperatures, optimising the use of renewable sources of heating and cooling and enhancing the performance of energy efficient climate control systems."

        Label4.Text = "Product Quality"
        rtbInf4Txt.Text = "Micronal® PCM has demonstrated its performance in accordance with the criteria of the RAL quality control association, Gütegemeinschaft PCM e.V..  In comprehensive tests, Micronal® PCMs showed a predicted lifetime >30 years."

    End Sub

    ''' <summary>
    ''' Despite its name, this handler serves rtbJalritecLink; e.LinkText is never read, so every
    ''' link clicked there opens the same address.
    ''' </summary>
    Private Sub AirscoopPage_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles rtbJalritecLink.LinkClicked

        Call Process.Start("http://www.pcm-products.example/portal/info")

    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        ' The myPCMPage reference is cleared before Close, so it is already Nothing once this form
        ' has closed.
        myPCMPage = Nothing
        Me.Close()
    End Sub


End Class

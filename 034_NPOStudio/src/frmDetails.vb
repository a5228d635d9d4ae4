' Lets the user edit a project's name and client, plus company, engineer and logo-path details
' kept as saved application settings. The constructor localizes the labels and keeps the given
' project, and Load fills the boxes from both sources. OK writes everything back and closes.
Imports System.Resources
Imports System.Globalization
Imports System.Threading
Imports NPOData

Public Class frmDetails
    Private projField As Project
    Dim rm As ResourceManager = My.Resources.ResourceManager
    Public Sub New(proj As Project)

        ' Set before InitializeComponent and the GetString calls, since both look up text in the
        ' thread's current UI culture.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Label1.Text = rm.GetString("LBL_Building")
        Label5.Text = rm.GetString("LBL_CompanyLogo")
        Label4.Text = rm.GetString("LBL_Client")
        Label2.Text = rm.GetString("LBL_Engineer")
        Label3.Text = rm.GetString("LBL_Company")
        Button2.Text = rm.GetString("LBL_Cancel")
        Button1.Text = rm.GetString("LBL_OK")
        dlgOpen.Title = rm.GetString("LBL_SelectCompanyLogoImage")
        Me.Text = rm.GetString("LBL_ProjectDetails")
        ' OK writes into this same Project instance, so the caller sees the edits without any
        ' return value.
        projField = proj

    End Sub

    Private Sub frmDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtBuilding.Text = projField.Name
        txtClient.Text = projField.Client

        ' Each setting defaults to empty text when nothing has been saved yet.
        txtCompany.Text = GetSetting("NPOStudio", "Details", "Company", "")
        txtEngineer.Text = GetSetting("NPOStudio", "Details", "Engineer", "")
        txtCompanyLogo.Text = GetSetting("NPOStudio", "Details", "CompanyLogo", "")
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        projField.Name = txtBuilding.Text
        projField.Client = txtClient.Text
        ' These values are stored as settings rather than project data, so they carry over to
        ' other projects.
        SaveSetting("NPOStudio", "Details", "Company", txtCompany.Text)
        SaveSetting("NPOStudio", "Details", "Engineer", txtEngineer.Text)
        SaveSetting("NPOStudio", "Details", "CompanyLogo", txtCompanyLogo.Text)
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Closes without writing, so the project and settings stay unchanged.
        Me.Close()
    End Sub

    Private Sub btnLogo_Click(sender As Object, e As EventArgs) Handles btnLogo.Click
        If dlgOpen.ShowDialog() <> DialogResult.Cancel Then
            txtCompanyLogo.Text = dlgOpen.FileName
        End If

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The cleared path is saved only if OK is pressed.
        txtCompanyLogo.Text = ""
    End Sub
End Class

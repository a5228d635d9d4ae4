' Holds the wizard form's per-instance state: one tree model per data group and two editor panels
' that are handed the form itself. It also disposes the designer's components before the base form
' cleans up.
Imports System.Windows.Forms
Imports Microsoft
Imports UKBR_TBD_Editor.TBD

Imports EDSL.Controls.Tree
Imports Karvonite
Imports System
Imports UKBRData.CodeLibrary
Imports TAS3D
Imports TAS3D.Geometry
Imports System.ComponentModel
Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim lightingModelField As New TreeModel
    Dim beModelField As New TreeModel
    Dim dcModelField As New TreeModel
    Dim sourceTBDModelField As New TreeModel
    Dim bruklHeatingModelField As New TreeModel
    Dim rbModelField As New TreeModel

    Dim infModelField As New TreeModel
    Dim hvacModelField As New TreeModel


    ''' <summary>
    ''' Field initialisers run before the constructor body, so both panels receive the form before
    ''' InitializeComponent has built its controls.
    ''' </summary>
    Dim pnlLighting As New pnlLightEdit(Me)
    Dim pnlInfiltration As New pnlInfEdit(Me)

    Dim sortColumn As Integer = -1

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placing this in Finally makes the base form dispose even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

' Shows the feedback messages from a lighting import from Excel as a tree. The constructor takes
' the list and builds a TreeModel with one node per message, in list order, and Continue closes
' the form. Each node wraps one feedback entry and exposes its severity, message and zone as
' read-only strings.
Option Strict On

Imports EDSL.Controls
Imports UKBRData2021

Public Class frmLightingImportFeedback

    Private _messages As List(Of ImportLightingFromExcelFeedback)

    Public Sub New(messages As List(Of ImportLightingFromExcelFeedback))
        InitializeComponent()

        _messages = messages
        Call LoadMessages()
    End Sub

    Private Sub LoadMessages()
        Dim mdl As New Tree.TreeModel
        ' The model is attached while still empty; nodes added to it afterwards appear in the
        ' view.
        Me.tv.Model = mdl

        For Each item As ImportLightingFromExcelFeedback In _messages
            mdl.Nodes.Add(New LightingImportFeedbackMessageNode(item))
        Next
    End Sub

    Private Sub btnContinue_Click(sender As Object, e As EventArgs) Handles btnContinue.Click
        Call Me.Close()
    End Sub
End Class

Public Class LightingImportFeedbackMessageNode
    Inherits Tree.Node

    Private data As ImportLightingFromExcelFeedback

    Public ReadOnly Property Severity As String
        Get
            ' The severity is turned into text so it can be shown in the tree.
            Return Me.data.Severity.ToString
        End Get
    End Property

    Public ReadOnly Property Message As String
        Get
            Return Me.data.Message
        End Get
    End Property

    Public ReadOnly Property Zone As String
        Get
            Return Me.data.Zone
        End Get
    End Property

    Public Sub New(d As ImportLightingFromExcelFeedback)
        Me.data = d
    End Sub

End Class

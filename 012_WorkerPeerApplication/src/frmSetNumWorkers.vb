''' <summary>
''' Dialog that offers worker counts from 1 up to the processor count and preselects the stored
''' setting. Set records the chosen count in numWorkersField for NumWorkers to return, while Cancel
''' disposes the form and leaves the stored count.
''' </summary>
Public Class frmSetNumWorkers
    Dim appSettings As Settings = Settings.getSettings()
    Dim numWorkersField As Integer = appSettings.NumberWorkers

    Public Sub New()
        InitializeComponent()
        localise()

        For i = 1 To Environment.ProcessorCount
            cbxNumWorkers.Items.Add(i)
        Next

        ' The list starts at 1, so the index is the count minus one; for example, a setting of 4
        ' selects index 3.
        cbxNumWorkers.SelectedIndex = appSettings.NumberWorkers - 1

    End Sub
    Private Sub localise()
        btnSet.Text = My.Resources.btn_Set
        btnCancel.Text = My.Resources.btn_Cancel
        Me.Text = My.Resources.title_SetNumWorkers
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Dispose()
    End Sub

    Private Sub btnSet_Click(sender As Object, e As EventArgs) Handles btnSet.Click
        numWorkersField = cbxNumWorkers.SelectedIndex + 1
    End Sub

    ReadOnly Property NumWorkers As Integer
        Get
            Return numWorkersField
        End Get
    End Property
End Class

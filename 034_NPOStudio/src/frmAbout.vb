''' <summary>
''' The About box: the program's title, version and copyright from its assembly information.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Text = My.Application.Info.Title
        Dim lblInfo As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
            .Text = My.Application.Info.Title & " " & My.Application.Info.Version.ToString() & ControlChars.NewLine & My.Application.Info.Copyright}
        Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Controls.Add(lblInfo)
        Controls.Add(btnOK)
        AcceptButton = btnOK
        StartPosition = FormStartPosition.CenterParent
    End Sub
End Class

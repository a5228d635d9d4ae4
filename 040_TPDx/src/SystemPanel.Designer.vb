Partial Public Class SystemPanel
    Inherits PictureBox

    Private Sub InitializeComponent()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        '
        'SystemPanel
        '
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

End Class

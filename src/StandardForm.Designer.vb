Partial Public Class StandardForm

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'StandardForm
        '
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Name = "StandardForm"
        Me.ResumeLayout(False)

    End Sub
End Class

Partial Public Class [Global]

    Private Sub InitializeComponent()
    End Sub

End Class

Public Class Form43
    Private Sub Form43_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Before the first problem there is nothing to solve.
        If Form41.s Is Nothing Then Exit Sub
        Label1.Text = Form41.s & vbLf & kou(Form41.faa1, Form41.ba1, 100)
    End Sub
End Class

Public Class Form33
    Private Sub Form33_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Before the first problem there is nothing to solve.
        If Form31.s Is Nothing Then Exit Sub
        Label1.Text = Form31.s & vbLf & kou(Form31.fugofa * Form31.f1, Form31.fugoba * Form31.b1, 1)
    End Sub
End Class

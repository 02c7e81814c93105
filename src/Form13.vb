Public Class Form13
    Private Sub Form13_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = bunsu(Form11.fugofa, Form11.f1, Form11.f2, Form11.fugoba, Form11.b1, Form11.b2,
                            Form11.kotafu, Form11.kota1, Form11.kota2)
    End Sub
End Class

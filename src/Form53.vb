Public Class Form53
    Private Sub Form53_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = bunsu(Form51.fugofa, Form51.f1, Form51.f2, Form51.fugoba, Form51.b1, Form51.b2,
                            Form51.kotafu, Form51.kota1, Form51.kota2, True)
    End Sub
End Class

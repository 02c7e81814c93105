' Runs a drill of decimal addition and subtraction problems. Each press of Button1 builds a random
' signed problem in hundredths, draws it in PictureBox1 and keeps the exact answer in kota1;
' kurikaito compares the typed text with that answer, updates the correct, wrong and rate labels
' and marks the image. monde and reportmondai paste a reduced copy of the problem image into
' canvasall, a record sheet shown on Form42 in columns of 20. The flags han, kaitohan and kaisetu
' carry state between the buttons and the Enter key: whether the problem can be checked, whether
' it was checked, and whether the explanation form was opened.
Imports System.Drawing.Drawing2D

Public Class Form41
    Public fa1 As Integer
    Public faa1 As Integer
    Public ba1 As Integer
    ''' <summary>
    ''' Record slot of the current problem, starting at 1; reportmondai advances it after each
    ''' checked answer, and once it passes 101 Button1 opens Form48 instead of a new problem.
    ''' </summary>
    Public monsu As Integer
    Public monsux As Integer
    Public monsuy As Integer
    Public kotafugo As String
    Public s As String
    Public fugof As String
    Public fugob As String
    Public f1 As String
    Public b1 As String
    Public fugofa As Integer
    Public fugoba As Integer
    Public kota1 As Integer
    Public kotafu As Integer
    Public kotafugoa As Integer
    ''' <summary>
    ''' Record sheet kept across problems; its size is taken from Form42's picture box once, when
    ''' this form is created.
    ''' </summary>
    Public canvasall As New Bitmap(Form42.PictureBox1.Width, Form42.PictureBox1.Height)
    Public kirokuhyouji As Boolean
    ''' <summary>
    ''' True while the shown problem can still be checked with Enter; it is cleared when the answer
    ''' is checked or the explanation is opened.
    ''' </summary>
    Public han As Boolean
    Public kaitohan As Boolean
    Public kaisetu As Boolean

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Opening the explanation ends answering: han goes False so Enter only moves focus, and
        ' Button1 comes back to move on.
        kaisetu = True
        han = False
        Button2.Hide()
        Button1.Show()
        Form43.Show()
        Form43.Focus()
    End Sub

    Private Sub Form41_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        kirokuhyouji = True
        Button3.Text = "記録非表示"
        monsu = 1
        kotafugoa = 1
        Button1.Text = "問題表示"
        Button2.Hide()
        han = False
        kaisetu = False
        kaitohan = False
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If kirokuhyouji = False Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"
        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form42.Hide()
        End If

        If kirokuhyouji = True Then
            Form42.Show()
            ' canvasall is attached again on showing, because monde keeps drawing into it while
            ' Form42 is hidden.
            Form42.PictureBox1.Image = canvasall
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        kurikaito()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If monsu > 101 Then
            Form48.Show()
            Form48.BringToFront()
        Else

            ' Moving on after opening the explanation without checking skips a record slot, so the
            ' unchecked problem's thumbnail stays; e.g. monsu 5 becomes 6.
            If kaitohan = False And kaisetu = True Then
                monsu += 1
            End If
            kaitohan = False
            kaisetu = False
            han = True
            Button2.Show()
            Form43.Hide()
            ' Label6 counts problems shown, and kurikaito uses it as the divisor of the rate.
            Label6.Text = (Integer.Parse(Label6.Text) + 1).ToString
            TextBox5.Text = ""
            TextBox5.BringToFront()
            Button1.Text = "次の問題"
            Button1.Hide()
            Form43.Close()
            kotafugo = ""
            kotafugoa = 1

            PictureBox1.BringToFront()

            '新規描画フレームの参照を取得
            Dim Newpicture As New Bitmap(450, 100)
            Dim Newpicturegraphics As Graphics
            Newpicturegraphics = Graphics.FromImage(Newpicture)
            ' Only a white band from y 7 to 35 is filled; the reduction to 300 by 200 below turns
            ' it into a band at about y 14 to 70 behind the text.
            Newpicturegraphics.FillRectangle(Brushes.White, 0, 7, 450, 28)
            Dim Newpicturefont As New Font("Arial", 40)
            Newpicturegraphics.Dispose()

            PictureBox1.Image = Newpicture

            '描画先ピクチャーからイメージを取得して描画
            Dim btm As New Bitmap(PictureBox1.Image)
            Dim btm2 As Bitmap
            btm2 = New Bitmap(PictureBox1.Width, PictureBox1.Height)

            'フレームにDrawする
            Dim g As Graphics = Graphics.FromImage(btm2)

            '高品質な描画
            g.InterpolationMode = InterpolationMode.HighQualityBicubic

            '縮小1
            g.DrawImage(btm, 0, 0, 300, 200)

            Dim hugou As Integer
            Dim fugo As Integer
            ' This local hides the field of the same name, so every fa1 below in this method is
            ' the local operand.
            Dim fa1 As Integer
            Dim r As New Random

            '-をつけるかどうか
            hugou = r.Next(0, 2)
            If hugou = 1 Then
                fugof = ""
                fugofa = 1
            Else
                fugof = "-"
                fugofa = -1
            End If

            '+か-か
            fugo = r.Next(0, 2)
            If fugo = 1 Then
                fugob = "+"
                fugoba = 1
            Else
                fugob = "-"
                fugoba = -1
            End If

            ' Operands are in hundredths: cases 1 and 2 pair a multiple of 10 up to 1000 with 1 to
            ' 100, and cases 3 and 4 pair a multiple of 100 up to 1000 with a multiple of 10 up to
            ' 100.
            Select Case r.Next(1, 5)
                Case 1
                    fa1 = r.Next(1, 101) * 10
                    ba1 = r.Next(1, 101)
                Case 2
                    ba1 = r.Next(1, 101) * 10
                    fa1 = r.Next(1, 101)
                Case 3
                    fa1 = r.Next(1, 11) * 100
                    ba1 = r.Next(1, 11) * 10
                Case 4
                    ba1 = r.Next(1, 11) * 100
                    fa1 = r.Next(1, 11) * 10
            End Select

            f1 = (fa1 / 100).ToString
            b1 = (ba1 / 100).ToString

            ' When both operands are whole numbers, 0.1 is added to the first so the problem keeps
            ' a decimal; e.g. 300 and 200 become 310 and 200, shown as 3.1 and 2.
            If fa1 Mod 100 = 0 And ba1 Mod 100 = 0 Then
                fa1 = fa1 + 10
                f1 = (fa1 / 100).ToString
            End If

            s = fugof + f1 + fugob + b1 + "="

            ' The start moves 12 pixels left per character; e.g. "-3.1-2=" has 7 characters and
            ' starts at x 66.
            g.DrawString(s, Newpicturefont, Brushes.Black, 150 - (s.Length * 12), 15)

            PictureBox1.Image = btm2
            g.Dispose()
            Newpicturefont.Dispose()
            btm.Dispose()
            Newpicture.Dispose()

            ' The signs are applied only after drawing, so kota1 is the signed answer in
            ' hundredths; e.g. "-3.1-2=" gives -310 + -200 = -510.
            faa1 = fa1 * fugofa
            fa1 = faa1
            ba1 = ba1 * fugoba

            kota1 = fa1 + ba1

            TextBox5.BringToFront()
            TextBox5.Focus()


            ' monde records the problem before it is answered; if it is checked, reportmondai
            ' later overwrites the same slot with the marked image.
            kaitomae()
            monde()
            If kaitohan = False And kaisetu = True Then
                monsu += 1
            End If
            kaitohan = False
            kaisetu = False
        End If
    End Sub
    ''' <summary>
    ''' Prompt panel asking for an answer and a click; like the three panels below, it draws at
    ''' fixed coordinates sized for 170 by 124.
    ''' </summary>
    Public Sub kaitomae()
        Dim btm As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics
        g = Graphics.FromImage(btm)
        Dim fone As New Font("Arial", 20)
        g.FillRectangle(Brushes.PaleTurquoise, 0, 0, 170, 124)
        g.DrawString("答えを入れ", fone, Brushes.SlateGray, 13, 25)
        g.DrawString("解答クリック", fone, Brushes.DimGray, 10, 65)
        g.Dispose()
        fone.Dispose()
        PictureBox3.Image = btm
    End Sub
    Public Sub kaitogosei()
        Dim btm As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics
        g = Graphics.FromImage(btm)
        Dim fone As New Font("Arial", 40, FontStyle.Bold)
        g.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)
        g.DrawString("正解", fone, Brushes.Violet, 16, 36)
        g.Dispose()
        fone.Dispose()
        PictureBox3.Image = btm
    End Sub
    Public Sub kaitogomati()
        Dim btm As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics
        g = Graphics.FromImage(btm)
        Dim fone As New Font("Arial", 30)
        g.FillEllipse(Brushes.Yellow, 0, 0, 170, 124)
        g.FillRectangle(Brushes.Yellow, 10, 10, 150, 104)
        g.DrawString("間違い", fone, Brushes.Gray, 16, 39)
        g.Dispose()
        fone.Dispose()
        PictureBox3.Image = btm
    End Sub
    Public Sub tokikata()
        Dim btm As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics
        g = Graphics.FromImage(btm)
        Dim fone As New Font("Arial", 20)
        g.FillRectangle(Brushes.Moccasin, 0, 0, 170, 124)
        g.DrawString("次の問題を", fone, Brushes.SlateGray, 13, 25)
        g.DrawString("　クリック", fone, Brushes.DimGray, 20, 65)
        g.Dispose()
        fone.Dispose()
        PictureBox3.Image = btm
    End Sub


    ''' <summary>
    ''' Slots fill columns of 20 from the top; e.g. monsu 21 gives row 1 of column 2 at 150, 0, and
    ''' monsu 20 gives row 20 at y 475. Thumbnails are 30 high on a 25-pixel pitch, so rows overlap
    ''' by 5 pixels.
    ''' </summary>
    Sub monde()

        If kirokuhyouji = True Then
            Form42.Show()
        End If

        monsuy = monsu Mod 20
        If monsuy = 0 Then
            monsuy = 20
        End If

        monsux = CInt(Math.Ceiling(monsu / 20))

        Dim btm As New Bitmap(PictureBox1.Image)
        Dim g As Graphics
        g = Graphics.FromImage(canvasall)
        ' The sheet currently on Form42 is copied onto canvasall first, so earlier thumbnails are
        ' kept under the new one.
        If Form42.PictureBox1.Image IsNot Nothing Then
            Dim btm2 As New Bitmap(Form42.PictureBox1.Image)
            g.DrawImage(btm2, 0, 0, Form42.PictureBox1.Width, Form42.PictureBox1.Height)
            btm2.Dispose()
        End If

        g.InterpolationMode = InterpolationMode.HighQualityBicubic
        g.DrawImage(btm, (monsux - 1) * 150, (monsuy - 1) * 25, 110, 30)
        Form42.PictureBox1.Image = canvasall
        g.Dispose()
        btm.Dispose()
    End Sub
    ''' <summary>
    ''' Same drawing as monde into the same slot, then monsu advances so the next problem takes the
    ''' next slot.
    ''' </summary>
    Sub reportmondai()

        If kirokuhyouji = True Then
            Form42.Show()
        End If

        monsuy = monsu Mod 20
        If monsuy = 0 Then
            monsuy = 20
        End If

        monsux = CInt(Math.Ceiling(monsu / 20))

        Dim btm As New Bitmap(PictureBox1.Image)
        Dim g As Graphics
        g = Graphics.FromImage(canvasall)
        If Form42.PictureBox1.Image IsNot Nothing Then
            Dim btm2 As New Bitmap(Form42.PictureBox1.Image)
            g.DrawImage(btm2, 0, 0, Form42.PictureBox1.Width, Form42.PictureBox1.Height)
            btm2.Dispose()
        End If

        g.InterpolationMode = InterpolationMode.HighQualityBicubic
        g.DrawImage(btm, (monsux - 1) * 150, (monsuy - 1) * 25, 110, 30)
        Form42.PictureBox1.Image = canvasall
        g.Dispose()
        btm.Dispose()
        monsu += 1
    End Sub

    ''' <summary>
    ''' Checks the typed answer against kota1 and marks a copy of the problem image, which then
    ''' replaces the one in PictureBox1.
    ''' </summary>
    Public Sub kurikaito()
        Button2.Hide()
        Button1.Show()
        Dim btm As New Bitmap(PictureBox1.Image)
        Dim g As Graphics
        g = Graphics.FromImage(btm)
        Dim fone As New Font("Arial", 40)

        ' An empty answer undoes the button swap above, counts nothing and sets han again.
        If TextBox5.Text = "" Then
            Button1.Hide()
            Button2.Show()
            han = True
        Else
            Dim kotai As String
            ' Written with "." in any culture, and the typed text must match it exactly, so 2.8
            ' typed as 2.80 or +2.8 counts as wrong.
            kotai = (kota1 / 100).ToString(Globalization.CultureInfo.InvariantCulture)

            If kotai = TextBox5.Text Then
                ' The highlight sits to the right of the problem text, where the typed answer is
                ' drawn below.
                g.FillRectangle(Brushes.LightCyan, 310, 10, 365, 60)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString
            Else
                g.FillRectangle(Brushes.Yellow, 310, 10, 365, 60)
                kaitogomati()
                Label2.Text = (Integer.Parse(Label2.Text) + 1).ToString
                ' With CheckBox1 ticked, a wrong answer opens the explanation form at once.
                If CheckBox1.Checked = True Then
                    Form43.Show()
                    Form43.Focus()
                End If
            End If
            ' The rate is a percentage of problems shown, not answered; e.g. 3 correct of 4 shown
            ' gives 75, while 2 of 3 gives a fraction because the division is not integer
            ' division.
            Label10.Text = ((Integer.Parse(Label8.Text) * 100) / Integer.Parse(Label6.Text)).ToString
            g.DrawString(TextBox5.Text, fone, Brushes.Black, 310, 15)
            PictureBox1.Image = btm
            PictureBox1.BringToFront()
            ' kaitohan stops the next Button1 press from skipping a slot, since reportmondai has
            ' already advanced monsu.
            kaitohan = True
            han = False
            reportmondai()
        End If
        g.Dispose()
        fone.Dispose()
    End Sub

    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' han is True only until the current problem is checked or its explanation opened, so
            ' later presses move focus instead of checking again.
            If han = False Then
                Button1.Focus()
            Else
                han = False
                kurikaito()
            End If
        End If
    End Sub
    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress

        ' Only digits, backspace, plus, minus and the decimal point reach the box; every other
        ' typed character is dropped.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
           e.KeyChar <> ChrW(Keys.Back) AndAlso
           e.KeyChar <> "+"c AndAlso
           e.KeyChar <> "-"c AndAlso
           e.KeyChar <> "."c Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Closing this form also closes the record, explanation and Form25 windows.
    ''' </summary>
    Private Sub Form41_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Form42.Close()
        Form43.Close()
        Form25.Close()

    End Sub

    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown
        ' Enter on Button1 checks only while han is still True.
        If e.KeyCode = Keys.Enter And han Then
            kurikaito()
        End If
    End Sub
End Class

' Runs a drill in adding and subtracting two signed fractions. Button1_Click draws a random
' problem into PictureBox1 and works out its reduced answer. The player enters that answer either
' as a signed fraction or as a decimal, and kurikaito marks it, paints the entry and the verdict
' onto the problem image and updates the counters. Each problem image is also tiled into the
' shared canvasall bitmap shown on Form12, first unanswered by monde and then answered by
' reportmondai, at a slot chosen by monsu. uekai picks the entry mode, fukai and kotafugoa the
' entered sign, and han, kaitohan and kaisetu decide when marking is allowed and when monsu moves
' on.
Imports System.Drawing.Drawing2D

Public Class Form11
    Public fa1 As Integer
    Public fa2 As Integer
    ''' <summary>
    ''' Numerator and denominator of the second operand, set by Button1_Click; ba1 is multiplied by
    ''' fugoba once the problem has been drawn, so afterwards it carries the operator's sign.
    ''' </summary>
    Public ba1 As Integer
    Public ba2 As Integer
    ''' <summary>
    ''' One-based slot of the current problem in the record grid; reportmondai advances it after
    ''' marking, and Button1_Click shows Form47 instead of a new problem once it passes 76.
    ''' </summary>
    Public monsu As Integer
    ''' <summary>
    ''' Column and row of slot monsu, with 15 rows per column; both are recomputed before each tile
    ''' is drawn.
    ''' </summary>
    Public monsux As Integer
    Public monsuy As Integer
    ''' <summary>
    ''' Entry mode: 1 while no problem is ready, 2 for a fraction typed as TextBox7 over TextBox6, 3
    ''' for a decimal in TextBox5; kurikaito marks nothing in mode 1.
    ''' </summary>
    Public uekai As Integer
    ''' <summary>
    ''' Sign text shown in Label1 for the entered fraction: empty, "-" or "+".
    ''' </summary>
    Public kotafugo As String
    ''' <summary>
    ''' Sign of the first fraction and the operator between the fractions, as drawn; fugofa and
    ''' fugoba hold the same signs as +1 or -1.
    ''' </summary>
    Public fugof As String
    Public fugob As String
    Public f1 As String
    Public f2 As String
    Public b1 As String
    Public b2 As String
    Public fugofa As Integer
    Public fugoba As Integer
    ''' <summary>
    ''' Reduced answer: kota1 is stored as an absolute value, with its sign held in kotafu.
    ''' </summary>
    Public kota1 As Integer
    Public kota2 As Integer
    Public kotafu As Integer
    ''' <summary>
    ''' Sign of the entered fraction as +1 or -1; both no sign and "+" give +1.
    ''' </summary>
    Public kotafugoa As Integer
    ''' <summary>
    ''' Entered sign state: 1 none, 2 minus, 3 plus; kotafugoatai cycles it and kurikaito uses it to
    ''' place the drawn answer.
    ''' </summary>
    Public fukai As Integer

    ''' <summary>
    ''' Record sheet that collects every problem tile; it is sized to Form12's picture box when the
    ''' form is built and reassigned to that box after each tile.
    ''' </summary>
    Public canvasall As Bitmap = New Bitmap(Form12.PictureBox1.Width, Form12.PictureBox1.Height)
    ''' <summary>
    ''' When True, Form12 is shown each time a tile is added.
    ''' </summary>
    Public kirokuhyouji As Boolean
    ''' <summary>
    ''' True only while the current problem may still be marked by Enter or Button2.
    ''' </summary>
    Public han As Boolean
    Public sspeed As Integer
    ''' <summary>
    ''' kaitohan is set once the problem has been marked, kaisetu once its solution window has been
    ''' opened.
    ''' </summary>
    Public kaitohan As Boolean
    Public kaisetu As Boolean

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' 間違いの時「解き方」が有る場合

        Button1.Show()
        ' Hiding the check button and clearing han stop the problem from being marked after the
        ' solution has been opened.
        Button2.Hide()
        han = False
        tokikata()

        ' With no problem image yet, Form13 is not opened and kaisetu stays False.
        If PictureBox1.Image Is Nothing Then
            Exit Sub
        End If
        Form13.Show()
        kaisetu = True

        Form13.Focus()


    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' 「分数/整数」ボタンクリック

        bunseikirikae()


    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        '検算　符号の設定

        kotafugoatai()

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        '記録を表示する

        If kirokuhyouji = False Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"

        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form12.Hide()
        End If

        ' The record window shows canvasall itself, so later tiles appear in it without
        ' reassigning the image.
        If kirokuhyouji = True Then
            Form12.Show()
            Form12.PictureBox1.Image = canvasall
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '答え合わせ

        kurikaito()

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' 次の問題

        If monsu > 76 Then
            Form47.Show()
            Form47.BringToFront() 'オートインポートされると消えるとき用
            Exit Sub
        End If


        ' A problem whose solution was opened without being marked never reached reportmondai, so
        ' monsu is advanced here; its unanswered tile stays in the record.
        If kaitohan = False And kaisetu = True Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False

        ' han lets Enter mark only once per problem. It is cleared once the problem is marked or
        ' its solution opened, so a later Enter just moves focus to Button1.
        han = True
        Button2.Show() '答え合わせのボタン
        ' Label6 counts problems shown and is the divisor of the score percentage in kurikaito.
        Label6.Text = (Integer.Parse(Label6.Text) + 1).ToString '問題数加算
        TextBox5.Text = "" '答えのテキストボックスを初期化
        TextBox6.Text = ""
        TextBox7.Text = ""

        Button1.Text = "次の問題"
        Button1.Hide()

        Form13.Close()
        ' Every new problem starts as fraction entry with no sign; uekai is set to 2 further down
        ' once the problem has been drawn.
        fukai = 1
        kotafugo = ""
        kotafugoa = 1

        PictureBox1.BringToFront()
        uekai = 1

        'PictureBox1の全体の設定

        Dim bmp As New Bitmap(400, 100)
        ' The white base bitmap is stretched to 300 by 200 over a canvas the size of PictureBox1,
        ' so the base lies in its top-left part.
        Dim g As Graphics = Graphics.FromImage(bmp)
        '背景を白で塗りつぶす
        g.FillRectangle(Brushes.White, 0, 6, 400, 112)


        Dim fon As New Font("ＭＳ　Ｐゴシック", 40)
        Dim fo As New Font("ＭＳ　Ｐゴシック", 35)
        PictureBox1.Image = bmp

        'PictureBox1に数字符号を描画するために空の画像を作る
        Dim pal As New Bitmap(PictureBox1.Image)
        Dim cav As New Bitmap(PictureBox1.Width, PictureBox1.Height)

        'Graphicsオブジェクトを作成する
        Dim gr As Graphics = Graphics.FromImage(cav)
        '制度を上げる
        gr.InterpolationMode = InterpolationMode.HighQualityBicubic

        'gr.DrawImageで縮小して描画する
        gr.DrawImage(pal, 0, 0, 300, 200)
        ' The two fraction bars span x 80 to 130 and x 198 to 248 at y 69; numerators are drawn at
        ' y 15 and denominators at y 65.
        gr.DrawString("＝", fo, Brushes.Black, 253, 45)

        Dim f1c As Integer = 25
        Dim f2c As Integer = 7
        Dim pen As New Pen(Color.Black, 5)
        gr.DrawLine(pen, 55 + f1c, 69, 105 + f1c, 69)

        gr.DrawLine(pen, 205 - f2c, 69, 255 - f2c, 69)

        Dim randmg As New Random()
        Dim fugor As Integer
        fugor = randmg.Next(0, 2) '0か1

        ' fugor picks whether the first fraction is positive (no sign drawn) or negative; fugok
        ' picks "＋" or "－" between the two fractions.
        If fugor = 1 Then
            fugof = ""
            fugofa = 1
            gr.DrawString(fugof, fo, Brushes.Black, 10, 45)
        Else
            fugof = "－"
            fugofa = -1
            gr.DrawString(fugof, fo, Brushes.Black, 16, 45)
        End If



        Dim fugok As Integer
        fugok = randmg.Next(0, 2) '0か1
        If fugok = 1 Then
            fugob = "＋"
            fugoba = 1
            gr.DrawString(fugob, fo, Brushes.Black, 131, 45)
        Else
            fugob = "－"
            fugoba = -1
            gr.DrawString(fugob, fo, Brushes.Black, 131, 45)
        End If


        ' These locals hide the fa1 and fa2 fields within this method, so the first operand exists
        ' only here; the second operand goes into the ba1 and ba2 fields.
        Dim fa1 As Integer

        fa1 = randmg.Next(1, 11)
        Dim fa2 As Integer
        fa2 = randmg.Next(2, 11)

        Dim ki As Integer
        ki = 1

        Dim kis As Integer
        kis = 1
        ' ki ends as the largest divisor from 1 to 9 shared by both numbers, e.g. 6 and 8 give ki
        ' = 2 and the fraction becomes 3/4.
        Do


            If fa1 Mod kis = 0 And fa2 Mod kis = 0 Then
                ki = kis
            End If

            kis = kis + 1
        Loop Until kis > 9

        ' ki divides both exactly, so the floating-point "/" gives a whole number before it is
        ' stored in the Integer.
        fa1 = fa1 / ki
        fa2 = fa2 / ki

        ' A fraction that reduced to a whole number is replaced by one just below the original
        ' value, e.g. 4/2 reduces to 2/1 and becomes 3/2, and 10/10 (ki = 5) reduces to 2/2 and
        ' becomes 9/10.
        If fa1 Mod fa2 = 0 Then
            fa1 = fa1 * ki - 1
            fa2 = fa2 * ki
        End If

        f1 = fa1.ToString
        f2 = fa2.ToString


        ba1 = randmg.Next(1, 11)
        ba2 = randmg.Next(2, 11)

        ki = 1

        kis = 1
        Do


            If ba1 Mod kis = 0 And ba2 Mod kis = 0 Then
                ki = kis
            End If

            kis = kis + 1
        Loop Until kis > 9

        ba1 = ba1 / ki
        ba2 = ba2 / ki


        If ba1 Mod ba2 = 0 Then
            ba1 = ba1 * ki - 1
            ba2 = ba2 * ki
        End If

        b1 = ba1.ToString
        b2 = ba2.ToString


        ' Only 10 can have two digits here, so it is moved 16 px left to stay centred over its
        ' bar.
        If fa1 = 10 Then
            gr.DrawString(f1, fon, Brushes.Black, 55 + f1c - 16, 15)
        Else
            gr.DrawString(f1, fon, Brushes.Black, 55 + f1c, 15)
        End If
        If ba1 = 10 Then
            gr.DrawString(b1, fon, Brushes.Black, 206 - f2c - 16, 15)
        Else
            gr.DrawString(b1, fon, Brushes.Black, 206 - f2c, 15)
        End If
        If fa2 = 10 Then
            gr.DrawString(f2, fon, Brushes.Black, 55 + f1c - 16, 65)
        Else
            gr.DrawString(f2, fon, Brushes.Black, 55 + f1c, 65)
        End If
        If ba2 = 10 Then
            gr.DrawString(b2, fon, Brushes.Black, 206 - f2c - 16, 65)
        Else
            gr.DrawString(b2, fon, Brushes.Black, 206 - f2c, 65)
        End If


        PictureBox1.Image = cav
        g.Dispose()
        gr.Dispose()
        fon.Dispose()
        fo.Dispose()
        pen.Dispose()
        pal.Dispose()
        bmp.Dispose()
        ' PictureBox1の こたえ当てゲーム

        fa1 = fa1 * fugofa
        ba1 = ba1 * fugoba

        ' Cross-multiplies over the common denominator, e.g. -3/4 + 1/2 gives kota1 = -3*2 + 4*1 =
        ' -2 and kota2 = 8.
        kota2 = fa2 * ba2
        kota1 = fa1 * ba2 + fa2 * ba1

        ki = 1

        kis = 1
        ' kota2 is at most 100, so trying every divisor up to 100 fully reduces the answer: -2/8
        ' becomes -1/4. For a zero sum every divisor divides 0, so ki becomes kota2 and the answer
        ' is 0/1.
        Do

            If kota1 Mod kis = 0 And kota2 Mod kis = 0 Then
                ki = kis
            End If

            kis = kis + 1
        Loop Until kis > 100

        kota1 = kota1 / ki
        kota2 = kota2 / ki


        ' A zero answer counts as positive, so its fraction sign must be none or "+".
        If kota1 >= 0 Then
            kotafu = 1
        ElseIf kota1 < 0 Then
            kotafu = -1
        End If

        kota1 = Math.Abs(kota1) '絶対値

        TextBox1.Text = (kota1 * kotafu)
        TextBox2.Text = kota2

        ' Sets up fraction entry directly, matching what bunseikirikae does for uekai = 2.
        uekai = 2
        fukai = 1
        Label1.Text = ""

        PictureBox2.BringToFront()
        Label1.BringToFront() '符号（空文字）
        Label2.BringToFront() '符号（横線）

        TextBox6.BringToFront()
        TextBox7.BringToFront()

        Button4.Show() '符号ボタン
        Button5.Text = "整数"

        TextBox6.Focus() 'テキストボックスにフォーカスを当てる。

        kaitomae()
        ' Puts the unanswered problem into the record now; reportmondai later overwrites the same
        ' slot with the marked version.
        monde()

        If kaitohan = False And kaisetu = True Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False

    End Sub
    Sub monde()

        If kirokuhyouji = True Then
            Form12.Show()
        End If


        ' Maps monsu to a grid cell, e.g. monsu = 16 gives row 1 of column 2, drawn at x 150, y 0
        ' as a 110 by 30 tile.
        monsuy = monsu Mod 15
        If monsuy = 0 Then
            monsuy = 15
        End If
        monsux = Math.Ceiling(monsu / 15)

        Dim pic As New Bitmap(PictureBox1.Image)

        Dim gr As Graphics = Graphics.FromImage(canvasall)
        '制度を上げる
        gr.InterpolationMode = InterpolationMode.HighQualityBicubic
        ' Redraws whatever Form12 currently shows as the base before the new tile is added.
        If Form12.PictureBox1.Image IsNot Nothing Then
            Dim txb As New Bitmap(Form12.PictureBox1.Image)
            gr.DrawImage(txb, 0, 0, Form12.PictureBox1.Width, Form12.PictureBox1.Height)
            txb.Dispose()
        End If
        gr.DrawImage(pic, (monsux - 1) * 150, (monsuy - 1) * 30, 110, 30)
        Form12.PictureBox1.Image = canvasall
        gr.Dispose()
        pic.Dispose()
    End Sub
    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox6.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
            e.KeyChar <> ControlChars.Back Then
            'キーが0～9でなく、
            'バックスペースキーでもない時は、イベントをキャンセルする
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox7_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox7.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
        e.KeyChar <> ControlChars.Back Then
            'キーが0～9でなく、
            'バックスペースキーでもない時は、イベントをキャンセルする
            e.Handled = True
        End If
    End Sub

    Sub kaitomae()

        ' Paints the prompt shown in PictureBox3 while a problem is waiting for an answer.
        Dim pic As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim gr As Graphics = Graphics.FromImage(pic)
        Dim font As New Font("Arial", 20)
        gr.FillRectangle(Brushes.PaleTurquoise, 0, 0, 170, 124)
        gr.DrawString("答えを入れ", font, Brushes.SlateGray, 13, 25)
        gr.DrawString("解答クリック", font, Brushes.DimGray, 10, 65)
        gr.Dispose()
        font.Dispose()
        PictureBox3.Image = pic

    End Sub


    Sub kaitogosei()

        ' Paints the "correct" badge; kaitogomati paints the "wrong" badge in the same box.
        Dim pic As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim gr As Graphics = Graphics.FromImage(pic)
        Dim font As New Font("Arial", 40, FontStyle.Bold)
        gr.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)
        gr.DrawString("正解", font, Brushes.Violet, 16, 36)
        gr.Dispose()
        font.Dispose()
        PictureBox3.Image = pic

    End Sub

    Sub kaitogomati()

        Dim pic As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim gr As Graphics = Graphics.FromImage(pic)
        Dim font As New Font("Arial", 30)
        gr.FillEllipse(Brushes.Yellow, 0, 0, 170, 124)
        gr.FillRectangle(Brushes.Yellow, 10, 10, 150, 104)
        gr.DrawString("間違い", font, Brushes.Gray, 16, 39)
        gr.Dispose()
        font.Dispose()
        PictureBox3.Image = pic
    End Sub

    Sub tokikata()

        '「解き方」テキストボックス色
        Dim pic As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim gr As Graphics = Graphics.FromImage(pic)
        Dim font As New Font("Arial", 20)
        gr.FillRectangle(Brushes.Moccasin, 0, 0, 170, 124)
        gr.DrawString("次の問題を", font, Brushes.SlateGray, 13, 25)
        gr.DrawString("　クリック", font, Brushes.DimGray, 20, 65)
        gr.Dispose()
        font.Dispose()
        PictureBox3.Image = pic
    End Sub
    Sub reportmondai()

        If kirokuhyouji = True Then
            Form12.Show()
        End If


        monsuy = monsu Mod 15
        If monsuy = 0 Then
            monsuy = 15
        End If
        monsux = Math.Ceiling(monsu / 15)

        Dim pic As New Bitmap(PictureBox1.Image)

        Dim gr As Graphics = Graphics.FromImage(canvasall)

        If Form12.PictureBox1.Image IsNot Nothing Then
            Dim txb As New Bitmap(Form12.PictureBox1.Image)
            gr.DrawImage(txb, 0, 0, Form12.PictureBox1.Width, Form12.PictureBox1.Height)
            txb.Dispose()
        End If

        gr.InterpolationMode = InterpolationMode.HighQualityBicubic
        gr.DrawImage(pic, (monsux - 1) * 150, (monsuy - 1) * 30, 110, 30)

        Form12.PictureBox1.Image = canvasall
        gr.Dispose()
        pic.Dispose()
        ' Advancing here moves the next problem to a new slot; this slot keeps the marked image.
        monsu = monsu + 1

    End Sub

    Sub kurikaito()
        Button2.Hide()
        Button1.Show()

        ' Works on a copy of the problem image, so the answer area can be painted over and then
        ' swapped back into PictureBox1.
        Dim pic As New Bitmap(PictureBox1.Image)
        Dim gr As Graphics = Graphics.FromImage(pic)
        Dim pen As New Pen(Color.Black, 5)
        Dim font As New Font("Arial", 40)

        Dim kotame As Single
        ' Signed decimal value of the answer, e.g. 1/4 with kotafu = -1 gives -0.25.
        kotame = kota1 / kota2 * kotafu
        If uekai = 2 Then
            ' An empty field cancels the attempt: the buttons are restored and han is set again so
            ' Enter can retry.
            If TextBox6.Text = "" Or TextBox7.Text = "" Then
                Button1.Hide()
                Button2.Show()
                han = True
                Exit Sub
            End If

            ' A correct entry must match the reduced answer exactly, so 2/4 for 1/2 is wrong, and
            ' denominator 1 is never accepted; whole-number answers must be entered in decimal
            ' mode.
            If kotafu = kotafugoa And kota1 = TextBox7.Text And kota2 = TextBox6.Text And TextBox6.Text <> 1 Then
                gr.FillRectangle(Brushes.LightCyan, 310, 10, 365, 114)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString
            Else
                gr.FillRectangle(Brushes.Yellow, 310, 10, 365, 114)
                kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString
                If CheckBox1.Checked = True Then
                    Form13.Show()
                    Form13.Focus()
                End If

            End If

        End If

        If uekai = 3 Then
            If TextBox5.Text = "" Then
                Button1.Hide()
                Button2.Show()
                han = True
                Exit Sub
            End If

            ' Compares text, not value. The entry must match Single.ToString of the answer, with
            ' "." in any culture, exactly, e.g. 1/2 needs "0.5", so ".5" or "0.50" are marked wrong.
            If kotame.ToString(Globalization.CultureInfo.InvariantCulture) = TextBox5.Text Then
                gr.FillRectangle(Brushes.LightCyan, 310, 10, 365, 114)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString
            Else
                gr.FillRectangle(Brushes.Yellow, 310, 10, 365, 114)
                kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString
                If CheckBox1.Checked = True Then
                    Form13.Show()
                    Form13.Focus()
                End If

            End If
        End If
        ' Score as a percentage of problems shown, e.g. 3 correct out of 4 gives 75.
        Label10.Text = ((Integer.Parse(Label8.Text) * 100) / Integer.Parse(Label6.Text)).ToString
        If uekai = 3 Then
            gr.DrawString(TextBox5.Text, font, Brushes.Black, 310, 40)
        End If

        ' The bar grows 25 px per digit of the longer part, and each part is shifted right by the
        ' same span divided by its digit count plus one; for "1" over "12" the bar runs from 330
        ' to 407 and the numerator starts at about 346.
        If uekai = 2 And fukai = 1 Then
            Dim f1c As Integer = TextBox7.TextLength
            Dim f2c As Integer = TextBox6.TextLength
            gr.DrawLine(pen, 330, 69, 357 + 25 * Math.Max(f1c, f2c), 69)
            gr.DrawString(TextBox7.Text, font, Brushes.Black, 298 + (47 + 25 * Math.Max(f1c, f2c)) / (f1c + 1), 10)
            gr.DrawString(TextBox6.Text, font, Brushes.Black, 298 + (47 + 25 * Math.Max(f1c, f2c)) / (f2c + 1), 69)
        End If

        ' With a sign drawn at x 310, the bar and digits move 25 px to the right.
        If uekai = 2 And fukai = 2 Then
            Dim f1c As Integer = TextBox7.TextLength
            Dim f2c As Integer = TextBox6.TextLength

            gr.DrawString("-", font, Brushes.Black, 310, 40)
            gr.DrawLine(pen, 355, 69, 382 + 25 * Math.Max(f1c, f2c), 69)
            gr.DrawString(TextBox7.Text, font, Brushes.Black, 323 + (47 + 25 * Math.Max(f1c, f2c)) / (f1c + 1), 10)
            gr.DrawString(TextBox6.Text, font, Brushes.Black, 323 + (47 + 25 * Math.Max(f1c, f2c)) / (f2c + 1), 69)

        End If

        If uekai = 2 And fukai = 3 Then
            Dim f1c As Integer = TextBox7.TextLength
            Dim f2c As Integer = TextBox6.TextLength
            gr.DrawString("+", font, Brushes.Black, 310, 40)
            gr.DrawLine(pen, 355, 69, 382 + 25 * Math.Max(f1c, f2c), 69)
            gr.DrawString(TextBox7.Text, font, Brushes.Black, 323 + (47 + 25 * Math.Max(f1c, f2c)) / (f1c + 1), 10)
            gr.DrawString(TextBox6.Text, font, Brushes.Black, 323 + (47 + 25 * Math.Max(f1c, f2c)) / (f2c + 1), 69)

        End If

        PictureBox1.Image = pic
        gr.Dispose()
        pen.Dispose()
        font.Dispose()

        PictureBox1.BringToFront()
        ' Marking closes the problem: han is cleared so a later Enter only moves focus, and
        ' reportmondai stores the marked image and advances monsu.
        kaitohan = True
        han = False
        reportmondai()

    End Sub

    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown

        ' While marking is still open, Enter marks; once it is closed, Enter only sends focus to
        ' Button1.
        If e.KeyCode = Keys.Enter Then

            If han = False Then
                ' キーボードが押された時に行う処理

                Button1.Focus()
                Exit Sub
            Else
                han = False
                kurikaito()

                Exit Sub
            End If

        End If
        ' Divide is the numeric keypad "/"; from decimal entry it switches to fraction entry and
        ' moves to the denominator box.
        If e.KeyCode = Keys.Divide Then
            bunseikirikae()
            TextBox6.Focus()

        End If

    End Sub

    Private Sub TextBox6_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox6.KeyDown
        If e.KeyCode = Keys.Enter Then

            If han = False Then
                ' キーボードが押された時に行う処理

                Button1.Focus()
                Exit Sub
            Else
                han = False

                kurikaito()

                Exit Sub
            End If

        End If
        If e.KeyCode = Keys.Divide Then
            bunseikirikae()
        End If

        ' Keypad "*" jumps between the denominator and numerator boxes; keypad "+" and "-" set the
        ' fraction sign directly.
        If e.KeyCode = Keys.Multiply Then
            TextBox7.Focus()

        End If

        If e.KeyCode = Keys.Add Then
            kotafugo = ""
            kotafugoa = 1
            fukai = 1
            uekai = 2
            Label1.Text = kotafugo
        End If

        If e.KeyCode = Keys.Subtract Then
            kotafugo = "-"
            kotafugoa = -1
            fukai = 2
            uekai = 2
            Label1.Text = kotafugo
        End If


    End Sub

    Private Sub TextBox7_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox7.KeyDown

        If e.KeyCode = Keys.Enter Then

            If han = False Then
                ' キーボードが押された時に行う処理

                Button1.Focus()
                Exit Sub
            Else
                han = False

                kurikaito()

                Exit Sub
            End If

        End If
        If e.KeyCode = Keys.Divide Then
            bunseikirikae()

        End If

        If e.KeyCode = Keys.Multiply Then
            TextBox6.Focus()

        End If
        If e.KeyCode = Keys.Add Then
            kotafugo = ""
            kotafugoa = 1
            fukai = 1
            uekai = 2
            Label1.Text = kotafugo
        End If

        If e.KeyCode = Keys.Subtract Then
            kotafugo = "-"
            kotafugoa = -1
            fukai = 2
            uekai = 2
            Label1.Text = kotafugo
        End If

    End Sub
    Sub kotafugoatai()
        '検算　符号の設定

        fukai = fukai + 1
        If fukai > 3 Then
            fukai = 1
        End If
        If fukai = 1 Then
            kotafugo = ""
            kotafugoa = 1
        End If
        If fukai = 2 Then
            kotafugo = "-"
            kotafugoa = -1
        End If
        If fukai = 3 Then
            kotafugo = "+"
            kotafugoa = 1
        End If
        TextBox6.Focus()
        Label1.Text = kotafugo
    End Sub

    Sub bunseikirikae()
        '検算　分数整数の設定

        uekai = uekai + 1

        ' From 1 or 3 the mode becomes 2, and from 2 it becomes 3, so repeated calls alternate
        ' between fraction and decimal entry.
        If uekai > 3 Then
            uekai = 2
        End If

        If uekai = 2 Then

            PictureBox2.BringToFront()
            Label1.BringToFront() '符号
            Label2.BringToFront() '符号（横線）

            TextBox6.BringToFront()
            TextBox7.BringToFront()

            Button4.Show() '符号ボタン
            Button5.Text = "整数"
        End If

        If uekai = 3 Then ' 整数

            PictureBox2.BringToFront()
            TextBox5.BringToFront()

            Button4.Hide()
            Button5.Text = "分数"

            TextBox5.Focus()
        End If
    End Sub

    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        ' Unlike the fraction boxes, the decimal box also accepts "-" and "." so negative and
        ' fractional decimals can be typed.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
       e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c AndAlso
            e.KeyChar <> "."c Then
            'キーが0～9でなく、
            'BackSpaceキーでもなく、
            'マイナス記号でなく、
            'ピリオドでもない時は、イベントをキャンセルする
            e.Handled = True
        End If
    End Sub

    Private Sub Form11_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Closing the drill also closes its record, solution and the other listed forms.
        Form12.Close()
        Form13.Close()
        Form4.Close()
        Form5.Close()
        Form6.Close()

    End Sub

    Private Sub PictureBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseDoubleClick
        MessageBox.Show(
       "カーソルがTextBox内にあるとき" & vbLf & vbLf &
       "　分数と整数の切替えは，「/」でも切替えができます。" & vbLf & vbLf &
       "　分数の分子と分母の入力の切替えは，「＊」でも切替えができます。" & vbLf & vbLf &
       "　分数の符号の切替えは，「+-」でもできます。",
       "入力説明",
       MessageBoxButtons.OK,
       MessageBoxIcon.Information)

    End Sub

    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown
        ' Enter on Button1 marks only while han is set, i.e. before the current problem has been
        ' marked.
        If e.KeyCode = Keys.Enter And han Then
            ' キーボードが押された時に行う処理

            kurikaito()

            Exit Sub

        End If


    End Sub

    Private Sub Form11_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starts with the record window enabled, the first slot selected and no problem ready;
        ' Button1 first shows "問題表示" and then generates the first problem.
        kirokuhyouji = True
        Button3.Text = "記録非表示"
        monsu = 1
        fukai = 1
        uekai = 1
        kotafugoa = 1
        Button4.Hide() '符号ボタン
        Button2.Hide() '答え合わせのボタン
        Button1.Text = "問題表示"
        TextBox1.Hide()
        TextBox2.Hide()

        sspeed = 0
        kaitohan = False
        kaisetu = False

    End Sub


End Class

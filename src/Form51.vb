' Runs a drill of signed fraction plus-or-minus decimal sums. Button1 builds a random problem,
' draws it into PictureBox1 and stores the reduced answer in kota1, kota2 and kotafu. The learner
' types a fraction (TextBox7 over TextBox6, with a sign set by fukai) or a decimal in TextBox5,
' with uekai choosing the mode. kurikaito then marks the answer, paints the verdict onto the
' problem image and updates the counters. monde copies each new problem into a slot of the
' canvasall grid shown by Form52, and reportmondai copies the marked problem into the same slot,
' with monsu as the slot number.
Imports System.Drawing.Drawing2D
Public Class Form51
    ''' <summary>
    ''' Shared problem state: ba1/ba2 hold the decimal operand as a fraction, fugofa and fugoba the
    ''' signs as ±1, kota1/kota2/kotafu the reduced answer's magnitude, denominator and sign,
    ''' kotafugoa and fukai the sign the learner picked, uekai the input mode (1 before a problem, 2
    ''' fraction, 3 decimal) and monsu the record slot.
    ''' </summary>
    Public fa1%, fa2%, ba1%, ba2%, monsu%, monsux%, monsuy%, uekai%,
        kotafugo$, fugof$, fugob$, f1$, f2$, b1$, b2$,
        fugofa%, fugoba%, kota1%, kota2%, kotafu%, kotafugoa%, fukai%
    ''' <summary>
    ''' Record sheet that Form52 displays, sized once, when this form is created, from
    ''' Form52.PictureBox1; monde and reportmondai draw every entry into it.
    ''' </summary>
    Public canvasall As New Bitmap(Form52.PictureBox1.Width, Form52.PictureBox1.Height)
    ''' <summary>
    ''' When True, monde and reportmondai bring Form52 up each time they record a problem.
    ''' </summary>
    Public kirokuhyouji As Boolean
    Public han As Boolean
    Public sspeed As Integer
    Public zengo As Boolean
    Public kaitohan, kaisetu, kotafugokai As Boolean

    ''' <summary>
    ''' Shows the solution for the current problem, hides 答え合わせ and clears han, so it can no
    ''' longer be marked. kaisetu makes the next problem take a new record slot.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        kaisetu = True
        han = False
        Button1.Show()
        Button2.Hide()
        ' tokikata only repaints PictureBox3; Form53 opens only once a problem image exists, so
        ' before the first problem nothing else happens.
        tokikata()
        If PictureBox1.Image Is Nothing Then
            Exit Sub
        Else
            Form53.Show()
            Form53.Focus()
        End If
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        bunseikirikae()
    End Sub


    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        kotafugoatai()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Toggles the record window, and the caption names the action the next press will take.
        If kirokuhyouji = False Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"
        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form52.Hide()
        End If

        If kirokuhyouji Then
            Form52.Show()
            ' Reassigning canvasall makes Form52 show the latest entries after it has been hidden.
            Form52.PictureBox1.Image = canvasall
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        kurikaito()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Past slot 76 no new problem is made, and Form49 opens instead.
        If monsu > 76 Then
            Form49.Show()
            Form49.BringToFront()
        Else


            ' A problem whose solution was shown but which was never marked skipped reportmondai,
            ' which normally advances monsu, so the slot is advanced here instead.
            If kaitohan = False And kaisetu = True Then
                monsu += 1
            End If
            kaitohan = False
            kaisetu = False

            ' han opens marking for this problem; kurikaito, Button6 and the Enter handlers clear
            ' it.
            han = True
            Button2.Show()
            ' Label6 counts problems shown and is the divisor of the rate in kurikaito.
            Label6.Text = (Integer.Parse(Label6.Text) + 1).ToString
            TextBox5.Text = ""
            TextBox6.Text = ""
            TextBox7.Text = ""
            Button1.Text = "次の問題"
            Button1.Hide()
            Form53.Close()
            ' The learner's sign is reset to none (fukai 1, kotafugoa positive) for each new
            ' problem.
            fukai = 1
            kotafugo = ""
            kotafugoa = 1
            PictureBox1.BringToFront()
            uekai = 1

            ' A white 400x100 bitmap is scaled into canvas2 at 300x200 to form the background; all
            ' problem text is then drawn on canvas2.
            Dim canvas1 As New Bitmap(400, 100)
            Dim g As Graphics = Graphics.FromImage(canvas1)
            g.FillRectangle(Brushes.White, 0, 6, 400, 112)

            Dim f As New Font("ＭＳ　Ｐゴシック", 40)

            PictureBox1.Image = canvas1
            Dim img As New Bitmap(PictureBox1.Image)
            Dim canvas2 As New Bitmap(PictureBox1.Width, PictureBox1.Height)
            Dim g2 As Graphics = Graphics.FromImage(canvas2)
            g2.InterpolationMode = InterpolationMode.HighQualityBicubic


            g2.DrawImage(img, 0, 0, 300, 200)


            ' With zengo False, the fraction is drawn first and the decimal after the operator.
            zengo = False

            ' Each sign is chosen with even odds: fugof/fugofa for the fraction (blank means
            ' positive), fugob/fugoba for the operator in front of the decimal.
            Dim r As New Random()
            Dim fugor% = r.Next(0, 2)
            If fugor = 1 Then
                fugof = ""
                fugofa = 1
            Else
                fugof = "-"
                fugofa = -1
            End If
            Dim fugok% = r.Next(0, 2)
            If fugok = 1 Then
                fugob = "+"
                fugoba = 1
            Else
                fugob = "-"
                fugoba = -1
            End If

            ' The fraction numerator is 1..10. With zengo False, its denominator is 2..10.
            ' These locals hide the fields fa1 and fa2, as in Form11; the fields stay unset.
            Dim fa1% = r.Next(1, 11)
            Dim fa2%
            If zengo Then
                Dim rfabun% = r.Next(1, 5)
                Select Case rfabun
                    Case 1
                        fa2 = 2
                    Case 2
                        fa2 = 4
                    Case 3
                        fa2 = 5
                    Case 4
                        fa2 = 10
                    Case Else
                        fa2 = 10

                End Select
            Else : fa2 = r.Next(2, 11)
            End If

            ' fsg ends as the largest k from 1 to 9 that divides both, so the divisions below are
            ' exact. Example: 6/8 gives fsg 2 and 3/4.
            Dim fsg As Integer = 1
            For k = 1 To 9
                If (fa1 Mod k = 0) And (fa2 Mod k = 0) Then
                    fsg = k
                End If
            Next
            fa1 = fa1 / fsg
            fa2 = fa2 / fsg
            ' If reducing left a whole number, the result is the unreduced numerator minus one
            ' over the unreduced denominator. Because that denominator divided the old numerator,
            ' the new fraction is in lowest terms and never whole. Example: 6/3 reduces to 2/1 and
            ' then becomes 5/3, and 7/7 becomes 6/7.
            If fa1 Mod fa2 = 0 Then
                fa1 = fa1 * fsg - 1
                fa2 = fa2 * fsg
            End If

            f1 = fa1.ToString
            f2 = fa2.ToString


            ' The decimal operand's denominator is 2, 4, 5 or 10, so ba1 / ba2 always ends as a
            ' terminating decimal. It is reduced the same way as the fraction, so 4/2 becomes 3/2.
            ba1 = r.Next(1, 11)
            If zengo Then
                ba2 = r.Next(2, 11)
            Else
                Dim rbabun% = r.Next(1, 5)
                Select Case rbabun
                    Case 1
                        ba2 = 2
                    Case 2
                        ba2 = 4
                    Case 3
                        ba2 = 5
                    Case 4
                        ba2 = 10
                    Case Else
                        ba2 = 10

                End Select
            End If
            Dim bsg As Integer = 1
            For k = 1 To 9
                If (ba1 Mod k = 0) And (ba2 Mod k = 0) Then
                    bsg = k
                End If
            Next
            ba1 = ba1 / bsg
            ba2 = ba2 / bsg
            If ba1 Mod ba2 = 0 Then
                ba1 = ba1 * bsg - 1
                ba2 = ba2 * bsg
            End If
            b1 = ba1.ToString
            b2 = ba2.ToString

            Dim t%
            Dim x%
            Dim pen As New Pen(Color.Black, 5)
            Dim mdl$
            If zengo = False Then
                x% = 7
                ' mdl is operator, decimal and "=", and t moves the fraction 30 px left for each
                ' character of mdl. Example: "+0.75=" has 6 characters, so t is 60, the bar runs
                ' from 60 to 110 and mdl starts at 115.
                mdl = fugob & (ba1 / ba2).ToString & "="
                t% = 240 - mdl.Length * 30
                g2.DrawString(fugof, f, Brushes.Black, t - 35, 45)
                g2.DrawString(mdl, f, Brushes.Black, t + 55, 45)
                g2.DrawLine(pen, t, 69, 50 + t, 69)

                ' A two-digit 10, the only value of that width here, is moved 16 px left so it
                ' sits over the bar.
                If fa1 = 10 Then
                    g2.DrawString(f1, f, Brushes.Black, t - 16, 15)
                Else
                    g2.DrawString(f1, f, Brushes.Black, t, 15)
                End If
                If fa2 = 10 Then
                    g2.DrawString(f2, f, Brushes.Black, t - 16, 65)
                Else
                    g2.DrawString(f2, f, Brushes.Black, t, 65)
                End If
            End If
            If zengo Then
                t% = 25
                x% = 7
                mdl = fugof & (fa1 / fa2).ToString & fugob
                g2.DrawString(mdl, f, Brushes.Black, 205 - mdl.Length * 30, 45)
                g2.DrawLine(pen, 205 - x, 69, 255 - x, 69)

                If ba1 = 10 Then
                    g2.DrawString(b1, f, Brushes.Black, 206 - x - 16, 15)
                Else
                    g2.DrawString(b1, f, Brushes.Black, 206 - x, 15)
                End If
                If ba2 = 10 Then
                    g2.DrawString(b2, f, Brushes.Black, 206 - x - 16, 65)
                Else
                    g2.DrawString(b2, f, Brushes.Black, 206 - x, 65)
                End If

            End If
            ' canvas1 and img are freed only after PictureBox1 takes canvas2, because canvas1 was
            ' its previous image.
            PictureBox1.Image = canvas2
            g.Dispose()
            g2.Dispose()
            f.Dispose()
            pen.Dispose()
            img.Dispose()
            canvas1.Dispose()

            ' The answer uses signed integers: kota1/kota2 = fa1/fa2 + ba1/ba2. Example: -3/4 +
            ' 1/2 gives kota2 8 and kota1 -2.
            fa1 = fa1 * fugofa
            ba1 = ba1 * fugoba
            kota2 = fa2 * ba2
            kota1 = fa1 * ba2 + fa2 * ba1

            ' jsg is the largest k up to 100 dividing both, and since kota2 is at most 10 × 10,
            ' this is the full common factor. Example: -2/8 becomes -1/4. A zero sum leaves 0 over
            ' 1.
            Dim jsg As Integer = 1
            For k = 1 To 100
                If (kota1 Mod k = 0) And (kota2 Mod k = 0) Then
                    jsg = k
                End If
            Next
            kota1 = kota1 / jsg
            kota2 = kota2 / jsg
            ' The sign moves to kotafu (zero counts as positive) and kota1 keeps the magnitude,
            ' which is how kurikaito compares them with the learner's sign and numerator.
            If kota1 >= 0 Then
                kotafu = 1
            ElseIf kota1 < 0 Then
                kotafu = -1
            End If
            kota1 = Math.Abs(kota1)
            ' TextBox1 and TextBox2 receive the answer; Form51_Load hides them.
            TextBox1.Text = (kota1 * kotafu)
            TextBox2.Text = kota2

            ' Each problem opens in fraction input (uekai 2) with no sign.
            uekai = 2
            fukai = 1
            Label1.Text = ""
            PictureBox2.BringToFront()
            Label1.BringToFront()
            Label2.BringToFront()
            TextBox6.BringToFront()
            TextBox7.BringToFront()
            Button4.Show()
            Button5.Text = "整数"
            TextBox6.Focus()

            ' monde records the unanswered problem now, and reportmondai later overwrites the same
            ' slot with the marked image.
            kaitomae()

            monde()


            If kaitohan = False And kaisetu = True Then
                monsu += 1
            End If
            kaitohan = False
            kaisetu = False
        End If
    End Sub

    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox6.KeyPress
        ' The numerator and denominator boxes take only digits and Backspace; the sign is chosen
        ' separately through fukai.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox7_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox7.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Paints the input prompt into PictureBox3. kaitogosei, kaitogomati and tokikata each replace
    ''' the whole image with their own panel, so the panel drawn last is the one shown.
    ''' </summary>
    Public Sub kaitomae()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(canvas)
        Dim font As Font = New Font("Arial", 20)
        g.FillRectangle(Brushes.PaleTurquoise, 0, 0, 170, 124)
        g.DrawString("答えを入れ", font, Brushes.SlateGray, 13, 25)
        g.DrawString("解答クリック", font, Brushes.DimGray, 10, 65)

        g.Dispose()
        font.Dispose()
        PictureBox3.Image = canvas
    End Sub

    Public Sub kaitogosei()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(canvas)
        Dim font As Font = New Font("Arial", 40, FontStyle.Bold)
        g.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)
        g.DrawString("正解", font, Brushes.Violet, 16, 36)

        g.Dispose()
        font.Dispose()
        PictureBox3.Image = canvas
    End Sub

    Public Sub kaitogomati()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(canvas)
        Dim font As Font = New Font("Arial", 30)
        g.FillEllipse(Brushes.Yellow, 0, 0, 170, 124)
        g.FillRectangle(Brushes.Yellow, 10, 10, 150, 104)
        g.DrawString("間違い", font, Brushes.Gray, 16, 39)

        g.Dispose()
        font.Dispose()
        PictureBox3.Image = canvas
    End Sub
    Public Sub tokikata()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(canvas)
        Dim font As Font = New Font("Arial", 20)
        g.FillRectangle(Brushes.Moccasin, 0, 0, 170, 124)
        g.DrawString("次の問題を", font, Brushes.SlateGray, 13, 25)
        g.DrawString("　クリック", font, Brushes.DimGray, 20, 65)


        g.Dispose()
        font.Dispose()
        PictureBox3.Image = canvas
    End Sub

    ''' <summary>
    ''' Slot monsu maps to a 15-row grid: the row monsuy is monsu Mod 15 with 0 read as 15, and the
    ''' column monsux is monsu / 15 rounded up. Example: monsu 16 is column 2, row 1, drawn at (150,
    ''' 0), and monsu 15 is column 1, row 15, drawn at (0, 420). Each entry is the problem image
    ''' shrunk to 110x30.
    ''' </summary>
    Public Sub monde()
        If kirokuhyouji Then
            Form52.Show()
        End If
        monsuy = monsu Mod 15
        If monsuy = 0 Then
            monsuy = 15
        End If
        monsux = Math.Ceiling(monsu / 15)


        Dim img As New Bitmap(PictureBox1.Image)
        Dim g2 As Graphics = Graphics.FromImage(canvasall)
        ' If Form52 already shows an image, it is first drawn back over canvasall at the box's
        ' size, and then the new entry is added.
        If Form52.PictureBox1.Image Is Nothing Then
            g2.InterpolationMode = InterpolationMode.HighQualityBicubic
            g2.DrawImage(img, (monsux - 1) * 150, (monsuy - 1) * 30, 110, 30)
            Form52.PictureBox1.Image = canvasall
        Else
            Dim img2 As New Bitmap(Form52.PictureBox1.Image)
            g2.DrawImage(img2, 0, 0, Form52.PictureBox1.Width, Form52.PictureBox1.Height)
            g2.InterpolationMode = InterpolationMode.HighQualityBicubic
            g2.DrawImage(img, (monsux - 1) * 150, (monsuy - 1) * 30, 110, 30)
            Form52.PictureBox1.Image = canvasall
            img2.Dispose()
        End If
        g2.Dispose()
        img.Dispose()


    End Sub
    ''' <summary>
    ''' Places the entry the same way as monde but runs after marking, so the slot shows the answer
    ''' and verdict. Then monsu advances, and at 76 it wraps to 1, so slots 1 to 75 fill five
    ''' columns before they are reused.
    ''' </summary>
    Public Sub reportmondai()
        If kirokuhyouji Then
            Form52.Show()
        End If

        monsuy = monsu Mod 15
        If monsuy = 0 Then
            monsuy = 15
        End If
        monsux = Math.Ceiling(monsu / 15)

        Dim img As New Bitmap(PictureBox1.Image)
        Dim g2 As Graphics = Graphics.FromImage(canvasall)
        If Form52.PictureBox1.Image Is Nothing Then
            g2.InterpolationMode = InterpolationMode.HighQualityBicubic
            g2.DrawImage(img, (monsux - 1) * 150, (monsuy - 1) * 30, 110, 30)
            Form52.PictureBox1.Image = canvasall
        Else
            Dim img2 As New Bitmap(Form52.PictureBox1.Image)
            g2.DrawImage(img2, 0, 0, Form52.PictureBox1.Width, Form52.PictureBox1.Height)
            g2.InterpolationMode = InterpolationMode.HighQualityBicubic
            g2.DrawImage(img, (monsux - 1) * 150, (monsuy - 1) * 30, 110, 30)
            Form52.PictureBox1.Image = canvasall
            img2.Dispose()
        End If
        g2.Dispose()
        img.Dispose()
        monsu += 1
        If monsu = 76 Then monsu = 1
    End Sub
    ''' <summary>
    ''' Marks the typed answer against kota1, kota2 and kotafu. It paints the right part of the
    ''' problem image cyan or yellow, draws the answer there, updates the counters and records the
    ''' result.
    ''' </summary>
    Public Sub kurikaito()
        Button2.Hide()
        Button1.Show()
        Dim img As New Bitmap(PictureBox1.Image)
        Dim g As Graphics = Graphics.FromImage(img)
        Dim p As New Pen(Color.Black, 5)
        Dim f As New Font("Arial", 40)
        ' Decimal form of the answer, used when uekai is 3. It is a Single, so a value such as
        ' 7/12 turns into a rounded string that must be typed exactly.
        Dim kotame As Single = kota1 / kota2 * kotafu

        If uekai = 2 Then
            ' An empty field is not marked or counted, and 答え合わせ and han come back.
            If TextBox6.Text = "" Or TextBox7.Text = "" Then
                Button1.Hide()
                Button2.Show()
                han = True
                Exit Sub
            ElseIf kotafu = kotafugoa And kota1 = TextBox7.Text And kota2 = TextBox6.Text And TextBox6.Text <> 1 Then
                g.FillRectangle(Brushes.LightCyan, 310, 10, 365, 114)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString

            Else
                g.FillRectangle(Brushes.Yellow, 310, 10, 365, 114)
                kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString
                If CheckBox1.Checked Then
                    Form53.Show()
                    Form53.Focus()
                End If

            End If

        End If

        If uekai = 3 Then
            If TextBox5.Text = "" Then
                Button1.Hide()
                Button2.Show()
                han = True
                Exit Sub
            ElseIf kotame.ToString(Globalization.CultureInfo.InvariantCulture) = TextBox5.Text Then
                g.FillRectangle(Brushes.LightCyan, 310, 10, 365, 114)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString
            Else
                g.FillRectangle(Brushes.Yellow, 310, 10, 365, 114)
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString
                kaitogomati()
                If CheckBox1.Checked Then
                    Form53.Show()
                    Form53.Focus()
                End If
            End If
        End If
        ' Rate is the correct count times 100 over the problems shown; 3 of 4 gives 75.
        Label10.Text = (Integer.Parse(Label8.Text) * 100 / Integer.Parse(Label6.Text)).ToString

        If uekai = 3 Then
            g.DrawString(TextBox5.Text, f, Brushes.Black, 310, 40)
        End If

        ' The fraction is drawn from x 330, with a bar sized by the longer entry, and each number
        ' is offset by (47 + 25*hirosa)/(length + 1). Example: 3 over 12 gives hirosa 2, a bar
        ' from 330 to 407, the 3 at 346.5 and the 12 at about 330.3.
        If uekai = 2 And fukai = 1 Then
            Dim tfl7 As Integer = TextBox7.TextLength
            Dim tfl6 As Integer = TextBox6.TextLength
            Dim hirosa As Integer = Math.Max(tfl7, tfl6)
            g.DrawLine(p, 330, 69, 25 * hirosa + 332 + 25, 69)
            g.DrawString(TextBox7.Text, f, Brushes.Black, 298 + (47 + 25 * hirosa) / (tfl7 + 1), 10)
            g.DrawString(TextBox6.Text, f, Brushes.Black, 298 + (47 + 25 * hirosa) / (tfl6 + 1), 69)
        End If

        ' With a sign chosen, the sign goes at x 310 and the fraction moves 25 px right.
        If uekai = 2 And fukai = 2 Then
            Dim tfl7 As Integer = TextBox7.TextLength
            Dim tfl6 As Integer = TextBox6.TextLength
            Dim hirosa As Integer = Math.Max(tfl7, tfl6)
            g.DrawString("-", f, Brushes.Black, 310, 40)
            g.DrawLine(p, 355, 69, 25 * hirosa + 357 + 25, 69)
            g.DrawString(TextBox7.Text, f, Brushes.Black, 323 + (47 + 25 * hirosa) / (tfl7 + 1), 10)
            g.DrawString(TextBox6.Text, f, Brushes.Black, 323 + (47 + 25 * hirosa) / (tfl6 + 1), 69)
        End If

        If uekai = 2 And fukai = 3 Then
            Dim tfl7 As Integer = TextBox7.TextLength
            Dim tfl6 As Integer = TextBox6.TextLength
            Dim hirosa As Integer = Math.Max(tfl7, tfl6)
            g.DrawString("+", f, Brushes.Black, 310, 40)
            g.DrawLine(p, 355, 69, 25 * hirosa + 357 + 25, 69)
            g.DrawString(TextBox7.Text, f, Brushes.Black, 323 + (47 + 25 * hirosa) / (tfl7 + 1), 10)
            g.DrawString(TextBox6.Text, f, Brushes.Black, 323 + (47 + 25 * hirosa) / (tfl6 + 1), 69)
        End If

        PictureBox1.Image = img
        g.Dispose()
        p.Dispose()
        f.Dispose()
        PictureBox1.BringToFront()
        ' kaitohan True tells the next Button1 click that reportmondai has already advanced monsu.
        kaitohan = True
        han = False
        reportmondai()
    End Sub

    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' han is True only between a new problem and its marking or solution, so Enter marks
            ' each problem once. After that, Enter moves focus to Button1.
            If Not han Then
                Button1.Focus()
            Else
                han = False
                kurikaito()
            End If
        End If
        ' Keypad / switches to fraction input and puts the cursor in the denominator box.
        If e.KeyCode = Keys.Divide Then
            bunseikirikae()
            TextBox6.Focus()
        End If
    End Sub

    Private Sub TextBox6_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox6.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Not han Then
                Button1.Focus()
            Else
                han = False
                kurikaito()
            End If
        End If
        If e.KeyCode = Keys.Divide Then
            bunseikirikae()
        End If
        ' Keypad * moves the cursor to the numerator box.
        If e.KeyCode = Keys.Multiply Then
            TextBox7.Focus()
        End If
        ' Keypad + switches between no sign (fukai 1) and + (fukai 3) through kotafugokai, which
        ' is not reset for each problem, so the result depends on earlier presses. Keypad - always
        ' sets fukai 2.
        If e.KeyCode = Keys.Add Then
            uekai = 2
            If kotafugokai = True Then
                kotafugo = "+"
                kotafugoa = 1
                fukai = 3
                Label1.Text = kotafugo
                kotafugokai = False
            Else
                kotafugo = ""
                kotafugoa = 1
                fukai = 1
                Label1.Text = kotafugo
                kotafugokai = True
            End If
        End If
        If e.KeyCode = Keys.Subtract Then
            uekai = 2
            kotafugo = "-"
            kotafugoa = -1
            fukai = 2
            Label1.Text = kotafugo
        End If
    End Sub

    Private Sub TextBox7_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox7.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Not han Then
                Button1.Focus()
            Else
                han = False
                kurikaito()
            End If
        End If
        If e.KeyCode = Keys.Divide Then
            bunseikirikae()
        End If
        ' Keypad * moves the cursor back to the denominator box.
        If e.KeyCode = Keys.Multiply Then
            TextBox6.Focus()
        End If
        If e.KeyCode = Keys.Add Then
            uekai = 2
            If kotafugokai = True Then
                kotafugo = "+"
                kotafugoa = 1
                fukai = 3
                Label1.Text = kotafugo
                kotafugokai = False
            Else
                kotafugo = ""
                kotafugoa = 1
                fukai = 1
                Label1.Text = kotafugo
                kotafugokai = True
            End If
        End If
        If e.KeyCode = Keys.Subtract Then
            uekai = 2
            kotafugo = "-"
            kotafugoa = -1
            fukai = 2
            Label1.Text = kotafugo
        End If
    End Sub
    ''' <summary>
    ''' Button4 cycles the sign: fukai 1 is none, 2 is minus, 3 is plus, then back to 1. Example:
    ''' from 3 it goes to 4, which wraps to 1.
    ''' </summary>
    Public Sub kotafugoatai()
        fukai += 1
        If fukai > 3 Then fukai = 1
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
    ''' <summary>
    ''' Switches input between fraction (uekai 2) and decimal (uekai 3); from 1 it goes to fraction.
    ''' Button5's caption names the other mode.
    ''' </summary>
    Public Sub bunseikirikae()
        uekai += 1
        If uekai > 3 Then uekai = 2
        If uekai = 2 Then
            PictureBox2.BringToFront()
            Label1.BringToFront()
            Label2.BringToFront()
            TextBox6.BringToFront()
            TextBox7.BringToFront()
            Button4.Show()
            Button5.Text = "整数"
        End If
        If uekai = 3 Then
            PictureBox2.BringToFront()
            TextBox5.BringToFront()
            Button4.Hide()
            Button5.Text = "分数"
            TextBox5.Focus()
        End If
    End Sub
    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        ' The decimal box also allows '-' and '.', in any position and any number of times.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c AndAlso e.KeyChar <> "."c Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the prompt panel shows help for the keypad shortcuts handled in the TextBox
    ''' KeyDown events.
    ''' </summary>
    Private Sub PictureBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseDoubleClick
        Dim msg = "カーソルがTextBox内にあるとき" _
                   & vbLf & vbLf _
                   & "　分数と整数の切替えは，「/」でも切替えができます。" _
                      & vbLf & vbLf _
                      & "　分数の分子と分母の入力の切替えは，「＊」でも切替えができます。" _
                      & vbLf & vbLf _
                      & "　分数の符号の切替えは，「+-」でもできます。"
        MessageBox.Show(msg, "入力説明", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown
        ' Enter on Button1 marks only while han is set.
        If e.KeyCode = Keys.Enter And han Then
            kurikaito()
        End If
    End Sub

    Private Sub Form51_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starting state: record window on, slot 1, no input mode, with Button2 and Button4 hidden
        ' until a problem exists.
        kirokuhyouji = True
        Button3.Text = "記録非表示"
        monsu = 1
        fukai = 1
        uekai = 1
        kotafugoa = 1
        Button4.Hide()
        Button2.Hide()
        Button1.Text = "問題表示"
        TextBox1.Hide()
        TextBox2.Hide()
    End Sub
    Private Sub Form51_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Closing the drill also closes the helper forms, including the record and solution
        ' windows.
        Form52.Close()
        Form53.Close()
        Form54.Close()
        Form55.Close()
        Form4.Close()
        Form5.Close()
        Form6.Close()
    End Sub
End Class

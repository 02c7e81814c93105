' Runs a drill in adding two signed whole numbers, each of size 0 to 20. Button1 draws a new
' problem, and the typed answer is marked by Button2, by Enter in TextBox5 or by Enter on Button1,
' with the counts kept in labels. Each problem image is also copied, scaled down, into canvasall,
' a record grid on Form32 with 20 rows in each 150-pixel column. monde first puts the unmarked
' problem into its slot, and reportmondai then redraws that slot once the problem is marked and
' advances monsu. The flags han, kaitohan and kaisetu carry state between the handlers.
Imports System.Drawing.Drawing2D

Public Class Form31
    ''' <summary>
    ''' monsu is the 1-based record slot of the current problem; monsux and monsuy are the column
    ''' and row derived from it.
    ''' </summary>
    Public fa1, ba1, monsu, monsux, monsuy As Integer
    Public kotafugo, s, fugof, fugob, f1, b1 As String
    ''' <summary>
    ''' fugofa and fugoba are the ±1 multipliers matching the sign strings fugof and fugob, and
    ''' kota1 is the expected answer.
    ''' </summary>
    Public fugofa, fugoba, kota1, kotafu As Integer
    Public kotafugoa As Integer
    ''' <summary>
    ''' Sized from Form32's picture box when the form is created; it keeps every recorded problem
    ''' across calls, and it is what Form32 displays.
    ''' </summary>
    Public canvasall As Bitmap = New Bitmap(Form32.PictureBox1.Width, Form32.PictureBox1.Height)
    Public kirokuhyouji, han, kaitohan, kaisetu As Boolean

    ''' <summary>
    ''' Hides the answer button and clears han, so a problem whose hint was opened cannot be
    ''' answered; Button1 is the only way on.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' If Button1 is then clicked without the problem having been marked, monsu advances, so
        ' the unmarked entry stays in the record and the next problem takes a new slot.
        kaisetu = True
        han = False
        Button2.Hide()
        Button1.Show()
        Form33.Show()
        Form33.Focus()
    End Sub

    Private Sub Form31_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        kirokuhyouji = True
        Button3.Text = "記録非表示"
        ' Record slots start at 1, the top-left cell of the grid.
        monsu = 1
        kotafugoa = 1
        Button1.Text = "問題表示"
        Button2.Hide()
        TextBox1.Hide()
        kaisetu = False
        kaitohan = False
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Toggles record display; turning it off hides Form32, turning it on shows it again with
        ' the accumulated canvasall.
        If Not kirokuhyouji Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"
        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form32.Hide()
        End If
        If kirokuhyouji = True Then
            Form32.Show()
            Form32.PictureBox1.Image = canvasall

        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        kurikaito()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If monsu > 101 Then
            Form45.Show()
            Form45.BringToFront()
        Else

            ' A problem whose hint was opened but which was never marked still used a slot, so the
            ' slot counter moves past it.
            If Not kaitohan And kaisetu Then
                monsu = monsu + 1

            End If

            kaitohan = False
            kaisetu = False
            han = True
            Button2.Show()
            Form33.Hide()
            ' Label6 counts problems shown and is the divisor of the percentage in kurikaito.
            Label6.Text = (Int32.Parse(Label6.Text) + 1).ToString()

            TextBox5.Text = ""
            TextBox5.BringToFront()

            Button1.Text = "次の問題"
            Button1.Hide()

            Form33.Close()

            kotafugo = ""
            kotafugoa = 1

            PictureBox1.BringToFront()

            ' A white band on a fresh bitmap replaces the previous problem, whose marked answer
            ' would otherwise remain in the picture box.
            Dim canvas0 As Bitmap = New Bitmap(450, 100)
            Dim g0 As Graphics = Graphics.FromImage(canvas0)

            g0.FillRectangle(Brushes.White, 0, 7, 450, 28)
            Dim font0 As New Font("ＭＳ ゴシック", 40)

            g0.Dispose()
            PictureBox1.Image = canvas0


            Dim canvas1 As Bitmap = New Bitmap(PictureBox1.Image)
            Dim canvas As Bitmap = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            Dim g As Graphics = Graphics.FromImage(canvas)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            ' The 450×100 blank is stretched to 300×200 onto a canvas the size of PictureBox1.
            g.DrawImage(canvas1, 0, 0, 300, 200)
            Dim r As New Random()
            Dim r1 As Integer = r.Next(0, 2)
            If r1 = 1 Then
                fugof = ""
                fugofa = 1
            Else
                fugof = "-"
                fugofa = -1

            End If
            Dim r2 As Integer = r.Next(0, 2)
            If r2 = 1 Then
                fugob = "+"
                fugoba = 1
            Else
                fugob = "-"
                fugoba = -1
            End If
            Dim r3 As Integer = r.Next(0, 21)
            ' A zero first number is always shown unsigned, so "-0" never appears.
            If r3 = 0 Then
                fugof = ""
                fugofa = 1
            End If
            f1 = r3.ToString()
            ba1 = r.Next(0, 21)
            b1 = ba1.ToString()
            ' For example, r3 = 5 with "-" and ba1 = 3 with "+" gives "-5+3 =".
            s = fugof + f1 + fugob + b1 + " ="
            ' Shifts the text left by 9 pixels per character to centre it roughly; "-5+3 =" has 6
            ' characters, so x = 96.
            g.DrawString(s, font0, Brushes.Black, 150 - s.Length * 9, 15)
            PictureBox1.Image = canvas
            g.Dispose()
            font0.Dispose()
            canvas1.Dispose()
            canvas0.Dispose()
            ' With the example above, kota1 = -5 + 3 = -2.
            r3 = r3 * fugofa
            ba1 = ba1 * fugoba
            kota1 = r3 + ba1

            TextBox1.Text = kota1


            TextBox5.BringToFront()
            TextBox5.Focus()
            ' Shows the prompt panel, then records the unmarked problem at slot monsu.
            kaitomae()
            monde()
            If Not kaitohan And kaisetu Then
                monsu = monsu + 1
            End If

            kaitohan = False
            kaisetu = False

        End If
    End Sub

    Public Sub monde()
        If kirokuhyouji = True Then

            Form32.Show()
        End If
        ' Maps the slot to a cell: monsu 20 gives row 20, column 1; monsu 21 gives row 1, column
        ' 2, drawn at (150, 0).
        monsuy = monsu Mod 20

        If monsuy = 0 Then
            monsuy = 20

        End If
        monsux = Math.Ceiling(monsu / 20)


        ' Copies the problem image so that the picture box keeps its own bitmap.
        Dim canvas1 As Bitmap = New Bitmap(PictureBox1.Image)
        Dim g2 As Graphics = Graphics.FromImage(canvasall)
        ' Form32's current image is painted back onto canvasall first, so the earlier record it
        ' shows is kept under the new cell.
        If Form32.PictureBox1.Image IsNot Nothing Then
            Dim canvas11 As Bitmap = New Bitmap(Form32.PictureBox1.Image)
            g2.DrawImage(canvas11, 0, 0, Form32.PictureBox1.Width,
                   Form32.PictureBox1.Height)
            canvas11.Dispose()
        End If

        g2.InterpolationMode = InterpolationMode.HighQualityBicubic
        ' Each cell is drawn 110×30, which overlaps the 25-pixel row pitch a little.
        g2.DrawImage(canvas1, (monsux - 1) * 150, (monsuy - 1) * 25, 110, 30)
        Form32.PictureBox1.Image = canvasall
        g2.Dispose()
        canvas1.Dispose()


    End Sub

    ''' <summary>
    ''' Prompt panel: enter the answer and click to mark it.
    ''' </summary>
    Public Sub kaitomae()
        Dim canvas5 As Bitmap = New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(canvas5)


        Dim font As New Font("MS ゴシック", 20)
        g.FillRectangle(Brushes.PaleTurquoise, 0, 0, 170, 124)
        g.DrawString("答えを入れ", font, Brushes.SlateGray, 13, 25)
        g.DrawString("解答クリック", font, Brushes.DimGray, 10, 65)
        g.Dispose()

        font.Dispose()

        PictureBox3.Image = canvas5
    End Sub

    ''' <summary>
    ''' Panel shown after a correct answer.
    ''' </summary>
    Public Sub kaitogosei()
        Dim canvas5 As Bitmap = New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(canvas5)

        Dim font As New Font("MS ゴシック", 40, FontStyle.Bold)
        g.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)
        g.DrawString("正解", font, Brushes.Violet, 16, 36)
        g.Dispose()

        font.Dispose()

        PictureBox3.Image = canvas5
    End Sub

    ''' <summary>
    ''' Panel shown after a wrong answer.
    ''' </summary>
    Public Sub kaitogomati()
        Dim canvas5 As Bitmap = New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(canvas5)

        Dim font As New Font("MS ゴシック", 30)

        g.FillEllipse(Brushes.Yellow, 0, 0, 170, 124)
        g.FillRectangle(Brushes.Yellow, 10, 10, 150, 104)
        g.DrawString("間違い", font, Brushes.Gray, 16, 39)
        g.Dispose()

        font.Dispose()

        PictureBox3.Image = canvas5
    End Sub

    ''' <summary>
    ''' Panel that asks the user to click for the next problem.
    ''' </summary>
    Public Sub tokikata()
        Dim canvas5 As Bitmap = New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(canvas5)

        Dim font As New Font("MS ゴシック", 20)
        g.FillRectangle(Brushes.Moccasin, 0, 0, 170, 124)
        g.DrawString("次の問題を", font, Brushes.SlateGray, 13, 25)
        g.DrawString("　クリック", font, Brushes.DimGray, 20, 65)
        g.Dispose()

        font.Dispose()

        PictureBox3.Image = canvas5
    End Sub

    ''' <summary>
    ''' Redraws the current slot with the marked image, over the unmarked copy monde drew there.
    ''' </summary>
    Public Sub reportmondai()
        If kirokuhyouji = True Then
            Form32.Show()
        End If
        monsuy = monsu Mod 20

        If monsuy = 0 Then
            monsuy = 20
        End If
        monsux = Math.Ceiling(monsu / 20)


        Dim canvas1 As Bitmap = New Bitmap(PictureBox1.Image)
        Dim g2 As Graphics = Graphics.FromImage(canvasall)
        If Form32.PictureBox1.Image IsNot Nothing Then
            Dim canvas11 As Bitmap = New Bitmap(Form32.PictureBox1.Image)
            g2.DrawImage(canvas11, 0, 0, Form32.PictureBox1.Width,
                   Form32.PictureBox1.Height)
            canvas11.Dispose()
        End If
        g2.InterpolationMode = InterpolationMode.HighQualityBicubic
        g2.DrawImage(canvas1, (monsux - 1) * 150, (monsuy - 1) * 25, 110, 30)
        Form32.PictureBox1.Image = canvasall
        g2.Dispose()
        canvas1.Dispose()

        ' Advances to the next slot; after slot 100 it wraps to 1, so a fifth full column is
        ' followed by overwriting from the top-left cell.
        monsu = monsu + 1

        If monsu = 101 Then monsu = 1

    End Sub

    Public Sub kurikaito()

        ' Assumes the answer will be marked; the invalid-input branch below reverses this.
        Button2.Hide()
        Button1.Show()

        Dim canvas1 As Bitmap = New Bitmap(PictureBox1.Image)

        Dim g As Graphics = Graphics.FromImage(canvas1)

        Dim font As New Font("ＭＳ ゴシック", 40)

        ' Empty or non-numeric input changes no count and keeps Button2 showing and han set, so the
        ' answer can be typed and marked again.
        If TextBox5.Text = "" OrElse Not IsNumeric(TextBox5.Text) Then
            Button1.Hide()
            Button2.Show()
            han = True
        Else

            ' The typed text is compared as a number, so "+7" matches 7.
            If kota1 = TextBox5.Text Then
                ' The colour band and the typed text are drawn at x = 310 on the copied problem
                ' image, to the right of the problem.
                g.FillRectangle(Brushes.LightCyan, 310, 10, 365, 60)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Int32.Parse(Label8.Text) + 1).ToString()
            Else
                g.FillRectangle(Brushes.Yellow, 310, 10, 365, 60)
                kaitogomati()
                Label2.Text = (Int32.Parse(Label2.Text) + 1).ToString()
                ' On a wrong answer, the hint form opens automatically only when CheckBox1 is
                ' ticked.
                If CheckBox1.Checked Then
                    Form33.Show()
                    Form33.Focus()
                End If

            End If
            ' Percentage of shown problems answered correctly, using floating division: 2 correct
            ' out of 3 shown gives 66.66….
            Label10.Text = ((Int32.Parse(Label8.Text) * 100) / Int32.Parse(Label6.Text)).ToString()
            g.DrawString(TextBox5.Text, font, Brushes.Black, 310, 15)
            ' Marks the problem as answered, so Button1 does not count its slot as skipped.
            kaitohan = True
            han = False

            PictureBox1.Image = canvas1
            PictureBox1.BringToFront()
            ' Must run after PictureBox1 holds the marked image, because it copies that image into
            ' the record.
            reportmondai()
        End If
        g.Dispose()
        font.Dispose()

    End Sub

    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' han is set when a problem is shown and cleared once it is marked or its hint is
            ' opened, so Enter cannot mark the same problem twice.
            If Not han Then
                ' After marking, Enter moves focus to Button1 for the next problem.
                Button1.Focus()
            Else
                han = False
                kurikaito()

            End If

        End If
    End Sub

    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        ' Lets through only digits, backspace, "+" and "-"; kurikaito still rejects text such as a
        ' lone "-" through IsNumeric.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
                   e.KeyChar <> ControlChars.Back AndAlso
                   e.KeyChar <> "+"c AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub Form31_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Closing this form also closes the other forms it or the menu may have opened.
        Form32.Close()
        Form33.Close()
        Form36.Close()
        Form37.Close()

        Form24.Close()
        Form25.Close()
        Form23.Close()
        Form27.Close()
        Form28.Close()
        Form29.Close()
        Form26.Close()
        Form30.Close()
    End Sub

    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown
        ' Enter on Button1 marks the answer while the problem is still open to marking.
        If e.KeyCode = Keys.Enter And han Then kurikaito()
    End Sub
End Class

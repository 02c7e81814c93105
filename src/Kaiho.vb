''' <summary>
''' The worked solutions (解き方) that Form13, Form33, Form43 and Form53 show, one step a line,
''' the last line the answer that the drill marks right.
''' </summary>
Module Kaiho
    ''' <summary>
    ''' Both fractions over the product of the denominators, their sum, then the reduced answer
    ''' (kotafu, kota1, kota2), a whole number written as one: "-3/4 + 1/6", "= -18/24 + 4/24",
    ''' "= -14/24", "= -7/12" (the sum once where it is already reduced). With shosu the second term
    ''' is first written as a decimal.
    ''' </summary>
    Function bunsu(fugofa As Integer, f1 As Integer, f2 As Integer, fugoba As Integer, b1 As Integer, b2 As Integer,
                   kotafu As Integer, kota1 As Integer, kota2 As Integer, Optional shosu As Boolean = False) As String
        Dim bunbo As Integer = f2 * b2
        Dim fugof As String = If(fugofa < 0, "-", "")
        Dim fugob As String = If(fugoba < 0, " - ", " + ")
        Dim shiki As String = fugof & f1 & "/" & f2 & fugob
        Dim wa As String = "= " & (fugofa * f1 * b2 + fugoba * b1 * f2) & "/" & bunbo
        Dim kotae As String = "= " & If(kotafu < 0, "-", "") & kota1 & If(kota2 = 1, "", "/" & kota2)
        Return If(shosu, shiki & (b1 / b2).ToString & vbLf & "= ", "") & shiki & b1 & "/" & b2 & vbLf &
            "= " & fugof & (f1 * b2) & "/" & bunbo & fugob & (b1 * f2) & "/" & bunbo & vbLf &
            If(wa = kotae, kotae, wa & vbLf & kotae)
    End Function

    ''' <summary>
    ''' a + b for two signed terms, each written as its value / waru: "= (-12) + (+5)", then with
    ''' signs that differ the larger size less the smaller with the larger's sign, "= -(12 - 5)",
    ''' or with the same signs the sizes added with their sign, then the sum, "= -7".
    ''' </summary>
    Function kou(a As Integer, b As Integer, waru As Integer) As String
        Dim ookii As Integer = a
        Dim chiisai As Integer = b
        If (a < 0) <> (b < 0) And Math.Abs(b) > Math.Abs(a) Then
            ookii = b
            chiisai = a
        End If
        Return "= (" & fugou(a) & ookisa(a, waru) & ") + (" & fugou(b) & ookisa(b, waru) & ")" & vbLf &
            "= " & fugou(ookii) & "(" & ookisa(ookii, waru) & If((a < 0) = (b < 0), " + ", " - ") &
            ookisa(chiisai, waru) & ")" & vbLf &
            "= " & ((a + b) / waru).ToString
    End Function

    Private Function fugou(x As Integer) As String
        Return If(x < 0, "-", "+")
    End Function

    ''' <summary>The size of x / waru, written as the drills write their numbers.</summary>
    Private Function ookisa(x As Integer, waru As Integer) As String
        Return (Math.Abs(x) / waru).ToString
    End Function
End Module

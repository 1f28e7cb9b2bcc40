''' <summary>
''' A keypad calculator that builds numbers as text in AnswerBox and keeps pending arithmetic in
''' fields. Digit buttons and numpad keys append characters to the box. An operator converts the
''' text to num1, clears the box and stores a letter code in sign; Equals converts the new text to
''' num2 and applies that code. Further routines convert between roll counts and areas using a
''' per-roll area of 15.07 or 10. Every routine ends by selecting LogoPic, because only LogoPic's
''' KeyDown is handled, so focus must return there for keys to keep working.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Holds "A", "S", "T" or "D" from the operator routines, or Nothing after Clear; Equals
    ''' changes nothing unless it matches one of these.
    ''' </summary>
    Private sign As Char
    ''' <summary>
    ''' Decimal, so division keeps many places: 1 / 3 shows 0.3333333333333333333333333333.
    ''' </summary>
    Dim num1, num2, total As Decimal
    ''' <summary>
    ''' RollArea is not set by UnderlayOut itself; the calling handler must assign it first, because
    ''' UnderlayOut divides by it.
    ''' </summary>
    Dim RollArea, RoomArea, RoomExtra As Single
    ''' <summary>
    ''' Whole rolls only: the floored quotient is stored here, and the remainder is expressed
    ''' separately as NoOfExtra.
    ''' </summary>
    Dim NoOfRolls As Int32
    Dim NoOfExtra As Single

#Region " Form / Button Functions "

    ''' <summary>
    ''' The button handlers call the same routines as Form1_Keys, so mouse and keyboard input behave
    ''' the same.
    ''' </summary>
    Private Sub Button0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button0.Click
        Zero()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        One()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Two()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Three()
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Four()
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Five()
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Six()
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Seven()
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Eight()
    End Sub
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Nine()
    End Sub
    Private Sub ButtonDot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDot.Click
        Dot()
    End Sub
    Private Sub ButtonTimes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTimes.Click
        Multiply()
    End Sub
    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        Add()
    End Sub
    Private Sub ButtonDiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDiv.Click
        Divide()
    End Sub
    Private Sub ButtonSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSub.Click
        Subtract()
    End Sub
    Private Sub ButtonEquals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEquals.Click
        Equals()
    End Sub
    Private Sub ButtonC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonC.Click
        Clear()
    End Sub
    Private Sub ButtonRoot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRoot.Click
        Root()
    End Sub
    Private Sub ButtonSquare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSquare.Click
        Square()
    End Sub
    Private Sub ButtonUnderlayOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUnderlayOut.Click
        ' 15.07 matches the multiplier in UnderlayIn, so the two routines convert in opposite
        ' directions for the same roll size.
        RollArea = 15.07
        UnderlayOut()
    End Sub
    Private Sub UnderlayOutNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonUnderlayOutNew.Click
        RollArea = 10
        UnderlayOut()
    End Sub
    Private Sub ButtonUnderlayIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUnderlayIn.Click
        UnderlayIn()
    End Sub
    Private Sub ButtonUnderlayInNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUnderlayInNew.Click
        UnderlayInNew()
    End Sub
    ''' <summary>
    ''' Wired only to LogoPic.KeyDown, so key presses arrive here only while LogoPic has focus.
    ''' </summary>
    Private Sub Form1_Keys(ByVal sender As Object, ByVal e As KeyEventArgs) Handles LogoPic.KeyDown
        If e.KeyCode = Keys.NumPad0 Then
            Zero()
        ElseIf e.KeyCode = Keys.NumPad1 Then
            One()
        ElseIf e.KeyCode = Keys.NumPad2 Then
            Two()
        ElseIf e.KeyCode = Keys.NumPad3 Then
            Three()
        ElseIf e.KeyCode = Keys.NumPad4 Then
            Four()
        ElseIf e.KeyCode = Keys.NumPad5 Then
            Five()
        ElseIf e.KeyCode = Keys.NumPad6 Then
            Six()
        ElseIf e.KeyCode = Keys.NumPad7 Then
            Seven()
        ElseIf e.KeyCode = Keys.NumPad8 Then
            Eight()
        ElseIf e.KeyCode = Keys.NumPad9 Then
            Nine()
        ElseIf e.KeyCode = Keys.Decimal Then
            Dot()
        ElseIf e.KeyCode = Keys.U Then
            ' Goes through the button handler so RollArea is set to 15.07 before UnderlayOut runs.
            ' No key sets it to 10.
            ButtonUnderlayOut_Click(sender, e)
        ElseIf e.KeyCode = Keys.R Then
            UnderlayIn()
        ElseIf e.KeyCode = Keys.C Then
            Clear()
        ElseIf e.KeyCode = Keys.Add Then
            Add()
        ElseIf e.KeyCode = Keys.Multiply Then
            Multiply()
        ElseIf e.KeyCode = Keys.Subtract Then
            Subtract()
        ElseIf e.KeyCode = Keys.Divide Then
            Divide()
        ElseIf e.KeyCode = Keys.Enter Then
            Equals()
        End If
    End Sub
#End Region

#Region " Functions "

    Sub Zero()
        ' String concatenation builds the number one digit at a time: "12" & 3 gives "123".
        ' Leading zeros are kept in the text.
        AnswerBox.Text = AnswerBox.Text & 0
        LogoPic.Select()
    End Sub
    Sub One()
        AnswerBox.Text = AnswerBox.Text & 1
        LogoPic.Select()
    End Sub
    Sub Two()
        AnswerBox.Text = AnswerBox.Text & 2
        LogoPic.Select()
    End Sub
    Sub Three()
        AnswerBox.Text = AnswerBox.Text & 3
        LogoPic.Select()
    End Sub
    Sub Four()
        AnswerBox.Text = AnswerBox.Text & 4
        LogoPic.Select()
    End Sub
    Sub Five()
        AnswerBox.Text = AnswerBox.Text & 5
        LogoPic.Select()
    End Sub
    Sub Six()
        AnswerBox.Text = AnswerBox.Text & 6
        LogoPic.Select()
    End Sub
    Sub Seven()
        AnswerBox.Text = AnswerBox.Text & 7
        LogoPic.Select()
    End Sub
    Sub Eight()
        AnswerBox.Text = AnswerBox.Text & 8
        LogoPic.Select()
    End Sub
    Sub Nine()
        AnswerBox.Text = AnswerBox.Text & 9
        LogoPic.Select()
    End Sub
    Sub Dot()
        AnswerBox.Text = AnswerBox.Text & "."
        LogoPic.Select()
    End Sub
    Sub Add()
        Try
            ' Implicit conversion from text to Decimal. Empty text, or text such as "Error" or
            ' "30.14m²", throws, and the catch shows "Error" while sign keeps its earlier value.
            num1 = AnswerBox.Text
            AnswerBox.Text = ""
            sign = "A"
            AnswerBox.Select()
        Catch
            AnswerBox.Text = "Error"
        End Try
        LogoPic.Select()
    End Sub
    Sub Subtract()
        Try
            num1 = AnswerBox.Text
            AnswerBox.Text = ""
            sign = "S"
            AnswerBox.Select()
        Catch
            AnswerBox.Text = "Error"
        End Try
        LogoPic.Select()
    End Sub
    Sub Multiply()
        Try
            num1 = AnswerBox.Text
            AnswerBox.Text = ""
            sign = "T"
            AnswerBox.Select()
        Catch
            AnswerBox.Text = "Error"
        End Try
        LogoPic.Select()
    End Sub
    Sub Divide()
        Try
            num1 = AnswerBox.Text
            AnswerBox.Text = ""
            sign = "D"
            AnswerBox.Select()
        Catch
            AnswerBox.Text = "Error"
        End Try
        LogoPic.Select()
    End Sub
    Sub Root()
        Try
            ' Math.Sqrt works on Double. A negative value returns NaN rather than throwing, so the
            ' box shows "NaN" instead of "Error".
            AnswerBox.Text = Math.Sqrt(AnswerBox.Text)
        Catch
            AnswerBox.Text = "Error"
        End Try
        LogoPic.Select()
    End Sub
    Sub Square()
        Try
            ' Both operands are strings, so each is converted to Double first: "3" * "3" gives 9.
            AnswerBox.Text = AnswerBox.Text * AnswerBox.Text
        Catch
            AnswerBox.Text = "Error"
        End Try
        LogoPic.Select()
    End Sub
    Sub Equals()
        Try
            ' num1 is not changed here, so pressing Equals again repeats the operator with the
            ' last result as num2. For example, after 2 + 3 = shows 5, another = computes 2 + 5 =
            ' 7.
            num2 = AnswerBox.Text
            If sign = "T" Then
                total = num1 * num2
                AnswerBox.Text = total
            ElseIf sign = "A" Then
                total = num1 + num2
                AnswerBox.Text = total
            ElseIf sign = "D" Then
                ' Tested first because Decimal division by zero throws. The result matches the
                ' catch, but no exception is raised.
                If num2 = 0 Then
                    AnswerBox.Text = "Error"
                Else
                    total = num1 / num2
                    AnswerBox.Text = total
                End If
            ElseIf sign = "S" Then
                total = num1 - num2
                AnswerBox.Text = total
            End If
        Catch
            AnswerBox.Text = "Error"
        End Try
        LogoPic.Select()
    End Sub
    Sub Clear()
        num1 = 0
        num2 = 0
        total = 0
        ' With sign cleared, Equals leaves the box unchanged until a new operator is chosen.
        sign = Nothing
        AnswerBox.Text = ""
        LogoPic.Select()
    End Sub
    Sub UnderlayIn()
        Try
            ' Converts a roll count to an area: 2 becomes "30.14m²". Because of the appended unit,
            ' the box can't feed another operator without first pressing C.
            AnswerBox.Text = AnswerBox.Text * 15.07
            AnswerBox.Text = AnswerBox.Text & "m²"
        Catch
            AnswerBox.Text = "Error"
        End Try
        LogoPic.Select()
    End Sub
    Sub UnderlayInNew()
        Try
            AnswerBox.Text = AnswerBox.Text * 10
            AnswerBox.Text = AnswerBox.Text & "m²"
        Catch
            AnswerBox.Text = "Error"
        End Try
        LogoPic.Select()
    End Sub
    Sub UnderlayOut()
        Try
            RoomArea = AnswerBox.Text
            ' Math.Floor returns a Double that is narrowed to Int32. Example with RollArea 15.07
            ' and RoomArea 40: 40 / 15.07 ≈ 2.65, which floors to 2 rolls; 40 − 30.14 = 9.86
            ' remains, and 9.86 / 1.37 ≈ 7.197.
            NoOfRolls = Math.Floor(RoomArea / RollArea)
            RoomExtra = RoomArea - (NoOfRolls * RollArea)
            NoOfExtra = RoomExtra / 1.37
            AnswerBox.Text = "Rolls: " & NoOfRolls & ", Lin Metres: "
            ' Looks for a decimal point as the third character, meaning two whole digits. 12.345
            ' is cut to four characters, "12.3"; 7.197 is cut to three, "7.1". Both keep one
            ' decimal place by truncation, not rounding. For 40 the box shows "2 Rolls, 7.1 Lin
            ' Metres".
            If Mid(NoOfExtra.ToString, 3, 1) = "." Then
                AnswerBox.Text = NoOfRolls & " Rolls, " & Mid(NoOfExtra.ToString, 1, 4) & " Lin Metres"
            Else
                AnswerBox.Text = NoOfRolls & " Rolls, " & Mid(NoOfExtra.ToString, 1, 3) & " Lin Metres"
            End If
        Catch
            AnswerBox.Text = "Error"
        End Try
        LogoPic.Select()
    End Sub
#End Region

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Gives LogoPic focus at start-up so numpad keys work before any button is clicked.
        LogoPic.Select()
    End Sub
End Class

''' <summary>
''' Drives a shown Form1 through its buttons and through LogoPic's KeyDown, as a user would.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each xUnit test gets its own class instance, so every test starts with a new Form1 that the
    ''' constructor shows and Dispose closes.
    ''' </summary>
    Private ReadOnly Calc As New Form1

    Public Sub New()
        ' The form is shown because PerformClick raises Click only when a button can be selected,
        ' which needs it visible.
        Calc.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Calc.Close()
    End Sub

    ''' <summary>
    ''' Clicks the buttons in the given order and reads the display once, after the last click.
    ''' </summary>
    Private Function Press(ByVal ParamArray buttons() As Button) As String
        For Each b As Button In buttons
            b.PerformClick()
        Next
        Return Calc.AnswerBox.Text
    End Function

    Private Function Key(ByVal ParamArray codes() As Keys) As String
        ' OnKeyDown is protected, so it is fetched by reflection; invoking it on LogoPic runs
        ' LogoPic's KeyDown handling without real keyboard focus.
        Dim onKeyDown = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each code As Keys In codes
            onKeyDown.Invoke(Calc.LogoPic, New Object() {New KeyEventArgs(code)})
        Next
        Return Calc.AnswerBox.Text
    End Function

    <Fact>
    Public Sub DigitsAndDotAreAppended()
        With Calc
            Assert.Equal("0123456789.", Press(.Button0, .Button1, .Button2, .Button3, .Button4, .Button5, .Button6, .Button7, .Button8, .Button9, .ButtonDot))
        End With
    End Sub

    <Fact>
    Public Sub OperatorsThenEquals()
        With Calc
            ' 1.5 entered, then Add, then 2, so Equals shows 1.5 + 2 = 3.5.
            Assert.Equal("3.5", Press(.Button1, .ButtonDot, .Button5, .ButtonAdd, .Button2, .ButtonEquals))
            Assert.Equal("5", Press(.ButtonC, .Button9, .ButtonSub, .Button4, .ButtonEquals))
            Assert.Equal("42", Press(.ButtonC, .Button6, .ButtonTimes, .Button7, .ButtonEquals))
            Assert.Equal("2.5", Press(.ButtonC, .Button5, .ButtonDiv, .Button2, .ButtonEquals))
        End With
    End Sub

    <Fact>
    Public Sub TextThatCannotBeConvertedOrZeroDivisorGivesError()
        With Calc
            ' Each case checks one failure path: a zero divisor, Equals with no second operand,
            ' and below, an operator or function applied to the "Error" text left by the previous
            ' line.
            Assert.Equal("Error", Press(.Button8, .ButtonDiv, .Button0, .ButtonEquals))
            Assert.Equal("Error", Press(.ButtonC, .Button3, .ButtonAdd, .ButtonEquals))
            Assert.Equal("Error", Press(.ButtonTimes))
            Assert.Equal("Error", Press(.ButtonRoot))
            ' "1.." cannot be converted to a number, so Square fails.
            Assert.Equal("Error", Press(.ButtonC, .Button1, .ButtonDot, .ButtonDot, .ButtonSquare))
            ' After Clear the display is empty, which must also give Error.
            Assert.Equal("Error", Press(.ButtonC, .ButtonUnderlayIn))
        End With
    End Sub

    <Fact>
    Public Sub RootSquareAndClear()
        With Calc
            Assert.Equal("4", Press(.Button1, .Button6, .ButtonRoot))
            Assert.Equal("2.25", Press(.ButtonC, .Button1, .ButtonDot, .Button5, .ButtonSquare))
            Assert.Equal("", Press(.ButtonC))
        End With
    End Sub

    <Fact>
    Public Sub UnderlayDispatchedAndDelivered()
        With Calc
            Assert.Equal("2 Rolls, 7.1 Lin Metres", Press(.Button4, .Button0, .ButtonUnderlayOut))
            Assert.Equal("2 Rolls, 3.6 Lin Metres", Press(.ButtonC, .Button2, .Button5, .ButtonUnderlayOutNew))
            Assert.Equal("30.14m²", Press(.ButtonC, .Button2, .ButtonUnderlayIn))
            Assert.Equal("30m²", Press(.ButtonC, .Button3, .ButtonUnderlayInNew))
        End With
    End Sub

    <Fact>
    Public Sub UnderlayDispatchedOnTextOrRollsThatCannotBeConvertedGivesError()
        With Calc
            ' Starts from a valid dispatch result, so each later Error comes from the entered
            ' text.
            Press(.Button4, .Button0, .ButtonUnderlayOut)
            ' The entries are empty text, the error text, an area result and an overlong number;
            ' each goes through both dispatch buttons and the U key.
            For Each entry As String In New String() {"", "Error", "30.14m²", "99999999999999"}
                .AnswerBox.Text = entry
                Assert.Equal("Error", Press(.ButtonUnderlayOut))
                ' After a click, LogoPic must be the active control so that later keys reach it.
                Assert.Same(.LogoPic, .ActiveControl)
                .AnswerBox.Text = entry
                Assert.Equal("Error", Press(.ButtonUnderlayOutNew))
                .AnswerBox.Text = entry
                Assert.Equal("Error", Key(Keys.U))
            Next
        End With
    End Sub

    <Fact>
    Public Sub KeysOfForm1Keys()
        ' Number pad keys are expected to append the same text as the digit and dot buttons.
        Assert.Equal("0123456789.", Key(Keys.NumPad0, Keys.NumPad1, Keys.NumPad2, Keys.NumPad3, Keys.NumPad4, Keys.NumPad5, Keys.NumPad6, Keys.NumPad7, Keys.NumPad8, Keys.NumPad9, Keys.Decimal))
        ' C clears and Enter acts as Equals: 5 + 7 = 12.
        Assert.Equal("12", Key(Keys.C, Keys.NumPad5, Keys.Add, Keys.NumPad7, Keys.Enter))
        Assert.Equal("5", Key(Keys.C, Keys.NumPad9, Keys.Subtract, Keys.NumPad4, Keys.Enter))
        Assert.Equal("42", Key(Keys.C, Keys.NumPad6, Keys.Multiply, Keys.NumPad7, Keys.Enter))
        Assert.Equal("4", Key(Keys.C, Keys.NumPad8, Keys.Divide, Keys.NumPad2, Keys.Enter))
        ' R is expected to give the same result as ButtonUnderlayIn for 2.
        Assert.Equal("30.14m²", Key(Keys.C, Keys.NumPad2, Keys.R))
        Assert.Equal("2 Rolls, 7.1 Lin Metres", Key(Keys.C, Keys.NumPad4, Keys.NumPad0, Keys.U))
        ' Clicking the New dispatch button must not change what U does afterwards.
        Calc.ButtonUnderlayOutNew.PerformClick()
        Assert.Equal("2 Rolls, 7.1 Lin Metres", Key(Keys.C, Keys.NumPad4, Keys.NumPad0, Keys.U))
    End Sub
End Class

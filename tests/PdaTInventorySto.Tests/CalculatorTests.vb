Imports PdaTInventorySto

''' <summary>
''' xUnit runs the tests of one collection one at a time, so these tests never overlap with others
''' in the "Program" collection while they share open forms and the settings file.
''' </summary>
<Collection("Program")>
Public Class CalculatorTests
    ''' <summary>The keypad's cells, row by row, as a user reads them.</summary>
    Private Shared ReadOnly Cells As String() = {
        "sin", "cos", "tan", "ln", "log", "back",
        "pi", "x^y", "x3", "N+", "N!", "Mod",
        "MC", "MR", "7", "8", "9", "/",
        "M+", "sqrt", "4", "5", "6", "*",
        "1/x", "+/-", "1", "2", "3", "-",
        "CE", "C", "0", ".", "=", "+"}

    ''' <summary>
    ''' The menu click opens the calculator, and Last picks the newest open SmartCalculate because
    ''' OpenForms lists forms in the order they opened; Last throws when none is open.
    ''' </summary>
    Private Shared Function OpenCalculator(ByVal main As smartesalemain) As SmartCalculate
        main.MenuItem8.PerformClick()
        Return Application.OpenForms.OfType(Of SmartCalculate)().Last()
    End Function

    ''' <summary>Clicks the keys in the middle of their cells; a key name may hold several digits.</summary>
    Private Shared Function Press(ByVal calc As SmartCalculate, ParamArray keys As String()) As String
        For Each key As String In keys
            ' A name found in Cells is pressed whole; any other name is split into characters, so
            ' "12" presses "1" then "2" and "0.5" presses "0", ".", "5".
            For Each name As String In If(Array.IndexOf(Cells, key) >= 0, {key}, key.Select(Function(c) c.ToString()))
                Dim cell As Integer = Array.IndexOf(Cells, name)
                ' Columns are 40 px wide and rows 256/6 px tall, offset 10 px into the cell; for
                ' "=" at index 34 this gives x = 4*40+10 = 170 and y = CInt(5*256/6)+10 = 223.
                Tap(calc.PictureBox1, "OnMouseUp", (cell Mod 6) * 40 + 10, CInt((cell \ 6) * 256 / 6) + 10)
            Next
        Next
        ' Label1 is the calculator's display, read after the last tap.
        Return calc.Label1.Text
    End Function

    ''' <summary>The control that has the keyboard focus, where typed keys go; Nothing when none has.</summary>
    Private Shared Function FocusedIn(ByVal parent As Control) As Control
        ' The search is depth-first and returns the first focused control it meets.
        If parent.Focused Then Return parent
        For Each child As Control In parent.Controls
            Dim found As Control = FocusedIn(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub ArithmeticChainsLeftToRightWithClearAndEditKeys()
        Using main As smartesalemain = StartMain()
            Dim calc As SmartCalculate = OpenCalculator(main)
            Assert.Equal("0", calc.Label1.Text)
            ' Pressing an operator evaluates the pending one, so 12+3 shows 15.0 before "*" takes
            ' effect.
            Assert.Equal("15.0", Press(calc, "12", "+", "3", "*"))
            Assert.Equal("30.0", Press(calc, "2", "="))
            ' Keys chain left to right without precedence: (2+3)*4 gives 20, not 14.
            Assert.Equal("20.0", Press(calc, "C", "2", "+", "3", "*", "4", "="))
            Assert.Equal("-1.0", Press(calc, "C", "2", "-", "3", "="))
            Assert.Equal("1.0", Press(calc, "C", "7", "Mod", "3", "="))
            Assert.Equal("8.0", Press(calc, "C", "2", "x^y", "3", "="))
            Assert.Equal("2.0", Press(calc, "C", "4", "x^y", "0.5", "="))
            Assert.Equal("4.5", Press(calc, "C", "9", "/", "2", "="))
            ' The right edge of "/" and the lower edge of "=" are still those keys.
            Press(calc, "C", "8")
            Tap(calc.PictureBox1, "OnMouseUp", calc.PictureBox1.Width - 1, calc.PictureBox1.Height \ 2 - 30)
            Press(calc, "2")
            ' The tap at the bottom edge in the "=" column completes 8/2 with no message box.
            Assert.Empty(Messages(Sub() Tap(calc.PictureBox1, "OnMouseUp", 170, calc.PictureBox1.Height - 1)))
            Assert.Equal("4.0", calc.Label1.Text)
            ' "back" drops the last digit, and backing past the last one leaves "0".
            Assert.Equal("12", Press(calc, "C", "123", "back"))
            Assert.Equal("0", Press(calc, "back", "back"))
            ' CE clears only the entry 3, so 5+4 gives 9.0.
            Assert.Equal("9.0", Press(calc, "5", "+", "3", "CE", "4", "="))
            Assert.Equal("-5", Press(calc, "C", "5", "+/-"))
            Assert.Equal("5", Press(calc, "+/-"))
            Assert.Equal("0.5", Press(calc, "C", ".", "5"))
            Raise(calc.Label3, "OnKeyPress", New KeyPressEventArgs("7"c))
            ' A typed digit is appended to the display and a non-digit key is ignored, giving
            ' 0.57.
            Raise(calc.Label3, "OnKeyPress", New KeyPressEventArgs("x"c))
            Assert.Equal("0.57", calc.Label1.Text)
            Press(calc, "+")
            ' After an operator, the first typed digit starts a new entry instead of appending.
            Raise(calc.Label3, "OnKeyPress", New KeyPressEventArgs("3"c))
            Assert.Equal("3", calc.Label1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MemoryAddsRecallsAndClears()
        Using main As smartesalemain = StartMain()
            Dim calc As SmartCalculate = OpenCalculator(main)
            Assert.Equal("20.0", Press(calc, "4", "*", "5", "M+"))
            ' MR replaces the display with the stored 20.0 while 7 is pending.
            Assert.Equal("20.0", Press(calc, "3", "+", "4", "*", "MR"))
            ' M+ adds the displayed 4 to the stored 20, so MR shows 24.
            Assert.Equal("24.0", Press(calc, "4", "*", "M+", "MR"))
            Assert.Equal("0.0", Press(calc, "MC", "MR"))
            ' After 6 M+ and C, MR still shows 0.0.
            Assert.Equal("0.0", Press(calc, "6", "M+", "C", "MR"))
        End Using
    End Sub

    <Fact>
    Public Sub FunctionKeysFollowTheDecimalModeAndReportFailures()
        Using main As smartesalemain = StartMain()
            Dim calc As SmartCalculate = OpenCalculator(main)
            ' Trig keys take degrees, and results are rounded to one decimal here: sin 30.4° is
            ' about 0.506 and shows 0.5, and ln 0.5 is about -0.693 and shows -0.7.
            Assert.Equal("0.5", Press(calc, "30", "sin"))
            Assert.Equal("0.5", Press(calc, "60", "cos"))
            Assert.Equal("1.0", Press(calc, "45", "tan"))
            Assert.Equal("2.0", Press(calc, "100", "log"))
            Assert.Equal("0.0", Press(calc, "1", "ln"))
            Assert.Equal("0.5", Press(calc, "30.4", "sin"))
            Assert.Equal("-0.7", Press(calc, "0.5", "ln"))
            ' With this decimal item chosen, results show without forced decimals, so sqrt 16
            ' shows "4".
            calc.MenuItem8.PerformClick()
            Assert.Equal("4", Press(calc, "16", "sqrt"))
            Assert.Equal("0.25", Press(calc, "4", "1/x"))
            Assert.Equal("8", Press(calc, "2", "x3"))
            Assert.Equal("15", Press(calc, "5", "N+"))
            Assert.Equal("120", Press(calc, "5", "N!"))
            Assert.Equal("3.1415926535898", Press(calc, "pi"))
            ' A digit pressed after a result is appended to the shown text.
            Assert.Equal("3.14159265358982", Press(calc, "2"))
            ' 20! is about 2.43E+18 and shows in exponent form.
            Assert.Equal("2.4329020081E+18", Press(calc, "C", "20", "N!"))
            ' N+ on that value reports this exact message instead of a result.
            Assert.Equal({"Error:Cannot computing"}, Messages(Sub() Press(calc, "N+")))
            Press(calc, "C")
            ' The typed key goes to the focused control, or to the form when no control has focus.
            Raise(If(FocusedIn(calc), calc), "OnKeyPress", New KeyPressEventArgs("7"c))
            Assert.Equal("7", calc.Label1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DecimalPlacesAndGroupingAreKeptByDone()
        Using main As smartesalemain = StartMain()
            Dim calc As SmartCalculate = OpenCalculator(main)
            ' The settings file starts at "15" and reads "21" once MenuItem5 and grouping are
            ' saved.
            Assert.Equal("15", File.ReadAllText("CalculateSelectdot.txt").Trim())
            Assert.True(calc.MenuItem4.Checked)
            Assert.False(calc.MenuItem9.Checked)
            calc.MenuItem5.PerformClick()
            calc.MenuItem9.PerformClick()
            ' The decimal items are exclusive, so choosing MenuItem5 unchecks MenuItem4.
            Assert.Equal({False, False, True, False, False, False}, {calc.MenuItem3, calc.MenuItem4, calc.MenuItem5, calc.MenuItem6, calc.MenuItem7, calc.MenuItem8}.Select(Function(m) m.Checked))
            ' MenuItem5 gives two decimals and MenuItem9 thousands grouping.
            Assert.Equal("1,234.00", Press(calc, "1234", "*", "1", "="))
            calc.MenuItem1.PerformClick()
            Assert.True(calc.IsDisposed)
            Assert.Equal("21", File.ReadAllText("CalculateSelectdot.txt").Trim())
            ' A newly opened calculator restores both choices from the saved settings.
            calc = OpenCalculator(main)
            Assert.True(calc.MenuItem5.Checked)
            Assert.True(calc.MenuItem9.Checked)
            calc.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ReferenceShowsTheHelpHalfAndItsMenuReturns()
        Using main As smartesalemain = StartMain()
            Dim calc As SmartCalculate = OpenCalculator(main)
            calc.MenuItem10.PerformClick()
            Assert.Same(calc.MainMenu5, calc.Menu)
            ' The help half is shown by sliding Panel3 240 px left and swapping in MainMenu5.
            Assert.Equal(New System.Drawing.Point(-240, 0), calc.Panel3.Location)
            Assert.Equal("[5],[N+] 5+4+3+2+1 A:15", calc.Label4.Text)
            ' MenuItem14 puts back MainMenu1 and Panel3's place.
            calc.MenuItem14.PerformClick()
            Assert.Same(calc.MainMenu1, calc.Menu)
            Assert.Equal(New System.Drawing.Point(0, 34), calc.Panel3.Location)
            calc.Close()
        End Using
    End Sub
End Class

Imports Madly_calc_5._1
Imports Microsoft.WindowsCE.Forms

Public Class CalculatorTests
    Inherits PhoneTest

    ' Keypad cells by the names the calculator gives its keys (fD), as (column, row).
    Private Shared ReadOnly Keypad As New Dictionary(Of String, Point) From {
        {"c", New Point(0, 0)}, {"+-", New Point(1, 0)}, {"/", New Point(2, 0)}, {"*", New Point(3, 0)},
        {"7", New Point(0, 1)}, {"8", New Point(1, 1)}, {"9", New Point(2, 1)}, {"-", New Point(3, 1)},
        {"4", New Point(0, 2)}, {"5", New Point(1, 2)}, {"6", New Point(2, 2)}, {"+", New Point(3, 2)},
        {"1", New Point(0, 3)}, {"2", New Point(1, 3)}, {"3", New Point(2, 3)}, {"=", New Point(3, 3)},
        {"0", New Point(0, 4)}, {".", New Point(2, 4)}}

    ''' <summary>
    ''' Cells of Panel2, the extended panel, as (column, row) on the same four-by-five grid; row 0
    ''' holds no key here, and cells (1, 3) and (1, 4) are left out.
    ''' </summary>
    Private Shared ReadOnly Extended As New Dictionary(Of String, Point) From {
        {"and", New Point(0, 1)}, {"not", New Point(1, 1)}, {"xor", New Point(2, 1)}, {"or", New Point(3, 1)},
        {"In", New Point(0, 2)}, {"nCr", New Point(1, 2)}, {"nPr", New Point(2, 2)}, {"lg", New Point(3, 2)},
        {"Floor", New Point(0, 3)}, {"Ceil", New Point(2, 3)}, {"x!", New Point(3, 3)},
        {"Round", New Point(0, 4)}, {"PI", New Point(2, 4)}, {"E", New Point(3, 4)}}

    ''' <summary>Taps keys of the keypad or the extended panel, or the menu item named, in turn.</summary>
    Private Shared Sub Taps(f As Form1, keys As String)
        ' Names are split on single spaces, so numbers are written digit by digit, as "1 2" for
        ' 12; a name in neither table is taken as a menu item.
        For Each k As String In keys.Split(" "c)
            If Keypad.ContainsKey(k) Then
                TapKeypad(f.Panel1, Keypad(k).X, Keypad(k).Y)
            ElseIf Extended.ContainsKey(k) Then
                ' A Panel2 cell is a quarter of Panel2's width wide, while its row height is taken
                ' from Panel1, a fifth of Panel1's height.
                TapCell(f.Panel2, f.Panel2.Width / 4, f.Panel1.Height / 5, Extended(k).X, Extended(k).Y)
            Else
                Item(f, k).PerformClick()
            End If
        Next
    End Sub

    <Theory>
    <InlineData("1 2 + 3 0 =", "42")>
    <InlineData("7 / 2 =", "3.5")>
    <InlineData("9 - 1 2 =", "-3")>
    <InlineData("6 * 7 =", "42")>
    <InlineData("1 . 5 + 1 =", "2.5")>
    <InlineData("9 MenuItem3", "3")>
    <InlineData("2 MenuItem4 1 0 =", "1024")>
    <InlineData("7 MenuItem8 3 =", "1")>
    <InlineData("4 MenuItem9", "0.25")>
    <InlineData("0 MenuItem5", "0")>
    <InlineData("0 MenuItem6", "1")>
    <InlineData("0 MenuItem7", "0")>
    <InlineData("0 MenuItem12", "0")>
    <InlineData("0 MenuItem13", "1")>
    <InlineData("0 MenuItem14", "0")>
    <InlineData("1 / 0 =", "Infinity")>
    <InlineData("MenuItem3", "")>
    <InlineData("4 +- MenuItem3", "NaN")>
    <InlineData("9 MenuItem3 5", "5")>
    <InlineData("4 MenuItem9 5", "5")>
    <InlineData("+- MenuItem5", "-")>
    Public Sub KeypadAndMoreActionsMenuCompute(keys As String, shown As String)
        ' Worked cases: "2 MenuItem4 1 0 =" gives 2 to the 10th, 1024; "9 MenuItem3" gives 3 and
        ' "4 MenuItem9" gives 0.25. On an empty display MenuItem3 leaves it empty, the root of -4
        ' shows NaN, and a digit typed after such a one-key result starts a new number, so "9
        ' MenuItem3 5" shows 5.
        Dim f = Open(Of Form1)()
        Taps(f, keys)
        Assert.Equal(shown, f.displayText.Text)
    End Sub

    <Fact>
    Public Sub EqualsRoundsToTheRoundSetting()
        ' Round 2 rounds the result of = to two places: 2 / 3 = 0.666… shows as 0.67.
        Setting("Round", 2)
        Dim f = Open(Of Form1)()
        Taps(f, "2 / 3 =")
        Assert.Equal("0.67", f.displayText.Text)
    End Sub

    <Fact>
    Public Sub KeypadSignClearAndPointRules()
        Dim f = Open(Of Form1)()
        ' A lone sign can be typed, = leaves it, and a second +- removes it.
        Taps(f, "+-")
        Assert.Equal("-", f.displayText.Text)
        Taps(f, "=")
        Assert.Equal("-", f.displayText.Text)
        Taps(f, "+-")
        Assert.Equal("", f.displayText.Text)
        ' +- after 5 moves the sign in front, and the second point is refused, giving -5.2.
        Taps(f, "5 +- . 2 .")
        Assert.Equal("-5.2", f.displayText.Text)
        ' c clears the pending addition as well as the 1, so 4 = shows 4 and not -5.2 + 4; a digit
        ' after = then starts a new number.
        Taps(f, "+ 1 c 4 =")
        Assert.Equal("4", f.displayText.Text)
        Taps(f, "7")
        Assert.Equal("7", f.displayText.Text)
        ' A lone point is kept through + and =; +- on "-." leaves it as it is.
        Taps(f, "c . + =")
        Assert.Equal(".", f.displayText.Text)
        Taps(f, "c +- . +-")
        Assert.Equal("-.", f.displayText.Text)
    End Sub

    <Fact>
    Public Sub KeyboardTypesAndComputes()
        Dim f = Open(Of Form1)()
        ' An operator key completes the pending operation: 6 * 7 followed by Subtract shows 42.
        For Each k In {Keys.D6, Keys.Multiply, Keys.D7, Keys.Subtract}
            Key(f, k)
        Next
        Assert.Equal("42", f.displayText.Text)
        ' 1 5 Back leaves 1, and the second Decimal is refused, giving 1.2; Divide completes 42 -
        ' 1.2 = 40.8, and 2 Subtract completes 40.8 / 2 = 20.4.
        For Each k In {Keys.D1, Keys.D5, Keys.Back, Keys.Decimal, Keys.D2, Keys.Decimal, Keys.Divide, Keys.D2, Keys.Subtract}
            Key(f, k)
        Next
        Assert.Equal("20.4", f.displayText.Text)
        Key(f, Keys.C)
        Assert.Equal("", f.displayText.Text)
        Key(f, Keys.Decimal)
        Key(f, Keys.Divide)
        Assert.Equal(".", f.displayText.Text)
    End Sub

    <Fact>
    Public Sub SwipeOnTheBandDeletesOrClears()
        Dim f = Open(Of Form1)()
        Taps(f, "1 2 3")
        ' Two pixels above the band's lower edge, so the presses land on the band.
        Dim y As Integer = Band - 2
        ' A 30-pixel swipe to the right deletes the last character, a 10-pixel one changes
        ' nothing, and a 30-pixel swipe to the left clears the display.
        Press(f, 100, y) : Release(f, 130, y)
        Assert.Equal("12", f.displayText.Text)
        Press(f, 100, y) : Release(f, 110, y)
        Assert.Equal("12", f.displayText.Text)
        Press(f, 130, y) : Release(f, 100, y)
        Assert.Equal("", f.displayText.Text)
    End Sub

    <Theory>
    <InlineData("1 2 and 1 0 /", "8")>
    <InlineData("1 2 or 3 /", "15")>
    <InlineData("1 2 xor 1 0 /", "6")>
    <InlineData("5 not", "-6")>
    <InlineData("6 nCr 2 /", "15")>
    <InlineData("5 nPr 2 /", "20")>
    <InlineData("1 In", "0")>
    <InlineData("1 0 0 lg", "2")>
    <InlineData("2 . 5 Floor", "2")>
    <InlineData("2 . 5 Ceil", "3")>
    <InlineData("4 x!", "24")>
    <InlineData("3 . 5 Round", "4")>
    <InlineData("3 E", "2.71828182845905")>
    <InlineData("+- not", "-")>
    Public Sub ExtendedPanelBesideTheKeypad(keys As String, shown As String)
        Dim f = Open(Of Form1)()
        ' Angle90 is a landscape angle, so the extended panel is shown beside the keypad.
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle90
        Application.DoEvents()
        Assert.True(f.Panel2.Visible)
        ' The keypad's "/" completes a pending two-number key: 12 and 10 is 1100 & 1010 = 1000, 8;
        ' 6 nCr 2 is 15 and 5 nPr 2 is 20. not 5 gives -6, and not leaves a lone "-" as it is.
        Taps(f, keys)
        Assert.Equal(shown, f.displayText.Text)
        ' PI replaces whatever the case left with Math.PI as text in the current culture.
        Taps(f, "PI")
        Assert.Equal(CStr(Math.PI), f.displayText.Text)
    End Sub

    <Fact>
    Public Sub ChoosingAContextMenuItemLeavesTheNumber()
        Dim f = Open(Of Form1)()
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle90
        Application.DoEvents()
        Taps(f, "5")
        ' While the menu is open, О программе is chosen where the menu shows it, over the not key.
        AddHandler f.ContextMenu1.Popup,
            Sub() f.BeginInvoke(Sub()
                                    ' 3/8 of the width and 3/10 of the row height fall in column
                                    ' 1, row 1, the not key, so a tap leaking through the menu
                                    ' would turn 5 into -6.
                                    Cursor.Position = f.Panel2.PointToScreen(New Point(f.Panel2.Width * 3 \ 8, f.Panel1.Height * 3 \ 10))
                                    Item(f, "MenuItem40").PerformClick()
                                    ' Hide is looked up by reflection, public or not, and called
                                    ' so the menu closes before the test goes on.
                                    GetType(ContextMenu).GetMethod("Hide", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(f.ContextMenu1, Nothing)
                                End Sub)
        ' The tap on the top row of Panel2, which has no key in Extended, is expected to open
        ' ContextMenu1 and so run the Popup handler above.
        TapCell(f.Panel2, f.Panel2.Width, f.Panel1.Height / 5, 0, 0)
        ' The About form must have opened, and the 5 must be unchanged.
        AboutWindow()
        Assert.Equal("5", f.displayText.Text)
    End Sub

End Class

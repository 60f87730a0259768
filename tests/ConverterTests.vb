Imports mns

Public Class ConverterTests
    Inherits PhoneTest

    ''' <summary>
    ''' The 16 digit keys in keypad order, four to a row, so index i is column i Mod 4, row i \ 4;
    ''' the base keys follow at 16 to 19, the fifth row.
    ''' </summary>
    Private Const Keys As String = "ABCD789E456F1230"
    Private Shared ReadOnly Bases() As String = {"hex", "dec", "oct", "bin"}

    ''' <summary>Taps the keys named: a digit or letter, or a base key (hex, dec, oct, bin).</summary>
    Private Shared Sub Taps(f As Form2, ParamArray names() As String)
        For Each name In names
            ' Example: "F" is index 11, column 3 of row 2; "bin" is 16 + 3 = 19, column 3 of row
            ' 4.
            Dim i As Integer = If(name.Length = 1, Keys.IndexOf(name), 16 + Array.IndexOf(Bases, name))
            TapKeypad(f.Panel1, i Mod 4, i \ 4)
        Next
    End Sub

    <Fact>
    Public Sub BaseKeysConvertTheDisplay()
        Dim f = Open(Of Form2)()
        ' F F is typed before any base key, so the keypad starts in hex; 255 is then shown in
        ' binary, octal and back in hex, in lower case.
        Taps(f, "F", "F", "dec")
        Assert.Equal("255", f.displayText.Text)
        Taps(f, "bin")
        Assert.Equal("11111111", f.displayText.Text)
        Taps(f, "oct")
        Assert.Equal("377", f.displayText.Text)
        Taps(f, "hex")
        Assert.Equal("ff", f.displayText.Text)
    End Sub

    <Theory>
    <InlineData("hex", "ABCD789E456F1230")>
    <InlineData("dec", "7894561230")>
    <InlineData("oct", "74561230")>
    <InlineData("bin", "10")>
    Public Sub EachBaseTakesOnlyItsDigits(base As String, typed As String)
        Dim f = Open(Of Form2)()
        Taps(f, base)
        Assert.Equal("", f.displayText.Text)
        ' All 16 keys are tapped in keypad order, and the chosen base's digits are kept in that
        ' order: octal drops 8 and 9, binary keeps just 1 and 0.
        Taps(f, Keys.Select(Function(c) CStr(c)).ToArray())
        Assert.Equal(typed, f.displayText.Text)
    End Sub

    <Fact>
    Public Sub RefusedKeysAreDrawnGrey()
        Dim f = Open(Of Form2)()
        ' In hex no key is refused, so no dark grey is drawn; in binary the refused keys are drawn
        ' dark grey.
        Assert.False(Shows(f.Panel1, f.Panel1.ClientRectangle, Color.DarkGray))
        Taps(f, "bin")
        Assert.True(Shows(f.Panel1, f.Panel1.ClientRectangle, Color.DarkGray))
    End Sub

    <Fact>
    Public Sub SwipeOnTheBandDeletesOrClears()
        Dim f = Open(Of Form2)()
        Taps(f, "1", "2", "3")
        Dim y As Integer = Band - 2
        Press(f, 100, y) : Release(f, 130, y)
        Assert.Equal("12", f.displayText.Text)
        Press(f, 130, y) : Release(f, 100, y)
        Assert.Equal("", f.displayText.Text)
    End Sub

    <Fact>
    Public Sub OrientationMenuPutsTheKeypadOnTheRightHalf()
        Dim f = Open(Of Form2)()
        ' MenuItem4 moves the keypad to the right half; taps are placed relative to Panel1, so
        ' digits still land.
        Item(f, "MenuItem4").PerformClick()
        Application.DoEvents()
        Assert.True(Item(f, "MenuItem4").Checked)
        Assert.Equal(f.Width \ 2, f.Panel1.Left)
        Taps(f, "7", "1")
        Assert.Equal("71", f.displayText.Text)
        Item(f, "MenuItem3").PerformClick()
        Assert.Equal(0, f.Panel1.Left)
        Assert.False(Item(f, "MenuItem4").Checked)
    End Sub

    <Fact>
    Public Sub CopyPutsTheNumberOnTheClipboard()
        Dim f = Open(Of Form2)()
        Taps(f, "A", "1")
        Item(f, "MenuItem7").PerformClick()
        Assert.Equal("A1", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramAndVersion()
        Dim f = Open(Of Form2)()
        Item(f, "MenuItem8").PerformClick()
        Application.DoEvents()
        Assert.Contains("mns 1.0.0.0", AboutWindow().Controls(0).Text)
    End Sub

    <Fact>
    Public Sub TapVibratesEveryLedThenStops()
        Setting("vibration", 1)
        Setting("vibration interval", 20)
        Dim f = Open(Of Form2)()
        ' In mns the check is on LED 1, and the tap must still type its digit.
        Dim log As String = PhoneLog(Sub() Taps(f, "1"))
        Assert.Contains("led=1 blink", log)
        Assert.True(log.IndexOf("led=1 blink") < log.IndexOf("led=1 off"))
        Assert.Equal("1", f.displayText.Text)
    End Sub

End Class

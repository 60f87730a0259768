Imports Madly_calc_5._1
Imports Microsoft.WindowsCE.Forms

''' <summary>
''' Both classes of tests read their settings, forms and phone calls through PhoneTest's helpers
''' (Open, Item, Key, Setting, PhoneLog, Raise, Shows), so each check here states what the
''' calculator is expected to do.
''' </summary>
Public Class CalculatorFeatureTests
    Inherits PhoneTest

    ''' <summary>
    ''' Presses each key in order through Key, so a number such as 12 is given as its digits D1, D2.
    ''' </summary>
    Private Shared Sub Digits(f As Form1, ParamArray keys() As Keys)
        For Each k In keys
            Key(f, k)
        Next
    End Sub

    <Fact>
    Public Sub OrientationMenuTurnsTheScreenAndLaysOutBothPanels()
        Dim f = Open(Of Form1)()
        ' Kept for the check after turning back: turning to landscape swaps the client width and
        ' height of every open form, and turning back swaps them again, so the width should return
        ' to this value.
        Dim portraitWidth As Integer = f.Width
        ' MenuItem19 is expected to turn the screen to Angle90, check itself, and lay the keypad
        ' panel out from half the form's width, with Panel2 beside it at the left.
        Item(f, "MenuItem19").PerformClick()
        Application.DoEvents()
        Assert.Equal(ScreenOrientation.Angle90, SystemSettings.ScreenOrientation)
        Assert.True(Item(f, "MenuItem19").Checked)
        Assert.Equal(f.Width \ 2, f.Panel1.Left)
        Assert.Equal(0, f.Panel2.Left)
        Assert.True(f.Panel2.Visible)
        ' MenuItem18 returns to portrait: Panel2 is hidden, Panel1 is back at the left, and
        ' MenuItem18 is checked in place of MenuItem19.
        Item(f, "MenuItem18").PerformClick()
        Application.DoEvents()
        Assert.Equal(portraitWidth, f.Width)
        Assert.False(f.Panel2.Visible)
        Assert.Equal(0, f.Panel1.Left)
        Assert.True(Item(f, "MenuItem18").Checked)
        Assert.False(Item(f, "MenuItem19").Checked)
    End Sub

    <Fact>
    Public Sub OrientationSettingTakesEffectAtStart()
        ' The stored value 3 is Angle270 in ScreenOrientation, a landscape angle, so the form
        ' should open with both panels side by side.
        Setting("ScreenOrientation", 3)
        Dim f = Open(Of Form1)()
        Assert.Equal(ScreenOrientation.Angle270, SystemSettings.ScreenOrientation)
        Assert.True(f.Panel2.Visible)
        Assert.Equal(f.Width \ 2, f.Panel1.Left)
    End Sub

    <Fact>
    Public Sub CopyCutAndPaste()
        Dim f = Open(Of Form1)()
        Digits(f, Keys.D1, Keys.D2)
        ' MenuItem23 copies and MenuItem25 pastes after the text, so "12" becomes "1212";
        ' MenuItem24 then cuts, emptying the display and leaving "1212" to paste back.
        Item(f, "MenuItem23").PerformClick()
        Item(f, "MenuItem25").PerformClick()
        Assert.Equal("1212", f.displayText.Text)
        Item(f, "MenuItem24").PerformClick()
        Assert.Equal("", f.displayText.Text)
        Item(f, "MenuItem25").PerformClick()
        Assert.Equal("1212", f.displayText.Text)
        ' With nothing on the clipboard, paste is expected to leave the display empty rather than
        ' keep "1212".
        Clipboard.Clear()
        Item(f, "MenuItem25").PerformClick()
        Assert.Equal("", f.displayText.Text)
    End Sub

    <Fact>
    Public Sub MoreSwitchesBetweenKeypadAndExtendedPanelInPortrait()
        Dim f = Open(Of Form1)()
        ' In portrait MenuItem28 swaps which panel shows, and the extended panel then takes the
        ' whole form width.
        Item(f, "MenuItem28").PerformClick()
        Assert.True(f.Panel2.Visible)
        Assert.False(f.Panel1.Visible)
        Assert.Equal(f.Width, f.Panel2.Width)
        Item(f, "MenuItem28").PerformClick()
        Assert.False(f.Panel2.Visible)
        Assert.True(f.Panel1.Visible)
    End Sub

    <Fact>
    Public Sub SleepItemKeepsThePhoneAwake()
        Dim f = Open(Of Form1)()
        ' MenuItem27 toggles Timer2; while it runs, a tick is expected to log
        ' SystemIdleTimerReset.
        Item(f, "MenuItem27").PerformClick()
        Assert.True(f.Timer2.Enabled)
        Assert.Contains("SystemIdleTimerReset", PhoneLog(Sub() Raise(f.Timer2, "OnTick", EventArgs.Empty)))
        Item(f, "MenuItem27").PerformClick()
        Assert.False(f.Timer2.Enabled)
    End Sub

    <Fact>
    Public Sub SleepSettingStartsChecked()
        Setting("sleep", 1)
        Dim f = Open(Of Form1)()
        Assert.True(Item(f, "MenuItem27").Checked)
        Assert.True(f.Timer2.Enabled)
    End Sub

    <Fact>
    Public Sub GSensorTurnsTheScreen()
        ' With G-sensor on, Timer1 runs, and each tick reads GSENSOR afresh as "x y z", so the
        ' test changes the variable between raised ticks.
        Setting("G-sensor", 1)
        Dim f = Open(Of Form1)()
        Assert.True(f.Timer1.Enabled)
        Try
            Environment.SetEnvironmentVariable("GSENSOR", "0.1 -3 9.8")
            Raise(f.Timer1, "OnTick", EventArgs.Empty)
            Assert.Equal(ScreenOrientation.Angle270, SystemSettings.ScreenOrientation)
            ' A smaller tilt (y = -1), and then no reading at all (flat, 0 0 -9.8), leave Angle270
            ' in place; the reading 0 1 -9.8 turns the screen back to Angle0.
            Environment.SetEnvironmentVariable("GSENSOR", "0 -1 9.8")
            Raise(f.Timer1, "OnTick", EventArgs.Empty)
            Assert.Equal(ScreenOrientation.Angle270, SystemSettings.ScreenOrientation)
            Environment.SetEnvironmentVariable("GSENSOR", Nothing)
            Raise(f.Timer1, "OnTick", EventArgs.Empty)
            Assert.Equal(ScreenOrientation.Angle270, SystemSettings.ScreenOrientation)
            Environment.SetEnvironmentVariable("GSENSOR", "0 1 -9.8")
            Raise(f.Timer1, "OnTick", EventArgs.Empty)
            Assert.Equal(ScreenOrientation.Angle0, SystemSettings.ScreenOrientation)
        Finally
            ' Cleared in Finally so a failed assertion cannot leave a tilt behind for later tests,
            ' which expect the flat default.
            Environment.SetEnvironmentVariable("GSENSOR", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub TapVibratesEveryLedThenStops()
        ' With vibration on and a 20 ms interval, a tap on Panel1 is expected to blink LED 0 and
        ' LED 1 and to switch LED 1 off after its blink.
        Setting("vibration", 1)
        Setting("vibration interval", 20)
        Dim f = Open(Of Form1)()
        Dim log As String = PhoneLog(Sub() Raise(f.Panel1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        Assert.Contains("led=0 blink", log)
        Assert.Contains("led=1 blink", log)
        Assert.True(log.IndexOf("led=1 blink") < log.IndexOf("led=1 off"))
    End Sub

    <Fact>
    Public Sub NoVibrationWithoutTheSetting()
        Dim f = Open(Of Form1)()
        ' Without the vibration setting, nothing naming NLed may appear in the log of the tap.
        Assert.DoesNotContain("NLed", PhoneLog(Sub() Raise(f.Panel1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))))
    End Sub

    <Fact>
    Public Sub EndKeySwitchesTheDisplayOffThenOn()
        Dim f = Open(Of Form1)()
        ' End is a toggle: the first press logs display power 4 (off), the second power 1 (on).
        Assert.Contains("display power 4 (off)", PhoneLog(Sub() Key(f, Keys.End)))
        Assert.Contains("display power 1 (on)", PhoneLog(Sub() Key(f, Keys.End)))
    End Sub

    <Theory>
    <InlineData("MenuItem16", "mns.exe")>
    <InlineData("MenuItem32", "setting.exe")>
    Public Sub ContextMenuStartsTheProgramBesideIt(name As String, program As String)
        Dim f = Open(Of Form1)()
        Item(f, name).PerformClick()
        ' The program is looked for in the folder that holds Form1's assembly, so mns.exe and
        ' setting.exe must sit beside it.
        Assert.True(Started(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location), program)))
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramAndVersion()
        Dim f = Open(Of Form1)()
        Item(f, "MenuItem40").PerformClick()
        Application.DoEvents()
        ' The About form holds one label with the assembly title and version joined by a space.
        Assert.Contains("Madlycalc51 1.0.0.0", AboutWindow().Controls(0).Text)
    End Sub

    <Fact>
    Public Sub ColourSettingsTakeEffectAtStart()
        ' Colours are stored as ARGB integers, as the Настройки form writes them; typing 88 gives
        ' the display something to draw in red within the band across the top.
        Setting("color display", Color.Red.ToArgb())
        Setting("color button", Color.Blue.ToArgb())
        Dim f = Open(Of Form1)()
        Key(f, Keys.D8)
        Key(f, Keys.D8)
        Assert.True(Shows(f, New Rectangle(0, 0, f.ClientSize.Width, Band), Color.Red))
        Assert.True(Shows(f.Panel1, f.Panel1.ClientRectangle, Color.Blue))
    End Sub

End Class

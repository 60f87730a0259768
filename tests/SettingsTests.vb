Imports Madly_calc_5._1
Imports Microsoft.Win32

Public Class SettingsTests
    Inherits PhoneTest

    <Fact>
    Public Sub SavingWritesEachValueWhereTheCalculatorReadsIt()
        ' Round is stored before the form opens, so the field reads 3 on load.
        Setting("Round", 3)
        Dim settings = Open(Of Form3)()
        For Each row As Control In settings.Controls
            ' Every row must fit inside the form on the portrait screen that the base class sets.
            Assert.True(settings.ClientRectangle.Contains(row.Bounds), row.Text & " " & row.Bounds.ToString())
        Next
        Assert.Equal(3D, settings.Values("Round").Value)
        ' With no stored value, the display colour field holds black's ARGB value.
        Assert.Equal(CDec(Color.Black.ToArgb()), settings.Values("color display").Value)
        ' Typed as a user does, each field's first keystroke; 20 is above the greatest style, 15.
        settings.Values("Round").Text = "2"
        settings.Values("color button").Text = CStr(Color.Navy.ToArgb())
        settings.Values("style button").Text = "20"
        ' MenuItem1 saves.
        settings.MenuItem1.PerformClick()
        For Each name In {"color button", "color display", "style button", "style display", "vibration",
                          "vibration interval", "G-sensor", "sleep", "ScreenOrientation", "Round"}
            Assert.Equal(settings.Values(name).Text, CStr(Registry.GetValue(SettingsKey, name, Nothing)))
        Next
        ' The 20 typed above was stored as 15, and the field text must read the same to pass the
        ' check above.
        Assert.Equal(15, Registry.GetValue(SettingsKey, "style button", Nothing))
        Dim f = Open(Of Form1)()
        For Each k In {Keys.D2, Keys.Divide, Keys.D3}
            Key(f, k)
        Next
        ' This tap completes 2 ÷ 3; 0.666… at the saved two places reads 0.67.
        TapKeypad(f.Panel1, 3, 3)
        Assert.Equal("0.67", f.displayText.Text)
    End Sub

End Class

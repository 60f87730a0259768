Imports Madly_calc_5._1
Imports Microsoft.Win32

Public Class SettingsTests
    Inherits PhoneTest

    <Fact>
    Public Sub SavingWritesEachValueWhereTheCalculatorReadsIt()
        Setting("Round", 3)
        Dim settings = Open(Of Form3)()
        Assert.Equal(3D, settings.Values("Round").Value)
        Assert.Equal(CDec(Color.Black.ToArgb()), settings.Values("color display").Value)
        settings.Values("Round").Value = 2
        settings.Values("color button").Value = Color.Navy.ToArgb()
        settings.MenuItem1.PerformClick()
        For Each name In {"color button", "color display", "style button", "style display", "vibration",
                          "vibration interval", "G-sensor", "sleep", "ScreenOrientation", "Round"}
            Assert.Equal(CInt(settings.Values(name).Value), Registry.GetValue(SettingsKey, name, Nothing))
        Next
        Dim f = Open(Of Form1)()
        For Each k In {Keys.D2, Keys.Divide, Keys.D3}
            Key(f, k)
        Next
        TapKeypad(f.Panel1, 3, 3)
        Assert.Equal("0.67", f.displayText.Text)
    End Sub

End Class

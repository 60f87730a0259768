Imports Microsoft.Win32

''' <summary>
''' Настройки: shows each setting that the calculator and mns read from the registry, or its
''' default where none is set, lets the user change it, and on Сохранить writes them all back.
''' </summary>
Public Class Form3
    Inherits System.Windows.Forms.Form

    Private Const SettingsKey As String = "HKEY_CURRENT_USER\Software\madly calc\calc"

    ' Each setting: its name in the registry, caption, least and greatest value, default.
    Private Shared ReadOnly Settings(,) As Object = {
        {"color button", "Цвет кнопок (ARGB)", Integer.MinValue, Integer.MaxValue, Color.Black.ToArgb()},
        {"color display", "Цвет дисплея (ARGB)", Integer.MinValue, Integer.MaxValue, Color.Black.ToArgb()},
        {"style button", "Стиль кнопок", 0, 15, 0},
        {"style display", "Стиль дисплея", 0, 15, 0},
        {"vibration", "Вибрация", 0, 1, 0},
        {"vibration interval", "Вибрация, мс", 0, 10000, 0},
        {"G-sensor", "G-сенсор", 0, 1, 0},
        {"sleep", "Не засыпать", 0, 1, 0},
        {"ScreenOrientation", "Ориентация экрана", 0, 3, 0},
        {"Round", "Округление, знаков", 0, 28, 0}}

    ''' <summary>The value shown for each setting, by its name in the registry.</summary>
    Friend ReadOnly Values As New Dictionary(Of String, NumericUpDown)
    Friend WithEvents MenuItem1 As New MenuItem("Сохранить")

    Public Sub New()
        Text = "Настройки"
        FormBorderStyle = FormBorderStyle.None
        Location = Screen.PrimaryScreen.WorkingArea.Location
        StartPosition = FormStartPosition.Manual
        AutoScroll = True
        Menu = New MainMenu()
        Menu.MenuItems.Add(MenuItem1)
        ClientSize = New Size(240, 268)
        For i As Integer = 0 To Settings.GetLength(0) - 1
            Dim caption As New Label()
            caption.Text = Settings(i, 1)
            caption.SetBounds(2, 4 + i * 26, 120, 20)
            Dim value As New Field()
            value.Minimum = Settings(i, 2)
            value.Maximum = Settings(i, 3)
            value.Value = If(Registry.GetValue(SettingsKey, Settings(i, 0), Nothing), Settings(i, 4))
            value.SetBounds(124, 2 + i * 26, 90, 22)
            Controls.Add(caption)
            Controls.Add(value)
            Values.Add(Settings(i, 0), value)
        Next
    End Sub

    Public Shared Sub Main()
        Application.Run(My.Forms.Form3)
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        For Each setting As KeyValuePair(Of String, NumericUpDown) In Values
            Registry.SetValue(SettingsKey, setting.Key, CInt(setting.Value.Value))
        Next
    End Sub

    ''' <summary>
    ''' A NumericUpDown whose Value always follows what its text shows, kept within its least and
    ''' greatest value. Mono's NumericUpDown takes the first keystroke after it has set its own text
    ''' as its own change and would keep the old Value.
    ''' </summary>
    Private Class Field
        Inherits NumericUpDown

        Protected Overrides Sub OnTextBoxTextChanged(ByVal source As Object, ByVal e As EventArgs)
            MyBase.OnTextBoxTextChanged(source, e)
            UserEdit = True
        End Sub
    End Class

End Class

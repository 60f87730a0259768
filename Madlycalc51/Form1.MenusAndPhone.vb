' Handles touch, menu and device events for a calculator form on Windows Mobile. A horizontal
' swipe in the top strip of height he edits displayText: a swipe to the right drops the last
' character, a swipe to the left clears the text, and each edit is followed by nText. Menu items
' set the screen orientation, copy, cut or paste the display through the clipboard, switch between
' Panel1 and Panel2 in portrait, convert the display between number bases, and start helper
' programs found in pathOnly. Many handlers end with vibra, which pulses every notification LED
' through SetVibrate. Timer1 turns the screen from an accelerometer reading, and Timer1 or Timer2
' can keep the device from idling.
Imports Microsoft.Win32
Imports Sensors

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Records where a swipe starts, but only for a press inside the top strip. A press elsewhere
    ''' leaves swipeStartX as it was, so the release is compared with the last recorded start.
    ''' </summary>
    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim clientTop As Integer = Me.PointToScreen(System.Drawing.Point.Empty).Y
        If System.Windows.Forms.Control.MousePosition.X > 0 And System.Windows.Forms.Control.MousePosition.X < Me.Width Then
            ' MousePosition is in screen coordinates, so where the client area begins (on the
            ' phone, the taskbar height) is added to confine the swipe to the top strip of height he.
            If System.Windows.Forms.Control.MousePosition.Y > 0 + clientTop And System.Windows.Forms.Control.MousePosition.Y < he + clientTop Then
                swipeStartX = System.Windows.Forms.Control.MousePosition.X
            End If
        End If
        ' The feedback pulse fires on every press, whether or not it falls in the strip.
        vibra()
    End Sub

    ''' <summary>
    ''' Acts on the release only inside the same strip and only after a travel of at least 25
    ''' pixels. For example, a start at 100 removes one character on a release at 125 or beyond and
    ''' clears the text on a release at 75 or below. Anything in between does nothing, and the two
    ''' tests can never both pass.
    ''' </summary>
    Private Sub Form1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim clientTop As Integer = Me.PointToScreen(System.Drawing.Point.Empty).Y
        If System.Windows.Forms.Control.MousePosition.X > 0 And System.Windows.Forms.Control.MousePosition.X < Me.Width Then
            If System.Windows.Forms.Control.MousePosition.Y > 0 + clientTop And System.Windows.Forms.Control.MousePosition.Y < he + clientTop Then
                If swipeStartX + 25 <= System.Windows.Forms.Control.MousePosition.X Then
                    ' An empty display is skipped, because Remove would be given a start index of
                    ' -1 and throw.
                    If displayText.Text.Length = 0 Then
                    Else
                        displayText.Text = displayText.Text.Remove(displayText.Text.Length - 1, 1)
                        nText()
                    End If
                End If
                If swipeStartX - 25 >= System.Windows.Forms.Control.MousePosition.X Then
                    If displayText.Text.Length = 0 Then
                    Else
                        displayText.Text = ""
                        nText()
                    End If
                End If
            End If
        End If
        vibra()
    End Sub

    ''' <summary>
    ''' The four orientation items share one pattern. The screen is rotated, flag clears every
    ''' check, and only the chosen item is checked again, so exactly one of the four stays marked.
    ''' </summary>
    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle0
        flag()
        MenuItem18.Checked = True
        vibra()
    End Sub

    ''' <summary>
    ''' Unchecks all four orientation items. Callers then check the single item that matches the
    ''' angle they set.
    ''' </summary>
    Private Sub flag()
        MenuItem18.Checked = False
        MenuItem19.Checked = False
        MenuItem20.Checked = False
        MenuItem21.Checked = False
    End Sub

    Private Sub MenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle90
        flag()
        MenuItem19.Checked = True
        vibra()
    End Sub

    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle180
        flag()
        MenuItem20.Checked = True
        vibra()
    End Sub

    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click
        Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle270
        flag()
        MenuItem21.Checked = True
        vibra()
    End Sub

    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        Clipboard.SetDataObject(displayText.Text)
        vibra()
    End Sub

    Private Sub MenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem24.Click
        Clipboard.SetDataObject(displayText.Text)
        displayText.Text = ""
        vibra()
    End Sub

    Private Sub MenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem25.Click
        Dim iData As IDataObject
        iData = Clipboard.GetDataObject
        ' An empty clipboard gives Nothing.
        If iData IsNot Nothing AndAlso iData.GetDataPresent(DataFormats.Text) Then
            ' With sign_Indicator at 0 the pasted text is appended. At 1 it replaces the display
            ' and resets the indicator to 0. Any other value leaves the text alone, though fl is
            ' still set.
            If sign_Indicator = 0 Then
                displayText.Text += CStr(iData.GetData(DataFormats.Text))
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = CStr(iData.GetData(DataFormats.Text))
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        Else
            ' An empty clipboard, or content without text, clears the display.
            displayText.Text = ""
            nText()
        End If
        vibra()
    End Sub

    ''' <summary>
    ''' Runs only when vib is set and the ringer is not off. The pulse length is read in
    ''' milliseconds from the registry, and Thread.Sleep blocks the calling event handler for that
    ''' long. A missing value gives Nothing, which CInt turns into 0.
    ''' </summary>
    Private Sub vibra()
        If vib Then
            If Microsoft.WindowsMobile.Status.SystemState.PhoneRingerOff Then
            Else
                SetVibrate(NotifyLedStatus.BLINK)
                Threading.Thread.Sleep(CInt(Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "vibration interval", vbNullString)))
                SetVibrate(NotifyLedStatus.OFF)
            End If
        End If
    End Sub

    ''' <summary>
    ''' These values 0, 1 and 2 are written into OffOnBlink in SetVibrate.
    ''' </summary>
    Public Enum NotifyLedStatus
        OFF
        [ON]
        BLINK
    End Enum

    Public Enum VideoPowerState
        VideoPowerOn = 1
        VideoPowerStandBy = 2
        VideoPowerSuspend = 3
        VideoPowerOff = 4
    End Enum

    ''' <summary>
    ''' Sequential layout keeps the fields in declared order for the native NLed calls. The order
    ''' must not change.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Class NotifyLedCountInfo
        Public cLeds As Integer
    End Class
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Class NotifyLedSettingsInfo
        Public LedNum As Integer
        Public OffOnBlink As Integer
        Public TotalCycleTime As Integer
        Public OnTime As Integer
        Public OffTime As Integer
        Public MetaCycleOn As Integer
        Public MetaCycleOff As Integer
    End Class
    ''' <summary>
    ''' Asks the driver how many notification LEDs exist and then sets each one from 0 to cLeds - 1
    ''' to the given state, with every other setting field left at 0. It returns False only when the
    ''' count query fails. The results of the individual NLedSetDevice calls are ignored, and a
    ''' count of 0 still returns True.
    ''' </summary>
    Public Function SetVibrate(ByVal stat As NotifyLedStatus) As Boolean
        Dim iCount As Integer
        Dim m_ledCountInfo As New NotifyLedCountInfo
        Dim m_settings As New NotifyLedSettingsInfo
        If NLedGetDeviceInfo(NLED_COUNT_INFO_ID, m_ledCountInfo) Then
            iCount = m_ledCountInfo.cLeds
            m_settings.OffOnBlink = stat
            For i As Integer = 0 To iCount - 1
                m_settings.LedNum = i
                NLedSetDevice(NLED_SETTINGS_INFO_ID, m_settings)
            Next
        Else
            Return False
        End If
        Return True
    End Function

    Private Sub MenuItem28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem28.Click
        ' In landscape (90 or 270 degrees) the panel toggle does nothing.
        If Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle270 Or Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle90 Then
        Else
            If Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle0 Or Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle180 Then
                ' Checked is compared with 0, which matches False. The first use lays Panel2 over
                ' the whole form below the top strip and hides Panel1. The next use restores
                ' Panel1 and parks Panel2 past the right edge before hiding it.
                If MenuItem28.Checked = 0 Then
                    Panel2.Width = Me.Width
                    Panel2.Height = Me.Height - he
                    Panel2.Left = 0
                    Panel2.Top = he
                    Panel2.Show()
                    Panel1.Hide()
                    MenuItem28.Checked = True
                    p1p()
                Else
                    If MenuItem28.Checked Then
                        Panel1.Show()
                        Panel2.Left = Me.Width
                        Panel2.Hide()
                        Panel1.Left = 0
                        MenuItem28.Checked = False
                        p2p()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releasing a touch on Panel2 clears fD and lays out Panel2 again through p2p.
    ''' </summary>
    Private Sub Panel2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseUp
        fD = ""
        p2p()
    End Sub

    ''' <summary>
    ''' A sensor is created on each tick and its vector is split out of its ToString text. y takes
    ''' the text from the third character up to "Y=", z takes the text between "Y=" and "Z=", and x
    ''' takes the rest. For text such as "X=1 Y=-3 Z=9", y is "1", z is "-3" and x is "9".
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim g As GVector, x, y, z
        Dim gSensor As IGSensor
        gSensor = GSensorFactory.CreateGSensor()
        g = gSensor.GetGVector()
        x = g.ToString()
        y = Trim(Mid(x, 3, InStr(x, "Y=") - 3))
        z = Trim(Mid(x, InStr(x, "Y=") + 2, InStr(x, "Z=") - InStr(x, "Y=") - 3))
        x = Trim(Mid(x, InStr(x, "Z=") + 2, Len(x) - InStr(x, "Z=")))
        ' z is compared as a number. Below -2.5 the screen turns to 270 degrees, and above 0.2 it
        ' returns to 0. Values between the two keep the current orientation.
        If z < -2.5 Then
            Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle270
        End If
        If z > 0.2 Then
            Microsoft.WindowsCE.Forms.SystemSettings.ScreenOrientation = Microsoft.WindowsCE.Forms.ScreenOrientation.Angle0
        End If
        ' With keep-awake checked, this timer also resets the idle timer, so Timer2 is needed only
        ' when the gSensor field is 0.
        If MenuItem27.Checked = True Then
            SystemIdleTimerReset()
        End If
    End Sub

    ''' <summary>
    ''' Toggles keep-awake. Checking the item starts Timer2 only when the form's gSensor field is 0,
    ''' and unchecking it always stops Timer2.
    ''' </summary>
    Private Sub MenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem27.Click
        If MenuItem27.Checked = False Then
            MenuItem27.Checked = True
            If gSensor = 0 Then
                Timer2.Enabled = True
            End If
        Else
            If MenuItem27.Checked = True Then
                MenuItem27.Checked = False
                Timer2.Enabled = False
            End If
        End If
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        SystemIdleTimerReset()
    End Sub

    ''' <summary>
    ''' Each repaint recomputes the display through nText and lays out both panels again through p2p
    ''' and p1p.
    ''' </summary>
    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        nText()
        p2p()
        p1p()
    End Sub

    ''' <summary>
    ''' Reports a quarter of Panel1's width and a fifth of its height, so a 240 by 300 panel shows
    ''' "60X75".
    ''' </summary>
    Private Sub MenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim x, y As String
        x = CStr(Panel1.Width / 4)
        y = CStr(Panel1.Height / 5)
        MsgBox(x + "X" + y)
    End Sub

    Private Sub MenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox(he)
    End Sub

    ''' <summary>
    ''' MenuItem32's Click event is handled by MenuItem32_Click_1 below, which starts setting.exe,
    ''' so this conversion has no Handles clause.
    ''' </summary>
    Private Sub MenuItem32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Long
        ' CLng rounds a fractional value to a whole number. The decimal digits are then read as
        ' hexadecimal, so "10" becomes 16. For bases other than 10, Convert.ToInt32 treats up to 8
        ' hex digits as a 32-bit pattern, and more digits overflow. A display that cannot be read
        ' so, such as an empty or a negative one, is left as it is.
        Try
            i = CLng(displayText.Text)
            Dim x As Integer = Convert.ToInt32(CStr(i), 16)
            displayText.Text = x
        Catch ex As Exception
        End Try
        nText()
    End Sub

    ''' <summary>
    ''' Reading the digits back in base 10 only normalises them. CLng rounds halves to even, so
    ''' "2.5" becomes 2, and a value outside the Integer range throws and leaves the display as it
    ''' was.
    ''' </summary>
    Private Sub MenuItem33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Long
        Try
            i = CLng(displayText.Text)
            Dim x As Integer = Convert.ToInt32(CStr(i), 10)
            displayText.Text = x
        Catch ex As Exception
        End Try
        nText()
    End Sub

    Private Sub MenuItem34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Long
        Try
            i = CLng(displayText.Text)
            ' The digits are read as octal, so "17" becomes 15, and a digit 8 or 9 leaves the
            ' display as it is.
            Dim x As Integer = Convert.ToInt32(CStr(i), 8)
            displayText.Text = x
        Catch ex As Exception
        End Try
        nText()
    End Sub

    Private Sub MenuItem35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Long
        Try
            i = CLng(displayText.Text)
            ' The digits are read as binary, so "101" becomes 5, and any digit other than 0 or 1
            ' leaves the display as it is.
            Dim x As Integer = Convert.ToInt32(CStr(i), 2)
            displayText.Text = x
        Catch ex As Exception
        End Try
        nText()
    End Sub

    ''' <summary>
    ''' Brings the about form forward each time the item is chosen.
    ''' </summary>
    Private Sub MenuItem40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem40.Click
        about.Show()
        about.Focus()
    End Sub

    Private Sub MenuItem41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Starts mns.exe from pathOnly with the argument "1". Any failure, such as a missing file, is
    ''' swallowed without notice.
    ''' </summary>
    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        Try
            Process.Start(IO.Path.Combine(pathOnly, "mns.exe"), "1")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Starts setting.exe from pathOnly with the argument "1", again swallowing any failure.
    ''' </summary>
    Private Sub MenuItem32_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem32.Click
        Try
            Process.Start(IO.Path.Combine(pathOnly, "setting.exe"), "1")
        Catch ex As Exception
        End Try
    End Sub

End Class

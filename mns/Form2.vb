' A number-base keypad form for Windows Mobile. Digits and the letters A to F are typed on a
' hand-drawn 4 by 5 grid, and the entry is shown in a band at the top. The bottom row converts the
' entry between hexadecimal, decimal, octal and binary through NumberConverter. The entry is kept
' in the hidden displayText control. Panel1_MouseDown appends to it and sets opt (the current
' base) and fD (the pressed cell). nText and p1p then repaint the band and grid from those fields,
' using theme images that Form2_Load picks by screen size. Swipes across the band delete or clear
' the entry. The menu sets orientation, copies and shows the about form. The band's mouse
' handlers, Panel1_MouseDown and each menu action call vibra, which pulses the notification LEDs
' when the registry enables it.
Imports madly_number_system
Imports Microsoft.Win32
Imports Microsoft.WindowsCE.Forms
Imports System.Threading
Imports Microsoft.WindowsMobile.Status
Public Class Form2

    ''' <summary>
    ''' fullPath is the running assembly's file path. pathOnly cuts it at the last directory
    ''' separator, giving the folder that the themes directory is looked up under; for example
    ''' "\A\b.exe" becomes "\A".
    ''' </summary>
    Dim fullPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
    Dim pathOnly As String = fullPath.Substring(0, fullPath.LastIndexOf(IO.Path.DirectorySeparatorChar))
    ''' <summary>
    ''' Theme folder under themes for the current screen. Form2_Load rebuilds it from "t1" plus a
    ''' resolution folder before its first nText call, which loads from it.
    ''' </summary>
    Dim thPath As String = "t1\Other"
    ''' <summary>
    ''' Set in Form2_Load when the screen matched one of the known sizes; if none matched, "\Other"
    ''' is appended instead.
    ''' </summary>
    Dim scr As Boolean = False
    ''' <summary>
    ''' Identifier of the keypad cell being pressed. Empty means no key is held, and p1p draws every
    ''' cell with its normal image. Any other value makes p1p draw only that cell, using the pressed
    ''' image. The values are cell names, not labels: the cell labelled A is "c", E is "-", F is "+"
    ''' and 0 is "=".
    ''' </summary>
    Dim fD As String = ""
    ''' <summary>
    ''' Height of the display band at the top, and so the keypad's top offset. It is one eighth of
    ''' the screen height, which Form2_Load replaces with one eighth of the width in landscape. A
    ''' 320-high screen gives 40; the Integer assignment rounds the division.
    ''' </summary>
    Dim he As Integer = Screen.PrimaryScreen.Bounds.Height / 8
    ''' <summary>
    ''' Colours for the key labels and the display text. They are read as strings from the settings
    ''' key and passed to Color.FromArgb, so they need to hold a numeric ARGB value.
    ''' </summary>
    Dim colorARGB As String = Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "color button", Nothing)
    Dim colorDisplayARGB As String = Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "color display", Nothing)
    ''' <summary>
    ''' Font styles for the key labels and for the display text, from the same key. nText measures
    ''' with styleTXT but draws with styleTXT2.
    ''' </summary>
    Dim styleTXT As FontStyle = Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "style button", Nothing)
    Dim styleTXT2 As FontStyle = Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "style display", Nothing)
    ''' <summary>
    ''' Font size of the display text. nText overwrites it on every call with he/2 or he/4, so this
    ''' start value only sizes a font that is disposed straight away.
    ''' </summary>
    Dim shr As Integer = he / 2
    Dim an As String
    ''' <summary>
    ''' A value of 1 turns on the buzz in vibra. It is set once in Form2_Load from the "vibration"
    ''' registry value.
    ''' </summary>
    Dim vib As Integer = 0
    ''' <summary>
    ''' Screen X where a press inside the display band began. A press elsewhere leaves the earlier
    ''' value in place.
    ''' </summary>
    Private swipeStartX As Integer


    Dim inputZ, otput As String
    ''' <summary>
    ''' opt is the current number base: 0 hexadecimal, 1 decimal, 2 octal, 3 binary. It decides
    ''' which labels p1p greys out, which characters Panel1_MouseDown accepts, and the source base
    ''' for conversions.
    ''' </summary>
    Dim opt As Integer = 0, col As Integer

#Region "Vibration"

    ''' <summary>
    ''' Info IDs passed to the notification-LED driver calls: 0 asks for the LED count, and 2 sends
    ''' the settings for one LED.
    ''' </summary>
    Private Const NLED_COUNT_INFO_ID As Integer = 0
    Private Const NLED_SETTINGS_INFO_ID As Integer = 2
    ''' <summary>
    ''' Native notification-LED calls from coredll.dll. The class arguments reach the native side as
    ''' pointers to their fields, and SetVibrate reads cLedInfo.cLeds after NLedGetDeviceInfo has
    ''' filled it.
    ''' </summary>
    Public Declare Function NLedGetDeviceInfo Lib "coredll.dll" Alias "NLedGetDeviceInfo" (ByVal nID As Integer, ByVal pOutput As NotifyLedCountInfo) As Boolean
    Public Declare Function NLedSetDevice Lib "coredll.dll" Alias "NLedSetDevice" (ByVal nID As Integer, ByVal pOutput As NotifyLedSettingsInfo) As Boolean

    ''' <summary>
    ''' Settings block for one LED. Sequential layout keeps the seven Integers in declaration order,
    ''' which is the order the native side reads them, so adding or reordering fields changes what
    ''' it sees. SetVibrate sets only LedNum and OffOnBlink; the rest stay 0.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Class NotifyLedSettingsInfo
        Public LedNum As Integer
        Public OffOnBlink As Integer
        Public TotalCycleTime As Integer
        Public OnTime As Integer
        Public OffTime As Integer
        Public MetaCycleOn As Integer
        Public MetaCycleOff As Integer
    End Class

    ''' <summary>
    ''' Output block for the count query; the driver writes the number of LEDs into cLeds.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Class NotifyLedCountInfo
        Public cLeds As Integer
    End Class

    ''' <summary>
    ''' Values written into OffOnBlink. vibra uses BLINK to start a buzz and OFF to end it.
    ''' </summary>
    Public Enum NotifyLedStatus
        [OFF] = 0
        [ON]  ' = 1, set status to On
        [BLINK] ' = 2, set status to Blink
    End Enum

#End Region
#Region "Load"

    ''' <summary>
    ''' Entry point: runs the message loop on the default Form2 instance until it closes.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(My.Forms.Form2)
    End Sub

    ''' <summary>
    ''' Runs before the form is first shown. It fixes the band height for the orientation, builds
    ''' the theme folder from the exact screen size, paints the band once and reads the buzz
    ''' setting. thPath has to be complete before nText, which loads ds4.png from it.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' In landscape the band height follows the screen width instead; for a screen 320 wide, he
        ' becomes 40.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            he = Screen.PrimaryScreen.Bounds.Width / 8
        End If

        ' Starts again from the theme root, so exactly one resolution folder ends up appended.
        thPath = "t1"

        ' Each test matches one exact height and width, so at most one folder is appended, and
        ' both orientations of a size share a folder. For example, 480 wide by 640 high gives
        ' "t1\VGA", and 240 wide by 320 high gives "t1\QVGA".
        If Screen.PrimaryScreen.Bounds.Height = "640" And Screen.PrimaryScreen.Bounds.Width = "480" Then
            thPath = thPath + "\VGA"
            scr = True
        End If

        If Screen.PrimaryScreen.Bounds.Height = "480" And Screen.PrimaryScreen.Bounds.Width = "640" Then
            thPath = thPath + "\VGA"
            scr = True
        End If

        If Screen.PrimaryScreen.Bounds.Height = "320" And Screen.PrimaryScreen.Bounds.Width = "240" Then
            thPath = thPath + "\QVGA"
            scr = True
        End If

        If Screen.PrimaryScreen.Bounds.Height = "240" And Screen.PrimaryScreen.Bounds.Width = "320" Then
            thPath = thPath + "\QVGA"
            scr = True
        End If

        If Screen.PrimaryScreen.Bounds.Height = "320" And Screen.PrimaryScreen.Bounds.Width = "320" Then
            thPath = thPath + "\SQVGA"
            scr = True
        End If

        If Screen.PrimaryScreen.Bounds.Height = "240" And Screen.PrimaryScreen.Bounds.Width = "400" Then
            thPath = thPath + "\WQVGA"
            scr = True
        End If

        If Screen.PrimaryScreen.Bounds.Height = "400" And Screen.PrimaryScreen.Bounds.Width = "240" Then
            thPath = thPath + "\WQVGA"
            scr = True
        End If

        If Screen.PrimaryScreen.Bounds.Height = "480" And Screen.PrimaryScreen.Bounds.Width = "480" Then
            thPath = thPath + "\SVGA"
            scr = True
        End If

        ' Any size not listed, such as 480 by 800, falls back to "t1\Other".
        If scr = False Then
            thPath = thPath + "\Other"
        End If

        ' nText draws the band straight onto the form. displayText is then hidden, so it only
        ' stores the entry and never covers the drawing.
        nText()
        displayText.Hide()

        ' Only a stored value of 1 enables the buzz; any other value leaves vib at 0.
        If Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "vibration", Nothing) = 1 Then
            vib = 1
        End If
    End Sub
#End Region
#Region "MouseDown"
    ''' <summary>
    ''' Records where a press in the display band starts, so Form2_MouseUp can tell a swipe, and
    ''' buzzes on every press on the form.
    ''' </summary>
    Private Sub Form2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        ' MousePosition is in screen coordinates, while the band starts below the top bar. Where
        ' the client area begins on the screen is added to every Y test. For example, a taskbar
        ' 26 high gives an offset of 26.
        Dim clientTop As Integer = PointToScreen(Point.Empty).Y

        If MousePosition.X > 0 And MousePosition.X < Me.Width Then

            If MousePosition.Y > 0 + clientTop And MousePosition.Y < he + clientTop Then

                swipeStartX = MousePosition.X

            End If
        End If

        ' This runs whether or not the press was in the band, so one tap on the form buzzes here
        ' and again on release.
        vibra()

    End Sub
#End Region
#Region "MouseUp"
    ''' <summary>
    ''' Ends a swipe in the display band. It compares the release X with swipeStartX, edits
    ''' displayText and repaints the band with nText.
    ''' </summary>
    Private Sub Form2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        Dim clientTop As Integer = PointToScreen(Point.Empty).Y

        If MousePosition.X > 0 And MousePosition.X < Me.Width Then

            If MousePosition.Y > 0 + clientTop And MousePosition.Y < he + clientTop Then


                ' A move of 25 pixels or more to the right deletes the last character. For
                ' example, a press at X 100 released at 130 passes, since 125 <= 130; a release at
                ' 120 does nothing.
                If swipeStartX + 25 <= MousePosition.X Then
                    ' An empty entry is left alone, which also keeps Remove from being given -1 as
                    ' a start index.
                    If displayText.Text.Length <> 0 Then
                        displayText.Text = displayText.Text.Remove(displayText.Text.Length - 1, 1)
                        nText()
                    End If
                End If

                ' A move of 25 pixels or more to the left clears the whole entry. A press at 100
                ' released at 70 passes, since 75 >= 70. The two tests can never both hold for one
                ' release.
                If swipeStartX - 25 >= MousePosition.X Then
                    If displayText.Text.Length <> 0 Then
                        displayText.Text = ""
                        nText()
                    End If
                End If

            End If

        End If
        vibra()

    End Sub
#End Region
#Region "Form_Paint"
    ''' <summary>
    ''' Each form repaint redraws both the band and the keypad, since both are drawn through
    ''' CreateGraphics rather than the event's Graphics.
    ''' </summary>
    Private Sub Form2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        nText()
        p1p()
    End Sub
#End Region
#Region "Form_Resize"
    ''' <summary>
    ''' Lays Panel1 out for the current orientation. In portrait it spans the full width; in
    ''' landscape it takes the right half. Either way it starts below the band and fills the
    ''' remaining client height.
    ''' </summary>
    Private Sub Form2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' When an holds "d1" or "d2", the panel is left as it is.
        If an = "d1" Or an = "d2" Then
        Else
            ' Landscape layout. For example, a form 320 wide with client height 240 and he 40
            ' gives a panel 160 by 200 at (160, 40). Panel1_MouseDown uses this same left edge for
            ' hit tests.
            If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Then
                Panel1.Width = Me.Width / 2
                Panel1.Height = Me.ClientSize.Height - he
                Panel1.Left = Me.Width / 2
                Panel1.Top = he
                Panel1.Show()
                nText()
            End If

            ' Portrait layout: full width at (0, he). Unlike the landscape branches, this one also
            ' redraws the keypad with p1p.
            If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Then
                Panel1.Width = Me.Width
                Panel1.Height = Me.ClientSize.Height - he
                Panel1.Left = 0
                Panel1.Top = he
                Panel1.Show()
                p1p()
                nText()
            End If

            If SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
                Panel1.Width = Me.Width / 2
                Panel1.Height = Me.ClientSize.Height - he
                Panel1.Left = Me.Width / 2
                Panel1.Top = he
                Panel1.Show()
                nText()
            End If

            If SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
                Panel1.Width = Me.Width
                Panel1.Height = Me.ClientSize.Height - he
                Panel1.Left = 0
                Panel1.Top = he
                Panel1.Show()
                p1p()
                nText()
            End If
        End If
    End Sub
#End Region
#Region "Text"
    ''' <summary>
    ''' Draws the display band onto the form: the band background image at the top left, then
    ''' displayText right-aligned in the display colour. The size is picked by fit. Text narrower
    ''' than the form at half the band height is drawn at that size; otherwise it is drawn at a
    ''' quarter of the band height. Every object created here is disposed before it returns.
    ''' </summary>
    Private Sub nText()
        Dim halfHe As Integer = he / 2


        Dim textFont As Font
        ' bigFont is used only to measure the text at the large size, to choose between the two
        ' sizes.
        Dim bigFont As Font = _
       New Font("Courier New", halfHe, styleTXT)


        textFont = New Drawing.Font("Courier New", shr, styleTXT)
        Dim Graphics As Graphics = Me.CreateGraphics
        ' Band background from the theme folder. Backslashes are swapped for forward slashes
        ' before the file is loaded.
        Dim bmp As New Bitmap((pathOnly & "\themes\" & thPath & "\ds4.png").Replace("\", "/"))
        Dim shownFont As Font
        Dim displayBrush As New SolidBrush(Color.FromArgb(colorDisplayARGB))
        ' The background goes down first, so the text is drawn on top of it.
        Graphics.DrawImage(bmp, 0, 0) 'draw the image at co-ordinates 0,0

        Dim textSize As New SizeF
        textSize = Graphics.MeasureString(displayText.Text, textFont)
        Dim bigTextSize As New SizeF
        bigTextSize = Graphics.MeasureString(displayText.Text, bigFont)

        ' Large size case. For example, he 40 gives a 20-point font. The text's right edge sits on
        ' the form's right edge at X = Width - textSize.Width, and its middle sits on Y = 20, the
        ' middle of the band.
        If Me.Width > bigTextSize.Width Then

            shr = he / 2
            textFont.Dispose()
            textFont = New Drawing.Font("Courier New", shr, styleTXT)
            textSize = Graphics.MeasureString(displayText.Text, textFont)

            shownFont = New Font("Courier New", shr, styleTXT2)
            Graphics.DrawString(displayText.Text, shownFont, displayBrush, Me.Width - textSize.Width, shr - textSize.Height / 2)
        End If

        ' The text is too wide at the large size, so the size drops to he/4 (10 for he 40). It
        ' stays right-aligned and centred on halfHe, the middle of the band.
        If Me.Width <= bigTextSize.Width Then

            shr = he / 4
            textFont.Dispose()
            textFont = New Drawing.Font("Courier New", shr, styleTXT)
            textSize = Graphics.MeasureString(displayText.Text, textFont)

            shownFont = New Font("Courier New", shr, styleTXT2)
            Graphics.DrawString(displayText.Text, shownFont, displayBrush, Me.Width - textSize.Width, halfHe - textSize.Height / 2)
        End If
        ' shownFont is always assigned before this, because the two conditions above are
        ' complements and exactly one branch runs.
        textFont.Dispose() : bigFont.Dispose() : shownFont.Dispose() : displayBrush.Dispose() : bmp.Dispose() : Graphics.Dispose()


    End Sub
#End Region
#Region "Panel1_MouseUp"
    ''' <summary>
    ''' Releasing a key clears fD, so p1p redraws every cell unpressed.
    ''' </summary>
    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp

        fD = ""
        p1p()

    End Sub
#End Region
#Region "Panel1_Paint"

    ''' <summary>
    ''' Panel repaints go straight to p1p, which draws the whole keypad.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        p1p()
    End Sub
#Region "P1P"
    ''' <summary>
    ''' Draws the 4 by 5 keypad onto Panel1: cell images from the theme folder, then labels over
    ''' them. Portrait uses b1/bs1 and landscape uses b2/bs2. With fD empty every cell gets the
    ''' normal image; with fD set, only that cell is drawn, using the pressed image. Labels use
    ''' keyBrush when opt accepts the key and grey otherwise. The bottom row marks the current base
    ''' in black with a bullet.
    ''' </summary>
    Private Sub p1p()


        Dim keyFontSize As Integer
        Dim Graphics As Graphics = Panel1.CreateGraphics
        Dim bmBS1 As New Bitmap((pathOnly & "\themes\" & thPath & "\bs1.png").Replace("\", "/"))
        Dim bmb1 As New Bitmap((pathOnly & "\themes\" & thPath & "\b1.png").Replace("\", "/"))

        ' Portrait key font: a screen 240 wide gets Width/10, and every other width gets Width/22.
        ' For a form 240 wide that is 24; for one 480 wide it is 22 after rounding.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            If Screen.PrimaryScreen.Bounds.Width = 480 Then
                keyFontSize = Me.Width / 22
            End If
            If Screen.PrimaryScreen.Bounds.Width = 240 Then
                keyFontSize = Me.Width / 10
            Else
                keyFontSize = Me.Width / 22
            End If
        End If

        ' Landscape: the keypad uses half the form width. A screen 640 wide gets Width/2/27, one
        ' 400 wide Width/2/15, and every other width Width/2/25.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            If Screen.PrimaryScreen.Bounds.Width = 640 Then
                keyFontSize = Me.Width / 2 / 27
            ElseIf Screen.PrimaryScreen.Bounds.Width = 400 Then
                keyFontSize = Me.Width / 2 / 15
            Else
                keyFontSize = Me.Width / 2 / 25
            End If
        End If

        ' The bitmaps loaded above are replaced by the set that matches the orientation: b1/bs1 in
        ' portrait, b2/bs2 in landscape.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            bmb1.Dispose() : bmBS1.Dispose()
            bmb1 = New Bitmap((pathOnly & "\themes\" & thPath & "\b1.png").Replace("\", "/"))
            bmBS1 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs1.png").Replace("\", "/"))
        End If

        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Then
            bmb1.Dispose() : bmBS1.Dispose()
            bmb1 = New Bitmap((pathOnly & "\themes\" & thPath & "\b2.png").Replace("\", "/"))
            bmBS1 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs2.png").Replace("\", "/"))
        End If

        Dim bmb3, bmBS3, bmb4, bmBS4 As Bitmap

        ' The keypad is a 4 by 5 grid over Panel1. For example, a panel 240 wide and 280 high gives
        ' cells of 60 by 56.
        Dim div4wP1 As Single = ((Panel1.Width) / 4)

        Dim div5hP1 As Single = ((Panel1.Height) / 5)

        ' Source rectangle. This DrawImage overload copies only the top-left, cell-sized part of
        ' each image to the target point, so the theme image is cropped to one cell, not scaled.
        Dim imageRec1 As New Rectangle(0, 0, div4wP1, div5hP1)

        ' Each cell has a pair of tests: the normal image when no key is down, and the pressed
        ' image when fD names this cell. The top row cells are "c", "+-", "/" and "*".
        If fD = "" Then
            Graphics.DrawImage(bmBS1, 0, 0, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "c" Then
            Graphics.DrawImage(bmb1, 0, 0, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1, 0, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "+-" Then
            Graphics.DrawImage(bmb1, div4wP1, 0, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1 * 2, 0, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "/" Then
            Graphics.DrawImage(bmb1, div4wP1 * 2, 0, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1 * 3, 0, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "*" Then
            Graphics.DrawImage(bmb1, div4wP1 * 3, 0, imageRec1, GraphicsUnit.Pixel)
        End If

        'BUTTONS
        Dim f1 As Graphics = Panel1.CreateGraphics
        ' Key labels use keyFontSize. The base names in the bottom row use half that size, for
        ' example 12 when keyFontSize is 24. greyBrush marks keys that opt does not accept.
        Dim keyFont As New Font("Courier New", keyFontSize, styleTXT)
        Dim baseFont As New Font("Courier New", CSng(keyFontSize / 2), styleTXT)
        Dim keyBrush As New SolidBrush(Color.FromArgb(colorARGB))
        Dim greyBrush As New SolidBrush(Color.DarkGray)
        Dim markBrush As New SolidBrush(Color.Black)
        ' Letters A to D are valid only in hexadecimal (opt 0).
        If opt = 0 Then
            ' A label is placed at cell left + cell width / 2.5 and cell top + cell height / 4.
            ' For 60 by 56 cells, the A lands at (24, 14).
            f1.DrawString("A", keyFont, keyBrush, (div4wP1 / 2.5), (div5hP1 / 4 + 0))
            f1.DrawString("B", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1), (div5hP1 / 4 + 0))
            f1.DrawString("C", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1 * 2), (div5hP1 / 4 + 0))
            f1.DrawString("D", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1 * 3), (div5hP1 / 4 + 0))
        End If
        If opt <> 0 Then
            f1.DrawString("A", keyFont, greyBrush, (div4wP1 / 2.5), (div5hP1 / 4 + 0))
            f1.DrawString("B", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1), (div5hP1 / 4 + 0))
            f1.DrawString("C", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1 * 2), (div5hP1 / 4 + 0))
            f1.DrawString("D", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1 * 3), (div5hP1 / 4 + 0))
        End If

        ' Second row: cells "7", "8", "9" and "-", the last one carrying the E label.
        If fD = "" Then
            Graphics.DrawImage(bmBS1, 0, 0 + div5hP1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "7" Then
            Graphics.DrawImage(bmb1, 0, 0 + div5hP1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1, 0 + div5hP1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "8" Then
            Graphics.DrawImage(bmb1, div4wP1, 0 + div5hP1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1 * 2, 0 + div5hP1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "9" Then
            Graphics.DrawImage(bmb1, div4wP1 * 2, 0 + div5hP1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1 * 3, 0 + div5hP1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "-" Then
            Graphics.DrawImage(bmb1, div4wP1 * 3, 0 + div5hP1, imageRec1, GraphicsUnit.Pixel)
        End If
        ' Enabled digits follow the base. 7 is valid in hexadecimal, decimal and octal (opt 0, 1,
        ' 2); 8 and 9 only in hexadecimal and decimal. The grey branches below cover exactly the
        ' remaining opt values.
        If opt = 0 Or opt = 1 Or opt = 2 Then
            f1.DrawString("7", keyFont, keyBrush, (div4wP1 / 2.5), (div5hP1 / 4 + 0 + div5hP1))
        End If
        If opt = 0 Or opt = 1 Then
            f1.DrawString("8", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1), (div5hP1 / 4 + 0 + div5hP1))
            f1.DrawString("9", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1 * 2), (div5hP1 / 4 + 0 + div5hP1))
        End If
        If opt = 3 Then
            f1.DrawString("7", keyFont, greyBrush, (div4wP1 / 2.5), (div5hP1 / 4 + 0 + div5hP1))
        End If
        If opt = 3 Or opt = 2 Then
            f1.DrawString("8", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1), (div5hP1 / 4 + 0 + div5hP1))
            f1.DrawString("9", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1 * 2), (div5hP1 / 4 + 0 + div5hP1))
        End If

        If opt = 0 Then
            f1.DrawString("E", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1 * 3), (div5hP1 / 4 + 0 + div5hP1))
        End If
        If opt <> 0 Then
            f1.DrawString("E", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1 * 3), (div5hP1 / 4 + 0 + div5hP1))
        End If

        ' Rows from the third one down are drawn 1 pixel lower, and the bottom row 2 pixels lower.
        If fD = "" Then
            Graphics.DrawImage(bmBS1, 0, 0 + div5hP1 * 2 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "4" Then
            Graphics.DrawImage(bmb1, 0, 0 + div5hP1 * 2 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1, 0 + div5hP1 * 2 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "5" Then
            Graphics.DrawImage(bmb1, div4wP1, 0 + div5hP1 * 2 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1 * 2, 0 + div5hP1 * 2 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "6" Then
            Graphics.DrawImage(bmb1, div4wP1 * 2, 0 + div5hP1 * 2 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1 * 3, 0 + div5hP1 * 2 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "+" Then
            Graphics.DrawImage(bmb1, div4wP1 * 3, 0 + div5hP1 * 2 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If opt = 0 Or opt = 1 Or opt = 2 Then
            f1.DrawString("4", keyFont, keyBrush, (div4wP1 / 2.5), (div5hP1 / 4 + 0 + div5hP1 * 2))
            f1.DrawString("5", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1), (div5hP1 / 4 + 0 + div5hP1 * 2))
            f1.DrawString("6", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1 * 2), (div5hP1 / 4 + 0 + div5hP1 * 2))
        End If
        If opt = 3 Then
            f1.DrawString("4", keyFont, greyBrush, (div4wP1 / 2.5), (div5hP1 / 4 + 0 + div5hP1 * 2))
            f1.DrawString("5", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1), (div5hP1 / 4 + 0 + div5hP1 * 2))
            f1.DrawString("6", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1 * 2), (div5hP1 / 4 + 0 + div5hP1 * 2))
        End If

        If opt = 0 Then
            f1.DrawString("F", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1 * 3), (div5hP1 / 4 + 0 + div5hP1 * 2))
        End If
        If opt <> 0 Then
            f1.DrawString("F", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1 * 3), (div5hP1 / 4 + 0 + div5hP1 * 2))
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, 0, 0 + div5hP1 * 3 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "1" Then
            Graphics.DrawImage(bmb1, 0, 0 + div5hP1 * 3 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1, 0 + div5hP1 * 3 + 1, imageRec1, GraphicsUnit.Pixel)
        End If


        If fD = "2" Then
            Graphics.DrawImage(bmb1, div4wP1, 0 + div5hP1 * 3 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1 * 2, 0 + div5hP1 * 3 + 1, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "3" Then
            Graphics.DrawImage(bmb1, div4wP1 * 2, 0 + div5hP1 * 3 + 1, imageRec1, GraphicsUnit.Pixel)
        End If
        ' 1 is a digit of every base, so it is always drawn in keyBrush.
        f1.DrawString("1", keyFont, keyBrush, (div4wP1 / 2.5), (div5hP1 / 4 + 0 + div5hP1 * 3))
        If opt = 0 Or opt = 1 Or opt = 2 Then
            f1.DrawString("2", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1), (div5hP1 / 4 + 0 + div5hP1 * 3))
            f1.DrawString("3", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1 * 2), (div5hP1 / 4 + 0 + div5hP1 * 3))
        End If
        If opt = 3 Then
            f1.DrawString("2", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1), (div5hP1 / 4 + 0 + div5hP1 * 3))
            f1.DrawString("3", keyFont, greyBrush, (div4wP1 / 2.5 + div4wP1 * 2), (div5hP1 / 4 + 0 + div5hP1 * 3))
        End If

        ' imageRec3 copies a region two cells tall for the "=" cell, which carries the 0 label.
        ' The bottom row is drawn after it, so with fD empty that row's images paint over the
        ' lower half of this region.
        Dim imageRec3 As New Rectangle(0, 0, div4wP1, div5hP1 * 2)
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            bmb3 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs3.png").Replace("\", "/"))
            bmBS3 = New Bitmap((pathOnly & "\themes\" & thPath & "\b3.png").Replace("\", "/"))
        End If

        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Then

            bmb3 = New Bitmap((pathOnly & "\themes\" & thPath & "\b6.png").Replace("\", "/"))
            bmBS3 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs6.png").Replace("\", "/"))
        End If

        If fD = "" Then
            Graphics.DrawImage(bmBS1, div4wP1 * 3, 0 + div5hP1 * 3 + 1, imageRec3, GraphicsUnit.Pixel)
        End If

        If fD = "=" Then
            Graphics.DrawImage(bmb1, div4wP1 * 3, 0 + div5hP1 * 3 + 1, imageRec3, GraphicsUnit.Pixel)
        End If


        Dim imageRec4 As New Rectangle(0, 0, div4wP1 * 2, div5hP1)
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            bmb4 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs4.png").Replace("\", "/"))
            bmBS4 = New Bitmap((pathOnly & "\themes\" & thPath & "\b4.png").Replace("\", "/"))
        End If

        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Then
            bmb4 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs5.png").Replace("\", "/"))
            bmBS4 = New Bitmap((pathOnly & "\themes\" & thPath & "\b5.png").Replace("\", "/"))

        End If
        'IF
        If fD = "" Then
            Graphics.DrawImage(bmBS1, 0, 0 + div5hP1 * 4 + 2, imageRec1, GraphicsUnit.Pixel)
            Graphics.DrawImage(bmBS1, div4wP1, 0 + div5hP1 * 4 + 2, imageRec1, GraphicsUnit.Pixel)
            Graphics.DrawImage(bmBS1, div4wP1 * 2, 0 + div5hP1 * 4 + 2, imageRec1, GraphicsUnit.Pixel)
            Graphics.DrawImage(bmBS1, div4wP1 * 3, 0 + div5hP1 * 4 + 2, imageRec1, GraphicsUnit.Pixel)
        End If
        ' Bottom row cells are "hex", "dec", "oct" and "bin". Their normal images are drawn
        ' together in the block above.
        If fD = "hex" Then
            Graphics.DrawImage(bmb1, 0, 0 + div5hP1 * 4 + 2, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "dec" Then
            Graphics.DrawImage(bmb1, div4wP1, 0 + div5hP1 * 4 + 2, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "oct" Then
            Graphics.DrawImage(bmb1, div4wP1 * 2, 0 + div5hP1 * 4 + 2, imageRec1, GraphicsUnit.Pixel)
        End If

        If fD = "bin" Then
            Graphics.DrawImage(bmb1, div4wP1 * 3, 0 + div5hP1 * 4 + 2, imageRec1, GraphicsUnit.Pixel)
        End If

        ' Each opt branch writes the three other base names in keyBrush and its own name in black
        ' with a leading bullet (ChrW(8226)), which marks the current base.
        If opt = 0 Then
            f1.DrawString("dec", baseFont, keyBrush, (div4wP1 / 3 + div4wP1), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString("oct", baseFont, keyBrush, (div4wP1 / 3 + div4wP1 * 2), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString("bin", baseFont, keyBrush, (div4wP1 / 3 + div4wP1 * 3), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString(ChrW(8226) & "hex", baseFont, markBrush, (div4wP1 / 3), (div5hP1 / 4 + 0 + div5hP1 * 4))
        End If

        If opt = 1 Then
            f1.DrawString("hex", baseFont, keyBrush, (div4wP1 / 3), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString("oct", baseFont, keyBrush, (div4wP1 / 3 + div4wP1 * 2), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString("bin", baseFont, keyBrush, (div4wP1 / 3 + div4wP1 * 3), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString(ChrW(8226) & "dec", baseFont, markBrush, (div4wP1 / 3 + div4wP1), (div5hP1 / 4 + 0 + div5hP1 * 4))
        End If

        If opt = 2 Then
            f1.DrawString("hex", baseFont, keyBrush, (div4wP1 / 3), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString("dec", baseFont, keyBrush, (div4wP1 / 3 + div4wP1), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString("bin", baseFont, keyBrush, (div4wP1 / 3 + div4wP1 * 3), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString(ChrW(8226) & "oct", baseFont, markBrush, (div4wP1 / 3 + div4wP1 * 2), (div5hP1 / 4 + 0 + div5hP1 * 4))
        End If


        If opt = 3 Then
            f1.DrawString("hex", baseFont, keyBrush, (div4wP1 / 3), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString("dec", baseFont, keyBrush, (div4wP1 / 3 + div4wP1), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString("oct", baseFont, keyBrush, (div4wP1 / 3 + div4wP1 * 2), (div5hP1 / 4 + 0 + div5hP1 * 4))
            f1.DrawString(ChrW(8226) & "bin", baseFont, markBrush, (div4wP1 / 3 + div4wP1 * 3), (div5hP1 / 4 + 0 + div5hP1 * 4))

        End If

        ' 0 is valid in every base. It is drawn last, in the "=" cell at column 3 of the fourth
        ' row.
        f1.DrawString("0", keyFont, keyBrush, (div4wP1 / 2.5 + div4wP1 * 3), (div5hP1 / 4 + 0 + div5hP1 * 3))
        ' Every font, brush, bitmap and both Graphics objects are released on each call, since p1p
        ' runs on every paint and every key press.
        keyFont.Dispose() : baseFont.Dispose() : keyBrush.Dispose() : greyBrush.Dispose() : markBrush.Dispose()
        bmBS1.Dispose() : bmb1.Dispose() : bmb3.Dispose() : bmBS3.Dispose() : bmb4.Dispose() : bmBS4.Dispose()
        f1.Dispose() : Graphics.Dispose()

    End Sub
#End Region
#End Region
#Region "Panel1_MouseDown"
    ''' <summary>
    ''' Turns a tap on Panel1 into a key press by testing the screen position against each cell in
    ''' turn. The hit cell appends its character when opt allows it, then sets fD and redraws the
    ''' keypad so the cell shows pressed. Bottom row cells convert the entry and switch opt. At the
    ''' end the band is redrawn and the buzz is played.
    ''' </summary>
    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown

        ' Same cell size as in p1p, so the hit areas line up with the drawn grid.
        Dim div4wP1 As Double = ((Panel1.Width) / 4)
        Dim div5hP1 As Double = ((Panel1.Height) / 5)

        Dim clientTop As Integer = PointToScreen(Point.Empty).Y

        Dim keypadLeft As Integer = 0

        ' keypadLeft is the panel's left edge on screen. It is half the form width in orientations
        ' 1 and 3, matching Form2_Resize.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Then
            keypadLeft = 0
        End If

        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Then
            keypadLeft = Me.Width / 2
        End If

        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            keypadLeft = 0
        End If

        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            keypadLeft = Me.Width / 2
        End If

        ' MousePosition is in screen coordinates. Y is shifted by the display band (he) and the
        ' top offset (clientTop), and X by the panel's left edge (keypadLeft), before it is
        ' compared with the p1p grid. The comparisons are strict, so a tap exactly on a cell border
        ' hits no key.
        If MousePosition.X > 0 + keypadLeft And MousePosition.X < div4wP1 + keypadLeft Then
            ' Row 0. For example, with he 40, clientTop 26 and a 240 by 228 panel in portrait,
            ' cells are 60 by 45.6. A tap at screen (70, 100) then falls in column 1 (60 to 120)
            ' and row 0 (66 to 111.6): the B cell.
            If MousePosition.Y > he + clientTop And MousePosition.Y < he + div5hP1 + clientTop Then
                If opt = 0 Then
                    ' Chr(65) to Chr(70) append the letters A to F, which are taken only in
                    ' hexadecimal.
                    displayText.Text = displayText.Text & Chr(65)
                End If

                ' fD is set, and the cell drawn pressed, even when opt blocks the character.
                fD = "c"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 + keypadLeft And MousePosition.X < div4wP1 * 2 + keypadLeft Then
            If MousePosition.Y > he + clientTop And MousePosition.Y < he + div5hP1 + clientTop Then
                If opt = 0 Then
                    displayText.Text = displayText.Text & Chr(66)
                End If
                fD = "+-"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 * 2 + keypadLeft And MousePosition.X < div4wP1 * 3 + keypadLeft Then
            If MousePosition.Y > he + clientTop And MousePosition.Y < he + div5hP1 + clientTop Then
                If opt = 0 Then
                    displayText.Text = displayText.Text & Chr(67)
                End If
                fD = "/"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 * 3 + keypadLeft And MousePosition.X < div4wP1 * 4 + keypadLeft Then
            If MousePosition.Y > he + clientTop And MousePosition.Y < he + div5hP1 + clientTop Then
                If opt = 0 Then
                    displayText.Text = displayText.Text & Chr(68)
                End If
                fD = "*"
                p1p()
            End If
        End If

        If MousePosition.X > 0 + keypadLeft And MousePosition.X < div4wP1 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 And MousePosition.Y < he + div5hP1 * 2 + clientTop Then
                ' 7 is accepted in hexadecimal, decimal and octal; 8 and 9 below are accepted only
                ' in hexadecimal and decimal. & joins the integer as text, so 7 appends "7".
                If opt = 0 Or opt = 1 Or opt = 2 Then

                    displayText.Text = displayText.Text & 7
                End If
                fD = "7"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 + keypadLeft And MousePosition.X < div4wP1 * 2 + keypadLeft Then


            If MousePosition.Y > he + clientTop + div5hP1 And MousePosition.Y < he + div5hP1 * 2 + clientTop Then
                If opt = 0 Or opt = 1 Then

                    displayText.Text = displayText.Text & 8
                End If
                fD = "8"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 * 2 + keypadLeft And MousePosition.X < div4wP1 * 3 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 And MousePosition.Y < he + div5hP1 * 2 + clientTop Then
                If opt = 0 Or opt = 1 Then
                    displayText.Text = displayText.Text & 9
                End If
                fD = "9"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 * 3 + keypadLeft And MousePosition.X < div4wP1 * 4 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 And MousePosition.Y < he + div5hP1 * 2 + clientTop Then

                If opt = 0 Then
                    displayText.Text = displayText.Text & Chr(69)
                End If
                fD = "-"
                p1p()
            End If
        End If

        If MousePosition.X > 0 + keypadLeft And MousePosition.X < div4wP1 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 * 2 And MousePosition.Y < he + div5hP1 * 3 + clientTop Then

                If opt = 0 Or opt = 1 Or opt = 2 Then
                    displayText.Text = displayText.Text & 4
                End If
                fD = "4"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 + keypadLeft And MousePosition.X < div4wP1 * 2 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 * 2 And MousePosition.Y < he + div5hP1 * 3 + clientTop Then

                If opt = 0 Or opt = 1 Or opt = 2 Then
                    displayText.Text = displayText.Text & 5
                End If
                fD = "5"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 * 2 + keypadLeft And MousePosition.X < div4wP1 * 3 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 * 2 And MousePosition.Y < he + div5hP1 * 3 + clientTop Then
                If opt = 0 Or opt = 1 Or opt = 2 Then
                    displayText.Text = displayText.Text & 6
                End If
                fD = "6"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 * 3 + keypadLeft And MousePosition.X < div4wP1 * 4 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 * 2 And MousePosition.Y < he + div5hP1 * 3 + clientTop Then
                If opt = 0 Then
                    displayText.Text = displayText.Text & Chr(70)
                End If

                fD = "+"
                p1p()
            End If
        End If

        If MousePosition.X > 0 + keypadLeft And MousePosition.X < div4wP1 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 * 3 And MousePosition.Y < he + div5hP1 * 4 + clientTop Then
                ' 1 is a digit of every base, so it is appended without testing opt.
                displayText.Text = displayText.Text & 1
                fD = "1"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 + keypadLeft And MousePosition.X < div4wP1 * 2 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 * 3 And MousePosition.Y < he + div5hP1 * 4 + clientTop Then
                If opt = 0 Or opt = 1 Or opt = 2 Then

                    displayText.Text = displayText.Text & 2
                End If
                fD = "2"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 * 2 + keypadLeft And MousePosition.X < div4wP1 * 3 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 * 3 And MousePosition.Y < he + div5hP1 * 4 + clientTop Then

                If opt = 0 Or opt = 1 Or opt = 2 Then
                    displayText.Text = displayText.Text & 3
                End If
                fD = "3"
                p1p()
            End If
        End If

        If MousePosition.X > div4wP1 * 3 + keypadLeft And MousePosition.X < div4wP1 * 4 + keypadLeft Then
            If MousePosition.Y > he + clientTop + div5hP1 * 3 And MousePosition.Y < he + div5hP1 * 4 + clientTop Then

                ' The cell named "=" carries the 0 label, and 0 is valid in every base.
                displayText.Text = displayText.Text & 0
                fD = "="
                p1p()
            End If
        End If

        ' Base row. Any exception here is caught and dropped, including one from ConvertBase. opt
        ' and fD are set only after the conversion, so a failed conversion leaves the entry and
        ' the mode unchanged.
        Try
            Dim m As New NumberConverter
            If MousePosition.X > 0 + keypadLeft And MousePosition.X < div4wP1 + keypadLeft Then
                If MousePosition.Y > he + clientTop + div5hP1 * 4 And MousePosition.Y < he + div5hP1 * 5 + clientTop Then

                    ' An empty entry skips conversion, but the mode still switches.
                    If displayText.Text <> "" Then
                        ' The second argument is the base that opt stands for (1 gives 10, 0 gives
                        ' 16, 2 gives 8, 3 gives 2), and the third is this key's base. Pressing
                        ' the current base's key passes the same base twice.
                        If opt = 1 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 10, 16)
                        End If
                        If opt = 0 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 16, 16)
                        End If
                        If opt = 2 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 8, 16)
                        End If
                        If opt = 3 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 2, 16)
                        End If

                    End If

                    ' The first p1p and nText draw with the new text and the old opt. After opt
                    ' changes, the second p1p redraws the labels for the new base with this cell
                    ' pressed.
                    p1p()
                    nText()
                    opt = 0

                    fD = "hex"
                    p1p()
                End If
            End If

            If MousePosition.X > div4wP1 + keypadLeft And MousePosition.X < div4wP1 * 2 + keypadLeft Then
                If MousePosition.Y > he + clientTop + div5hP1 * 4 And MousePosition.Y < he + div5hP1 * 5 + clientTop Then

                    If displayText.Text <> "" Then
                        If opt = 1 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 10, 10)
                        End If
                        If opt = 0 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 16, 10)
                        End If
                        If opt = 2 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 8, 10)
                        End If
                        If opt = 3 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 2, 10)
                        End If
                    End If
                    p1p()
                    nText()
                    opt = 1

                    fD = "dec"
                    p1p()
                End If
            End If

            If MousePosition.X > div4wP1 * 2 + keypadLeft And MousePosition.X < div4wP1 * 3 + keypadLeft Then
                If MousePosition.Y > he + clientTop + div5hP1 * 4 And MousePosition.Y < he + div5hP1 * 5 + clientTop Then

                    If displayText.Text <> "" Then
                        If opt = 1 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 10, 8)
                        End If
                        If opt = 0 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 16, 8)
                        End If
                        If opt = 2 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 8, 8)
                        End If
                        If opt = 3 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 2, 8)
                        End If

                    End If


                    p1p()
                    nText()
                    opt = 2
                    fD = "oct"
                    p1p()
                End If
            End If

            If MousePosition.X > div4wP1 * 3 + keypadLeft And MousePosition.X < div4wP1 * 4 + keypadLeft Then
                If MousePosition.Y > he + clientTop + div5hP1 * 4 And MousePosition.Y < he + div5hP1 * 5 + clientTop Then

                    If displayText.Text <> "" Then
                        If opt = 1 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 10, 2)
                        End If
                        If opt = 0 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 16, 2)
                        End If
                        If opt = 2 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 8, 2)
                        End If
                        If opt = 3 Then
                            displayText.Text = m.ConvertBase(displayText.Text, 2, 2)
                        End If
                    End If

                    p1p()
                    nText()
                    opt = 3
                    fD = "bin"
                    p1p()
                End If
            End If

        Catch ex As Exception

        End Try

        ' Runs after any tap, whether or not it hit a cell: the band is redrawn, then the buzz
        ' plays.
        nText()
        vibra()
    End Sub
#End Region
#Region "Vibra"
    ''' <summary>
    ''' Short buzz after input. It does nothing when vib is 0 or the phone ringer is off. Otherwise
    ''' it sets every notification LED to blink, sleeps for the registry's "vibration interval",
    ''' then sets the LEDs off.
    ''' </summary>
    Private Sub vibra()

        If vib = 0 Then
            Return
        End If

        If (SystemState.PhoneRingerOff) Then
            Return
        End If

        SetVibrate(NotifyLedStatus.BLINK)

        ' Thread.Sleep takes the value as milliseconds and blocks the UI thread, so the form does
        ' not respond for the whole interval.
        Thread.Sleep(Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "vibration interval", Nothing))
        SetVibrate(NotifyLedStatus.OFF)

    End Sub

#Region "SetLed"
    ''' <summary>
    ''' Puts every LED the driver reports into stat. It returns False only when the count query
    ''' fails; the result of each per-LED call is not checked.
    ''' </summary>
    Public Function SetVibrate(ByVal stat As NotifyLedStatus) As Boolean
        ' query number of leds
        Dim cLeds As Integer
        Dim cLedInfo As New NotifyLedCountInfo()
        If (NLedGetDeviceInfo(NLED_COUNT_INFO_ID, cLedInfo)) Then
            cLeds = cLedInfo.cLeds
            ' enumerating over all leds setting the status
            Dim ledInfo As NotifyLedSettingsInfo = New NotifyLedSettingsInfo()
            ' One settings object serves every LED; only LedNum changes in the loop.
            ledInfo.OffOnBlink = stat
            Dim i As Integer
            ' Sends the settings to every LED from 0 up to one less than the count, so a count of
            ' 0 sends nothing.
            For i = 0 To cLeds - 1
                ledInfo.LedNum = i
                NLedSetDevice(NLED_SETTINGS_INFO_ID, ledInfo)
            Next
        Else
            Return False
        End If
        Return True
    End Function
#End Region
#End Region
#Region "OR1"
    ''' <summary>
    ''' Menu items 3 to 6 set the screen orientation to 0, 90, 180 and 270 degrees and tick
    ''' themselves.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
        ' flag clears every tick first, so the tick set next is the only one left.
        Me.flag()
        MenuItem3.Checked = True
    End Sub


#End Region
#Region "OR2"
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle90
        Me.flag()
        MenuItem4.Checked = True
    End Sub
#End Region
#Region "OR3"
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle180
        Me.flag()
        MenuItem5.Checked = True
    End Sub
#End Region
#Region "OR4"
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle270
        Me.flag()
        MenuItem6.Checked = True
    End Sub
#End Region
#Region "Flag"
    ''' <summary>
    ''' Unticks all four orientation items and buzzes; each caller ticks its own item afterwards.
    ''' </summary>
    Private Sub flag()
        MenuItem3.Checked = False
        MenuItem4.Checked = False
        MenuItem5.Checked = False
        MenuItem6.Checked = False
        vibra()
    End Sub
#End Region
#Region "Copy"
    ''' <summary>
    ''' Copies the entry text, as shown, to the clipboard.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        Clipboard.SetDataObject(displayText.Text)
        vibra()
    End Sub
#End Region
#Region "About"
    ''' <summary>
    ''' Shows the default instance of the about form, leaving this form open.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        about.Show()
        vibra()
    End Sub
#End Region
End Class

' Sets up, lays out and runs a calculator form on a Windows Mobile device. Load reads settings
' from the registry key HKEY_CURRENT_USER\Software\madly calc\calc, builds a theme subfolder from
' the screen size, then calls p1p and p2p. Resize places the two panels by orientation, and nText
' paints the display straight onto the form as a theme image, the number and the pending operator.
' Keys and menu items edit displayText.Text or call Calculate, which folds the display into
' variable1 using the one operator flag left set by reset_SignBits. The shared fields variable1,
' variable2, sign_Indicator and the flags must be updated before nText is called so the drawing
' matches them.
Imports System.Math
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Microsoft.WindowsMobile.Status
Imports Microsoft.Win32
Imports System.Media
Imports Microsoft.WindowsCE.Forms
Imports System.Runtime.CompilerServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' In landscape, he becomes an eighth of the screen width, so a 640-wide screen gives 80.
        ' In portrait he keeps the value it already had. Resize and nText use he as the height of
        ' the display strip above the panels.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            he = Screen.PrimaryScreen.Bounds.Width / 8
        End If

        ' The control stays hidden. Its Text holds the current entry, which nText draws as
        ' graphics.
        displayText.Hide()
        Panel2.Hide()

        vel = 2
        vDir = 1
        hDir = 1

        ' gSensor is set to 0 just before the test, so the check below does not enable Timer1.
        ' Only the G-sensor registry value at the next step can enable it.
        gSensor = 0
        If gSensor = 1 Then
            Timer1.Enabled = True
        End If

        ' A missing value comes back as Nothing, which compares unequal to 1, so vib keeps its
        ' prior value.
        If Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "vibration", Nothing) = 1 Then
            vib = 1
        End If

        If Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "G-sensor", Nothing) = 1 Then
            Timer1.Enabled = True
        End If

        ' No value, or one outside 0 to 3, leaves the current orientation unchanged.
        Select Case If(Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "ScreenOrientation", Nothing), -1)
            Case 0
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
            Case 1
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle90
            Case 2
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle180
            Case 3
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle270
        End Select

        thPath = Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "themes folder", Nothing)

        ' A stored 1 ticks MenuItem27 and starts Timer2. Any other value, or none, leaves both as
        ' they are.
        If Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "sleep", Nothing) = 1 Then
            MenuItem27.Checked = True
            Timer2.Enabled = True
        End If

        '-------
        Dim themeFound As Boolean
        themeFound = False

        ' The theme path is t1 plus one resolution folder. For example, a portrait 480x640 screen
        ' gives t1\VGA, and a size not listed gives t1\Other.
        thPath = "t1"

        ' The bounds are compared with numeric strings, which VB converts to numbers. Each width
        ' and height pair matches at most one line, so no more than one suffix is appended. A
        ' square 480x480 screen maps to SVGA.
        If Screen.PrimaryScreen.Bounds.Height = "640" And Screen.PrimaryScreen.Bounds.Width = "480" Then thPath = thPath & "\VGA" : themeFound = True
        If Screen.PrimaryScreen.Bounds.Height = "480" And Screen.PrimaryScreen.Bounds.Width = "640" Then thPath = thPath & "\VGA" : themeFound = True
        If Screen.PrimaryScreen.Bounds.Height = "320" And Screen.PrimaryScreen.Bounds.Width = "240" Then thPath = thPath & "\QVGA" : themeFound = True
        If Screen.PrimaryScreen.Bounds.Height = "240" And Screen.PrimaryScreen.Bounds.Width = "320" Then thPath = thPath & "\QVGA" : themeFound = True
        If Screen.PrimaryScreen.Bounds.Height = "320" And Screen.PrimaryScreen.Bounds.Width = "320" Then thPath = thPath & "\SQVGA" : themeFound = True
        If Screen.PrimaryScreen.Bounds.Height = "240" And Screen.PrimaryScreen.Bounds.Width = "400" Then thPath = thPath & "\WQVGA" : themeFound = True
        If Screen.PrimaryScreen.Bounds.Height = "400" And Screen.PrimaryScreen.Bounds.Width = "240" Then thPath = thPath & "\WQVGA" : themeFound = True
        If Screen.PrimaryScreen.Bounds.Height = "480" And Screen.PrimaryScreen.Bounds.Width = "480" Then thPath = thPath & "\SVGA" : themeFound = True
        If themeFound = False Then thPath = thPath & "\Other"

        ' p1p and p2p are called only after thPath has its final value.
        p1p()
        p2p()
    End Sub

    Private Sub Form1_Resize(ByVal s As Object, ByVal e As EventArgs) Handles Me.Resize
        ' While an is d1 or d2, resizing skips all layout and redrawing.
        If an = "d1" Or an = "d2" Then
            Return
        End If

        ' In landscape Panel1 takes the right half and Panel2 the left half. On a 640-wide form
        ' each is 320 wide. Both are shortened by he because they start he pixels down.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Then
            Panel1.Width = Me.Width / 2
            Panel1.Height = Me.ClientSize.Height - he
            Panel1.Left = Me.Width / 2
            Panel2.Width = Me.Width / 2
            Panel2.Height = Me.ClientSize.Height - he
            Panel1.Top = he
            Panel2.Top = he
            Panel2.Left = 0
            Panel2.Show()
            Panel1.Show()
            nText()
        End If

        ' In portrait, Panel1 alone spans the full width below the display strip. Panel2 is
        ' hidden, MenuItem28 is unticked, and p1p runs again before the display is redrawn.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Then
            Panel1.Width = Me.Width
            Panel1.Height = Me.ClientSize.Height - he
            Panel1.Left = 0
            Panel1.Top = he
            Panel2.Hide()
            Panel1.Show()
            MenuItem28.Checked = False
            p1p()
            nText()
        End If

        ' Angle270 uses exactly the same split layout as Angle90.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            Panel1.Width = Me.Width / 2
            Panel1.Height = Me.ClientSize.Height - he
            Panel1.Left = Me.Width / 2
            Panel2.Width = Me.Width / 2
            Panel2.Height = Me.ClientSize.Height - he
            Panel1.Top = he
            Panel2.Top = he
            Panel2.Left = 0
            Panel2.Show()
            Panel1.Show()
            nText()
        End If

        ' Upside-down portrait uses the same single-panel layout as Angle0.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            Panel1.Width = Me.Width
            Panel1.Height = Me.ClientSize.Height - he
            Panel1.Left = 0
            Panel1.Top = he
            Panel2.Hide()
            Panel1.Show()
            MenuItem28.Checked = False
            p1p()
            nText()
        End If

    End Sub

    ''' <summary>
    ''' Draws straight onto the form through CreateGraphics, so the display changes only when this
    ''' method runs. Every edit of displayText.Text in this class is followed by a call here.
    ''' </summary>
    Private Sub nText()
        Dim bmp As Bitmap
        Dim gr As Graphics
        ' shr still holds the size from the previous call. It is recomputed below before any text
        ' is drawn.
        Dim textFont As New Font("Courier New", shr, styleTXT)
        gr = Me.CreateGraphics()
        ' The background is the theme's ds4.png under pathOnly\themes\thPath, with backslashes
        ' turned into forward slashes. It is drawn at the top-left corner without scaling.
        bmp = New Bitmap((pathOnly & "\themes\" & thPath & "\ds4.png").Replace("\", "/"))
        gr.DrawImage(bmp, 0, 0)
        Dim bigFont As Font
        Dim shownFont As Font
        Dim displayBrush As New SolidBrush(Color.FromArgb(CInt(colorDisplayARGB)))
        Dim textSize As New SizeF
        textSize = gr.MeasureString(displayText.Text, textFont)
        Dim halfHe As Integer
        Dim signText As String = ""
        ' Each test overwrites signText, so the later flag would win if more than one were set.
        ' reset_SignBits normally leaves at most one set, and with none set the sign is empty.
        If addBit = 1 Then
            signText = "+"
        End If
        If subBit = 1 Then
            signText = "-"
        End If
        If multBit = 1 Then
            signText = "x"
        End If
        If divBit = 1 Then
            signText = "÷"
        End If
        If modBit = 1 Then
            signText = "%"
        End If
        If powerBit = 1 Then
            signText = "^"
        End If
        If permBit = 1 Then
            signText = "nPr"
        End If
        If combBit = 1 Then
            signText = "nCr"
        End If
        If andBit = 1 Then
            signText = "and"
        End If
        If orBit = 1 Then
            signText = "or"
        End If
        If xorBit = 1 Then
            signText = "xor"
        End If
        ' Assigning he / 2 to an Integer rounds it, so he = 80 gives 40.
        halfHe = he / 2
        bigFont = New Font("Courier New", halfHe, styleTXT)
        Dim bigTextSize As New SizeF
        bigTextSize = gr.MeasureString(displayText.Text, bigFont)
        ' Two sizes are tried. If the text measured at size he/2 is narrower than the form, it is
        ' drawn at he/2; otherwise it is drawn at he/4. With he = 80 that means size 40 or size
        ' 20. In both cases the text is right-aligned at Me.Width minus its measured width and
        ' centred vertically near he/2.
        If Me.Width > bigTextSize.Width Then
            shr = he / 2
            textFont.Dispose()
            textFont = New Font("Courier New", shr, styleTXT)
            textSize = gr.MeasureString(displayText.Text, textFont)
            shownFont = New Font("Courier New", shr, styleTXT2)
            gr.DrawString(displayText.Text, shownFont, displayBrush, Me.Width - textSize.Width, shr - textSize.Height / 2)
        End If
        If Me.Width <= bigTextSize.Width Then
            shr = he / 4
            textFont.Dispose()
            textFont = New Font("Courier New", shr, styleTXT)
            textSize = gr.MeasureString(displayText.Text, textFont)
            shownFont = New Font("Courier New", shr, styleTXT2)
            gr.DrawString(displayText.Text, shownFont, displayBrush, Me.Width - textSize.Width, halfHe - textSize.Height / 2)
        End If
        ' The operator symbol's size follows the form width, so a 480-wide form gives 19.2. It is
        ' drawn at the top-left corner (10, 5).
        Dim signFont As New Font("Courier New", CSng(Me.Width / 25), styleTXT2)
        gr.DrawString(signText, signFont, displayBrush, 10, 5)
        ' Every font, brush, bitmap and graphics object made in this call is disposed here, since
        ' nText runs on each keystroke.
        signFont.Dispose() : shownFont.Dispose() : bigFont.Dispose() : textFont.Dispose()
        displayBrush.Dispose() : bmp.Dispose() : gr.Dispose()
    End Sub

    Private Sub MenuItem3_Click(ByVal s As Object, ByVal e As EventArgs) Handles MenuItem3.Click
        If IsNumeric(displayText.Text) Then
            ' A negative number gives NaN.
            displayText.Text = Sqrt(displayText.Text)

            ' rounding
            Dim number As System.Decimal
            ' CInt of a missing registry value is 0, which leaves the result unrounded. Decimal
            ' rounding accepts only 0 to 28 places, and other values make Round throw. NaN is
            ' shown unrounded.
            Dim roundPlaces As Integer = CInt(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "Round", Nothing))
            If roundPlaces <> 0 AndAlso Decimal.TryParse(displayText.Text, Globalization.NumberStyles.Float, Nothing, number) Then
                displayText.Text = Round(number, roundPlaces)
            End If

            nText()
            vibra()
        End If
        ' The next digit starts a fresh entry.
        sign_Indicator = 1
    End Sub

    Private Sub MenuItem4_Click(ByVal s As Object, ByVal e As EventArgs) Handles MenuItem4.Click
        ' The key does nothing unless the display holds a number: not while it is empty or
        ' holds only a sign or the separator.
        If IsNumeric(displayText.Text) Then
            ' Calculate first settles any pending operation so that chains work: 2 + 3 then ^
            ' shows 5, and 5 is then raised to the next entry. powerBit is set afterwards so it
            ' applies to that next number.
            Calculate()
            reset_SignBits()
            powerBit = 1
            sign_Indicator = 1
            nText()
            vibra()
        End If
    End Sub

    Private Sub MenuItem5_Click(ByVal s As Object, ByVal e As EventArgs) Handles MenuItem5.Click
        If IsNumeric(displayText.Text) Then
            ' Math.Sin takes radians, and the display text is converted to Double for the call.
            displayText.Text = Sin(displayText.Text)
            ' Either a dot or a comma in the converted result becomes chart(), so the display
            ' always uses the separator the Decimal key inserts.
            displayText.Text = displayText.Text.Replace(".", chart)
            displayText.Text = displayText.Text.Replace(",", chart)
            nText()
            vibra()
        End If
        sign_Indicator = 1
    End Sub

    Private Sub MenuItem6_Click(ByVal s As Object, ByVal e As EventArgs) Handles MenuItem6.Click
        If IsNumeric(displayText.Text) Then
            displayText.Text = Cos(displayText.Text)
            displayText.Text = displayText.Text.Replace(".", chart)
            displayText.Text = displayText.Text.Replace(",", chart)
            nText()
            vibra()
        End If
        sign_Indicator = 1
    End Sub

    Private Sub MenuItem7_Click(ByVal s As Object, ByVal e As EventArgs) Handles MenuItem7.Click
        If IsNumeric(displayText.Text) Then
            displayText.Text = Tan(displayText.Text)
            displayText.Text = displayText.Text.Replace(".", chart)
            displayText.Text = displayText.Text.Replace(",", chart)
            nText()
            vibra()
        End If
        sign_Indicator = 1
    End Sub

    Private Sub MenuItem8_Click(ByVal s As Object, ByVal e As EventArgs) Handles MenuItem8.Click
        If IsNumeric(displayText.Text) Then
            ' Same steps as the power key, but modBit is left pending.
            Calculate()
            reset_SignBits()
            modBit = 1
            sign_Indicator = 1
            nText()
            vibra()
        End If
    End Sub

    Private Sub MenuItem9_Click(ByVal s As Object, ByVal e As EventArgs) Handles MenuItem9.Click
        If IsNumeric(displayText.Text) Then
            ' The division is done in Double, so an entry of 0 gives infinity instead of an
            ' exception.
            displayText.Text = 1 / displayText.Text
            displayText.Text = displayText.Text.Replace(".", chart)
            displayText.Text = displayText.Text.Replace(",", chart)
            nText()
            vibra()
        End If
        sign_Indicator = 1
    End Sub

    Private Sub MenuItem12_Click(ByVal s As Object, ByVal e As EventArgs) Handles MenuItem12.Click
        If IsNumeric(displayText.Text) Then
            displayText.Text = Sinh(displayText.Text)
            displayText.Text = displayText.Text.Replace(".", chart)
            displayText.Text = displayText.Text.Replace(",", chart)
            nText()
            vibra()
        End If
        sign_Indicator = 1
    End Sub

    Private Sub MenuItem13_Click(ByVal s As Object, ByVal e As EventArgs) Handles MenuItem13.Click
        If IsNumeric(displayText.Text) Then
            displayText.Text = Cosh(displayText.Text)
            displayText.Text = displayText.Text.Replace(".", chart)
            displayText.Text = displayText.Text.Replace(",", chart)
            nText()
            vibra()
        End If
        sign_Indicator = 1
    End Sub

    Private Sub MenuItem14_Click(ByVal s As Object, ByVal e As EventArgs) Handles MenuItem14.Click
        If IsNumeric(displayText.Text) Then
            displayText.Text = Tanh(displayText.Text)
            displayText.Text = displayText.Text.Replace(".", chart)
            displayText.Text = displayText.Text.Replace(",", chart)
            nText()
        End If
        sign_Indicator = 1
        ' Unlike the other function keys, vibra here runs whether or not the display held a
        ' number.
        vibra()
    End Sub

#Region "calc"

    ''' <summary>
    ''' Applies the pending operation to variable1 and the number on the display, shows the
    ''' result and keeps it in variable1 for the next operation. With no operation pending it
    ''' only takes the display's number into variable1.
    ''' </summary>
    Private Sub Calculate()
        ' Callers check IsNumeric first, so CDbl gets a number. For example, with variable1 = 7,
        ' display 2 and divBit set, the display shows 3.5 and variable1 becomes 3.5.
        variable2 = CDbl(displayText.Text)
        If addBit = 1 Then displayText.Text = variable1 + variable2
        If subBit = 1 Then displayText.Text = variable1 - variable2
        If multBit = 1 Then displayText.Text = variable1 * variable2
        ' Double division by zero yields infinity, or NaN for 0 / 0, and no exception.
        If divBit = 1 Then displayText.Text = variable1 / variable2
        ' Mod on Doubles keeps the sign of variable1, so -7 Mod 3 gives -1.
        If modBit = 1 Then displayText.Text = variable1 Mod variable2
        If powerBit = 1 Then displayText.Text = variable1 ^ variable2
        ' nPr = n! / (n - r)!, so 5 and 2 give 120 / 6 = 20.
        If permBit = 1 Then displayText.Text = Factorial(variable1) / Factorial(variable1 - variable2)
        ' nCr = n! / (r! (n - r)!), so 5 and 2 give 120 / (2 * 6) = 10.
        If combBit = 1 Then displayText.Text = Factorial(variable1) / (Factorial(variable2) * Factorial(variable1 - variable2))
        ' VB converts both operands to whole numbers for the bitwise operators. So 6 And 3 = 2, 6
        ' Or 3 = 7 and 6 Xor 3 = 5.
        If andBit = 1 Then displayText.Text = variable1 And variable2
        If orBit = 1 Then displayText.Text = variable1 Or variable2
        If xorBit = 1 Then displayText.Text = variable1 Xor variable2
        ' variable1 is read back from the display text, so it holds exactly the value the text
        ' parses to.
        variable1 = CDbl(displayText.Text)
    End Sub

    ''' <summary>
    ''' Clears every operator flag.
    ''' </summary>
    Private Sub reset_SignBits()
        addBit = 0 : subBit = 0 : multBit = 0 : divBit = 0 : modBit = 0 : powerBit = 0
        permBit = 0 : combBit = 0 : andBit = 0 : orBit = 0 : xorBit = 0
    End Sub

    ''' <summary>
    ''' n! = 1 * 2 * ... * n; 0! and 1! are 1.
    ''' </summary>
    Function Factorial(ByVal n As Double) As Double
        Factorial = 1
        ' The loop bound n is converted to Integer, so 4.6 runs to 5. Any n below 2, negatives
        ' included, skips the loop and returns 1. Above 170 the Double product overflows to
        ' infinity.
        For i As Integer = 2 To n
            Factorial *= i
        Next
    End Function

    Function chart() As String
        ' CStr(0.5) follows the current culture, giving 0.5 or 0,5. Mid then takes the one
        ' character at position 2, since Len - 2 = 1, which is the decimal separator.
        chart = CStr(0.5)
        chart = Mid$(chart, 2, Len(chart) - 2)
    End Function

    Public Shared Sub PowerOff()
        ' Because the Screen object cannot be directly used, you must call a 
        ' public Win32 API function to obtain a meaningful device context. 
        Dim hdc As IntPtr = GetDC(IntPtr.Zero)

        ' Initialize a byte array with the structure length, the version
        ' and the power state set to 4 (off). 
        Dim ptrData As [Byte]() = {12, 0, 0, 0, 1, 0, 0, 0, 4, 0, 0, 0, 0}

        ' Call ExtEscape, passing in the appropriate parameters. 
        ExtEscapeSet(hdc, SETPOWERMANAGEMENT, 12, ptrData, 0, IntPtr.Zero)
        ' The screen DC taken by GetDC is released on each call.
        ReleaseDC(IntPtr.Zero, hdc)

    End Sub

    Public Shared Sub PowerOn()
        Dim hdc As IntPtr = GetDC(IntPtr.Zero)
        ' Sends the same 12-byte SETPOWERMANAGEMENT request as PowerOff, differing only in the
        ' power-state field.
        Dim ptrData As [Byte]() = {12, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0, 0}
        ExtEscapeSet(hdc, SETPOWERMANAGEMENT, 12, ptrData, 0, IntPtr.Zero)
        ReleaseDC(IntPtr.Zero, hdc)
    End Sub

    Private Sub Form1_KeyDown(ByVal s As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

        ' don starts True, so the first End press calls PowerOff and the second calls PowerOn.
        ' Return stops the same key from reaching the digit and operator checks below.
        If e.KeyCode = Keys.End Then
            If don = True Then PowerOff() : don = False : Return
            If don = False Then PowerOn() : don = True : Return
        End If

        ' Each digit key works the same way. Right after an operator or function (sign_Indicator =
        ' 1), the digit replaces the display and clears the flag; otherwise it is appended. So 12,
        ' then a multiply key, then 3 shows 3, and a further 4 gives 34.
        If e.KeyCode = Keys.D0 Then
            If sign_Indicator = 0 Then
                displayText.Text = displayText.Text & 0
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = 0
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        End If
        If e.KeyCode = Keys.D1 Then
            If sign_Indicator = 0 Then
                displayText.Text = displayText.Text & 1
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = 1
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        End If
        If e.KeyCode = Keys.D2 Then
            If sign_Indicator = 0 Then
                displayText.Text = displayText.Text & 2
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = 2
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        End If
        If e.KeyCode = Keys.D3 Then
            If sign_Indicator = 0 Then
                displayText.Text = displayText.Text & 3
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = 3
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        End If
        If e.KeyCode = Keys.D4 Then
            If sign_Indicator = 0 Then
                displayText.Text = displayText.Text & 4
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = 4
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        End If
        If e.KeyCode = Keys.D5 Then
            If sign_Indicator = 0 Then
                displayText.Text = displayText.Text & 5
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = 5
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        End If
        If e.KeyCode = Keys.D6 Then
            If sign_Indicator = 0 Then
                displayText.Text = displayText.Text & 6
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = 6
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        End If
        If e.KeyCode = Keys.D7 Then
            If sign_Indicator = 0 Then
                displayText.Text = displayText.Text & 7
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = 7
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        End If
        If e.KeyCode = Keys.D8 Then
            If sign_Indicator = 0 Then
                displayText.Text = displayText.Text & 8
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = 8
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        End If
        If e.KeyCode = Keys.D9 Then
            If sign_Indicator = 0 Then
                displayText.Text = displayText.Text & 9
                nText()
            ElseIf sign_Indicator = 1 Then
                displayText.Text = 9
                sign_Indicator = 0
                nText()
            End If
            fl = 1
        End If
        If e.KeyCode = Keys.C Then
            ' Clear empties the display and resets both operands, memoryVariable and all operator
            ' flags. sign_Indicator is set to 0, so the next digit is appended to the empty text.
            displayText.Text = ""
            sign_Indicator = 0
            variable1 = 0
            variable2 = 0
            memoryVariable = 0
            reset_SignBits()
            nText()
        End If
        If e.KeyCode = Keys.Back Then
            ' A nonzero length converts to True, so an empty display ignores Backspace.
            If displayText.Text.Length Then
                displayText.Text = displayText.Text.Remove(displayText.Text.Length - 1, 1)
                nText()
            End If
        End If
        If e.KeyCode = Keys.Decimal Then
            Dim character As Char
            Dim hasSeparator As Integer = 0
            ' The separator is refused right after an operator, and also when the entry already
            ' contains one. Otherwise it is appended, so 12 becomes 12. in a culture that uses a
            ' dot.
            If sign_Indicator = 1 Then
                Return
            End If
            For x = 0 To displayText.Text.Count - 1
                character = displayText.Text.Chars(x)
                If character = chart() Then
                    hasSeparator = 1
                    nText()
                End If
            Next

            If hasSeparator = 1 Then
                Return
            End If

            displayText.Text = displayText.Text & chart()
            nText()
        End If
        ' Divide, multiply and subtract all settle the pending operation through Calculate, then
        ' mark the new operator. For example, 8 ÷ 2 followed by × shows 4 and waits for the next
        ' factor.
        If e.KeyCode = Keys.Divide Then
            If IsNumeric(displayText.Text) Then
                Calculate()
                reset_SignBits()
                divBit = 1
                sign_Indicator = 1
                nText()
            End If
        End If
        If e.KeyCode = Keys.Multiply Then
            If IsNumeric(displayText.Text) Then
                Calculate()

                reset_SignBits()
                multBit = 1
                sign_Indicator = 1
                nText()
            End If
        End If
        If e.KeyCode = Keys.Subtract Then
            If IsNumeric(displayText.Text) Then
                variable2 = CDbl(displayText.Text)
                Calculate()
                reset_SignBits()
                subBit = 1
                sign_Indicator = 1
                nText()
            End If
        End If
        If e.KeyCode = Keys.Up Then
        End If

        If e.KeyCode = Keys.Down Then
        End If

        If e.KeyCode = Keys.Left Then
        End If
        If e.KeyCode = Keys.Right Then
        End If
        If e.KeyCode = Keys.Enter Then
        End If
    End Sub

#End Region

    Private Sub Panel2_GotFocus(ByVal s As Object, ByVal e As EventArgs) Handles Panel2.GotFocus
    End Sub

    Private Sub Panel1_GotFocus(ByVal s As Object, ByVal e As EventArgs) Handles Panel1.GotFocus
    End Sub

    Private Sub Panel1_Click(ByVal s As Object, ByVal e As EventArgs) Handles Panel1.Click
    End Sub

End Class

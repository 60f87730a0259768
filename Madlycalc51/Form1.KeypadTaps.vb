' Turns a stylus tap on the calculator's keypad panel into a key press and applies it to the
' display and the calculator state shared across Form1. The handler builds a grid of 4 columns by
' 5 rows from Panel1's size. It tests the tap's screen position against each cell's bounds, and in
' landscape orientations it moves the grid to the right. Digit, sign, clear and separator keys
' edit displayText directly, while operator and equals keys call Calculate and reset_SignBits
' before setting one operation flag. Each handled key stores its label in fD and then calls p1p.
Imports Microsoft.WindowsCE.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every key block is its own If with strict bounds, so a tap exactly on a cell edge matches no
    ''' key, and because the cells do not overlap, at most one key runs. The event args are not
    ''' read: the position comes from MousePosition, which is in screen coordinates, so bounds are
    ''' shifted by clientTop and keypadLeft. The rows hold clear, sign, divide and multiply; then 7,
    ''' 8, 9 and subtract; then 4, 5, 6 and add; then 1, 2, 3 and equals; and last 0 across two
    ''' columns and the separator. Equals reaches down through the last row.
    ''' </summary>
    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        ' The cell size. For example, a panel 240 wide gives columns 60 wide, so column 2 spans
        ' 120 to 180.
        Dim columnWidth As Double = Panel1.Width / 4
        ' Five rows of keys. For example, a panel 250 high gives rows 50 high, so the 7 row spans
        ' he + clientTop + 50 to he + clientTop + 100.
        Dim rowHeight As Double = Panel1.Height / 5
        ' number and roundPlaces serve only the equals key's rounding, and character holds one
        ' display character during the separator scan.
        Dim number As Decimal
        Dim roundPlaces As Integer
        Dim character As Char

        ' Where the client area begins on the screen: on the phone the taskbar's height, for
        ' example 26. This value and he are added to every row bound.
        Dim clientTop As Integer = PointToScreen(Point.Empty).Y
        ' Horizontal offset of the keypad on screen. Angle0 and Angle180 leave it at 0. The two
        ' landscape angles put the keypad on the form's right half, so a form 320 wide gives 160
        ' and the first column spans 160 to 160 + columnWidth. Me.Width / 2 is rounded when stored
        ' in this Integer. X bounds add only this offset, not the form's own screen X.
        Dim keypadLeft As Integer = 0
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
        '------'1
        If MousePosition.X > (0 + keypadLeft) And MousePosition.X < columnWidth + keypadLeft Then
            If MousePosition.Y > (he + clientTop) And MousePosition.Y < (he + rowHeight + clientTop) Then

                ' Clear empties the display and zeroes the sign flag, both operands, the memory
                ' value and the operation flags.
                displayText.Text = ""
                sign_Indicator = 0 : variable1 = 0 : variable2 = 0 : memoryVariable = 0 : reset_SignBits() : nText()
                fD = "c"
                p1p()
            End If
        End If
                '------'2
        If MousePosition.X > columnWidth + keypadLeft And MousePosition.X < (columnWidth * 2) + keypadLeft Then
            If MousePosition.Y > (he + clientTop) And MousePosition.Y < (he + rowHeight + clientTop) Then

                ' A display of just "-" is emptied, and the handler returns at once, which skips
                ' fD, p1p and the vibra call at the end. An empty display gets a leading "-", so
                ' the digits typed next form a negative number.
                If displayText.Text = "-" Then
                    displayText.Text = "" : nText()
                    Exit Sub
                ElseIf displayText.Text.Length = 0 Then
                    displayText.Text &= "-"
                    nText()
                ElseIf IsNumeric(displayText.Text) Then
                    ' A numeric display is negated through Double and written back as text, so it
                    ' is reformatted: "012" becomes "-12" and "5." becomes "-5". Digits beyond
                    ' Double precision are lost.
                    displayText.Text = CDbl(displayText.Text) * -1
                    nText()
                End If
                fD = "+-"
                p1p()
            End If

        End If
        '-------'3
        If MousePosition.X > (columnWidth * 2 + keypadLeft) And MousePosition.X < (columnWidth * 3 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop) And MousePosition.Y < (he + rowHeight + clientTop) Then

                ' Operator keys do nothing unless the display holds a number: not while it is
                ' empty or holds only a sign or the separator. Otherwise the pending operation
                ' runs first. Then only the new operator's flag is set, and sign_Indicator = 1
                ' makes the next digit replace the display.
                If IsNumeric(displayText.Text) Then
                    Calculate()
                    reset_SignBits()
                    divBit = 1
                    sign_Indicator = 1 : nText()
                End If
                fD = "/"
                p1p()
            End If

        End If
        '---''4
        If MousePosition.X > (columnWidth * 3 + keypadLeft) And MousePosition.X < (columnWidth * 4 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop) And MousePosition.Y < (he + rowHeight + clientTop) Then

                If IsNumeric(displayText.Text) Then
                    Calculate()
                    reset_SignBits()
                    multBit = 1
                    sign_Indicator = 1 : nText()
                End If
                fD = "*"
                p1p()
            End If

        End If
        '----'5
        If MousePosition.X > (0 + keypadLeft) And MousePosition.X < (columnWidth + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight) And MousePosition.Y < (rowHeight * 2 + he + clientTop) Then

                ' With sign_Indicator at 0 the digit is appended, so "12" and a tap on 7 give
                ' "127". At 1, which is set after an operator or equals, the digit replaces the
                ' display and sign_Indicator returns to 0 so that later digits append.
                If sign_Indicator = 0 Then
                    displayText.Text &= 7
                    nText()
                ElseIf sign_Indicator = 1 Then
                    displayText.Text = 7
                    sign_Indicator = 0
                    nText()
                End If
                ' fl is set to 1 by every digit key and by no other key in this handler.
                fl = 1
                fD = "7"
                p1p()
            End If
        End If
        '-----'6
        If MousePosition.X > (columnWidth + keypadLeft) And MousePosition.X < (columnWidth * 2 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight) And MousePosition.Y < (rowHeight * 2 + he + clientTop) Then

                If sign_Indicator = 0 Then
                    displayText.Text &= 8
                    nText()
                ElseIf sign_Indicator = 1 Then
                    displayText.Text = 8
                    sign_Indicator = 0
                    nText()
                End If
                fl = 1
                fD = "8"
                p1p()
            End If
        End If
        '-----'7
        If MousePosition.X > (columnWidth * 2 + keypadLeft) And MousePosition.X < (columnWidth * 3 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight) And MousePosition.Y < (rowHeight * 2 + he + clientTop) Then

                If sign_Indicator = 0 Then
                    displayText.Text &= 9
                    nText()
                ElseIf sign_Indicator = 1 Then
                    displayText.Text = 9
                    sign_Indicator = 0
                    nText()
                End If
                fl = 1
                fD = "9"
                p1p()
            End If
        End If
        '-------'8
        If MousePosition.X > (columnWidth * 3 + keypadLeft) And MousePosition.X < (columnWidth * 4 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight) And MousePosition.Y < (rowHeight * 2 + he + clientTop) Then

                If IsNumeric(displayText.Text) Then
                    ' Only this operator key copies the display text into variable2 before
                    ' Calculate runs; the other operator keys call Calculate directly.
                    variable2 = displayText.Text
                    Calculate()
                    reset_SignBits()
                    subBit = 1
                    sign_Indicator = 1 : nText()
                End If
                fD = "-"
                p1p()
            End If
        End If
        '----------'9
        If MousePosition.X > (0 + keypadLeft) And MousePosition.X < (columnWidth + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight * 2) And MousePosition.Y < (rowHeight * 3 + he + clientTop) Then

                If sign_Indicator = 0 Then
                    displayText.Text &= 4
                    nText()
                ElseIf sign_Indicator = 1 Then
                    displayText.Text = 4
                    sign_Indicator = 0
                    nText()
                End If
                fl = 1
                fD = "4"
                p1p()
            End If
        End If
        '--------'10
        If MousePosition.X > (columnWidth + keypadLeft) And MousePosition.X < (columnWidth * 2 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight * 2) And MousePosition.Y < (rowHeight * 3 + he + clientTop) Then

                If sign_Indicator = 0 Then
                    displayText.Text &= 5
                    nText()
                ElseIf sign_Indicator = 1 Then
                    displayText.Text = 5
                    sign_Indicator = 0
                    nText()
                End If
                fl = 1
                fD = "5"
                p1p()
            End If
        End If
        '-----------'11
        If MousePosition.X > (columnWidth * 2 + keypadLeft) And MousePosition.X < (columnWidth * 3 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight * 2) And MousePosition.Y < (rowHeight * 3 + he + clientTop) Then

                If sign_Indicator = 0 Then
                    displayText.Text &= 6
                    nText()
                ElseIf sign_Indicator = 1 Then
                    displayText.Text = 6
                    sign_Indicator = 0
                    nText()
                End If
                fl = 1
                fD = "6"
                p1p()
            End If
        End If
        '----'12
        If MousePosition.X > (columnWidth * 3 + keypadLeft) And MousePosition.X < (columnWidth * 4 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight * 2) And MousePosition.Y < (rowHeight * 3 + he + clientTop) Then

                If IsNumeric(displayText.Text) Then
                    Calculate()
                    reset_SignBits()
                    addBit = 1
                    sign_Indicator = 1 : nText()
                End If
                fD = "+"
                p1p()
            End If
        End If
        '-------'13
        If MousePosition.X > (keypadLeft + 0) And MousePosition.X < (columnWidth + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight * 3) And MousePosition.Y < (rowHeight * 4 + he + clientTop) Then

                If sign_Indicator = 0 Then
                    displayText.Text &= 1
                    nText()
                ElseIf sign_Indicator = 1 Then
                    displayText.Text = 1
                    sign_Indicator = 0
                    nText()
                End If
                fl = 1
                fD = "1"
                p1p()
            End If
        End If
        '-----'14
        If MousePosition.X > (columnWidth + keypadLeft) And MousePosition.X < (columnWidth * 2 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight * 3) And MousePosition.Y < (rowHeight * 4 + he + clientTop) Then

                If sign_Indicator = 0 Then
                    displayText.Text &= 2
                    nText()
                ElseIf sign_Indicator = 1 Then
                    displayText.Text = 2
                    sign_Indicator = 0
                    nText()
                End If
                fl = 1
                fD = "2"
                p1p()
            End If
        End If
        '-------'15
        If MousePosition.X > (columnWidth * 2 + keypadLeft) And MousePosition.X < (columnWidth * 3 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight * 3) And MousePosition.Y < (rowHeight * 4 + he + clientTop) Then

                If sign_Indicator = 0 Then
                    displayText.Text &= 3
                    nText()
                ElseIf sign_Indicator = 1 Then
                    displayText.Text = 3
                    sign_Indicator = 0
                    nText()
                End If
                fl = 1
                fD = "3"
                p1p()
            End If
        End If
        '-----'16
        If MousePosition.X > (columnWidth * 3 + keypadLeft) And MousePosition.X < (columnWidth * 4 + keypadLeft) Then
            ' Equals spans two rows, from the top of the 1 row down to the bottom of the panel, so
            ' it also sits beside the 0 and separator keys.
            If MousePosition.Y > (he + clientTop + rowHeight * 3) And MousePosition.Y < (rowHeight * 5 + he + clientTop) Then

                If IsNumeric(displayText.Text) Then
                    Calculate()
                    reset_SignBits()

                    ' If the "Round" value or its key is missing, GetValue returns Nothing. That
                    ' converts to 0, so the result is not rounded. Math.Round throws for a place
                    ' count outside 0 to 28. A result that a Decimal cannot hold, such as Infinity
                    ' from 1 / 0, NaN or 1E+30, is shown unrounded.
                    roundPlaces = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "Round", Nothing)
                    If roundPlaces <> 0 AndAlso Decimal.TryParse(displayText.Text, Globalization.NumberStyles.Float, Nothing, number) Then
                        displayText.Text = Math.Round(number, roundPlaces)
                    End If
                    nText()
                End If
                ' Set even when the display is not numeric, so the next digit starts a new number
                ' instead of extending the result.
                sign_Indicator = 1
                fD = "="
                p1p()
            End If
        End If
        '-------'17
        If MousePosition.X > (0 + keypadLeft) And MousePosition.X < (columnWidth * 2 + keypadLeft) Then
            ' The 0 key spans the first two columns, for example 0 to 120 on a 240-wide portrait
            ' panel. Leading zeros are not stripped, so a 0 appended to "0" gives "00".
            If MousePosition.Y > (he + clientTop + rowHeight * 4) And MousePosition.Y < (rowHeight * 5 + he + clientTop) Then

                If sign_Indicator = 0 Then
                    displayText.Text &= 0
                    nText()
                ElseIf sign_Indicator = 1 Then
                    displayText.Text = 0
                    sign_Indicator = 0
                    nText()
                End If
                fl = 1
                fD = "0"
                p1p()
            End If
        End If
        '-------'18
        If MousePosition.X > (columnWidth * 2 + keypadLeft) And MousePosition.X < (columnWidth * 3 + keypadLeft) Then
            If MousePosition.Y > (he + clientTop + rowHeight * 4) And MousePosition.Y < (rowHeight * 5 + he + clientTop) Then

                Dim hasSeparator As Integer = 0
                ' While sign_Indicator is 1, right after an operator or equals, the separator tap
                ' leaves the display unchanged, and the next digit still replaces it.
                If sign_Indicator = 1 Then
                Else
                    ' Each character is compared with the string chart() returns. A match blocks
                    ' the append below, so a number holds at most one separator, and nText runs
                    ' once per match found.
                    For n As Integer = 0 To displayText.Text.Count - 1
                        character = displayText.Text(n)
                        If CStr(character) = chart() Then
                            hasSeparator = 1
                            nText()
                        End If
                    Next
                    If Not hasSeparator = 1 Then
                        ' Appended even to an empty display, which then holds the separator alone.
                        displayText.Text &= chart()
                        nText()
                    End If
                End If
                fD = "."
                p1p()
            End If

        End If
        ' Runs after every tap that gets here, including taps outside all keys or on a cell edge.
        ' Only the sign key's early exit skips it.
        vibra()
    End Sub

End Class

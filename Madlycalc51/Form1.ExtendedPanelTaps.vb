Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Panel2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseDown
      ' The pad is cut into 4 columns of columnWidth and rows of rowHeight. With Panel2.Width 240,
      ' the columns are 0–60, 60–120, 120–180 and 180–240.
      Dim columnWidth As Double = Panel2.Width / 4
      Dim rowHeight As Double = Panel1.Height / 5

      ' Where the client area begins on the screen (on the phone, the taskbar's height).
      ' MousePosition is in screen coordinates, so he and this offset shift each row band.
      Dim clientTop As Integer = PointToScreen(Point.Empty).Y

      ' answer panel for the title row, which opens the context menu
      If MousePosition.X > 0 And MousePosition.X < Panel2.Width Then
        ' Every band uses strict > and <, so a tap exactly on a cell border hits no cell.
        If MousePosition.Y > he + clientTop And _
            MousePosition.Y < rowHeight + he + clientTop Then
          ' fD is set before p2p runs and cleared after the menu call, so p2p runs once with "D"
          ' and once with an empty string. The tap ends when the menu has closed, as MousePosition
          ' is then where an item was chosen.
          fD = "D"
          p2p()
          ContextMenu1.Show(Panel2, New System.Drawing.Point((Panel2.Width / 2), (Panel2.Height / 10)))
          fD = ""
          p2p()
          vibra() : Exit Sub
        End If
      End If

      ' answer panel for bitwise and
      If MousePosition.X > 0 And MousePosition.X < columnWidth Then
        If MousePosition.Y > he + clientTop + rowHeight And _
            MousePosition.Y < he + clientTop + 2 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            ' Calculate runs before the flags are reset and the new one is set, so it still sees
            ' the operation chosen earlier.
            Calculate()
            reset_SignBits()
            andBit = 1
            sign_Indicator = 1
            nText()
          End If

          fD = "and"
          p2p()
        End If
      End If

      ' answer panel for bit not
      If MousePosition.X > columnWidth And MousePosition.X < columnWidth * 2 Then
        If MousePosition.Y > he + clientTop + rowHeight And _
            MousePosition.Y < he + clientTop + 2 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            variable1 = CDbl(displayText.Text)
            ' Not on a Double converts it to Long first, then complements the bits. For example 5
            ' gives -6, and 2.5 rounds to 2 and gives -3.
            variable1 = Not variable1
            displayText.Text = CStr(variable1)
            sign_Indicator = 1
            nText()
          End If

          fD = "not"
          p2p()
        End If
      End If

      ' answer panel for bitwise xor
      If MousePosition.X > columnWidth * 2 And MousePosition.X < columnWidth * 3 Then
        If MousePosition.Y > he + clientTop + rowHeight And _
            MousePosition.Y < he + clientTop + 2 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            Calculate()
            reset_SignBits()
            xorBit = 1
            sign_Indicator = 1
            nText()
          End If

          fD = "xor"
          p2p()
        End If
      End If

      ' answer panel for bitwise or
      If MousePosition.X > columnWidth * 3 And MousePosition.X < columnWidth * 4 Then
        If MousePosition.Y > he + clientTop + rowHeight And _
            MousePosition.Y < he + clientTop + 2 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            Calculate()
            reset_SignBits()
            orBit = 1
            sign_Indicator = 1
            nText()
          End If

          fD = "or"
          p2p()
        End If
      End If

      ' answer panel for log
      If MousePosition.X > 0 And MousePosition.X < columnWidth Then
        If MousePosition.Y > he + clientTop + 2 * rowHeight And _
             MousePosition.Y < he + clientTop + 3 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            ' CDbl throws on text that is not a number. Log is the natural log, so 0 gives
            ' -Infinity and a negative value gives NaN.
            displayText.Text = CStr(Log(CDbl(displayText.Text)))
            nText()
          End If
          ' Unlike the bitwise cells, this is set even when the display is empty.
          sign_Indicator = 1

          fD = "In"
          p2p()
        End If
      End If

      ' answer panel for nCr
      If MousePosition.X > columnWidth And MousePosition.X < columnWidth * 2 Then
        If MousePosition.Y > he + clientTop + 2 * rowHeight And _
             MousePosition.Y < he + clientTop + 3 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            Calculate()
            reset_SignBits()
            combBit = 1
            sign_Indicator = 1
            nText()
          End If

          fD = "nCr"
          p2p()
        End If
      End If

      ' answer panel for nPr
      If MousePosition.X > columnWidth * 2 And MousePosition.X < columnWidth * 3 Then
        If MousePosition.Y > he + clientTop + 2 * rowHeight And _
             MousePosition.Y < he + clientTop + 3 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            Calculate()
            reset_SignBits()
            permBit = 1
            sign_Indicator = 1
            nText()
          End If

          fD = "nPr"
          p2p()
        End If
      End If

      ' answer panel for lg
      If MousePosition.X > columnWidth * 3 And MousePosition.X < columnWidth * 4 Then
        If MousePosition.Y > he + clientTop + 2 * rowHeight And _
             MousePosition.Y < he + clientTop + 3 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            displayText.Text = CStr(Log10(CDbl(displayText.Text)))
            nText()
          End If
          sign_Indicator = 1

          fD = "lg"
          p2p()
        End If
      End If

      ' answer panel for floor
      If MousePosition.X > 0 And MousePosition.X < columnWidth * 2 Then
        If MousePosition.Y > he + clientTop + 3 * rowHeight And _
            MousePosition.Y < he + clientTop + 4 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            ' Floor(-2.5) is -3, while Ceiling(-2.5) below is -2.
            displayText.Text = CStr(Floor(CDbl(displayText.Text)))
            nText()
          End If
          sign_Indicator = 1

          fD = "Floor"
          p2p()
        End If
      End If

      ' answer panel for ceiling
      If MousePosition.X > columnWidth * 2 And MousePosition.X < columnWidth * 3 Then
        If MousePosition.Y > he + clientTop + 3 * rowHeight And _
            MousePosition.Y < he + clientTop + 4 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            displayText.Text = CStr(Ceiling(CDbl(displayText.Text)))
            nText()
          End If
          sign_Indicator = 1

          fD = "Ceil"
          p2p()
        End If
      End If

      ' answer panel for factorial
      If MousePosition.X > columnWidth * 3 And MousePosition.X < columnWidth * 4 Then
        If MousePosition.Y > he + clientTop + 3 * rowHeight And _
            MousePosition.Y < he + clientTop + 4 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            displayText.Text = CStr(Factorial(CDbl(displayText.Text)))
            nText()
          End If
          sign_Indicator = 1

          fD = "x!"
          p2p()
        End If
      End If

      ' answer panel for round
      If MousePosition.X > 0 And MousePosition.X < columnWidth * 2 Then
        If MousePosition.Y > he + clientTop + 4 * rowHeight And _
            MousePosition.Y < he + clientTop + 5 * rowHeight Then
          If IsNumeric(displayText.Text) Then
            ' Round with no mode rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
            displayText.Text = CStr(Round(CDbl(displayText.Text)))
            nText()
          End If
          sign_Indicator = 1

          fD = "Round"
          p2p()
        End If
      End If

      ' answer panel for PI
      If MousePosition.X > columnWidth * 2 And MousePosition.X < columnWidth * 3 Then
        If MousePosition.Y > he + clientTop + 4 * rowHeight And _
            MousePosition.Y < he + clientTop + 5 * rowHeight Then
          ' This replaces the display whether or not it was empty.
          displayText.Text = CStr(Math.PI)
          sign_Indicator = 1
          nText()
          fD = "PI"
          p2p()
        End If
      End If

      ' answer panel for e
      If MousePosition.X > columnWidth * 3 And MousePosition.X < columnWidth * 4 Then
        If MousePosition.Y > he + clientTop + 4 * rowHeight And _
            MousePosition.Y < he + clientTop + 5 * rowHeight Then
          ' Like PI, this replaces the display whether or not it was empty.
          displayText.Text = CStr(Math.E)
          sign_Indicator = 1
          nText()

          fD = "E"
          p2p()
        End If
      End If

      ' This runs on every tap, including taps that hit no cell.
      vibra()
    End Sub
        
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        ' Each repaint calls p2p with whatever fD holds at that moment.
        p2p()
    End Sub
    
End Class

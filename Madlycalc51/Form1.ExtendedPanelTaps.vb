Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Panel2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseDown
      ' These hold numbers as text. Where they meet a number with + or a comparison below, Visual
      ' Basic turns them back into Double, so he + padBotWidth is an addition, not a join. The pad
      ' is cut into 4 columns of toppanel and rows of PnlHight. With Panel2.Width 240, the columns
      ' are 0–60, 60–120, 120–180 and 180–240.
      Dim toppanel As String = Panel2.Width / 4
      Dim PnlHight As String = Panel1.Height / 5

      Dim padBotWidth As String
      padBotWidth = (Screen.PrimaryScreen.Bounds.Height - Panel1.Height) / 4
      ' This overwrites the line above, so the offset is where the client area begins on the
      ' screen (on the phone, the taskbar's height). MousePosition is in screen coordinates, so he and this offset shift each row band.
      padBotWidth = PointToScreen(Point.Empty).Y    

      ' answer panel for date
      If MousePosition.X > 0 And MousePosition.X < Panel2.Width Then
        ' Every band uses strict > and <, so a tap exactly on a cell border hits no cell.
        If MousePosition.Y > he + padBotWidth And _
            MousePosition.Y < PnlHight + he + padBotWidth Then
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
      If MousePosition.X > 0 And MousePosition.X < toppanel Then
        If MousePosition.Y > he + padBotWidth + PnlHight And _
            MousePosition.Y < he + padBotWidth + 2 * PnlHight Then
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
      If MousePosition.X > toppanel And MousePosition.X < toppanel * 2 Then
        If MousePosition.Y > he + padBotWidth + PnlHight And _
            MousePosition.Y < he + padBotWidth + 2 * PnlHight Then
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
      If MousePosition.X > toppanel * 2 And MousePosition.X < toppanel * 3 Then
        If MousePosition.Y > he + padBotWidth + PnlHight And _
            MousePosition.Y < he + padBotWidth + 2 * PnlHight Then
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
      If MousePosition.X > toppanel * 3 And MousePosition.X < toppanel * 4 Then
        If MousePosition.Y > he + padBotWidth + PnlHight And _
            MousePosition.Y < he + padBotWidth + 2 * PnlHight Then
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
      If MousePosition.X > 0 And MousePosition.X < toppanel Then
        If MousePosition.Y > he + padBotWidth + 2 * PnlHight And _
             MousePosition.Y < he + padBotWidth + 3 * PnlHight Then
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
      If MousePosition.X > toppanel And MousePosition.X < toppanel * 2 Then
        If MousePosition.Y > he + padBotWidth + 2 * PnlHight And _
             MousePosition.Y < he + padBotWidth + 3 * PnlHight Then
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
      If MousePosition.X > toppanel * 2 And MousePosition.X < toppanel * 3 Then
        If MousePosition.Y > he + padBotWidth + 2 * PnlHight And _
             MousePosition.Y < he + padBotWidth + 3 * PnlHight Then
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
      If MousePosition.X > toppanel * 3 And MousePosition.X < toppanel * 4 Then
        If MousePosition.Y > he + padBotWidth + 2 * PnlHight And _
             MousePosition.Y < he + padBotWidth + 3 * PnlHight Then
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
      If MousePosition.X > 0 And MousePosition.X < toppanel * 2 Then
        If MousePosition.Y > he + padBotWidth + 3 * PnlHight And _
            MousePosition.Y < he + padBotWidth + 4 * PnlHight Then
          If IsNumeric(displayText.Text) Then
            Dim abc As Double
            abc = CDbl(displayText.Text)
            ' Floor(-2.5) is -3, while Ceiling(-2.5) below is -2.
            displayText.Text = CStr(Floor(abc))
            nText()
          End If
          sign_Indicator = 1

          fD = "Floor"
          p2p()
        End If
      End If

      ' answer panel for ceiling
      If MousePosition.X > toppanel * 2 And MousePosition.X < toppanel * 3 Then
        If MousePosition.Y > he + padBotWidth + 3 * PnlHight And _
            MousePosition.Y < he + padBotWidth + 4 * PnlHight Then
          If IsNumeric(displayText.Text) Then
            Dim abc As Double
            abc = CDbl(displayText.Text)
            displayText.Text = CStr(Ceiling(abc))
            nText()
          End If
          sign_Indicator = 1

          fD = "Ceil"
          p2p()
        End If
      End If

      ' answer panel for factorial
      If MousePosition.X > toppanel * 3 And MousePosition.X < toppanel * 4 Then
        If MousePosition.Y > he + padBotWidth + 3 * PnlHight And _
            MousePosition.Y < he + padBotWidth + 4 * PnlHight Then
          Dim dZ As Double
          If IsNumeric(displayText.Text) Then
            dZ = CDbl(displayText.Text)
            Dim ptt As Object
            ptt = Factorial(dZ)
            displayText.Text = CStr(ptt)
            nText()
          End If
          sign_Indicator = 1

          fD = "x!"
          p2p()
        End If
      End If

      ' answer panel for round
      If MousePosition.X > 0 And MousePosition.X < toppanel * 2 Then
        If MousePosition.Y > he + padBotWidth + 4 * PnlHight And _
            MousePosition.Y < he + padBotWidth + 5 * PnlHight Then
          If IsNumeric(displayText.Text) Then
            Dim x As Double
            x = CDbl(displayText.Text)
            ' Round with no mode rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
            displayText.Text = CStr(Round(x))
            nText()
          End If
          sign_Indicator = 1

          fD = "Round"
          p2p()
        End If
      End If

      ' answer panel for PI
      If MousePosition.X > toppanel * 2 And MousePosition.X < toppanel * 3 Then
        If MousePosition.Y > he + padBotWidth + 4 * PnlHight And _
            MousePosition.Y < he + padBotWidth + 5 * PnlHight Then
          ' This replaces the display whether or not it was empty.
          displayText.Text = CStr(Math.PI)
          sign_Indicator = 1
          nText()
          fD = "PI"
          p2p()
        End If
      End If

      ' answer panel for e
      If MousePosition.X > toppanel * 3 And MousePosition.X < toppanel * 4 Then
        If MousePosition.Y > he + padBotWidth + 4 * PnlHight And _
            MousePosition.Y < he + padBotWidth + 5 * PnlHight Then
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

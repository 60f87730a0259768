Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.WindowsCE.Forms

''' <summary>
''' Drives the programs as a user of the phone does: taps where the keys are drawn on the screen
''' (their MouseDown handlers read MousePosition), keys, and the settings in the registry. Each test class starts from no
''' settings and the portrait screen.
''' </summary>
Public MustInherit Class PhoneTest
    Implements IDisposable

    Public Const SettingsKey As String = "HKEY_CURRENT_USER\Software\madly calc\calc"
    Protected ReadOnly Opened As New List(Of Form)

    Protected Sub New()
        Registry.CurrentUser.DeleteSubKeyTree("Software\madly calc", False)
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Opened
            f.Dispose()
        Next
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
    End Sub

    Protected Shared Sub Setting(name As String, value As Object)
        Registry.SetValue(SettingsKey, name, value)
    End Sub

    Protected Function Open(Of T As {Form, New})() As T
        Dim f As New T()
        Opened.Add(f)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>The display band's height: an eighth of the screen.</summary>
    Protected Shared ReadOnly Property Band As Integer
        Get
            Return CInt(Screen.PrimaryScreen.Bounds.Height / 8)
        End Get
    End Property

    ''' <summary>
    ''' Taps a cell of a grid on target, colWidth wide and rowHeight high, near its lower edge,
    ''' where a shift of the keys' bounds shows first.
    ''' </summary>
    Protected Shared Sub TapCell(target As Control, colWidth As Double, rowHeight As Double, col As Double, row As Double)
        Tap(target, CInt(colWidth * (col + 0.5)), CInt(rowHeight * (row + 1)) - 2)
    End Sub

    ''' <summary>Taps a key of a program's 4 by 5 keypad (Panel1).</summary>
    Protected Shared Sub TapKeypad(keypad As Control, col As Double, row As Double)
        TapCell(keypad, keypad.Width / 4, keypad.Height / 5, col, row)
    End Sub

    ''' <summary>The open О программе window; the test closes it at its end.</summary>
    Protected Function AboutWindow() As Form
        Dim about As Form = Application.OpenForms.Cast(Of Form)().Single(Function(w) w.Text = "О программе")
        Opened.Add(about)
        Return about
    End Function

    Protected Shared Sub Tap(target As Control, x As Integer, y As Integer)
        Press(target, x, y)
        Release(target, x, y)
    End Sub

    Protected Shared Sub Press(target As Control, x As Integer, y As Integer)
        MoveTo(target, x, y)
        Raise(target, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    Protected Shared Sub Release(target As Control, x As Integer, y As Integer)
        MoveTo(target, x, y)
        Raise(target, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ''' <summary>
    ''' Puts the pointer at (x, y) of target's client area, which must show on the screen inside
    ''' its window's client area.
    ''' </summary>
    Private Shared Sub MoveTo(target As Control, x As Integer, y As Integer)
        Dim onScreen As Point = target.PointToScreen(New Point(x, y))
        Dim window As Control = target.TopLevelControl
        Assert.True(window.RectangleToScreen(window.ClientRectangle).Contains(onScreen) And Screen.PrimaryScreen.Bounds.Contains(onScreen), onScreen.ToString() & " is off the window")
        Cursor.Position = onScreen
    End Sub

    ''' <summary>A menu item of the form by its name.</summary>
    Protected Shared Function Item(f As Form, name As String) As MenuItem
        Return CType(f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), MenuItem)
    End Function

    Protected Shared Sub Key(target As Control, code As Keys)
        Raise(target, "OnKeyDown", New KeyEventArgs(code))
    End Sub

    <DllImport("libc", EntryPoint:="dup")> Private Shared Function dup(fd As Integer) As Integer
    End Function
    <DllImport("libc", EntryPoint:="dup2")> Private Shared Function dup2(fd As Integer, target As Integer) As Integer
    End Function
    <DllImport("libc", EntryPoint:="open")> Private Shared Function open(path As String, flags As Integer) As Integer
    End Function
    <DllImport("libc", EntryPoint:="close")> Private Shared Function close(fd As Integer) As Integer
    End Function

    ''' <summary>Runs action and returns what the coredll stand-in printed to stderr meanwhile.</summary>
    Protected Shared Function PhoneLog(action As Action) As String
        Dim path As String = IO.Path.GetTempFileName()
        Dim saved As Integer = dup(2)
        Dim fd As Integer = open(path, 1)
        dup2(fd, 2)
        close(fd)
        Try
            action()
        Finally
            dup2(saved, 2)
            close(saved)
        End Try
        Return IO.File.ReadAllText(path)
    End Function

    ''' <summary>
    ''' Whether a process whose command line holds program starts within ten seconds and is still
    ''' running five seconds later, as a program that shows its window is; then ends it.
    ''' </summary>
    Protected Shared Function Started(program As String) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(10)
        Do
            For Each p As Process In Process.GetProcesses()
                Dim commandLine As String = ""
                Try
                    commandLine = IO.File.ReadAllText("/proc/" & p.Id & "/cmdline")
                Catch ex As IO.IOException
                End Try
                If commandLine.Contains(program) Then
                    Dim running As Boolean = Not p.WaitForExit(5000)
                    If running Then p.Kill()
                    Return running
                End If
            Next
            Threading.Thread.Sleep(200)
        Loop While Date.Now < deadline
        Return False
    End Function

    ''' <summary>Whether any pixel of the area of target on the screen has the colour.</summary>
    Protected Shared Function Shows(target As Control, area As Rectangle, colour As Color) As Boolean
        Dim onScreen As Rectangle = Rectangle.Intersect(target.RectangleToScreen(area), Screen.PrimaryScreen.Bounds)
        Using shot As New Bitmap(onScreen.Width, onScreen.Height)
            Using g As Graphics = Graphics.FromImage(shot)
                g.CopyFromScreen(onScreen.Location, Point.Empty, onScreen.Size)
            End Using
            For x As Integer = 0 To shot.Width - 1
                For y As Integer = 0 To shot.Height - 1
                    If shot.GetPixel(x, y).ToArgb() = colour.ToArgb() Then Return True
                Next
            Next
        End Using
        Return False
    End Function

    Protected Shared Sub Raise(target As Object, method As String, args As EventArgs)
        Dim m As MethodInfo = Nothing
        Dim t As Type = target.GetType()
        While m Is Nothing
            m = t.GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            t = t.BaseType
        End While
        m.Invoke(target, New Object() {args})
        Application.DoEvents()
    End Sub

End Class

' A Windows Mobile calculator form that declares native coredll calls for keeping the device awake
' and driving notification LEDs, holds the calculator's operand, operation-flag and memory state,
' and builds its menus, panels, text box and timers in InitializeComponent. Field initializers run
' in declaration order before InitializeComponent. During that pass the form locates its own
' folder, creates a G-sensor through the factory, sizes buttons from the screen height and reads
' colors and font styles from the registry. Main starts the application on the My.Forms default
' instance, so every form member is reached through that one object.
#Region "Import Section"

#Region "Phone Sensors(accelerometer...)Sensors.zip"
Imports Sensors

#End Region

#Region "Notification Leds(LED indicator)"
Imports System.Runtime.InteropServices
#End Region

#Region "Управление питанием телефона(VibrateOff)"
Imports Microsoft.WindowsMobile.Status
#End Region

#Region "Registry"
Imports Microsoft.Win32
#End Region

#End Region


#Region "Form1 code"
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Упрвление подсветкой экрана (при просмотре видео отключить спящий режим: дисплей, тачскрин, кнопки)"
    ''' <summary>
    ''' Resets the system idle countdown; it has to be called again before each timeout runs out, or
    ''' the device goes back to sleep.
    ''' </summary>
    Public Declare Sub SystemIdleTimerReset Lib "coredll" ()
    ''' <summary>
    ''' Bound as "ExtEscape" with the input typed as a byte array; cbInput must match the length of
    ''' plszInData, and nEscape takes a code such as SETPOWERMANAGEMENT.
    ''' </summary>
    Public Declare Function ExtEscapeSet Lib "coredll" Alias "ExtEscape" (ByVal hdc As IntPtr, ByVal nEscape As Integer, ByVal cbInput As Integer, ByVal plszInData As Byte(), ByVal cbOutput As Integer, ByVal lpszOutData As IntPtr) As Integer
    ''' <summary>
    ''' Each device context returned here must be handed back through ReleaseDC with the same hwnd.
    ''' </summary>
    Public Declare Function GetDC Lib "coredll" (ByVal hwnd As IntPtr) As IntPtr
    ''' <summary>
    ''' Gives back a device context that GetDC handed out.
    ''' </summary>
    Public Declare Function ReleaseDC Lib "coredll" (ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Integer

    ''' <summary>
    ''' Escape code meant for the nEscape argument of ExtEscapeSet.
    ''' </summary>
    Private Const SETPOWERMANAGEMENT As Integer = &H1803
#End Region
#Region "Notification Leds(LED indicator)"
    ''' <summary>
    ''' Number Number of LEDs
    ''' </summary>
    Const NLED_COUNT_INFO_ID As Integer = 0

    ''' <summary>
    ''' Led settings
    ''' </summary>
    Const NLED_SETTINGS_INFO_ID As Integer = 2

    ''' <summary>
    ''' Call this to query the number of LEDs
    ''' </summary>
    Public Declare Function NLedGetDeviceInfo Lib "coredll.dll" (ByVal nID As Integer, ByVal pOutput As NotifyLedCountInfo) As Boolean

    ''' <summary>
    ''' Call this to set the LED
    ''' </summary>
    Public Declare Function NLedSetDevice Lib "coredll.dll" (ByVal nID As Integer, ByVal pOutput As NotifyLedSettingsInfo) As Boolean

#End Region

#Region "variables"
    ''' <summary>
    ''' Every Integer field from here to scientificModeBit starts at 0; only scientificModeBit has
    ''' its meaning (0 normal, 1 scientific) written beside it.
    ''' </summary>
    Private sign_Indicator As Integer = 0
    ''' <summary>
    ''' The two operands default to 0.0 until a value is stored in them.
    ''' </summary>
    Private variable1 As Double
    Private variable2 As Double
    Private addBit As Integer = 0
    Private subBit As Integer = 0
    Private multBit As Integer = 0
    Private divBit As Integer = 0
    Private modBit As Integer = 0
    Private powerBit As Integer = 0
    Private permBit As Integer = 0
    Private combBit As Integer = 0
    Private andBit As Integer = 0
    Private orBit As Integer = 0
    Private xorBit As Integer = 0
    Private powerFunctionBit As Integer = 0
    Private trigFunctionBit As Integer = 0
    Private HypertrigFunctionBit As Integer = 0
    Private InversetrigFunctionBit As Integer = 0
    Private otherFuncsBit As Integer = 0
    Private logicalFuncsBit As Integer = 0
    Private memFuncsBit As Integer = 0
    Dim fl As Integer = 0
    ''' <summary>
    ''' Starts at 0, so a memory recall before any store gives 0.
    ''' </summary>
    Private memoryVariable As Double = 0
    Private scientificModeBit As Integer = 0  '0-NORMAL MODE, 1-SCIENTIFIC MODE


    Private razmer As Integer
    Private swipeStartX As Integer

    Private fD As String = ""

#Region "path"
    ''' <summary>
    ''' полный путь к папки с приложением
    ''' </summary>
    ''' <remarks></remarks>
    Private fullPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
    ''' <summary>
    ''' полный путь к папки с приложением
    ''' </summary>
    ''' <remarks></remarks>
    Private pathOnly As String = fullPath.Substring(0, fullPath.LastIndexOf(IO.Path.DirectorySeparatorChar))
    ''' <summary>
    ''' имя файла
    ''' </summary>
    ''' <remarks></remarks>
    Private an As String
#End Region

#Region "gsensor"
    ''' <summary>
    ''' GSensor API
    ''' </summary>
    ''' <remarks></remarks>
    Private mySensor As Sensors.IGSensor = Sensors.GSensorFactory.CreateGSensor()

    ''' <summary>
    ''' скорость перемещения телефона в воздухе
    ''' </summary>
    ''' <remarks></remarks>
    Dim vel As Double
    ''' <summary>
    ''' сила по OX соответсвует движению телефона влево-вправо
    ''' </summary>
    ''' <remarks></remarks>
    Dim hDir As Double

    ''' <summary>
    ''' сила по OY соответсвует движению телефона перед собой "от себя-к себе"
    ''' </summary>
    ''' <remarks></remarks>
    Dim vDir As Double

    ''' <summary>
    ''' отключить gsensor
    ''' </summary>
    ''' <remarks></remarks>
    Dim gSensor As Integer

#End Region

    ''' <summary>
    ''' включение/выключение вибрации при нажатии
    ''' </summary>
    ''' <remarks></remarks>
    Dim vib As Integer

    ''' <summary>
    ''' создаем папки на телефоне
    ''' </summary>
    ''' <remarks></remarks>
    Dim thPath As String = "t1\Other"

    ''' <summary>
    ''' висота кнопки
    ''' </summary>
    ''' <remarks></remarks>
    Dim he As Integer = CInt(Screen.PrimaryScreen.Bounds.Height / 8)

#Region "цвет,стиль"
    ''' <summary>
    ''' цвет кнопок
    ''' </summary>
    ''' <remarks></remarks>
    Dim colorARGB As String = Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "color button", Nothing)

    ''' <summary>
    ''' цвет дисплей
    ''' </summary>
    ''' <remarks></remarks>
    Dim colorDisplayARGB As String = Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "color display", Nothing)

    ''' <summary>
    ''' стиль текста в кнопок
    ''' </summary>
    ''' <remarks></remarks>
    Dim styleTXT As FontStyle = Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "style button", Nothing)

    ''' <summary>
    ''' стиль текст на дисплей
    ''' </summary>
    ''' <remarks></remarks>
    Dim styleTXT2 As FontStyle = Registry.GetValue("HKEY_CURRENT_USER\Software\madly calc\calc", "style display", Nothing)

    ''' <summary>
    ''' Depends on he, so it must stay declared after it; a 320-pixel screen gives he = CInt(320 /
    ''' 8) = 40 and shr = CInt(40 / 2) = 20.
    ''' </summary>
    Dim shr As Integer = CInt(he / 2)
    ''' <summary>
    ''' The only Boolean flag among these fields, and it starts True.
    ''' </summary>
    Dim don As Boolean = True

#End Region

#End Region

#Region "созданный код VISUAL STUDIO 2008"
    ''' <summary>
    ''' MyBase.New runs first, then all field initializers (path split, sensor creation, registry
    ''' reads), then InitializeComponent. If a registry value is missing, GetValue returns Nothing,
    ''' so the color strings stay Nothing and the FontStyle fields become 0 (Regular). A path with
    ''' no separator would make Substring throw while the form is being built.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Shared entry point; Application.Run blocks until this default instance closes.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(My.Forms.Form1)
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose (disposing True), and the null
        ' check covers a form whose container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form always releases its own resources, whichever path reached this method.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'The mainMenu1 MainMenu in which we add MenuItems.
    Private mainMenu1 As System.Windows.Forms.MainMenu

#Region "элемента Windows Form Designer требуется код"

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.MenuItem24 = New System.Windows.Forms.MenuItem
        Me.MenuItem25 = New System.Windows.Forms.MenuItem
        Me.MenuItem29 = New System.Windows.Forms.MenuItem
        Me.MenuItem28 = New System.Windows.Forms.MenuItem
        Me.MenuItem26 = New System.Windows.Forms.MenuItem
        Me.MenuItem27 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.displayText = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem33 = New System.Windows.Forms.MenuItem
        Me.MenuItem32 = New System.Windows.Forms.MenuItem
        Me.MenuItem39 = New System.Windows.Forms.MenuItem
        Me.MenuItem40 = New System.Windows.Forms.MenuItem
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.Timer2 = New System.Windows.Forms.Timer
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.mainMenu1.MenuItems.Add(Me.MenuItem2)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MenuItem17)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem22)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem23)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem24)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem25)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem29)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem28)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem26)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem27)
        Me.MenuItem1.Text = "Файл"
        '
        'MenuItem17
        '
        Me.MenuItem17.MenuItems.Add(Me.MenuItem18)
        Me.MenuItem17.MenuItems.Add(Me.MenuItem19)
        Me.MenuItem17.MenuItems.Add(Me.MenuItem20)
        Me.MenuItem17.MenuItems.Add(Me.MenuItem21)
        Me.MenuItem17.Text = "Ориентация экрана"
        '
        'MenuItem18
        '
        Me.MenuItem18.Text = "0°"
        '
        'MenuItem19
        '
        Me.MenuItem19.Text = "90°"
        '
        'MenuItem20
        '
        Me.MenuItem20.Text = "180°"
        '
        'MenuItem21
        '
        Me.MenuItem21.Text = "270°"
        '
        'MenuItem22
        '
        Me.MenuItem22.Text = "-"
        '
        'MenuItem23
        '
        Me.MenuItem23.Text = "Копировать"
        '
        'MenuItem24
        '
        Me.MenuItem24.Text = "Вырезать "
        '
        'MenuItem25
        '
        Me.MenuItem25.Text = "Вставить"
        '
        'MenuItem29
        '
        Me.MenuItem29.Text = "-"
        '
        'MenuItem28
        '
        Me.MenuItem28.Text = "Дополн."
        '
        'MenuItem26
        '
        Me.MenuItem26.Text = "-"
        '
        'MenuItem27
        '
        Me.MenuItem27.Text = "Отключить спящий режим"
        '
        'MenuItem2
        '
        Me.MenuItem2.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem8)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem9)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem10)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem5)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem6)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem7)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem11)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem12)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem13)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem14)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem15)
        Me.MenuItem2.Text = "Доп. Действия"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "√"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "x^"
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = "%"
        '
        'MenuItem9
        '
        Me.MenuItem9.Text = "1/x"
        '
        'MenuItem10
        '
        Me.MenuItem10.Text = "-"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "Sin"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "Cos"
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = "Tan"
        '
        'MenuItem11
        '
        Me.MenuItem11.Text = "-"
        '
        'MenuItem12
        '
        Me.MenuItem12.Text = "Sinh"
        '
        'MenuItem13
        '
        Me.MenuItem13.Text = "Cosh"
        '
        'MenuItem14
        '
        Me.MenuItem14.Text = "Tanh"
        '
        'MenuItem15
        '
        Me.MenuItem15.Text = "-"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.displayText)
        Me.Panel1.Location = New System.Drawing.Point(72, 137)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(168, 131)
        '
        'displayText
        '
        Me.displayText.Location = New System.Drawing.Point(61, 111)
        Me.displayText.Name = "displayText"
        Me.displayText.Size = New System.Drawing.Size(89, 21)
        Me.displayText.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Location = New System.Drawing.Point(26, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(100, 100)
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.Add(Me.MenuItem16)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItem33)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItem32)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItem39)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItem40)
        '
        'MenuItem16
        '
        Me.MenuItem16.Text = "Преобразовать число"
        '
        'MenuItem33
        '
        Me.MenuItem33.Text = "-"
        '
        'MenuItem32
        '
        Me.MenuItem32.Text = "Настроки"
        '
        'MenuItem39
        '
        Me.MenuItem39.Text = "-"
        '
        'MenuItem40
        '
        Me.MenuItem40.Text = "О программе"
        '
        'Timer2
        '
        Me.Timer2.Interval = 50000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Location
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "Калькулятор"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Declared WithEvents so Handles clauses can bind event handlers, and assigning a new object
    ''' to one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents displayText As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Top-level "Файл" menu; it holds the 0°/90°/180°/270° orientation submenu, copy, cut, paste,
    ''' an extra-options item and the sleep-mode item.
    ''' </summary>
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Top-level menu of math actions (root, power, percent, reciprocal, trig and hyperbolic),
    ''' split into groups by "-" items that show as separators.
    ''' </summary>
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Holds five items: number conversion, settings and about, with two "-" separators between
    ''' them.
    ''' </summary>
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Interval is 50000 ms (50 s); InitializeComponent enables neither timer, so neither one ticks
    ''' until it is started.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents MenuItem39 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem40 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem

#End Region

#End Region

End Class
#End Region

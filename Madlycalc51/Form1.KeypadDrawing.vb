' Paints the calculator's keypad, a grid of 4 columns by 5 rows, straight onto Panel1 using button
' images from the active theme folder, with the image set chosen by screen orientation. The field
' fD selects what gets painted: when it is empty every key gets its normal face, and when it holds
' a key's symbol only that key's cell is repainted with the alternate face. Labels are then drawn
' over every cell in either case. Font size comes from the form width, and the divisor depends on
' the screen width and orientation. Every Graphics object, font, brush and bitmap is created and
' disposed inside the one call, and nText runs once drawing is finished.
Option Strict Off
Option Explicit On
Imports System.String
Imports Sensors
Imports Microsoft.WindowsCE.Forms
Imports Microsoft.WindowsMobile.Status
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' pathOnly, thPath, fD, styleTXT and colorARGB must be set before this runs, because every
    ''' image path, the font style and the text colour are built from them.
    ''' </summary>
    Private Sub p1p()
        Dim panelGfx As Graphics = Panel1.CreateGraphics()
        Dim textGfx As Graphics
        Dim keyFontSize As Integer
        ' These portrait images are disposed and reloaded by the orientation blocks below, so
        ' their only role here is to give those blocks something to dispose.
        Dim pic1d As Bitmap = New Bitmap((pathOnly & "\themes\" & thPath & "\bs1.png").Replace("\", "/"))
        Dim pic1u As Bitmap = New Bitmap((pathOnly & "\themes\" & thPath & "\b1.png").Replace("\", "/"))
        ' Width is the form's width, and the screen width only chooses the divisor. For example, a
        ' 240-wide screen with a 240-wide form gives 240 / 10 = 24. Any other portrait width uses
        ' Width / 22, so a 480-wide form gives 21.8, which is stored as 22.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            If Screen.PrimaryScreen.Bounds.Width = 480 Then
                keyFontSize = Width / 22
            End If
            If Screen.PrimaryScreen.Bounds.Width = 240 Then
                keyFontSize = Width / 10
            Else
                keyFontSize = Width / 22
            End If

        End If
        ' In landscape the form width is halved before dividing. For example, a 640-wide screen
        ' with a 640-wide form gives 640 / 2 / 27 = 11.85, which is stored as 12.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            If Screen.PrimaryScreen.Bounds.Width = 640 Then
                keyFontSize = Width / 2 / 27
            ElseIf Screen.PrimaryScreen.Bounds.Width = 400 Then
                keyFontSize = Width / 2 / 15
            Else
                ' Landscape halves the width first, e.g. a 480-wide form gives 480 / 2 / 25 =
                ' 9.6, stored as 10.
                keyFontSize = Width / 2 / 25
            End If
        End If
        ' The images loaded at the top are disposed before the variables are reassigned. Portrait
        ' reloads the same b1/bs1 pair, while landscape switches to the b2/bs2 pair.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            pic1u.Dispose() : pic1d.Dispose()
            pic1u = New Bitmap((pathOnly & "\themes\" & thPath & "\b1.png").Replace("\", "/"))
            pic1d = New Bitmap((pathOnly & "\themes\" & thPath & "\bs1.png").Replace("\", "/"))

        End If
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Then
            pic1u.Dispose() : pic1d.Dispose()
            pic1u = New Bitmap((pathOnly & "\themes\" & thPath & "\b2.png").Replace("\", "/"))
            pic1d = New Bitmap((pathOnly & "\themes\" & thPath & "\bs2.png").Replace("\", "/"))

        End If
        Dim pic3d, pic3u As Bitmap
        Dim pic6d, pic6u As Bitmap
        ' pW and pH hold the cell size unrounded, so a fractional quarter such as 57.5 from a
        ' 230-pixel panel reaches the multiplications unrounded.
        Dim pW As Single = Panel1.Width / 4
        Dim pH As Single = Panel1.Height / 5
        ' This source rectangle crops the top-left pW by pH area of a key image, and every
        ' single-cell key draws that crop. With Option Strict Off, the Single sizes are converted
        ' to Integer here.
        Dim rec1d As Rectangle = New Rectangle(0, 0, pW, pH)
        ' Each cell takes two lines. An empty fD paints the normal face, and a matching symbol
        ' repaints only that one cell with the other face, leaving the rest of the panel as
        ' previously drawn.
        If fD = "" Then panelGfx.DrawImage(pic1d, 0, 0, rec1d, GraphicsUnit.Pixel)
        If fD = "c" Then panelGfx.DrawImage(pic1u, 0, 0, rec1d, GraphicsUnit.Pixel) ' sym "c"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW, 0, rec1d, GraphicsUnit.Pixel)
        If fD = "+-" Then panelGfx.DrawImage(pic1u, pW, 0, rec1d, GraphicsUnit.Pixel) ' sym "±"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW * 2, 0, rec1d, GraphicsUnit.Pixel)
        If fD = "/" Then panelGfx.DrawImage(pic1u, pW * 2, 0, rec1d, GraphicsUnit.Pixel) ' sym "÷"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW * 3, 0, rec1d, GraphicsUnit.Pixel)
        If fD = "*" Then panelGfx.DrawImage(pic1u, pW * 3, 0, rec1d, GraphicsUnit.Pixel) ' sym "x"
        ' A second Graphics on the same panel is used for all the label text.
        textGfx = Panel1.CreateGraphics()
        Dim btnFont As Font = New Font("Courier New", keyFontSize, styleTXT)
        Dim Br As SolidBrush = New SolidBrush(Color.FromArgb(colorARGB))
        ' Labels sit 40% of a cell across and a quarter of a cell down. For example, with pW = 60
        ' and pH = 50, "c" lands at (24, 12.5) and "±" at (84, 12.5).
        textGfx.DrawString("c", btnFont, Br, pW / 2.5, pH / 4 + 0)
        textGfx.DrawString("±", btnFont, Br, pW / 2.5 + pW, pH / 4 + 0)
        textGfx.DrawString("÷", btnFont, Br, pW / 2.5 + pW * 2, pH / 4 + 0)
        textGfx.DrawString("x", btnFont, Br, pW / 2.5 + pW * 3, pH / 4 + 0)
        If fD = "" Then panelGfx.DrawImage(pic1d, 0, 0 + pH, rec1d, GraphicsUnit.Pixel)
        If fD = "7" Then panelGfx.DrawImage(pic1u, 0, 0 + pH, rec1d, GraphicsUnit.Pixel) ' sym "7"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW, 0 + pH, rec1d, GraphicsUnit.Pixel)
        If fD = "8" Then panelGfx.DrawImage(pic1u, pW, 0 + pH, rec1d, GraphicsUnit.Pixel) ' sym "8"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW * 2, 0 + pH, rec1d, GraphicsUnit.Pixel)
        If fD = "9" Then panelGfx.DrawImage(pic1u, pW * 2, 0 + pH, rec1d, GraphicsUnit.Pixel) ' sym "9"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW * 3, 0 + pH, rec1d, GraphicsUnit.Pixel)
        If fD = "-" Then panelGfx.DrawImage(pic1u, pW * 3, 0 + pH, rec1d, GraphicsUnit.Pixel) ' sym "-"
        textGfx.DrawString("7", btnFont, Br, pW / 2.5, pH / 4 + 0 + pH)
        textGfx.DrawString("8", btnFont, Br, pW / 2.5 + pW, pH / 4 + 0 + pH)
        textGfx.DrawString("9", btnFont, Br, pW / 2.5 + pW * 2, pH / 4 + 0 + pH)
        textGfx.DrawString("-", btnFont, Br, pW / 2.5 + pW * 3, pH / 4 + 0 + pH)

        ' Rows three and four are shifted down by 1 pixel, and the bottom row by 2 pixels. The
        ' label positions leave these shifts out.
        If fD = "" Then panelGfx.DrawImage(pic1d, 0, 0 + pH * 2 + 1, rec1d, GraphicsUnit.Pixel)
        If fD = "4" Then panelGfx.DrawImage(pic1u, 0, 0 + pH * 2 + 1, rec1d, GraphicsUnit.Pixel) ' sym "4"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW, 0 + pH * 2 + 1, rec1d, GraphicsUnit.Pixel)
        If fD = "5" Then panelGfx.DrawImage(pic1u, pW, 0 + pH * 2 + 1, rec1d, GraphicsUnit.Pixel) ' sym "5"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW * 2, 0 + pH * 2 + 1, rec1d, GraphicsUnit.Pixel)
        If fD = "6" Then panelGfx.DrawImage(pic1u, pW * 2, 0 + pH * 2 + 1, rec1d, GraphicsUnit.Pixel) ' sym "6"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW * 3, 0 + pH * 2 + 1, rec1d, GraphicsUnit.Pixel)
        If fD = "+" Then panelGfx.DrawImage(pic1u, pW * 3, 0 + pH * 2 + 1, rec1d, GraphicsUnit.Pixel) ' sym "+"
        textGfx.DrawString("4", btnFont, Br, pW / 2.5, pH / 4 + 0 + pH * 2)
        textGfx.DrawString("5", btnFont, Br, pW / 2.5 + pW, pH / 4 + 0 + pH * 2)
        textGfx.DrawString("6", btnFont, Br, pW / 2.5 + pW * 2, pH / 4 + 0 + pH * 2)
        textGfx.DrawString("+", btnFont, Br, pW / 2.5 + pW * 3, pH / 4 + 0 + pH * 2)

        ' Column 3 is left empty in this row because the tall "=" key fills it and the cell below
        ' it.
        If fD = "" Then panelGfx.DrawImage(pic1d, 0, 0 + pH * 3 + 1, rec1d, GraphicsUnit.Pixel)
        If fD = "1" Then panelGfx.DrawImage(pic1u, 0, 0 + pH * 3 + 1, rec1d, GraphicsUnit.Pixel) ' sym "1"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW, 0 + pH * 3 + 1, rec1d, GraphicsUnit.Pixel)
        If fD = "2" Then panelGfx.DrawImage(pic1u, pW, 0 + pH * 3 + 1, rec1d, GraphicsUnit.Pixel) ' sym "2"
        If fD = "" Then panelGfx.DrawImage(pic1d, pW * 2, 0 + pH * 3 + 1, rec1d, GraphicsUnit.Pixel)
        If fD = "3" Then panelGfx.DrawImage(pic1u, pW * 2, 0 + pH * 3 + 1, rec1d, GraphicsUnit.Pixel) ' sym "3"
        textGfx.DrawString("1", btnFont, Br, pW / 2.5, pH / 4 + 0 + pH * 3)
        textGfx.DrawString("2", btnFont, Br, pW / 2.5 + pW, pH / 4 + 0 + pH * 3)
        textGfx.DrawString("3", btnFont, Br, pW / 2.5 + pW * 2, pH / 4 + 0 + pH * 3)
        ' The "=" key has its own image pair for each orientation, sized to span two rows.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            pic3d = New Bitmap((pathOnly & "\themes\" & thPath & "\bs3.png").Replace("\", "/"))
            pic3u = New Bitmap((pathOnly & "\themes\" & thPath & "\b3.png").Replace("\", "/"))
        End If
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            pic3d = New Bitmap((pathOnly & "\themes\" & thPath & "\b6.png").Replace("\", "/"))
            pic3u = New Bitmap((pathOnly & "\themes\" & thPath & "\bs6.png").Replace("\", "/"))
        End If
        ' This crop is one cell wide and two cells tall. It is drawn at column 3 starting from row
        ' four, so "=" covers the last two rows of that column.
        Dim rec3d As Rectangle = New Rectangle(0, 0, pW, pH * 2)
        If fD = "" Then panelGfx.DrawImage(pic3d, pW * 3, 0 + pH * 3 + 1, rec3d, GraphicsUnit.Pixel)
        If fD = "=" Then panelGfx.DrawImage(pic3u, pW * 3, 0 + pH * 3 + 1, rec3d, GraphicsUnit.Pixel) ' sym "="
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            ' The "0" key has its own image pair for each orientation, sized to span two columns.
            pic6d = New Bitmap((pathOnly & "\themes\" & thPath & "\bs4.png").Replace("\", "/"))
            pic6u = New Bitmap((pathOnly & "\themes\" & thPath & "\b4.png").Replace("\", "/"))
        End If
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            pic6d = New Bitmap((pathOnly & "\themes\" & thPath & "\bs5.png").Replace("\", "/"))
            pic6u = New Bitmap((pathOnly & "\themes\" & thPath & "\b5.png").Replace("\", "/"))
        End If

        ' This crop is two cells wide, so "0" covers columns 0 and 1 of the bottom row. The key in
        ' column 2 reuses the single-cell pair, and its pressed state matches fD = ".".
        Dim rec6d As Rectangle = New Rectangle(0, 0, pW * 2, pH)
        If fD = "" Then
            panelGfx.DrawImage(pic6d, 0, 0 + pH * 4 + 2, rec6d, GraphicsUnit.Pixel)
            panelGfx.DrawImage(pic1d, pW * 2, 0 + pH * 4 + 2, rec1d, GraphicsUnit.Pixel)
        End If
        If fD = "0" Then panelGfx.DrawImage(pic6u, 0, 0 + pH * 4 + 2, rec6d, GraphicsUnit.Pixel) ' sym "0"
        If fD = "." Then panelGfx.DrawImage(pic1u, pW * 2, 0 + pH * 4 + 2, rec1d, GraphicsUnit.Pixel)
        textGfx.DrawString("0", btnFont, Br, pW / 2.5, pH / 4 + 0 + pH * 4)
        ' The label on the column-2 bottom key is whatever chart() returns at the moment of
        ' drawing, not a fixed character.
        textGfx.DrawString(chart(), btnFont, Br, pW / 2.5 + pW * 2, pH / 4 + 0 + pH * 4)
        ' The "=" label is placed in the bottom row, so it appears in the lower half of the tall
        ' key.
        textGfx.DrawString("=", btnFont, Br, pW / 2.5 + pW * 3, pH / 4 + 0 + pH * 4)
        ' Everything created during this call is released here, so every call reloads all six
        ' bitmaps from the theme folder.
        btnFont.Dispose() : Br.Dispose() : textGfx.Dispose() : panelGfx.Dispose()
        pic1d.Dispose() : pic1u.Dispose() : pic3d.Dispose() : pic3u.Dispose() : pic6d.Dispose() : pic6u.Dispose()

        ' Runs only after the whole keypad and its labels have been painted.
        nText()
    End Sub

End Class

' Paints an extra function keypad onto Panel2 and redraws Panel1 through p1p. p2p loads theme
' bitmaps from pathOnly\themes\thPath, picking file names by screen orientation. It draws a
' full-width banner row and four rows of keys. When fD is empty, every key gets its normal image.
' When fD names a key, only that key's cell is drawn with the pressed image. Labels are then
' written on top in colorARGB and styleTXT. Panel1's mouse-up and paint handlers share the fD
' state and call p1p.
Imports Microsoft.WindowsCE.Forms
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub p2p()
        ' Bitmaps and text are drawn straight onto the panel's current surface instead of inside a
        ' Paint event, so the result lasts only until the panel is next repainted.
        Dim gfx As Graphics = Panel2.CreateGraphics
        Dim b1 As Bitmap
        Dim bs1 As Bitmap
        ' Portrait (0° or 180°) uses bs1/b1 for the single-column keys, while landscape (90° or
        ' 270°) loads bs2/b2 into the same variables. The tiles are never scaled, so each theme
        ' supplies separate art per orientation.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            bs1 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs1.png").Replace("\", "/"))
            b1 = New Bitmap((pathOnly & "\themes\" & thPath & "\b1.png").Replace("\", "/"))
        End If
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            bs1 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs2.png").Replace("\", "/"))
            b1 = New Bitmap((pathOnly & "\themes\" & thPath & "\b2.png").Replace("\", "/"))
        End If
        ' Example: Panel2.Width 240 gives w = 60 and a font size of 10; Panel1.Height 300 gives
        ' h = 60.
        Dim w, h As Single
        w = Panel2.Width / 4
        h = Panel1.Height / 5
        ' DrawImage with a source rectangle copies that top-left part of the bitmap at its own
        ' size, so rectArea crops each key image to one w×h cell and rec crops the banner to the
        ' panel's full width.
        Dim rectArea As Rectangle = New Rectangle(0, 0, w, h)
        Dim rec As Rectangle = New Rectangle(0, 0, Panel2.Width, h)
        ' bs7.png and b7.png are opened here in every orientation, so both must exist in the theme
        ' folder.
        Dim bs7 As Bitmap = New Bitmap((pathOnly & "\themes\" & thPath & "\bs7.png").Replace("\", "/"))
        Dim b7 As Bitmap = New Bitmap((pathOnly & "\themes\" & thPath & "\b7.png").Replace("\", "/"))
        ' The banner bitmaps opened above are released and replaced: portrait uses bs8/b8, and
        ' landscape reopens bs7/b7.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            bs7.Dispose() : b7.Dispose()
            bs7 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs8.png").Replace("\", "/"))
            b7 = New Bitmap((pathOnly & "\themes\" & thPath & "\b8.png").Replace("\", "/"))
        End If
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            bs7.Dispose() : b7.Dispose()
            bs7 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs7.png").Replace("\", "/"))
            b7 = New Bitmap((pathOnly & "\themes\" & thPath & "\b7.png").Replace("\", "/"))
        End If
        ' The banner has no key name of its own, so it shows its pressed image b7 only when fD is
        ' "D".
        If fD = "" Then
            gfx.DrawImage(bs7, 0, 0, rec, GraphicsUnit.Pixel)
        End If
        If fD = "D" Then
            gfx.DrawImage(b7, 0, 0, rec, GraphicsUnit.Pixel)
        End If
        ' In the first key row, fD "and", "not", "xor" or "or" selects columns 0 to 3. With h =
        ' 60, this row starts at y = 60.
        If fD = "" Then
            gfx.DrawImage(bs1, 0, h, rectArea, GraphicsUnit.Pixel)
            gfx.DrawImage(bs1, w, h, rectArea, GraphicsUnit.Pixel)
            gfx.DrawImage(bs1, w * 2, h, rectArea, GraphicsUnit.Pixel)
            gfx.DrawImage(bs1, w * 3, h, rectArea, GraphicsUnit.Pixel)
        End If

        If fD = "and" Then
            gfx.DrawImage(b1, 0, h, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "not" Then
            gfx.DrawImage(b1, w, h, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "xor" Then
            gfx.DrawImage(b1, w * 2, h, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "or" Then
            gfx.DrawImage(b1, w * 3, h, rectArea, GraphicsUnit.Pixel)
        End If
        ' Labels for each row are drawn after that row's images, so the text stays visible above
        ' the bitmaps. Reordering these steps would hide the labels.
        Dim g As Graphics = Panel2.CreateGraphics
        ' The font size follows the column width, so the labels grow and shrink with the panel.
        ' Text starts at w/3.5, which is about 17 pixels into a cell when w = 60.
        Dim btnFont As Font = New Font("Courier New", w / 6, styleTXT)
        Dim Br As SolidBrush = New SolidBrush(Color.FromArgb(colorARGB))
        g.DrawString("Дополнительно", btnFont, Br, w / 2.5, h / 4)
        g.DrawString("and", btnFont, Br, w / 3.5, h / 4 + h)
        g.DrawString("not", btnFont, Br, w / 3.5 + w, h / 4 + h)
        g.DrawString("xor", btnFont, Br, w / 3.5 + w * 2, h / 4 + h)
        g.DrawString("or", btnFont, Br, w / 3.5 + w * 3, h / 4 + h)
        If fD = "" Then
            ' From this row down, each row is shifted one or two pixels further down than a
            ' multiple of h. With h = 60, rows start at 121, 181 and 242.
            gfx.DrawImage(bs1, 0, h * 2 + 1, rectArea, GraphicsUnit.Pixel)
            gfx.DrawImage(bs1, w, h * 2 + 1, rectArea, GraphicsUnit.Pixel)
            gfx.DrawImage(bs1, w * 2, h * 2 + 1, rectArea, GraphicsUnit.Pixel)
            gfx.DrawImage(bs1, w * 3, h * 2 + 1, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "In" Then
            gfx.DrawImage(b1, 0, h * 2 + 1, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "nCr" Then
            gfx.DrawImage(b1, w, h * 2 + 1, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "nPr" Then
            gfx.DrawImage(b1, w * 2, h * 2 + 1, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "lg" Then
            gfx.DrawImage(b1, w * 3, h * 2 + 1, rectArea, GraphicsUnit.Pixel)
        End If
        g.DrawString("In", btnFont, Br, w / 3.5, h / 4 + 2 * h)
        g.DrawString("nCr", btnFont, Br, w / 3.5 + w, h / 4 + 2 * h)
        g.DrawString("nPr", btnFont, Br, w / 3.5 + w * 2, h / 4 + 2 * h)
        g.DrawString("lg", btnFont, Br, w / 3.5 + w * 3, h / 4 + 2 * h)

        Dim bs5 As Bitmap = New Bitmap((pathOnly & "\themes\" & thPath & "\bs5.png").Replace("\", "/"))
        Dim b5 As Bitmap = New Bitmap((pathOnly & "\themes\" & thPath & "\b5.png").Replace("\", "/"))
        ' The double-width key art follows the same orientation switch: portrait uses bs4/b4 and
        ' landscape uses bs5/b5.
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then
            bs5.Dispose() : b5.Dispose()
            bs5 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs4.png").Replace("\", "/"))
            b5 = New Bitmap((pathOnly & "\themes\" & thPath & "\b4.png").Replace("\", "/"))
        End If
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle90 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
            bs5.Dispose() : b5.Dispose()
            bs5 = New Bitmap((pathOnly & "\themes\" & thPath & "\bs5.png").Replace("\", "/"))
            b5 = New Bitmap((pathOnly & "\themes\" & thPath & "\b5.png").Replace("\", "/"))
        End If
        ' Floor and Round each cover two columns, so their tiles are cropped to 2w×h. For example,
        ' w = 60 gives 120×60.
        Dim rectAreaLR As Rectangle = New Rectangle(0, 0, w * 2, h)
        If fD = "" Then
            gfx.DrawImage(bs5, 0, h * 3 + 1, rectAreaLR, GraphicsUnit.Pixel)
            gfx.DrawImage(bs1, w * 2, h * 3 + 1, rectArea, GraphicsUnit.Pixel)
            gfx.DrawImage(bs1, w * 3, h * 3 + 1, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "Floor" Then
            gfx.DrawImage(b5, 0, h * 3 + 1, rectAreaLR, GraphicsUnit.Pixel)
        End If
        If fD = "Ceil" Then
            gfx.DrawImage(b1, w * 2, h * 3 + 1, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "x!" Then
            gfx.DrawImage(b1, w * 3, h * 3 + 1, rectArea, GraphicsUnit.Pixel)
        End If
        g.DrawString("Floor", btnFont, Br, w / 2.5, h / 4 + 3 * h)
        ' Ceil's label sits at w/2.5 + 1.7w rather than 2w, which shifts it left inside its cell.
        ' With w = 60, it starts at 126 instead of 144.
        g.DrawString("Ceil", btnFont, Br, w / 2.5 + w * 1.7, h / 4 + 3 * h)
        g.DrawString("x!", btnFont, Br, w / 2.5 + w * 3, h / 4 + 3 * h)

        If fD = "" Then
            gfx.DrawImage(bs5, 0, h * 4 + 2, rectAreaLR, GraphicsUnit.Pixel)
            gfx.DrawImage(bs1, w * 2, h * 4 + 2, rectArea, GraphicsUnit.Pixel)
            gfx.DrawImage(bs1, w * 3, h * 4 + 2, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "Round" Then
            gfx.DrawImage(b5, 0, h * 4 + 2, rectAreaLR, GraphicsUnit.Pixel)
        End If
        If fD = "PI" Then
            gfx.DrawImage(b1, w * 2, h * 4 + 2, rectArea, GraphicsUnit.Pixel)
        End If
        If fD = "E" Then
            gfx.DrawImage(b1, w * 3, h * 4 + 2, rectArea, GraphicsUnit.Pixel)
        End If
        g.DrawString("Round", btnFont, Br, w / 2.5, h / 4 + 4 * h)
        g.DrawString("PI", btnFont, Br, w / 2.5 + w * 2, h / 4 + 4 * h)
        g.DrawString("E", btnFont, Br, w / 2.5 + w * 3, h / 4 + 4 * h)
        ' The Graphics objects, font, brush and every bitmap are created again on each call and
        ' disposed here, which releases the image files and drawing handles until the next redraw.
        btnFont.Dispose() : Br.Dispose() : g.Dispose() : gfx.Dispose()
        b1.Dispose() : bs1.Dispose() : bs7.Dispose() : b7.Dispose() : b5.Dispose() : bs5.Dispose()
    End Sub
    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp
        ' Clearing fD when the pointer is released means the next keypad drawing shows every key
        ' in its unpressed state.
        fD = ""
        p1p()
    End Sub
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        p1p()
    End Sub
End Class

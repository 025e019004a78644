' Renders one calculator-style key face into an off-screen bitmap and later paints that bitmap
' onto a caller's surface. The constructor takes a key index, gets its symbol from DisPlayNo, and
' draws a white tile with a red ellipse. It then draws a symbol-specific glyph or text label,
' adding a yellow or sky-blue fill when the MrOn3 or MrOn1 flags match the key. setLocation turns
' an index into a pixel position in a six-column grid, and draw paints the tile there. Call
' setLocation before draw, since draw uses the stored position and releases the bitmap after one
' use.
Imports System.Drawing.Imaging

Public Class SmartCalList
    ''' <summary>
    ''' Holds the last index passed to setLocation and stays 0 until that is called.
    ''' </summary>
    Public position As Integer = 0
    ''' <summary>
    ''' Set at the end of the constructor to the index the tile was built from.
    ''' </summary>
    Public number As System.Int32

    ''' <summary>
    ''' Field initializers run before the constructor body, so this bitmap, WideNO by SubWideNO,
    ''' already exists when Graphics.FromImage wraps it.
    ''' </summary>
    Private image As Bitmap = New Bitmap(WideNO, SubWideNO)
    ''' <summary>
    ''' Replaced by an 18-point font in the constructor before any text is drawn, so this 14-point
    ''' value never reaches the bitmap.
    ''' </summary>
    Private f As Font = New System.Drawing.Font(("Arial"), 14, FontStyle.Regular)

    ''' <summary>
    ''' Top-left pixel where draw places the tile; it is (0,0) until setLocation computes it.
    ''' </summary>
    Private chords As Point = New Point()


    '/ <summary>
    '/ 设置显示位置
    '/ </summary>
    '/ <param name="loc">0-19</param>
    Public Sub setLocation(ByVal loc As Integer)

        Dim x, yy As Object

        ' Int floors the quotient, so this is the grid row and the remainder is the column; for
        ' example, loc 14 gives row 2 and column 14 - 12 = 2.
        yy = Int(loc / 6)
        x = loc - yy * 6
        yy = yy * SubWideNO

        x = x * WideNO
        ' Example: loc 14 places the tile at (2*WideNO, 2*SubWideNO).
        chords = New Point(CInt(x), CInt(yy))
        position = loc

    End Sub

    Sub New(ByVal thisnumber As Integer)

        Dim g As Graphics = Graphics.FromImage(Image)

        Dim x, y As Short

        Dim p1 As Pen


        Dim myBrush As New SolidBrush(Color.Red)
        Dim newFont As Font


        ' The Select Case below is driven by this symbol, and several letter codes are swapped for
        ' longer labels before drawing.
        Dim str As String = (DisPlayNo(thisnumber))
        newFont = New Font(("Arial"), 12, FontStyle.Regular)

        f = New Font(("Arial"), 18, FontStyle.Regular)

        p1 = New Pen(Drawing.Color.Red)



        ' Only a first measurement; each text branch measures again before drawing.
        Dim stringSize As SizeF = g.MeasureString(str, f)


        Dim p2 As New Pen(Drawing.Color.Blue)
        Dim p3 As New Pen(Drawing.Color.Green)

        Dim yy1, xx1 As Object

        ' Same six-column split as setLocation; for example, index 8 gives row 1 and column 2.
        yy1 = Int(thisnumber / 6)
        xx1 = thisnumber - yy1 * 6
        ' Clears the whole tile to white, so every glyph is drawn on a known background.
        g.FillRectangle(New SolidBrush(Color.White), 0, 0, WideNO, SubWideNO)
        ' Only when the index equals StartSeqNo and MrOn2 is 0, two nested red rectangles, inset 1
        ' and 2 pixels, form a 2-pixel frame, and the key's column and row are copied into ColS1
        ' and RowS1.
        If thisnumber = StartSeqNo And MrOn2 = 0 Then

            g.DrawRectangle(p1, 1, 1, WideNO - 2, SubWideNO - 2)
            g.DrawRectangle(p1, 2, 2, WideNO - 4, SubWideNO - 4)

            ColS1 = xx1
            RowS1 = yy1

        End If


        ' The ellipse is inset 3 pixels sideways and 2 vertically; the highlight fills below use
        ' the same bounds.
        g.DrawEllipse(p1, 3, 2, WideNO - 6, SubWideNO - 4)

        Dim myBrush0 As New SolidBrush(System.Drawing.Color.DarkBlue)


        Select Case str
            Case "0", _
                 "1", _
                  "2", _
                     "3", _
                     "4", _
                     "5", _
                    "6", _
                    "7", _
                    "8", _
                    "9"


                myBrush0 = New SolidBrush(System.Drawing.Color.DarkBlue)
                stringSize = g.MeasureString(str, f)
                ' Centering: half the leftover space on each axis; if the tile were 40 wide and
                ' the text 14 wide, x would be 13.
                g.DrawString(str, f, myBrush0, (WideNO - stringSize.Width) / 2, (SubWideNO - stringSize.Height) / 2)

            Case "."
                myBrush0 = New SolidBrush(System.Drawing.Color.DarkBlue)
                stringSize = g.MeasureString(str, f)
                ' The decimal point is shifted 4 pixels right and 6 up from the centered spot.
                g.DrawString(str, f, myBrush0, ((WideNO - stringSize.Width) / 2) + 4, ((SubWideNO - stringSize.Height) / 2) - 6)

            Case "+"

                ' MrOn3 picks which operator key is filled yellow: 1 for "+", 2 for "-", 3 for
                ' "*", 4 for "/", 5 for "I", 6 for "N".
                If MrOn3 = 1 Then
                    myBrush0 = New SolidBrush(System.Drawing.Color.Yellow)
                    g.FillEllipse(myBrush0, 3, 2, WideNO - 6, SubWideNO - 4)
                End If
                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                ' The size is measured with the 12-point font while the glyph is drawn with the
                ' 18-point font, and the extra -5 raises the glyph.
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, f, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2) - 5)


            Case "-"

                If MrOn3 = 2 Then


                    myBrush0 = New SolidBrush(System.Drawing.Color.Yellow)
                    g.FillEllipse(myBrush0, 3, 2, WideNO - 6, SubWideNO - 4)

                End If
                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, f, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2) - 5)

            Case "="
                myBrush0 = New SolidBrush(System.Drawing.Color.Red)

                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, f, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2) - 5)

            Case "C"
                myBrush0 = New SolidBrush(System.Drawing.Color.Red)

                str = "C"

                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "%"


                ' "%" is drawn as a fan of green lines from (6, mid-height) to x = WideNO - 12,
                ' one for each integer height from mid-height - 6 to mid-height + 6, which is 13
                ' lines when SubWideNO is even.
                p2 = New Pen(Drawing.Color.Green)

                y = 17
                ' x is a Short, so the Double bounds from SubWideNO / 2 are converted to whole
                ' numbers for the loop.
                For x = (SubWideNO / 2 - 6) To (SubWideNO / 2 + 6)
                    g.DrawLine(p2, 6, CInt(SubWideNO / 2), WideNO - 12, x)


                Next

            Case "M"

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                ' The code "M" is shown as "MC", "R" as "MR" and "E" as "CE".
                str = "MC"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "R"


                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "MR"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, (SubWideNO - stringSize.Height) / 2)
            Case "E"


                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "CE"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, (SubWideNO - stringSize.Height) / 2)

            Case "^"


                ' This glyph uses fixed pixel coordinates that do not scale with WideNO or
                ' SubWideNO: a 3-pixel-thick bar at y 12-14 from x 15 to 29, a thick stroke
                ' down-left to y 19, and a short tail from (6..8,16).
                p2 = New Pen(Drawing.Color.Red)


                '横线 
                '填充顶部

                g.DrawLine(p2, 15, 12, 29, 12)
                g.DrawLine(p2, 15, 13, 29, 13)
                g.DrawLine(p2, 15, 14, 29, 14)


                '右部
                g.DrawLine(p2, 15, 12, 10, 19)
                g.DrawLine(p2, 16, 12, 11, 19)
                g.DrawLine(p2, 17, 12, 12, 19)

                '尾部补齐

                g.DrawLine(p2, 6, 16, 10, 19)
                g.DrawLine(p2, 7, 16, 11, 19)
                g.DrawLine(p2, 8, 16, 12, 19)

            Case "\"
                ' The code "\" is shown as "1/x" and "#" as "+/-".
                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "1/x"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "#"
                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "+/-"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "*"

                If MrOn3 = 3 Then
                    myBrush0 = New SolidBrush(System.Drawing.Color.Yellow)
                    g.FillEllipse(myBrush0, 3, 2, WideNO - 6, SubWideNO - 4)

                End If

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "*"
                stringSize = g.MeasureString(str, newFont)
                ' As with "+", the size comes from the 12-point font but the text uses the
                ' 18-point font, raised by 4 pixels.
                g.DrawString(str, f, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2) - 4)

            Case "/"

                If MrOn3 = 4 Then
                    myBrush0 = New SolidBrush(System.Drawing.Color.Yellow)
                    g.FillEllipse(myBrush0, 3, 2, WideNO - 6, SubWideNO - 4)
                End If

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "/"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "I"

                If MrOn3 = 5 Then
                    myBrush0 = New SolidBrush(System.Drawing.Color.Yellow)
                    g.FillEllipse(myBrush0, 3, 2, WideNO - 6, SubWideNO - 4)

                End If
                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "x^y"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))


            Case "N"

                If MrOn3 = 6 Then
                    myBrush0 = New SolidBrush(System.Drawing.Color.Yellow)
                    g.FillEllipse(myBrush0, 3, 2, WideNO - 6, SubWideNO - 4)

                End If

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "Mod"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))



            Case "P"


                ' Only the "P" key uses MrOn1, and it gets a sky-blue fill instead of yellow.
                If MrOn1 = 1 Then
                    myBrush0 = New SolidBrush(System.Drawing.Color.SkyBlue)

                    g.FillEllipse(myBrush0, 3, 2, WideNO - 6, SubWideNO - 4)


                End If

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "M+"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "A"


                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                ' The letters "A", "B", "D", "F" and "G" become "Sin", "Cos", "Tan", "ln" and
                ' "log", all in the 12-point font.
                str = "Sin"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "B"

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "Cos"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "D"

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "Tan"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "F"


                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "ln"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "G"

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "log"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "H"
                ' Fixed-coordinate glyph: a 2-pixel-thick bar at y 12-13 from x 10 to 29, and two
                ' 2-pixel legs from x 15-16 and 22-23 down to y 26.
                p2 = New Pen(Drawing.Color.Red)


                g.DrawLine(p2, 10, 12, 29, 12)
                g.DrawLine(p2, 10, 13, 29, 13)

                g.DrawLine(p2, 15, 12, 13, 26)
                g.DrawLine(p2, 16, 12, 14, 26)

                g.DrawLine(p2, 22, 12, 24, 26)
                g.DrawLine(p2, 23, 12, 25, 26)


            Case "J"

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                ' "J", "K" and "L" become "x^3", "N+" and "N!".
                str = "x^3"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "K"

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "N+"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

            Case "L"

                myBrush0 = New SolidBrush(System.Drawing.Color.Red)
                str = "N!"
                stringSize = g.MeasureString(str, newFont)
                g.DrawString(str, newFont, myBrush0, (WideNO - stringSize.Width) / 2, ((SubWideNO - stringSize.Height) / 2))

        End Select



        ' Set after drawing, so it is never assigned if a drawing call throws.
        number = thisnumber
        ' The Graphics and the fonts are released here, but the bitmap field stays alive for draw.
        g.Dispose() : f.Dispose() : newFont.Dispose()
        p1.Dispose() : p2.Dispose() : p3.Dispose() : myBrush.Dispose() : myBrush0.Dispose()
        f = Nothing
        g = Nothing

        myBrush0 = Nothing
        myBrush = Nothing
        p2 = Nothing
        newFont = Nothing

        stringSize = Nothing
        p1 = Nothing

        xx1 = Nothing
        yy1 = Nothing

        str = Nothing

    End Sub


    Public Sub draw(ByVal g As Graphics)


        ' Paints the tile at its grid pixel position without scaling.
        g.DrawImage(Me.image, chords.X, chords.Y)
        ' After this, the image field is Nothing, and GDI+ DrawImage rejects a null image, so each
        ' instance can be drawn only once; build a new SmartCalList to redraw.
        Me.image = Nothing
    End Sub


End Class

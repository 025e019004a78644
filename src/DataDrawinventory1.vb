' Renders a list page into the shared bitmap Module1.Bmp2 and later copies that bitmap onto a
' caller's Graphics. The constructor does all the drawing. It fills a left column with six
' 32-pixel rows from Module1.DisPlayNo(thisnumber) through DisPlayNo(thisnumber+5), and a bordered
' right column with lines from DisPlayNo(6), wrapped to fit. While Module1.EClo3 is 0, it also
' clears a third column once. setLocation turns a slot index into a screen point, and draw copies
' Bmp2 there. Because Bmp2 is module-wide, draw shows whatever the most recently constructed
' instance painted, not necessarily this instance's page.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports OpenNETCF.Drawing.Imaging
Imports OpenNETCF.Runtime.InteropServices

Public Class DataDrawinventory1
     
    ''' <summary>
    ''' Slot index last passed to setLocation; it stays 0 until setLocation is called.
    ''' </summary>
    Public Position As Integer = 0
    ''' <summary>
    ''' First DisPlayNo index of the six rows drawn; it is copied from the constructor argument only
    ''' after all drawing has finished.
    ''' </summary>
    Public number As Integer
    Dim Pg155 As Integer
    ''' <summary>
    ''' Working font for all text. The constructor disposes this Impact font at once and replaces it
    ''' with 12-point Arial, then disposes that font before returning, so the field holds a disposed
    ''' font once construction ends.
    ''' </summary>
    Dim f As Font = New Font("Impact", 14.0F, FontStyle.Regular)
    ''' <summary>
    ''' Top-left point where draw places Bmp2. Only setLocation sets it, and it is (0,0) before
    ''' that.
    ''' </summary>
    Dim chords As New Point()
    
	''' <summary>
	''' Preconditions: Module1.Bmp2 must already hold a bitmap, and Selectedbmp.bmp must exist in
	''' Module1.OpenDataDir. thisnumber must be at most 95 so thisnumber+5 stays inside DisPlayNo's
	''' 0–100 range. DisPlayNo(6) must be assigned, because the right column calls IndexOf on it
	''' without a Nothing check.
	''' </summary>
	Sub New(ByVal thisnumber As Integer)
       
        Dim j, k As Integer
        Dim tempS1 As String
        Dim tempS2 As String
        Dim curX As Integer
        Dim i As Int16
        ' All drawing goes into the module-wide Bmp2 through this Graphics, which is disposed at
        ' the end. Drawing reaches x=672 and y=1500, and anything beyond Bmp2's size is clipped.
        Dim graphics1 As Graphics = graphics.FromImage(Module1.Bmp2)
        Dim curY As Int16
        Dim bmp3 As Bitmap = New Bitmap(16, 16)
        ' Holds the fields of one left-column entry, split on "~". The array is reused across rows
        ' without clearing, so a row with fewer fields than an earlier row keeps that row's later
        ' values.
        Dim DisPlayString1(40) As String
        ' Holds the wrapped output lines of one over-wide right-column segment, stored from index
        ' 15 to 60, so a segment gets at most 46 lines; an empty entry marks the end of the
        ' segment's lines.
        Dim DisPlayString2(60) As String
        Dim picclass As Int16
        Dim font22 As Font
        Dim font11 As Font
        Dim font33 As Font
        Dim pen As Pen
        Dim brush1 As SolidBrush

        Dim br1 As Int32
        Dim br2 As Int32
        Dim p1 As Int32
        Dim p2 As Int32
        Dim jj As Int32
        Dim kkk As Int32
        Dim tempA As String
        Dim TempLeft As String
        Dim LineStr As String
        Dim WordStr As String
        Dim SpaceAt As Int32
        Dim ColorNo As Int16


        ' Releases the 16×16 placeholder before the marker image from Selectedbmp.bmp takes its
        ' place; that image is drawn at x=196 on rows whose fourth field is "A".
        bmp3.Dispose()
        bmp3 = New Bitmap(Module1.OpenDataDir & "Selectedbmp.bmp")
        font11 = New Font("Arial", 12, FontStyle.Regular)
        font22 = New Font("Arial", 12, FontStyle.Regular)
        f.Dispose()
        f = New Font("Arial", 12, FontStyle.Regular)
        font33 = New Font("Arial", 12, FontStyle.Regular)

        pen = New Pen(Color.Black)
        brush1 = New SolidBrush(Color.Blue)
        Dim stringSize As SizeF
       
        Dim pen2 As Pen = New Pen(Color.Red)
        brush1 = New SolidBrush(Color.Black)

        '''''''''''''''''''''''''''''''''''''''
        graphics1.FillRectangle(New SolidBrush(Color.White), 0, 0, Module1.WideNO, 1500)

        ' In the left column, curY counts rows and picclass is the row height in pixels, so row n
        ' spans y = 32n to 32n+31. For example, the third row (curY=2) starts at y=64.
        curY = 0
        picclass = 32
        ' Draws six rows. A separator line is drawn at the top of every row, even an empty one. VB
        ' string comparison treats a Nothing entry as empty, so such a row gets no text.
        For i = thisnumber To thisnumber + 5
            graphics1.DrawLine(pen, 0, picclass * curY, 224, picclass * curY)
            If Module1.DisPlayNo(i) <> "" Then
                tempS2 = Module1.DisPlayNo(i)

                k = 0
                jj = 0
                ' Splits the entry on "~". Only text followed by a "~" becomes a field, so
                ' characters after the last "~" are dropped. For "B~Apple(E)~(G)Apfel~A~", fields
                ' 0–3 are "B", "Apple(E)", "(G)Apfel" and "A".
                Do
                    j = tempS2.IndexOf("~", k)
                    If j >= 0 Then
                        If j = k Then
                            DisPlayString1(jj) = ""
                        Else

                            DisPlayString1(jj) = tempS2.Substring(k, j - k)
                        End If
                        jj = jj + 1
                        k = j + 1
                    End If
                Loop Until j < 0
                stringSize = graphicS1.MeasureString(DisPlayString1(1), f)
                ' Field 0 equal to "B" shades the row sky blue, starting one pixel below the row
                ' top so the separator line stays visible.
                If DisPlayString1(0) = "B" Then
                    brush1 = New SolidBrush(Color.SkyBlue)
                    graphicS1.FillRectangle(brush1, 0, picclass * curY + 1, 224, picclass - 1)
                End If
                If DisPlayString1(3) = "A" Then
                    graphicS1.DrawImage(bmp3, 196, picclass * curY + 3)
                End If
                tempA = DisPlayString1(1)
                ' Field 1 is coloured by its last three characters, a bracketed letter tag such as
                ' "(E)". It must be at least three characters long or Substring throws. When no
                ' tag matches, brush1 keeps whatever colour was used last.
                TempLeft = tempA.Substring(tempA.Length - 3, 3)
                If TempLeft = "(C)" Then
                    brush1 = New SolidBrush(Color.Red)
                ElseIf TempLeft = "(E)" Then
                    brush1 = New SolidBrush(Color.Blue)
                ElseIf TempLeft = "(F)" Then
                    brush1 = New SolidBrush(Color.OrangeRed)
                ElseIf TempLeft = "(G)" Then
                    brush1 = New SolidBrush(Color.DarkGreen)
                ElseIf TempLeft = "(I)" Then
                    brush1 = New SolidBrush(Color.DeepPink)
                ElseIf TempLeft = "(J)" Then
                    brush1 = New SolidBrush(Color.DarkBlue)
                ElseIf TempLeft = "(P)" Then
                    brush1 = New SolidBrush(Color.DarkRed)
                ElseIf TempLeft = "(S)" Then
                    brush1 = New SolidBrush(Color.Black)
                ElseIf TempLeft = "(T)" Then
                    brush1 = New SolidBrush(Color.DarkGreen)
                End If
				' Field 1 goes at the top of the row and field 2 goes 15 pixels lower, both at
				' x=1.
				graphicS1.DrawString(DisPlayString1(1), f, brush1, 1, picclass * curY + 0)
                tempA = DisPlayString1(2)
                ' Field 2 is coloured by its first three characters instead, so its tag leads the
                ' text; the same three-character minimum applies.
                TempLeft = tempA.Substring(0, 3)
                If TempLeft = "(C)" Then
                    brush1 = New SolidBrush(Color.Red)
                ElseIf TempLeft = "(E)" Then
                    brush1 = New SolidBrush(Color.Blue)
                ElseIf TempLeft = "(F)" Then
                    brush1 = New SolidBrush(Color.OrangeRed)
                ElseIf TempLeft = "(G)" Then
                    brush1 = New SolidBrush(Color.DarkGreen)
                ElseIf TempLeft = "(I)" Then
                    brush1 = New SolidBrush(Color.DeepPink)
                ElseIf TempLeft = "(J)" Then
                    brush1 = New SolidBrush(Color.DarkBlue)
                ElseIf TempLeft = "(P)" Then
                    brush1 = New SolidBrush(Color.DarkRed)
                ElseIf TempLeft = "(S)" Then
                    brush1 = New SolidBrush(Color.Black)
                ElseIf TempLeft = "(T)" Then
                    brush1 = New SolidBrush(Color.DarkGreen)
                End If
				graphicS1.DrawString(DisPlayString1(2), f, brush1, 1, 15 + picclass * curY)
            End If
            curY = curY + 1
        Next

        ' After the loop curY is 6, so this closes the last row at y=192; the next line draws the
        ' left border of the six rows.
        graphicS1.DrawLine(Pen, 0, picclass * curY, 224, picclass * curY)
        graphicS1.DrawLine(Pen, 0, 0, 0, picclass * curY)
        ' Clears the right column (x from 224 to 447) before its border rectangle and text are
        ' drawn.
        graphicS1.FillRectangle(New SolidBrush(Color.White), 224, 0, 224, 1500)

        graphicS1.DrawRectangle(Pen, 225, 0, 223, 1498)
        ' The right column always comes from entry 6, whatever thisnumber is.
        tempS2 = Module1.DisPlayNo(6)

        ' Only the first tag in this list that occurs after index 0 is expanded, although every
        ' occurrence of that tag is replaced. The added ";" puts the language name on its own
        ' line: "~(G)Apfel~" becomes "~German:;Apfel~", drawn as "German:" and then "Apfel".
        If tempS2.IndexOf("~(E)") > 0 Then
            tempS2 = tempS2.Replace("~(E)", "~English:;")
        ElseIf tempS2.IndexOf("~(G)") > 0 Then
            tempS2 = tempS2.Replace("~(G)", "~German:;")
        ElseIf tempS2.IndexOf("~(S)") > 0 Then
            tempS2 = tempS2.Replace("~(S)", "~Spanish:;")
        ElseIf tempS2.IndexOf("~(F)") > 0 Then
            tempS2 = tempS2.Replace("~(F)", "~French:;")
        ElseIf tempS2.IndexOf("~(P)") > 0 Then
            tempS2 = tempS2.Replace("~(P)", "~Portuguese:;")
        ElseIf tempS2.IndexOf("~(I)") > 0 Then
            tempS2 = tempS2.Replace("~(I)", "~Italian:;")
        ElseIf tempS2.IndexOf("~(J)") > 0 Then
            tempS2 = tempS2.Replace("~(J)", "~Japanese:;")
        ElseIf tempS2.IndexOf("~(C)") > 0 Then
            tempS2 = tempS2.Replace("~(C)", "~Simplified Chinese:;")
        ElseIf tempS2.IndexOf("~(T)") > 0 Then
            tempS2 = tempS2.Replace("~(T)", "~Tradtional Chinese:;")
        End If
        k = 0
        jj = 0
        ' In this section curY is the line height in pixels and jj is the count of output lines,
        ' so line n is drawn at y = 18n. ColorNo counts drawn segments and picks each segment's
        ' colour.
        curY = 18
        ColorNo = 0
        Do
            ' Walks the "~"-terminated fields of entry 6; an empty field draws nothing and takes
            ' no line.
            j = tempS2.IndexOf("~", k)
            If j >= 0 Then
                If j = k Then
                    tempS1 = ""
                Else
                    tempA = tempS2.Substring(k, j - k)
                    ' A field whose first ";" is past index 0 is split into ";"-separated
                    ' segments, each drawn as its own block, and the appended ";" ends the last
                    ' segment. A field that starts with ";" skips this branch and is drawn whole,
                    ' semicolons included.
                    If tempA.IndexOf(";") > 0 Then
                        tempA = (tempA & ";")
                        p1 = 0
                        Do
                            p2 = tempA.IndexOf(";", p1)
                            If p2 >= 0 Then
                                ' p2 is an absolute index, so this test only skips an empty
                                ' segment at the very start. In "a;;b" the empty middle segment is
                                ' still drawn, as a blank line that advances both jj and ColorNo.
                                If p2 > 0 Then
                                    tempS1 = tempA.Substring(p1, p2 - p1)
                                    stringSize = graphicS1.MeasureString(tempS1, f)
                                    ' A segment wider than the 224-pixel column is wrapped into
                                    ' DisPlayString2 first; a narrower one is drawn directly in
                                    ' the Else branch.
                                    If stringSize.Width > 224 Then
                                        br2 = 15
                                        ' Empties slots 15–60 so the drawing loop below stops at
                                        ' the end of this segment's lines instead of running into
                                        ' an earlier segment's lines.
                                        Do
                                            DisPlayString2(br2) = ""
                                            br2 = br2 + 1
                                        Loop Until br2 > 60
                                        br1 = 0
                                        LineStr = ""

                                        ' br2 serves here as a flag: it becomes 1 when any word
                                        ' ending in a space is wider than 180 pixels, which rules
                                        ' out word wrapping. The text after the last space is not
                                        ' checked.
                                        br2 = 0
                                        Do
                                            SpaceAt = tempS1.IndexOf(" ", br1)
                                            If SpaceAt >= 0 Then
                                                If SpaceAt > br1 Then
                                                    WordStr = tempS1.Substring(br1, SpaceAt - br1)
                                                    stringSize = graphicS1.MeasureString(WordStr, f)
                                                    If stringSize.Width > 180 Then
                                                        br2 = 1
                                                        Exit Do
                                                    End If
                                                End If
                                                br1 = SpaceAt + 1
                                            End If
                                        Loop Until SpaceAt < 0
                                        ' Word wrapping needs a space after index 0 and no
                                        ' over-wide word; otherwise the text is split by character
                                        ' width.
                                        If tempS1.IndexOf(" ") > 0 And br2 = 0 Then
                                            br1 = 0

                                            LineStr = ""
                                            br2 = 15
                                            ' Adds words one at a time to LineStr. When adding the
                                            ' next word would pass 210 pixels, LineStr is stored
                                            ' and that word starts a new line. Stored lines keep a
                                            ' leading space from the join, which Trim removes at
                                            ' drawing time.
                                            Do
                                                SpaceAt = tempS1.IndexOf(" ", br1)
                                                If SpaceAt >= 0 Then
                                                    If SpaceAt > br1 Then
                                                        WordStr = LineStr & " " & tempS1.Substring(br1, SpaceAt - br1)
                                                        stringSize = graphicS1.MeasureString(WordStr, f)
                                                        If stringSize.Width > 210 Then
                                                            DisPlayString2(br2) = LineStr
                                                            br2 = br2 + 1
                                                            LineStr = tempS1.Substring(br1, SpaceAt - br1)
                                                        Else
                                                            LineStr = WordStr
                                                        End If
                                                    End If
                                                    br1 = SpaceAt + 1
                                                End If
                                            Loop Until SpaceAt < 0
                                            ' Places the text after the last space on the current
                                            ' line or, if that would pass 210 pixels, on a line of
                                            ' its own.
                                            kkk = tempS1.Length
                                            WordStr = LineStr & " " & tempS1.Substring(br1, kkk - br1)
                                            stringSize = graphicS1.MeasureString(WordStr, f)
                                            If stringSize.Width > 210 Then
                                                DisPlayString2(br2) = LineStr
                                                br2 = br2 + 1
                                                DisPlayString2(br2) = tempS1.Substring(br1, kkk - br1)
                                                br2 = br2 + 1
                                            Else
                                                DisPlayString2(br2) = WordStr
                                                br2 = br2 + 1
                                            End If
                                        Else
                                            br1 = 0

                                            br2 = 15

                                            kkk = 0
                                            ' Character wrapping sums per-character widths, each
                                            ' rounded into the Int32 br1. A line is cut once the
                                            ' running width reaches 210, and the cut includes the
                                            ' character that reached it.
                                            For curX = 0 To tempS1.Length - 1
                                                stringSize = graphicS1.MeasureString(tempS1.Substring(curX, 1), f)
                                                br1 = br1 + stringSize.Width
                                                If br1 >= 210 Then
                                                    DisPlayString2(br2) = Trim(tempS1.Substring(kkk, curX + 1 - kkk))
                                                    kkk = curX + 1
                                                    br2 = br2 + 1
                                                    br1 = 0
                                                End If
                                            Next
                                            ' After the For loop, curX equals tempS1.Length, so
                                            ' this stores the characters after the last cut. If
                                            ' the last cut fell exactly at the end, it stores an
                                            ' empty string, which just ends the drawing loop.
                                            If curX > kkk - 1 Then
                                                DisPlayString2(br2) = Trim(tempS1.Substring(kkk, curX - kkk))
                                                kkk = curX + 1
                                                br2 = br2 + 1
                                            End If
                                        End If
                                        ' Picks the segment colour. The first two segments
                                        ' (ColorNo 0 and 1) are red, then ColorNo mod 3 cycles
                                        ' blue, green and sky blue, so ColorNo 2 is sky blue, 3 is
                                        ' blue and 4 is green. picclass is reused for the
                                        ' remainder because the row height is no longer needed.
                                        If ColorNo <= 1 Then
                                            brush1 = New SolidBrush(Color.Red)
                                        Else
                                            picclass = CType((ColorNo Mod 3), Int16)
                                            Select Case picclass
                                                Case 0
                                                    brush1 = New SolidBrush(Color.Blue)
                                                Case 1
                                                    brush1 = New SolidBrush(Color.Green)
                                                Case 2
                                                    brush1 = New SolidBrush(Color.SkyBlue)
                                            End Select
                                        End If

                                        ' Draws the wrapped lines from slot 15 at x=226, all in
                                        ' the segment's single colour, stopping at the first empty
                                        ' slot; the whole segment counts as one ColorNo step.
                                        br2 = 15
                                        Do
                                            If DisPlayString2(br2) <> "" Then

                                                graphicS1.DrawString(Trim(DisPlayString2(br2)), f, brush1, 226, jj * curY)
                                                jj = jj + 1
                                            Else
                                                Exit Do
                                            End If
                                            br2 = br2 + 1
                                        Loop Until br2 > 60

                                        ColorNo = ColorNo + 1
                                    Else


                                        If ColorNo <= 1 Then
                                            brush1 = New SolidBrush(Color.Red)
                                        Else
                                            picclass = CType((ColorNo Mod 3), Int16)
                                            Select Case picclass
                                                Case 0
                                                    brush1 = New SolidBrush(Color.Blue)
                                                Case 1
                                                    brush1 = New SolidBrush(Color.Green)
                                                Case 2
                                                    brush1 = New SolidBrush(Color.SkyBlue)
                                            End Select
                                        End If
										graphicS1.DrawString(Trim(tempS1), f, brush1, 226, jj * curY)
                                        jj = jj + 1
                                        ColorNo = ColorNo + 1
                                    End If
                                End If
                                p1 = p2 + 1
                            End If
                        Loop Until p2 < 0
                    Else
                        ' A field with no ";" after index 0 is handled as a single segment, going
                        ' through the same measure, wrap, colour and draw steps as above.
                        tempS1 = tempA
                        stringSize = graphicS1.MeasureString(tempS1, f)
                        If stringSize.Width > 224 Then
                            br2 = 15
                            Do
                                DisPlayString2(br2) = ""
                                br2 = br2 + 1
                            Loop Until br2 > 60
                            br1 = 0
                            LineStr = ""

                            br2 = 0
                            Do
                                SpaceAt = tempS1.IndexOf(" ", br1)
                                If SpaceAt >= 0 Then
                                    If SpaceAt > br1 Then
                                        WordStr = tempS1.Substring(br1, SpaceAt - br1)
                                        stringSize = graphicS1.MeasureString(WordStr, f)
                                        If stringSize.Width > 180 Then
                                            br2 = 1
                                            Exit Do
                                        End If
                                    End If
                                    br1 = SpaceAt + 1
                                End If
                            Loop Until SpaceAt < 0
                            If tempS1.IndexOf(" ") > 0 And br2 = 0 Then
                                br1 = 0

                                LineStr = ""
                                br2 = 15
                                Do
                                    SpaceAt = tempS1.IndexOf(" ", br1)
                                    If SpaceAt >= 0 Then
                                        If SpaceAt > br1 Then
                                            WordStr = LineStr & " " & tempS1.Substring(br1, SpaceAt - br1)
                                            stringSize = graphicS1.MeasureString(WordStr, f)
                                            If stringSize.Width > 210 Then
                                                DisPlayString2(br2) = LineStr
                                                br2 = br2 + 1
                                                LineStr = tempS1.Substring(br1, SpaceAt - br1)
                                            Else
                                                LineStr = WordStr
                                            End If
                                        End If
                                        br1 = SpaceAt + 1
                                    End If
                                Loop Until SpaceAt < 0
                                kkk = tempS1.Length
                                WordStr = LineStr & " " & tempS1.Substring(br1, kkk - br1)
                                stringSize = graphicS1.MeasureString(WordStr, f)
                                If stringSize.Width > 210 Then
                                    DisPlayString2(br2) = LineStr
                                    br2 = br2 + 1
                                    DisPlayString2(br2) = tempS1.Substring(br1, kkk - br1)
                                    br2 = br2 + 1
                                Else
                                    DisPlayString2(br2) = WordStr
                                    br2 = br2 + 1
                                End If
                            Else
                                br1 = 0

                                br2 = 15

                                kkk = 0
                                For curX = 0 To tempS1.Length - 1
                                    stringSize = graphicS1.MeasureString(tempS1.Substring(curX, 1), f)
                                    br1 = br1 + stringSize.Width
                                    If br1 >= 210 Then
                                        DisPlayString2(br2) = Trim(tempS1.Substring(kkk, curX + 1 - kkk))
                                        kkk = curX + 1
                                        br2 = br2 + 1
                                        br1 = 0
                                    End If
                                Next
                                If curX > kkk - 1 Then
                                    DisPlayString2(br2) = Trim(tempS1.Substring(kkk, curX - kkk))
                                    kkk = curX + 1
                                    br2 = br2 + 1
                                End If
                            End If
                            If ColorNo <= 1 Then
                                brush1 = New SolidBrush(Color.Red)
                            Else
                                picclass = CType((ColorNo Mod 3), Int16)
                                Select Case picclass
                                    Case 0
                                        brush1 = New SolidBrush(Color.Blue)
                                    Case 1
                                        brush1 = New SolidBrush(Color.Green)
                                    Case 2
                                        brush1 = New SolidBrush(Color.SkyBlue)
                                End Select
                            End If

                            br2 = 15
                            Do
                                If DisPlayString2(br2) <> "" Then

                                    graphicS1.DrawString(Trim(DisPlayString2(br2)), f, brush1, 226, jj * curY)
                                    jj = jj + 1
                                Else
                                    Exit Do
                                End If
                                br2 = br2 + 1
                            Loop Until br2 > 60

                            ColorNo = ColorNo + 1
                        Else

                            If ColorNo <= 1 Then
                                brush1 = New SolidBrush(Color.Red)
                            Else
                                picclass = CType((ColorNo Mod 3), Int16)
                                Select Case picclass
                                    Case 0
                                        brush1 = New SolidBrush(Color.Blue)
                                    Case 1
                                        brush1 = New SolidBrush(Color.Green)
                                    Case 2
                                        brush1 = New SolidBrush(Color.SkyBlue)
                                End Select
                            End If
							graphicS1.DrawString(Trim(tempS1), f, brush1, 226, jj * curY)
                            jj = jj + 1
                            ColorNo = ColorNo + 1
                        End If
                    End If
                End If
                k = j + 1
            End If

        Loop Until j < 0
        brush1 = New SolidBrush(Color.Red)
        ' EClo3 acts as a one-shot flag. The third column (x from 448 to 671) is cleared only
        ' while it is 0, and setting it to 1 stops later instances from clearing it until EClo3 is
        ' set back to 0.
        If Module1.EClo3 = 0 Then
            graphicS1.FillRectangle(New SolidBrush(Color.White), 448, 0, 224, 1500)
            f.Dispose()
            f = New Font("Arial", 14.0F, FontStyle.Regular)

            brush1 = New SolidBrush(Color.Red)
            brush1 = New SolidBrush(Color.DarkBlue)
			Module1.EClo3 = 1
        End If

        number = thisnumber
        f.Dispose()

        ' Disposes the drawing objects this call created; Bmp2 itself stays alive because draw
        ' copies it later.
        bmp3.Dispose() : font11.Dispose() : font22.Dispose() : font33.Dispose()
        pen.Dispose() : pen2.Dispose() : brush1.Dispose()
        graphicS1.Dispose()
    End Sub
    ''' <summary>
    ''' Maps a slot index to a point. tempj = Int(loc/1) equals loc and tempi = loc - loc*1 is 0, so
    ''' X is always 0 and Y is loc*SubWideNO; with SubWideNO 33, loc 3 gives (0, 99). The variables
    ''' are Object, so this arithmetic is late-bound.
    ''' </summary>
    Public Sub setLocation(ByVal loc As Integer)
        Dim tempi, tempj As Object
        tempj = Int(loc / 1)
        tempi = loc - tempj * 1
        tempj = tempj * Module1.SubWideNO
        tempi = tempi * (Module1.WideNO)
        chords = New Point(tempi, tempj)
        Position = loc
	
    End Sub
    ''' <summary>
    ''' Copies the shared Bmp2 unscaled, with its top-left corner at chords; without an earlier
    ''' setLocation call it lands at (0,0).
    ''' </summary>
    Public Sub draw(ByVal g As Graphics)
        g.DrawImage(Module1.Bmp2, chords.X, chords.Y)
    End Sub

End Class

' Drives a word-list viewer over a UTF-8 text file in which each CRLF-terminated line holds a
' headword, two spaces, a one-character format code, a hexadecimal record number, "=", a
' one-character tag and the entry text. BeInitDraw31 binary-searches the file by byte offset for
' the record at the top of the view, and EndPos jumps to the last six records. Both leave sr23
' just past that line, so InitDraw31 can read the next five lines and render six rows into Bmp2.
' Countd1 (zero-based top record), SelectedRow, DgId1 (byte offset of the top line) and the GotNo1
' redraw guard are shared across these methods and the scrollbar and click handlers. Menu items
' copy, paste and clear TextBox41 through the clipboard.
#Region "Imports"

Imports System.IO

#End Region

Partial Public Class smartesalemain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Copies TextBox41's text to the clipboard through the OpenNETCF clipboard wrapper.
    ''' </summary>
    Private Sub MenuItem226_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem226.Click
        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(Me.TextBox41.Text)
    End Sub
    ''' <summary>
    ''' Replaces TextBox41's text with the clipboard text; any exception from the read is swallowed,
    ''' leaving the box unchanged.
    ''' </summary>
    Private Sub MenuItem227_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem227.Click
        Dim IData As String
        Try
            IData = OpenNETCF.Windows.Forms.Clipboard.GetClipboardText()
            Me.TextBox41.Text = IData
        Catch ex As Exception

        End Try
    End Sub
    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        Me.TextBox41.Text = ""
    End Sub

    ''' <summary>
    ''' Returns the index in list where value begins, or -1. When DirS0 holds a character with a
    ''' code from 65 to 255, a byte may match either value's byte or the byte at the same index of
    ''' DirS0 upper-cased and encoded as UTF-8. Example on the plain path: list {1,2,3,2,5} and
    ''' value {2,5}. The candidate at 1 fails because list(2) is 3. The rescan from 2 finds a 2 at
    ''' index 3, list(4) is 5, so 3 is returned.
    ''' </summary>
    Public Function FindSequence(ByVal list() As Byte, ByVal value() As Byte) As Integer
        Dim startPos As Integer
        Dim i, j, k As Integer
        Dim p1, p2, ls, ud As Integer
        Dim Size As Integer
        Size = value.Length()

        Dim BB(Size) As Byte
        Dim BText As String
        Dim Limt As Integer

        ' Limt becomes 1 on the first DirS0 character whose code is above that of "@" and below
        ' 256, which selects the two-alternative comparison.
        Limt = 0
        For p1 = 0 To DirS0.Length() - 1
            If AscW(DirS0.Substring(p1, 1)) > AscW("@") And _
            AscW(DirS0.Substring(p1, 1)) < 256 Then
                Limt = 1
                Exit For
            End If
        Next
        If Limt = 1 Then
            BText = DirS0.ToUpper
            BB = System.Text.Encoding.UTF8.GetBytes(BText)

            For p1 = 0 To (list.Length - 1)
                If list(p1) = value(0) Or list(p1) = BB(0) Then
                    startPos = p1
                    Exit For
                End If
            Next

            ' &HFFFFFFFF is the Integer -1 and marks that no further candidate exists; the length
            ' test keeps startPos + p1 inside list for every p1 of value.
            Do While startPos <> &HFFFFFFFF AndAlso (list.Length() - startPos) >= value.Length()
                k = 0

                For p1 = 0 To (value.Length() - 1)
                    ' A byte fails only when it differs from both alternatives; k counts the
                    ' leading bytes that matched, so k = value.Length means a full match.
                    If value(p1) <> list(startPos + p1) And BB(p1) <> list(startPos + p1) Then
                        Exit For
                    End If
                    k = k + 1
                Next

                If k = value.Length() Then
                    FindSequence = startPos
                    Exit Function
                End If

                ' The next candidate is searched from one past the current start, so overlapping
                ' occurrences are still found.
                j = startPos + 1
                startPos = &HFFFFFFFF
                For p1 = j To (list.Length() - 1)
                    If list(p1) = value(0) Or list(p1) = BB(0) Then
                        startPos = p1
                        Exit For
                    End If
                Next
            Loop

            'validation not found
            FindSequence = -1
        Else

            ' Same scan as above, but with exact byte comparison against value only.
            For p2 = 0 To (list.Length() - 1)
                If list(p2) = value(0) Then
                    startPos = p2
                    Exit For
                End If
            Next

            Do While startPos <> &HFFFFFFFF AndAlso (list.Length() - startPos) >= value.Length()
                i = 0

                For ud = 0 To (value.Length() - 1)
                    If value(ud) <> list(startPos + ud) Then
                        Exit For
                    End If
                    i = i + 1
                Next

                If i = value.Length() Then
                    FindSequence = startPos
                    Exit Function
                End If

                j = startPos + 1
                startPos = &HFFFFFFFF
                For ls = j To (list.Length() - 1)
                    If list(ls) = value(0) Then
                        startPos = ls
                        Exit For
                    End If

                Next
            Loop

            'validation not found
            FindSequence = -1
        End If
    End Function
    ''' <summary>
    ''' Shows the last records. It reads up to 5120 bytes ending at byte offset LGrid1 and walks
    ''' back six line breaks to find where the tail begins. It then reads that line into FillerSeq,
    ''' sets Countd1 from its hexadecimal record number minus one, and redraws. GotNo1 stays 1 until
    ''' the end, so moving VScrollBar2 to its Maximum does not trigger a redraw from
    ''' VScrollBar2_ValueChanged.
    ''' </summary>
    Public Function EndPos()
        Dim DP, DX, DR, tfx, LenF, br1, CheckNumber As Integer

        Dim FiArr, arrs As String
        Dim BB() As Byte
        Dim FiArrx, kL, strtext1 As String
        FiArrx = "                          "
        GotNo1 = 1
        VScrollBar2.Value = VScrollBar2.Maximum
        DR = LGrid1
        ' The window starts 5120 bytes before DR but never before the file start: with DR = 3000,
        ' tfx is -2120, so LenF becomes 3000 and tfx becomes 0.
        tfx = DR - (5120)
        LenF = 5120
        If tfx < 0 Then
            LenF = 5120 + tfx
            tfx = 0
        End If
        ReDim BB(LenF)
        sr23.Close()

        ' A fresh reader keeps StreamReader's internal buffer from holding data read at an earlier
        ' position before the BaseStream is seeked.
        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
        sr23.BaseStream.Seek(tfx, SeekOrigin.Begin)
        sr23.BaseStream.Read(BB, 0, LenF)
        arrs = System.Text.Encoding.UTF8.GetString(BB, 0, LenF)
        'Byte Array to String arrs--->strtext1
        br1 = arrs.Length() - 1
        CheckNumber = 0
        ' Walks back through the window one CRLF at a time; six breaks are needed so the last six
        ' entries fill the view. A break at index 0 ends the walk, and the view starts after it.
        Do
            DX = arrs.LastIndexOf(ChrW(13) + Chr(10), br1)
            If DX > 0 Then
                CheckNumber = CheckNumber + 1
                br1 = DX - 1
            End If
        Loop Until CheckNumber >= 6 Or DX <= 0
        ' No line break was found in the window, so the view starts at the first line, which
        ' begins at byte 3.
        If DX < 0 Then
            DR = 3
            sr23.Close()
            sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
            sr23.BaseStream.Position = 3
            DgId1 = 3
        Else
            ' The text after the found break is re-encoded to get its byte length, because
            ' character and byte counts differ for non-ASCII text; DR - DX is then the byte offset
            ' where that text starts.
            strtext1 = arrs.Substring(DX + 2)
            DX = (System.Text.Encoding.UTF8.GetBytes(strtext1)).Length()
            DR = DR - DX - 1
            sr23.Close()

            sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
            sr23.BaseStream.Position = DR + 1
            DgId1 = DR + 1
        End If

        ' The record number lies between the format code (two spaces, then one character) and "=";
        ' it is left-padded to six characters, trimmed again, and turned into Countd1 by
        ' HexCompute.
        FillerSeq = sr23.ReadLine().ToString
        DP = FillerSeq.IndexOf("  ") + 3
        br1 = FillerSeq.IndexOf("=")
        kL = FillerSeq.Substring(DP, br1 - DP)
        kL = FiArrx.Substring(0, 6 - kL.Length) + kL

        FiArr = CType(Trim(kL), String)

        Countd1 = 0
        If FiArr <> "" Then
            Call HexCompute(FiArr)
        End If
        ' Record numbers are one-based while Countd1 is zero-based; an empty number leaves Countd1
        ' at -1.
        Countd1 = Countd1 - 1
        GotNo1 = 0
        Call InitDraw31()
    End Function

    ''' <summary>
    ''' Parses S2 as hexadecimal into Countd1 and returns no value of its own. Only digits and the
    ''' upper-case letters A to F are mapped; any other character goes to CInt, which throws if it
    ''' is not numeric. For "1F": F gives 15 x 1, then 1 gives 1 x 16, so Countd1 = 31.
    ''' </summary>
    Public Function HexCompute(ByVal S2 As String) As Integer
        Countd1 = 0
        Dim L9 As Integer
        Dim Ki As Integer
        Dim ReadInt As Integer
        Dim K2 As String
        Ki = 0

        For L9 = S2.Length - 1 To 0 Step -1
            K2 = S2.Substring(L9, 1)
            Select Case K2
                Case "A"
                    ReadInt = 10
                Case "B"
                    ReadInt = 11
                Case "C"
                    ReadInt = 12
                Case "D"
                    ReadInt = 13
                Case "E"
                    ReadInt = 14
                Case "F"
                    ReadInt = 15
                Case Else
                    ReadInt = CInt(K2)
            End Select
            ' Ki is the digit's position from the right; only positions 0 to 5 carry a weight, so
            ' digits beyond the sixth add nothing.
            Select Case Ki
                Case 0
                    Countd1 = Countd1 + ReadInt * 1

                Case 1
                    Countd1 = Countd1 + ReadInt * 16


                Case 2
                    Countd1 = Countd1 + ReadInt * 256

                Case 3
                    Countd1 = Countd1 + ReadInt * 4096

                Case 4
                    Countd1 = Countd1 + ReadInt * 65536


                Case 5
                    Countd1 = Countd1 + ReadInt * 1048576

            End Select
            Ki = Ki + 1
        Next

    End Function
    ''' <summary>
    ''' Rebuilds the view so that record DataSeqNo33 is visible and selected. It makes a new 672 by
    ''' 1500 bitmap and sets Countd1 and SelectedRow as below. BeInitDraw31 then locates the top
    ''' record in the file, and InitDraw31 draws the rows.
    ''' </summary>
    Public Function DisDraw31()
        Bmp2 = Nothing
        Bmp2 = New Bitmap(672, 1500)
        SelectedRow = 0 : Count = 0
        Count = DataSeqNo33
        ' Keeps six rows in view: near the end the top is pinned at BottomRecord - 6 and the
        ' selection moves down instead. With BottomRecord = 100 and Count = 97, the top is 94 and
        ' SelectedRow is 3.
        If Count < BottomRecord - 6 Then
            Countd1 = Count
        Else
            Countd1 = BottomRecord - 6
            If Count > Countd1 Then
                SelectedRow = Count - Countd1
            End If
        End If
        Call BeInitDraw31()
        Call InitDraw31()
    End Function
    ''' <summary>
    ''' Selects a row on a click in the first column, then fills TextBox41. The first click on a row
    ''' puts its headword there; a click on a row whose headword is already shown puts the text
    ''' after ")" there instead.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        Dim YBot, XBot As Integer
        Dim E1, C1, D1 As Integer

        ' Rows are about 32 pixels high and columns about 207 pixels wide. With e.Y = 100, 100 x
        ' 1.06 / 34 is 3.1, so the row is 3; any X below about 208 gives column 0.
        YBot = Int(e.Y * 1.06 / 34)
        XBot = Int(e.X * 1.06 / 220)
        ListBox1.Visible = False
        If XBot = 0 Then
            If YBot >= 7 Then YBot = 6
            ' Clicks below the last record in the file are ignored.
            If YBot >= BottomRecord Then Exit Sub
            SelectedRow = YBot
            ' The top line is reread from DgId1, so InitDraw31 can read the five following lines
            ' from sr23 and record the new selection's headword and full line.
            sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
            sr23.BaseStream.Position = DgId1
            FillerSeq = sr23.ReadLine().ToString
            Call InitDraw31()
            GotNo1 = 1

            If TextBox41.Text <> Trim(FillerSeqNotext) Then
                TextBox41.Text = Trim(FillerSeqNotext)
            Else
                D1 = EditFillerText.IndexOf("=")
                If D1 > 0 Then
                    E1 = EditFillerText.IndexOf(")")
                    C1 = EditFillerText.IndexOf(">")
                    If C1 > 0 Then
                        TextBox41.Text = EditFillerText.Substring(E1 + 1)
                    Else
                        ' Without ">", the text after ")" is used only when ")" appears within
                        ' four characters after "=".
                        If E1 < (D1 + 5) And E1 > 0 Then

                            TextBox41.Text = EditFillerText.Substring(E1 + 1)
                        End If
                    End If
                End If
            End If
            GotNo1 = 0
        End If

    End Sub
    ''' <summary>
    ''' Scrolls the drawn rows by moving PictureBox2 up by the scrollbar value.
    ''' </summary>
    Private Sub VScrollBar3_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar3.ValueChanged
        Dim Lo As New Point(0, 0)
        Lo = PictureBox2.Location
        Lo.Y = 0 - VScrollBar3.Value
        PictureBox2.Location = Lo
        ListBox1.Visible = False
    End Sub
    ''' <summary>
    ''' Countd1 always takes the new value, but a redraw happens only when GotNo1 is 0. The other
    ''' methods set GotNo1 to 1 while they assign VScrollBar2.Value themselves, so a nested redraw
    ''' is avoided.
    ''' </summary>
    Private Sub VScrollBar2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar2.ValueChanged

        Countd1 = VScrollBar2.Value
        If GotNo1 = 0 Then
            Call BeInitDraw31()
            Call InitDraw31()
        End If
    End Sub

    ''' <summary>
    ''' Binary-searches the file by byte offset for the line whose record number equals Countd1 + 1.
    ''' When found, it stores the line's start in DgId1, reads the line into FillerSeq and leaves
    ''' sr23 at the next line. The search needs record numbers to increase with file position and
    ''' lines to end with CRLF.
    ''' </summary>
    Public Function BeInitDraw31()
        Dim K3, K4, S5, S6, FiArrx, S7, SA7 As String
        Dim SA1() As Byte
        Dim Start1, Finish1, Start2, Find1, KB, KC, KD, KE, KF, ChangeId, ChangeId1 As Integer
        FiArrx = "                          "

        sr23.Close()
        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
        ' The target is left-padded to six characters so that string comparison orders hex numbers
        ' by value: "   100" sorts after "    FF" because a digit sorts after a space.
        K3 = Hex(Countd1 + 1)
        K3 = FiArrx.Substring(0, 6 - K3.Length) + K3
        Start2 = 0
        Finish1 = sr23.BaseStream.Length
        Do
            Find1 = CInt(Fix((Start2 + Finish1) / 2))
            Start1 = Find1
            Do
                sr23.BaseStream.Seek(Find1, SeekOrigin.Begin)
                K4 = sr23.BaseStream.ReadByte.ToString
                ' A midpoint inside a line is moved back to that line's start by decoding up to
                ' 5120 bytes before it and measuring the bytes after the last CRLF. A midpoint on
                ' a CR or LF steps back one byte and tries again.
                If K4 <> "10" And K4 <> "13" Then
                    ChangeId = Find1 - (5120)
                    ChangeId1 = 5120
                    If ChangeId < 0 Then
                        ChangeId1 = 5120 + ChangeId
                        ChangeId = 0
                    End If

                    ReDim SA1(ChangeId1)

                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Seek(ChangeId, SeekOrigin.Begin)
                    sr23.BaseStream.Read(SA1, 0, ChangeId1)

                    S5 = System.Text.Encoding.UTF8.GetString(SA1, 0, ChangeId1)
                    KD = S5.LastIndexOf(ChrW(13) + Chr(10))
                    S6 = S5.Substring(KD + 2)
                    KD = (System.Text.Encoding.UTF8.GetBytes(S6)).Length()
                    ' Find1 - KD is the line's first byte, so Find1 now points at the LF before
                    ' it; after the read and the decrement, Find1 rests on the CR, two bytes
                    ' before the line.
                    Find1 = Find1 - KD - 1

                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Seek(Find1, SeekOrigin.Begin)
                    K4 = sr23.BaseStream.ReadByte.ToString
                    Find1 = Find1 - 1
                Else
                    Find1 = Find1 - 1

                End If
                If K4 = "10" Or Find1 < 0 Then Exit Do
            Loop
            ' A negative Find1 means the start of the file, where the first line is read from byte
            ' 3.
            If Find1 < 0 Then
                Find1 = 0
                sr23.BaseStream.Position = Find1 + 3
            Else
                sr23.BaseStream.Position = Find1 + 2
            End If
            S7 = sr23.ReadLine().ToString
            KE = S7.IndexOf("  ") + 3
            KF = S7.IndexOf("=")
            SA7 = S7.Substring(KE, KF - KE)
            SA7 = FiArrx.Substring(0, 6 - SA7.Length) + SA7
            If SA7 = K3 Then
                KB = 1
                Exit Do
            End If
            ' A larger record number moves the upper bound down to this line.
            If SA7 > K3 Then
                Finish1 = Find1

            Else
                ' Otherwise Start1, the original midpoint, moves to the start of the next line.
                ' The rest of the current line is read, and its byte length plus one lands on the
                ' LF, which the following increment passes. The lower bound Start2 then moves
                ' there.
                Do
                    sr23.BaseStream.Seek(Start1, SeekOrigin.Begin)
                    K4 = sr23.BaseStream.ReadByte.ToString
                    If K4 <> "10" And K4 <> "13" Then
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Position = Start1
                        S7 = sr23.ReadLine().ToString
                        KC = (System.Text.Encoding.UTF8.GetBytes(S7)).Length()
                        Start1 = Start1 + KC + 1
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Seek(Start1, SeekOrigin.Begin)
                        K4 = sr23.BaseStream.ReadByte.ToString
                        Start1 = Start1 + 1
                    Else
                        Start1 = Start1 + 1

                    End If
                    If K4 = "10" Or Start1 > Finish1 Then Exit Do

                Loop
                Start2 = Start1

            End If
            sr23.Close()
            sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
        Loop Until Start2 >= Finish1
        If KB = 1 Then

            sr23.Close()
            sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
            ' Find1 was left one byte before the LF, so +2 is the first byte of the matching line;
            ' the first line, where Find1 is 0, starts at byte 3. DgId1 keeps that offset for the
            ' click handler.
            DgId1 = Math.Max(Find1 + 2, 3)
            sr23.BaseStream.Position = DgId1
            FillerSeq = sr23.ReadLine().ToString
        End If
    End Function
    ''' <summary>
    ''' Builds six display rows starting at record Countd1 and draws them into Bmp2. Row 0 comes
    ''' from FillerSeq and rows 1 to 5 from the next lines of sr23, so a caller must have just read
    ''' FillerSeq with sr23.ReadLine. Each DisPlayNo entry is a "~"-separated string. It holds B for
    ''' the selected row or W otherwise, the formatted headword with the tag in parentheses, the
    ''' entry text, and A or B for whether the line matches DirS0.
    ''' </summary>
    Private Sub InitDraw31()

        Dim A, A1 As Integer
        Dim X1 As Integer

        Dim ITXT As String
        Dim S2 As System.Drawing.Graphics
        Dim S9, S91, S92, S93, S94, S95 As String
        Dim DP1 As String()
        Dim DP0 As Integer
        GotNo1 = 1
        OverSeqGameNo = 1
        QuantityNO = 1
        ' 672 is also the width of Bmp2 as created in DisDraw31.
        WideNO = 672
        SubWideNO = 194
        ' A lower Maximum clamps the old Value, and VScrollBar2_ValueChanged copies that into
        ' Countd1, so Countd1 is kept in A across the change.
        A = Countd1
        VScrollBar2.Maximum = Math.Max(BottomRecord - 6, 0)
        Countd1 = A
        VScrollBar2.Value = Countd1

        ITXT = FillerSeq
        ' "~" separates the fields of the DisPlayNo entries built below, so any "~" in the line is
        ' turned into ";" first.
        ITXT = ITXT.Replace("~", ";")
        S9 = Trim(ITXT.Substring(0, ITXT.IndexOf("  ")))
        S93 = Trim(ITXT.Substring(ITXT.IndexOf("  ") + 2, 1))
        ' The character after the two spaces chooses the headword casing. Code 2 makes it all
        ' upper case, and 1 or 5 to 8 capitalize the first character. Codes 3 or 4 capitalize the
        ' character after the first space, so "ice cream" becomes "ice Cream"; other codes leave
        ' the headword unchanged.
        Select Case S93
            Case "2"
                S9 = S9.ToUpper()
            Case "1", "5", "6", "7", "8"
                S94 = S9.Substring(0, 1)
                If S9.Length > 1 Then
                    S9 = S94.ToUpper() + S9.Substring(1)
                Else
                    S9 = S94.ToUpper()
                End If
            Case "3", "4"
                If S9.IndexOf(" ") > 0 Then
                    S91 = S9.Substring(0, S9.IndexOf(" "))
                    S92 = S9.Substring(S9.IndexOf(" ") + 2)
                    S95 = S9.Substring(S9.IndexOf(" ") + 1, 1)
                    S9 = S91 + " " + S95.ToUpper() + S92
                End If
        End Select
        DP1 = New String(5) {}

        ' For the line "abc  21F=ntext" the format code is 2 and the tag is n, so the entry
        ' becomes "ABC(n)~text~".
        DP1(0) = S9 : DP1(1) = "(" : DP1(2) = ITXT.Substring(ITXT.IndexOf("=") + 1, 1) : DP1(3) = ")~" : DP1(4) = Trim(ITXT.Substring((ITXT.IndexOf("=") + 2))) : DP1(5) = "~"
        S9 = String.Concat(DP1)


        If DirS0 <> "" Then

            ' A "+" after the first character hands the match test to FindAllSearchTerms, where 0
            ' means a match; otherwise the test is a case-insensitive substring search of the whole
            ' line.
            If DirS0.IndexOf("+") > 0 Then
                DP0 = FindAllSearchTerms(ITXT)
                If DP0 = 0 Then
                    S9 = S9 + "A~"
                Else

                    S9 = S9 + "B~"
                End If

            Else
                If ITXT.ToUpper.IndexOf(DirS0.ToUpper) >= 0 Then
                    S9 = S9 + "A~"
                Else
                    S9 = S9 + "B~"
                End If

            End If
        Else
            S9 = S9 + "B~"
        End If

        If SelectedRow = 0 Then
            ' X1 is never assigned, so the top row always goes to DisPlayNo(0).
            DisPlayNo(X1) = "B~" + S9
            ' The selected row also goes into DisPlayNo(6) without the prefix and match flag. It
            ' stores the raw headword and the whole line for PictureBox2_MouseDown, and sets the
            ' title to the one-based record number over DataLong33.
            FillerSeqNotext = Trim(ITXT.Substring(0, ITXT.IndexOf("  ")))
            EditFillerText = ITXT
            Me.Text = "Dic:" + CStr(Countd1 + 1) + "/" + CStr(DataLong33)

            S9 = Trim(ITXT.Substring(0, ITXT.IndexOf("  ")))
            S93 = Trim(ITXT.Substring(ITXT.IndexOf("  ") + 2, 1))
            Select Case S93
                Case "2"
                    S9 = S9.ToUpper()
                Case "1", "5", "6", "7", "8"
                    S94 = S9.Substring(0, 1)
                    If S9.Length > 1 Then
                        S9 = S94.ToUpper() + S9.Substring(1)
                    Else
                        S9 = S94.ToUpper()
                    End If
                Case "3", "4"
                    If S9.IndexOf(" ") > 0 Then
                        S91 = S9.Substring(0, S9.IndexOf(" "))
                        S92 = S9.Substring(S9.IndexOf(" ") + 2)
                        S95 = S9.Substring(S9.IndexOf(" ") + 1, 1)
                        S9 = S91 + " " + S95.ToUpper() + S92
                    End If
            End Select
            DisPlayNo(6) = S9 + "(" + ITXT.Substring(ITXT.IndexOf("=") + 1, 1) + ")~" + Trim(ITXT.Substring((ITXT.IndexOf("=") + 2))) + "~"
        Else
            DisPlayNo(X1) = "W~" + S9
        End If

        For A = 1 To 5 Step +1
            ' Rows past the last record, where Countd1 + A is not below DataLong33, are not
            ' rebuilt.
            If Countd1 + A < DataLong33 Then
                S9 = ""
                S91 = "" : S92 = ""

                DisPlayNo(A) = ""
                ITXT = sr23.ReadLine().ToString
                ITXT = ITXT.Replace("~", ";")

                S9 = Trim(ITXT.Substring(0, ITXT.IndexOf("  ")))
                S93 = Trim(ITXT.Substring(ITXT.IndexOf("  ") + 2, 1))
                Select Case S93
                    Case "2"
                        S9 = S9.ToUpper()
                    Case "1", "5", "6", "7", "8"
                        S94 = S9.Substring(0, 1)
                        If S9.Length > 1 Then
                            S9 = S94.ToUpper() + S9.Substring(1)
                        Else
                            S9 = S94.ToUpper()
                        End If
                    Case "3", "4"
                        If S9.IndexOf(" ") > 0 Then
                            S91 = S9.Substring(0, S9.IndexOf(" "))
                            S92 = S9.Substring(S9.IndexOf(" ") + 2)
                            S95 = S9.Substring(S9.IndexOf(" ") + 1, 1)
                            S9 = S91 + " " + S95.ToUpper() + S92
                        End If
                End Select

                S9 = S9 + "(" + ITXT.Substring(ITXT.IndexOf("=") + 1, 1) + ")~" + Trim(ITXT.Substring((ITXT.IndexOf("=") + 2))) + "~"

                If DirS0 <> "" Then

                    If DirS0.IndexOf("+") > 0 Then
                        DP0 = FindAllSearchTerms(ITXT)
                        If DP0 = 0 Then
                            S9 = S9 + "A~"
                        Else

                            S9 = S9 + "B~"
                        End If

                    Else
                        If ITXT.ToUpper.IndexOf(DirS0.ToUpper) >= 0 Then
                            S9 = S9 + "A~"
                        Else
                            S9 = S9 + "B~"
                        End If

                    End If
                Else
                    S9 = S9 + "B~"
                End If
                If A = SelectedRow Then
                    DisPlayNo(A) = "B~" + S9
                    FillerSeqNotext = Trim(ITXT.Substring(0, ITXT.IndexOf("  ")))
                    EditFillerText = ITXT
                    ' With Countd1 = 94, SelectedRow = 3 and 100 records, the title reads
                    ' Dic:98/100.
                    Me.Text = "Dic:" + CStr(Countd1 + SelectedRow + 1) + "/" + CStr(DataLong33)

                    S9 = Trim(ITXT.Substring(0, ITXT.IndexOf("  ")))
                    S93 = Trim(ITXT.Substring(ITXT.IndexOf("  ") + 2, 1))
                    Select Case S93
                        Case "2"
                            S9 = S9.ToUpper()
                        Case "1", "5", "6", "7", "8"
                            S94 = S9.Substring(0, 1)
                            If S9.Length > 1 Then
                                S9 = S94.ToUpper() + S9.Substring(1)
                            Else
                                S9 = S94.ToUpper()
                            End If
                        Case "3", "4"
                            If S9.IndexOf(" ") > 0 Then
                                S91 = S9.Substring(0, S9.IndexOf(" "))
                                S92 = S9.Substring(S9.IndexOf(" ") + 2)
                                S95 = S9.Substring(S9.IndexOf(" ") + 1, 1)
                                S9 = S91 + " " + S95.ToUpper() + S92
                            End If
                    End Select

                    DisPlayNo(6) = S9 + "(" + ITXT.Substring(ITXT.IndexOf("=") + 1, 1) + ")~" + Trim(ITXT.Substring((ITXT.IndexOf("=") + 2))) + "~"

                Else
                    DisPlayNo(A) = "W~" + S9
                End If
            End If

        Next

        ' The reader is closed once all rows are read, so the next search or click reopens the
        ' file. A DataDrawinventory1 at index 0 then draws onto Bmp2 through a Graphics that is
        ' disposed before the bitmap is shown.
        sr23.Close()
        EClo3 = 0
        A = 0 : A1 = 0
        DataDrawNoA2(A1) = New DataDrawinventory1(A1)

        DataDrawNoA2(A1).setLocation(0)

        S2 = System.Drawing.Graphics.FromImage(Bmp2)

        DataDrawNoA2(A1).draw(S2)
        S2.Dispose()
        PictureBox2.Image = Bmp2

        ' GotNo1 is cleared only after drawing, which allows scroll-driven redraws again.
        GotNo1 = 0
    End Sub


#End Region


End Class

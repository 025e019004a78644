' Handles clicks on ToolBar1 for a form that shows lines of the UTF-8 text file at OpenTextDir1,
' and pages and searches through that file by byte offset using shared form fields. DgId1 holds
' the byte offset of the top line shown. sr23 is reopened and positioned at DgId1, the line there
' is read into FillerSeq, and InitDraw31 redraws from that state. After most repositions, a key
' field from the new top line goes to HexCompute with Countd1 zeroed. The resulting Countd1 is
' compared with BottomRecord to choose between normal paging, the first page, or a last page found
' by counting back from LGrid1. The search buttons scan the file in overlapping 100000-byte
' windows with FindSequence and turn a byte hit into the start of its line, while NoReg and
' NoRegDate gate the searches and set the window title.
Imports System.Text
Imports System.IO
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Math
Imports OpenNETCF.Windows.Forms
Imports OpenNETCF
Imports PdaTInventorySto.Module1

Partial Public Class smartesalemain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Dispatches on the clicked button's index in ToolBar1.Buttons, so reordering the buttons
    ''' changes which branch runs. Buttons 2, 4, 6, 7 and 8 each leave DgId1 and sr23 at the start
    ''' of a line before calling InitDraw31.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick


        Dim BufferAmount As Integer

        Dim FindId, FindId1, FindId2 As Integer

        Dim SeekPos, SeekCount, SeekPos0, SeekPos1, Fpos, Fpos1, SevenDays6 As Integer

        Dim SeqSourData, SeqSourData1, PField As String

        Dim sourceBuffer1 As Byte()

        Dim sourceBuffer2 As Byte()

        Dim buffer23 As Byte()

        Dim buffer25(1), buffer26(1) As Byte

        ' Serves only as a padding source: at most its first six spaces are ever taken, to
        ' left-pad the key field.
        Dim NLine As String = "                          "

        Dim tmpstr41 As String

        ' Only element 0 of sourceBuffer1 and buffer26 is used, holding the single byte of a
        ' carriage return (13) and of a line feed (10). The search branches compare raw file bytes
        ' against these to find line edges.
        sourceBuffer1 = System.Text.Encoding.UTF8.GetBytes(Chr(13))

        buffer26 = System.Text.Encoding.UTF8.GetBytes(Chr(10))



        Select Case ToolBar1.Buttons.IndexOf(e.Button)

            Case 0 'Main Menu

                ' If sr23 is Nothing the Close call throws, and the empty Catch ignores that so
                ' the return to the main menu still proceeds.
                Try
                    sr23.Close()
                Catch ex As Exception

                End Try


                Panel13.Visible = False

                ToolBarF()

                Me.Text = ("Dalderix Dictionary")

                ' The title is reset first and may then be replaced by an expiry or trial notice,
                ' but these checks run only when RegistOk is 1.
                If RegistOk = 1 Then

                    ' With NoReg 1 and NoRegDate passed, the expired title is set, and the trial
                    ' check below cannot also match because it needs today to be on or before
                    ' NoRegDate.
                    If NoReg = 1 And Now.Date > NoRegDate Then

                        Filler = FillerSeqNoAdd("Expired", ThisYear)
                        Me.Text = (Filler)

                    End If

                    ' The trial window is the seven days before NoRegDate plus that day, with both
                    ' ends inclusive. Example: NoRegDate three days ahead gives Tdate1 four days
                    ' ago and SevenDays6 = 3, so the title ends " 3/7"; on NoRegDate itself it
                    ' ends " 0/7".
                    Tdate1 = DateAdd(DateInterval.Day, -7, NoRegDate)

                    If NoReg = 1 And Now.Date >= Tdate1 And Now.Date <= NoRegDate Then
                        SevenDays6 = DateDiff(DateInterval.Day, Now.Date, NoRegDate)
                        Filler = FillerSeqNoAdd("Trail", ThisYear)
                        Me.Text = Filler & " " & CStr(SevenDays6) & "/7"

                    End If

                    ' With NoReg 0 only expiry is reported, and no trial countdown is shown.
                    If NoReg = 0 And Now.Date > NoRegDate Then

                        Filler = FillerSeqNoAdd("Expired", ThisYear)
                        Me.Text = (Filler)

                    End If

                End If


                Menu = MainMenu1

            Case 1  'Return to Input

                ' Button 1 toggles PictureBox2 between X = 0 and X = -224 and swaps which vertical
                ' scroll bar is visible.
                Dim picxy23 As Point

                ' Point is a structure, so picxy23 is a copy, and nothing moves until it is
                ' assigned back to PictureBox2.Location at the end of this branch.
                picxy23 = PictureBox2.Location

                If picxy23.X = 0 Then
                    picxy23.X = -224
                    VScrollBar2.Visible = False
                    VScrollBar3.Visible = True
                    ' The scroll range covers the part of PictureBox2 taller than the bar.
                    ' Example: a 600-pixel picture with a 250-pixel bar gives Maximum 350.
                    VScrollBar3.Maximum = PictureBox2.Height - VScrollBar3.Height
                    Menu = MainMenu8
                    ToolBarF()

                    ' ToolBarF is called first, and button 1 is then made visible so this toggle
                    ' stays reachable whatever ToolBarF changed.
                    ToolBar1.Buttons(1).Visible = True
                    GotNo1 = 1

                Else
                    ' An empty ResultListReturnFile gives MainMenu6, where buttons 6 to 8 stay visible
                    ' unless the file is ".dtc". Otherwise MainMenu11 is shown with them always
                    ' hidden.
                    If ResultListReturnFile = "" Then
                        GotNo1 = 0
                        ToolBarT()
                        Menu = MainMenu6

                        If OpenTextDir1.IndexOf(".dtc") >= 0 Then
                            ToolBar1.Buttons(6).Visible = False
                            ToolBar1.Buttons(7).Visible = False
                            ToolBar1.Buttons(8).Visible = False
                            ' MenuItem14, like MenuItem49 and MenuItem51 below, is enabled only
                            ' when PhraseSaveFile is set.
                            If PhraseSaveFile = "" Then
                                MenuItem14.Enabled = False
                            Else
                                MenuItem14.Enabled = True
                            End If

                        Else

                            If PhraseSaveFile = "" Then
                                MenuItem14.Enabled = False
                            Else
                                MenuItem14.Enabled = True
                            End If
                        End If

                    Else
                        GotNo1 = 0
                        ToolBarT()
                        ToolBar1.Buttons(6).Visible = False
                        ToolBar1.Buttons(7).Visible = False
                        ToolBar1.Buttons(8).Visible = False
                        Menu = MainMenu11
                        If PhraseSaveFile = "" Then
                            MenuItem49.Enabled = False
                            MenuItem51.Enabled = False
                        Else
                            MenuItem49.Enabled = True
                            MenuItem51.Enabled = True
                        End If
                    End If
                    ' Both return paths to X = 0 end with VScrollBar2 as the visible bar.
                    VScrollBar3.Visible = False
                    VScrollBar2.Visible = True

                    picxy23.X = 0
                End If
                ' Y is reset in both directions, so after a toggle the picture is shown from its
                ' top.
                picxy23.Y = 0
                PictureBox2.Location = picxy23

            Case 2 'OK

                ' GotNo1 is 1 only while this branch reloads and redraws, and goes back to 0 once
                ' InitDraw31 returns.
                GotNo1 = 1
                VScrollBar2.Value = 0
                SelectedRow = 0
                Countd1 = 0
                ' A fresh reader is opened before each seek in this handler, because after
                ' ReadLine a StreamReader holds buffered bytes and moving BaseStream.Position
                ' alone would not change what it reads next. Byte 3 is the offset every rewind
                ' here treats as the first line.
                sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                sr23.BaseStream.Position = 3
                DgId1 = 3
                ' FillerSeq receives the first line, and DgId1 = 3 records its byte offset for
                ' later paging.
                FillerSeq = sr23.ReadLine().ToString()
                InitDraw31()
                GotNo1 = 0


            Case 3 'Up
                ' Up moves the scroll bar back five steps and lets ReadStep reposition from DgId1.
                ' Example: Value 7 becomes 2. At Value 4 or below, the else branch rewinds to the
                ' first line as button 2 does, so Value never goes negative.
                If VScrollBar2.Value > 4 Then
                    GotNo1 = 1
                    VScrollBar2.Value = VScrollBar2.Value - 5
                    ReadStep(DgId1)
                    InitDraw31()
                    GotNo1 = 0
                Else
                    GotNo1 = 1
                    VScrollBar2.Value = 0
                    SelectedRow = 0
                    Countd1 = 0
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Position = 3
                    DgId1 = 3
                    FillerSeq = sr23.ReadLine().ToString()
                    InitDraw31()
                    GotNo1 = 0
                End If

            Case 4 'down
                GotNo1 = 1
                ' Paging forward by five lines is allowed only while Countd1 is at least 11 below
                ' BottomRecord. Otherwise the final page is shown directly.
                If Countd1 <= (BottomRecord - 11) Then

                    ' Example: with BottomRecord 100, Countd1 89 pages forward, while 90 goes
                    ' straight to the final page.
                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)

                    ' Reads up to 5120 bytes from the current top line, clamped at end of file.
                    ' Example: DgId1 1000 in a 4000-byte file gives SeekPos 6120 and BufferAmount
                    ' 5120 - 2120 = 3000.
                    FindId = DgId1
                    SeekPos = FindId + 5120
                    BufferAmount = 5120
                    If SeekPos > sr23.BaseStream.Length Then
                        BufferAmount = 5120 - (SeekPos - sr23.BaseStream.Length)
                    End If
                    ' New Byte(n) holds n + 1 elements because VB array bounds are upper indexes,
                    ' and only the first BufferAmount bytes are read and decoded.
                    sourceBuffer2 = New [Byte](BufferAmount) {}
                    sr23.BaseStream.Seek(FindId, SeekOrigin.Begin)
                    sr23.BaseStream.Read(sourceBuffer2, 0, _
                    BufferAmount)
                    SeqSourData1 = System.Text.Encoding.UTF8.GetString(sourceBuffer2, 0, _
                    BufferAmount)
                    SeekPos = 0
                    SeekCount = 0
                    ' Counts CR LF pairs forward until the fifth, so the text before it is the
                    ' five lines the view skips past. If fewer than five breaks remain, SeekPos0
                    ' ends at -1 and the final page is shown instead.
                    Do
                        SeekPos0 = SeqSourData1.IndexOf("" & Chr(13) & Chr(10), SeekPos)
                        If SeekPos0 > 0 Then
                            SeekCount = SeekCount + 1
                            SeekPos = SeekPos0 + 1
                        End If
                        If SeekCount >= 5 Or SeekPos0 < 0 Then
                            Exit Do
                        End If
                    Loop
                    ' This final-page logic repeats in several branches below: read up to 5120
                    ' bytes ending at LGrid1, walk back over six CR LF pairs, and start the page
                    ' just after the sixth. SelectedRow 5 is set only on the final-page paths of
                    ' button 4.
                    If SeekPos0 < 0 Then
                        SelectedRow = 5
                        FindId = LGrid1
                        ' The window is clamped at the file start. Example: LGrid1 3000 gives
                        ' SeekPos -2120, so 3000 bytes are read from offset 0.
                        SeekPos = FindId - 5120
                        BufferAmount = 5120
                        If SeekPos < 0 Then
                            BufferAmount = 5120 + SeekPos
                            SeekPos = 0
                        End If

                        sourceBuffer2 = New [Byte](BufferAmount) {}
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Seek(SeekPos, SeekOrigin.Begin)
                        sr23.BaseStream.Read(sourceBuffer2, 0, _
                        BufferAmount)
                        SeqSourData1 = System.Text.Encoding.UTF8.GetString(sourceBuffer2, 0, _
                        BufferAmount)
                        SeekPos = SeqSourData1.Length - 1
                        SeekCount = 0
                        ' LastIndexOf searches backwards from SeekPos, and the next search starts
                        ' at SeekPos0 - 1 so the pair just found is skipped.
                        Do
                            SeekPos0 = SeqSourData1.LastIndexOf("" & Chr(13) & Chr(10), SeekPos)
                            If SeekPos0 > 0 Then
                                SeekCount = SeekCount + 1
                                SeekPos = SeekPos0 - 1
                            End If
                            If SeekCount >= 6 Or SeekPos0 < 0 Then
                                Exit Do
                            End If
                        Loop
                        ' Fewer than six breaks in the window falls back to the first line at
                        ' offset 3.
                        If SeekPos0 < 0 Then
                            FindId = 3
                            sr23.Close()
                            sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                            sr23.BaseStream.Position = 3
                            DgId1 = 3
                        Else
                            ' The text after the sixth break runs up to LGrid1, and its UTF-8 byte
                            ' length, not its character count, fixes the line's byte offset.
                            ' Example: LGrid1 3000 and a 420-byte tail give FindId 2579 and DgId1
                            ' 2580, the byte right after the LF.
                            SeqSourData = SeqSourData1.Substring(SeekPos0 + 2)
                            BufferAmount = System.Text.Encoding.UTF8.GetBytes(SeqSourData).Length
                            FindId = FindId - BufferAmount - 1
                            sr23.Close()
                            sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                            sr23.BaseStream.Position = FindId + 1
                            DgId1 = FindId + 1
                        End If
                        ' This parse step repeats after most repositions below. It reads the new
                        ' top line and takes the text from one character past its first double
                        ' space up to its first "=". Example: "k  :12=v" has the double space at
                        ' 1, so Fpos = 4, Fpos1 = 6 and PField = "12".
                        FillerSeq = sr23.ReadLine().ToString()
                        Fpos = FillerSeq.IndexOf("  ") + 3
                        Fpos1 = FillerSeq.IndexOf("=")
                        PField = FillerSeq.Substring(Fpos, Fpos1 - Fpos)

                        ' The field is left-padded to six characters, so a PField longer than six
                        ' gives Substring a negative length and it throws. Example: "12" becomes "
                        ' 12", and Trim gives "12" back.
                        PField = NLine.Substring(0, 6 - PField.Length) + PField

                        tmpstr41 = Trim(PField)

                        ' Countd1 is zeroed before HexCompute and lowered by one after it, and the
                        ' page-limit tests against BottomRecord use that result.
                        Countd1 = 0

                        If tmpstr41 <> "" Then

                            ' HexCompute runs only for a non-blank field, so a blank field leaves
                            ' Countd1 at 0 and the decrement gives -1.
                            HexCompute(tmpstr41)

                        End If

                        Countd1 = Countd1 - 1


                    Else

                        ' In the forward case, the five lines take BufferAmount bytes, the CR sits
                        ' at DgId1 + BufferAmount and the LF one byte later, so the new top is
                        ' DgId1 + BufferAmount + 2. Example: DgId1 100 with 400 bytes gives DgId1
                        ' 502.
                        SeqSourData = SeqSourData1.Substring(0, SeekPos0)
                        BufferAmount = System.Text.Encoding.UTF8.GetBytes(SeqSourData).Length
                        FindId = FindId + BufferAmount + 1
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Position = FindId + 1
                        DgId1 = FindId + 1
                        FillerSeq = sr23.ReadLine().ToString()
                        Fpos = FillerSeq.IndexOf("  ")
                        Fpos = Fpos + 3
                        Fpos1 = FillerSeq.IndexOf("=")
                        PField = FillerSeq.Substring(Fpos, Fpos1 - Fpos)

                        PField = NLine.Substring(0, 6 - PField.Length) + PField

                        tmpstr41 = Trim(PField)

                        Countd1 = 0

                        If tmpstr41 <> "" Then

                            HexCompute(tmpstr41)

                        End If

                        Countd1 = Countd1 - 1

                    End If


                Else
                    ' This is too close to BottomRecord to page by five, so the final page is
                    ' shown exactly as in the fallback above.
                    SelectedRow = 5
                    FindId = LGrid1
                    SeekPos = FindId - 5120
                    BufferAmount = 5120
                    If SeekPos < 0 Then
                        BufferAmount = 5120 + SeekPos
                        SeekPos = 0
                    End If

                    sourceBuffer2 = New [Byte](BufferAmount) {}
                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Seek(SeekPos, SeekOrigin.Begin)
                    sr23.BaseStream.Read(sourceBuffer2, 0, _
                    BufferAmount)
                    SeqSourData1 = System.Text.Encoding.UTF8.GetString(sourceBuffer2, 0, _
                    BufferAmount)
                    SeekPos = SeqSourData1.Length - 1
                    SeekCount = 0
                    Do
                        SeekPos0 = SeqSourData1.LastIndexOf("" & Chr(13) & Chr(10), SeekPos)
                        If SeekPos0 > 0 Then
                            SeekCount = SeekCount + 1
                            SeekPos = SeekPos0 - 1
                        End If
                        If SeekCount >= 6 Or SeekPos0 < 0 Then
                            Exit Do
                        End If
                    Loop
                    If SeekPos0 < 0 Then
                        FindId = 3
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Position = 3
                        DgId1 = 3
                    Else
                        SeqSourData = SeqSourData1.Substring(SeekPos0 + 2)
                        BufferAmount = System.Text.Encoding.UTF8.GetBytes(SeqSourData).Length
                        FindId = FindId - BufferAmount - 1
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Position = FindId + 1
                        DgId1 = FindId + 1
                    End If
                    FillerSeq = sr23.ReadLine().ToString()
                    Fpos = FillerSeq.IndexOf("  ") + 3
                    Fpos1 = FillerSeq.IndexOf("=")
                    PField = FillerSeq.Substring(Fpos, Fpos1 - Fpos)

                    PField = NLine.Substring(0, 6 - PField.Length) + PField

                    tmpstr41 = Trim(PField)

                    Countd1 = 0

                    If tmpstr41 <> "" Then

                        HexCompute(tmpstr41)

                    End If

                    Countd1 = Countd1 - 1

                End If

                GotNo1 = 0
                InitDraw31()

            Case 5 'End
                ' EndPos handles the End button, and this branch changes no reader state itself.
                EndPos()


            Case 6 'Search Table

                ' With NoReg 1 and NoRegDate passed, buttons 6, 7 and 8 stop here with a message.
                If NoReg = 1 And Now.Date > NoRegDate Then
                    Filler = FillerSeqNoAdd("Only run in registered mode", ThisYear)

                    MsgBox(Filler, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Smes1)
                    Exit Sub
                End If

                ' Only the query is lowered, and the file bytes are searched as they are. DirS0
                ' keeps the query for buttons 7 and 8, which reuse it without reading TextBox41
                ' again.
                DirS0 = TextBox41.Text.ToLower
                If DirS0 = "" Then
                    Filler = FillerSeqNoAdd("please input search text", ThisYear)

                    MsgBox(Filler, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Smes1)
                    Exit Sub
                End If

                ' WriteComText runs once the query is accepted, before the file is reopened for
                ' scanning.
                WriteComText()

                sourceBuffer2 = New [Byte](100000) {}

                BufferAmount = System.Text.Encoding.UTF8.GetBytes(DirS0).Length

                buffer23 = New [Byte](BufferAmount) {}

                ' buffer23 holds the query's UTF-8 bytes, the pattern passed to FindSequence.
                buffer23 = System.Text.Encoding.UTF8.GetBytes(DirS0)

                SeekCount = 0

                SeekPos = 0

                ' ShowWaitCursor before the scan pairs with Module1.ShowWaitCursor1 after the
                ' redraw.
                ShowWaitCursor()
                sr23.Close()
                sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                ' SeekPos now holds the file length, which is where the forward scan stops.
                SeekPos = sr23.BaseStream.Length

                ' DirS2 records minute:second at the start and gets the end time appended after
                ' the redraw, for example "12:5/12:9".
                DirS2 = Minute(Now) & ":" & Second(Now)

                FindId = 3

                ' Scans 100000-byte windows from offset 3, each starting 99950 bytes after the
                ' last. The 50-byte overlap means a hit of up to 51 bytes that crosses one
                ' window's end lies whole inside the next. Example: windows start at 3 and 99953,
                ' and a 40-byte query at 99980 lies whole only in the second.
                Do
                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)

                    sr23.BaseStream.Seek(FindId, SeekOrigin.Begin)

                    sr23.BaseStream.Read(sourceBuffer2, 0, 100000)

                    ' SeekPos0 is used as the hit's index inside the window and is negative when
                    ' there is no hit.
                    SeekPos0 = FindSequence(sourceBuffer2, buffer23)

                    FindId = FindId + 99950

                Loop Until SeekPos0 >= 0 Or FindId >= SeekPos

                If SeekPos0 >= 0 Then

                    ' Undoing the last 99950 step gives the window start, and adding the index
                    ' gives the hit's absolute byte offset. Example: index 500 in the window at
                    ' 99953 gives FindId 100453.
                    FindId = FindId - 99950 + SeekPos0
                    ' Walks back byte by byte to the LF before the hit, since the line starts one
                    ' byte after it. If no LF turns up down to offset 3, the loop leaves FindId1
                    ' at 2, so DgId1 becomes 3, the first line.
                    For FindId1 = FindId To 3 Step -1
                        sr23.BaseStream.Seek(FindId1, SeekOrigin.Begin)
                        buffer25(0) = sr23.BaseStream.ReadByte()
                        If buffer25(0) = buffer26(0) Then
                            Exit For
                        End If
                    Next

                    For FindId2 = FindId To SeekPos - 1
                        sr23.BaseStream.Seek(FindId2, SeekOrigin.Begin)
                        buffer25(0) = sr23.BaseStream.ReadByte()
                        If buffer25(0) = sourceBuffer1(0) Then
                            Exit For
                        End If
                    Next

                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Position = FindId1 + 1
                    DgId1 = FindId1 + 1
                    FillerSeq = sr23.ReadLine().ToString()
                    Fpos = FillerSeq.IndexOf("  ") + 3
                    Fpos1 = FillerSeq.IndexOf("=")
                    PField = FillerSeq.Substring(Fpos, Fpos1 - Fpos)

                    PField = NLine.Substring(0, 6 - PField.Length) + PField

                    tmpstr41 = Trim(PField)

                    Countd1 = 0

                    If tmpstr41 <> "" Then

                        HexCompute(tmpstr41)

                    End If

                    Countd1 = Countd1 - 1

                End If

                ' A hit within 6 records of BottomRecord, or no hit at all, shows the final page
                ' instead of putting the hit at the top.
                If Countd1 >= (BottomRecord - 6) Or SeekPos0 < 0 Then

                    ' The final-page logic matches button 4 but uses SeekPos1, so SeekPos0 can
                    ' still tell below whether anything was found.
                    FindId = LGrid1
                    SeekPos = FindId - 5120
                    BufferAmount = 5120
                    If SeekPos < 0 Then
                        BufferAmount = 5120 + SeekPos
                        SeekPos = 0
                    End If

                    sourceBuffer2 = New [Byte](BufferAmount) {}
                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Seek(SeekPos, SeekOrigin.Begin)
                    sr23.BaseStream.Read(sourceBuffer2, 0, _
                    BufferAmount)
                    SeqSourData1 = System.Text.Encoding.UTF8.GetString(sourceBuffer2, 0, _
                    BufferAmount)
                    SeekPos = SeqSourData1.Length - 1
                    SeekCount = 0
                    Do
                        SeekPos1 = SeqSourData1.LastIndexOf("" & Chr(13) & Chr(10), SeekPos)
                        If SeekPos1 > 0 Then
                            SeekCount = SeekCount + 1
                            SeekPos = SeekPos1 - 1
                        End If
                        If SeekCount >= 6 Or SeekPos1 < 0 Then
                            Exit Do
                        End If
                    Loop
                    If SeekPos1 < 0 Then
                        FindId = 3
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Position = 3
                        DgId1 = 3
                    Else
                        SeqSourData = SeqSourData1.Substring(SeekPos1 + 2)
                        BufferAmount = System.Text.Encoding.UTF8.GetBytes(SeqSourData).Length
                        FindId = FindId - BufferAmount - 1
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Position = FindId + 1
                        DgId1 = FindId + 1
                    End If
                    FillerSeq = sr23.ReadLine().ToString()
                    Fpos = FillerSeq.IndexOf("  ") + 3
                    Fpos1 = FillerSeq.IndexOf("=")
                    PField = FillerSeq.Substring(Fpos, Fpos1 - Fpos)

                    PField = NLine.Substring(0, 6 - PField.Length) + PField

                    tmpstr41 = Trim(PField)

                    Countd1 = 0

                    If tmpstr41 <> "" Then

                        HexCompute(tmpstr41)

                    End If

                    Countd1 = Countd1 - 1

                End If

                ' Search results are shown with row 0 selected, unlike button 4's final page,
                ' which selects row 5.
                SelectedRow = 0

                InitDraw31()

                DirS2 = DirS2 & "/" & CStr(Minute(Now())) & ":" & Second(Now)

                Module1.ShowWaitCursor1()

                ' A hit leaves the Select silently, and only a miss reports the query.
                If SeekPos0 < 0 Then
                    Filler = FillerSeqNoAdd("Search text:", ThisYear)
                    FillerNow = FillerSeqNoAdd("Not found", ThisYear)
                    MsgBox(Filler & DirS0 & " " & FillerNow, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Smes1)

                Else

                    Exit Select

                End If


            Case 7
                'find last
                If NoReg = 1 And Now.Date > NoRegDate Then
                    Filler = FillerSeqNoAdd("Only run in registered mode", ThisYear)

                    MsgBox(Filler, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Smes1)
                    Exit Sub
                End If
                ' DirS0 comes from the last button 6 search and is not read from TextBox41 here.
                If DirS0 = "" Then
                    Filler = FillerSeqNoAdd("please input search text", ThisYear)

                    MsgBox(Filler, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Smes1)
                    Exit Sub
                End If
                sourceBuffer2 = New [Byte](5120) {}

                SeekCount = 0

                SeekPos = 0

                ShowWaitCursor()
                sr23.Close()
                sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                SeekPos = sr23.BaseStream.Length

                BufferAmount = System.Text.Encoding.UTF8.GetBytes(DirS0).Length

                buffer23 = New [Byte](BufferAmount) {}

                buffer23 = System.Text.Encoding.UTF8.GetBytes(DirS0)

                sourceBuffer2 = New [Byte](100000) {}

                ' Windows end at DgId1 and move back 99950 bytes each time, overlapping by 50 as
                ' in button 6. Example: DgId1 150000 gives the window [50000, 150000); the next
                ' FindId of -49950 is clamped to 0 with 50050 bytes.
                FindId = DgId1 - 100000

                Do


                    BufferAmount = 100000

                    If FindId < 0 Then
                        BufferAmount = 100000 + FindId
                        FindId = 0
                    End If

                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)

                    sr23.BaseStream.Seek(FindId, SeekOrigin.Begin)

                    sr23.BaseStream.Read(sourceBuffer2, 0, BufferAmount)

                    SeekPos0 = FindSequence(sourceBuffer2, buffer23)

                    ' After the window at offset 0 is searched, FindId becomes exactly -99950 and
                    ' the loop ends, so that window is the last one tried.
                    FindId = FindId - 99950

                Loop Until SeekPos0 >= 0 Or FindId = -99950

                If SeekPos0 >= 0 Then

                    ' FindSequence reports some hit, but the window is then decoded and
                    ' LastIndexOf picks the last occurrence, the one nearest DgId1. Its UTF-8 byte
                    ' offset gives the absolute position. Example: a window at 50000 with a
                    ' 1200-byte prefix gives FindId 51200.
                    SeqSourData1 = System.Text.Encoding.UTF8.GetString(sourceBuffer2, 0, BufferAmount)

                    SeekPos0 = SeqSourData1.LastIndexOf(DirS0)

                    SeqSourData = SeqSourData1.Substring(0, SeekPos0)

                    BufferAmount = System.Text.Encoding.UTF8.GetBytes(SeqSourData).Length

                    FindId = FindId + 99950 + BufferAmount

                    ' This is the same walk back to the line start as in button 6.
                    For FindId1 = FindId To 3 Step -1
                        sr23.BaseStream.Seek(FindId1, SeekOrigin.Begin)
                        buffer25(0) = sr23.BaseStream.ReadByte()
                        If buffer25(0) = buffer26(0) Then
                            Exit For
                        End If
                    Next

                    For FindId2 = FindId To SeekPos - 1
                        sr23.BaseStream.Seek(FindId2, SeekOrigin.Begin)
                        buffer25(0) = sr23.BaseStream.ReadByte()
                        If buffer25(0) = sourceBuffer1(0) Then
                            Exit For
                        End If
                    Next
                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Position = FindId1 + 1
                    DgId1 = FindId1 + 1
                    FillerSeq = sr23.ReadLine().ToString()
                    Fpos = FillerSeq.IndexOf("  ") + 3
                    Fpos1 = FillerSeq.IndexOf("=")
                    PField = FillerSeq.Substring(Fpos, Fpos1 - Fpos)

                    PField = NLine.Substring(0, 6 - PField.Length) + PField

                    tmpstr41 = Trim(PField)

                    Countd1 = 0

                    If tmpstr41 <> "" Then

                        HexCompute(tmpstr41)

                    End If

                    Countd1 = Countd1 - 1

                End If
                ' A hit within the first seven records (Countd1 at most 6), or no hit, rewinds to
                ' the first line instead of showing the hit at the top.
                If Countd1 <= 6 Or SeekPos0 < 0 Then

                    SelectedRow = 0

                    Countd1 = 0

                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)

                    sr23.BaseStream.Position = 3

                    DgId1 = 3

                    FillerSeq = sr23.ReadLine().ToString()

                End If
                SelectedRow = 0

                InitDraw31()

                DirS2 = DirS2 & "/" & CStr(Minute(Now())) & ":" & Second(Now)

                Module1.ShowWaitCursor1()

                If SeekPos0 < 0 Then
                    Filler = FillerSeqNoAdd("Find last", ThisYear)
                    FillerNow = FillerSeqNoAdd("Not found", ThisYear)
                    MsgBox(Filler & ":" & DirS0 & " " & FillerNow, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Smes1)

                Else

                    Exit Select

                End If

            Case 8 'find next

                If NoReg = 1 And Now.Date > NoRegDate Then
                    Filler = FillerSeqNoAdd("Only run in registered mode", ThisYear)

                    MsgBox(Filler, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Smes1)
                    Exit Sub
                End If
                If DirS0 = "" Then
                    Filler = FillerSeqNoAdd("please input search text", ThisYear)

                    MsgBox(Filler, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Smes1)
                    Exit Sub
                End If
                sourceBuffer2 = New [Byte](5120) {}

                SeekCount = 0

                SeekPos = 0

                ShowWaitCursor()

                BufferAmount = System.Text.Encoding.UTF8.GetBytes(DirS0).Length

                buffer23 = New [Byte](BufferAmount) {}

                buffer23 = System.Text.Encoding.UTF8.GetBytes(DirS0)
                sr23.Close()
                sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                SeekPos = sr23.BaseStream.Length
                DirS2 = Minute(Now) & ":" & Second(Now)

                ' Finds the end of the current top line so the search starts past it. FindId lands
                ' on that line's CR, so a hit on the top line is not found again. Example: DgId1
                ' 502 with a 30-byte top line gives FindId 532.
                sr23.BaseStream.Seek(DgId1, SeekOrigin.Begin)

                sr23.BaseStream.Read(sourceBuffer2, 0, 5120)
                SeqSourData1 = System.Text.Encoding.UTF8.GetString(sourceBuffer2, 0, 5120)


                SeekPos0 = SeqSourData1.IndexOf("" & Chr(13) & Chr(10))
                SeqSourData = SeqSourData1.Substring(0, SeekPos0)
                BufferAmount = System.Text.Encoding.UTF8.GetBytes(SeqSourData).Length
                FindId = DgId1 + BufferAmount

                sourceBuffer2 = New [Byte](100000) {}


                ' This is the same overlapping forward scan as button 6, starting after the
                ' current top line.
                Do

                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)

                    sr23.BaseStream.Seek(FindId, SeekOrigin.Begin)

                    sr23.BaseStream.Read(sourceBuffer2, 0, 100000)

                    SeekPos0 = FindSequence(sourceBuffer2, buffer23)

                    FindId = FindId + 99950

                Loop Until SeekPos0 >= 0 Or FindId >= SeekPos

                DirS2 = DirS2 & "/" & CStr(Minute(Now())) & ":" & Second(Now)

                If SeekPos0 >= 0 Then

                    FindId = FindId - 99950 + SeekPos0
                    For FindId1 = FindId To 3 Step -1
                        sr23.BaseStream.Seek(FindId1, SeekOrigin.Begin)
                        buffer25(0) = sr23.BaseStream.ReadByte()
                        If buffer25(0) = buffer26(0) Then
                            Exit For
                        End If
                    Next

                    For FindId2 = FindId To SeekPos - 1
                        sr23.BaseStream.Seek(FindId2, SeekOrigin.Begin)
                        buffer25(0) = sr23.BaseStream.ReadByte()
                        If buffer25(0) = sourceBuffer1(0) Then
                            Exit For
                        End If
                    Next


                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Position = FindId1 + 1
                    DgId1 = FindId1 + 1
                    FillerSeq = sr23.ReadLine().ToString()
                    Fpos = FillerSeq.IndexOf("  ") + 3
                    Fpos1 = FillerSeq.IndexOf("=")
                    PField = FillerSeq.Substring(Fpos, Fpos1 - Fpos)

                    PField = NLine.Substring(0, 6 - PField.Length) + PField

                    tmpstr41 = Trim(PField)

                    Countd1 = 0

                    If tmpstr41 <> "" Then

                        HexCompute(tmpstr41)

                    End If

                    Countd1 = Countd1 - 1

                End If

                ' As in button 6, a hit within six records of BottomRecord, or a miss, shows the
                ' last page.
                If Countd1 >= (BottomRecord - 6) Or SeekPos0 < 0 Then

                    FindId = LGrid1
                    SeekPos = FindId - 5120
                    BufferAmount = 5120
                    If SeekPos < 0 Then
                        BufferAmount = 5120 + SeekPos
                        SeekPos = 0
                    End If

                    sourceBuffer2 = New [Byte](BufferAmount) {}
                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Seek(SeekPos, SeekOrigin.Begin)
                    sr23.BaseStream.Read(sourceBuffer2, 0, _
                    BufferAmount)
                    SeqSourData1 = System.Text.Encoding.UTF8.GetString(sourceBuffer2, 0, _
                    BufferAmount)
                    SeekPos = SeqSourData1.Length - 1
                    SeekCount = 0
                    Do
                        SeekPos1 = SeqSourData1.LastIndexOf("" & Chr(13) & Chr(10), SeekPos)
                        If SeekPos1 > 0 Then
                            SeekCount = SeekCount + 1
                            SeekPos = SeekPos1 - 1
                        End If

                        If SeekCount >= 6 Or SeekPos1 < 0 Then
                            Exit Do
                        End If
                    Loop
                    If SeekPos1 < 0 Then
                        FindId = 3
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Position = 3
                        DgId1 = 3
                    Else
                        SeqSourData = SeqSourData1.Substring(SeekPos1 + 2)
                        BufferAmount = System.Text.Encoding.UTF8.GetBytes(SeqSourData).Length
                        FindId = FindId - BufferAmount - 1
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Position = FindId + 1
                        DgId1 = FindId + 1
                    End If
                    FillerSeq = sr23.ReadLine().ToString()
                    Fpos = FillerSeq.IndexOf("  ") + 3
                    Fpos1 = FillerSeq.IndexOf("=")
                    PField = FillerSeq.Substring(Fpos, Fpos1 - Fpos)

                    PField = NLine.Substring(0, 6 - PField.Length) + PField

                    tmpstr41 = Trim(PField)

                    Countd1 = 0

                    If tmpstr41 <> "" Then

                        HexCompute(tmpstr41)

                    End If

                    Countd1 = Countd1 - 1

                End If

                SelectedRow = 0

                InitDraw31()

                DirS2 = DirS2 & "/" & CStr(Minute(Now())) & ":" & Second(Now)

                Module1.ShowWaitCursor1()

                ' Only a miss reports the query, and a hit leaves the Select with no message.
                If SeekPos0 < 0 Then
                    Filler = FillerSeqNoAdd("Find next", ThisYear)
                    FillerNow = FillerSeqNoAdd("Not found", ThisYear)
                    MsgBox(Filler & ":" & DirS0 & " " & FillerNow, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Smes1)
                Else

                    Exit Select

                End If


        End Select


    End Sub

End Class

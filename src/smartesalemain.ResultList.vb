' Searches the open dictionary text file for the text typed in TextBox41, writes each matching
' line, renumbered, to a result list file, and then makes that list the open file so ReadS33
' displays it. MenuItem46 switches back to the dictionary path kept in ResultListReturnFile.
' MenuItem49 and MenuItem51 append one entry, or every line of the open file, to PhraseSaveFile
' and number each with the running NextPhraseNo. CheckS applies a language code such as "(E)": it
' checks one menu item after CheckF clears all nine, and it shows available physical memory. The
' handlers share the form's fields, chiefly OpenTextDir1, the reader sr23 and ThisYear, and every
' message text passes through FillerSeqNoAdd with the language code.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class smartesalemain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Works in two passes over the file at OpenTextDir1. A byte scan collects the byte offsets of
    ''' hits into TempDir, at most one per line. Each offset is then walked back to its line start,
    ''' and that line is rewritten with a new number into DicSearchResultList.dtc. Matching is done
    ''' on UTF-8 bytes, not characters, so the stored offsets can be passed straight to Seek.
    ''' </summary>
    Private Sub MenuItem44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem44.Click
        Dim k5 As Integer
        Dim k7 As Integer
        Dim k10 As Integer

        Dim TimeString1 As String
        Dim ReadIntString As String
        Dim ReadString As String
        Dim Temp(1) As Byte
        ' Temp(0) is the CR byte (13) that ends a line during the forward scan. Temp1(0) is the LF
        ' byte (10) looked for when walking back to a line start.
        Temp = System.Text.Encoding.UTF8.GetBytes(Chr(13))
        Dim Temp1(1) As Byte
        Temp1 = System.Text.Encoding.UTF8.GetBytes(Chr(10))
        Dim CompareByte(1) As Byte
        Dim Ipos As Integer
        Dim IStr As Integer

        Dim TempDir() As String

        ' TempDir holds offsets as strings in indices 0 to 1024. Entries never set compare equal
        ' to "" in VB, which is how the second pass knows where the hits stop.
        ReDim TempDir(1024)
        ' The search text is lowercased, so DirStr holds its lower-case bytes and UpDirStr later
        ' holds its upper-case bytes.
        DirS0 = TextBox41.Text.ToLower

        Dim OutDirStr() As Byte
        Dim DirStr() As Byte
        Dim UpDirStr() As Byte
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim kk As Integer


        Dim Istart As Integer
        Dim fw As StreamWriter
        Dim ReadString1 As String
        Dim m As Integer
        Dim i1 As Integer
        Dim i2 As Integer


        ' With NoReg = 1, the search is refused once today's date is past NoRegDate.
        If NoReg = 1 And Now.Date > NoRegDate Then
            Filler = FillerSeqNoAdd("Only run in registered mode", ThisYear)
            MsgBox(Filler, 0, Smes1)
            Exit Sub
        End If

        If DirS0 = "" Then
            Filler = FillerSeqNoAdd("please input search text", ThisYear)
            MsgBox(Filler, 0, Smes1)
            Exit Sub
        End If

        WriteComText()

        i2 = System.Text.Encoding.UTF8.GetBytes(DirS0).Length
        ReDim DirStr(i2)
        DirStr = System.Text.Encoding.UTF8.GetBytes(DirS0)
        ' OutDirStr has indices 0 to 100001, but each read fills only 0 to 99999. Index 100000 is
        ' never written and stays 0, so the scans that run up to 100000 find no candidate there.
        ReDim OutDirStr(100001)
        k = 0
        i1 = 0


        ShowWaitCursor()


        ' This first reader is opened only to take the file length i1. That length bounds the
        ' window loop and the end-of-file check on each hit.
        sr23 = New StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
        i1 = sr23.BaseStream.Length


        ReadString1 = DirS0.ToUpper

        i = System.Text.Encoding.UTF8.GetBytes(ReadString1).Length
        ReDim UpDirStr(i)
        m = 0
        ' m becomes 1 if any character of the lowercased text has a code from 65 to 255, which
        ' selects the branch that also accepts upper-case bytes. Text made only of digits, spaces
        ' or characters above 255 takes the exact-byte branch.
        For i = 0 To DirS0.Length - 1
            If AscW(DirS0.Substring(i, 1)) > 64 And AscW(DirS0.Substring(i, 1)) < 256 Then
                m = 1
                Exit For
            End If
        Next

        ShowWaitCursor()

        sr23.Close()
        sr23 = New StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
        ' The result file is recreated empty before the search starts, so a search with no hits
        ' still leaves an empty list, while OpenTextDir1 stays unchanged.
        fw = New StreamWriter(OpenDataDir & "DicSearchResultList.dtc", False, System.Text.Encoding.UTF8)

        If m = 1 Then      'English language
            ReadString1 = DirS0.ToUpper
            UpDirStr = System.Text.Encoding.UTF8.GetBytes(ReadString1)
            ' Scanning starts at byte 3, so the first three bytes of the file are never searched
            ' and never returned as a line start.
            i = 3
            k = 0
            ' Windows step by 100000 - L + 1 bytes, where L is the UTF-8 length of the search
            ' text, so neighbouring windows overlap by L - 1 bytes. A hit that crosses one
            ' window's end therefore starts inside the next window. For L = 4 the step is 99997
            ' and windows start at 3, 100000, 199997.
            k10 = 100000 - DirStr.Length + 1
            Do
                ' The reader is reopened for every window and bytes are read from BaseStream
                ' directly, so the reader's own buffering plays no part.
                sr23.Close()
                sr23 = New StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                sr23.BaseStream.Seek(i, SeekOrigin.Begin)
                sr23.BaseStream.Read(OutDirStr, 0, 100000)
                Ipos = 0
                j = 0
                Do
                    ' Finds the first byte in the window that equals the first byte of either case
                    ' form; that byte is the first candidate.
                    If OutDirStr(j) = DirStr(0) Or OutDirStr(j) = UpDirStr(0) Then
                        Exit Do
                    End If
                    j = j + 1
                Loop While j <= 100000
                Ipos = j
                Do While (Ipos <= 100000)
                    IStr = 0
                    ' Each byte may match the same position in either the lower-case or the
                    ' upper-case bytes. For example, "cAt" in the file matches the search "cat",
                    ' because each letter is one byte in both forms.
                    For kk = 0 To DirStr.Length - 1
                        If (DirStr(kk) <> OutDirStr(Ipos + kk)) And (UpDirStr(kk) <> OutDirStr(Ipos + kk)) Then
                            Exit For
                        End If
                        IStr = IStr + 1
                    Next
                    ' IStr reaches DirStr.Length only when every byte of the search text matched.
                    If IStr = DirStr.Length Then
                        ' Stores at most 1025 offsets, indices 0 to 1024. A hit that runs past the
                        ' file's end, into bytes left from the previous window, is dropped. Later
                        ' hits are still scanned over but not kept.
                        If k <= 1024 And (i + Ipos + DirStr.Length) <= i1 Then
                            TempDir(k) = (i + Ipos)
                            k = k + 1
                        End If
                        ' After a hit the scan jumps to the next CR byte, so one line yields at
                        ' most one offset even when the text appears in it several times.
                        Do
                            Ipos = Ipos + 1
                        Loop Until (Ipos > 100000) Or (OutDirStr(Ipos) = Temp(0))
                        ' The search for the next candidate first byte resumes just past the CR.
                        Istart = Ipos + 1
                        j = Istart
                        Do While (j <= 100000)
                            If OutDirStr(j) = DirStr(0) Or OutDirStr(j) = UpDirStr(0) Then
                                Exit Do
                            End If
                            j = j + 1
                        Loop
                        Ipos = j
                    Else
                        ' On a mismatch the scan resumes one byte after the failed candidate.
                        Istart = Ipos + 1
                        j = Istart
                        Do While (j <= 100000)
                            If OutDirStr(j) = DirStr(0) Or OutDirStr(j) = UpDirStr(0) Then
                                Exit Do
                            End If
                            j = j + 1
                        Loop
                        Ipos = j
                    End If
                Loop
                i = i + k10
            Loop While i < i1
        Else
            ' Exact-byte branch: only DirStr is compared, and the single reader is re-seeked for
            ' each window instead of being reopened.
            sr23.Close()
            sr23 = New StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
            ReadString1 = DirS0.ToUpper
            UpDirStr = System.Text.Encoding.UTF8.GetBytes(ReadString1)
            i = 3
            k = 0
            k10 = 100000 - DirStr.Length + 1
            Do
                sr23.BaseStream.Seek(i, SeekOrigin.Begin)
                sr23.BaseStream.Read(OutDirStr, 0, 100000)
                Ipos = 0
                j = 0
                Do
                    If OutDirStr(j) = DirStr(0) Then
                        Exit Do
                    End If
                    j = j + 1
                Loop While j <= 100000
                Ipos = j
                Do While (Ipos <= 100000)
                    IStr = 0
                    For kk = 0 To DirStr.Length - 1
                        If (DirStr(kk) <> OutDirStr(Ipos + kk)) Then
                            Exit For
                        End If
                        IStr = IStr + 1
                    Next
                    If IStr = DirStr.Length Then
                        If k <= 1024 And (i + Ipos + DirStr.Length) <= i1 Then
                            TempDir(k) = (i + Ipos)
                            k = k + 1
                        End If
                        Do
                            Ipos = Ipos + 1
                        Loop Until (Ipos > 100000) Or (OutDirStr(Ipos) = Temp(0))
                        Istart = Ipos + 1
                        j = Istart
                        Do While (j <= 100000)
                            If OutDirStr(j) = DirStr(0) Then
                                Exit Do
                            End If
                            j = j + 1
                        Loop
                        Ipos = j
                    Else
                        Istart = Ipos + 1
                        j = Istart
                        Do While (j <= 100000)
                            If OutDirStr(j) = DirStr(0) Then
                                Exit Do
                            End If
                            j = j + 1
                        Loop
                        Ipos = j
                    End If
                Loop
                i = i + k10
            Loop While i < i1
        End If
        sr23.Close()

        ' k counts written lines and the loop stops at the first unset entry. After the loop, k
        ' equals the number of hits kept, or 1025 if every slot was filled.
        k = 0
        Do
            If TempDir(k) <> "" Then
                i = TempDir(k)
                sr23 = New StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                ' Walks back one byte at a time from the hit to the nearest LF. If none is found
                ' down to byte 3, the For loop ends with k10 = 2, so the line is read from byte 3.
                For k10 = i To 3 Step -1
                    sr23.BaseStream.Seek(k10, SeekOrigin.Begin)
                    CompareByte(0) = sr23.BaseStream.ReadByte
                    If CompareByte(0) = Temp1(0) Then
                        Exit For
                    End If
                Next
                sr23.Close()
                sr23 = New StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                ' A fresh reader is placed at the byte after the LF, so ReadLine returns the whole
                ' line that contains the hit.
                sr23.BaseStream.Position = (k10 + 1)
                FillerSeq = sr23.ReadLine.ToString
                ' For the line "cat  #12=gato", IndexOf("  ") is 3, so k5 = 6 and the prefix is
                ' "cat  #". k7 = 8 gives the suffix "=gato". For the tenth hit Hex(10) is "A", so
                ' the line written is "cat  #A=gato".
                k5 = FillerSeq.IndexOf("  ") + 3
                k7 = FillerSeq.IndexOf("=")
                ReadString1 = FillerSeq.Substring(0, k5)
                TimeString1 = FillerSeq.Substring(k7)
                ' The new numbers are hexadecimal and count from 1 in hit order.
                ReadIntString = Hex(k + 1)
                fw.Write(ReadString1 & ReadIntString & TimeString1 & vbCrLf)
                sr23.Close()
            Else
                Exit Do
            End If
            k = k + 1
        Loop While k <= 1024


        fw.Close()
        TempDir = Nothing
        OutDirStr = Nothing


        ShowWaitCursor1()

        ' k is 0 only when the first TempDir entry was never set, meaning no hit was kept.
        If k = 0 Then
            Filler = FillerSeqNoAdd("Search text:", ThisYear)
            FillerNow = FillerSeqNoAdd("Not found", ThisYear)
            MsgBox(Filler & DirS0 & " " & FillerNow, 0, Smes1)
            Exit Sub
        End If
        DirS0 = ""
        InCode = 3
        ' Keeps the dictionary path in ResultListReturnFile so that MenuItem46 can switch back to
        ' it. The result list becomes the open file.
        ResultListReturnFile = OpenTextDir1
        OpenTextDir1 = OpenDataDir & "DicSearchResultList.dtc"

        ' DisPlayNo(0) to DisPlayNo(6) are cleared and Panel6 is hidden before ReadS33 reads the
        ' new open file. MenuItem46 does the same when switching back.
        k = 0
        Do
            DisPlayNo(k) = ""
            k = k + 1
        Loop Until k > 6
        Panel6.Visible = False
        GotNo1 = 1
        ' TextBox41 is emptied while ReadS33 runs and its text is restored afterwards, with GotNo1
        ' set to 1 both before and after the call.
        ReadString = TextBox41.Text
        TextBox41.Text = ""
        ReadS33()

        GotNo1 = 1
        TextBox41.Text = ReadString
        ' The form switches to MainMenu11, and the two save items are enabled only when
        ' PhraseSaveFile is set.
        Menu = MainMenu11

        If PhraseSaveFile = "" Then
            MenuItem49.Enabled = False
            MenuItem51.Enabled = False
        Else
            MenuItem49.Enabled = True
            MenuItem51.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Reopens the path kept in ResultListReturnFile and clears that field. GotNo1 is set to 0
    ''' here, unlike the 1 used while the result list is shown.
    ''' </summary>
    Private Sub MenuItem46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem46.Click
        Dim k As Integer
        DirS0 = ""
        InCode = 3
        OpenTextDir1 = ResultListReturnFile
        ResultListReturnFile = ""
        k = 0
        Do
            DisPlayNo(k) = ""
            k = k + 1
        Loop Until k > 6
        Panel6.Visible = False

        GotNo1 = 0
        ReadS33()
    End Sub

    ''' <summary>
    ''' Appends the current entry, EditFillerText, to PhraseSaveFile as one line numbered with
    ''' NextPhraseNo. The counter advances only after the write and close succeed; for example,
    ''' NextPhraseNo = 255 writes the number "FF".
    ''' </summary>
    Private Sub MenuItem49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem49.Click
        Dim k As Integer
        Dim k1 As Integer
        Dim ReadString As String
        If PhraseSaveFile = "" Then
            Filler = FillerSeqNoAdd("File not found", ThisYear)
            MsgBox(Filler, 0, Smes1)
            Exit Sub
        End If
        Try
            Dim fw As StreamWriter
            ' With append set to True, the StreamWriter creates the file if it is missing and adds
            ' text at its end.
            fw = New StreamWriter(PhraseSaveFile, True, System.Text.Encoding.UTF8)
            Dim TimeString As String
            Dim TimeString2 As String
            TimeString = EditFillerText
            ' The same line layout as the result list applies. The prefix runs to three characters
            ' past the double space, the suffix runs from "=", and the new hex NextPhraseNo goes
            ' between them. A missing "=" throws and ends in the error message.
            k = EditFillerText.IndexOf("  ")
            k1 = EditFillerText.IndexOf("=")

            TimeString = EditFillerText.Substring(0, k + 3)
            TimeString2 = EditFillerText.Substring(k1)

            ReadString = Hex(NextPhraseNo)
            fw.Write(TimeString & ReadString & TimeString2 & vbCrLf)
            fw.Close()
            NextPhraseNo = NextPhraseNo + 1
            Filler = FillerSeqNoAdd("Save successful", ThisYear)
            MsgBox(Filler, 0, Smes1)
        Catch ex As Exception
            Filler = FillerSeqNoAdd("Error:for saving", ThisYear)
            MsgBox(Filler, 0, Smes1)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then appends every line of the open file to PhraseSaveFile.
    ''' </summary>
    Private Sub MenuItem51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem51.Click
        Dim TimeString As String
        Dim TimeString1 As String
        Dim TimeString2 As String
        Dim TimeString4 As String
        Dim k As Integer
        Dim k1 As Integer
        If PhraseSaveFile = "" Then
            Filler = FillerSeqNoAdd("File not found", ThisYear)
            MsgBox(Filler, 0, Smes1)
            Exit Sub
        End If
        Filler = FillerSeqNoAdd("Do you want to save?", ThisYear)
        ' MsgBox returns vbNo when No is chosen; any other answer continues.
        k1 = MsgBox(Filler, MsgBoxStyle.YesNo, Smes1)
        If k1 = vbNo Then Exit Sub
        Try
            sr23 = New StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
            Dim fw As StreamWriter
            fw = New StreamWriter(PhraseSaveFile, True, System.Text.Encoding.UTF8)
            ' Appends every line of the open file, normally the result list, renumbering each with
            ' the running NextPhraseNo. If a line fails, the lines already written stay in the
            ' target and the counter keeps its advance.
            Do While sr23.Peek() <> -1
                TimeString = sr23.ReadLine.ToString
                ' If a line has no double space, IndexOf returns -1, so k + 3 = 2 and the prefix
                ' is the line's first two characters.
                k = TimeString.IndexOf("  ")
                k1 = TimeString.IndexOf("=")

                TimeString2 = TimeString.Substring(0, k + 3)
                TimeString4 = TimeString.Substring(k1)
                TimeString1 = Hex(NextPhraseNo)
                fw.Write(TimeString2 & TimeString1 & TimeString4 & vbCrLf)
                NextPhraseNo = NextPhraseNo + 1
            Loop
            sr23.Close()
            fw.Close()
            Filler = FillerSeqNoAdd("Save successful", ThisYear)
            MsgBox(Filler, 0, Smes1)
        Catch ex As Exception
            Filler = FillerSeqNoAdd("Error:for saving", ThisYear)
            MsgBox(Filler, 0, Smes1)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Clears the check mark from all nine language items so that CheckS can then set exactly one.
    ''' </summary>
    Public Function CheckF()
        MenuItem55.Checked = False
        MenuItem56.Checked = False
        MenuItem57.Checked = False
        MenuItem58.Checked = False
        MenuItem59.Checked = False
        MenuItem60.Checked = False
        MenuItem61.Checked = False
        MenuItem62.Checked = False
        MenuItem63.Checked = False
    End Function



    ''' <summary>
    ''' Applies a language code: marks the matching menu item, translates the menu and label texts
    ''' through FillerSeqNoAdd, sets the message box title Smes1, and shows the available physical
    ''' memory.
    ''' </summary>
    Public Function CheckS(ByVal ThisYear1 As String)
        Dim MS1 As MEMORYSTATUS

        Dim m_stores, m_ram, m_pagesize As Integer

        Dim nRet As Integer = GetSystemMemoryDivision(m_stores, m_ram, m_pagesize)

        MS1 = New MEMORYSTATUS
        ' GlobalMemoryStatus fills MS1; of its fields, only dwAvailPhys is displayed, in Label20.
        GlobalMemoryStatus(MS1)

        CheckF()
        ' A code that matches no Case leaves all nine items unchecked, and the later Select
        ' likewise leaves their names as they were.
        Select Case ThisYear1
            Case "(E)"
                MenuItem55.Checked = True
            Case "(F)"
                MenuItem56.Checked = True
            Case "(G)"
                MenuItem57.Checked = True
            Case "(I)"
                MenuItem58.Checked = True
            Case "(S)"
                MenuItem59.Checked = True
            Case "(P)"
                MenuItem60.Checked = True
            Case "(J)"
                MenuItem61.Checked = True
            Case "(T)"
                MenuItem62.Checked = True
            Case "(C)"
                MenuItem63.Checked = True
        End Select
        MenuItem1.Text = FillerSeqNoAdd("Done", ThisYear1)
        MenuItem2.Text = FillerSeqNoAdd("Menu", ThisYear1)
        ' "Dictionary" and "Available" are looked up with the ThisYear field rather than
        ' ThisYear1. The language handlers below set ThisYear just before calling, so both hold
        ' the same code there.
        Filler = FillerSeqNoAdd("Dictionary", ThisYear)
        MenuItem7.Text = Filler & "(En-Sp)"
        MenuItem17.Text = Filler & "(Sp-En)"
        MenuItem8.Text = FillerSeqNoAdd("calculator", ThisYear1)
        MenuItem25.Text = FillerSeqNoAdd("Register", ThisYear1)
        MenuItem15.Text = FillerSeqNoAdd("About", ThisYear1)
        MenuItem9.Text = FillerSeqNoAdd("Language", ThisYear1)
        ' Smes1 becomes the title of every message box shown by these handlers.
        Smes1 = FillerSeqNoAdd("Information", ThisYear1)
        Filler = FillerSeqNoAdd("Available", ThisYear)
        ' Bytes divided by 1048576 give megabytes to three decimals with digit grouping. For
        ' example, dwAvailPhys = 52428800 shows "50.000MB" after the translated word.
        Label20.Text = String.Format(Filler & " {0}MB", FormatNumber((MS1.dwAvailPhys) / 1048576, 3, TriState.True, TriState.False, TriState.True))


        ' Each code renames all nine language items in that language.
        Select Case ThisYear1
            Case "(E)"
                MenuItem55.Text = "English"
                MenuItem56.Text = "French"
                MenuItem57.Text = "German"
                MenuItem58.Text = "Italian"
                MenuItem59.Text = "Spanish"
                MenuItem60.Text = "Portuguese"
                MenuItem61.Text = "Japanese"
                MenuItem62.Text = "Chinese(Traditional)"
                MenuItem63.Text = "Chinese(Simplified)"
            Case "(F)"
                MenuItem55.Text = "anglais"
                MenuItem56.Text = "français"
                MenuItem57.Text = "allemand"
                MenuItem58.Text = "italien"
                MenuItem59.Text = "espagnol"
                MenuItem60.Text = "portugais"
                MenuItem61.Text = "japonais"
                MenuItem62.Text = "chinois(traditionnel)"
                MenuItem63.Text = "chinois(simplifié)"
            Case "(G)"
                MenuItem55.Text = "Englisch"
                MenuItem56.Text = "Französisch"
                MenuItem57.Text = "Deutsch"
                MenuItem58.Text = "Italienisch"
                MenuItem59.Text = "Spanisch"
                MenuItem60.Text = "Portugiesisch"
                MenuItem61.Text = "Japanisch"
                MenuItem62.Text = "Chinesisch(traditionell)"
                MenuItem63.Text = "Chinesisch(vereinfacht)"
            Case "(I)"
                MenuItem55.Text = "Inglese"
                MenuItem56.Text = "Francese"
                MenuItem57.Text = "Tedesco"
                MenuItem58.Text = "Italiano"
                MenuItem59.Text = "Spagnolo"
                MenuItem60.Text = "Portoghese"
                MenuItem61.Text = "Giapponese"
                MenuItem62.Text = "Cinese(tradizionale)"
                MenuItem63.Text = "Cinese(semplificato)"
            Case "(S)"
                MenuItem55.Text = "inglés"
                MenuItem56.Text = "francés"
                MenuItem57.Text = "alemán"
                MenuItem58.Text = "italiano"
                MenuItem59.Text = "español"
                MenuItem60.Text = "portugués"
                MenuItem61.Text = "japonés"
                MenuItem62.Text = "chino(tradicional)"
                MenuItem63.Text = "chino(simplificado)"
            Case "(P)"
                MenuItem55.Text = "Inglês"
                MenuItem56.Text = "Francês"
                MenuItem57.Text = "Alemão"
                MenuItem58.Text = "Italiano"
                MenuItem59.Text = "Espanhol"
                MenuItem60.Text = "Português"
                MenuItem61.Text = "Japonês"
                MenuItem62.Text = "Chinês(Tradicional)"
                MenuItem63.Text = "Chinês (Simplificado)"
            Case "(J)"
                MenuItem55.Text = "英語"
                MenuItem56.Text = "フランス語"
                MenuItem57.Text = "ドイツ語"
                MenuItem58.Text = "イタリア語"
                MenuItem59.Text = "スペイン語"
                MenuItem60.Text = "ポルトガル語"
                MenuItem61.Text = "日本語"
                MenuItem62.Text = "中国語（繁体）"
                MenuItem63.Text = "中国語（簡体）"
            Case "(T)"
                MenuItem55.Text = "英文"
                MenuItem56.Text = "法文"
                MenuItem57.Text = "德文"
                MenuItem58.Text = "義大利文"
                MenuItem59.Text = "西班牙文"
                MenuItem60.Text = "葡萄牙文"
                MenuItem61.Text = "日文"
                MenuItem62.Text = "繁體中文"
                MenuItem63.Text = "簡體中文"

            Case "(C)"
                MenuItem55.Text = "英文"
                MenuItem56.Text = "法文"
                MenuItem57.Text = "德文"
                MenuItem58.Text = "意大利语"
                MenuItem59.Text = "西班牙文"
                MenuItem60.Text = "葡萄牙语"
                MenuItem61.Text = "日文"
                MenuItem62.Text = "繁体中文"
                MenuItem63.Text = "简体中文"
        End Select

    End Function

    ''' <summary>
    ''' Each of these nine handlers stores its code in ThisYear, which later FillerSeqNoAdd calls
    ''' use, and then applies it through CheckS.
    ''' </summary>
    Private Sub MenuItem55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem55.Click
        ThisYear = "(E)"
        CheckS(ThisYear)
    End Sub

    Private Sub MenuItem56_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem56.Click
        ThisYear = "(F)"
        CheckS(ThisYear)
    End Sub

    Private Sub MenuItem57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem57.Click
        ThisYear = "(G)"
        CheckS(ThisYear)
    End Sub

    Private Sub MenuItem58_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem58.Click
        ThisYear = "(I)"
        CheckS(ThisYear)
    End Sub

    Private Sub MenuItem59_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem59.Click
        ThisYear = "(S)"
        CheckS(ThisYear)
    End Sub

    Private Sub MenuItem60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem60.Click
        ThisYear = "(P)"
        CheckS(ThisYear)
    End Sub

    Private Sub MenuItem61_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem61.Click
        ThisYear = "(J)"
        CheckS(ThisYear)
    End Sub

    Private Sub MenuItem62_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem62.Click
        ThisYear = "(T)"
        CheckS(ThisYear)
    End Sub

    Private Sub MenuItem63_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem63.Click
        ThisYear = "(C)"
        CheckS(ThisYear)
    End Sub

    ''' <summary>
    ''' Sequential layout keeps the eight 32-bit fields in their declared order, as the native
    ''' GlobalMemoryStatus call expects. dwAvailPhys is the available physical memory in bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class MEMORYSTATUS
        Public dwLength As Integer
        Public dwMemoryLoad As Integer
        Public dwTotalPhys As Integer
        Public dwAvailPhys As Integer
        Public dwTotalPageFile As Integer
        Public dwAvailPageFile As Integer
        Public dwTotalVirtual As Integer
        Public dwAvailVirtual As Integer
    End Class

    ''' <summary>
    ''' A ColumnHeader that also carries a sort direction in ascending, which the constructor sets.
    ''' </summary>
    Public Class ColHeader
        Inherits ColumnHeader
        Public ascending As Boolean
        Public Sub New(ByVal text As String, ByVal width As Integer, ByVal align As _
           HorizontalAlignment, ByVal asc As Boolean)
            'set new header text, width and alignment
            Me.Text = text
            Me.Width = width
            Me.TextAlign = align
            'store sort order
            ascending = asc
        End Sub
    End Class


End Class

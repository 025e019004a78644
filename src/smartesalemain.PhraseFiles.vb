' Runs the phrase-file screen of the main form. It has a drawn letter keyboard that types into
' TextBox41, a panel that lists the .dtc and .dtd files in OpenDataDir, and menu commands to open,
' choose, append to and delete those files or go back to the dictionary. TextBox2 holds a file
' name without its extension, and OpenPhrasetext.txt in OpenDataDir remembers the last name used.
' MenuItem26 sets PhraseSaveFile and NextPhraseNo, and MenuItem14 needs both, so a save file must
' be chosen before any phrase is appended. Every path that loads text sets OpenTextDir1 and InCode
' 3, then calls ReadS33.
Imports System.IO

Partial Public Class smartesalemain
    Inherits System.Windows.Forms.Form

#Region " Windows "

    ''' <summary>
    ''' Treats PictureBox3 as a keyboard of 14 columns by 2 rows. Tab5 chooses between the plain
    ''' alphabet (0) and the accented set (1), and bottom-row column 13 switches between them and
    ''' redraws the image.
    ''' </summary>
    Private Sub picturebox3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseUp
        Dim Column1, Row1 As Integer
        Dim InStrng1, InScrren1 As String
        ' The 1.06 factor stretches the hit position. With a width of 700 (cells of 50) and e.X =
        ' 480, the result is Int(10.176) = 10; with a height of 60 and e.Y = 40, Row1 is Int(1.41)
        ' = 1.
        Column1 = Int(e.X * 1.06 / (PictureBox3.Width / 14))
        Row1 = Int(e.Y * 1.06 / (PictureBox3.Height / 2))
        InScrren1 = "ÀÁÂÃÄÆÇÈÉÊËÌÍÎÏÑÒÓÔÕÖÙÚÛÜ"
        If Row1 = 0 Then
        Else
            ' Only the bottom row's column 13 toggles. It returns at once without typing anything.
            If Column1 = 13 Then
                If Tab5 = 1 Then
                    Tab5 = 0
                Else
                    Tab5 = 1
                End If

                PictureBox3.Image = MakeBitmap1(System.Drawing.Color.White, 10, 30)
                Exit Sub
            End If
        End If
        ' Both alphabets hold 26 characters. The top row's columns 0 to 12 map to indexes 0 to 12,
        ' and the bottom row's map to 13 to 25, so bottom column 12 types "z" or "¿".
        If Tab5 = 0 Then
            InScrren1 = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Else
            InScrren1 = "ÀÁÂÃÄÆÇÈÉÊËÌÍÎÏÑÒÓÔÕÖÙÚÛÜ¿"
        End If
        InScrren1 = InScrren1.ToLower
        ' A column of 13 or more on the top row, or above 13 on the bottom row, picks no letter.
        ' InStrng1 stays unset, Trim turns it into "", and the click acts as a delete key.
        If Row1 = 0 Then
            If Column1 < 13 Then
                InStrng1 = InScrren1.Substring(Column1, 1)
            End If
        Else
            If Column1 < 13 Then
                InStrng1 = InScrren1.Substring(Column1 + 13, 1)
            End If
        End If
        InStrng1 = Trim(InStrng1)
        If InStrng1 = "" And Tab5 = 1 And Column1 = 12 And Row1 = 1 Then Exit Sub
        ' GotNo1 is 1 only while this handler is changing TextBox41, and goes back to 0 before
        ' TextString4 runs.
        GotNo1 = 1
        If InStrng1 <> "" Then
            ' Inserts the letter at the caret and replaces any selected text.
            TextBox41.SelectedText = InStrng1
        Else
            ' Removes the character just before the caret; nothing happens at position 0. For
            ' "casa" with the caret at 2, it joins "c" and "sa" into "csa".
            If TextBox41.SelectionStart > 0 Then
                If TextBox41.SelectionStart = 1 Then
                    TextBox41.Text = TextBox41.Text.Substring(1)
                ElseIf TextBox41.SelectionStart = TextBox41.Text.Length Then
                    TextBox41.Text = TextBox41.Text.Substring(0, TextBox41.SelectionStart - 1)
                Else
                    TextBox41.Text = TextBox41.Text.Substring(0, TextBox41.SelectionStart - 1) & TextBox41.Text.Substring(TextBox41.SelectionStart)
                End If
            End If
        End If
        ' Moves the caret to the end after every key, so the next delete always removes the last
        ' character.
        TextBox41.SelectionStart = TextBox41.Text.Length
        GotNo1 = 0
        Call TextString4()

    End Sub

#End Region

    ''' <summary>
    ''' Lists the phrase files and shows Panel6 with MainMenu9 so a file can be picked by name.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Dim canvas1 As Font
        ' An unregistered copy is blocked here once NoRegDate has passed.
        If NoReg = 1 And Now.Date > NoRegDate Then
            Filler = FillerSeqNoAdd("Only run in registered mode", ThisYear)
            MsgBox(Filler, , Smes1)
            Exit Sub
        End If
        Dim dirPath As String
        ' The trailing backslash is dropped before building the DirectoryInfo. OpenDataDir itself
        ' keeps it, because file names are appended to it directly. An empty OpenDataDir is the
        ' current folder.
        If OpenDataDir.EndsWith("\") Then
            dirPath = OpenDataDir.Substring(0, OpenDataDir.Length - 1)
        Else
            dirPath = OpenDataDir & "."
        End If
        ShowWaitCursor()

        Dim di As New IO.DirectoryInfo(dirPath)
        ' All .dtc files are listed first, then the .dtd files, under one column 236 pixels wide.
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.dtc")
        Dim Fi As IO.FileInfo
        Dim Items() As String

        canvas1 = New System.Drawing.Font("Arial", 12, FontStyle.Regular)
        ListView3.Font = canvas1
        ListView3.Items.Clear()
        ListView3.FullRowSelect = True
        'Set up a header for the columns in the listview
        'The user will be able to click on this to sort the column
        Filler = FillerSeqNoAdd("File", ThisYear)
        ListView3.Columns.Clear()
        ListView3.Columns.Add(New ColHeader(Filler, 236, HorizontalAlignment.Left, True))

        For Each Fi In aryFi
            Items = New String() {Fi.Name.ToString}
            'Now add the items to the listview. Note that the first one is added using .add()
            ListView3.Items.Add(New ListViewItem(Items))
        Next
        aryFi = di.GetFiles("*.dtd")
        For Each Fi In aryFi
            Items = New String() {Fi.Name.ToString}
            Dim LstViewItm As ListViewItem = New ListViewItem(Items)
            ListView3.Items.Add(LstViewItm)
        Next
        Call ShowWaitCursor1()

        ' Fills TextBox2 with the first line of the remembered-name file, if that file exists.
        If File.Exists(OpenDataDir & "OpenPhrasetext.txt") Then
            Dim sr33 As New StreamReader(OpenDataDir & "OpenPhrasetext.txt", System.Text.Encoding.UTF8)
            TextBox2.Text = sr33.ReadLine.ToString()
            sr33.Close()
        End If

        Dim po1 As Point
        po1.X = 0
        po1.Y = 0
        ' Places the file panel at the form's top-left corner and swaps in its own menu and
        ' toolbar state.
        Panel6.Location = po1
        Panel6.Visible = True
        Me.Menu = MainMenu9
        Call ToolBarF()
        TextBox2.Focus()

    End Sub

    ''' <summary>
    ''' Opens the named phrase file for reading through ReadS33.
    ''' </summary>
    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        Dim sr33 As StreamWriter
        DirS0 = "" : InCode = 3
        TextBox2.Text = Trim(TextBox2.Text)
        If TextBox2.Text = "" Then
            Filler = FillerSeqNoAdd("File not found", ThisYear)
            MsgBox(Filler, , Smes1)
            Exit Sub
        End If
        ' A .dtd file is preferred, and the .dtc file is used only when no .dtd of that name
        ' exists.
        OpenTextDir1 = OpenDataDir & TextBox2.Text & ".dtd"
        If File.Exists(OpenTextDir1) = False Then
            OpenTextDir1 = OpenDataDir & TextBox2.Text & ".dtc"
            If File.Exists(OpenTextDir1) = False Then
                Filler = FillerSeqNoAdd("File not found", ThisYear)
                MsgBox(Filler, , Smes1)
                Exit Sub
            End If
        End If
        Dim DispNo1 As Integer
        ' Clears the seven DisPlayNo slots (0 to 6) before the new file is read.
        For DispNo1 = 0 To 6
            DisPlayNo(DispNo1) = ""
        Next DispNo1
        Panel6.Visible = False
        ' Overwrites the remembered-name file so that MenuItem11 offers this name next time.
        sr33 = New StreamWriter(OpenDataDir & "OpenPhrasetext.txt", False, System.Text.Encoding.UTF8)
        sr33.WriteLine(TextBox2.Text)
        sr33.Close()

        Call ReadS33()
    End Sub

    ''' <summary>
    ''' Chooses a .dtc file to receive saved phrases, finds the next phrase number from its last
    ''' line, then shows the dictionary.
    ''' </summary>
    Private Sub MenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        Dim sr33 As StreamWriter
        Dim FileHC3 As String
        TextBox2.Text = Trim(TextBox2.Text)
        If TextBox2.Text = "" Then
            Filler = FillerSeqNoAdd("File not found", ThisYear)
            MsgBox(Filler, , Smes1)
            Exit Sub
        End If
        FileHC3 = OpenDataDir & TextBox2.Text & ".dtd"
        ' Any name that has a .dtd file is refused, so .dtd files never become save targets.
        If File.Exists(FileHC3) = True Then
            Filler = FillerSeqNoAdd("Only open the *.dtc file", ThisYear)
            MsgBox(Filler, , Smes1)
            Exit Sub
        End If
        Panel6.Visible = False
        PhraseSaveFile = OpenDataDir & TextBox2.Text & ".dtc"
        sr33 = New StreamWriter(OpenDataDir & "OpenPhrasetext.txt", False, System.Text.Encoding.UTF8)
        sr33.WriteLine(TextBox2.Text)
        sr33.Close()
        If File.Exists(PhraseSaveFile) = True AndAlso FileLen(PhraseSaveFile) > 2 Then
            sr23 = New StreamReader(PhraseSaveFile, System.Text.Encoding.UTF8)
            ' Starts 3 bytes before the end, which skips the CR LF that MenuItem14 writes after
            ' each line. It then steps back one byte at a time until it reads a line feed (10) or
            ' passes byte 0.
            Dim StPtr As Integer = CType(sr23.BaseStream.Length - 3, Int32)
            Dim zo0, zo1 As String
            Do
                sr23.BaseStream.Seek(StPtr, SeekOrigin.Begin)
                zo0 = sr23.BaseStream.ReadByte.ToString
                StPtr = StPtr - 1
            Loop Until zo0 = "10" Or StPtr < 0
            ' StPtr is decremented after each read, so +2 lands just past the line feed. If the
            ' line feed is at byte 40, the read at 40 leaves StPtr at 39, and the position becomes
            ' 41, the start of the last line.
            sr23.BaseStream.Position = StPtr + 2
            ' LGrid1 keeps that byte offset of the last line.
            LGrid1 = StPtr + 2
            FillerSeq = Trim(sr23.ReadLine.ToString)
            If FillerSeq.Length > 5 Then
                Pcom1 = AscW(FillerSeq.Substring(0, 1))
                Dim zu1, zu3 As Integer
                ' The number field lies between the double space plus three and the "=". For "word
                ' #1F=sense", IndexOf("  ") is 4, so zu1 is 7, zu3 is 9, and zo1 is "1F", the
                ' field that MenuItem14 writes with Hex.
                zu1 = FillerSeq.IndexOf("  ") + 3
                zu3 = FillerSeq.IndexOf("=")
                zo1 = FillerSeq.Substring(zu1, zu3 - zu1)
                zo1 = Trim(zo1)
                ' Countd1 is zeroed first, so an empty number field gives NextPhraseNo 1.
                Countd1 = 0
                If zo1 <> "" Then Call HexCompute(zo1)
                NextPhraseNo = Countd1 + 1
            Else
                ' A last line of 5 characters or fewer, or a file that does not exist or is shorter
                ' than its 3-byte mark, restarts the numbering at 1.
                NextPhraseNo = 1
            End If
            sr23.Close()
        Else
            NextPhraseNo = 1
        End If
        InCode = 3
        ' Eclo111 picks which of the two dictionary files is browsed while phrases are saved.
        If Eclo111 = 1 Then
            OpenTextDir1 = OpenDataDir & "E-SDalderixDic.dtb"
        Else
            OpenTextDir1 = OpenDataDir & "S-EDalderixDic.dtb"
        End If

        FillerFirst = "A"
        Call ReadS33()

    End Sub

    ''' <summary>
    ''' Appends the current EditFillerText to PhraseSaveFile and gives it the next phrase number.
    ''' </summary>
    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Dim sr43 As StreamWriter
        ' PhraseSaveFile is empty until a save file is chosen, and deleting a file or choosing the
        ' plain dictionary clears it again.
        If PhraseSaveFile = "" Then
            Filler = FillerSeqNoAdd("File not found", ThisYear)
            MsgBox(Filler, , Smes1)
            Exit Sub
        End If
        Try
            ' Append mode adds to the end of the file and creates the file if it is missing.
            sr43 = New System.IO.StreamWriter(PhraseSaveFile, True, System.Text.Encoding.UTF8)
            Dim zo1 As String = EditFillerText
            Dim zu1, zu3 As Integer
            Dim Sevi11 As String
            ' If there is no "=", Substring(-1) throws. The Catch then shows the save error, and
            ' NextPhraseNo is left unchanged.
            zu1 = EditFillerText.IndexOf("  ")
            zu3 = EditFillerText.IndexOf("=")
            ' The saved line keeps the text up to the double space plus one character, then the
            ' new hex number, then everything from "=" on. With NextPhraseNo = 32 it writes "20".
            zo1 = EditFillerText.Substring(0, zu1 + 3)
            Sevi11 = EditFillerText.Substring(zu3)
            Dim Ser2 As String = Hex(NextPhraseNo)
            sr43.Write(zo1 & Ser2 & Sevi11 & vbCrLf)
            sr43.Close()
            ' The number rises only after a completed write, so a failed save does not skip a
            ' number.
            NextPhraseNo = NextPhraseNo + 1
            Filler = FillerSeqNoAdd("Save successful", ThisYear)
            MsgBox(Filler, , Smes1)
        Catch ex As Exception
            Filler = FillerSeqNoAdd("Error:for saving", ThisYear)
            MsgBox(Filler, , Smes1)
        End Try
    End Sub

    ''' <summary>
    ''' Goes back to the dictionary and keeps PhraseSaveFile, so saving still works.
    ''' </summary>
    Private Sub MenuItem35_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem35.Click
        Panel6.Visible = False

        DirS0 = "" : InCode = 3
        If Eclo111 = 1 Then
            OpenTextDir1 = OpenDataDir & "E-SDalderixDic.dtb"
        Else
            OpenTextDir1 = OpenDataDir & "S-EDalderixDic.dtb"
        End If
        Call ToolBarF()
        FillerFirst = "A"
        Call ReadS33()
    End Sub

    ''' <summary>
    ''' Unlike MenuItem35, this clears PhraseSaveFile and uses ToolBarT, so MenuItem14 refuses to
    ''' save until a file is chosen again.
    ''' </summary>
    Private Sub MenuItem16_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        Panel6.Visible = False
        DirS0 = ""
        PhraseSaveFile = ""
        InCode = 3
        If Eclo111 = 1 Then
            OpenTextDir1 = OpenDataDir & "E-SDalderixDic.dtb"
        Else
            OpenTextDir1 = OpenDataDir & "S-EDalderixDic.dtb"
        End If
        Call ToolBarT()
        FillerFirst = "A"
        Call ReadS33()
    End Sub

    ''' <summary>
    ''' Deletes a .dtc file after two confirmations, then rebuilds the file list the same way
    ''' MenuItem11 does.
    ''' </summary>
    Private Sub MenuItem36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem36.Click
        Dim DelAns1 As Integer
        TextBox2.Text = Trim(TextBox2.Text)
        If TextBox2.Text = "" Then
            Filler = FillerSeqNoAdd("File not found", ThisYear)
            MsgBox(Filler, , Smes1)
            Exit Sub
        End If
        Dim FileHdelete As String
        FileHdelete = OpenDataDir & TextBox2.Text & ".dtd"

        ' Any name that has a .dtd file is refused, so .dtd files are never deleted here.
        If File.Exists(FileHdelete) = True Then
            Filler = FillerSeqNoAdd("Only delete the *.dtc file", ThisYear)
            MsgBox(Filler, , Smes1)
            Exit Sub
        End If
        FileHdelete = OpenDataDir & TextBox2.Text & ".dtc"
        If File.Exists(FileHdelete) = False Then
            Filler = FillerSeqNoAdd("File not found", ThisYear)
            MsgBox(Filler, , Smes1)
            Exit Sub
        End If
        Filler = FillerSeqNoAdd("Do you want to delete?", ThisYear)
        DelAns1 = MsgBox(Filler, MsgBoxStyle.YesNo, Smes1)
        ' The file is deleted only if neither of the two Yes/No prompts is answered No.
        If DelAns1 <> 7 Then  '7(No)6(Yes)
            Filler = FillerSeqNoAdd("Do you want to delete?", ThisYear)
            DelAns1 = MsgBox(Filler, MsgBoxStyle.YesNo, Smes1)
            If DelAns1 <> 7 Then
                File.Delete(FileHdelete)
                Dim dirPath As String
                If OpenDataDir.EndsWith("\") Then
                    dirPath = OpenDataDir.Substring(0, OpenDataDir.Length - 1)
                Else
                    dirPath = OpenDataDir & "."
                End If
                ShowWaitCursor()
                Dim di As New IO.DirectoryInfo(dirPath)
                Dim aryFi As IO.FileInfo() = di.GetFiles("*.dtc")
                Dim Fi As IO.FileInfo
                Dim canvas1 As Font
                Dim Items() As String
                canvas1 = New System.Drawing.Font("Arial", 12, FontStyle.Regular)
                ListView3.Font = canvas1

                ListView3.Items.Clear()
                ListView3.FullRowSelect = True
                'Set up a header for the columns in the listview
                'The user will be able to click on this to sort the column
                Filler = FillerSeqNoAdd("File", ThisYear)
                ListView3.Columns.Clear()
                ListView3.Columns.Add(New ColHeader(Filler, 236, HorizontalAlignment.Left, True))
                For Each Fi In aryFi
                    Items = New String() {Fi.Name.ToString}
                    'Now add the items to the listview. Note that the first one is added using .add()

                    ListView3.Items.Add(New ListViewItem(Items))
                Next
                aryFi = di.GetFiles("*.dtd")
                For Each Fi In aryFi
                    Items = New String() {Fi.Name.ToString}
                    Dim LstViewItm As ListViewItem = New ListViewItem(Items)
                    ListView3.Items.Add(LstViewItm)
                Next
                Call ShowWaitCursor1()
                ' PhraseSaveFile is cleared whichever .dtc file was deleted, so a save file has to
                ' be chosen again.
                PhraseSaveFile = ""
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shows the selected file's position, name, date and size. The index comes from the focused
    ''' item.
    ''' </summary>
    Private Sub ListView3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView3.SelectedIndexChanged
        Dim ItemCounter As Integer
        Dim ItemStrng As String
        ItemCounter = ListView3.SelectedIndices.Count
        If ItemCounter > 0 Then
            LView1 = ListView3.FocusedItem.Index
            ItemStrng = FillerSeqNoAdd("File", ThisYear)
            ' The header then reads like "File(dtc,dtd):3/12", meaning the third of twelve listed
            ' files.
            ListView3.Columns(0).Text = ItemStrng & "(dtc,dtd):" & CStr(LView1 + 1) & "/" & CStr(ListView3.Items.Count)
            ' Takes the name up to the first dot, so "my.notes.dtc" puts "my" in TextBox2.
            TextBox2.Text = ListView3.Items(LView1).SubItems(0).Text.Substring(0, ListView3.Items(LView1).SubItems(0).Text.IndexOf("."))
            Dim File1 As String
            File1 = OpenDataDir & ListView3.Items(LView1).SubItems(0).Text

            ' The date is built as year/month/day with no zero padding, for example "2021/3/7".
            ItemStrng = File.GetLastWriteTime(File1).Date.Year.ToString + "/" + File.GetLastWriteTime(File1).Date.Month.ToString + "/" + File.GetLastWriteTime(File1).Date.Day.ToString
            Dim FileInfo1 As New IO.FileInfo(File1)
            Dim FileSize1, Countf1, Countf2 As Integer
            FileSize1 = FileInfo1.Length

            ' The size is split into whole kilobytes and leftover bytes. For 2600 bytes this gives
            ' "2KB  552Bytes", and files under 1024 bytes show only the byte count.
            Countf2 = FileSize1 Mod 1024
            Countf1 = Fix(FileSize1 / 1024)


            If Countf1 > 0 Then
                ItemStrng = ItemStrng & "   " & CStr(Countf1) & "KB  " & CStr(Countf2) & "Bytes"
            Else
                ItemStrng = ItemStrng & "   " & CStr(FileSize1) & "Bytes"
            End If
            Dim fs1 As FileStream = File.OpenRead(File1)
            fs1.Close()
            Label10.Text = ItemStrng
        End If

    End Sub

    ''' <summary>
    ''' Leaves the current screen for the main menu and sets the window title from the registration
    ''' state.
    ''' </summary>
    Private Sub MenuItem4_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Dim ItemCounter As Integer
        Try
            ' Closes the reader used by MenuItem26. Any error from Close is ignored, which covers
            ' a reader that was never opened.
            sr23.Close()
        Catch
        End Try
        Panel13.Visible = False
        Call ToolBarF()
        Me.Text = "Dalderix Dictionary"
        If RegistOk = 1 Then
            If NoReg = 1 And Now.Date > NoRegDate Then
                Filler = FillerSeqNoAdd("Expired", ThisYear)
                Me.Text = Filler
            End If
            ' Tdate1 is 7 days before NoRegDate. The first and second checks cover days after and
            ' up to NoRegDate, so at most one of them sets the title.
            Tdate1 = DateAdd(DateInterval.Day, -7, NoRegDate)
            If NoReg = 1 And Now.Date >= Tdate1 And Now.Date <= NoRegDate Then
                ' If NoRegDate is 3 days away, the title becomes the translated trial text
                ' followed by " 3/7".
                ItemCounter = DateDiff(DateInterval.Day, Now.Date, NoRegDate)
                Filler = FillerSeqNoAdd("Trail", ThisYear)
                Me.Text = Filler & " " & CStr(ItemCounter) & "/7"
            End If
            If NoReg = 0 And Now.Date > NoRegDate Then
                Filler = FillerSeqNoAdd("Expired", ThisYear)
                Me.Text = Filler
            End If
        End If
        Me.Menu = MainMenu1
    End Sub
End Class

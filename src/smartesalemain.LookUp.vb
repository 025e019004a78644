' Looks up entries in a dictionary file whose lines are kept in byte order, each starting with an
' entry followed by a double space and a number field that ends at "=". MenuItem7 and MenuItem17
' pick the file and call ReadS33, which finds the last line to learn the highest record number and
' the last first character, lays out the panels and toolbar, and draws from the first line. Each
' edit of TextBox41 runs TextString4, a byte-level binary search that finds the line the typed
' text leads to and redraws from that record, with DgId1 holding its byte offset and Countd1 the
' top row. GotNo1 = 1 stops that search while the code itself changes the text or a .dtc file is
' open. Search texts are kept most recent first in one comma-separated line of a history file,
' which Button7 lists and ListBox1 puts back into the text box.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports OpenNETCF.IO
Imports System.IO
Imports System.Text
Imports System.reflection
Imports System.Runtime.InteropServices
Imports OpenNETCF.Threading
Imports System.Drawing.Imaging
Imports OpenNETCF.Windows.Forms
Imports OpenNETCF.Description
Imports OpenNETCF.Net

Partial Public Class smartesalemain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


    ''' <summary>
    ''' Keypad page selector read by MakeBitmap1: 0 draws the plain letter page, and any other value
    ''' draws the accented page with the colors swapped.
    ''' </summary>
    Private Tab5 As Object
    ''' <summary>
    ''' Cleared to 0 when MenuItem31 returns to the lookup view.
    ''' </summary>
    Private Tab8 As Object

#End Region

    ' Routine for read S33 data
    Function ReadS33()
        Dim FillerStart As Int32
        Dim FillerEnd As Int32
        Dim FillerDir2 As String ' Temp string
        Dim objPic As System.Drawing.Point

        ShowWaitCursor1()
        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
        ' Read file to determine last item exists in file
        FillerEnd = sr23.BaseStream.Length - 3
        ' FillerEnd starts three bytes before the end so that, when the file ends in CR LF, the
        ' final line break is skipped and the scan stops at the LF that precedes the last line.
        FillerStart = FillerEnd
        ' Search file backwards from the end to find last item on file
        Do
            sr23.BaseStream.Seek(FillerEnd, SeekOrigin.Begin)
            FillerDir2 = sr23.BaseStream.ReadByte.ToString
            FillerEnd = FillerEnd - 1
        Loop Until (FillerDir2 = "10") Or (FillerEnd < 0)
        ' FillerEnd was decremented after the LF was read, so FillerEnd + 2 is the byte just after
        ' it, which is the start of the last line. With no LF, the loop ends at -1 and reading
        ' starts at byte 1.
        sr23.BaseStream.Position = FillerEnd + 2
        ' Set last position to 10 in doc
        LGrid1 = FillerEnd + 2
        ' Read last item in file
        FillerDir2 = Trim(sr23.ReadLine.ToString)
        ' Pcom1 keeps the character code of the last entry's first character, and TextString4
        ' sends any text starting with a higher code straight to EndPos.
        Pcom1 = AscW(FillerDir2.Substring(0, 1))
        ' The number field runs from three characters past the first double space up to the first
        ' "=", so the line must hold "=" after that point for Substring to succeed.
        FillerStart = FillerDir2.IndexOf("  ") + 3
        FillerEnd = FillerDir2.IndexOf("=")

        FillerDir2 = FillerDir2.Substring(FillerStart, FillerEnd - FillerStart)
        FillerDir2 = Trim(FillerDir2)
        ' Countd1 is zeroed before HexCompute and the result is read back from it, so an empty
        ' field gives record number 0.
        Countd1 = 0
        If FillerDir2 = "" Then
        Else
            HexCompute(FillerDir2)
        End If
        DataLong33 = Countd1
        ' Bottom Record stored
        BottomRecord = DataLong33
        BottomRecord6 = DataLong33 + 1
        sr23.Close()
        ' Panel13 goes at the top with Panel14 64 pixels below it. PictureBox2 returns to the
        ' origin, Bmp2 gets a fresh 672 by 1500 canvas, and PictureBox3 gets the keypad from
        ' MakeBitmap1.
        objPic.X = 0
        objPic.Y = 0
        Panel13.Location = objPic
        Panel13.Visible = True
        objPic.X = 0
        objPic.Y = 64
        Panel14.Location = objPic
        Panel14.Visible = True
        objPic.X = 0
        objPic.Y = 0
        PictureBox2.Location = objPic
        Bmp2 = Nothing
        Bmp2 = New Bitmap(672, 1500)
        PictureBox3.Image = MakeBitmap1(Color.White, 10, 30)
        Call ToolBarF()
        ' Buttons 1 to 8 are shown and button 0 is hidden. For a .dtc file, buttons 6 to 8 are
        ' hidden again below.
        ToolBar1.Buttons(0).Visible = False
        ToolBar1.Buttons(1).Visible = True
        ToolBar1.Buttons(2).Visible = True
        ToolBar1.Buttons(3).Visible = True
        ToolBar1.Buttons(4).Visible = True
        ToolBar1.Buttons(5).Visible = True
        ToolBar1.Buttons(6).Visible = True
        ToolBar1.Buttons(7).Visible = True
        ToolBar1.Buttons(8).Visible = True
        Me.Menu = Me.MainMenu6
        ' The .dtc test matches that text anywhere in the path, not only at its end.
        If OpenTextDir1.IndexOf(".dtc") >= 0 Then
            ToolBar1.Buttons(6).Visible = False
            ToolBar1.Buttons(7).Visible = False
            ToolBar1.Buttons(8).Visible = False
            ' Saving to a phrase file is enabled only when PhraseSaveFile is set. The direction
            ' menus clear it.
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
        Me.TextBox41.Text = ""
        SelectedRow = 0
        Countd1 = 0
        DataSeqNo = 0
        ' File Open for reading
        sr23.Close()
        ' The reader is reopened so that setting BaseStream.Position takes effect before any
        ' buffered read. Position 3 skips the first three bytes, and DgId1 keeps that offset as
        ' the position of the shown line.
        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
        sr23.BaseStream.Position = 3
        DgId1 = 3
        FillerSeq = sr23.ReadLine.ToString ' Read line of text file
        Call InitDraw31()
        ' For a .dtc file, GotNo1 = 1 keeps TextBox41_TextChanged from searching. Other files
        ' search on each edit.
        If OpenTextDir1.IndexOf(".dtc") >= 0 Then
            GotNo1 = 1
        Else
            GotNo1 = 0
        End If
        Me.TextBox41.Focus()
        TextBox41.Focus()
    End Function
    ''' <summary>
    ''' Returns to the lookup screen. It clears GotNo1, so searching is on again even for a .dtc
    ''' file, and it rebuilds the toolbar and menu the same way ReadS33 does.
    ''' </summary>
    Private Sub MenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem31.Click
        Dim objPic As System.Drawing.Point
        EClo5 = 2
        objPic.X = 0
        objPic.Y = 0
        PictureBox2.Location = objPic
        VScrollBar2.Visible = True
        VScrollBar3.Visible = False
        EClo5 = 0
        Tab8 = 0
        GotNo1 = 0
        ToolBar1.Buttons(0).Visible = False
        ToolBar1.Buttons(1).Visible = True
        ToolBar1.Buttons(2).Visible = True
        ToolBar1.Buttons(3).Visible = True
        ToolBar1.Buttons(4).Visible = True
        ToolBar1.Buttons(5).Visible = True
        ToolBar1.Buttons(6).Visible = True
        ToolBar1.Buttons(7).Visible = True
        ToolBar1.Buttons(8).Visible = True
        Me.Menu = Me.MainMenu6
        If OpenTextDir1.IndexOf(".dtc") >= 0 Then
            ToolBar1.Buttons(6).Visible = False
            ToolBar1.Buttons(7).Visible = False
            ToolBar1.Buttons(8).Visible = False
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
        ' While a results list is being returned to, buttons 6 to 8 are hidden for any file, and
        ' MainMenu11 replaces MainMenu6 with both save items enabled only when PhraseSaveFile is
        ' set.
        If ResultListReturnFile <> "" Then
            ToolBar1.Buttons(6).Visible = False
            ToolBar1.Buttons(7).Visible = False
            ToolBar1.Buttons(8).Visible = False
            Me.Menu = Me.MainMenu11
            MenuItem49.Enabled = PhraseSaveFile <> ""
            MenuItem51.Enabled = PhraseSaveFile <> ""
        End If
        Me.TextBox41.Focus()
    End Sub

    ' routine to check equality of numeric lists
    Function FindCompare(ByVal list As Byte(), ByVal value As Byte()) As Integer
        ' Compares byte by byte over the shorter length only. It returns 1 or -1 at the first
        ' differing byte and 0 when one array is a prefix of the other. Example: {99,97} against
        ' {99,96,195} gives 1 at the second byte, while {99} against {99,96} gives 0.
        Dim x As Integer
        Dim answer As Integer = -1
        Dim maxlen As Integer
        ' maxlen is the shorter length, so an empty array skips the loop and gives 0.
        If list.Length >= value.Length Then maxlen = value.Length
        If value.Length > list.Length Then maxlen = list.Length
        For x = 0 To maxlen - 1
            If list(x) > value(x) Then
                answer = 1 : Return answer
            ElseIf list(x) < value(x) Then
                answer = -1 : Return answer
            End If
        Next
        answer = 0
        Return answer

    End Function
    ''' <summary>
    ''' Moves the list to the entry the text in TextBox41 leads to. Text past the last first
    ''' character goes to EndPos, empty text returns to the first line, and any other text runs a
    ''' binary search over the file's bytes before drawing from the record found.
    ''' </summary>
    Function TextString4()
        Dim FillerI2 As Integer
        Dim FillerByte() As Byte
        Dim FillerB1 As Integer ' For begin location
        Dim FillerB2 As Integer ' For begin location
        Dim FillerE1 As Integer ' For end location
        Dim FillerSL As Integer ' For stream length
        Dim FillerI1 As Integer ' Loop variables
        Dim FillerI3 As Integer ' Loop variables
        Dim FillerI4 As Integer ' Text String Length
        Dim FillerS4 As String ' Temp string variable
        Dim FillerS5 As String ' Temp string variable
        Dim FillerS12 As String
        Dim FillerByte2 As Byte() = New Byte(1) {}
        Dim FillerByte3 As Byte() = New Byte(1) {}
        Dim FillerByte4 As Byte() = New Byte(1) {}
        ' Only the first byte of each encoding is used: CR ends a line in the forward scan, and LF
        ' marks the byte before a line in the backward scan.
        FillerByte2 = System.Text.Encoding.UTF8.GetBytes(ChrW(13))
        FillerByte3 = System.Text.Encoding.UTF8.GetBytes(ChrW(10))
        Dim FillerByte5 As Byte() = New Byte(1) {}
        Dim FillerI5 As Integer
        FillerSL = 0
        ' Unregistered use past NoRegDate cuts the search text to two characters. GotNo1 is raised
        ' around the change so that TextBox41_TextChanged does not call this function again.
        If NoReg = 1 And Now.Date > NoRegDate Then
            If Me.TextBox41.Text.Length > 2 Then
                GotNo1 = 1
                Me.TextBox41.Text = Me.TextBox41.Text.Substring(0, 2)
                GotNo1 = 0
            End If
        End If
        If Me.TextBox41.Text.Length > 0 Then
            FillerSL = AscW(Me.TextBox41.Text.Substring(0, 1))
        End If
        ' The test is on character codes. If the last entry starts with "m", typing "p" goes
        ' straight to EndPos.
        If FillerSL > Pcom1 Then
            Call EndPos()
        Else
            If Me.TextBox41.Text = "" Then
                ' File Open for reading
                sr23.Close()
                sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                SelectedRow = 0
                Count = 0
                DgId1 = 3
                ' With no records, the first line is neither read nor drawn.
                If BottomRecord > 0 Then
                    Countd1 = 0
                    FillerSeq = sr23.ReadLine.ToString ' Read line of text file
                    Call InitDraw31()
                End If
            Else
                ' File Open for reading
                sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                FillerSL = sr23.BaseStream.Length
                FillerS5 = Me.TextBox41.Text.ToLower
                FillerS12 = FillerS5
                ' The key is the lowered text with its last character moved down one code and
                ' followed by three "ÿ", so it sorts after lines starting with that lowered form
                ' and before lines starting with the text. Example: "ca" becomes "c`ÿÿÿ", because
                ' "a" is 97 and 96 is "`".
                If FillerS5.Length > 1 Then
                    FillerS4 = FillerS5.Substring(FillerS5.Length - 1, 1)
                    FillerI3 = AscW(FillerS4) - 1
                    FillerS5 = FillerS5.Substring(0, FillerS5.Length - 1) + ChrW(FillerI3) + "ÿ" + "ÿ" + "ÿ"
                Else
                    FillerI3 = AscW(FillerS5) - 1
                    FillerS5 = ChrW(FillerI3) + "ÿ" + "ÿ" + "ÿ"
                End If
                ' The key is compared as UTF-8 bytes, in which each "ÿ" takes two bytes.
                FillerI4 = System.Text.Encoding.UTF8.GetBytes(FillerS5).Length
                ReDim FillerByte5(FillerI4)
                FillerByte5 = System.Text.Encoding.UTF8.GetBytes(FillerS5)
                FillerI4 = FillerS5.Length
                FillerS4 = FillerS5
                FillerB2 = 0
                FillerI2 = 0
                FillerI5 = 0
                FillerB1 = 0
                ' FillerB2 and FillerE1 bound the search in byte offsets. FillerE1 moves down to a
                ' midpoint whose line sorts after the key, FillerB2 moves up to any other
                ' midpoint, and the loop runs until they are one byte apart.
                FillerE1 = sr23.BaseStream.Length
                ' search for record
                Do
                    FillerI3 = Fix((FillerB2 + FillerE1) / 2)
                    FillerI1 = 0
                    FillerI1 = 0
                    FillerI2 = 0
                    ' Walks back from the midpoint to the LF before its line. If none is found
                    ' down to byte 3, the loop leaves FillerI1 at 2, so the line starts at byte 3.
                    For FillerI1 = FillerI3 To 3 Step -1
                        sr23.BaseStream.Seek(FillerI1, SeekOrigin.Begin)
                        FillerByte4(0) = sr23.BaseStream.ReadByte
                        If FillerByte4(0) = FillerByte3(0) Then Exit For
                    Next
                    ' Walks forward to the CR that ends the line. Without one, FillerI2 ends at
                    ' the stream length.
                    For FillerI2 = FillerI3 To FillerSL - 1
                        sr23.BaseStream.Seek(FillerI2, SeekOrigin.Begin)
                        FillerByte4(0) = sr23.BaseStream.ReadByte
                        If FillerByte4(0) = FillerByte2(0) Then
                            Exit For
                        End If
                    Next
                    ' ReDim gives FillerI4 + 1 bytes but only FillerI4 are read, so the array ends
                    ' in a zero byte. That zero makes a line that is a prefix of the key compare
                    ' as smaller. Example: "c" read as {99,0} against the key {99,96,...} gives
                    ' -1.
                    FillerI4 = FillerI2 - FillerI1 - 1
                    ReDim FillerByte(FillerI4)
                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Seek(FillerI1 + 1, SeekOrigin.Begin)
                    sr23.BaseStream.Read(FillerByte, 0, FillerI4)
                    FillerS4 = System.Text.Encoding.UTF8.GetString(FillerByte, 0, FillerI4)
                    FillerI5 = FindCompare(FillerByte, FillerByte5)
                    If FillerI5 = 1 Then
                        FillerE1 = FillerI3
                    Else
                        FillerB2 = FillerI3
                    End If
                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                Loop While FillerB2 + 1 < FillerE1
                sr23.Close()
                sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                ' Unless the last midpoint lies within two bytes of the end, the line from the
                ' last pass is compared again. If it sorts before the key, the next line is shown,
                ' starting two bytes past the CR. Otherwise this line is shown.
                If FillerI3 + 2 < sr23.BaseStream.Length Then
                    FillerI4 = FillerI2 - FillerI1 - 1
                    ReDim FillerByte(FillerI4)
                    sr23.Close()
                    sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                    sr23.BaseStream.Seek(FillerI1 + 1, SeekOrigin.Begin)
                    sr23.BaseStream.Read(FillerByte, 0, FillerI4)
                    FillerI5 = FindCompare(FillerByte, FillerByte5)
                    If FillerI5 = -1 Then
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Position = FillerI2 + 2
                        DgId1 = FillerI2 + 2
                        FillerS4 = sr23.ReadLine.ToString ' Read line of text file
                        FillerSeq = FillerS4
                    Else
                        sr23.Close()
                        sr23 = New System.IO.StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
                        sr23.BaseStream.Position = FillerI1 + 1
                        DgId1 = FillerI1 + 1
                        FillerS4 = sr23.ReadLine.ToString ' Read line of text file
                        FillerSeq = FillerS4
                    End If
                Else
                    ' Near the end, the last line that ReadS33 found at LGrid1 is used.
                    sr23.BaseStream.Position = LGrid1
                    DgId1 = LGrid1
                    FillerS4 = sr23.ReadLine.ToString ' Read line of text file
                    FillerSeq = FillerS4
                    FillerS12 = FillerS4.Substring(0, FillerS4.IndexOf("  "))
                End If
                FillerB1 = FillerS4.IndexOf("  ") + 3
                FillerE1 = FillerS4.IndexOf("=")
                FillerS5 = FillerS4.Substring(FillerB1, FillerE1 - FillerB1)
                FillerS5 = Trim(FillerS5)
                ' The number field is parsed as in ReadS33. Countd1 is kept in FillerI3 across
                ' HexCompute and restored, while DataSeqNo takes the record number.
                FillerI3 = Countd1
                Countd1 = 0
                If FillerS5 = "" Then
                Else
                    HexCompute(FillerS5)
                End If
                DataSeqNo = Countd1
                Countd1 = FillerI3
                SelectedRow = 0
                Count = 0
                ' Determine Position in file
                Count = DataSeqNo - 1
                ' The top row is clamped so the screen never scrolls past the last record nor above
                ' the first, and SelectedRow marks the row within the screen. Example: BottomRecord
                ' 100 and record 98 give Count 97, top 94, SelectedRow 3.
                If Count < BottomRecord - 6 Then
                    Countd1 = Count
                Else
                    Countd1 = Math.Max(BottomRecord - 6, 0)
                    If Count > Countd1 Then
                        SelectedRow = Count - Countd1
                    End If
                    ' BeInitDraw31 runs only when the top row is clamped at the bottom, before
                    ' InitDraw31 draws from Countd1.
                    Call BeInitDraw31()
                End If
                Call InitDraw31()
            End If
        End If

    End Function

    ''' <summary>
    ''' Focusing the text box closes the history list.
    ''' </summary>
    Private Sub TextBox41_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox41.GotFocus
        Me.ListBox1.Visible = False
        Label17.Visible = True
    End Sub


    ''' <summary>
    ''' Searches on every edit unless GotNo1 is nonzero, which happens while the code changes the
    ''' text itself or while a .dtc file is open.
    ''' </summary>
    Private Sub TextBox41_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox41.TextChanged
        If GotNo1 = 0 Then
            Call TextString4()
        End If

    End Sub

    ''' <summary>
    ''' The history entry goes into the box while GotNo1 = 1, so selecting it does not start a
    ''' search.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        GotNo1 = 1
        Me.TextBox41.Text = ListBox1.SelectedItem
        GotNo1 = 0
        Me.ListBox1.Visible = False
    End Sub

    ''' <summary>
    ''' Puts the text in TextBox41 at the front of the history line, creating the file with a header
    ''' line first if it is missing. Empty text leaves the file as it is.
    ''' </summary>
    Function WriteComText()
        Dim sw As System.IO.StreamWriter
        Dim FillerS As String
        FillerS = Me.TextBox41.Text
        If System.IO.File.Exists(OpenDataDir & "DalderixDicSearchtext.txt") = False Then
            sw = New System.IO.StreamWriter(OpenDataDir & "DalderixDicSearchtext.txt", False, System.Text.Encoding.UTF8)
            sw.WriteLine("SearchText" & "," & "Condition" & ",")
            sw.Close()
        End If
        If FillerS = "" Then
        Else
            FillerS = Trim(FillerS) + ","
            ' Only the first line is read and kept. It is read with the system default encoding
            ' but written back as UTF-8.
            Dim sr As New StreamReader(OpenDataDir & "DalderixDicSearchtext.txt", System.Text.Encoding.Default) ' File Open for reading
            Filler = sr.ReadLine.ToString
            sr.Close()
            System.IO.File.Delete(OpenDataDir & "DalderixDicSearchtext.txt")
            ' Any earlier copy of the text is removed, then the text is put in front, so the list
            ' runs from the most recent search and holds no duplicates. The commas on both sides
            ' keep "at" from being cut out of "cat".
            Filler = ("," & Filler).Replace("," & FillerS, ",").Substring(1)
            ' Example: history "dog,cat," with text "cat" gives ",dog,cat,", then ",dog,", then
            ' "dog,", and finally "cat,dog,".
            Filler = FillerS + Filler
            sw = New System.IO.StreamWriter(OpenDataDir & "DalderixDicSearchtext.txt", False, System.Text.Encoding.UTF8)
            sw.WriteLine(Filler)
            sw.Close()
        End If
    End Function

    ''' <summary>
    ''' Lists the history line in ListBox1, one item for each piece that ends in a comma. Empty
    ''' pieces between two commas are skipped, and any text after the last comma is not listed.
    ''' Example: "cat,dog," gives cat and dog.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If System.IO.File.Exists(OpenDataDir & "DalderixDicSearchtext.txt") = False Then
            Dim sw As System.IO.StreamWriter
            sw = New System.IO.StreamWriter(OpenDataDir & "DalderixDicSearchtext.txt", False, System.Text.Encoding.UTF8)
            sw.WriteLine("SearchText" & "," & "Condition" & ",")
            sw.Close()
        End If
        If System.IO.File.Exists(OpenDataDir & "DalderixDicSearchtext.txt") Then
            Dim sr As New StreamReader(OpenDataDir & "DalderixDicSearchtext.txt", System.Text.Encoding.Default) ' File Open for reading
            Filler = sr.ReadLine.ToString
            sr.Close()
            Me.ListBox1.Items.Clear()
            Dim FillerL As Integer
            Dim FillerL4 As Integer
            FillerL = Filler.IndexOf(",")
            If FillerL >= 0 Then
                FillerL4 = 0
                Do
                    FillerL = Filler.IndexOf(",", FillerL4)
                    If FillerL >= 0 Then
                        If FillerL > FillerL4 Then
                            Me.ListBox1.Items.Add(Filler.Substring(FillerL4, FillerL - FillerL4))
                        End If
                        FillerL4 = FillerL + 1
                    End If
                Loop While FillerL >= 0
            End If
            Me.ListBox1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Loads the dictionary for Eclo111 = 1. It clears DirS0 and PhraseSaveFile, sets menu and
    ''' label texts through FillerSeqNoAdd, selects the file and calls ReadS33.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        DirS0 = ""
        PhraseSaveFile = ""
        Eclo111 = 1

        ShowWaitCursor()
        Dim Fillerx1 As String
        ' One text is shared by the three Menu items and another by the four Done items.
        Fillerx1 = FillerSeqNoAdd("Menu", ThisYear)
        MenuItem6.Text = Fillerx1
        MenuItem19.Text = Fillerx1
        MenuItem461.Text = Fillerx1
        Fillerx1 = FillerSeqNoAdd("Done", ThisYear)
        MenuItem46.Text = Fillerx1
        MenuItem4.Text = Fillerx1
        MenuItem31.Text = Fillerx1
        MenuItem16.Text = Fillerx1
        MenuItem11.Text = FillerSeqNoAdd("Open Phrase file", ThisYear)
        MenuItem14.Text = FillerSeqNoAdd("Save to phrase file", ThisYear)
        MenuItem49.Text = FillerSeqNoAdd("Save to phrase file", ThisYear)
        MenuItem51.Text = FillerSeqNoAdd("Save all to phrase", ThisYear)
        MenuItem226.Text = FillerSeqNoAdd("Copy", ThisYear)
        MenuItem227.Text = FillerSeqNoAdd("Paste", ThisYear)
        MenuItem12.Text = FillerSeqNoAdd("Clear text", ThisYear)
        MenuItem44.Text = FillerSeqNoAdd("Search(results list)", ThisYear)
        MenuItem20.Text = FillerSeqNoAdd("Open Phrase file", ThisYear)
        MenuItem26.Text = FillerSeqNoAdd("Phrase entry mode", ThisYear)
        MenuItem35.Text = FillerSeqNoAdd("Back", ThisYear)
        MenuItem36.Text = FillerSeqNoAdd("Delete", ThisYear)
        Label8.Text = FillerSeqNoAdd("Create new file(new name)", ThisYear)
        Label2.Text = FillerSeqNoAdd("File", ThisYear)
        EClo3 = 0
        InCode = 3
        ' Eclo111 was set just above, so here only the first branch runs.
        If Eclo111 = 1 Then
            OpenTextDir1 = OpenDataDir & "E-SDalderixDic.dtb"
        Else
            OpenTextDir1 = OpenDataDir & "S-EDalderixDic.dtb"
        End If
        Call ReadS33()
    End Sub


    ''' <summary>
    ''' Same steps as MenuItem7_Click, except that Eclo111 = 2 selects the other dictionary file.
    ''' </summary>
    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        DirS0 = ""
        PhraseSaveFile = ""
        Eclo111 = 2

        ShowWaitCursor()
        Dim Fillerx1 As String
        Fillerx1 = FillerSeqNoAdd("Menu", ThisYear)
        MenuItem6.Text = Fillerx1
        MenuItem19.Text = Fillerx1
        MenuItem461.Text = Fillerx1
        Fillerx1 = FillerSeqNoAdd("Done", ThisYear)
        MenuItem46.Text = Fillerx1
        MenuItem4.Text = Fillerx1
        MenuItem31.Text = Fillerx1
        MenuItem16.Text = Fillerx1
        MenuItem11.Text = FillerSeqNoAdd("Open Phrase file", ThisYear)
        MenuItem14.Text = FillerSeqNoAdd("Save to phrase file", ThisYear)
        MenuItem49.Text = FillerSeqNoAdd("Save to phrase file", ThisYear)
        MenuItem51.Text = FillerSeqNoAdd("Save all to phrase", ThisYear)
        MenuItem226.Text = FillerSeqNoAdd("Copy", ThisYear)
        MenuItem227.Text = FillerSeqNoAdd("Paste", ThisYear)
        MenuItem12.Text = FillerSeqNoAdd("Clear text", ThisYear)
        MenuItem44.Text = FillerSeqNoAdd("Search(results list)", ThisYear)
        MenuItem20.Text = FillerSeqNoAdd("Open Phrase file", ThisYear)
        MenuItem26.Text = FillerSeqNoAdd("Phrase entry mode", ThisYear)
        MenuItem35.Text = FillerSeqNoAdd("Back", ThisYear)
        MenuItem36.Text = FillerSeqNoAdd("Delete", ThisYear)
        Label8.Text = FillerSeqNoAdd("Create new file(new name)", ThisYear)
        Label2.Text = FillerSeqNoAdd("File", ThisYear)
        EClo3 = 0
        InCode = 3
        If Eclo111 = 1 Then
            OpenTextDir1 = OpenDataDir & "E-SDalderixDic.dtb"
        Else
            OpenTextDir1 = OpenDataDir & "S-EDalderixDic.dtb"
        End If
        Call ReadS33()
    End Sub

    ''' <summary>
    ''' After NoRegDate, an unregistered copy only shows the message. Otherwise each click shows a
    ''' new SmartCalculate form.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        If NoReg = 1 And Now.Date > NoRegDate Then
            Filler = FillerSeqNoAdd("Only run in registered mode", ThisYear)
            MsgBox(Filler, , Smes1)
        Else
            Dim FillerS0 As New SmartCalculate
            FillerS0.Show()
        End If
    End Sub

    ' Draw the letter keypad picture
    Public Function MakeBitmap1(ByVal color As System.Drawing.Color, ByVal width As Integer, ByVal height As Integer) As System.Drawing.Bitmap
        Dim BlackPen As System.Drawing.Pen
        Dim BlackBrush As System.Drawing.SolidBrush
        Dim KeyFont As Object
        Dim Gr As System.Drawing.Graphics
        Dim KeyNo, KeyWidth, OffsetY, RedY As Int16
        ' The picture is sized to PictureBox3 rather than to the width and height arguments, and
        ' holds two rows of 14 keys, each 17 pixels wide.
        Dim FillerBmp As New System.Drawing.Bitmap(PictureBox3.Width, PictureBox3.Height)
        Gr = System.Drawing.Graphics.FromImage(FillerBmp)
        KeyFont = New System.Drawing.Font("Arail", 12, System.Drawing.FontStyle.Regular)
        BlackBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        BlackPen = New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim RedPen As New System.Drawing.Pen(System.Drawing.Color.Red)
        Gr.FillRectangle(New System.Drawing.SolidBrush(System.Drawing.Color.White), 0, 0, PictureBox3.Width, PictureBox3.Height)
        ' Tab5 = 0 gives green keys with a yellow fourteenth column starting at x 221. Other
        ' values swap the two colors.
        If Tab5 = 0 Then
            Gr.FillRectangle(New System.Drawing.SolidBrush(System.Drawing.Color.LawnGreen), 0, 0, PictureBox3.Width, PictureBox3.Height)
            Gr.FillRectangle(New System.Drawing.SolidBrush(System.Drawing.Color.Yellow), 221, 0, 17, PictureBox3.Height)
        Else
            Gr.FillRectangle(New System.Drawing.SolidBrush(System.Drawing.Color.Yellow), 0, 0, PictureBox3.Width, PictureBox3.Height)
            Gr.FillRectangle(New System.Drawing.SolidBrush(System.Drawing.Color.LawnGreen), 221, 0, 17, PictureBox3.Height)
        End If
        ' A middle line splits the two rows, and lines every 17 pixels from 17 to 238 separate the
        ' keys.
        Gr.DrawLine(BlackPen, 0, CInt(PictureBox3.Height / 2), PictureBox3.Width, CInt(PictureBox3.Height / 2))
        KeyWidth = 17
        ' Key separator lines
        For KeyNo = 1 To 14
            Gr.DrawLine(BlackPen, KeyNo * KeyWidth, 0, KeyNo * KeyWidth, PictureBox3.Height)
        Next
        ' A small red rectangle and a fan of red lines from (225, 8) to x 235, y 4 to 12 mark the
        ' fourteenth top key, whose letter is a space in both sets.
        Gr.FillRectangle(New System.Drawing.SolidBrush(System.Drawing.Color.Red), 230, 6, 5, 4)
        For RedY = 4 To 12
            Gr.DrawLine(RedPen, 225, 8, 235, RedY)
        Next
        Gr.DrawRectangle(BlackPen, 0, 0, PictureBox3.Width - 1, PictureBox3.Height - 1)
        Dim KeyLetters As String = "ÀÁÂÃÄÆÇÈÉÊËÌÍÎÏÑÒÓÔÕÖÙÚÛÜ"
        ' Each set holds 28 characters: indexes 0 to 13 go on the top row and 14 to 27 on the
        ' bottom row.
        If Tab5 = 0 Then
            KeyLetters = "ABCDEFGHIJKLM NOPQRSTUVWXYZÄ"
            OffsetY = -1
        Else
            KeyLetters = "ÀÁÂÃÄÆÇÈÉÊËÌÍ ÎÏÑÒÓÔÕÖÙÚÛÜ¿A"
            OffsetY = 1
        End If
        KeyLetters = KeyLetters.ToLower
        ' Top row of letters
        For KeyNo = 0 To 13
            Gr.DrawString(KeyLetters.Substring(KeyNo, 1), KeyFont, BlackBrush, KeyNo * KeyWidth + 3, 1)
        Next
        ' Bottom row of letters
        For KeyNo = 0 To 13
            ' OffsetY moves the bottom row up one pixel for the plain set and down one for the
            ' accented set. The last key is moved up in both.
            If KeyNo = 13 Then
                OffsetY = -1
            End If
            Gr.DrawString(KeyLetters.Substring(KeyNo + 14, 1), KeyFont, BlackBrush, KeyNo * KeyWidth + 3, PictureBox3.Height / 2 + OffsetY)
        Next
        ' The drawing objects are disposed here, and the bitmap goes to the caller.
        Gr.Dispose()
        KeyFont.Dispose() : BlackBrush.Dispose() : BlackPen.Dispose() : RedPen.Dispose()
        Return FillerBmp
    End Function
End Class

' Holds program-wide state: data directory paths, numbered flags, working bitmaps, layout sizes
' and the DisPlayNo text array. It also provides a lookup in a UTF-8 translation file and two
' cursor helpers. DataDrawinventory1 reads DisPlayNo, Bmp2, WideNO, SubWideNO, EClo3 and
' OpenDataDir, and FillerSeqNoAdd rewrites OpenDataDir on every lookup it runs.
Option Explicit On 
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Data
Imports System.IO
Imports OpenNETCF.Drawing.Imaging
Imports OpenNETCF.Runtime.InteropServices
Module Module1
    Public RegistOk As Int16 = 0
    Public OverSeqno As String = ""
    Public OpenDataDir As String
    Public OpenDataDirName As String
    Public RunAblumMsg As String
    Public RunMailFolder As String
    Public NoRegDate As Date = Now.Date
    Public TimeSub As Double
    Public RunDataDir As String
    Public RunDataDirJpg As String
    Public RunDataDirXML As String
    Public RunDataDirXMLJpg As String
    Public RunDataDirCustJpg As String
    Public RunDataDirProductJpg As String
    Public RunDataDirTemp As String
    Public OpenTextDir As String
    Public OpenTextDir1 As String
    Public RunDataDictory As String
    Public RunDataDictoryJPG As String
    Public ClipBoardStr As String
    Public ClipBoardStr1 As String
    Public EClo As Int16
    Public EClo1 As Int16
    Public EClo2 As Int16
    ''' <summary>
    ''' One-shot flag for the third-column clear in DataDrawinventory1; 0 means the column is
    ''' cleared on the next construction.
    ''' </summary>
    Public EClo3 As Int16
    Public EClo4 As Int16
    Public EClo5 As Int16
    Public EClo6 As Int16
    Public ThisYear As String
    Public Smes1 As String
    Public CountFirstDataName As String
    Public CustomerDataName As String
    Public ProductDataName As String
    Public PhraseDataName As String
    Public NotesDataName As String
    Public Sbox1 As String
    Public LisenNo1 As Int16
    Public LCan1 As Int16
    Public Combox1Sel As Int16
    Public PaperSet As String
    Public CountTitleName As String
    Public RegistDate As Date
    Public NoReg As Int16
    Public StartSeqNo As Int16 = 0
    Public ColS1 As String
    Public RowS1 As String
    Public SemS1 As String
    Public Bmp1 As Bitmap
    Public Bmp2 As Bitmap
    Public Bmp3 As Bitmap
    Public MrOn1 As Int16
    Public MrOn2 As Int16
    Public MrOn3 As Int16
    Public MrOn4 As Int16
    Public OverSeqGameNo As Int16 = 24
    Public QuantityNO As Int16 = 25
    ''' <summary>
    ''' Width of the first white fill in DataDrawinventory1, and the X step in setLocation, where it
    ''' is always multiplied by 0.
    ''' </summary>
    Public WideNO As Int16 = 35
    ''' <summary>
    ''' Vertical step per slot in setLocation.
    ''' </summary>
    Public SubWideNO As Int16 = 33
    Public LineNo As Int16 = 5
    ''' <summary>
    ''' Has 101 entries, indices 0 to 100. Each entry is a string of "~"-terminated fields read by
    ''' DataDrawinventory1, and unassigned entries are Nothing.
    ''' </summary>
    Public DisPlayNo(100) As String
    Public EColor1 As Int16
	Public Const EM_SETINPUTMODE As Integer = &HDE
    Public Const EIM_SPELL As Integer = &H0
    Public Const EIM_AMBIG As Integer = &H1
    Public Const EIM_NUMBERS As Integer = &H2
    
    ''' <summary>
    ''' Finds SeqNoS in E-MulTranslate.txt and returns the text just before SeqNoL on that line; it
    ''' returns SeqNoS unchanged when SeqNoL is Nothing or nothing matches. For the line
    ''' "#apple~Apfel(G)~manzana(S)~" with SeqNoS "Apple" and SeqNoL "(S)", the result is "manzana",
    ''' the text between "(S)" and the "~" before it.
    ''' </summary>
    Public Function FillerSeqNoAdd(ByVal SeqNoS As String, ByVal SeqNoL As String) As String
        Dim sr As StreamReader
		Dim stringSequence() As Byte
		Dim TemEndCount As Integer
		Dim EndTemp As Integer
		Dim Temp3 As Integer
		Dim Temp4 As Integer
		Dim Temp5 As Integer
		Dim TempS As String
		Dim TempL As String
		Dim TempStringL As String
		Dim EndTemp1 As Integer
		Dim Temp61 As Integer
		Dim EndTemp11 As Integer
		Dim TemEndCount11 As Integer
		Dim LinePos As Integer
		
		
		
		If SeqNoL Is Nothing Then
			FillerSeqNoAdd = SeqNoS
		Else
			Dim Enter2(1) As Byte
			Enter2 = System.Text.Encoding.UTF8.GetBytes(vbLf)
            Dim Enter3(1) As Byte
			
			Dim sBaseDirectorys As String
            
			
			sBaseDirectorys = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
			' Sets OpenDataDir to the assembly's CodeBase up to and including its last backslash.
			OpenDataDir = sBaseDirectorys.Substring(0, sBaseDirectorys.LastIndexOf("\") + 1)
			TempL = SeqNoS.ToLower
			
			' The key is the lowercased SeqNoS between "#" and "~", matched as UTF-8 bytes, so
			' keys in the file must be lowercase to match.
			TempStringL = "#" & TempL & "~"
			TempL = OpenDataDir & "E-MulTranslate.txt"
			
			EndTemp = System.Text.Encoding.UTF8.GetBytes(TempStringL).Length
			Dim stringSequence1(EndTemp) As Byte
			stringSequence1 = System.Text.Encoding.UTF8.GetBytes(TempStringL)
			
			ReDim stringSequence(100001)
			
			Temp4 = 0
			sr = New StreamReader(TempL, System.Text.Encoding.UTF8)
			Temp4 = sr.BaseStream.Length
			
			sr.Close()
			sr = New StreamReader(TempL, System.Text.Encoding.UTF8)
			' Scanning starts at byte offset 3, past the first three bytes of the file.
			Temp5 = 3
			Temp3 = 0
			' Each pass reads 100000 bytes and then advances by 100000 minus the key length plus
			' 1. Consecutive windows therefore overlap by the key length minus 1, so a key split
			' across two reads is still found; a 10-byte key advances 99991 bytes.
			EndTemp = 100000 - System.Text.Encoding.UTF8.GetBytes(TempStringL).Length + 1
			Do
				sr.BaseStream.Seek(Temp5, SeekOrigin.Begin)
				sr.BaseStream.Read(stringSequence, 0, 100000)
				TemEndCount = 0
				Temp61 = 0
				' Finds the first byte equal to the key's first byte; with none, TemEndCount ends
				' at 100001 and the comparison loop is skipped.
				Do
					If stringSequence(Temp61) = stringSequence1(0) Then
						Exit Do
					End If
					Temp61 = Temp61 + 1
				Loop Until (Temp61 > 100000)
				TemEndCount = Temp61
                Do While TemEndCount <= 100000
                    TemEndCount11 = 0
                    For EndTemp11 = 0 To stringSequence1.Length - 1
                        If stringSequence1(EndTemp11) <> stringSequence(TemEndCount + EndTemp11) Then Exit For
                        TemEndCount11 = TemEndCount11 + 1
                    Next

                    If TemEndCount11 = stringSequence1.Length Then
                        ' Rejects a match whose absolute offset lies past the end of the file,
                        ' which can come from bytes an earlier, fuller read left in the buffer.
                        If Temp5 + TemEndCount < Temp4 Then
                            Temp3 = Temp5 + TemEndCount - 1
                            sr.Close()
                            sr = New StreamReader(TempL, System.Text.Encoding.UTF8)
                            ' Walks back from the byte before the match to the preceding line
                            ' feed. If there is none, the loop leaves LinePos at 2, so reading
                            ' starts at byte 3.
                            For LinePos = Temp3 To 3 Step -1
                                sr.BaseStream.Seek(LinePos, SeekOrigin.Begin)
                                Enter3(0) = CType(sr.BaseStream.ReadByte(), Byte)
                                If Enter3(0) = Enter2(0) Then Exit For
                            Next

                            sr.Close()
                            sr = New StreamReader(TempL, System.Text.Encoding.UTF8)
                            sr.BaseStream.Position = LinePos + 1

                            TempS = sr.ReadLine.ToString
                            EndTemp = TempS.IndexOf(SeqNoL)
                            ' SeqNoL must occur after index 0 and have a "~" somewhere before it;
                            ' otherwise SeqNoS is returned.
                            If EndTemp > 0 Then
                                EndTemp1 = TempS.LastIndexOf("~", EndTemp)
                                If EndTemp1 > 0 Then
                                    TempS = TempS.Substring(EndTemp1 + 1, EndTemp - EndTemp1 - 1)
                                    sr.Close()
                                    FillerSeqNoAdd = TempS
                                Else
                                    sr.Close()
                                    FillerSeqNoAdd = SeqNoS
                                End If
                            Else
                                sr.Close()
                                FillerSeqNoAdd = SeqNoS
                            End If

                            Exit Function
                        End If

                    Else
                        ' After a partial match, resumes the scan at the next byte equal to the
                        ' key's first byte.
                        Dim InTemp1 As Integer = TemEndCount + 1
                        For Temp61 = InTemp1 To 100000
                            If stringSequence(Temp61) = stringSequence1(0) Then Exit For
                        Next
                        TemEndCount = Temp61
                    End If
                Loop
                Temp5 = Temp5 + EndTemp
            Loop Until (Temp5 >= Temp4)
            sr.Close()
            Erase stringSequence
            FillerSeqNoAdd = SeqNoS
        End If
    End Function
	''' <summary>
	''' Shows the wait cursor; ShowWaitCursor1 restores the default cursor and hides it.
	''' </summary>
	Public sub ShowWaitCursor()
        Cursor.Current = Cursors.WaitCursor
        cursor.Show()
    End Sub

    Public Sub ShowWaitCursor1()
        Cursor.Current = Cursors.Default
        cursor.Hide()
    End Sub
End module

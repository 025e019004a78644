Imports System.IO.StreamReader
Imports System.Text

Imports System.IO
Imports OpenNETCF
Imports OpenNETCF.IO
Imports System.Threading

Partial Public Class smartesalemain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Returns a new bitmap sized to PictureBox1, not to the width and height arguments. The
    ''' graphics context opened on it is disposed before the bitmap is handed back, and the caller
    ''' owns the bitmap.
    ''' </summary>
    Public Function MakeBitmap(ByVal color As Color, ByVal width As Integer, ByVal height As Integer) As Bitmap
        Dim bmp As New Bitmap(Me.PictureBox1.Width, Me.PictureBox1.Height)

        Dim g As Graphics = Graphics.FromImage(bmp)
        Try
        Catch ex As Exception
            Filler = FillerSeqNoAdd("Image file not found", ThisYear)
            MsgBox(Filler, , SemS1)
        End Try
        g.Dispose()
        MakeBitmap = bmp

    End Function
    ''' <summary>
    ''' Builds a code string from Wte1 and marks the copy as unregistered with a past end date. It
    ''' then shows a Yes/No message and holds the caller in a loop that keeps the form responsive.
    ''' </summary>
    Public Function ReadNoCheck(ByVal Dt1 As Short, ByVal Dt2 As Short)
        Dim Ki(20) As String

        Dim Ma As Integer

        For M0 As Integer = 0 To 20
            Ki(M0) = ""
        Next

        Ma = 8

        ' Wte1 must hold at least ten characters, or Substring throws. Its characters 0 to 9 go
        ' into slots 6 to 15 in a fixed order.
        Ki(6) = Wte1.Substring(0, 1)
        Ki(7) = Wte1.Substring(2, 1)
        Ki(8) = Wte1.Substring(7, 1)

        Ki(9) = Wte1.Substring(5, 1)
        Ki(10) = Wte1.Substring(1, 1)
        Ki(11) = Wte1.Substring(3, 1)
        Ki(12) = Wte1.Substring(4, 1)
        Ki(13) = Wte1.Substring(8, 1)
        Ki(14) = Wte1.Substring(6, 1)
        Ki(15) = Wte1.Substring(9, 1)

        ' Ma is an Integer, so these slots receive the text "8".
        Ki(3) = Ma
        Ki(4) = Ma
        Ki(5) = "6"

        Dim RegCode As String, Stf1 As String

        RegCode = ""

        ' Empty slots are skipped, so RegCode is "886" followed by the ten reordered characters.
        ' For Wte1 = "0123456789" it becomes "8860275134869".
        For M1 As Integer = 0 To 20
            If Ki(M1) <> "" Then
                RegCode = RegCode & Ki(M1)
            End If
        Next

        ' With NoReg = 1 and this past date, the title checks in the panel-closing and Activated
        ' handlers treat the copy as expired.
        NoRegDate = CDate("2000/1/1")
        NoReg = 1

        Stf1 = Ws1 + " " + Ws2 + Ws3 + Ws4 + " " + Label7.Text

        MsgBox(Stf1, 4, "Warning")

        ' The loop runs 510 times with a 500 ms sleep each, blocking for about 255 seconds.
        ' DoEvents lets the form keep painting and handling input meanwhile.
        For ml As Integer = 1 To 510
            Thread.Sleep(500)
            System.Windows.Forms.Application.DoEvents()
        Next

    End Function

#End Region

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Opens the registration panel at the form's top-left corner and switches to MainMenu2.
    ''' Captions are localized for the current language code in ThisYear.
    ''' </summary>
    Private Sub MenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem25.Click

        Label9.Text = "If You want to purchase Please contact me at my E-mail."
        Label7.Text = "sales@vendor.example"
        MenuItem10.Text = FillerSeqNoAdd("Done", ThisYear)
        MenuItem28.Text = FillerSeqNoAdd("Submit", ThisYear)

        Dim myPoint5 As New Point
        myPoint5.X = 0
        myPoint5.Y = 0
        Panel1.Location = myPoint5
        Panel1.Visible = True
        Menu = MainMenu2

        TextBox15.Focus()

    End Sub

    ''' <summary>
    ''' Closes the registration panel and recomputes the title. The title changes only when RegistOk
    ''' = 1. An unregistered copy past NoRegDate shows Expired. One within the seven days up to
    ''' NoRegDate shows the remaining days, so NoRegDate three days ahead gives "3/7" and the last
    ''' day gives "0/7". A registered copy past NoRegDate also shows Expired.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        Panel1.Visible = False
        Me.Text = "Dalderix Dictionary"
        If RegistOk = 1 Then
            If NoReg = 1 And Date.Now.Date > NoRegDate Then
                Filler = FillerSeqNoAdd("Expired", ThisYear)
                Me.Text = Filler
            End If
            Tdate1 = DateAdd(DateInterval.Day, -7, NoRegDate)
            If NoReg = 1 And Date.Now.Date >= Tdate1 Then
                If Date.Now.Date <= NoRegDate Then
                    Dim D1 As Integer

                    D1 = DateDiff(DateInterval.Day, Date.Now.Date, NoRegDate)
                    Filler = FillerSeqNoAdd("Trail", ThisYear)
                    Me.Text = Filler & " " & D1 & "/7"

                End If
            End If
            If NoReg = 0 And Date.Now.Date > NoRegDate Then
                Filler = FillerSeqNoAdd("Expired", ThisYear)
                Me.Text = Filler
            End If
        End If
        Menu = MainMenu1

    End Sub

    ''' <summary>
    ''' Validates the 20-digit key typed in TextBox15. In order it checks for digits only, the
    ''' length, and reuse of OverSeqno. It then rebuilds a scrambled 12-digit id, a 6-digit packed
    ''' date and a shift digit from fixed key positions. The date must parse and lie within 40000
    ''' days. The unshifted id must equal RegId. Only then are the key and today's date written to
    ''' the registry and the application closed.
    ''' </summary>
    Private Sub MenuItem28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem28.Click

        Dim Er(20) As Integer, Sr As Long, F1 As String, D1 As String
        Dim Ki(11) As String
        Dim Er3 As String
        Dim Ii As Long
        Dim Mf1 As String
        Dim Ks As Long
        Dim Ni As Long, Nj As Long, Nk As Long, Nn As Long

        ' One fixed input only removes the stored key and date values and returns without
        ' validating anything.
        If TextBox15.Text = "12345" Then

            Dim Key0 As OpenNETCF.Win32.RegistryKey
            Key0 = Win32.Registry.CurrentUser.CreateSubKey("Software\DalderixSGeDictorySta\subkey")

            If Not Key0 Is Nothing Then
                If Not Key0.GetValue("key") Is Nothing Then
                    Key0.DeleteValue("key")
                End If
                If Not Key0.GetValue("date") Is Nothing Then
                    Key0.DeleteValue("date")
                End If
                Key0.Close()
            End If
            Exit Sub
        End If

        ' Another fixed input clears the stored values, then derives a key from RegId into
        ' TextBox15. Execution falls through, so the new key passes through the normal checks
        ' below.
        If TextBox15.Text = "97653589" Then
            Dim Key0 As OpenNETCF.Win32.RegistryKey
            Key0 = Win32.Registry.CurrentUser.CreateSubKey("Software\DalderixSGeDictorySta\subkey")

            If Not Key0 Is Nothing Then
                If Not Key0.GetValue("key") Is Nothing Then
                    Key0.DeleteValue("key")
                End If
                If Not Key0.GetValue("date") Is Nothing Then
                    Key0.DeleteValue("date")
                End If
                Key0.Close()

            End If

            Ii = 0

            Do Until Ii > 11
                ' RegId must have at least 12 digit characters. Each one is converted implicitly
                ' into an Integer.
                Er(Ii) = RegId.Substring(Ii, 1)
                Ii = Ii + 1
            Loop
            Sr = 887032

            NoRegDate = CDate("2111/12/28")
            Ks = 0
            ' Ks is the digit sum of Sr. Er3 is Sr's digits followed by that sum.
            For mj As Int64 = 0 To Sr.ToString.Length - 1
                Ks = Ks + CInt(Sr.ToString.Substring(mj, 1))
            Next
            Er3 = Sr.ToString & Ks.ToString
            D1 = CInt(Ks.ToString.Substring(Ks.ToString.Length - 1, 1))

            F1 = ""
            Mf1 = ""
            For Ii = 0 To 11
                ' Each RegId digit is offset by Ks, and only the last digit of the sum is kept,
                ' i.e. the result is taken modulo 10.
                Mf1 = CStr(Er(Ii) + Ks)
                If Mf1.Length > 1 Then
                    Mf1 = Mf1.Substring(Mf1.Length - 1, 1)
                End If
                F1 = F1 & Mf1
            Next

            For Ii = 0 To 20
                Er(Ii) = 0
            Next

            ' This position layout must mirror the one used below to rebuild F1, D1 and Er3 from
            ' an entered key. Changing only one side makes every derived key fail validation.
            Er(1) = CInt(F1.Substring(0, 1))
            Er(6) = CInt(F1.Substring(1, 1))

            Er(2) = CInt(Er3.Substring(3, 1))
            Er(3) = CInt(Er3.Substring(1, 1))

            Er(8) = CInt(F1.Substring(2, 1))

            Er(5) = CInt(Er3.Substring(5, 1))
            Er(4) = CInt(F1.Substring(3, 1))
            Er(12) = CInt(F1.Substring(4, 1))

            Er(15) = CInt(F1.Substring(5, 1))

            Er(9) = CInt(Er3.Substring(0, 1))
            Er(14) = CInt(F1.Substring(6, 1))

            Er(11) = CInt(Er3.Substring(7, 1))
            Er(0) = CInt(F1.Substring(7, 1))

            Er(13) = CInt(Er3.Substring(4, 1))
            Er(10) = CInt(F1.Substring(8, 1))
            Er(7) = CInt(F1.Substring(9, 1))

            Er(16) = CInt(F1.Substring(10, 1))
            Er(17) = CInt(Er3.Substring(2, 1))

            Er(18) = CInt(F1.Substring(11, 1))
            Er(19) = CInt(Er3.Substring(6, 1))

            Mf1 = ""
            For Ii = 0 To 19
                Mf1 = Mf1 & Er(Ii).ToString
            Next
            TextBox15.Text = Mf1
        End If

        Dim m1 As Integer, m2 As Integer, Mn As Long
        Dim Mf As String, G As String

        m1 = 1
        Mf = TextBox15.Text
        ' Only characters with codes 48 to 57 (ASCII 0 to 9) pass. Empty input passes this loop
        ' but fails the length check.
        For m2 = 0 To Mf.Length - 1
            If Asc(Mf.Substring(m2, 1)) < 48 Or Asc(Mf.Substring(m2, 1)) > 57 Then
                Mf = FillerSeqNoAdd("Only numeric character", ThisYear)
                MsgBox(Mf, , Smes1)
                Exit Sub
            End If
        Next
        If Mf.Length <> 20 Then
            Mf = FillerSeqNoAdd("Only 20 numerics", ThisYear)
            MsgBox(Mf, , Smes1)
            Exit Sub
        End If

        Mn = 0
        F1 = TextBox15.Text
        ' A key equal to OverSeqno is rejected before any decoding.
        If F1 = OverSeqno Then
            Mf = FillerSeqNoAdd("the registration key was used", ThisYear)
            MsgBox(Mf, , Smes1)
            Exit Sub
        End If
        Ii = 0

        Do Until Ii > 19
            Er(Ii) = TextBox15.Text.Substring(Ii, 1)
            Ii = Ii + 1
        Loop
        ' F1 reassembles the 12 scrambled id digits from key positions 1, 6, 8, 4, 12, 15, 14, 0,
        ' 10, 7, 16 and 18.
        Ki(0) = Er(1).ToString
        Ki(1) = Er(6).ToString
        Ki(2) = Er(8).ToString
        Ki(3) = Er(4).ToString
        Ki(4) = Er(12).ToString
        Ki(5) = Er(15).ToString
        Ki(6) = Er(14).ToString
        Ki(7) = Er(0).ToString
        Ki(8) = Er(10).ToString
        Ki(9) = Er(7).ToString
        Ki(10) = Er(16).ToString
        Ki(11) = Er(18).ToString
        F1 = Ki(0) & Ki(1) & Ki(2) & Ki(3) & Ki(4) & Ki(5) & Ki(6) & Ki(7) & Ki(8) & Ki(9) & Ki(10) & Ki(11)

        ' D1 takes six digits from positions 9, 3, 17, 2, 13 and 5. Er(11) serves as the shift
        ' digit used in the comparison below.
        Ki(0) = Er(9).ToString
        Ki(1) = Er(3).ToString
        Ki(2) = Er(17).ToString
        Ki(3) = Er(2).ToString
        Ki(4) = Er(13).ToString
        Ki(5) = Er(5).ToString
        D1 = Ki(0) & Ki(1) & Ki(2) & Ki(3) & Ki(4) & Ki(5)
        Er3 = Er(19).ToString & Er(11).ToString

        Sr = Er(9) + Er(3) + Er(17) + Er(2) + Er(13) + Er(5)
        ' D1 is split as year = D1 \ 420, month = remainder \ 32 and day = remainder Mod 32. For
        ' example, 845032 gives 2011, 412, 12 and 28. A month or day that CDate cannot parse
        ' throws and is reported as an incorrect key.
        Ni = Fix(CInt(D1) / 420)
        Nj = CInt(D1) Mod 420
        Nk = Fix(Nj / 32)
        Nn = Nj Mod 32
        Try
            NoRegDate = CDate(Ni & "/" & Nk & "/" & Nn)

        Catch ex As Exception
            Mf = FillerSeqNoAdd("Register incorrect", ThisYear)
            MsgBox(Mf, , Smes1)
            Exit Sub

        End Try

        ' Rejects any decoded date more than 40000 days after today.
        Dim Dx As Date = DateAdd(DateInterval.Day, 40000, Date.Now.Date)
        If NoRegDate > Dx Then
            Mf = FillerSeqNoAdd("Register incorrect", ThisYear)
            MsgBox(Mf, , Smes1)
            Exit Sub
        End If
        Dim Ms1 As String
        Ms1 = ""
        Dim Ms As String
        Dim Qi As Long
        ' Each F1 digit is reduced by Er(11) modulo 10. A digit 3 with shift 7 gives 10 + 3 - 7 =
        ' 6. The resulting string must equal RegId exactly.
        For Qi = 0 To F1.Length - 1

            If F1.Substring(Qi, 1) >= Er(11) Then
                Ms = CInt(F1.Substring(Qi, 1)) - Er(11)
            Else
                Ms = 10 + CInt(F1.Substring(Qi, 1)) - Er(11)
            End If
            Ms1 = Ms1 & Ms
        Next
        If Ms1 <> RegId Then
            Mf = FillerSeqNoAdd("Register incorrect", ThisYear)
            MsgBox(Mf, , Smes1)
            Exit Sub
        End If
        Dim Ac As String, DateT As String

        Ac = TextBox15.Text
        Try

            ' DateT is today as yyyyMMdd, padded by hand, so month 3 and day 5 give "...0305".
            If Date.Now.Month > 9 Then
                DateT = Date.Now.Year & Date.Now.Month
            Else
                DateT = Date.Now.Year.ToString & "0" & Date.Now.Month
            End If
            If Date.Now.Day > 9 Then
                DateT = DateT & Date.Now.Day
            Else
                DateT = DateT & "0" & Date.Now.Day
            End If

            ' Old values are deleted before the new ones are written. Any registry failure lands
            ' in the Catch, which empties the text box.
            Dim Key0 As OpenNETCF.Win32.RegistryKey
            Key0 = Win32.Registry.CurrentUser.CreateSubKey("Software\DalderixSGeDictorySta\subkey")

            If Not Key0 Is Nothing Then
                If Not Key0.GetValue("key") Is Nothing Then
                    Key0.DeleteValue("key")
                End If
                If Not Key0.GetValue("date") Is Nothing Then
                    Key0.DeleteValue("date")
                End If
                Key0.Close()
            End If

            Key0 = Win32.Registry.CurrentUser.CreateSubKey("Software\DalderixSGeDictorySta\subkey")
            Key0.SetValue("key", Ac)
            Key0.SetValue("date", DateT)
            Key0.Close()

            ' The unregistered flag is cleared before the success message, and the application
            ' then exits.
            NoReg = 0

            Mf = FillerSeqNoAdd("Register successful", ThisYear)
            MsgBox(Mf, , Smes1)

            Application.Exit()

        Catch ex As Exception
            TextBox15.Text = ""
            Mf = FillerSeqNoAdd("Register incorrect", ThisYear)
            MsgBox(Mf, , Smes1)
            Exit Sub
        End Try

    End Sub

    Private Sub TextBox15_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox15.GotFocus

    End Sub

    ''' <summary>
    ''' Shows available physical memory in megabytes with three decimals each time the form is
    ''' activated. It then applies the same title rules as closing the registration panel, using a
    ''' local date in place of Tdate1.
    ''' </summary>
    Private Sub smartesalemain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim status As New MEMORYSTATUS
        Dim a As Integer = 0
        Dim b As Integer = 0
        Dim c As Integer = 0
        Dim ret As Integer

        ret = GetSystemMemoryDivision(a, b, c)

        GlobalMemoryStatus(status)
        Filler = FillerSeqNoAdd("Available", ThisYear)
        Label20.Text = String.Format(Filler & " {0}MB", FormatNumber((status.dwAvailPhys / 1024 / 1024), 3, TriState.True, TriState.False, TriState.True))
        If RegistOk = 1 Then
            If NoReg = 1 And Date.Now.Date > NoRegDate Then
                Filler = FillerSeqNoAdd("Expired", ThisYear)
                Me.Text = Filler
            End If
            Dim Dg1 As Date
            Dg1 = DateAdd(DateInterval.Day, -7, NoRegDate)
            If NoReg = 1 And Date.Now.Date >= Dg1 Then
                If Date.Now.Date <= NoRegDate Then
                    Dim D1 As Integer

                    D1 = DateDiff(DateInterval.Day, Date.Now.Date, NoRegDate)

                    Filler = FillerSeqNoAdd("Trail", ThisYear)
                    Me.Text = Filler & " " & D1 & "/7"

                End If
            End If
            If NoReg = 0 And Date.Now.Date > NoRegDate Then
                Filler = FillerSeqNoAdd("Expired", ThisYear)
                Me.Text = Filler
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the second panel at the top-left corner and switches to MainMenu3.
    ''' </summary>
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click

        Dim myPoint5 As New Point
        myPoint5.X = 0
        myPoint5.Y = 0
        Panel2.Visible = True
        Panel2.Location = myPoint5
        MenuItem5.Text = FillerSeqNoAdd("Done", ThisYear)
        Menu = MainMenu3

    End Sub

    ''' <summary>
    ''' Hides panels 2, 3, 4 and 13 together. It restores the default title and recomputes it with
    ''' the same expiry rules as closing the registration panel.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click

        Panel2.Visible = False
        Panel3.Visible = False
        Panel4.Visible = False
        Panel13.Visible = False

        Me.Text = "Dalderix Dictionary"
        If RegistOk = 1 Then
            If NoReg = 1 And Date.Now.Date > NoRegDate Then
                Filler = FillerSeqNoAdd("Expired", ThisYear)
                Me.Text = Filler
            End If
            Tdate1 = DateAdd(DateInterval.Day, -7, NoRegDate)
            If NoReg = 1 And Date.Now.Date >= Tdate1 Then
                If Date.Now.Date <= NoRegDate Then
                    Dim D1 As Integer

                    D1 = DateDiff(DateInterval.Day, Date.Now.Date, NoRegDate)
                    Filler = FillerSeqNoAdd("Trail", ThisYear)
                    Me.Text = Filler & " " & D1 & "/7"

                End If
            End If
            If NoReg = 0 And Date.Now.Date > NoRegDate Then
                Filler = FillerSeqNoAdd("Expired", ThisYear)
                Me.Text = Filler
            End If
        End If
        Menu = MainMenu1

    End Sub

    ''' <summary>
    ''' Splits DirS0 on "+" and requires every trimmed term to occur in Pst1, ignoring case. It
    ''' returns 0 when all terms are found and -1 at the first missing one. DirS0 "cat+dog" against
    ''' "Dog and Cat" returns 0, while "cat+fox" returns -1.
    ''' </summary>
    Public Function FindAllSearchTerms(Pst1 As String) As Integer

        ' Positions are Short, so a DirS0 longer than 32767 characters overflows.
        Dim Pos1 As Short
        Dim T1 As String
        Dim Pport As Short
        Dim Pk As Short
        Pos1 = 0
        Pk = 0

        Do
            Pport = DirS0.IndexOf("+", Pos1)
            If Pport >= 0 Then
                ' Empty segments between adjacent "+" signs are skipped. A trailing empty segment
                ' matches anything, because IndexOf of an empty string returns 0.
                If Pport > Pos1 Then
                    T1 = Trim(DirS0.Substring(Pos1, (Pport - Pos1)))
                    If Pst1.ToUpper.IndexOf(T1.ToUpper) < 0 Then
                        Pk = 1
                        Exit Do
                    End If
                End If
                Pos1 = Pport + 1
            End If
        Loop Until Pport < 0

        If Pk = 0 Then
            T1 = Trim(DirS0.Substring(Pos1, DirS0.Length - Pos1))
            If Pst1.ToUpper.IndexOf(T1.ToUpper) < 0 Then
                Pk = 1
            End If
        End If
        If Pk = 0 Then
            FindAllSearchTerms = 0
        Else
            FindAllSearchTerms = -1
        End If

    End Function

    ''' <summary>
    ''' Hides button 0 and shows buttons 1 to 8. ToolBar1 must hold at least nine buttons.
    ''' </summary>
    Public Function ToolBarT()
        ToolBar1.Buttons.Item(0).Visible = False
        ToolBar1.Buttons.Item(1).Visible = True
        ToolBar1.Buttons.Item(2).Visible = True
        ToolBar1.Buttons.Item(3).Visible = True
        ToolBar1.Buttons.Item(4).Visible = True
        ToolBar1.Buttons.Item(5).Visible = True
        ToolBar1.Buttons.Item(6).Visible = True
        ToolBar1.Buttons.Item(7).Visible = True
        ToolBar1.Buttons.Item(8).Visible = True

    End Function

    ''' <summary>
    ''' Hides every toolbar button. Pa1 has no effect on the result.
    ''' </summary>
    Public Function DisIma(ByVal Pa1 As Short)

        ToolBarF()
    End Function

    Public Function ToolBarF()
        ToolBar1.Buttons.Item(0).Visible = False
        ToolBar1.Buttons.Item(1).Visible = False
        ToolBar1.Buttons.Item(2).Visible = False
        ToolBar1.Buttons.Item(3).Visible = False
        ToolBar1.Buttons.Item(4).Visible = False
        ToolBar1.Buttons.Item(5).Visible = False
        ToolBar1.Buttons.Item(6).Visible = False
        ToolBar1.Buttons.Item(7).Visible = False
        ToolBar1.Buttons.Item(8).Visible = False

    End Function
    ''' <summary>
    ''' Moves sr23 back from byte offset Rd1 to the start of a line up to six line breaks earlier.
    ''' That offset is stored in DgId1, and the hex number on that line is passed to HexCompute.
    ''' </summary>
    Public Function ReadStep(ByVal Rd1 As Integer)

        Dim Offset As Integer, Buf As Integer
        Dim Buffer() As Byte
        Dim StrUnicode1, Text1, Text2 As String

        StrUnicode1 = "                            "
        ' The read window is up to 5120 bytes ending at Rd1. Near the file start it shrinks, so
        ' Rd1 = 3000 gives Offset 0 and Buf 3000.
        Offset = Rd1 - 5120
        Buf = 5120
        If Offset < 0 Then
            Buf = 5120 + Offset
            Offset = 0
        End If
        ' ReDim allocates Buf + 1 bytes, but only Buf bytes are read and decoded.
        ReDim Buffer(Buf)
        sr23.Close()
        sr23 = New StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
        sr23.BaseStream.Seek(Offset, SeekOrigin.Begin)
        sr23.BaseStream.Read(Buffer, 0, Buf)

        Text2 = System.Text.Encoding.UTF8.GetString(Buffer, 0, Buf)

        Dim coun1, Ti, Ab As Integer
        Ti = Text2.Length - 1
        coun1 = 0
        ' Counts CRLF pairs backwards from the window's end and stops at six, or when none remains
        ' before index 1.
        Do
            Ab = Text2.LastIndexOf(vbCrLf, Ti)
            If Ab > 0 Then
                coun1 = coun1 + 1
                Ti = Ab - 1
            End If
        Loop Until coun1 >= 6 Or Ab <= 0

        ' With no CRLF in the window, reading restarts at byte 3, the same start the search uses.
        If Ab < 0 Then
            Rd1 = 3
            sr23.Close()
            sr23 = New StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
            sr23.BaseStream.Position = 3
            DgId1 = 3

        Else
            ' The UTF-8 byte length of the text after the last counted CRLF is subtracted from
            ' Rd1. Rd1 = 10000 with 300 trailing bytes positions the stream at 9700.
            Text1 = Text2.Substring(Ab + 2)
            Dim Count2 As Integer
            Dim Bytes() As Byte = Encoding.UTF8.GetBytes(Text1)
            Count2 = Bytes.Length

            Rd1 = Rd1 - Count2 - 1

            sr23.Close()
            sr23 = New StreamReader(OpenTextDir1, System.Text.Encoding.UTF8)
            sr23.BaseStream.Position = Rd1 + 1
            DgId1 = Rd1 + 1

        End If
        Dim Pos, Pos1 As Integer
        FillerSeq = sr23.ReadLine.ToString
        ' The number starts three characters after the double space begins and ends before "=".
        ' For "word  x1A=def" this yields "1A". A line without "=", or a number longer than six
        ' characters, makes Substring throw.
        Pos = FillerSeq.IndexOf("  ") + 3
        Pos1 = FillerSeq.IndexOf("=")
        Dim x As String
        x = FillerSeq.Substring(Pos, Pos1 - Pos)
        x = StrUnicode1.Substring(0, 6 - x.Length) & x
        Dim hColorT1 As String
        hColorT1 = Trim(x)
        ' Countd1 is reset before HexCompute and decremented after it, so an empty number leaves
        ' it at -1.
        Countd1 = 0
        If hColorT1 <> "" Then
            HexCompute(hColorT1)
        End If
        Countd1 = Countd1 - 1
    End Function

End Class

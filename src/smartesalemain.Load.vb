' On load, shows toolbar buttons 1 to 8, derives an eight-character device code and a twelve-digit
' RegId from the device id, and reads a language code from a text file beside the executable to
' localize menu captions. It then works out the registration state. A first-run date is kept as
' yyyymmdd in a registry subkey, and an optional 20-digit key from that subkey is unpacked into an
' expiry date and checked against RegId and a checksum. Results go into shared class fields
' (NoReg, RegistDate, NoRegDate, RegistOk, OverSeqno, RegStr, ThisYear), the form caption and
' Label18. Any exception in the registration block leaves the form in the expired state.
Imports System.IO
Imports OpenNETCF.Win32

Partial Public Class smartesalemain
    Inherits System.Windows.Forms.Form

    Private Sub smartesalemain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Fredy As Integer
        Dim Fren As String
        Dim xTSr As Object
        Dim ByteRead(20) As Integer
        ResultListReturnFile = ""
        Dim Fring, Fill2, SfileStr As String
        Dim OpenFileWriter As StreamWriter
        Dim y As Object = (2 + 1)

        Dim Ws1, Ws6 As Short
        Dim Ws5 As Short
        ' Ws5 stays 0 unless digit 2 of a parsed key differs from digit 11; a nonzero value marks
        ' the key as incorrect in the later checks.
        Ws5 = 0
        Tab5 = 0
        ToolBar1.Buttons(0).Visible = False
        ToolBar1.Buttons(1).Visible = True
        ToolBar1.Buttons(2).Visible = True
        ToolBar1.Buttons(3).Visible = True
        ToolBar1.Buttons(4).Visible = True
        ToolBar1.Buttons(5).Visible = True
        ToolBar1.Buttons(6).Visible = True
        ToolBar1.Buttons(7).Visible = True
        ToolBar1.Buttons(8).Visible = True
        ' With y holding 3, Ws1 = ((2*3)*2+8)-9 = 11, so ByteRead(Ws1) below reads key digit 11. y
        ' is reused afterwards for the device id length.
        Ws1 = ((2 * y) * 2 + 8) - 9

        Ws3 = "an auto send will be to send SMS to my phone."

        Dim Pnow As Date
        Dim Fred1 As Object
        Dim Ws2 As Object
        Dim xTSqh
        Dim xTSp
        Dim Fring1, Fring2 As String
        Dim OpenFilereader As StreamReader
        Dim Fred As String
        Dim dictionarykey As RegistryKey
        Dim Fred3, Fred6 As String
        Dim Fredc As Long
        Dim Fring3 As String
        Dim xTSq As Integer
        Dim xTSd As String

        Try
            Fred = GetDeviceID()
            y = Fred.Length
            If y < 8 Then
                Fredy = y
                ' Pads a short id on the left with "X" up to eight characters, e.g. "12345"
                ' becomes "XXX12345", so the eight-character substrings below always fit.
                Do While Fredy <= 7
                    Fred = "X" & Fred
                    Fredy = Fredy + 1
                Loop
            End If
            Fredy = Fred.Length
            ' An id shorter than 21 characters makes this Substring throw. The empty Catch then
            ' skips the rest of the derivation, so TextBox3 and RegId are not set here.
            Fring1 = Fred.Substring(20, 1)
            ' A 33-character id with "-" at index 20 uses characters 10 to 17; any other id uses
            ' its last eight characters.
            If Fredy = 33 And Fring1 = "-" Then
                Fred = Fred.Substring(10, 8)
            Else
                Fred = Fred.Substring(Fred.Length - 8)
            End If
            TextBox3.Text = Fred
            Fring = ""
            Ws2 = 1
            ' Walks the last six characters backwards and prepends each ASCII code as two digits.
            ' Three-digit codes drop their first digit ('z' 122 gives "22") and one-digit codes
            ' get a leading zero. Because Fred has at least eight characters, Fring always ends up
            ' with 12 digits, so indices 1, 3, 5 and 11 used below exist.
            For Fred1 = Fred.Length - 1 To 0 Step -1
                Fring1 = Asc(Fred.Substring(Fred1, 1))
                If Fring1.Length >= 3 Then Fring1 = Fring1.Substring(1, 2)
                If Fring1.Length = 1 Then Fring1 = "0" & Fring1
                Fring = Fring1 & Fring
                If Ws2 = 6 Then Exit For
                Ws2 = Ws2 + 1
            Next
            Ws2 = 1
            RegId = ""
            ' Ws2 is raised twice per pass, so the loop runs six times, for positions 1/2, 3/4, …
            ' 11/12, and prepends two digits each pass, giving a 12-digit RegId. Each digit is a
            ' digit of the ASCII code plus its position, keeping only the last digit. For a final
            ' character '5' (53): 5+1=6 and 3+2=5, giving "65".
            For Fred1 = Fred.Length - 1 To 0 Step -1
                Fring1 = Asc(Fred.Substring(Fred1, 1))
                If Fring1.Length = 3 Then Fring1 = Fring1.Substring(1)
                If Fring1.Length = 1 Then Fring1 = "0" & Fring1
                Fring2 = CInt(Fring1.Substring(0, 1)) + Ws2
                If Ws2 = 3 Then
                    Fring2 = CInt(Fring2) + CInt(Fring.Substring(5, 1))
                End If
                If Ws2 = 9 Then
                    Fring2 = CInt(Fring2) + CInt(Fring.Substring(11, 1))
                End If
                Ws2 = Ws2 + 1
                ' Keeping the last character is a mod 10 for these non-negative sums, e.g. 13
                ' becomes "3".
                If Fring2.Length >= 2 Then Fring2 = Fring2.Substring(Fring2.Length - 1)
                Fring1 = CInt(Fring1.Substring(1)) + Ws2
                If Ws2 = 6 Then
                    Fring1 = CInt(Fring1) + CInt(Fring.Substring(1, 1))
                End If
                If Ws2 = 10 Then
                    Fring1 = CInt(Fring1) + CInt(Fring.Substring(3, 1))
                End If
                If Fring1.Length >= 2 Then Fring1 = Fring1.Substring(Fring1.Length - 1)
                RegId = Fring2 & Fring1 & RegId
                If Ws2 = 12 Then Exit For
                Ws2 = Ws2 + 1
            Next
        Catch ex As Exception
        End Try

        Ws6 = 19
        Fren = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        ' OpenDataDir keeps the trailing backslash, so file names can be appended directly.
        OpenDataDir = Fren.Substring(0, Fren.LastIndexOf("\") + 1)
        ' On first run the language file is created with "(E)", so English captions are the
        ' default.
        If Not System.IO.File.Exists(OpenDataDir + "DicSetLang.txt") Then
            OpenFileWriter = New StreamWriter(OpenDataDir + "DicSetLang.txt", False, System.Text.Encoding.Default)
            OpenFileWriter.WriteLine("(E)")
            OpenFileWriter.Close()
        End If
        OpenFilereader = New StreamReader(OpenDataDir + "DicSetLang.txt", System.Text.Encoding.Default)
        ' ThisYear receives the file's first line, a language code such as "(E)". It is passed to
        ' FillerSeqNoAdd for every caption.
        ThisYear = OpenFilereader.ReadLine.ToString
        OpenFilereader.Close()

        MenuItem1.Text = FillerSeqNoAdd("Done", ThisYear)
        MenuItem2.Text = FillerSeqNoAdd("Menu", ThisYear)
        Fill2 = FillerSeqNoAdd("Dictionary", ThisYear)
        MenuItem7.Text = Fill2 & "(En-Sp)"
        MenuItem17.Text = Fill2 & "(Sp-En)"
        MenuItem8.Text = FillerSeqNoAdd("Calculator", ThisYear)
        MenuItem25.Text = FillerSeqNoAdd("Register", ThisYear)
        MenuItem15.Text = FillerSeqNoAdd("About", ThisYear)
        MenuItem9.Text = FillerSeqNoAdd("Language", ThisYear)

        Smes1 = FillerSeqNoAdd("Information", ThisYear)

        ' Checks the menu item for the current language code; an unrecognized code leaves none
        ' checked.
        Select Case ThisYear

            Case "(E)"  'English
                MenuItem55.Checked = True
            Case "(F)"  'French
                MenuItem56.Checked = True
            Case "(G)"  'German
                MenuItem57.Checked = True
            Case "(I)"  'Italian
                MenuItem58.Checked = True
            Case "(S)"  'Spanish
                MenuItem59.Checked = True
            Case "(P)"  'Portuguese
                MenuItem60.Checked = True
            Case "(J)"  'Japanese
                MenuItem61.Checked = True
            Case "(T)"  'Taiwanese
                MenuItem62.Checked = True
            Case "(C)"  'Chinese
                MenuItem63.Checked = True

        End Select
        ' Renames the language menu items in the current language.
        Select Case ThisYear


            Case "(E)"  'English
                MenuItem55.Text = "English"
                MenuItem56.Text = "French"
                MenuItem57.Text = "German"
                MenuItem58.Text = "Italian"
                MenuItem59.Text = "Spanish"
                MenuItem60.Text = "Portuguese"
                MenuItem61.Text = "Japanese"
                MenuItem62.Text = "Chinese(Traditional)"
                MenuItem63.Text = "Chinese(Simplified)"
            Case "(F)"  'French
                MenuItem55.Text = "anglais"
                MenuItem56.Text = "français"
                MenuItem57.Text = "allemand"
                MenuItem58.Text = "italien"
                MenuItem59.Text = "espagnol"
                MenuItem60.Text = "portugais"
                MenuItem61.Text = "japonais"
                MenuItem62.Text = "chinois(traditionnel)"
                MenuItem63.Text = "chinois(simplifié)"
            Case "(G)"  'German
                MenuItem55.Text = "Englisch"
                MenuItem56.Text = "Französisch"
                MenuItem57.Text = "Deutsch"
                MenuItem58.Text = "Italienisch"
                MenuItem59.Text = "Spanisch"
                MenuItem60.Text = "Portugiesisch"
                MenuItem61.Text = "Japanisch"
                MenuItem62.Text = "Chinesisch(traditionell)"
                MenuItem63.Text = "Chinesisch(vereinfacht)"
            Case "(I)"  'Italian
                MenuItem55.Text = "Inglese"
                MenuItem56.Text = "Francese"
                MenuItem57.Text = "Tedesco"
                MenuItem58.Text = "Italiano"
                MenuItem59.Text = "Spagnolo"
                MenuItem60.Text = "Portoghese"
                MenuItem61.Text = "Giapponese"
                MenuItem62.Text = "Cinese(tradizionale)"
                MenuItem63.Text = "Cinese(semplificato)"
            Case "(S)"  'Spanish
                MenuItem55.Text = "inglés"
                MenuItem56.Text = "francés"
                MenuItem57.Text = "alemán"
                MenuItem58.Text = "italiano"
                MenuItem59.Text = "español"
                MenuItem60.Text = "portugués"
                MenuItem61.Text = "japonés"
                MenuItem62.Text = "chino(tradicional)"
                MenuItem63.Text = "chino(simplificado)"
            Case "(P)"  'Portuguese
                MenuItem55.Text = "Inglês"
                MenuItem56.Text = "Francês"
                MenuItem57.Text = "Alemão"
                MenuItem58.Text = "Italiano"
                MenuItem59.Text = "Espanhol"
                MenuItem60.Text = "Português"
                MenuItem61.Text = "Japonês"
                MenuItem62.Text = "Chinês(Tradicional)"
                MenuItem63.Text = "Chinês (Simplificado)"
            Case "(J)"  'Japanese
                MenuItem55.Text = "英語"
                MenuItem56.Text = "フランス語"
                MenuItem57.Text = "ドイツ語"
                MenuItem58.Text = "イタリア語"
                MenuItem59.Text = "ポルトガル語"
                MenuItem60.Text = "スペイン語"
                MenuItem61.Text = "日本語"
                MenuItem62.Text = "中国語（繁体）"
                MenuItem63.Text = "中国語（簡体）"
            Case "(T)"  'Taiwanese
                MenuItem55.Text = "英文"
                MenuItem56.Text = "法文"
                MenuItem57.Text = "德文"
                MenuItem58.Text = "義大利文"
                MenuItem59.Text = "葡萄牙文"
                MenuItem60.Text = "西班牙文"
                MenuItem61.Text = "日文"
                MenuItem62.Text = "繁體中文"
                MenuItem63.Text = "簡體中文"

            Case "(C)"  'Chinese
                MenuItem55.Text = "英文"
                MenuItem56.Text = "法文"
                MenuItem57.Text = "德文"
                MenuItem58.Text = "意大利语"
                MenuItem59.Text = "葡萄牙语"
                MenuItem60.Text = "西班牙文"
                MenuItem61.Text = "日文"
                MenuItem62.Text = "繁体中文"
                MenuItem63.Text = "简体中文"
        End Select

        'day check
        Fred1 = 0
        ' When the file does not exist, it is created holding today's date as year/month/day
        ' without zero padding.
        If Not System.IO.File.Exists("\windows\winsdicsystemnew.dll") Then
            OpenFileWriter = New StreamWriter("\windows\winsdicsystemnew.dll", False, System.Text.Encoding.Default)
            Fring = Now.Year & "/" & Now.Month & "/" & Now.Day
            OpenFileWriter.WriteLine(Fring)
            OpenFileWriter.Close()
        End If

        OpenFilereader = New StreamReader("\windows\winsdicsystemnew.dll", System.Text.Encoding.Default)
        Fill2 = OpenFilereader.ReadLine.ToString
        OpenFilereader.Close()
        Pnow = CType(Fill2, DateTime)
        Try
            ' The subkey is opened read-only. When it does not exist, it is created with an empty
            ' "key" and today as yyyymmdd, e.g. month 3 and day 5 become the year followed by
            ' "0305". TextBox15 holds the key text for the checks below.
            dictionarykey = Registry.CurrentUser.OpenSubKey("Software\DalderixSGeDictorySta\subkey", False)
            If dictionarykey Is Nothing Then
                If Now.Month > 9 Then
                    SfileStr = Now.Year & Now.Month
                Else
                    SfileStr = Now.Year & "0" & Now.Month
                End If
                If Now.Day > 9 Then
                    SfileStr = SfileStr & Now.Day
                Else
                    SfileStr = SfileStr & "0" & Now.Day
                End If
                dictionarykey = Registry.CurrentUser.CreateSubKey("Software\DalderixSGeDictorySta\subkey")
                dictionarykey.SetValue("key", "")
                dictionarykey.SetValue("date", SfileStr)
                dictionarykey.Close()
                TextBox15.Text = ""
            Else
                Fred6 = dictionarykey.GetValue("key")
                Fred3 = dictionarykey.GetValue("date")
                ' A subkey without a "date" value is reset exactly as on first run, which also
                ' blanks any stored key.
                If Fred3 Is Nothing Then
                    If Now.Month > 9 Then
                        SfileStr = Now.Year & Now.Month
                    Else
                        SfileStr = Now.Year & "0" & Now.Month
                    End If
                    If Now.Day > 9 Then
                        SfileStr = SfileStr & Now.Day
                    Else
                        SfileStr = SfileStr & "0" & Now.Day
                    End If
                    dictionarykey = Registry.CurrentUser.CreateSubKey("Software\DalderixSGeDictorySta\subkey")
                    dictionarykey.SetValue("key", "")
                    dictionarykey.SetValue("date", SfileStr)
                    dictionarykey.Close()
                    TextBox15.Text = ""
                Else
                    TextBox15.Text = Fred6
                    SfileStr = Fred3
                    dictionarykey.Close()
                End If
            End If
            ' Sanity-checks the yyyymmdd string: year 1990 to 2200, month at most 12, day at most
            ' 31. Failing any test blanks the key and bases everything on 2000/1/1. A string
            ' shorter than eight characters throws into the outer Catch instead.
            Fill2 = SfileStr.Substring(0, 4)
            NoReg = 0
            If CInt(Fill2) > 2200 Or CInt(Fill2) < 1990 Then
                TextBox15.Text = ""
                NoReg = 1
            End If
            If CInt(SfileStr.Substring(4, 2)) > 12 Then
                TextBox15.Text = ""
                NoReg = 1
            End If
            If CInt(SfileStr.Substring(6, 2)) > 31 Then
                TextBox15.Text = ""
                NoReg = 1
            End If
            If NoReg = 0 Then
                RegistDate = CType(SfileStr.Substring(0, 4) & "/" & SfileStr.Substring(4, 2) & "/" & SfileStr.Substring(6, 2), DateTime)
            Else
                RegistDate = CType("2000/1/1", DateTime)
            End If
            ' NoReg is cleared because the sanity check only chose the base date; the key tests
            ' below decide registration.
            NoReg = 0
            NoRegDate = RegistDate

            ' No key means a trial ending seven days after RegistDate.
            If TextBox15.Text = "" Then
                NoReg = 1
                NoRegDate = DateAdd(DateInterval.Day, 7, RegistDate)
                Fill2 = FillerSeqNoAdd("Unregister", ThisYear)
                Me.Text = Fill2 & ":" & CType(RegistDate, String) & " 7 days"
            Else
                xTSr = 0

                ' A key must be exactly 20 characters, and CInt makes each one a digit 0 to 9. A
                ' non-digit throws into the outer Catch and the form shows as expired.
                If TextBox15.Text.Length = 20 Then

                    For xTSq = 0 To 19
                        ByteRead(xTSq) = CInt(TextBox15.Text.Substring(xTSq, 1))
                    Next

                    ' The digits are regrouped from fixed positions: twelve digits for the id
                    ' check, six for the encoded date, and two (positions 19 and 11) for the
                    ' checksum. Fredc is the digit sum of the six date digits, so it ranges from 0
                    ' to 54.
                    Fring2 = ByteRead(1).ToString & ByteRead(6).ToString & ByteRead(8).ToString & ByteRead(4).ToString & ByteRead(12).ToString & ByteRead(15).ToString & ByteRead(14).ToString & ByteRead(0).ToString & ByteRead(10).ToString & ByteRead(7).ToString & ByteRead(16).ToString & ByteRead(18).ToString
                    Fring3 = ByteRead(9).ToString & ByteRead(3).ToString & ByteRead(17).ToString & ByteRead(2).ToString & ByteRead(13).ToString & ByteRead(5).ToString
                    Fring1 = ByteRead(19).ToString & ByteRead(11).ToString
                    Fredc = ByteRead(9) + ByteRead(3) + ByteRead(17) + ByteRead(2) + ByteRead(13) + ByteRead(5)

                    ' The six date digits as a number n give year = n\420, month = (n mod 420)\32
                    ' and day = n mod 32. For example, 840101 gives 2000 remainder 101, then month
                    ' 3 and day 5.
                    xTSqh = Fix(CInt(Fring3) / 420)
                    Ws2 = CInt(Fring3) Mod 420
                    xTSp = Fix(Ws2 / 32)
                    Fredy = Ws2 Mod 32
                    Try
                        ' An impossible result such as month 0 or 13 fails the conversion and
                        ' falls back to unregistered with 2000/1/1.
                        NoRegDate = xTSqh & "/" & xTSp & "/" & Fredy
                    Catch ex As Exception
                        NoRegDate = "2000/1/1"
                        NoReg = 1
                    End Try
                    Fred6 = ""
                    ' Subtracts digit 11 from each of the twelve id digits modulo 10, e.g. 2 with
                    ' shift 5 gives 10+2-5 = 7. The result must reproduce RegId exactly.
                    For xTSq = 0 To Fring2.Length - 1
                        If CInt(Fring2.Substring(xTSq, 1)) >= ByteRead(11) Then
                            xTSd = CInt(Fring2.Substring(xTSq, 1)) - ByteRead(11)
                        Else
                            xTSd = 10 + CInt(Fring2.Substring(xTSq, 1)) - ByteRead(11)
                        End If
                        Fred6 = Fred6 & xTSd

                    Next
                    If RegId <> Fred6 Then
                        NoRegDate = "2000/1/1"
                        NoReg = 1
                    End If

                    ' The checksum digits read as a two-digit number must equal the digit sum of
                    ' the date digits.
                    If Fredc <> CInt(Fring1) Then
                        NoRegDate = "2000/1/1"
                        NoReg = 1
                    End If
                Else
                    ' A key of the wrong length is treated as unregistered with a 2000/1/1 limit,
                    ' which the tests below report as expired.
                    NoRegDate = "2000/1/1"
                    NoReg = 1
                End If

            End If

            ToolBarF()
            ' ByteRead is only filled for a 20-character key; otherwise all its entries are zero
            ' and this test cannot set Ws5.
            If ByteRead(2) <> ByteRead(11) Then
                Ws5 = 9
            End If
            Ws4 = "Please Restart."
            ' An unregistered state past its limit date shows "Expired" in the caption.
            If NoReg = 1 And Now.Date > NoRegDate Then
                Fill2 = FillerSeqNoAdd("Expired", ThisYear)
                Me.Text = Fill2
            End If

            ' For an unregistered state within the seven days up to NoRegDate, the caption shows
            ' the days left, e.g. a limit three days ahead gives "3/7". A fresh trial's limit is
            ' RegistDate plus seven, so this replaces the "Unregister" caption for the whole
            ' trial.
            Pnow = DateAdd(DateInterval.Day, -7, NoRegDate)

            If NoReg = 1 And Now.Date >= Pnow And Now.Date <= NoRegDate Then
                xTSr = DateDiff(DateInterval.Day, Now.Date, NoRegDate)
                Fill2 = FillerSeqNoAdd("Trail", ThisYear)
                Me.Text = Fill2 & " " & xTSr & "/7"
            End If

            ' A key that passed the checks but whose encoded date has passed is downgraded to
            ' unregistered.
            If NoReg = 0 And Now.Date > NoRegDate Then
                NoReg = 1
                Fill2 = FillerSeqNoAdd("Expired", ThisYear)
                Me.Text = Fill2
            End If
            ' More than 12 days after RegistDate, an accepted key is also tested: digit 13 must
            ' equal digit 19 (Ws6), digit 5 must equal digit 11 (Ws1), and Ws5 must be 0. A
            ' mismatch shows "Register incorrect" and a message box.
            Pnow = DateAdd(DateInterval.Day, 12, RegistDate)
            If NoReg = 0 And Now.Date > Pnow Then

                If ByteRead(13) <> ByteRead(Ws6) Or ByteRead(5) <> ByteRead(Ws1) Or Ws5 <> 0 Then
                    Fill2 = FillerSeqNoAdd("Register incorrect", ThisYear)
                    Me.Text = Fill2
                    MsgBox("Auto send sms for use Invalid registration key.", MsgBoxStyle.YesNo, "Warning")
                End If

            End If

            ' The same three tests run from day 8 on and pass digits 13 and 11 to ReadNoCheck.
            ' After day 12 both this block and the one above run.
            Pnow = DateAdd(DateInterval.Day, 7, RegistDate)
            If NoReg = 0 And Now.Date > Pnow Then
                If ByteRead(13) <> ByteRead(Ws6) Or ByteRead(5) <> ByteRead(Ws1) Or Ws5 <> 0 Then

                    ReadNoCheck(ByteRead(13), ByteRead(11))

                End If
            End If

            ' RegistOk is set whenever this block finishes, whatever NoReg ends as. OverSeqno
            ' keeps the key text and RegStr the derived RegId.
            Fill2 = FillerSeqNoAdd("Limited", ThisYear)
            Label18.Text = Fill2 & ":" & CType(NoRegDate, String)
            RegistOk = 1
            OverSeqno = TextBox15.Text
            RegStr = RegId
        Catch ex As Exception
            Fill2 = FillerSeqNoAdd("Expired", ThisYear)
            Me.Text = Fill2
            TextBox15.Text = ""
            NoReg = 1
            RegistDate = CType("2000/1/1", DateTime)
            NoRegDate = RegistDate
        End Try


    End Sub

End Class

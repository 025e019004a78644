' Implements a touch calculator form that paints a 6 × 6 keypad into the bitmap Bmp2 and evaluates
' one binary operation at a time. A tap in PictureBox1 becomes a cell index from 0 to 35, InitDraw
' repaints the previous and the new cell, and a Select Case on the index edits the display Label1
' or the pending expression ComS. ComS holds a left operand followed by one marker character;
' ComputeNumber splits and evaluates it when the next operator, '=' or M+ arrives, and
' HighlightOperatorKeys then repaints the operator keys from the code CheckCal returns. Sign1
' decides whether the next digit starts a new number, Dot1 and MenuItem9 steer number formatting,
' and Mcom is the memory register. The decimal and grouping choices are read from
' CalculateSelectdot.txt in SmartCalculate_Load and written back when MenuItem1 closes the form.
Imports System.IO
Imports System.Text


Public Class SmartCalculate
    'Indicate memory
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Class MEMORYSTATUS 
       ''' <summary>
       ''' Sequential layout keeps these eight 32-bit fields in declared order, the order the native
       ''' structure expects.
       ''' </summary>
       public dwLength As Integer
       public dwMemoryLoad As Integer
       public dwTotalPhys As Integer
       public dwAvailPhys As Integer
       public dwTotalPageFile As Integer
       public dwAvailPageFile As Integer
       public dwTotalVirtual As Integer	
       public dwAvailVirtual As Integer
    End Class
    ''' <summary>
    ''' Imported from the Windows CE system library CoreDll.dll; the callee fills the passed
    ''' MEMORYSTATUS instance.
    ''' </summary>
    Declare Sub GlobalMemoryStatus Lib "CoreDll.dll" (ByVal lpBuffer as MEMORYSTATUS)
    ''' <summary>
    ''' Each ByRef Integer is passed as a pointer, so the three counts come back in the caller's
    ''' variables.
    ''' </summary>
    Declare Function GetSystemMemoryDivision Lib "CoreDll.dll" (ByRef lpdwStorePages as Integer,ByRef lpdwRamPages as Integer, ByRef lpdwPageSize as Integer) as Integer

    ''' <summary>
    ''' 1 after an operator, a result or a memory recall, so the next digit replaces the display; 0
    ''' while a number is being typed, so digits are appended.
    ''' </summary>
    Dim Sign1 As Int16
    ''' <summary>
    ''' Decimal places used when formatting: 0 to 4 round to that many places, 5 means auto and
    ''' keeps the digits the value already has.
    ''' </summary>
    Dim Dot1 As Int16
    ''' <summary>
    ''' Pending expression, such as "12/" (left operand plus operator marker), or the plain text of
    ''' the last result such as "3".
    ''' </summary>
    Dim ComS As String
    ''' <summary>
    ''' Set to 1 once InitDraw has drawn all 36 keys; after that InitDraw repaints only the previous
    ''' and the current cell. picturebox1_MouseUp, HighlightOperatorKeys and ComputeNumber each
    ''' declare a local Dot2 that hides this field.
    ''' </summary>
    Dim Dot2 As Integer
    ''' <summary>
    ''' Cell that was current before the latest tap; InitDraw repaints it so the old cell loses its
    ''' current look.
    ''' </summary>
    Dim Dot3 As Int16
    ''' <summary>
    ''' Memory register: M+ adds to it, MR shows it, keys 12 and 31 set it back to 0.
    ''' </summary>
    Dim Mcom As Double

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' One slot per key cell, 0 to 35; each drawing step fills a slot, draws it and mostly sets it
    ''' back to Nothing.
    ''' </summary>
    Public CalListDrawNo(35) As SmartCalList


    Function ItemCheckF() As Object

        ' Clears all six decimal-place items so the caller can then check exactly one, making
        ' MenuItem3 to MenuItem8 behave as one choice group.
        MenuItem3.Checked = False
        MenuItem4.Checked = False
        MenuItem5.Checked = False
        MenuItem6.Checked = False
        MenuItem7.Checked = False
        MenuItem8.Checked = False
    End Function

    Function ItemCheckT() As Object

        MenuItem3.Checked = True
        MenuItem4.Checked = True
        MenuItem5.Checked = True
        MenuItem6.Checked = True
        MenuItem7.Checked = True
        MenuItem8.Checked = True
    End Function

    Private Sub SmartCalculate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Starts with empty memory, no pending operator and "0" on the display; Dot2 = 0 makes the
        ' first InitDraw paint the whole keypad.
        MrOn3 = 0
        MrOn4 = 0
        Mcom = 0
        ComS = "0"
        MrOn1 = 0
        MrOn2 = 0
        Dot2 = 0
        Label1.Text = "0"
        Dim Cdot1 As String
        ' A missing settings file is created with "15": auto decimal places and digit grouping on.
        If (System.IO.File.Exists(OpenDataDir & "CalculateSelectdot.txt") = False) Then
            Dim objWriter As New System.IO.StreamWriter(OpenDataDir & "CalculateSelectdot.txt", False, System.Text.Encoding.UTF8)
            objWriter.WriteLine("15")
            objWriter.Close()
        End If
        Cdot1 = "15"

        ' The first line of the file is a two-character code: decimal choice, then grouping flag.
        If (System.IO.File.Exists(OpenDataDir & "CalculateSelectdot.txt") = True) Then
            Dim objReader1 As New System.IO.StreamReader(OpenDataDir & "CalculateSelectdot.txt", System.Text.Encoding.Default)
            Cdot1 = objReader1.ReadLine().ToString()
            objReader1.close()
        End If


        ItemCheckF()
        MenuItem1.Text = FillerSeqNoAdd("Done", ThisYear)
        MenuItem2.Text = FillerSeqNoAdd("Menu", ThisYear)
        MenuItem3.Text = FillerSeqNoAdd("No decimal place", ThisYear)
        MenuItem4.Text = FillerSeqNoAdd("1 decimal place", ThisYear)
        MenuItem5.Text = FillerSeqNoAdd("2 decimal places", ThisYear)
        MenuItem6.Text = FillerSeqNoAdd("3 decimal places", ThisYear)
        MenuItem7.Text = FillerSeqNoAdd("4 decimal places", ThisYear)
        MenuItem8.Text = FillerSeqNoAdd("Auto decimal places", ThisYear)
        MenuItem9.Text = FillerSeqNoAdd("digit grouping", ThisYear)
        MenuItem10.Text = FillerSeqNoAdd("Reference", ThisYear)
        Text = FillerSeqNoAdd("Calculator", ThisYear)

        MenuItem14.Text = FillerSeqNoAdd("Done", ThisYear)

        ' A code of any other length leaves every decimal item unchecked and Dot1 at its default
        ' 0. For "21": first character "2" checks MenuItem5 and sets Dot1 = 2, second character
        ' "1" turns grouping on.
        If Cdot1.Length = 2 Then

            Dim ChangeDdot1 As String
            ChangeDdot1 = Cdot1.Substring(0, 1)
            If ChangeDdot1 = "1" Then
                MenuItem4.Checked = True
                Dot1 = 1
            ElseIf ChangeDdot1 = "2" Then
                MenuItem5.Checked = True
                Dot1 = 2
            ElseIf ChangeDdot1 = "3" Then
                MenuItem6.Checked = True
                Dot1 = 3
            ElseIf ChangeDdot1 = "4" Then
                MenuItem7.Checked = True
                Dot1 = 4
            ElseIf ChangeDdot1 = "5" Then
                MenuItem8.Checked = True
                Dot1 = 5
            Else
                MenuItem3.Checked = True
                Dot1 = 0
            End If

            If Cdot1.Substring(1) = "1" Then
                MenuItem9.Checked = True
            Else
                MenuItem9.Checked = False
            End If
        End If
        ' Cell 35 is the current cell for the first paint, and Dot3 is 0 at this point.
        StartSeqNo = 35

        Bmp2 = Nothing
        ' Keypad canvas that every draw call in this class paints into before it is assigned to
        ' PictureBox1.
        Bmp2 = New Bitmap(240, 232)
        FillKeyLabels(1, 2, 3)
        InitDraw()
        ' Panel3 sits below the display at y = 34; MenuItem10 moves it aside and MenuItem14 puts
        ' it back here.
        Panel3.Location = New Point(0, 34)
        Panel3.Visible = True
        Me.Menu = Me.MainMenu1

        ' Label3 must hold the focus for Label3_KeyPress to receive typed digits.
        Label3.Focus()
        Sign1 = 0
    End Sub

    Private Sub InitDraw()

        ' Globals for the keypad drawing: 36 cells numbered 0 to 35, LineNo = 6 cells per row.
        OverSeqGameNo = 35
        QuantityNO = 36

        Dim i As Integer
        WideNO = 40

        SubWideNO = 38
        Dim g As Graphics = Graphics.FromImage(Bmp2)

        LineNo = 6

        ' The first call builds, places and draws all 36 cells, then drops the objects; later
        ' calls skip to the two-cell repaint.
        If Dot2 = 0 Then
            For i = 0 To OverSeqGameNo
                CalListDrawNo(i) = New SmartCalList(i)
                CalListDrawNo(i).setLocation(i)

            Next
            For i = 0 To OverSeqGameNo
                CalListDrawNo(i).draw(g)
                CalListDrawNo(i) = Nothing
            Next
            Dot2 = 1
        Else

            ' Repaints the cell tapped before, then the current StartSeqNo cell, so the current
            ' cell is drawn last.
            CalListDrawNo(Dot3) = New SmartCalList(Dot3)
            CalListDrawNo(Dot3).setLocation(Dot3)
            CalListDrawNo(Dot3).draw(g)

            CalListDrawNo(StartSeqNo) = New SmartCalList(StartSeqNo)
            CalListDrawNo(StartSeqNo).setLocation(StartSeqNo)
            CalListDrawNo(StartSeqNo).draw(g)
            CalListDrawNo(StartSeqNo) = Nothing
        End If

        ' Reassigning the image makes the picture box show the freshly painted bitmap.
        PictureBox1.Image = Bmp2
        g.Dispose()
        g = Nothing

    End Sub

    Private Sub FillKeyLabels(ByVal Cyear As Integer, ByVal Cmonth As Integer, ByVal Cday As Integer)
        Dim k As Long
        Dim DisPlayNO1 As String
        ' Character k labels cell k, read row by row, six per row: row 2 is "MR789/", so cells 14
        ' to 16 are 7, 8, 9 and cell 17 is '/'.
        DisPlayNO1 = "ABDFG%HIJKLNMR789/P^456*\#123-EC0.=+"

        For k = 0 To 35
            DisPlayNo(k) = DisPlayNO1.Substring(k, 1)
        Next


    End Sub

    Private Sub Label3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Label3.KeyPress

        '0123456789

        Dim k1 As String
        Dim k2 As Char
        k1 = e.KeyChar.ToString()

        ' Only digits and '.' are taken from the keyboard; operators come only from taps on the
        ' keypad.
        If (k1 = "1" OrElse k1 = "2" OrElse k1 = "3" OrElse k1 = "4" OrElse k1 = "5" OrElse k1 = "6" OrElse k1 = "7" OrElse k1 = "8" OrElse k1 = "9" OrElse k1 = "0" OrElse k1 = ".") Then

            k2 = e.KeyChar
            k1 = k2.ToString
            ' Same entry rule as the digit keys in picturebox1_MouseUp: with display "0" and Sign1
            ' = 0, "5" gives "5"; with "12", "3" gives "123".
            If Sign1 = 1 Then
                Label1.Text = k1
            Else
                If Not (Label1.Text = "0") Then
                    Label1.Text = Label1.Text & k1
                Else
                    Label1.Text = k1
                End If
            End If
            Sign1 = 0

        End If


    End Sub

    ''' <summary>
    ''' Returns the pending operator in ComS as a code: 1 '@' add, 2 '^' subtract, 3 '*', 4 '/', 5
    ''' 'I' power, 6 'N' remainder, and 0 when none is pending. If more than one marker were
    ''' present, the first in this order wins. HighlightOperatorKeys maps the codes back to keys 35,
    ''' 29, 23, 17, 7 and 11.
    ''' </summary>
    Function CheckCal(ByVal sTr As String) As Int16


        If (sTr.IndexOf("@") >= 0) Then
            CheckCal = 1
        ElseIf (sTr.IndexOf("^") >= 0) Then
            CheckCal = 2
        ElseIf (sTr.IndexOf("*") >= 0) Then
            CheckCal = 3
        ElseIf (sTr.IndexOf("/") >= 0) Then
            CheckCal = 4
        ElseIf (sTr.IndexOf("I") >= 0) Then
            CheckCal = 5
        ElseIf (sTr.IndexOf("N") >= 0) Then
            CheckCal = 6
        Else
            CheckCal = 0
        End If

    End Function

    Private Sub picturebox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp


        Dim x1 As Integer
        Dim y1 As Integer

        ' Cell from the touch point. With the box at 240 × 256, X 200 gives 200 × 1.03 / 40 =
        ' 5.15, column 5. Y 100 gives 100 × 1.06 / 42.67 ≈ 2.48, row 2. The cell is 2 × 6 + 5 =
        ' 17, the '/' key. The factors reach 6 near the right and lower edges, so column and row
        ' stop at 5.
        x1 = Math.Min(Int(e.X * 1.03 / (PictureBox1.Width / 6)), 5)
        y1 = Math.Min(Int(e.Y * 1.06 / (PictureBox1.Height / 6)), 5)

        Dim Mc0, St1, sCom1, sCom2 As Double
        Dim Dot2 As Integer
        Dim Mstrnum, St2 As String
        Try


            ' The old cell is saved before StartSeqNo changes, so InitDraw can repaint both cells.
            Dot3 = StartSeqNo
            StartSeqNo = y1 * 6 + x1
            FillKeyLabels(1, 2, 3)
            InitDraw()
            ' Each case below handles one cell index, laid out as the labels in FillKeyLabels.
            Select Case StartSeqNo


                ' Clears memory without touching the display: key 18 is repainted with MrOn1 = 0
                ' and MrOn2 = 1, then key 12 with MrOn2 = 0, then Mcom is zeroed.
                Case 12
                    StartSeqNo = 18
                    MrOn1 = 0
                    MrOn2 = 1

                    Dim g As Graphics = Graphics.FromImage(Bmp2)

                    CalListDrawNo(18) = New SmartCalList(18)
                    CalListDrawNo(18).setLocation(18)
                    CalListDrawNo(18).draw(g)
                    CalListDrawNo(18) = Nothing

                    MrOn2 = 0
                    StartSeqNo = 12
                    CalListDrawNo(StartSeqNo) = New SmartCalList(StartSeqNo)
                    CalListDrawNo(StartSeqNo).setLocation(StartSeqNo)
                    CalListDrawNo(StartSeqNo).draw(g)
                    CalListDrawNo(StartSeqNo) = Nothing

                    PictureBox1.Image = Bmp2
                    g.Dispose()
                    g = Nothing

                    Mcom = 0


                Case 13 ' MR

                    ' MR: the memory value replaces ComS and goes through the same formatting path
                    ' used for results.
                    MrOn3 = 0
                    ComS = CStr(Mcom)
                    ' Rounding to Dot1 places is skipped for auto mode and for exponent form, so a
                    ' value such as 1E+20 keeps its exponent.
                    If Dot1 < 5 And (Not (ComS.ToUpper.IndexOf("E") >= 0)) Then
                        ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                    End If

                    ' Long exponent strings keep the first 12 characters of the mantissa:
                    ' "1.2345678901234E+20" has E at index 15 and becomes "1.2345678901E+20".
                    If (ComS.ToUpper.IndexOf("E")) > 0 Then
                        Dot2 = ComS.ToUpper.IndexOf("E")
                        If Dot2 > 12 Then
                            Mstrnum = ComS.Substring(0, 12)
                            ComS = Mstrnum & ComS.Substring(Dot2)
                        End If
                    End If

                    ' Grouping inserts group separators. In auto mode the decimals already present
                    ' are kept: "1234.5" has 6 − 4 − 1 = 1 decimal, giving "1,234.5".
                    If MenuItem9.Checked And (Not (ComS.ToUpper.IndexOf("E") >= 0)) Then
                        If Dot1 < 5 Then
                            ComS = FormatNumber(ComS, Dot1, True, 0, True)

                        Else
                            If (ComS.IndexOf(".") >= 0) Then

                                Dot2 = ComS.Length - ComS.IndexOf(".") - 1
                                ComS = FormatNumber(ComS, Dot2, True, 0, True)
                            Else
                                ComS = FormatNumber(ComS, 0, True, 0, True)
                            End If
                        End If
                    End If

                    Label1.Text = ComS
                    ' The recalled value is shown as a finished number, so the next digit starts a
                    ' new one.
                    Sign1 = 1


                Case 18 ' M+

                    MrOn3 = 0

                    ' M+ on a display of "0" or "0.0" changes nothing, not even the memory mark on
                    ' key 18.
                    If Not (Label1.Text = "0") And Not (Label1.Text = "0.0") Then

                        StartSeqNo = 18
                        ' MrOn1 = 1 is in effect when key 18 is redrawn and stays 1 until key 12
                        ' or 31 sets it back to 0.
                        MrOn1 = 1


                        Dim g As Graphics = Graphics.FromImage(Bmp2)

                        CalListDrawNo(18) = New SmartCalList(18)
                        CalListDrawNo(18).setLocation(18)
                        CalListDrawNo(18).draw(g)
                        CalListDrawNo(18) = Nothing


                        PictureBox1.Image = Bmp2
                        g.Dispose()
                        g = Nothing

                        ' A pending operation is finished first. With the reference example 4, *,
                        ' 5, M+: ComS "4*" plus "5" gives "4*5", ComputeNumber makes it "20", and
                        ' Mcom grows by 20.
                        Dot2 = CheckCal(ComS)
                        If Dot2 > 0 Then
                            If Sign1 = 0 Then
                                ComS = ComS & Label1.Text
                                ComputeNumber()
                                Label1.Text = ComS
                                ComS = ComS
                            Else
                                ' With an operator just pressed and no new number, the marker is
                                ' dropped: "4*" becomes "4" and 4 is added.
                                ComS = ComS.Substring(0, ComS.Length - 1)
                            End If

                        Else
                            ComS = Label1.Text
                        End If
                        ' Continuing the example, 5, *, 8, M+ adds 40, so MR then shows 60.
                        Mcom = Mcom + CDbl(ComS)
                        Sign1 = 1

                    End If


                Case 19 'V

                    MrOn3 = 0
                    If (Not (Label1.Text = "0")) Then
                        ' Square root of the display, formatted like other results; the result
                        ' replaces ComS.
                        ComS = CStr(Math.Sqrt(CDbl(Label1.Text)))

                        If (Dot1 < 5) And (Not (ComS.ToUpper.IndexOf("E") >= 0)) Then
                            ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                        End If
                        If ComS.ToUpper.IndexOf("E") > 0 Then
                            Dot2 = ComS.ToUpper.IndexOf("E")
                            If Dot2 > 12 Then
                                Mstrnum = ComS.Substring(0, 12)
                                ComS = Mstrnum & ComS.Substring(Dot2)
                            End If

                        End If
                        If MenuItem9.Checked And (Not (ComS.ToUpper.IndexOf("E") >= 0)) Then
                            If Dot1 < 5 Then
                                ComS = FormatNumber(ComS, Dot1, True, 0, True)

                            Else
                                If (ComS.IndexOf(".") >= 0) Then

                                    Dot2 = ComS.Length - ComS.IndexOf(".") - 1
                                    ComS = FormatNumber(ComS, Dot2, True, 0, True)
                                Else
                                    ComS = FormatNumber(ComS, 0, True, 0, True)
                                End If
                            End If
                        End If

                        Label1.Text = ComS
                        ComS = ComS
                    End If
                    Sign1 = 1


                ' 1/x reuses ComputeNumber: display 4 gives "1/4", evaluated as 0.25 and shown as
                ' "0.25" when Dot1 = 2.
                Case 24 ' 1/v


                    MrOn3 = 0
                    If (Not (Label1.Text = "0")) Then
                        ComS = "1/" & (Label1.Text)
                        ComputeNumber()
                        Label1.Text = ComS
                        ComS = ComS
                    End If

                    Sign1 = 1

                Case 5 'e

                    ' Removes the last character; a lone "-" left over, as from "-7", becomes "0",
                    ' and a single character becomes "0". Sign1 = 0 lets typing continue on the
                    ' shortened text.
                    If Label1.Text.Length > 1 Then
                        Label1.Text = Label1.Text.Substring(0, Label1.Text.Length - 1)

                        If Label1.Text = "-" Then
                            Label1.Text = "0"
                        End If

                    Else
                        Label1.Text = "0"
                    End If
                    Sign1 = 0


                Case 25
                    If Not (Label1.Text = "0") Then

                        ' Toggles a leading minus on the display text; "0" is left as it is and
                        ' Sign1 is not changed.
                        If (Label1.Text.Substring(0, 1) = "-") Then
                            Label1.Text = Label1.Text.Substring(1)
                        Else
                            Label1.Text = "-" & Label1.Text

                        End If

                    End If

                Case 31 'MC
                    MrOn3 = 0
                    ' MC resets display, pending expression and memory, then repaints key 18 with
                    ' MrOn1 = 0 and the MC key itself, as key 12 does.
                    ComS = "0"
                    Label1.Text = "0"
                    StartSeqNo = 18
                    MrOn1 = 0
                    MrOn2 = 1

                    Dim g As Graphics = Graphics.FromImage(Bmp2)

                    CalListDrawNo(18) = New SmartCalList(18)
                    CalListDrawNo(18).setLocation(18)
                    CalListDrawNo(18).draw(g)
                    CalListDrawNo(18) = Nothing

                    MrOn2 = 0
                    StartSeqNo = 31
                    CalListDrawNo(StartSeqNo) = New SmartCalList(StartSeqNo)
                    CalListDrawNo(StartSeqNo).setLocation(StartSeqNo)
                    CalListDrawNo(StartSeqNo).draw(g)
                    CalListDrawNo(StartSeqNo) = Nothing

                    PictureBox1.Image = Bmp2
                    g.Dispose()
                    g = Nothing

                    Mcom = 0


                Case 30 ' c

                    ' Clears only the display; ComS and any pending operator stay, so "12/", C, 4,
                    ' = still yields 3.
                    Label1.Text = "0"


                Case 14, 15, 16, 20, 21, 22, 26, 27, 28, 32, 33


                    ' Digit and '.' cells take their character from the label table; the entry
                    ' rule matches Label3_KeyPress.
                    Mstrnum = DisPlayNO(StartSeqNo)
                    If Sign1 = 1 Then
                        Label1.Text = Mstrnum
                    Else
                        If Not (Label1.Text = "0") Then
                            Label1.Text = Label1.Text & Mstrnum
                        Else
                            Label1.Text = Mstrnum
                        End If
                    End If
                    Sign1 = 0


                Case 17 ' /

                    MrOn3 = 0
                    ' Operator keys share one pattern. With none pending, ComS becomes display
                    ' plus marker, as "12/". With a new number typed (Sign1 = 0), "12/" plus "4"
                    ' is evaluated to "3", shown, and "3/" is pending. With an operator just
                    ' pressed, only the marker is swapped, "12*" becoming "12/".
                    Dot2 = CheckCal(ComS)
                    If Dot2 = 0 Then
                        ComS = Label1.Text & "/"
                    Else
                        If Sign1 = 0 Then
                            ComS = ComS & Label1.Text

                            ComputeNumber()
                            Label1.Text = ComS
                            ComS = ComS & "/"
                        Else
                            ComS = ComS.Substring(0, ComS.Length - 1) & "/"
                        End If
                    End If
                    Sign1 = 1


                Case 23
                    MrOn3 = 0
                    ' Same pattern as the '/' key, with '*' as the marker.
                    Dot2 = CheckCal(ComS)
                    If Dot2 = 0 Then
                        ComS = Label1.Text & "*"
                    Else
                        If Sign1 = 0 Then

                            ComS = ComS & Label1.Text

                            ComputeNumber()
                            Label1.Text = ComS
                            ComS = ComS & "*"

                        Else
                            ComS = ComS.Substring(0, ComS.Length - 1) & "*"
                        End If
                    End If
                    Sign1 = 1


                Case 29
                    MrOn3 = 0
                    ' Subtraction is stored as '^', not '-', so a negative right operand parses:
                    ' "5^-3" splits at '^' into 5 and −3, giving 8.
                    Dot2 = CheckCal(ComS)
                    If Dot2 = 0 Then
                        ComS = Label1.Text & "^"
                    Else
                        If Sign1 = 0 Then

                            ComS = ComS & Label1.Text
                            ComputeNumber()
                            Label1.Text = ComS
                            ComS = ComS & "^"
                        Else
                            ComS = ComS.Substring(0, ComS.Length - 1) & "^"
                        End If
                    End If
                    Sign1 = 1

                Case 35
                    MrOn3 = 0
                    ' Addition is stored as '@'; a '+' would also appear inside exponent text such
                    ' as "1E+20".
                    Dot2 = CheckCal(ComS)

                    If Dot2 = 0 Then
                        ComS = Label1.Text & "@"
                    Else
                        If Sign1 = 0 Then

                            ComS = ComS & (Label1.Text)
                            ComputeNumber()
                            Label1.Text = ComS
                            ComS = ComS & "@"
                        Else
                            ComS = ComS.Substring(0, ComS.Length - 1) & "@"
                        End If
                    End If
                    Sign1 = 1

                Case 7
                    MrOn3 = 0
                    ' Power key; the marker 'I' is evaluated as St1 ^ St2 in ComputeNumber.
                    Dot2 = CheckCal(ComS)
                    If Dot2 = 0 Then
                        ComS = Label1.Text & "I"
                    Else
                        If Sign1 = 0 Then


                            ComS = ComS & Label1.Text
                            ComputeNumber()
                            Label1.Text = ComS
                            ComS = ComS & "I"


                        Else
                            ComS = ComS.Substring(0, ComS.Length - 1) & "I"
                        End If
                    End If
                    Sign1 = 1

                Case 11
                    MrOn3 = 0
                    ' Remainder key; the marker 'N' is evaluated with Mod in ComputeNumber.
                    Dot2 = CheckCal(ComS)
                    If Dot2 = 0 Then
                        ComS = Label1.Text & "N"
                    Else
                        If Sign1 = 0 Then

                            ComS = ComS & Label1.Text
                            ComputeNumber()
                            Label1.Text = ComS
                            ComS = ComS & "N"

                        Else
                            ComS = ComS.Substring(0, ComS.Length - 1) & "N"
                        End If
                    End If
                    Sign1 = 1


                Case 6 ' P

                    ' Puts the constant pi on the display, rounded to Dot1 places unless auto mode
                    ' is on.
                    Mc0 = 3.1415926535898


                    If Dot1 = 5 Then
                        Label1.Text = CStr(Mc0)
                    Else
                        Label1.Text = FormatNumber(Mc0, Dot1, True, 0, 0)
                    End If

                    Sign1 = 0

                Case 8
                    MrOn3 = 0
                    ' Cube of the display: the loop runs for Dot2 = 2 and 3, multiplying twice, so
                    ' 2 gives 4 and then 8.
                    St1 = CDbl(Label1.Text)

                    Mc0 = St1
                    Dot2 = 2

                    Do Until Dot2 > 3
                        Mc0 = Mc0 * St1
                        Dot2 = Dot2 + 1

                    Loop
                    ComS = CStr(Mc0)

                    If Dot1 = 5 Or ComS.ToUpper.IndexOf("E") > 0 Then
                        ComS = CStr(Mc0)
                    Else
                        ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                    End If
                    If ComS.ToUpper.IndexOf("E") > 0 Then
                        Dot2 = ComS.ToUpper.IndexOf("E")
                        If Dot2 > 12 Then
                            Mstrnum = ComS.Substring(0, 12)
                            ComS = Mstrnum & ComS.Substring(Dot2)
                        End If
                    End If
                    If MenuItem9.Checked And (Not (ComS.ToUpper.IndexOf("E") >= 0)) Then
                        If Dot1 < 5 Then
                            ComS = FormatNumber(ComS, Dot1, True, 0, True)

                        Else
                            If (ComS.IndexOf(".") >= 0) Then

                                Dot2 = ComS.Length - ComS.IndexOf(".") - 1
                                ComS = FormatNumber(ComS, Dot2, True, 0, True)
                            Else
                                ComS = FormatNumber(ComS, 0, True, 0, True)
                            End If
                        End If
                    End If
                    Label1.Text = ComS
                    Sign1 = 1

                Case 9
                    MrOn3 = 0
                    St2 = Label1.Text
                    ' CLng rounds to the nearest whole number, halves to even, so "5.6" is taken
                    ' as 6.
                    sCom1 = CLng(St2)

                    ' Sums every integer from n down to 1: 5 gives 5 + 4 + 3 + 2 + 1 = 15. For n ≤
                    ' 0 it sums n up to −1, so −3 gives −6 and 0 gives 0 because the loop does not
                    ' run.
                    If sCom1 > 0 Then
                        sCom2 = 0
                        For Dot2 = sCom1 To 1 Step -1
                            sCom2 = sCom2 + Dot2
                        Next

                    Else
                        sCom2 = 0
                        For Dot2 = sCom1 To -1
                            sCom2 = sCom2 + Dot2
                        Next
                    End If
                    ComS = CStr(sCom2)

                    If Dot1 = 5 Or ComS.ToUpper.IndexOf("E") > 0 Then
                        ComS = CStr(sCom2)
                    Else
                        ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                    End If

                    If ComS.ToUpper.IndexOf("E") > 0 Then
                        Dot2 = ComS.ToUpper.IndexOf("E")
                        If Dot2 > 12 Then
                            Mstrnum = ComS.Substring(0, 12)
                            ComS = Mstrnum & ComS.Substring(Dot2)
                        End If
                    End If
                    If MenuItem9.Checked And (Not (ComS.ToUpper.IndexOf("E") >= 0)) Then
                        If Dot1 < 5 Then
                            ComS = FormatNumber(ComS, Dot1, True, 0, True)
                        Else
                            If (ComS.IndexOf(".") >= 0) Then
                                Dot2 = ComS.Length - ComS.IndexOf(".") - 1
                                ComS = FormatNumber(ComS, Dot2, True, 0, True)
                            Else
                                ComS = FormatNumber(ComS, 0, True, 0, True)
                            End If
                        End If
                    End If
                    Label1.Text = ComS
                    Sign1 = 1


                Case 10
                    MrOn3 = 0
                    St2 = Label1.Text
                    sCom1 = CLng(St2)

                    ' Product from n down to 1: 5 gives 120. For n ≤ 0 the product runs from n to
                    ' −1, so −3 gives −6; 0 skips the loop and gives 1.
                    If sCom1 > 0 Then
                        sCom2 = 1
                        For Dot2 = sCom1 To 1 Step -1
                            sCom2 = sCom2 * Dot2
                        Next
                    Else
                        sCom2 = 1
                        For Dot2 = sCom1 To -1

                            sCom2 = sCom2 * Dot2
                        Next
                    End If
                    ComS = CStr(sCom2)

                    If Dot1 = 5 Or ComS.ToUpper.IndexOf("E") > 0 Then
                        ComS = CStr(sCom2)
                    Else
                        ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                    End If

                    If ComS.ToUpper.IndexOf("E") > 0 Then
                        Dot2 = ComS.ToUpper.IndexOf("E")
                        If Dot2 > 12 Then
                            Mstrnum = ComS.Substring(0, 12)
                            ComS = Mstrnum & ComS.Substring(Dot2)
                        End If
                    End If
                    If MenuItem9.Checked And (Not (ComS.ToUpper.IndexOf("E") >= 0)) Then
                        If Dot1 < 5 Then
                            ComS = FormatNumber(ComS, Dot1, True, 0, True)
                        Else
                            If (ComS.IndexOf(".") >= 0) Then

                                Dot2 = ComS.Length - ComS.IndexOf(".") - 1
                                ComS = FormatNumber(ComS, Dot2, True, 0, True)
                            Else
                                ComS = FormatNumber(ComS, 0, True, 0, True)
                            End If
                        End If
                    End If
                    Label1.Text = ComS
                    Sign1 = 1

                ' Cells 0 to 2 take the sine, cosine and tangent of the display in degrees. Cell 3
                ' is the natural log, cell 4 the base-10 log.
                Case 0, 1, 2, 3, 4
                    MrOn3 = 0
                    St1 = CDbl(Label1.Text)
                    ' Degrees to radians for the trigonometric cells: 30 becomes about 0.5236, and
                    ' sine gives 0.5, shown as "0.50" when Dot1 = 2.
                    sCom1 = St1 / 180 * 3.1415926535898


                    If StartSeqNo = 0 Then
                        Mc0 = System.Math.Sin(sCom1)
                    ElseIf StartSeqNo = 1 Then
                        Mc0 = System.Math.Cos(sCom1)
                    ElseIf StartSeqNo = 2 Then
                        Mc0 = System.Math.Tan(sCom1)
                    ElseIf StartSeqNo = 3 Then
                        Mc0 = System.Math.Log(St1)
                    ElseIf StartSeqNo = 4 Then
                        ' Base-10 log as a ratio of natural logs: 1000 gives 3, up to rounding.
                        Mc0 = System.Math.Log(St1) / System.Math.Log(10)
                    End If
                    ComS = CStr(Mc0)

                    If Dot1 = 5 Or ComS.ToUpper.IndexOf("E") > 0 Then
                        ComS = CStr(Mc0)
                    Else
                        ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                    End If

                    If ComS.ToUpper.IndexOf("E") > 0 Then
                        Dot2 = ComS.ToUpper.IndexOf("E")
                        If Dot2 > 12 Then
                            Mstrnum = ComS.Substring(0, 12)
                            ComS = Mstrnum & ComS.Substring(Dot2)
                        End If
                    End If
                    If MenuItem9.Checked And (Not (ComS.ToUpper.IndexOf("E") >= 0)) Then
                        If Dot1 < 5 Then
                            ComS = FormatNumber(ComS, Dot1, True, 0, True)
                        Else
                            If (ComS.IndexOf(".") >= 0) Then

                                Dot2 = ComS.Length - ComS.IndexOf(".") - 1
                                ComS = FormatNumber(ComS, Dot2, True, 0, True)
                            Else
                                ComS = FormatNumber(ComS, 0, True, 0, True)
                            End If
                        End If
                    End If
                    Label1.Text = ComS
                    Sign1 = 1

                  
                Case 34
                    MrOn3 = 0
                    ' '=' finishes a pending operation like the operator keys but appends no new
                    ' marker, leaving the plain result in ComS; with nothing pending it does
                    ' nothing.
                    Dot2 = CheckCal(ComS)
                    If Dot2 > 0 Then
                        If Sign1 = 0 Then

                            ComS = ComS & Label1.Text
                            ComputeNumber()
                            Label1.Text = ComS
                            ComS = ComS
                        Else
                            ComS = ComS.Substring(0, ComS.Length - 1)
                        End If

                    End If
                    Sign1 = 1

            End Select

            ' Runs after every key so the operator keys always reflect the marker left in ComS.
            HighlightOperatorKeys()

            ' Shows a leading '.' as "0.", for example after '.' is tapped on an empty entry; this
            ' fix is the only place the text is cut to 16 characters.
            If Label1.Text.Substring(0, 1) = "." Then
                Label1.Text = "0" & Label1.Text
                If Label1.Text.Length > 16 Then
                    Label1.Text = Label1.Text.Substring(0, 16)
                End If
            End If

        Catch ex As Exception

            ' Any conversion or arithmetic that throws in the cases above, such as CDbl or CLng on
            ' display text that is not a number, ends here with a message and leaves the state as
            ' it was at the throw.
            St2 = FillerSeqNoAdd("Error:Cannot computing", ThisYear)
            MsgBox(St2, 0, Smes1)

        End Try
        ' A message box takes the focus; Label3 gets it back for Label3_KeyPress.
        Label3.Focus()

    End Sub

    Function HighlightOperatorKeys()

        '17 /
        '23 *
        '29 ^
        '7 I
        '11 N


        Dim Dot5 As Integer
        Dim Dot2 As Integer

        ' Operator code of the pending expression, 0 when none; a local Dot2 keeps the field used
        ' by InitDraw untouched.
        Dot2 = CheckCal(ComS)

        Dim g5 As Graphics = Graphics.FromImage(Bmp2)
        ' All six operator keys (17, 23, 29, 35, 7 and 11) are repainted with MrOn2 = 1, using
        ' MrOn3 as set by the key handler before this call.
        MrOn2 = 1

        For Dot5 = 17 To 35 Step 6

            CalListDrawNo(Dot5) = New SmartCalList(Dot5)
            CalListDrawNo(Dot5).setLocation(Dot5)
            CalListDrawNo(Dot5).draw(g5)
            CalListDrawNo(Dot5) = Nothing

        Next


        Dot5 = 7

        CalListDrawNo(Dot5) = New SmartCalList(Dot5)
        CalListDrawNo(Dot5).setLocation(Dot5)
        CalListDrawNo(Dot5).draw(g5)
        CalListDrawNo(Dot5) = Nothing

        Dot5 = 11

        CalListDrawNo(Dot5) = New SmartCalList(Dot5)
        CalListDrawNo(Dot5).setLocation(Dot5)
        CalListDrawNo(Dot5).draw(g5)
        CalListDrawNo(Dot5) = Nothing

        ' The key for the pending operator is drawn once more after MrOn3 takes its code, so it is
        ' painted over the plain redraw above.
        If Dot2 > 0 Then

            Select Case Dot2
                Case 4
                    MrOn3 = 4
                    CalListDrawNo(17) = New SmartCalList(17)
                    CalListDrawNo(17).setLocation(17)
                    CalListDrawNo(17).draw(g5)
                    CalListDrawNo(17) = Nothing


                Case 3
                    MrOn3 = 3
                    CalListDrawNo(23) = New SmartCalList(23)
                    CalListDrawNo(23).setLocation(23)
                    CalListDrawNo(23).draw(g5)
                    CalListDrawNo(23) = Nothing

                Case 2
                    MrOn3 = 2
                    CalListDrawNo(29) = New SmartCalList(29)
                    CalListDrawNo(29).setLocation(29)
                    CalListDrawNo(29).draw(g5)
                    CalListDrawNo(29) = Nothing

                Case 1
                    MrOn3 = 1
                    CalListDrawNo(35) = New SmartCalList(35)
                    CalListDrawNo(35).setLocation(35)
                    CalListDrawNo(35).draw(g5)

                    CalListDrawNo(35) = Nothing

                Case 5
                    MrOn3 = 5
                    CalListDrawNo(7) = New SmartCalList(7)
                    CalListDrawNo(7).setLocation(7)
                    CalListDrawNo(7).draw(g5)
                    CalListDrawNo(7) = Nothing

                Case 6
                    MrOn3 = 6
                    CalListDrawNo(11) = New SmartCalList(11)
                    CalListDrawNo(11).setLocation(11)
                    CalListDrawNo(11).draw(g5)
                    CalListDrawNo(11) = Nothing
            End Select

        End If

        ' MrOn2 goes back to 0 before the final draw, so a tapped operator key is painted last
        ' with MrOn2 = 0.
        MrOn2 = 0
        If StartSeqNo = 35 Or StartSeqNo = 29 Or StartSeqNo = 23 Or StartSeqNo = 17 Or StartSeqNo = 7 Or StartSeqNo = 11 Then
            CalListDrawNo(StartSeqNo) = New SmartCalList(StartSeqNo)
            CalListDrawNo(StartSeqNo).setLocation(StartSeqNo)
            CalListDrawNo(StartSeqNo).draw(g5)
            CalListDrawNo(StartSeqNo) = Nothing

        End If

        PictureBox1.Image = Bmp2
        g5.Dispose()
        g5 = Nothing

    End Function


    Function ComputeNumber()

        '17 /
        '23 *
        '29 ^
        '7 I
        '11 N


        Dim St1, St2, St3 As Double
        Dim MStr1 As String
        Dim Dot5 As Integer
        Dim Dot2 As Integer


        ' Counts the operations carried out; the final exponent trimming and grouping run only
        ' when this is above 0.
        Dot5 = 0


        ' Markers are tested in a fixed order; each branch parses both sides of the first marker
        ' it finds and replaces ComS with the result, so later tests look at the result text.
        If (ComS.IndexOf("@") >= 0) Then
            Dot2 = ComS.IndexOf("@")

            ' An empty left side counts as 0: "@5" gives 0 + 5.
            If (Not Dot2 = 0) Then
                St1 = CDbl(ComS.Substring(0, Dot2))
            Else
                St1 = 0
            End If

            ' An empty right side also counts as 0: "7@" gives 7.
            If (Not Dot2 = ComS.Length - 1) Then
                St2 = CDbl(ComS.Substring(Dot2 + 1))
            Else
                St2 = 0
            End If

            ' Auto mode keeps the raw result text; otherwise the result is rounded to Dot1 places
            ' unless it is in exponent form.
            If Dot1 = 5 Then
                ComS = CStr(St1 + St2)
            Else
                ComS = CStr(St1 + St2)
                If Not ComS.ToUpper.IndexOf("E") >= 0 Then

                    ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                End If
            End If
            Dot5 = Dot5 + 1
        End If

        ' Subtraction marker: "10^4" gives 6, and "10^-4" gives 14.
        If (ComS.IndexOf("^") >= 0) Then
            Dot2 = ComS.IndexOf("^")


            If (Not Dot2 = 0) Then
                St1 = CDbl(ComS.Substring(0, Dot2))
            Else
                St1 = 0
            End If

            If (Not Dot2 = ComS.Length - 1) Then
                St2 = CDbl(ComS.Substring(Dot2 + 1))
            Else
                St2 = 0
            End If


            If Dot1 = 5 Then
                ComS = CStr(St1 - St2)
            Else
                ComS = CStr(St1 - St2)
                If Not ComS.ToUpper.IndexOf("E") >= 0 Then
                    ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                End If
            End If
            Dot5 = Dot5 + 1
        End If


        If (ComS.IndexOf("*") >= 0) Then
            Dot2 = ComS.IndexOf("*")


            If (Not Dot2 = 0) Then
                St1 = CDbl(ComS.Substring(0, Dot2))
            Else
                St1 = 0
            End If

            If (Not Dot2 = ComS.Length - 1) Then
                St2 = CDbl(ComS.Substring(Dot2 + 1))
            Else
                St2 = 0
            End If


            If Dot1 = 5 Then
                ComS = CStr(St1 * St2)
            Else
                ComS = CStr(St1 * St2)
                If Not ComS.ToUpper.IndexOf("E") >= 0 Then
                    ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                End If
            End If
            Dot5 = Dot5 + 1

        End If

        ' Division: "12/4" gives 3, shown as "3.00" when Dot1 = 2.
        If (ComS.IndexOf("/") >= 0) Then
            Dot2 = ComS.IndexOf("/")

            If (Not Dot2 = 0) Then
                St1 = CDbl(ComS.Substring(0, Dot2))

            Else
                St1 = 0
            End If

            If (Not Dot2 = ComS.Length - 1) Then
                St2 = CDbl(ComS.Substring(Dot2 + 1))
            Else
                St2 = 0

            End If


            If Dot1 = 5 Then
                ComS = CStr(St1 / St2)
            Else

                ComS = CStr(St1 / St2)
                If Not ComS.ToUpper.IndexOf("E") >= 0 Then
                    ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                End If
            End If
            Dot5 = Dot5 + 1
        End If

        If (ComS.IndexOf("I") >= 0) Then
            Dot2 = ComS.IndexOf("I")

            If (Not Dot2 = 0) Then
                St1 = CDbl(ComS.Substring(0, Dot2))

            Else
                St1 = 0
            End If

            If (Not Dot2 = ComS.Length - 1) Then
                St2 = CDbl(ComS.Substring(Dot2 + 1))
            Else
                St2 = 0

            End If


            If Dot1 = 5 Then

                ' An exponent of 0 is answered with "1" directly, without St1 ^ St2.
                If St2 = 0 Then
                    ComS = "1"
                Else
                    ' 2I3 gives 8, 2I-1 gives 0.5 and 4I0.5 gives 2. Exponent 0 gives "1".
                    St3 = St1 ^ St2


                    ComS = CStr(St3)
                End If


            Else

                If St2 = 0 Then
                    ComS = "1"
                Else
                    St3 = St1 ^ St2


                    ComS = CStr(St3)
                End If

                If Not ComS.ToUpper.IndexOf("E") >= 0 Then
                    ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                End If
            End If
            Dot5 = Dot5 + 1
        End If

        If (ComS.IndexOf("N") >= 0) Then
            Dot2 = ComS.IndexOf("N")

            If (Not Dot2 = 0) Then
                St1 = CDbl(ComS.Substring(0, Dot2))

            Else
                St1 = 0
            End If

            If (Not Dot2 = ComS.Length - 1) Then
                St2 = CDbl(ComS.Substring(Dot2 + 1))
            Else
                St2 = 0

            End If


            If Dot1 = 5 Then
                ' Remainder of Double operands: "7N3" gives 1, and "7.5N2" gives 1.5.
                ComS = CStr(St1 Mod St2)
            Else

                ComS = CStr(St1 Mod St2)
                If Not ComS.ToUpper.IndexOf("E") >= 0 Then
                    ComS = FormatNumber(ComS, Dot1, True, 0, 0)
                End If
            End If
            Dot5 = Dot5 + 1
        End If

        If Dot5 > 0 Then
            If ComS.ToUpper.IndexOf("E") > 0 Then
                Dot2 = ComS.ToUpper.IndexOf("E")
                ' Same trimming as in the key handlers: a mantissa longer than 12 characters is
                ' cut to 12 and the exponent part appended.
                If Dot2 > 12 Then
                    MStr1 = ComS.Substring(0, 12)
                    ComS = MStr1 & ComS.Substring(Dot2)
                End If
            End If


            ' Digit grouping runs last, on the rounded text, so it does not add or remove
            ' decimals.
            If MenuItem9.Checked And (Not (ComS.ToUpper.IndexOf("E") >= 0)) Then
                If Dot1 < 5 Then
                    ComS = FormatNumber(ComS, Dot1, True, 0, True)
                Else
                    If (ComS.IndexOf(".") >= 0) Then
                        Dot2 = ComS.Length - ComS.IndexOf(".") - 1
                        ComS = FormatNumber(ComS, Dot2, True, 0, True)
                    Else
                        ComS = FormatNumber(ComS, 0, True, 0, True)
                    End If
                End If
            End If
        End If
    End Function
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click


        Dim D1 As String

        ' Saves the settings as a two-character code read back by SmartCalculate_Load: 2 decimal
        ' places with grouping gives "21", auto with grouping "51".
        If (System.IO.File.Exists(OpenDataDir & "CalculateSelectdot.txt") = True) Then
            System.IO.File.Delete(OpenDataDir & "CalculateSelectdot.txt")
        End If

        If (System.IO.File.Exists(OpenDataDir & "CalculateSelectdot.txt") = False) Then
            Dim objWriter As New System.IO.StreamWriter(OpenDataDir & "CalculateSelectdot.txt", False, System.Text.Encoding.UTF8)

            ' The first checked item among MenuItem3 to MenuItem8 gives the decimal digit, 0 to 5,
            ' matching the Dot1 values set by their click handlers.
            If MenuItem3.Checked = True Then
                D1 = "0"
            ElseIf MenuItem4.Checked Then
                D1 = "1"
            ElseIf MenuItem5.Checked Then
                D1 = "2"
            ElseIf MenuItem6.Checked Then
                D1 = "3"
            ElseIf MenuItem7.Checked = True Then
                D1 = "4"
            ElseIf MenuItem8.Checked Then
                D1 = "5"
            End If

            ' The second character is "1" when grouping is on and "0" when it is off.
            If MenuItem9.Checked = True Then

                D1 = D1 & "1"
            Else
                D1 = D1 & "0"
            End If

            objWriter.WriteLine(D1)
            objWriter.Close()
        End If

        ' Releases the cell array and the picture box before the form closes.
        CalListDrawNo = Nothing

        PictureBox1.Dispose()
        Me.Close()
        MyBase.Dispose()

    End Sub
    
    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click

        ' The decimal choice takes effect on the next computed or recalled value; the current
        ' display is not reformatted.
        ItemCheckF()
        MenuItem3.Checked = True
        Dot1 = 0

    End Sub


    Private Sub MenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem4.Click

        ItemCheckF()
        MenuItem4.Checked = True
        Dot1 = 1


    End Sub


    Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem5.Click

        ItemCheckF()
        MenuItem5.Checked = True
        Dot1 = 2

    End Sub

    Private Sub MenuItem6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem6.Click

        ItemCheckF()
        MenuItem6.Checked = True
        Dot1 = 3

    End Sub

    Private Sub MenuItem7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem7.Click

        ItemCheckF()
        MenuItem7.Checked = True
        Dot1 = 4

    End Sub

    Private Sub MenuItem8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem8.Click

        ItemCheckF()
        MenuItem8.Checked = True
        Dot1 = 5

    End Sub

    
    Private Sub MenuItem9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        ' Grouping is a separate on/off toggle, independent of the decimal-place group.
        If MenuItem9.Checked = True Then
            MenuItem9.Checked = False
        Else
            MenuItem9.Checked = True
        End If

    End Sub

    Private Sub MenuItem10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem10.Click


        ' Fills the reference page with usage examples for M+, MR, MC, the sum key and the
        ' factorial key.
        Label6.Text = "2.M+,MR,MC Using"
        Label7.Text = "Exp:(4*5)+(5*8)"
        Label2.Text = "[4],[*],[5],[M+]"
        Label10.Text = "[5],[*],[8],[M+],[MR] A:60"
        Label5.Text = "MC:cancel"
        Label4.Text = "[5],[N+] 5+4+3+2+1 A:15"
        Label8.Text = "[5],[N!] 5*4*3*2*1 A:120"
        Me.Menu = Me.MainMenu5

        ' Moves Panel3 to x = −240 and swaps to MainMenu5; MenuItem14 restores both.
        Panel3.Location = New Point(-240, 0)


    End Sub
    Private Sub MenuItem14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        ' Goes back to the calculator menu and returns Panel3 to its starting place at (0, 34).
        Me.Menu = Me.MainMenu1
        Panel3.Location = New Point(0, 34)

    End Sub

End Class

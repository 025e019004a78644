Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports PdaTInventorySto

<Collection("Program")>
Public Class MainWindowTests
    <Fact>
    Public Sub LanguageItemTranslatesTheMenusAndChecksItselfAlone()
        Using main As smartesalemain = StartMain()
            ' Picking German leaves MenuItem57 the only checked language item and translates the
            ' menu texts, Smes1 and the memory label; the label pattern accepts a comma or dot in
            ' the number.
            main.MenuItem57.PerformClick()
            Assert.Equal({main.MenuItem57}, main.MenuItem9.MenuItems.Cast(Of MenuItem)().Where(Function(m) m.Checked))
            Assert.Equal({"Fertig", "Menü", "Wörterbuch(En-Sp)", "Wörterbuch(Sp-En)", "Rechner", "Registrieren", "Info", "Sprache", "Englisch"},
                         {main.MenuItem1, main.MenuItem2, main.MenuItem7, main.MenuItem17, main.MenuItem8, main.MenuItem25, main.MenuItem15, main.MenuItem9, main.MenuItem55}.Select(Function(m) m.Text))
            Assert.Equal("Information", Smes1)
            Assert.Matches("^Verfügbar [0-9,.]+MB$", main.Label20.Text)
            ' Japanese and then English each take the check for themselves alone and retranslate
            ' the same texts.
            main.MenuItem61.PerformClick()
            Assert.Equal({main.MenuItem61}, main.MenuItem9.MenuItems.Cast(Of MenuItem)().Where(Function(m) m.Checked))
            Assert.Equal("電卓", main.MenuItem8.Text)
            Assert.Equal("情報", Smes1)
            main.MenuItem55.PerformClick()
            Assert.Equal("Done", main.MenuItem1.Text)
            Assert.Equal("Dictionary(En-Sp)", main.MenuItem7.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsItsPanelAndDoneBringsBackTheMainMenu()
        Using main As smartesalemain = StartMain()
            main.MenuItem15.PerformClick()
            Assert.True(main.Panel2.Visible)
            Assert.Same(main.MainMenu3, main.Menu)
            main.MenuItem5.PerformClick()
            Assert.False(main.Panel2.Visible)
            Assert.Same(main.MainMenu1, main.Menu)
            Assert.Equal("Trail 7/7", main.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RegisterShowsTheDeviceIdAndRefusesBadKeys()
        Using main As smartesalemain = StartMain()
            main.MenuItem25.PerformClick()
            Assert.True(main.Panel1.Visible)
            Assert.Same(main.MainMenu2, main.Menu)
            ' The register panel shows characters 10 to 17 of the device ID, which lie inside its
            ' 20-digit first part.
            Assert.Equal(main.GetDeviceID().Substring(10, 8), main.TextBox3.Text)
            ' The key checks come in order: a non-digit is refused first, then a length other than
            ' 20, and twenty zeros pass both yet fail as a key.
            main.TextBox15.Text = "1234a"
            Assert.Equal({"Only numeric character"}, Messages(Sub() main.MenuItem28.PerformClick()))
            main.TextBox15.Text = "1234567890"
            Assert.Equal({"Only 20 numerics"}, Messages(Sub() main.MenuItem28.PerformClick()))
            main.TextBox15.Text = "00000000000000000000"
            Assert.Equal({"Register incorrect"}, Messages(Sub() main.MenuItem28.PerformClick()))
            main.MenuItem10.PerformClick()
            Assert.False(main.Panel1.Visible)
            Assert.Same(main.MainMenu1, main.Menu)
            Assert.Equal("Trail 7/7", main.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AStoredKeyIsRefusedWhenSubmittedAgain()
        ' The registry is written before the window exists, so Load reads it: with twenty zeros
        ' stored as the key the window opens as Expired although the trial began today, and the
        ' register box holds the stored key.
        NewDataFolder()
        StoreTrial("00000000000000000000", Date.Today)
        Using main As New smartesalemain
            main.Show()
            Assert.Equal("Expired", main.Text)
            main.MenuItem25.PerformClick()
            Assert.Equal("00000000000000000000", main.TextBox15.Text)
            Assert.Equal({"the registration key was used"}, Messages(Sub() main.MenuItem28.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub DoneEndsTheProgram()
        NewDataFolder()
        Registry.CurrentUser.DeleteSubKeyTree(TrialKey, False)
        Dim ended As Boolean = False
        Dim program As New Threading.Thread(
            Sub()
                Dim main As New smartesalemain
                ' The click is posted with BeginInvoke so it runs inside Application.Run's message
                ' loop after Load returns; ended is read only after Run exits, and the 30-second
                ' Join keeps a hang from stalling the run.
                AddHandler main.Load, Sub() main.BeginInvoke(New MethodInvoker(Sub() main.MenuItem1.PerformClick()))
                Application.Run(main)
                ended = main.IsDisposed
            End Sub)
        program.Start()
        Assert.True(program.Join(30000))
        Assert.True(ended)
    End Sub

    <Fact>
    Public Sub LastTrialDayStillRunsTheGuardedCommands()
        ' A trial begun seven days ago shows 0/7 yet still opens the calculator without a message;
        ' the calculator is closed again so no extra form outlives the test.
        Using main As smartesalemain = StartMain(Date.Today.AddDays(-7))
            Assert.Equal("Trail 0/7", main.Text)
            Assert.Empty(Messages(Sub() main.MenuItem8.PerformClick()))
            Application.OpenForms.OfType(Of SmartCalculate)().Single().Close()
        End Using
    End Sub

    <Fact>
    Public Sub AfterTheTrialTheGuardedCommandsRefuseAndLookUpKeepsTwoLetters()
        ' On day eight typing is cut to two letters, "cat" to "ca", which still finds Cat as the
        ' first headword at or after it, and every guarded toolbar button and menu item gives the
        ' same refusal.
        Using main As smartesalemain = StartMain(Date.Today.AddDays(-8))
            Assert.Equal("Expired", main.Text)
            Const Refusal As String = "Only run in registered mode"
            Assert.Equal({Refusal}, Messages(Sub() main.MenuItem8.PerformClick()))
            Assert.Empty(Application.OpenForms.OfType(Of SmartCalculate)())
            main.MenuItem7.PerformClick()
            main.TextBox41.Text = "cat"
            Assert.Equal("ca", main.TextBox41.Text)
            Assert.Equal("Dic:3/12", main.Text)
            For Each button As Integer In {6, 7, 8}
                Assert.Equal({Refusal}, Messages(Sub() Toolbar(main, button)))
            Next
            Assert.Equal({Refusal}, Messages(Sub() main.MenuItem44.PerformClick()))
            Assert.Equal({Refusal}, Messages(Sub() main.MenuItem11.PerformClick()))
            Assert.False(main.Panel6.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub MarshalPdaCopiesIntoZeroedLocalMemoryAndKeepsItOnReAlloc()
        ' Five UTF-16 characters take 10 bytes, so the zero at offset 10 is the terminator;
        ' reallocating to 400 bytes keeps the text.
        Dim text As IntPtr = MarshalPda.StringToHLocalUni("héllo")
        Assert.Equal("héllo", Marshal.PtrToStringUni(text))
        Assert.Equal(0, Marshal.ReadInt16(text, 10))
        Dim moved As IntPtr = MarshalPda.ReAllocHLocal(text, 400)
        Assert.Equal("héllo", Marshal.PtrToStringUni(moved))
        MarshalPda.FreeHLocal(moved)

        ' Nothing and 0 both give a zero pointer, 7 gives a block whose first eight bytes read
        ' zero, and freeing a zero pointer does not throw.
        Assert.Equal(IntPtr.Zero, MarshalPda.StringToHLocalUni(Nothing))
        Assert.Equal(IntPtr.Zero, MarshalPda.IntToHLocalUni(0))
        Dim number As IntPtr = MarshalPda.IntToHLocalUni(7)
        Assert.NotEqual(IntPtr.Zero, number)
        Assert.Equal(0L, Marshal.ReadInt64(number))
        MarshalPda.FreeHLocal(number)
        MarshalPda.FreeHLocal(IntPtr.Zero)

        Dim foreign As New IntPtr(12345)
        ' A pointer not from the local heap fails on free with Win32 error 6
        ' (ERROR_INVALID_HANDLE) and on reallocation with OutOfMemoryException.
        Assert.Equal(6, Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() MarshalPda.FreeHLocal(foreign)).NativeErrorCode)
        Assert.Throws(Of OutOfMemoryException)(Sub() MarshalPda.ReAllocHLocal(foreign, 8))
    End Sub
End Class

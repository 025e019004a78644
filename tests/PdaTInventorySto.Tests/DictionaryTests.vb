Imports PdaTInventorySto

''' <summary>
''' Joins the "Program" collection, so xUnit runs these tests one after another with the other
''' classes in it, and the SavedTrialKey fixture is made once before the first of them and disposed
''' after the last.
''' </summary>
<Collection("Program")>
Public Class DictionaryTests
    ''' <summary>Forty entries word01…word40; "zeta" stands in the translations of 5, 20 and 33.</summary>
    Private Shared Sub WriteFortyEntries()
        ' Overwrites the shipped English-Spanish file in the current data folder, so it belongs
        ' after StartMain has made that folder and before MenuItem7 opens the dictionary; the
        ' two-digit numbers keep alphabetical order equal to entry order, and entry 33 is numbered
        ' "    21", Hex(33) padded to six.
        WriteDictionary("E-SDalderixDic.dtb", "E", "(S)",
            Enumerable.Range(1, 40).Select(Function(i) {"word" & i.ToString("00"), "palabra " & i & If(i = 5 OrElse i = 20 OrElse i = 33, " zeta", "")}))
    End Sub

    <Fact>
    Public Sub BothDirectionsOpenOnTheirFirstEntry()
        ' The shipped file has twelve entries and the first is current; in DisPlayNo the current
        ' entry's row begins with B and the other rows with W, as rows 0 and 1 show.
        Using main As smartesalemain = OpenEnglishSpanish()
            Assert.True(main.Panel13.Visible)
            Assert.Same(main.MainMenu6, main.Menu)
            Assert.Equal("Dic:1/12", main.Text)
            Assert.Equal("B~Apple(E)~(S)manzana~B~", DisPlayNo(0))
            Assert.Equal("W~Book(E)~(S)libro~B~", DisPlayNo(1))
            main.MenuItem17.PerformClick()
            Assert.Equal("Dic:1/12", main.Text)
            Assert.Equal("B~Agua(S)~(E)water~B~", DisPlayNo(0))
        End Using
    End Sub

    <Fact>
    Public Sub TypingJumpsToTheFirstEntryAtOrAfterTheText()
        Using main As smartesalemain = OpenEnglishSpanish()
            ' Each change of the text moves to the first headword at or after it: "ho" and "ha"
            ' both land on House, entry 6, since no headword lies between them.
            main.TextBox41.Text = "ho"
            Assert.Equal("Dic:6/12", main.Text)
            Assert.StartsWith("B~House(E)", DisPlayNo(0))
            main.TextBox41.Text = "ha"
            Assert.Equal("Dic:6/12", main.Text)
            ' Past the last headword the title shows 7, the top row of the final six-row page,
            ' which runs from Moon (7) to Water (12) as the "w" step below shows.
            main.TextBox41.Text = "zz"
            Assert.Equal("Dic:7/12", main.Text)
            main.TextBox41.Text = "w"
            Assert.Equal("Dic:12/12", main.Text)
            Assert.StartsWith("W~Moon(E)", DisPlayNo(0))
            Assert.StartsWith("B~Water(E)", DisPlayNo(5))
            main.TextBox41.Text = ""
            Assert.Equal("Dic:1/12", main.Text)
        End Using
    End Sub

    <Fact>
    Public Sub KeypadTypesLettersSwitchesToAccentsAndDeletes()
        Using main As smartesalemain = OpenEnglishSpanish()
            ' Row r gives y = 16r + 4 and column c gives x = CInt((c + 0.5) * 240 / 14 / 1.06), so
            ' column 0 gives 8, column 2 gives 40 and column 13 gives 218.
            Dim key As Action(Of Integer, Integer) =
                Sub(row, column) Tap(main.PictureBox3, "OnMouseUp", CInt((column + 0.5) * 240 / 14 / 1.06), row * 16 + 4)
            key(0, 2)
            Assert.Equal("c", main.TextBox41.Text)
            Assert.Equal("Dic:3/12", main.Text)
            key(0, 0)
            Assert.Equal("ca", main.TextBox41.Text)
            key(0, 13)
            Assert.Equal("c", main.TextBox41.Text)
            Dim plain As System.Drawing.Image = main.PictureBox3.Image
            ' Key (1, 13) only swaps the keypad picture and types nothing; on the new picture (0,
            ' 0) gives à and (1, 12) gives ¿, and a second tap on (1, 13) swaps again before (1,
            ' 0) adds n.
            key(1, 13)
            Assert.NotSame(plain, main.PictureBox3.Image)
            Assert.Equal("c", main.TextBox41.Text)
            key(0, 0)
            Assert.Equal("cà", main.TextBox41.Text)
            key(1, 12)
            Assert.Equal("cà¿", main.TextBox41.Text)
            key(1, 13)
            key(1, 0)
            Assert.Equal("cà¿n", main.TextBox41.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TapSelectsAnEntryAndCopiesItsHeadwordThenItsTranslation()
        Using main As smartesalemain = OpenEnglishSpanish()
            ' A mouse-down at y 70 makes the third row, Cat, current without scrolling, since row
            ' 0 still shows Apple, and copies the headword in lower case into the box.
            Tap(main.PictureBox2, "OnMouseDown", 20, 70)
            Assert.Equal("Dic:3/12", main.Text)
            Assert.StartsWith("B~Cat(E)", DisPlayNo(2))
            Assert.StartsWith("W~Apple(E)", DisPlayNo(0))
            Assert.Equal("cat", main.TextBox41.Text)
            Tap(main.PictureBox2, "OnMouseDown", 20, 70)
            Assert.Equal("gato", main.TextBox41.Text)
            Assert.Equal("Dic:3/12", main.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarPagesThroughTheListAndLeaves()
        Dim main As smartesalemain = StartMain()
        Using main
            WriteFortyEntries()
            main.MenuItem7.PerformClick()
            Assert.Equal("Dic:1/40", main.Text)
            ' Buttons 4 and 3 move five entries down and up (1, 6, 11, then 6 and 1); button 5
            ' jumps to the last page, rows 35 to 40 (40 − 6 + 1), with Word40 on row 5 unmarked.
            Toolbar(main, 4)
            Assert.Equal("Dic:6/40", main.Text)
            Toolbar(main, 4)
            Assert.Equal("Dic:11/40", main.Text)
            Toolbar(main, 3)
            Assert.Equal("Dic:6/40", main.Text)
            Toolbar(main, 3)
            Assert.Equal("Dic:1/40", main.Text)
            Toolbar(main, 5)
            Assert.Equal("Dic:35/40", main.Text)
            Assert.StartsWith("W~Word40(E)", DisPlayNo(5))
            Toolbar(main, 3)
            Assert.Equal("Dic:30/40", main.Text)
            Toolbar(main, 4)
            Assert.Equal("Dic:35/40", main.Text)
            Toolbar(main, 4)
            Assert.Equal("Dic:40/40", main.Text)
            Assert.StartsWith("B~Word40(E)", DisPlayNo(5))
            Toolbar(main, 2)
            Assert.Equal("Dic:1/40", main.Text)

            ' Button 1 slides the list picture 224 pixels left and swaps in MainMenu8; MenuItem31
            ' slides it back to 0 with MainMenu6.
            Toolbar(main, 1)
            Assert.Equal(-224, main.PictureBox2.Left)
            Assert.Same(main.MainMenu8, main.Menu)
            main.MenuItem31.PerformClick()
            Assert.Equal(0, main.PictureBox2.Left)
            Assert.Same(main.MainMenu6, main.Menu)
            ' "word2" sorts before "word20", so the first headword at or after it is entry 20.
            main.TextBox41.Text = "word2"
            Assert.Equal("Dic:20/40", main.Text)
            Toolbar(main, 1)
            Toolbar(main, 1)
            Assert.Equal(0, main.PictureBox2.Left)
            Assert.Same(main.MainMenu6, main.Menu)

            ' Button 0 leaves the dictionary: the panel hides, MainMenu1 returns and the title
            ' shows the trial days again; MenuItem4 does the same after MenuItem7 reopens it.
            Toolbar(main, 0)
            Assert.False(main.Panel13.Visible)
            Assert.Same(main.MainMenu1, main.Menu)
            Assert.Equal("Trail 7/7", main.Text)
            main.MenuItem7.PerformClick()
            main.MenuItem4.PerformClick()
            Assert.False(main.Panel13.Visible)
            Assert.Same(main.MainMenu1, main.Menu)

            ' Entries 6 to 10 and 11 to 15 are 5118 bytes each, so the 5120 bytes that End and Up
            ' read back from the top row begin with the CR LF they look for sixth.
            WriteDictionary("E-SDalderixDic.dtb", "E", "(S)", Enumerable.Range(1, 16).Select(
                Function(i) {"w" & i.ToString("00"), New String("x"c, If(i < 6 OrElse i = 16, 1, If(i Mod 5 = 0, 1003, 1005)))}))
            ' Reopening reads the new sixteen-entry file; w06 to w09 each take 17 characters
            ' before their 1005 x's plus CR LF, 1024 bytes, and w10 takes 1022, giving the 5118.
            main.MenuItem7.PerformClick()
            Toolbar(main, 5)
            Assert.Equal("Dic:11/16", main.Text)
            Toolbar(main, 3)
            Assert.Equal("Dic:6/16", main.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SearchMarksTheMatchAndRemembersTheText()
        Using main As smartesalemain = OpenEnglishSpanish()
            main.TextBox41.Text = "gato"
            ' Button 6 finds the first entry whose line holds the text, here gato in Cat's
            ' translation, shows it on row 0 and ends that row with A instead of B, with no
            ' message.
            Assert.Empty(Messages(Sub() Toolbar(main, 6)))
            Assert.Equal("Dic:3/12", main.Text)
            Assert.Equal("B~Cat(E)~(S)gato~A~", DisPlayNo(0))
            Assert.EndsWith("B~", DisPlayNo(1))
            ' A found text becomes the first field of the search-text file's first line, ahead of
            ' SearchText and Condition.
            Assert.Equal("gato,SearchText,Condition,", File.ReadAllLines("DalderixDicSearchtext.txt")(0))

            main.TextBox41.Text = "xyz"
            Assert.Equal({"Search text:xyz Not found"}, Messages(Sub() Toolbar(main, 6)))
            main.TextBox41.Text = ""
            Assert.Equal({"please input search text"}, Messages(Sub() Toolbar(main, 6)))
        End Using
    End Sub

    <Fact>
    Public Sub FindNextAndFindLastMoveBetweenMatchesAcrossPages()
        Using main As smartesalemain = StartMain()
            WriteFortyEntries()
            main.MenuItem7.PerformClick()
            main.TextBox41.Text = "zeta"
            Toolbar(main, 6)
            Assert.Equal("Dic:5/40", main.Text)
            Toolbar(main, 8)
            Assert.Equal("Dic:20/40", main.Text)
            Toolbar(main, 8)
            Assert.Equal("Dic:33/40", main.Text)
            ' A third Find next (button 8) finds nothing after 33; besides the message the title
            ' moves to 35, the top of the last page.
            Assert.Equal({"Find next:zeta Not found"}, Messages(Sub() Toolbar(main, 8)))
            Assert.Equal("Dic:35/40", main.Text)
            ' Find last (button 7) goes back to 33 and 20; one more press from 20 leaves the title
            ' at 1/40, and the press after that reports that nothing earlier holds zeta.
            Toolbar(main, 7)
            Assert.Equal("Dic:33/40", main.Text)
            Toolbar(main, 7)
            Assert.Equal("Dic:20/40", main.Text)
            Toolbar(main, 7)
            Assert.Equal("Dic:1/40", main.Text)
            Assert.Equal({"Find last:zeta Not found"}, Messages(Sub() Toolbar(main, 7)))
        End Using
    End Sub

    <Fact>
    Public Sub RecentSearchesFillTheBoxWithoutALookUp()
        Using main As smartesalemain = OpenEnglishSpanish()
            main.TextBox41.Text = "gato"
            Toolbar(main, 6)
            main.TextBox41.Text = "perro"
            Toolbar(main, 6)
            main.Button7.PerformClick()
            Assert.True(main.ListBox1.Visible)
            Assert.Equal({"perro", "gato", "SearchText", "Condition"}, main.ListBox1.Items.Cast(Of String)())
            Dim title As String = main.Text
            ' Picking an item copies it into the box but, as the saved title proves, makes no
            ' look-up, and the list hides.
            main.ListBox1.SelectedIndex = 1
            Assert.Equal("gato", main.TextBox41.Text)
            Assert.Equal(title, main.Text)
            Assert.False(main.ListBox1.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenuCopiesPastesAndClears()
        Using main As smartesalemain = OpenEnglishSpanish()
            main.TextBox41.Text = "cat"
            main.MenuItem226.PerformClick()
            Assert.Equal("cat", Clipboard.GetText())
            main.MenuItem12.PerformClick()
            Assert.Equal("", main.TextBox41.Text)
            main.MenuItem227.PerformClick()
            Assert.Equal("cat", main.TextBox41.Text)
        End Using
    End Sub
End Class

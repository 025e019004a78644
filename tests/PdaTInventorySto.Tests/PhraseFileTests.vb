Imports PdaTInventorySto

<Collection("Program")>
Public Class PhraseFileTests
    ''' <summary>
    ''' Built with a byte-order mark, so GetPreamble returns the three UTF-8 BOM bytes that head the
    ''' expected bytes of fresh.dtc.
    ''' </summary>
    Private Shared ReadOnly Utf8Bom As New System.Text.UTF8Encoding(True)

    ''' <summary>
    ''' Writes word &amp; "a" → uno numbered 1 and word &amp; "b" → dos numbered 2, so a headword
    ''' shows which file was opened.
    ''' </summary>
    Private Shared Sub WriteTwoEntries(ByVal name As String, ByVal word As String)
        WriteDictionary(name, "E", "(S)", {New String() {word & "a", "uno"}, New String() {word & "b", "dos"}})
    End Sub

    Private Shared Function PanelItems(ByVal main As smartesalemain) As String()
        Return main.ListView3.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub PanelListsDtcThenDtdFilesAndShowsDateAndSize()
        Using main As smartesalemain = OpenEnglishSpanish()
            WriteTwoEntries("b.dtc", "b")
            WriteTwoEntries("c.dtc", "c")
            WriteTwoEntries("a.dtd", "a")
            main.MenuItem11.PerformClick()
            Assert.True(main.Panel6.Visible)
            Assert.Same(main.MainMenu9, main.Menu)
            Dim names As String() = PanelItems(main)
            ' The .dtc files come first in an order the test does not fix, hence the sort, then
            ' the .dtd file.
            Assert.Equal({"b.dtc", "c.dtc"}, names.Take(2).OrderBy(Function(n) n))
            Assert.Equal("a.dtd", names(2))
            ' Focusing and selecting an item fills the name box without the extension, and the
            ' label with the date unpadded as year/month/day, three spaces and the byte size.
            Dim item As ListViewItem = main.ListView3.Items(Array.IndexOf(names, "b.dtc"))
            item.Focused = True
            item.Selected = True
            Assert.Equal("b", main.TextBox2.Text)
            Assert.Equal(Date.Today.Year & "/" & Date.Today.Month & "/" & Date.Today.Day & "   " & New FileInfo("b.dtc").Length & "Bytes", main.Label10.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OpenShowsTheNamedFileDtdFirstAndRefusesUnknownNames()
        Using main As smartesalemain = OpenEnglishSpanish()
            WriteTwoEntries("p.dtd", "read")
            WriteTwoEntries("p.dtc", "user")
            main.TextBox41.Text = "ap"
            main.MenuItem11.PerformClick()
            main.TextBox2.Text = ""
            ' An empty or unknown name gives File not found; "p" exists as both p.dtd and p.dtc,
            ' and the .dtd is the one opened, as Reada on row 0 shows.
            Assert.Equal({"File not found"}, Messages(Sub() main.MenuItem20.PerformClick()))
            main.TextBox2.Text = "nope"
            Assert.Equal({"File not found"}, Messages(Sub() main.MenuItem20.PerformClick()))
            main.TextBox2.Text = "p"
            main.MenuItem20.PerformClick()
            Assert.False(main.Panel6.Visible)
            Assert.Equal("Dic:1/2", main.Text)
            Assert.StartsWith("B~Reada(E)~(S)uno~", DisPlayNo(0))

            ' The panel remembers the last name; MenuItem35 closes it and reopens the twelve-entry
            ' dictionary, and MenuItem16 leaves the panel on that same dictionary with MainMenu6.
            main.MenuItem11.PerformClick()
            Assert.Equal("p", main.TextBox2.Text)
            main.MenuItem35.PerformClick()
            Assert.False(main.Panel6.Visible)
            Assert.Equal("Dic:1/12", main.Text)
            main.MenuItem11.PerformClick()
            main.MenuItem16.PerformClick()
            Assert.Equal("Dic:1/12", main.Text)
            Assert.Same(main.MainMenu6, main.Menu)
        End Using
    End Sub

    <Fact>
    Public Sub PhraseEntryModeSavesTheSelectedEntryNumberingOnFromTheFile()
        Using main As smartesalemain = OpenEnglishSpanish()
            WriteTwoEntries("mine.dtd", "m")
            WriteTwoEntries("list.dtc", "l")
            main.MenuItem11.PerformClick()
            main.TextBox2.Text = "mine"
            ' Phrase entry mode accepts only a .dtc name; once on, the dictionary stays at 1/12
            ' and MenuItem14 saves the current entry into that file.
            Assert.Equal({"Only open the *.dtc file"}, Messages(Sub() main.MenuItem26.PerformClick()))
            main.TextBox2.Text = "list"
            main.MenuItem26.PerformClick()
            Assert.Equal("Dic:1/12", main.Text)
            Assert.True(main.MenuItem14.Enabled)
            main.TextBox41.Text = "cat"
            Assert.Equal({"Save successful"}, Messages(Sub() main.MenuItem14.PerformClick()))
            main.TextBox41.Text = "dog"
            Messages(Sub() main.MenuItem14.PerformClick())
            ' The file's last number is 2, so cat and dog get 3 and 4, written after "  1" without
            ' the six-wide padding WriteDictionary uses, as in "cat  13"; the translation comes
            ' from the current entry.
            Assert.EndsWith("lb  1     2=E(S)dos" & vbCrLf & "cat  13=E(S)gato" & vbCrLf & "dog  14=E(S)perro" & vbCrLf, File.ReadAllText("list.dtc"))

            main.MenuItem11.PerformClick()
            main.TextBox2.Text = "list"
            main.MenuItem20.PerformClick()
            ' Opening list.dtc now shows its four entries, the saved dog last on row 3.
            Assert.Equal("Dic:1/4", main.Text)
            Assert.StartsWith("W~Dog(E)~(S)perro~", DisPlayNo(3))

            ' A search inside the open phrase file must let go of it before the next save.
            main.TextBox41.Text = "o"
            main.MenuItem44.PerformClick()
            main.MenuItem46.PerformClick()
            main.MenuItem11.PerformClick()
            main.TextBox2.Text = "list"
            main.MenuItem26.PerformClick()
            main.TextBox41.Text = "tree"
            Assert.Equal({"Save successful"}, Messages(Sub() main.MenuItem14.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub SavingToANewPhraseFileStartsItAtNumberOne()
        Using main As smartesalemain = OpenEnglishSpanish()
            main.MenuItem11.PerformClick()
            main.TextBox2.Text = "fresh"
            ' A name with no file is accepted; the first save creates it with a BOM and numbers
            ' apple, the current entry, 1, giving "apple  11".
            main.MenuItem26.PerformClick()
            Messages(Sub() main.MenuItem14.PerformClick())
            Assert.Equal(Utf8Bom.GetPreamble().Concat(Utf8Bom.GetBytes("apple  11=E(S)manzana" & vbCrLf)), File.ReadAllBytes("fresh.dtc"))
        End Using
    End Sub

    <Fact>
    Public Sub FullTextSearchListsEveryLineHoldingTheTextRenumbered()
        Using main As smartesalemain = OpenEnglishSpanish()
            main.TextBox41.Text = ""
            Assert.Equal({"please input search text"}, Messages(Sub() main.MenuItem44.PerformClick()))
            main.TextBox41.Text = "qqq"
            Assert.Equal({"Search text:qqq Not found"}, Messages(Sub() main.MenuItem44.PerformClick()))

            ' The search matches whole lines, translation included: "o" is in ten of the twelve,
            ' so the result list opens at 1/10.
            main.TextBox41.Text = "o"
            main.MenuItem44.PerformClick()
            Assert.Equal("Dic:1/10", main.Text)
            main.MenuItem46.PerformClick()
            main.TextBox41.Text = "ol"
            main.MenuItem44.PerformClick()
            ' A new search rewrites the result file rather than adding to it and numbers its
            ' matches from 1, so the sol and árbol lines become 11 and 12.
            Assert.Equal("sun  11=E(S)sol" & vbCrLf & "tree  12=E(S)árbol" & vbCrLf, File.ReadAllText("DicSearchResultList.dtc"))
            Assert.Same(main.MainMenu11, main.Menu)
            Assert.Equal("Dic:1/2", main.Text)
            ' Both result-list save items stay disabled here, where no phrase file was chosen with
            ' MenuItem26; the next test shows MenuItem49 enabled once one is.
            Assert.False(main.MenuItem49.Enabled)
            Assert.False(main.MenuItem51.Enabled)

            ' Sliding out and back keeps MainMenu11, and typing inside the results looks up only
            ' their two headwords, so "t" lands on Tree, 2/2.
            main.TextBox41.Text = "A"
            Toolbar(main, 1)
            main.MenuItem31.PerformClick()
            Assert.Same(main.MainMenu11, main.Menu)
            main.TextBox41.Text = "t"
            Assert.Equal("Dic:2/2", main.Text)
            Assert.StartsWith("W~Sun(E)", DisPlayNo(0))
            main.MenuItem46.PerformClick()
            Assert.Same(main.MainMenu6, main.Menu)
            Assert.Equal("Dic:1/12", main.Text)
            main.TextBox41.Text = "A"
            ' The match ignores case: "A" finds cat, whose line holds only a lower-case a, while
            ' book, dog and sun, whose lines hold no a, are left out.
            main.MenuItem44.PerformClick()
            ' tree's running number, A, holds the text too.
            Assert.Equal({"apple", "cat", "friend", "house", "moon", "tree", "usa", "water"},
                         File.ReadAllLines("DicSearchResultList.dtc").Select(Function(l) l.Substring(0, l.IndexOf("  "))))
            ' Eight results make the last page 3 to 8 (8 − 6 + 1), with Water on row 5.
            Toolbar(main, 5)
            Assert.Equal("Dic:3/8", main.Text)
            Assert.StartsWith("W~Water(E)", DisPlayNo(5))
        End Using
    End Sub

    <Fact>
    Public Sub ResultListSavesOneOrAllEntriesToThePhraseFile()
        Using main As smartesalemain = OpenEnglishSpanish()
            WriteTwoEntries("list.dtc", "l")
            main.MenuItem11.PerformClick()
            main.TextBox2.Text = "list"
            ' With list.dtc chosen by MenuItem26 before the search, MenuItem49 is enabled and
            ' saves the current result, sun, as number 3.
            main.MenuItem26.PerformClick()
            main.TextBox41.Text = "ol"
            main.MenuItem44.PerformClick()
            Assert.True(main.MenuItem49.Enabled)
            Assert.Equal({"Save successful"}, Messages(Sub() main.MenuItem49.PerformClick()))
            ' MenuItem51 saves every result only after a Yes; No writes nothing, and Yes adds sun
            ' and tree as 4 and 5.
            Assert.Equal({"Do you want to save?"}, Answering(DialogResult.No, Sub() main.MenuItem51.PerformClick()))
            Assert.Equal({"Do you want to save?", "Save successful"}, Answering(DialogResult.Yes, Sub() main.MenuItem51.PerformClick()))
            Assert.Equal({"la  1     1=E(S)uno", "lb  1     2=E(S)dos", "sun  13=E(S)sol", "sun  14=E(S)sol", "tree  15=E(S)árbol"},
                         File.ReadAllText("list.dtc").Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRemovesADtcAfterTwoConfirmationsOnly()
        Using main As smartesalemain = OpenEnglishSpanish()
            WriteTwoEntries("mine.dtd", "m")
            WriteTwoEntries("list.dtc", "l")
            main.MenuItem11.PerformClick()
            main.TextBox2.Text = "mine"
            ' Only an existing .dtc may be deleted; two confirmations must both be answered Yes,
            ' and the panel list is then refreshed to the remaining mine.dtd.
            Assert.Equal({"Only delete the *.dtc file"}, Messages(Sub() main.MenuItem36.PerformClick()))
            main.TextBox2.Text = "ghost"
            Assert.Equal({"File not found"}, Messages(Sub() main.MenuItem36.PerformClick()))
            main.TextBox2.Text = "list"
            Assert.Equal({"Do you want to delete?"}, Answering(DialogResult.No, Sub() main.MenuItem36.PerformClick()))
            Assert.True(File.Exists("list.dtc"))
            Assert.Equal({"Do you want to delete?", "Do you want to delete?"}, Answering(DialogResult.Yes, Sub() main.MenuItem36.PerformClick()))
            Assert.False(File.Exists("list.dtc"))
            Assert.Equal({"mine.dtd"}, PanelItems(main))
        End Using
    End Sub
End Class

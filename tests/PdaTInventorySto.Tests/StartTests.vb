Imports Microsoft.Win32
Imports PdaTInventorySto

<Collection("Program")>
Public Class StartTests
    <Fact>
    Public Sub FirstStartShowsTheMenuTheTrialTitleAndTheAvailableMemory()
        ' With the trial key removed, the first start writes today as yyyyMMdd and an empty key
        ' under the subkey, and shows seven of seven days.
        Using main As smartesalemain = StartMain()
            Assert.Same(main.MainMenu1, main.Menu)
            Assert.Equal({"Done", "Menu"}, main.MainMenu1.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text))
            Assert.Equal("Trail 7/7", main.Text)
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(TrialKey & "\subkey")
                Assert.Equal(Date.Today.ToString("yyyyMMdd"), key.GetValue("date"))
                Assert.Equal("", key.GetValue("key"))
            End Using
            ' Activation fills the memory label in MB with three decimals and a value other than
            ' zero.
            Raise(main, "OnActivated", EventArgs.Empty)
            Assert.Matches("^Available [0-9,]+\.[0-9]{3}MB$", main.Label20.Text)
            Assert.NotEqual("Available 0.000MB", main.Label20.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DeviceIdIsPresetAndPlatformIdInHexAndLoadShowsEightCharactersOfIt()
        Using main As smartesalemain = StartMain()
            Dim id As String = main.GetDeviceID()
            ' The ID is 20 hex digits, a dash and 12 more, and a second call returns the same
            ' string.
            Assert.Matches("^[0-9A-F]{20}-[0-9A-F]{12}$", id)
            Assert.Equal(id, main.GetDeviceID())
            Assert.Equal(id.Substring(10, 8), main.TextBox3.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TranslationFileGivesTheWordInTheLanguageAskedFor()
        ' The translation file is read from the current folder, so NewDataFolder comes first; the
        ' lookup ignores case, "Search text:" comes back unchanged for (G), and (E) gives the
        ' input back.
        NewDataFolder()
        Assert.Equal("Wörterbuch", FillerSeqNoAdd("Dictionary", "(G)"))
        Assert.Equal("辞書", FillerSeqNoAdd("dictionary", "(J)"))
        Assert.Equal("Search text:", FillerSeqNoAdd("Search text:", "(G)"))
        Assert.Equal("Done", FillerSeqNoAdd("Done", "(E)"))
    End Sub
End Class

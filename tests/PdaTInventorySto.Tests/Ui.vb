Imports System.Reflection
Imports Microsoft.Win32
Imports PdaTInventorySto

''' <summary>
''' Drives the program as a user does: a data folder as the start command gives it, the trial
''' that a first start opens, mouse and toolbar events, and the message boxes that appear.
''' </summary>
Friend Module Ui
    Public Const TrialKey As String = "Software\DalderixSGeDictorySta"

    ''' <summary>
    ''' Makes a fresh folder holding the shipped data files the current folder, where the program
    ''' reads and writes its data.
    ''' </summary>
    Public Function NewDataFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "dictionary-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each name As String In {"E-SDalderixDic.dtb", "S-EDalderixDic.dtb", "E-MulTranslate.txt", "Selectedbmp.bmp"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), Path.Combine(dir, name))
        Next
        Environment.CurrentDirectory = dir
        Return dir
    End Function

    ''' <summary>
    ''' Opens the main window in a fresh data folder. Without a date it is a first start, which
    ''' opens the 7-day trial; with one, the trial is taken to have begun that day.
    ''' </summary>
    Public Function StartMain(Optional ByVal trialStart As Date? = Nothing) As smartesalemain
        NewDataFolder()
        Registry.CurrentUser.DeleteSubKeyTree(TrialKey, False)
        If trialStart.HasValue Then StoreTrial("", trialStart.Value)
        Dim main As New smartesalemain
        main.Show()
        Return main
    End Function

    ''' <summary>Stores a licence key and the trial's start day as Load keeps them.</summary>
    Public Sub StoreTrial(ByVal licenceKey As String, ByVal day As Date)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(TrialKey & "\subkey")
            key.SetValue("key", licenceKey)
            key.SetValue("date", day.ToString("yyyyMMdd"))
        End Using
    End Sub

    ''' <summary>Starts the main window and opens Dictionary(En-Sp) from its menu.</summary>
    Public Function OpenEnglishSpanish() As smartesalemain
        Dim main As smartesalemain = StartMain()
        main.MenuItem7.PerformClick()
        Return main
    End Function

    ''' <summary>
    ''' Writes a dictionary file in the program's format: BOM, CR LF after every line, the entries
    ''' (headword, translation) in the given order numbered from 1.
    ''' </summary>
    Public Sub WriteDictionary(ByVal name As String, ByVal language As String, ByVal mark As String, ByVal entries As IEnumerable(Of String()))
        Dim text As New System.Text.StringBuilder
        Dim n As Integer = 0
        For Each entry As String() In entries
            n += 1
            text.Append(entry(0) & "  1" & Hex(n).PadLeft(6) & "=" & language & mark & entry(1) & vbCrLf)
        Next
        File.WriteAllText(name, text.ToString(), New System.Text.UTF8Encoding(True))
    End Sub

    ''' <summary>
    ''' Runs act and answers each message box it opens with answer; returns their texts in order.
    ''' </summary>
    Public Function Answering(ByVal answer As DialogResult, ByVal act As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim boxType As Type = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic)
        Dim text As FieldInfo = boxType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim seen As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 20}
            AddHandler timer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.GetType() Is boxType).ToList()
                        If seen.Add(box) Then
                            texts.Add(CStr(text.GetValue(box)))
                            box.DialogResult = answer
                        End If
                    Next
                End Sub
            timer.Start()
            act()
        End Using
        Return texts
    End Function

    Public Function Messages(ByVal act As Action) As List(Of String)
        Return Answering(DialogResult.OK, act)
    End Function

    ''' <summary>Raises a control's protected On… event method, as Windows Forms does.</summary>
    Public Sub Raise(ByVal target As Object, ByVal onEvent As String, ByVal e As EventArgs)
        Dim t As Type = target.GetType()
        Dim m As MethodInfo = Nothing
        Do While m Is Nothing
            m = t.GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            t = t.BaseType
        Loop
        m.Invoke(target, {e})
    End Sub

    Public Sub Tap(ByVal target As Control, ByVal onEvent As String, ByVal x As Integer, ByVal y As Integer)
        Raise(target, onEvent, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    ''' <summary>Clicks toolbar button index of the main window.</summary>
    Public Sub Toolbar(ByVal main As smartesalemain, ByVal index As Integer)
        Raise(main.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(main.ToolBar1.Buttons(index)))
    End Sub
End Module

''' <summary>
''' The tests start the trial over in the registry; the user's own trial key is saved before
''' them and put back after them.
''' </summary>
Public NotInheritable Class SavedTrialKey
    Implements IDisposable

    Private ReadOnly values As New Dictionary(Of String, Object)

    Public Sub New()
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(TrialKey & "\subkey")
            If key IsNot Nothing Then
                For Each name As String In key.GetValueNames()
                    values(name) = key.GetValue(name)
                Next
            End If
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.CurrentUser.DeleteSubKeyTree(TrialKey, False)
        If values.Count > 0 Then
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(TrialKey & "\subkey")
                For Each pair As KeyValuePair(Of String, Object) In values
                    key.SetValue(pair.Key, pair.Value)
                Next
            End Using
        End If
    End Sub
End Class

' The forms share Module1's state and the current folder, so all tests are in this one
' collection and run one at a time.
<CollectionDefinition("Program")>
Public NotInheritable Class ProgramCollection
    Implements ICollectionFixture(Of SavedTrialKey)
End Class

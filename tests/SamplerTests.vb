Imports System.IO
Imports ASF_Sampler.StringAttendant
Imports ASF_WPF.SortSupplemant
Imports ASF_WPF.StorageIO
Imports Xunit

''' <summary>The logic behind each button of MainWindow, as the window runs it.</summary>
Public Class SamplerTests
    ''' <summary>
    ''' Each fact runs on a new instance of the class, so every test writes into its own fresh
    ''' temporary directory.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateTempSubdirectory().FullName

    <Fact>
    Public Sub TitleBreaksBeforeTheTilde()
        Dim Title = MyAppInfo.Title
        ' The break goes in at the tilde's index, so the tilde opens the second line and the space
        ' before it stays at the end of the first.
        Dim ProgramTitle = Title.Insert(Title.IndexOf("～"c), CrLf.Single)
        Assert.Equal({"ASF Sampler ", "～ ASF_WPF 試用"}, ProgramTitle.Split(Environment.NewLine))
    End Sub

    <Fact>
    Public Sub WindowSortsStandardThenLogical()
        Dim SortList() As String = {"2", "1", "0", "02"}
        Array.Sort(SortList)
        Assert.Equal("0 < 02 < 1 < 2", String.Join(" < ", SortList))
        ' Leading zeros are trimmed, so "0" becomes an empty run that sorts first by length, and
        ' "02" and "2" compare equal as "2".
        Array.Sort(SortList, New LogicalStringComparer())
        Assert.Equal("0 < 1 < 02 < 2", String.Join(" < ", SortList))
    End Sub

    <Fact>
    Public Sub LogicalComparerRules()
        Dim Comparer As New LogicalStringComparer()
        ' The runs "9" and "10" differ in length, 1 against 2, so length alone decides.
        Assert.True(Comparer.Compare("9", "10") < 0)
        Assert.True(Comparer.Compare("file9.txt", "FILE10.txt") < 0)
        ' Case is ignored and the runs compare as "2" and "2", so both strings are used up with
        ' nothing left over and the result is 0.
        Assert.Equal(0, Comparer.Compare("x02y", "X2Y"))
        ' The loop stops with "c" unread, and 0 chars left against 1 makes the shorter string come
        ' first.
        Assert.True(Comparer.Compare("ab", "abc") < 0)
        ' The first chars differ, so the digits are never reached.
        Assert.True(Comparer.Compare("b1", "a2") > 0)
    End Sub

    <Fact>
    Public Sub XmlSaveThenLoad()
        Dim TestFile = Path.Combine(Folder, "TestData.xml")
        Dim Saved As New TestData With {.Word = "言葉", .Number = -42}
        UsefulXML.XmlSerializer(TestFile, Saved)
        Assert.Equal(Saved, UsefulXML.XmlDeserializer(Of TestData)(TestFile))
        ' FileMode.Open on an absent file throws before any XML is read.
        Assert.Throws(Of FileNotFoundException)(Function() UsefulXML.XmlDeserializer(Of TestData)(Path.Combine(Folder, "none.xml")))
    End Sub

    <Fact>
    Public Sub TrashMovesTheFileIntoTheTrash()
        ' On Linux, LocalApplicationData follows XDG_DATA_HOME, so the fallback trash is made
        ' under the test folder.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Folder, "data"))
        Dim TestFile = Path.Combine(Folder, "TestData.xml")
        Dim Trash = Path.Combine(Folder, "data", "Trash")
        ' In the second round "TestData.xml" is already in files, so Number goes to 2 and the name
        ' becomes "TestData.2.xml".
        For Each Name In {"TestData.xml", "TestData.2.xml"}
            UsefulXML.XmlSerializer(TestFile, New TestData With {.Word = Name})
            FileSupplement.DeleteFileToRecycleBin(TestFile)
            Assert.False(File.Exists(TestFile))
            Assert.Equal(Name, UsefulXML.XmlDeserializer(Of TestData)(Path.Combine(Trash, "files", Name)).Word)
            Dim Info = File.ReadAllLines(Path.Combine(Trash, "info", Name & ".trashinfo"))
            ' Path comes from Uri.AbsolutePath, so this holds while the temp path has nothing that
            ' Uri escapes.
            Assert.Equal({"[Trash Info]", $"Path={TestFile}"}, Info.Take(2))
            Assert.Matches("^DeletionDate=\d{4}-\d\d-\d\dT\d\d:\d\d:\d\d$", Info(2))
        Next
        Assert.Throws(Of FileNotFoundException)(Sub() FileSupplement.DeleteFileToRecycleBin(TestFile))
    End Sub

    <Fact>
    Public Sub ShortcutCreatedThenAnalyzed()
        Dim ShortcutFile = Path.Combine(Folder, Path.ChangeExtension(MyAppInfo.Name, ".lnk"))
        Dim ExecutableFile = Path.ChangeExtension(MyAppInfo.Location, ".exe")
        Using Shortcut As New Shortcut(ShortcutFile)
            Shortcut.Create(ExecutableFile, "", Nothing, "Ctrl+Shift+F5", 3, "「ASF Sampler」のショートカット試験", Nothing)
        End Using
        Using Shortcut As New Shortcut(ShortcutFile)
            ' The target is read back from the UTF-16 field of 520 bytes, which keeps at most 259
            ' chars.
            Assert.Equal(ExecutableFile, Shortcut.TargetPath)
            Assert.EndsWith("ASFSampler.exe", Shortcut.TargetPath)
            Assert.Equal({"", "", "Ctrl+Shift+F5", "「ASF Sampler」のショートカット試験", ""},
                         {Shortcut.Arguments, Shortcut.WorkingDirectory, Shortcut.Hotkey, Shortcut.Description, Shortcut.IconLocation})
            Assert.Equal(3, Shortcut.WindowStyle)
        End Using
    End Sub

    <Fact>
    Public Sub ShortcutFormatRules()
        Dim ShortcutFile = Path.Combine(Folder, "all.lnk")
        Using Shortcut As New Shortcut(ShortcutFile)
            Assert.Equal("", Shortcut.TargetPath & Shortcut.Hotkey & Shortcut.IconLocation)
            ' KeyName stops at F24 (&H87), so "F25" matches no code.
            Assert.Throws(Of ArgumentException)(Sub() Shortcut.Create("a.exe", Nothing, Nothing, "Ctrl+F25", 1, Nothing, Nothing))
            ' The modifiers come back in the Modifiers order with the key upper-cased, and the
            ' icon is split at its last comma into path and index 2.
            Shortcut.Create("C:\Tools\app.exe", "/x ""y z""", "C:\Tools", "alt + shift + ctrl + a", 7, "All", "C:\Tools\app.ico,2")
            Assert.Equal({"C:\Tools\app.exe", "/x ""y z""", "C:\Tools", "Ctrl+Shift+Alt+A", "All", "C:\Tools\app.ico,2"},
                         {Shortcut.TargetPath, Shortcut.Arguments, Shortcut.WorkingDirectory, Shortcut.Hotkey, Shortcut.Description, Shortcut.IconLocation})
            Shortcut.Create("b.exe", Nothing, Nothing, "Shift+F24", 1, Nothing, "b.ico")
            Assert.Equal({"Shift+F24", "b.ico,0"}, {Shortcut.Hotkey, Shortcut.IconLocation})
        End Using
        ' The header Windows reads: size, CLSID, flags, IconIndex, ShowCommand, HotKey; the file ends in the TerminalBlock.
        Dim Bytes = File.ReadAllBytes(ShortcutFile)
        Assert.Equal(&H4C, BitConverter.ToInt32(Bytes, 0))
        Assert.Equal(New Guid("00021401-0000-0000-C000-000000000046"), New Guid(Bytes.AsSpan(4, 16)))
        ' The file now holds the "b.exe" shortcut: IsUnicode &H80, HasExpString &H200 and
        ' HasIconLocation &H40 make &H2C0.
        Assert.Equal(&H2C0, BitConverter.ToInt32(Bytes, 20))
        Assert.Equal({0, 1}, {BitConverter.ToInt32(Bytes, 56), BitConverter.ToInt32(Bytes, 60)})
        ' F24 is &H87 in the low byte, and Shift's &H100 puts 1 in the high byte.
        Assert.Equal({&H87, &H1}, {Bytes(64), Bytes(65)})
        ' 76 header bytes, a 2-byte length, 10 bytes for "b.ico" in UTF-16, the &H314-byte block,
        ' and a 4-byte TerminalBlock.
        Assert.Equal(76 + 2 + 10 + &H314 + 4, Bytes.Length)
        ' Skips the 12 bytes of StringData and the block's 4-byte size to reach its signature.
        Assert.Equal(&HA0000001, BitConverter.ToInt32(Bytes, 76 + 12 + 4))
        Assert.Equal(0, BitConverter.ToInt32(Bytes, Bytes.Length - 4))
    End Sub

End Class

' Code-behind for a sample window that tries out library helpers: on load it fills the title, a
' sort comparison, a description and an about panel from assembly metadata. Its buttons save a
' small record to one XML file, load it back, delete the file, and create or read back a desktop
' shortcut. Every action except reading the shortcut asks for confirmation first. Every failure is
' caught and shown with its exception message rather than leaving the handler.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports ASF_Sampler.StringAttendant
Class MainWindow

    ''' <summary>
    ''' All three XML buttons read, write and delete this one file, placed in the program's own
    ''' directory, which MyAppInfo reports, rather than in a user folder.
    ''' </summary>
    Private ReadOnly TestFile As String = Path.Combine(MyAppInfo.DirectoryPath, "TestData.xml")

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

        ' Set first because the about-panel title below is built from Title.
        Title = MyAppInfo.Title

        ' Array.Sort with no comparer compares text character by character, so this shows 0 < 02 <
        ' 1 < 2; the same array is then sorted again in place, so the second line differs only by
        ' what LogicalStringComparer does.
        Dim SortList() As String = {"2", "1", "0", "02"}
        Array.Sort(SortList)
        SortStandard.Text = String.Join(" < ", SortList)
        Array.Sort(SortList, New ASF_WPF.SortSupplemant.LogicalStringComparer())
        SortLogicalStringComparer.Text = String.Join(" < ", SortList)

        Description.Text = MyAppInfo.Description

        ' The pack URI names the icon as a resource built into the application assembly, not as a
        ' file on disk.
        Dim Icon As New Imaging.BitmapImage(New Uri("pack://application:,,,/Resources/icon_BeltaVia-Assort_00.ico"))
        ' Puts a line break before the first ～ so the about panel shows the title on two lines;
        ' Title must contain that character, since IndexOf otherwise returns -1 and Insert then
        ' throws.
        Dim ProgramTitle As String = Title.Insert(Title.IndexOf("～"c), CrLf.Single)
        Dim FilePath As New Uri(Path.Combine(MyAppInfo.DirectoryPath, "ASF_WPF-readme.txt"))
        About.Fill(Icon, ProgramTitle, MyAppInfo.Version, MyAppInfo.Copyright, MyAppInfo.Company, FilePath)

    End Sub

    ''' <summary>
    ''' The controls are updated only after deserialization succeeds, so a missing or malformed file
    ''' leaves the values on screen unchanged.
    ''' </summary>
    Private Sub LoadTest_Click(sender As Object, e As RoutedEventArgs)
        If MessageBox.Show($"読み込む：{CrLf.Single}{TestFile}", Title, MessageBoxButton.OKCancel, MessageBoxImage.Information) = MessageBoxResult.OK Then
            Try
                Dim TestData As TestData = ASF_WPF.StorageIO.UsefulXML.XmlDeserializer(Of TestData)(TestFile)
                SampleWord.Text = TestData.Word
                SampleNumber.Value = TestData.Number
            Catch ex As Exception
                MessageBox.Show($"XMLの読み込みに失敗しました。{CrLf.Double}対象：{CrLf.Single}""{TestFile}""{CrLf.Double}内容：{CrLf.Single}{ex.Message}", Title, MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
        End If
    End Sub

    Private Sub SaveTest_Click(sender As Object, e As RoutedEventArgs)
        If MessageBox.Show($"書き込む：{CrLf.Single}{TestFile}", Title, MessageBoxButton.OKCancel, MessageBoxImage.Information) = MessageBoxResult.OK Then
            Try
                ' Takes what is on screen at the moment of the click; a new struct is built on
                ' each save.
                Dim TestData As New TestData With {.Word = SampleWord.Text, .Number = SampleNumber.Value}
                ASF_WPF.StorageIO.UsefulXML.XmlSerializer(TestFile, TestData)
            Catch ex As Exception
                MessageBox.Show($"XMLの書き込みに失敗しました。{CrLf.Double}対象：{CrLf.Single}""{TestFile}""{CrLf.Double}内容：{CrLf.Single}{ex.Message}", Title, MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
        End If
    End Sub

    Private Sub Trash_Click(sender As Object, e As RoutedEventArgs)
        If MessageBox.Show($"捨てる：{CrLf.Single}{TestFile}", Title, MessageBoxButton.OKCancel, MessageBoxImage.Information) = MessageBoxResult.OK Then
            Try
                ASF_WPF.StorageIO.FileSupplement.DeleteFileToRecycleBin(TestFile)
            Catch ex As Exception
                MessageBox.Show($"ファイルの削除に失敗しました。{CrLf.Double}対象：{CrLf.Single}""{TestFile}""{CrLf.Double}内容：{CrLf.Single}{ex.Message}", Title, MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
        End If
    End Sub

    Private Sub ShortcutCreate_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Named after the assembly name with its extension swapped, so Sample becomes
            ' Sample.lnk but A.B becomes A.lnk; both paths are built before the prompt so it can
            ' show them, and inside Try so their failures are reported too.
            Dim ShortcutFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), Path.ChangeExtension(MyAppInfo.Name, ".lnk"))
            ' Location is the assembly file itself, so a Sample.dll path becomes Sample.exe in the
            ' same folder, which is used as the link target.
            Dim ExecutableFile As String = Path.ChangeExtension(MyAppInfo.Location, ".exe")
            If MessageBox.Show($"以下の設定でショートカットを作成します。{CrLf.Single}上書きに注意してください。{CrLf.Double}作成先:{CrLf.Single}{ShortcutFile}{CrLf.Double}リンク先：{ExecutableFile}{CrLf.Double}その他いい加減な値が設定されます。", Title, MessageBoxButton.OKCancel, MessageBoxImage.Information) = MessageBoxResult.OK Then
                ' Using disposes the shortcut object whether Create returns or throws.
                Using Shortcut As New ASF_WPF.StorageIO.Shortcut(ShortcutFile)
                    Shortcut.Create(ExecutableFile, "", Nothing, "Ctrl+Shift+F5", 3, $"「{Title}」のショートカット試験", Nothing)
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show($"ショートカットの作成に失敗しました。{CrLf.Double}内容：{CrLf.Single}" & ex.Message, Title, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub ShortcutAnalyze_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Must match the path built in ShortcutCreate_Click so this reads the shortcut that
            ' button writes.
            Dim ShortcutFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), Path.ChangeExtension(MyAppInfo.Name, ".lnk"))
            Using Shortcut As New ASF_WPF.StorageIO.Shortcut(ShortcutFile)
                Dim Message As New Text.StringBuilder($"ショートカット解析{CrLf.Double}")
                Message.AppendLine($"[場所]{CrLf.Single}{ShortcutFile}")
                Message.AppendLine($"[リンク先]{CrLf.Single}{Shortcut.TargetPath}")
                Message.AppendLine($"[引数]{CrLf.Single}{Shortcut.Arguments}")
                Message.AppendLine($"[作業フォルダ]{CrLf.Single}{Shortcut.WorkingDirectory}")
                Message.AppendLine($"[ホットキー]{CrLf.Single}{Shortcut.Hotkey}")
                Message.AppendLine($"[スタイル]{CrLf.Single}{Shortcut.WindowStyle}")
                Message.AppendLine($"[コメント]{CrLf.Single}{Shortcut.Description}")
                Message.AppendLine($"[アイコン]{CrLf.Single}{Shortcut.IconLocation}")
                ' Shown inside the Using block, after every property has been read and while the
                ' shortcut object is still open.
                MessageBox.Show(Message.ToString, Title)
            End Using
        Catch ex As Exception
            MessageBox.Show($"ショートカットの解析に失敗しました。{CrLf.Double}内容：{CrLf.Single}" & ex.Message, Title, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

End Class

' Stand-in for the maker's ASF_WPF library, which is not to be had: deleting a file to the Recycle Bin.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Namespace StorageIO

    Public Class FileSupplement

        ''' <summary>
        ''' Sends the file at path to the Recycle Bin. Where there is none (Linux), moves it into the
        ''' user's trash as freedesktop.org's Trash does. A missing file throws FileNotFoundException.
        ''' </summary>
        Public Shared Sub DeleteFileToRecycleBin(path As String)
            Try
                FileSystem.DeleteFile(path, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
            Catch ex As PlatformNotSupportedException
                Dim FullPath = IO.Path.GetFullPath(path)
                Dim Trash = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create), "Trash")
                Dim Files = Directory.CreateDirectory(IO.Path.Combine(Trash, "files")).FullName
                Dim Info = Directory.CreateDirectory(IO.Path.Combine(Trash, "info")).FullName
                Dim Name = IO.Path.GetFileName(FullPath), Number = 1
                Do While IO.Path.Exists(IO.Path.Combine(Files, Name)) OrElse File.Exists(IO.Path.Combine(Info, Name & ".trashinfo"))
                    Number += 1
                    Name = $"{IO.Path.GetFileNameWithoutExtension(FullPath)}.{Number}{IO.Path.GetExtension(FullPath)}"
                Loop
                File.Move(FullPath, IO.Path.Combine(Files, Name))
                File.WriteAllText(IO.Path.Combine(Info, Name & ".trashinfo"), $"[Trash Info]{vbLf}Path={New Uri(FullPath).AbsolutePath}{vbLf}DeletionDate={Date.Now:yyyy-MM-ddTHH:mm:ss}{vbLf}")
            End Try
        End Sub
    End Class

End Namespace

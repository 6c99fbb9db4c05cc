' Stand-in for the maker's ASF_WPF library, which is not to be had: a Windows shell link (.lnk) in the
' plainest form of [MS-SHLLINK] that Windows opens, written and read without the Windows shell.
Imports System.IO
Imports System.Text

Namespace StorageIO

    Public Class Shortcut
        Implements IDisposable

        ' LinkFlags.
        Private Const HasLinkTargetIDList = &H1, HasLinkInfo = &H2, HasName = &H4, HasRelativePath = &H8, HasWorkingDir = &H10,
            HasArguments = &H20, HasIconLocation = &H40, IsUnicode = &H80, HasExpString = &H200
        Private Const EnvironmentVariableDataBlock = &HA0000001
        Private Shared ReadOnly LinkCLSID As New Guid("00021401-0000-0000-C000-000000000046")
        ''' <summary>The high byte of HotKeyFlags, in the order that Hotkey gives them back.</summary>
        Private Shared ReadOnly Modifiers As (Name As String, Flag As Integer)() = {("Ctrl", &H200), ("Shift", &H100), ("Alt", &H400)}
        Private ReadOnly FilePath As String

        Public Property TargetPath As String = ""
        Public Property Arguments As String = ""
        Public Property WorkingDirectory As String = ""
        Public Property Hotkey As String = ""
        Public Property WindowStyle As Integer
        Public Property Description As String = ""
        Public Property IconLocation As String = ""

        ''' <summary>Opens the shortcut at path: reads the file where it exists; where it doesn't, every property is empty.</summary>
        Public Sub New(path As String)
            FilePath = path
            If File.Exists(path) Then Read()
        End Sub

        ''' <summary>
        ''' Writes the shortcut at the path given to New, replacing any file there. Nothing means empty;
        ''' hotkey is like "Ctrl+Shift+F5", iconLocation like "path,index".
        ''' </summary>
        Public Sub Create(targetPath As String, arguments As String, workingDirectory As String, hotkey As String, windowStyle As Integer, description As String, iconLocation As String)
            Dim Icon = If(iconLocation, ""), IconIndex = 0
            Dim Comma = Icon.LastIndexOf(","c)
            If Comma >= 0 Then
                IconIndex = Integer.Parse(Icon.Substring(Comma + 1))
                Icon = Icon.Remove(Comma)
            End If
            ' StringData in the order the format sets.
            Dim Strings = {(HasName, description), (HasWorkingDir, workingDirectory), (HasArguments, arguments), (HasIconLocation, Icon)}.Where(Function(s) Not String.IsNullOrEmpty(s.Item2))
            Using Writer As New BinaryWriter(File.Create(FilePath))
                ' ShellLinkHeader, 76 bytes; attributes, times, size and the reserved fields stay zero.
                Writer.Write(&H4C)
                Writer.Write(LinkCLSID.ToByteArray)
                Writer.Write(Strings.Aggregate(IsUnicode Or HasExpString, Function(flags, s) flags Or s.Item1))
                Writer.Write(New Byte(31) {})
                Writer.Write(IconIndex)
                Writer.Write(windowStyle)
                Writer.Write(CUShort(ParseHotkey(hotkey)))
                Writer.Write(New Byte(9) {})
                For Each s In Strings
                    Writer.Write(CUShort(s.Item2.Length))
                    Writer.Write(Encoding.Unicode.GetBytes(s.Item2))
                Next
                ' ExtraData: the target in an EnvironmentVariableDataBlock, then the TerminalBlock.
                Writer.Write(&H314)
                Writer.Write(EnvironmentVariableDataBlock)
                Writer.Write(Field(Encoding.ASCII.GetBytes(If(targetPath, "")), 260))
                Writer.Write(Field(Encoding.Unicode.GetBytes(If(targetPath, "")), 520))
                Writer.Write(0)
            End Using
            Read()
        End Sub

        Private Sub Read()
            Using Reader As New BinaryReader(File.OpenRead(FilePath), Encoding.Unicode)
                Reader.ReadBytes(20)
                Dim Flags = Reader.ReadInt32
                Reader.ReadBytes(32)
                Dim IconIndex = Reader.ReadInt32
                WindowStyle = Reader.ReadInt32
                Hotkey = HotkeyText(Reader.ReadUInt16)
                Reader.ReadBytes(10)
                If (Flags And HasLinkTargetIDList) <> 0 Then Reader.ReadBytes(Reader.ReadUInt16)
                If (Flags And HasLinkInfo) <> 0 Then Reader.ReadBytes(Reader.ReadInt32 - 4)
                Description = ReadString(Reader, Flags, HasName)
                ReadString(Reader, Flags, HasRelativePath)
                WorkingDirectory = ReadString(Reader, Flags, HasWorkingDir)
                Arguments = ReadString(Reader, Flags, HasArguments)
                Dim Icon = ReadString(Reader, Flags, HasIconLocation)
                IconLocation = If(Icon = "", "", $"{Icon},{IconIndex}")
                Dim BlockSize = Reader.ReadInt32
                Do While BlockSize >= 8
                    If Reader.ReadInt32 = EnvironmentVariableDataBlock Then
                        Reader.ReadBytes(260)
                        TargetPath = Encoding.Unicode.GetString(Reader.ReadBytes(520)).Split(ChrW(0))(0)
                    Else
                        Reader.ReadBytes(BlockSize - 8)
                    End If
                    BlockSize = Reader.ReadInt32
                Loop
            End Using
        End Sub

        Private Shared Function ReadString(reader As BinaryReader, flags As Integer, flag As Integer) As String
            Return If((flags And flag) = 0, "", New String(reader.ReadChars(reader.ReadUInt16)))
        End Function

        ''' <summary>bytes in a zero-filled field of size bytes, cut to leave a terminating NUL.</summary>
        Private Shared Function Field(bytes As Byte(), size As Integer) As Byte()
            Dim Result(size - 1) As Byte
            Array.Copy(bytes, Result, Math.Min(bytes.Length, size - 2))
            Return Result
        End Function

        ''' <summary>The virtual-key code's name: 0-9, A-Z, F1-F24; Nothing for other codes.</summary>
        Private Shared Function KeyName(code As Integer) As String
            Select Case code
                Case &H30 To &H39, &H41 To &H5A : Return ChrW(code)
                Case &H70 To &H87 : Return $"F{code - &H6F}"
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>"Ctrl+Shift+F5" as HotKeyFlags: the low byte the virtual-key code, the high byte the modifiers.</summary>
        Private Shared Function ParseHotkey(text As String) As Integer
            Dim Value = 0
            For Each Part In If(text, "").Split("+"c, StringSplitOptions.RemoveEmptyEntries Or StringSplitOptions.TrimEntries)
                Dim Modifier = Array.Find(Modifiers, Function(m) m.Name.Equals(Part, StringComparison.OrdinalIgnoreCase))
                If Modifier.Name IsNot Nothing Then
                    Value = Value Or Modifier.Flag
                    Continue For
                End If
                Dim Key = Enumerable.Range(0, 256).FirstOrDefault(Function(code) Part.Equals(KeyName(code), StringComparison.OrdinalIgnoreCase), -1)
                If Key < 0 Then Throw New ArgumentException($"Not a hotkey: {text}", NameOf(text))
                Value = Value Or Key
            Next
            Return Value
        End Function

        Private Shared Function HotkeyText(value As Integer) As String
            If value = 0 Then Return ""
            Return String.Join("+", (From m In Modifiers Where (value And m.Flag) <> 0 Select m.Name).Append(KeyName(value And &HFF)))
        End Function

        ''' <summary>Nothing to free: the file is closed after each read and write.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

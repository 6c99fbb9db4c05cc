' Stand-in for the maker's ASF_WPF library, which is not to be had: the controls that the window shows.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media

Namespace UsefulControls

    ''' <summary>
    ''' The About panel: the program's icon beside its title, version, copyright, company and a link
    ''' that opens the readme file.
    ''' </summary>
    Public Class ProfilePanel
        Inherits StackPanel

        Public Sub Fill(icon As ImageSource, title As String, version As Version, copyright As String, company As String, readme As Uri)
            Children.Clear()
            Orientation = Controls.Orientation.Horizontal
            Children.Add(New Image With {.Source = icon, .Width = 48, .Height = 48, .Margin = New Thickness(0, 0, 8, 0), .VerticalAlignment = VerticalAlignment.Top})
            Dim Link As New Hyperlink(New Run(readme.LocalPath)) With {.NavigateUri = readme}
            AddHandler Link.RequestNavigate, Sub(sender, e) Process.Start(New ProcessStartInfo(e.Uri.LocalPath) With {.UseShellExecute = True})
            Dim Lines As New TextBlock(New Run($"{title}{vbCrLf}Version {version}{vbCrLf}{copyright}{vbCrLf}{company}{vbCrLf}"))
            Lines.Inlines.Add(Link)
            Children.Add(Lines)
        End Sub
    End Class

    ''' <summary>The text box that the word is typed into.</summary>
    Public Class RestrictionTextBox
        Inherits TextBox
    End Class

    ''' <summary>A text box for a whole number.</summary>
    Public Class NumberBox
        Inherits TextBox

        ''' <summary>The text as a whole number; text that is none, an empty box too, throws FormatException.</summary>
        Public Property Value As Integer
            Get
                Return Integer.Parse(Text)
            End Get
            Set(number As Integer)
                Text = number.ToString
            End Set
        End Property
    End Class

End Namespace

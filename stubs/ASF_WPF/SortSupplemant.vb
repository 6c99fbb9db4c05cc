' Stand-in for the maker's ASF_WPF library, which is not to be had: a logical sort order, in managed code.
Namespace SortSupplemant

    ''' <summary>
    ''' Compares runs of digits by their value, so "02" equals "2" and "9" &lt; "10", and other text
    ''' without regard to case.
    ''' </summary>
    Public Class LogicalStringComparer
        Implements IComparer(Of String)

        Public Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
            Dim i = 0, j = 0
            Do While i < x.Length AndAlso j < y.Length
                Dim Result As Integer
                If Char.IsAsciiDigit(x(i)) AndAlso Char.IsAsciiDigit(y(j)) Then
                    Dim a = DigitRun(x, i), b = DigitRun(y, j)
                    Result = If(a.Length = b.Length, String.CompareOrdinal(a, b), a.Length.CompareTo(b.Length))
                Else
                    Result = Char.ToUpperInvariant(x(i)).CompareTo(Char.ToUpperInvariant(y(j)))
                    i += 1
                    j += 1
                End If
                If Result <> 0 Then Return Result
            Loop
            Return (x.Length - i).CompareTo(y.Length - j)
        End Function

        ''' <summary>The run of digits at index without its leading zeros; index moves past the run.</summary>
        Private Shared Function DigitRun(text As String, ByRef index As Integer) As String
            Dim Start = index
            Do While index < text.Length AndAlso Char.IsAsciiDigit(text(index))
                index += 1
            Loop
            Return text.Substring(Start, index - Start).TrimStart("0"c)
        End Function
    End Class

End Namespace

Namespace StringAttendant
Public Class CrLf
    ''' <summary>
    ''' Platform line break, fixed once at class load.
    ''' </summary>
    Public Shared ReadOnly [Single] As String = Environment.NewLine
    ''' <summary>
    ''' Two line breaks, leaving one blank line between text.
    ''' </summary>
    Public Shared ReadOnly [Double] As String = Environment.NewLine & Environment.NewLine
End Class
End Namespace

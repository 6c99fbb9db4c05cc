Namespace StringAttendant
Public Class CrLf
    ''' <summary>
    ''' No As clause, so these fields are typed Object.
    ''' </summary>
    Public Shared ReadOnly [Single] = Environment.NewLine
    Public Shared ReadOnly [Double] = Environment.NewLine & Environment.NewLine
End Class
End Namespace

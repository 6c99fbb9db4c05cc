''' <summary>
''' Plain record holding the word and number that the XML buttons save and load.
''' </summary>
Public Structure TestData
    Public Property Word As String
    Public Property Number As Integer
End Structure

' Stand-in for the maker's ASF_WPF library, which is not to be had: a value stored as an XML file.
Imports System.IO
Imports Serializer = System.Xml.Serialization.XmlSerializer

Namespace StorageIO

    Public Class UsefulXML

        ''' <summary>Writes value to path as XML, replacing the file.</summary>
        Public Shared Sub XmlSerializer(Of T)(path As String, value As T)
            Using Writer As New FileStream(path, FileMode.Create)
                Call New Serializer(GetType(T)).Serialize(Writer, value)
            End Using
        End Sub

        ''' <summary>Reads the value back from path; a missing or malformed file throws.</summary>
        Public Shared Function XmlDeserializer(Of T)(path As String) As T
            Using Reader As New FileStream(path, FileMode.Open)
                Return New Serializer(GetType(T)).Deserialize(Reader)
            End Using
        End Function
    End Class

End Namespace

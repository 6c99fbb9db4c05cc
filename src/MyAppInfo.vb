' Reads the running assembly's metadata once into shared read-only properties that the window uses
' for its title, about panel and file paths. Initializers run in declaration order, so asm and
' asmName are set before anything reads them. Attribute-based strings are Nothing when that
' attribute is absent.
Imports System.IO
Imports System.Reflection
Public Class MyAppInfo
    'Fields.
    Private Shared ReadOnly asm As Assembly = Assembly.GetExecutingAssembly
    Private Shared ReadOnly asmName As AssemblyName = asm.GetName
    'Properties.
    Public Shared ReadOnly Property Title As String = asm.GetCustomAttribute(Of AssemblyTitleAttribute)?.Title
    Public Shared ReadOnly Property Description As String = asm.GetCustomAttribute(Of AssemblyDescriptionAttribute)?.Description
    Public Shared ReadOnly Property Company As String = asm.GetCustomAttribute(Of AssemblyCompanyAttribute)?.Company
    Public Shared ReadOnly Property Product As String = asm.GetCustomAttribute(Of AssemblyProductAttribute)?.Product
    Public Shared ReadOnly Property Copyright As String = asm.GetCustomAttribute(Of AssemblyCopyrightAttribute)?.Copyright
    Public Shared ReadOnly Property Trademark As String = asm.GetCustomAttribute(Of AssemblyTrademarkAttribute)?.Trademark
    ''' <summary>
    ''' Taken from the assembly name, whereas FileVersion comes from an attribute, so the two can
    ''' differ.
    ''' </summary>
    Public Shared ReadOnly Property Version As Version = asmName.Version
    Public Shared ReadOnly Property FileVersion As String = asm.GetCustomAttribute(Of AssemblyFileVersionAttribute)?.Version
    Public Shared ReadOnly Property Location As String = asm.Location
    Public Shared ReadOnly Property DirectoryPath As String = Path.GetDirectoryName(asm.Location)
    Public Shared ReadOnly Property Name As String = asmName.Name
End Class

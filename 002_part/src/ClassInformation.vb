''' <summary>
''' Holds a class name and namespace as one candidate in a member search.
''' </summary>
Friend Class ClassInformation
    Public Name As String
    Public ClassNamespace As String

    Public Sub New(ByVal CName As String, ByVal NSpace As String)
        Name = CName
        ClassNamespace = NSpace
    End Sub
End Class

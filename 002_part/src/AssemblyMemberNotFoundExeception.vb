''' <summary>
''' Exception thrown when an assembly lookup finds no matching namespace, type or member name.
''' </summary>
Public Class AssemblyMemberNotFoundExeception
    Inherits System.Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>
''' Stores a referenced name and resolves it through a MethodLookup tree into a prefixed identifier
''' such as "M:" or "T:", or Nothing when nothing matches.
''' </summary>
Public Class Reference

    Private mvar_ReferenceName As String = Nothing
    Public Property ReferenceName() As String
        Get
            ReferenceName = mvar_ReferenceName
        End Get
        Set(ByVal Value As String)
            mvar_ReferenceName = Value
        End Set
    End Property

    Public Function ResolveFullName(ByVal ReflectionTree As MethodLookup, _
                                    ByVal Container As ISubroutineContainer, _
                                    ByVal ParentNamespace As VBNamespace) As String
        If mvar_ReferenceName Is Nothing Then Throw New NullReferenceException("Reference name is not set")
        ' The container's name and imports set the search scope; a trailing "()" and the letter
        ' case of the name are ignored.
        ResolveFullName = ReflectionTree.SearchForName(mvar_ReferenceName, Container.Name, ParentNamespace.Name, Container.ImportedNamespaces)
    End Function

End Class

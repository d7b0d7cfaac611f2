''' <summary>
''' Tests of reflection over the built Sample assembly. AssemblyReflector returns the parameters of
''' a named method chosen by its parameter count. MethodLookup turns a name, read from a given class
''' and namespace and with a list of imported namespaces, into a prefixed member, type or namespace
''' name.
''' </summary>
Public Class AssemblyReflectorTests
    <Fact>
    Public Sub GetsTheParametersOfTheOverloadWithThatCount()
        Dim Reflector As New AssemblyReflector(InOutput("Sample.dll"))
        ' The last argument is the parameter count; Scale has two, so asking for one gives
        ' Nothing, while an unknown class throws.
        Dim Args() As System.Reflection.ParameterInfo = Reflector.GetArguments("Sample.Shapes", "Circle", "Scale", 2)
        Assert.Equal(GetType(String), Args(1).ParameterType)
        Assert.Null(Reflector.GetArguments("Sample.Shapes", "Circle", "Scale", 1))
        Assert.Throws(Of AssemblyMemberNotFoundExeception)(Function() Reflector.GetArguments("Sample.Shapes", "Square", "Scale", 2))
    End Sub
End Class

Public Class MethodLookupTests
    <Fact>
    Public Sub ResolvesMembersNamespacesAndTypes()
        Dim Lookup As New MethodLookup
        Lookup.CreateTree(InOutput("Sample.dll"))
        Assert.Equal("M:Sample.Shapes.Circle.Scale(System.Double,System.String)", Lookup.SearchForName("Scale", "Circle", "Sample.Shapes", New ArrayList))
        Assert.Equal("P:Sample.Shapes.Circle.Radius", Lookup.SearchForName("Sample.Shapes.Circle.Radius", "Helpers", "Sample.Shapes", New ArrayList))
        ' The name matches in any case and gives the N: form.
        Assert.Equal("N:Sample.Shapes", Lookup.SearchForName("sample.shapes", "Circle", "Sample", New ArrayList))
        Assert.Equal("T:Sample.Shapes.Point", Lookup.SearchForName("Point", "Circle", "Sample.Shapes", New ArrayList))
        Assert.Null(Lookup.SearchForName("Square", "Circle", "Sample.Shapes", New ArrayList))
        ' Types outside the sample assembly are found too.
        Assert.Equal("T:System.String", Lookup.SearchForName("System.String", "Circle", "Sample.Shapes", New ArrayList))
        ' The last argument lists imported namespaces.
        Assert.Equal("P:Sample.Shapes.Circle.Radius", Lookup.SearchForName("Radius", "Circle", "Sample.Shapes", New ArrayList(New String() {"Sample"})))
    End Sub
End Class

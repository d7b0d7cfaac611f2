''' <summary>
''' End-to-end tests that run the built App.dll under dotnet against the sample assemblies and
''' sources, then read the XML it writes. They check the recorded assembly name, member names with
''' the T:, M:, P:, E: and F: prefixes and CLR parameter types, and cref values turned into such
''' names. One test documents Sample2, which builds on Sample, by both an absolute and a relative
''' path, so the dependency must be found beside it. Another calls Main in-process to check that bad
''' input returns 1.
''' </summary>
Public Class ProgramTests
    ''' <summary>
    ''' Runs the start as its own process in Folder, as a user would, and returns the member names of
    ''' the XML it wrote, each with its text.
    ''' </summary>
    Private Shared Function Document(ByVal Folder As String, ByVal AssemblyFile As String, ByVal Source As String, ByRef Assembly As String) As Dictionary(Of String, String)
        Dim Output As String = Path.GetTempFileName()
        Dim Start As New ProcessStartInfo("dotnet")
        ' The /root: value is the assembly's file name without extension, e.g. "Sample" for
        ' Sample.dll, and the source goes in as a temporary file.
        For Each Arg As String In New String() {InOutput("App.dll"), "/root:" & Path.GetFileNameWithoutExtension(AssemblyFile), AssemblyFile, Output, TempFile(Source)}
            Start.ArgumentList.Add(Arg)
        Next
        ' Matters when AssemblyFile is relative, since the program resolves it against this
        ' folder.
        Start.WorkingDirectory = Folder
        Start.RedirectStandardOutput = True
        Using Run As Process = Process.Start(Start)
            ' Standard output is read fully before waiting so the child cannot block on a full
            ' pipe, and it becomes the failure message if the exit code is not 0.
            Dim Said As String = Run.StandardOutput.ReadToEnd()
            Run.WaitForExit()
            Assert.True(Run.ExitCode = 0, Said)
        End Using
        Dim Doc As XDocument = XDocument.Load(Output)
        Assembly = Doc.Root.Element("assembly").Value
        ' Each member's text joins its child nodes, so markup such as see elements stays in the
        ' string.
        Return Doc.Root.Element("members").Elements.ToDictionary(Function(m) m.Attribute("name").Value, Function(m) String.Concat(m.Nodes))
    End Function

    <Fact>
    Public Sub DocumentsALibraryFromItsSourceAndAssembly()
        Dim Assembly As String = Nothing
        Dim Members As Dictionary(Of String, String) = Document(Path.GetTempPath, InOutput("Sample.dll"), CrLfSource("Shapes.vb"), Assembly)
        Assert.Equal("Sample.dll", Assembly)
        ' The bare cref "Area" comes out as the method's full name.
        Assert.Contains("<see cref=""M:Sample.Shapes.Circle.Area"">its area</see>", Members("T:Sample.Shapes.Circle"))
        ' The constructor is named #ctor and its Double parameter appears as System.Double.
        Assert.Contains("Makes one.", Members("M:Sample.Shapes.Circle.#ctor(System.Double)"))
        Assert.Contains("Scales it.", Members("M:Sample.Shapes.Circle.Scale(System.Double,System.String)"))
        Assert.Contains("The area.", Members("M:Sample.Shapes.Circle.Area"))
        Assert.Contains("The radius.", Members("P:Sample.Shapes.Circle.Radius"))
        Assert.Contains("Raised on change.", Members("E:Sample.Shapes.Circle.Changed"))
        Assert.Contains("Red one.", Members("F:Sample.Shapes.Circle.Colors.Red"))
        Assert.Contains("Shifted.", Members("M:Sample.Shapes.Point.Shift(System.Int32)"))
    End Sub

    <Fact>
    Public Sub DocumentsAnAssemblyThatUsesAnotherBesideIt()
        Dim Assembly As String = Nothing
        ' First an absolute path, then the bare file name resolved against the working folder
        ' AppContext.BaseDirectory.
        For Each AssemblyFile As String In New String() {InOutput("Sample2.dll"), "Sample2.dll"}
            Dim Members As Dictionary(Of String, String) = Document(AppContext.BaseDirectory, AssemblyFile, CrLfSource("Ring.vb"), Assembly)
            ' The namespace-qualified cref in Ring.vb becomes a T: name for Circle in the other
            ' assembly.
            Assert.Contains("cref=""T:Sample.Shapes.Circle""", Members("T:Sample2.Ring"))
            Assert.True(Members.ContainsKey("M:Sample2.Ring.#ctor(System.Double)"))
        Next
    End Sub

    <Fact>
    Public Sub FailsWithExitCodeOne()
        ' Only two positional arguments, so the usage text and 1.
        Assert.Equal(1, Program.Main(New String() {"Sample.dll", "out.xml"}))
        ' Three arguments pass the count check, so this 1 comes from the Catch when the assembly
        ' is missing.
        Assert.Equal(1, Program.Main(New String() {InOutput("Missing.dll"), Path.GetTempFileName(), TempFile("")}))
        ' An empty assembly path fails inside the Try, since Path.GetFullPath rejects an empty
        ' string.
        Assert.Equal(1, Program.Main(New String() {"", Path.GetTempFileName(), TempFile("")}))
    End Sub
End Class

''' <summary>
''' Where the test data lands: the sample assemblies and a CR LF copy of their source.
''' </summary>
Public Module SampleFiles
    Public Function InOutput(ByVal FileName As String) As String
        Return Path.Combine(AppContext.BaseDirectory, FileName)
    End Function

    ''' <summary>
    ''' The text of a sample source with CR LF line ends, as the lexer needs.
    ''' </summary>
    Public Function CrLfSource(ByVal FileName As String) As String
        Return File.ReadAllText(InOutput(FileName)).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
    End Function

    ''' <summary>
    ''' Writes Text to a new temporary file and returns its path.
    ''' </summary>
    Public Function TempFile(ByVal Text As String) As String
        Dim FileName As String = Path.GetTempFileName()
        File.WriteAllText(FileName, Text)
        Return FileName
    End Function
End Module

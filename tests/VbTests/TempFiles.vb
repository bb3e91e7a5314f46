''' <summary>A new path in the temporary folder for a test's own files.</summary>
Public Module TempFiles
    Public Function NewTempPath(ByVal name As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "VbTests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return Path.Combine(folder, name)
    End Function
End Module

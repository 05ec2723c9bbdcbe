Module TestFolders
    'a fresh empty folder
    Function NewFolder() As String
        Dim strPath As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(strPath)
        Return strPath
    End Function

    'PROGRAMDATA pointed at a fresh folder, as Configuration reads it
    Sub NewProgramData()
        Environment.SetEnvironmentVariable("PROGRAMDATA", NewFolder())
    End Sub
End Module

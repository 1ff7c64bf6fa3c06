Namespace Audio
Friend Module mMP3
    ''' <summary>The LAME encoder, looked for on the search path.</summary>
    Friend Const LAME_FILE As String = "lame"

    ''' <summary>
    ''' Runs "lame --version" and keeps the version it prints ("LAME 64bits version 3.100 ..."
    ''' gives "3.100") in prms.LAMEVersion. Without the encoder the version stays empty.
    ''' </summary>
    Friend Sub GetLAMEVersion()
        prms.LAMEVersion = Nothing
        For Each sFolder As String In Split(Environ("PATH"), IO.Path.PathSeparator)
            Dim sFile As String = IO.Path.Combine(sFolder, LAME_FILE)
            If Len(sFolder) = 0 OrElse Not My.Computer.FileSystem.FileExists(sFile) Then Continue For
            Dim oOutput As IO.StreamReader = ShellConsoleAppAndGetResults(sFile, "--version")
            If oOutput Is Nothing Then Exit Sub
            Dim oMatch = Text.RegularExpressions.Regex.Match(oOutput.ReadToEnd(), "version\s+(\S+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If oMatch.Success Then prms.LAMEVersion = oMatch.Groups(1).Value
            Exit Sub
        Next
    End Sub
End Module
End Namespace

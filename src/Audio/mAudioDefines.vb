Namespace Audio
Friend Module mAudioDefines
    Friend Const MP3_DOT_FILE As String = ".mp3"

    ''' <summary>Any name whose last four characters are ".mp3" in any case.</summary>
    Friend Function IsMP3File(ByRef File As String) As Boolean
        On Error Resume Next
        IsMP3File = (StrComp(Right(File, 4), MP3_DOT_FILE, vbTextCompare) = 0)
    End Function
End Module
End Namespace

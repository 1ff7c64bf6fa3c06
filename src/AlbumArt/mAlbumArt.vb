Namespace AlbumArt
''' <summary>Picture types of album art, told by the file name's extension.</summary>
Friend Module mAlbumArt
    ''' <summary>0 is no picture. The order matches MIMELabels, which labels each type.</summary>
    Friend Enum MIME_IDs As Integer
        NONE = 0
        BMP = 1
        JPG = 2
        PNG = 3
    End Enum

    Friend Function GetMimeIDFromFile(ByRef File As String) As MIME_IDs
        Select Case LCase(IO.Path.GetExtension(File))
            Case ".bmp" : Return MIME_IDs.BMP
            Case ".jpg", ".jpeg" : Return MIME_IDs.JPG
            Case ".png" : Return MIME_IDs.PNG
            Case Else : Return MIME_IDs.NONE
        End Select
    End Function

    ''' <summary>The extension without its dot, as a dialog's default extension; Nothing for NONE.</summary>
    Friend Function GetMimeExtFromID(ByVal ID As MIME_IDs) As String
        Select Case ID
            Case MIME_IDs.BMP : Return "bmp"
            Case MIME_IDs.JPG : Return "jpg"
            Case MIME_IDs.PNG : Return "png"
            Case Else : Return Nothing
        End Select
    End Function
End Module
End Namespace

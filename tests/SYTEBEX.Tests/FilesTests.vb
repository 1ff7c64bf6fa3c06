''' <summary>Files: the mask search through the kernel32 stand-in.</summary>
Public Class FilesTests

    <Fact>
    Public Sub FindFileByMask_GivesTheBareNameOfAMatchOrNothing()
        Dim sFolder As String = NewFolder()
        IO.File.WriteAllText(IO.Path.Combine(sFolder, "notes.txt"), "")
        IO.File.WriteAllBytes(IO.Path.Combine(sFolder, "Обложка.JPG"), New Byte() {1})
        ' The lower-case mask matches the upper-case extension, and the name comes back with its
        ' case as stored.
        Assert.Equal("Обложка.JPG", App().Files.FindFileByMask(Win(sFolder) & "\*.jpg"))
        ' "?" matches one character. Only the bare file name is returned, without the folder.
        Assert.Equal("notes.txt", App().Files.FindFileByMask(Win(sFolder) & "\n?tes.*"))
        Assert.Null(App().Files.FindFileByMask(Win(sFolder) & "\*.png"))
        ' A folder that does not exist gives Nothing, not an error.
        Assert.Null(App().Files.FindFileByMask(Win(sFolder) & "\missing\*.*"))
        ' Cyrillic letters in the mask itself: in the name and in the folder.
        IO.File.WriteAllBytes(IO.Path.Combine(sFolder, "Кино - 01.mp3"), New Byte() {1})
        Assert.Equal("Кино - 01.mp3", App().Files.FindFileByMask(Win(sFolder) & "\Кино*"))
        Dim sRuFolder As String = IO.Path.Combine(sFolder, "Кино - Группа крови")
        IO.Directory.CreateDirectory(sRuFolder)
        IO.File.WriteAllBytes(IO.Path.Combine(sRuFolder, "cover.jpg"), New Byte() {1})
        ' Cyrillic letters in the folder part of the mask are handled too.
        Assert.Equal("cover.jpg", App().Files.FindFileByMask(Win(sRuFolder) & "\*.jpg"))
    End Sub
End Class

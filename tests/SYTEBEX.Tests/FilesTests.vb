''' <summary>Files: the mask search through the kernel32 stand-in.</summary>
Public Class FilesTests

    <Fact>
    Public Sub FindFileByMask_GivesTheBareNameOfAMatchOrNothing()
        Dim sFolder As String = NewFolder()
        IO.File.WriteAllText(IO.Path.Combine(sFolder, "notes.txt"), "")
        IO.File.WriteAllBytes(IO.Path.Combine(sFolder, "Обложка.JPG"), New Byte() {1})
        Assert.Equal("Обложка.JPG", App().Files.FindFileByMask(Win(sFolder) & "\*.jpg"))
        Assert.Equal("notes.txt", App().Files.FindFileByMask(Win(sFolder) & "\n?tes.*"))
        Assert.Null(App().Files.FindFileByMask(Win(sFolder) & "\*.png"))
        Assert.Null(App().Files.FindFileByMask(Win(sFolder) & "\missing\*.*"))
    End Sub
End Class

''' <summary>Files: the open, save and folder dialogs, answered as a user answers them.</summary>
Public Class FileDialogTests

    ''' <summary>Types the path into the file dialog and presses Open or Save.</summary>
    Friend Shared Sub Answer(ByVal sPath As String)
        ' The dialog is taken to be the last open form, the one opened most recently.
        Dim frm As Form = Application.OpenForms.Cast(Of Form)().Last()
        ' The path goes into the last control whose type is exactly ComboBox; the exact type check
        ' leaves out subclasses.
        frm.Controls.Cast(Of Control)().Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = sPath
        ' The first visible button whose caption is not Cancel is pressed, which stands for Open
        ' or Save whatever its caption.
        frm.Controls.OfType(Of Button)().First(Function(b) b.Visible And b.Text <> "Cancel").PerformClick()
    End Sub

    <Fact>
    Public Sub BrowseForFile_ReturnsTheChosenFileOrNothing()
        Dim sFolder As String = NewFolder()
        Dim sSong As String = IO.Path.Combine(sFolder, "song.mp3")
        IO.File.WriteAllText(sSong, "")
        OnNextTick(Sub() Answer(sSong))
        ' Separators are made slashes before comparing, as the returned path may hold backslashes.
        Assert.Equal(sSong, App().Files.BrowseForFile(0, "Open", "MP3|*.mp3", 1, "", "mp3", Win(sFolder)).Replace("\", "/"))
        OnNextTick(Sub() Answer(IO.Path.Combine(sFolder, "new")))
        ' The name is typed without an extension, and the result is new.cue, the default extension
        ' "cue".
        Assert.Equal(IO.Path.Combine(sFolder, "new.cue"), App().Files.BrowseForFile(0, "Save", "CUE|*.cue", 1, "", "cue", Win(sFolder), True).Replace("\", "/"))
        OnNextTick(Sub() Application.OpenForms.Cast(Of Form)().Last().Close())
        ' Closing the dialog stands for Cancel, and Nothing comes back.
        Assert.Null(App().Files.BrowseForFile(0, "Open", "MP3|*.mp3", 1, "", "mp3", Win(sFolder)))
    End Sub

    <Fact>
    Public Sub BrowseForFolder_ReturnsTheChosenFolder()
        Dim sFolder As String = NewFolder()
        ' OK is pressed without picking, so the start folder passed in is returned.
        OnNextTick(Sub() Application.OpenForms.Cast(Of Form)().Last().Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick())
        Assert.Equal(sFolder, App().Files.BrowseForFolder(0, "Pick", Win(sFolder)).Replace("\", "/"))
        OnNextTick(Sub() Application.OpenForms.Cast(Of Form)().Last().Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick())
        Assert.Null(App().Files.BrowseForFolder(0, "Pick", Win(sFolder)))
    End Sub
End Class

Imports SYTEBEX.AlbumArt
Imports SYTEBEX.Wrappers

''' <summary>The album-art window through Audio, shown as the host shows it.</summary>
Public Class AlbumArtTests
    Implements IDisposable

    Private ReadOnly m_Audio As cAudioSubsCOMWrapper = App().Audio
    Private ReadOnly m_Form As frmAlbumArt

    ''' <summary>
    ''' Opening the window first lets the form be found among the open forms; Single throws if no
    ''' frmAlbumArt or more than one is open, so every test works on the one window Audio shows.
    ''' </summary>
    Public Sub New()
        m_Audio.ShowAlbumArtWindow()
        m_Form = Application.OpenForms.OfType(Of frmAlbumArt)().Single()
    End Sub

    ''' <summary>
    ''' Each test ends with the art cleared and the window hidden through Audio, the state the next
    ''' test's constructor starts from.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_Audio.ClearArt()
        m_Audio.HideAlbumArtWindow()
    End Sub

    ''' <summary>A picture file of its own, noisy enough to be over 4096 bytes as a PNG.</summary>
    Friend Shared Function WritePicture(ByVal sFile As String) As String
        ' The fixed seed gives the same pixels, and so the same file bytes, on every run; random
        ' colours leave PNG little to compress, which keeps 64 by 64 pixels (12288 bytes of
        ' colour) above the 4096 bytes the embedded-art test checks.
        Dim oRandom As New Random(1)
        Using oBitmap As New Bitmap(64, 64)
            For x As Integer = 0 To 63
                For y As Integer = 0 To 63
                    oBitmap.SetPixel(x, y, Color.FromArgb(oRandom.Next(256), oRandom.Next(256), oRandom.Next(256)))
                Next
            Next
            ' A name ending in ".bmp" is saved as BMP and any other as PNG, so "zzz.bmp" gives a
            ' bitmap and "scan.png" a PNG; the check is case-sensitive, so ".BMP" would give a
            ' PNG.
            oBitmap.Save(sFile, If(sFile.EndsWith(".bmp"), Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Png))
        End Using
        Return Win(sFile)
    End Function

    ''' <summary>
    ''' True once the caption reads as given and a picture is set; both are checked because the
    ''' embedded-art caption is the same as the empty window's, so only the picture tells them
    ''' apart.
    ''' </summary>
    Private Function Shown(ByVal sCaption As String) As Boolean
        Return PumpUntil(Function() m_Form.Text = sCaption AndAlso m_Form.imgArt.Image IsNot Nothing)
    End Function

    <Fact>
    Public Sub ShowAlbumArt_ShowsAPictureAndAsksAboutOtherFiles()
        Dim sFolder As String = NewFolder()
        Dim sPicture As String = WritePicture(IO.Path.Combine(sFolder, "scan.png"))
        m_Audio.ShowAlbumArt(sPicture)
        ' A picture file puts its own file name in the caption.
        Assert.True(Shown("Обложка альбома (scan.png)"))
        ' A picture that came from a file offers no Save to file item; embedded art does.
        Assert.False(m_Form.tsmSaveToFile.Available)

        Dim sAsked As String = Nothing
        Dim oHandler As cAudioSubsCOMWrapper.FileInfoNeededEventHandler = Sub(ByRef sFile As String) sAsked = sFile
        AddHandler m_Audio.FileInfoNeeded, oHandler
        Dim sSong As String = Win(IO.Path.Combine(sFolder, "song.mp3"))
        IO.File.WriteAllText(sSong, "")
        ' An empty song file is not shown as a picture: Audio raises FileInfoNeeded with its path
        ' instead, and the test waits for that.
        m_Audio.ShowAlbumArt(sSong)
        Assert.True(PumpUntil(Function() sAsked IsNot Nothing))
        Assert.Equal(sSong, sAsked)
        ' The handler is removed so later tests don't set this test's local.
        RemoveHandler m_Audio.FileInfoNeeded, oHandler
    End Sub

    <Fact>
    Public Sub ShowAlbumArt_OfAFolderTriesTheCoverNamesInOrder()
        Dim sFolder As String = IO.Path.Combine(NewFolder(), "Кино - 1988")
        IO.Directory.CreateDirectory(sFolder)
        ' Any picture at all, when none has a cover name.
        WritePicture(IO.Path.Combine(sFolder, "zzz.bmp"))
        m_Audio.ShowAlbumArt(Win(sFolder) & "\..")
        Assert.True(Shown("Обложка альбома (zzz.bmp)"))
        ' The folder's own name comes before any picture, and "front" before it.
        WritePicture(IO.Path.Combine(sFolder, "Кино - 1988.png"))
        m_Audio.ShowAlbumArt(Win(sFolder) & "\..")
        Assert.True(Shown("Обложка альбома (Кино - 1988.png)"))
        ' front.bmp is added beside the folder-named picture, so showing it proves its rank and
        ' not just that it is the only picture.
        WritePicture(IO.Path.Combine(sFolder, "front.bmp"))
        m_Audio.ShowAlbumArt(Win(sFolder) & "\..")
        Assert.True(Shown("Обложка альбома (front.bmp)"))
        ' An empty folder clears the window.
        m_Audio.ShowAlbumArt(Win(NewFolder()) & "\..")
        Assert.True(PumpUntil(Function() m_Form.Text = "Обложка альбома" AndAlso m_Form.imgArt.Image Is Nothing))
    End Sub

    <Fact>
    Public Sub ShowExternalAlbumArt_FindsTheArtistAndAlbumName()
        Dim sFolder As String = NewFolder()
        Dim sSong As String = Win(IO.Path.Combine(sFolder, "01.mp3"))
        IO.File.WriteAllText(sSong, "")
        WritePicture(IO.Path.Combine(sFolder, "Кино - Группа крови.png"))
        ' With no year given, the "Artist - Album" name is the one found.
        m_Audio.ShowExternalAlbumArt(sSong, "Кино", "Группа крови", "")
        Assert.True(Shown("Обложка альбома (Кино - Группа крови.png)"))
        ' The earlier "Artist - Album" picture stays in the folder, so with a year given the
        ' "Artist [Year] Album" name is preferred over it.
        WritePicture(IO.Path.Combine(sFolder, "Кино [1988] Группа крови.png"))
        m_Audio.ShowExternalAlbumArt(sSong, "Кино", "Группа крови", "1988")
        Assert.True(Shown("Обложка альбома (Кино [1988] Группа крови.png)"))
    End Sub

    <Fact>
    Public Sub ShowEmbeddedAlbumArt_ShowsTheBytesAndSavesThem()
        Dim sFolder As String = NewFolder()
        Dim abPicture() As Byte = IO.File.ReadAllBytes(WritePicture(IO.Path.Combine(sFolder, "embedded.png")).Replace("\", "/"))
        ' Guards the size WritePicture is meant to give; a smaller picture would not exercise art
        ' over 4096 bytes.
        Assert.True(abPicture.Length > 4096)
        Dim sSongFolder As String = NewFolder()
        ' The picture goes in as a string made from its bytes with the ANSI code page; the final
        ' assertion compares the saved file with these same bytes.
        m_Audio.ShowEmbeddedAlbumArt(mAlbumArt.MIME_IDs.PNG, Text.Encoding.Default.GetString(abPicture), Win(sSongFolder))
        Assert.True(Shown("Обложка альбома"))
        Assert.True(m_Form.tsmSaveToFile.Available)

        Dim sSaved As String = Nothing
        Dim oHandler As cAudioSubsCOMWrapper.EmbeddedCoverSavedEventHandler = Sub(ByRef sFile As String) sSaved = sFile
        AddHandler m_Audio.EmbeddedCoverSaved, oHandler
        Dim sTarget As String = IO.Path.Combine(sSongFolder, "cover.png")
        ' The answer for the save dialog is queued before the click, so it can answer the dialog
        ' that the click opens.
        OnNextTick(Sub() FileDialogTests.Answer(sTarget))
        m_Form.tsmSaveToFile.PerformClick()
        ' The handler is removed before the assertions, so a failing assertion doesn't leave it
        ' attached.
        RemoveHandler m_Audio.EmbeddedCoverSaved, oHandler
        Assert.Equal(sTarget, sSaved.Replace("\", "/"))
        Assert.Equal(abPicture, IO.File.ReadAllBytes(sTarget))
    End Sub

    <Fact>
    Public Sub Menu_SizesPinsAndHidesTheWindow()
        m_Form.tsmX300.PerformClick()
        Assert.Equal(New Size(300, 300), m_Form.ClientSize)
        m_Form.tsmX100.PerformClick()
        Assert.Equal(New Size(100, 100), m_Form.ClientSize)
        ' The pin is toggled from whatever state it had, so the check holds whatever earlier tests
        ' left.
        Dim bTopMost As Boolean = m_Form.TopMost
        m_Form.tsmAlwaysOnTop.PerformClick()
        Assert.Equal(Not bTopMost, m_Form.TopMost)
        Assert.Equal(m_Form.TopMost, m_Form.tsmAlwaysOnTop.Checked)

        Dim bHidden As Boolean = False
        Dim oHandler As cAudioSubsCOMWrapper.OnHideEventHandler = Sub() bHidden = True
        AddHandler m_Audio.OnHide, oHandler
        ' Hiding from the menu raises OnHide as well as hiding the form.
        m_Form.tsmHide.PerformClick()
        RemoveHandler m_Audio.OnHide, oHandler
        Assert.True(bHidden)
        Assert.False(m_Form.Visible)
    End Sub
End Class

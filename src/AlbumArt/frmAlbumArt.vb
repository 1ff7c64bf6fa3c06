' Shows album cover art in a resizable, snapping, optionally topmost window and lets the user copy
' an embedded cover out to a file. Callers hand work in through ShowAlbumArt, ShowEmbeddedAlbumArt
' or ShowExternalAlbumArt, which store their arguments in fields and start a one-shot timer. The
' timer's Tick does the actual loading. All three paths end in pLoadArtFromFile or
' pLoadArtFromString, which record the shown image's file name in m_ExternalImageFile and start an
' asynchronous load. ClearArt resets that state, and the rest of the code reads an empty
' m_ExternalImageFile as "no art found". Window position, size and the topmost flag are read from
' the registry on Load and written back on FormClosing.
Option Strict Off
Option Explicit On

Imports System.IO
Imports SYTEBEX.Files.mFiles
Imports SYTEBEX.GUI
Imports SYTEBEX.GUI.mGUI
Imports SYTEBEX.MyStr.mStrings


Namespace AlbumArt
Friend Class frmAlbumArt
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Raised by pShowArt when the given file exists but GetMimeIDFromFile does not recognise it as
    ''' an image, so the handler can supply track details instead.
    ''' </summary>
    Friend Event FileInfoNeeded(ByRef sFile As String)
    Friend Event OnHide()
    ''' <summary>
    ''' Raised after the embedded cover's temp file has been copied, carrying the path the user
    ''' chose.
    ''' </summary>
    Friend Event EmbeddedCoverSaved(ByRef sCoverFile As String)

    Public Const RK_ALBUMART_LEFT As String = "AlbumArt.Left"
    Public Const RK_ALBUMART_TOP As String = "AlbumArt.Top"
    Public Const RK_ALBUMART_WIDTH As String = "AlbumArt.Width"
    Public Const RK_ALBUMART_HEIGHT As String = "AlbumArt.Height"
    Public Const RK_ALBUMART_TOPMOST As String = "AlbumArt.TopMost"

    ''' <summary>
    ''' Raw embedded image data held as a string, with its MIME id in m_AlbumArtType, waiting for
    ''' tmrShowEmbeddedArt.
    ''' </summary>
    Dim m_AlbumArt As String
    Dim m_AlbumArtType As Integer
    Dim m_File As String
    Dim m_Artist As String
    Dim m_Album As String
    Dim m_Year As String

    Dim m_CurrentFolder As String
    Dim m_EmbeddedImage As Boolean
    ''' <summary>
    ''' Only the file name of the shown image, without a folder; for embedded art it is resolved
    ''' against prms.AppTempPathSL.
    ''' </summary>
    Dim m_ExternalImageFile As String
    ''' <summary>
    ''' Path waiting for tmrShowAlbumArt to process.
    ''' </summary>
    Dim m_ShowFilePath As String

#Region " Context-menu "
    Private Sub tsmAlwaysOnTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmAlwaysOnTop.Click
        Me.TopMost = Not Me.TopMost
        tsmAlwaysOnTop.Checked = Me.TopMost
    End Sub

    Private Sub tsmX100_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmX100.Click
        ResizeWnd(100)
    End Sub

    Private Sub tsmX200_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmX200.Click
        ResizeWnd(200)
    End Sub

    Private Sub tsmX300_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmX300.Click
        ResizeWnd(300)
    End Sub

    Private Sub tsmHide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmHide.Click
        Me.Hide()
        RaiseEvent OnHide()
    End Sub

    ''' <summary>
    ''' Acts only when the shown image is an embedded one whose temp copy still exists. The file
    ''' dialog is offered the same extension as that copy, and the copy overwrites any existing
    ''' target.
    ''' </summary>
    Private Sub tsmSaveToFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmSaveToFile.Click
        Try
            If Not m_EmbeddedImage Then Exit Sub
            If Not Len(m_ExternalImageFile) > 0 Then Exit Sub
            If Not My.Computer.FileSystem.FileExists(prms.AppTempPathSL & m_ExternalImageFile) Then Exit Sub

            ' The MIME id is added to MIMELabels._BMP to pick the matching file-type label, so the
            ' label enum must list its entries in MIME_IDs order.
            Dim iMimeID As AlbumArt.mAlbumArt.MIME_IDs = AlbumArt.mAlbumArt.GetMimeIDFromFile(m_ExternalImageFile)
            Dim sExt As String = AlbumArt.mAlbumArt.GetMimeExtFromID(iMimeID)
            Dim sTargetFile As String = BrowseForFile(Me, _
                                                      mGUI.LS(mGUI.ALLLabels.ALBUM_ART), _
                                                      mGUI.LS(mGUI.MIMELabels._BMP + iMimeID), _
                                                      BrowseFileTypes.Cover, _
                                                      "cover", _
                                                      sExt, _
                                                      m_CurrentFolder, True)
            If Len(sTargetFile) = 0 Then Exit Sub

            My.Computer.FileSystem.CopyFile(prms.AppTempPathSL & m_ExternalImageFile, sTargetFile, True)
            RaiseEvent EmbeddedCoverSaved(sTargetFile)
        Catch ex As Exception
            ExMsg(ex, "SaveToFile", True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Alt+F4 hides the form and raises OnHide instead of letting the window close, the same as the
    ''' Hide menu item.
    ''' </summary>
    Private Sub frmAlbumArt_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.Alt And e.KeyCode = System.Windows.Forms.Keys.F4 Then
            Me.Hide()
            RaiseEvent OnHide()
            e.Handled = True
        End If
    End Sub

    Private Sub frmAlbumArt_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Errors are skipped under On Error Resume Next, so an unreadable registry value leaves
        ' that property unchanged.
        Call ReloadCaptionsAndColors()

        ' Default geometry is 100,100 with a 200x200 size when nothing has been saved.
        Me.Left = GetRegInt(RegistrySections.REG_WINDOWS, RK_ALBUMART_LEFT, 100)
        Me.Top = GetRegInt(RegistrySections.REG_WINDOWS, RK_ALBUMART_TOP, 100)
        Me.Width = GetRegInt(RegistrySections.REG_WINDOWS, RK_ALBUMART_WIDTH, 200)
        Me.Height = GetRegInt(RegistrySections.REG_WINDOWS, RK_ALBUMART_HEIGHT, 200)

        ' This only ever turns TopMost on; a stored False leaves whatever value the form already
        ' had.
        If GetRegBool(RegistrySections.REG_WINDOWS, RK_ALBUMART_TOPMOST, True) Then Me.TopMost = True
        tsmAlwaysOnTop.Checked = Me.TopMost
    End Sub

    Private Sub frmAlbumArt_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next

        SetRegInt(RegistrySections.REG_WINDOWS, RK_ALBUMART_LEFT, Me.Left)
        SetRegInt(RegistrySections.REG_WINDOWS, RK_ALBUMART_TOP, Me.Top)
        SetRegInt(RegistrySections.REG_WINDOWS, RK_ALBUMART_WIDTH, Me.Width)
        SetRegInt(RegistrySections.REG_WINDOWS, RK_ALBUMART_HEIGHT, Me.Height)
        SetRegBool(RegistrySections.REG_WINDOWS, RK_ALBUMART_TOPMOST, Me.TopMost)
    End Sub

    ''' <summary>
    ''' Keeps the picture square, with its side equal to the shorter client dimension, and centred.
    ''' For example, a 300x200 client area gives a 200x200 picture at Left 50, Top 0.
    ''' </summary>
    Private Sub frmAlbumArt_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next

        Dim iSide As Integer = IIf(Me.ClientRectangle.Width > Me.ClientRectangle.Height, Me.ClientRectangle.Height, Me.ClientRectangle.Width)

        imgArt.Width = iSide
        imgArt.Height = iSide
        imgArt.Top = (Me.ClientRectangle.Height - iSide) \ 2
        imgArt.Left = (Me.ClientRectangle.Width - iSide) \ 2
    End Sub

    ''' <summary>
    ''' Snaps the window to any working-area edge it comes within 10 pixels of. For example, Left 7
    ''' against a working-area left of 0 becomes 0; a right edge at 1915 against 1920 moves Left so
    ''' the right edge sits at 1920.
    ''' </summary>
    Private Sub frmAlbumArt_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        On Error Resume Next

        If Math.Abs(Me.Left - My.Computer.Screen.WorkingArea.Left) < 10 Then Me.Left = My.Computer.Screen.WorkingArea.Left
        If Math.Abs(Me.Top - My.Computer.Screen.WorkingArea.Top) < 10 Then Me.Top = My.Computer.Screen.WorkingArea.Top

        If Math.Abs(Me.Left + Me.Width - My.Computer.Screen.WorkingArea.Right) < 10 Then _
            Me.Left = My.Computer.Screen.WorkingArea.Right - Me.Width
        If Math.Abs(Me.Top + Me.Height - My.Computer.Screen.WorkingArea.Bottom) < 10 Then _
            Me.Top = My.Computer.Screen.WorkingArea.Bottom - Me.Height
    End Sub

    ''' <summary>
    ''' Sizes the window so the client area is iSize square, adding the frame and caption size
    ''' measured from the current window. For example, a 216-wide window with a 200 client width has
    ''' 16 of frame, so iSize 300 gives Width 316.
    ''' </summary>
    Private Sub ResizeWnd(ByVal iSize As Integer)
        On Error Resume Next

        Dim ScreenWidth As Integer
        Dim ScreenHeight As Integer
        Dim NewLeft As Integer = Me.Left
        Dim NewTop As Integer = Me.Top
        Dim NewWidth As Integer = iSize + Me.Width - Me.ClientRectangle.Width
        Dim NewHeight As Integer = iSize + Me.Height - Me.ClientRectangle.Height

        ScreenWidth = My.Computer.Screen.WorkingArea.Width
        ScreenHeight = My.Computer.Screen.WorkingArea.Height

        ' Keeps the window inside the working area's width and height. For example, Left 1800 with
        ' NewWidth 316 on a 1920-wide area is moved to 1604.
        If NewLeft < 0 Then NewLeft = 0
        If NewLeft + NewWidth > ScreenWidth Then NewLeft = ScreenWidth - NewWidth
        If NewTop < 0 Then NewTop = 0
        If NewTop + NewHeight > ScreenHeight Then NewTop = ScreenHeight - NewHeight

        Me.Left = NewLeft
        Me.Top = NewTop
        Me.Width = NewWidth
        Me.Height = NewHeight
    End Sub

    Private Sub frmAlbumArt_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        On Error Resume Next

        ' A single left click on the form or on the picture passes the form's handle to
        ' FakeMouseDownEvent; a double click does nothing here.
        If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
            FakeMouseDownEvent(Me.Handle)
        End If
    End Sub

    Private Sub imgArt_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles imgArt.MouseDown
        On Error Resume Next

        If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
            FakeMouseDownEvent(Me.Handle)
        End If
    End Sub

    ''' <summary>
    ''' The three timers act as one-shot deferrals. Each Tick disables its own timer first, and only
    ''' the arguments from the last Show call before the tick are used.
    ''' </summary>
    Private Sub tmrShowAlbumArt_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrShowAlbumArt.Tick
        On Error Resume Next

        tmrShowAlbumArt.Enabled = False
        If Len(m_ShowFilePath) > 0 Then
            pShowArt(m_ShowFilePath)
        Else
            ClearArt()
        End If
    End Sub

    Private Sub tmrShowEmbeddedArt_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrShowEmbeddedArt.Tick
        On Error Resume Next

        tmrShowEmbeddedArt.Enabled = False
        ' Repeats the size and type check from ShowEmbeddedAlbumArt, because the fields may have
        ' changed or been cleared after the timer was started.
        If Len(m_AlbumArt) > 4096 And m_AlbumArtType > 0 Then
            pLoadArtFromString(m_AlbumArtType, m_AlbumArt)
        Else
            ClearArt()
        End If
    End Sub

    Private Sub tmrShowExternalArt_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrShowExternalArt.Tick
        On Error Resume Next

        tmrShowExternalArt.Enabled = False

        If Len(m_File) > 0 Then
            pLoadArtByFileInfo(m_File, m_Artist, m_Album, m_Year)
        Else
            ClearArt()
        End If
    End Sub

    ''' <summary>
    ''' A path ending in "\.." is treated as a folder. For a folder, the fixed names folder, cover,
    ''' front and the folder's own name are tried as jpg, then png, then bmp. If none loads, the
    ''' first file matching *.jpg, then *.png, then *.bmp is used.
    ''' </summary>
    Private Sub pShowArt(ByRef sFile As String)
        Try
            If StrComp(Strings.Right(sFile, 3), "\..") = 0 Then

                Dim sFolder As String = GetPathFromPath(sFile)

                Dim sFileSkip As String = GetNameFromPath(sFolder)

                Dim asPatterns As String() = {"folder", "cover", "front", sFileSkip}
                Dim sPattern As String
                Dim sMask As String

                sFolder = AddSlash(sFolder)

                For iIndex As Integer = LBound(asPatterns) To UBound(asPatterns)
                    sPattern = sFolder & asPatterns(iIndex) & ".jpg"
                    ' pLoadArtFromFile calls ClearArt on a missing file, so while the form is
                    ' visible m_ExternalImageFile stays empty unless some probe succeeded; the
                    ' checks below rely on that.
                    If pLoadArtFromFile(sPattern) Then
                        Exit For
                    End If

                    sPattern = sFolder & asPatterns(iIndex) & ".png"
                    If pLoadArtFromFile(sPattern) Then
                        Exit For
                    End If

                    sPattern = sFolder & asPatterns(iIndex) & ".bmp"
                    If pLoadArtFromFile(sPattern) Then
                        Exit For
                    End If
                Next

                If Len(m_ExternalImageFile) = 0 Then
                    sMask = sFolder & "*.jpg"
                    sPattern = FindFileByMask(sMask)
                    If Len(sPattern) > 0 Then pLoadArtFromFile(sFolder & sPattern)
                End If
                If Len(m_ExternalImageFile) = 0 Then
                    sMask = sFolder & "*.png"
                    sPattern = FindFileByMask(sMask)
                    If Len(sPattern) > 0 Then pLoadArtFromFile(sFolder & sPattern)
                End If
                If Len(m_ExternalImageFile) = 0 Then
                    sMask = sFolder & "*.bmp"
                    sPattern = FindFileByMask(sMask)
                    If Len(sPattern) > 0 Then pLoadArtFromFile(sFolder & sPattern)
                End If

                If Len(m_ExternalImageFile) = 0 Then ClearArt()

            Else
                ' A real file that is a recognised image is shown directly. Any other existing
                ' file, such as a track, is handed back to the owner through FileInfoNeeded.
                If My.Computer.FileSystem.FileExists(sFile) Then
                    If AlbumArt.mAlbumArt.GetMimeIDFromFile(sFile) > 0 Then
                        pLoadArtFromFile(sFile)
                    Else
                        RaiseEvent FileInfoNeeded(sFile)
                    End If
                Else
                    ClearArt()
                End If
            End If
        Catch
            ClearArt()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True once the file exists and loading has started. LoadAsync decodes in the
    ''' background, so True does not mean the image decoded.
    ''' </summary>
    Private Function pLoadArtFromFile(ByRef sFile As String) As Boolean
        Try
            If Len(sFile) = 0 Then ClearArt() : Return False
            If Not My.Computer.FileSystem.FileExists(sFile) Then ClearArt() : Return False

            m_CurrentFolder = Path.GetFileName(sFile)
            m_EmbeddedImage = False
            tsSaveSeparator.Visible = False
            tsmSaveToFile.Visible = False

            ' Setting this marks the art as found, which ends the fallback searches in pShowArt
            ' and pLoadArtByFileInfo.
            m_ExternalImageFile = Path.GetFileName(sFile)
            Me.Text = mGUI.LS(mGUI.ALLLabels.ALBUM_ART) & " (" & m_ExternalImageFile & ")"

            imgArt.LoadAsync(sFile)
            Return True
        Catch
            ClearArt()
            Return False
        End Try
    End Function

    Private Sub pLoadArtByFileInfo(ByRef sFilePath As String, _
                                   ByRef sArtist As String, _
                                   ByRef sAlbum As String, _
                                   ByRef sYear As String)
        Try
            If Len(sFilePath) < 0 Then ClearArt() : Exit Sub
            ' The track file must exist, since its folder is where the cover is looked for.
            If Not My.Computer.FileSystem.FileExists(sFilePath) Then ClearArt() : Exit Sub

            Dim sFolder As String = GetPathFromPath(sFilePath)
            Dim sDir As String = AddSlash(sFolder)
            Dim sFile As String = Nothing
            Dim sName As String = Nothing
            ' Name order is cover, front, "Artist [Year] Album", "[Year] Album", "Artist - Album",
            ' Album, the track file's name, and folder last. An empty year yields "Artist [] Album".
            ' Extensions are tried as jpg, bmp, png.
            Dim asPatterns As String() = {"cover", "front", sArtist & " [" & sYear & "] " & sAlbum, "[" & sYear & "] " & sAlbum, sArtist & " - " & sAlbum, sAlbum, Path.GetFileNameWithoutExtension(sFilePath), "folder"}
            For iIndex As Integer = LBound(asPatterns) To UBound(asPatterns)
                sName = asPatterns(iIndex) & ".jpg"
                If pLoadArtFromFile(sDir & sName) Then Exit For
                sName = asPatterns(iIndex) & ".bmp"
                If pLoadArtFromFile(sDir & sName) Then Exit For
                sName = asPatterns(iIndex) & ".png"
                If pLoadArtFromFile(sDir & sName) Then Exit For
            Next

            ' Reached when no name/extension pair loaded, leaving the window empty.
            If Len(m_ExternalImageFile) = 0 Then ClearArt()

        Catch
            ClearArt()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the embedded image to the temp folder and shows it from there; that temp file is also
    ''' the source the Save menu copies from.
    ''' </summary>
    Private Function pLoadArtFromString(ByVal iMimeID As Integer, _
                                               ByRef sBuffer As String) As Boolean
        Try
            ' The file name is the MD5 of the first 8192 characters, so the same cover shown again
            ' maps to the same temp file and is not rewritten.
            Dim sFile As String = prms.AppTempPathSL & GetMD5Hash(Strings.Left(sBuffer, 8192))

            If Not My.Computer.FileSystem.DirectoryExists(prms.AppTempPathSL) Then My.Computer.FileSystem.CreateDirectory(prms.AppTempPathSL)

            ' An id other than BMP, JPG or PNG leaves the temp file without an extension.
            Select Case iMimeID
                Case mAlbumArt.MIME_IDs.BMP : sFile &= ".bmp"
                Case mAlbumArt.MIME_IDs.JPG : sFile &= ".jpg"
                Case mAlbumArt.MIME_IDs.PNG : sFile &= ".png"
            End Select

            If Not My.Computer.FileSystem.FileExists(sFile) Then _
            My.Computer.FileSystem.WriteAllBytes(sFile, System.Text.Encoding.Default.GetBytes(sBuffer), False)

            m_EmbeddedImage = True
            tsSaveSeparator.Visible = True
            tsmSaveToFile.Visible = True

            m_ExternalImageFile = Path.GetFileName(sFile)

            Me.Text = mGUI.LS(mGUI.ALLLabels.ALBUM_ART)

            imgArt.LoadAsync(sFile)
            Return True
        Catch
            Call ClearArt()
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Calls are ignored while the form is hidden, so nothing is loaded until it is shown again.
    ''' </summary>
    Friend Sub ShowAlbumArt(ByRef sPath As String)
        On Error Resume Next

        If Not Me.Visible Then Exit Sub
        If Len(sPath) > 0 Then
            m_ShowFilePath = sPath
            tmrShowAlbumArt.Enabled = True
        Else
            ClearArt()
        End If
    End Sub

    Friend Sub ShowEmbeddedAlbumArt(ByVal iMimeID As Integer, _
                                   ByRef sBuffer As String, _
                                   ByRef sCurrentFolder As String)
        On Error Resume Next

        If Not Me.Visible Then Exit Sub
        ' Buffers of 4096 characters or fewer, or a MIME id of 0 or less, are treated as having no
        ' cover.
        If Len(sBuffer) > 4096 And iMimeID > 0 Then
            m_AlbumArt = sBuffer
            m_AlbumArtType = iMimeID
            m_CurrentFolder = sCurrentFolder
            tmrShowEmbeddedArt.Enabled = True
        Else
            ClearArt()
        End If
    End Sub

    Friend Sub ShowExternalAlbumArt(ByRef sFilePath As String, _
                                     ByRef sArtist As String, _
                                     ByRef sAlbum As String, _
                                     ByRef sYear As String)
        On Error Resume Next

        If Not Me.Visible Then Exit Sub
        ' Path, artist and album must be non-empty; the year may be empty.
        If Len(sFilePath) > 0 And Len(sArtist) > 0 And Len(sAlbum) > 0 Then
            m_File = sFilePath
            m_Artist = sArtist
            m_Album = sAlbum
            m_Year = sYear
            tmrShowExternalArt.Enabled = True
        Else
            ClearArt()
        End If
    End Sub


    ''' <summary>
    ''' Does nothing while the form is hidden, so the fields keep their last values until the form
    ''' is visible again.
    ''' </summary>
    Friend Sub ClearArt()
        On Error Resume Next

        If Not Me.Visible Then Exit Sub

        m_EmbeddedImage = False
        tsSaveSeparator.Visible = False
        tsmSaveToFile.Visible = False

        m_ExternalImageFile = Nothing
        m_CurrentFolder = Nothing

        ' The previous image is disposed before it is detached so its resources are released at
        ' once.
        imgArt.Image.Dispose()
        imgArt.Image = Nothing

        Me.Text = mGUI.LS(mGUI.ALLLabels.ALBUM_ART)
    End Sub

    ''' <summary>
    ''' Friend so the owner can reapply colors and captions after Load, for example when the
    ''' language or theme changes.
    ''' </summary>
    Friend Sub ReloadCaptionsAndColors()
        Me.BackColor = mGUI.GetColor(mGUI.ColorIDs.BACK)

        Me.Text = mGUI.LS(mGUI.ALLLabels.ALBUM_ART)
        tsmAlwaysOnTop.Text = mGUI.LS(mGUI.MenuLabels.SELECT_ALBUMIMAGE_ON_TOP)
        tsmHide.Text = mGUI.LS(mGUI.MenuLabels.SELECT_ALBUMIMAGE_HIDE)
        tsmSaveToFile.Text = mGUI.LS(mGUI.MenuLabels.SELECT_ALBUMIMAGE_SAVE)

        Me.Text = mGUI.LS(mGUI.ALLLabels.ALBUM_ART)
    End Sub

End Class
End Namespace

' Implements a themed dialog for editing a CUE sheet loaded into a CCUEfile. The constructor
' parses the file, Form_Load restores saved window settings and fills the genre list, and InitRC
' builds the track grid (rcList), shows the album fields and tries to find missing audio files.
' The grid rows, album text boxes and genre box are the edit buffer: the case, swap, set-artist,
' delete and clipboard actions change only grid records. cmdOK_Click then copies every record back
' into the matching track, by position, and calls WriteCUE. Form_Paint tiles frame images around
' the background, and FormClosed saves position and option state.
Option Strict Off
Option Explicit On

Imports SYTEBEX.GUI
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic

Namespace CD
''' <summary>
''' One instance edits one CUE file, and m_LockEdits makes it view-only. The OK property reports
''' whether the sheet loaded and the grid was filled.
''' </summary>
Friend Class frmCUEEditor
    #Region "Constants"
        '=== Reg stuff
        Public Const RK_CUE_EDITOR_LEFT as String = "CUE.Editor.Left"
        ''' <summary>
        ''' Key names for the window bounds that Form_Load reads and Form_FormClosed writes in the
        ''' REG_WINDOWS section.
        ''' </summary>
        Public Const RK_CUE_EDITOR_TOP as String = "CUE.Editor.Top"
        Public Const RK_CUE_EDITOR_WIDTH as String = "CUE.Editor.Width"
        Public Const RK_CUE_EDITOR_HEIGHT as String = "CUE.Editor.Height"
        Public Const RK_CUE_EDITOR_MAXIMIZED as String = "CUE.Editor.Maximized"

        ''' <summary>
        ''' Key names, in the REG_SETTINGS section, for the case-change options: the "all first
        ''' letters" radio button and the "update all columns" check box.
        ''' </summary>
        Public Const RK_TAGS_AllColumns As String = "TAGS_AllTags"
        Public Const RK_TAGS_FirstCaps As String = "TAGS_AllFirstCaps"
    #End Region

#Region "rcList columns id's"
    ''' <summary>
    ''' Enum values double as column item indexes: pAddListItem adds items in this same order, and
    ''' the code reads them back with Record.Item(ListColumns.X). Reordering members without
    ''' changing pAddListItem would mix up columns.
    ''' </summary>
    Private Enum ListColumns
        COL_NUMBER
        COL_ARTIST
        COL_TITLE
        COL_PAUSE
        COL_START
        COL_PREGAP
        COL_POSTGAP
        COL_FILE
    End Enum
#End Region

    #Region "Private members and properties"
        ''' <summary>
        ''' Set from the CUE path in the constructor.
        ''' </summary>
        Private m_CurrentFolder As String

        ''' <summary>
        ''' Full path of the CUE file. InitRC uses it to build the window title and to strip the
        ''' folder from the file paths shown in the grid, and cmdOK_Click passes it to WriteCUE.
        ''' </summary>
        Private m_File As String
        ''' <summary>
        ''' Parsed sheet that the grid is built from and written back to. It stays Nothing when the
        ''' constructor rejects the path.
        ''' </summary>
        Private m_CUE As CCUEfile
        ''' <summary>
        ''' Starts as the parse result, then InitRC sets it True once the grid is filled, or False
        ''' on any failure.
        ''' </summary>
        Private m_OK As Boolean = False
        ''' <summary>
        ''' When True, Form_Load disables OK and cmdOK_Click returns before copying anything, so the
        ''' sheet is never written.
        ''' </summary>
        Private m_LockEdits As Boolean = False

        ''' <summary>
        ''' Filled by DoFlatControls in Form_Load. Form_Paint refreshes each one after redrawing the
        ''' frame.
        ''' </summary>
        Private m_FlatControls() As GUI.CFlatControl
        Private m_iFlatControlCount As Integer = 0

    #End Region

    ''' <summary>
    ''' Rejects a path that does not exist or that mCD.IsCUEFile turns down, shows an error, and
    ''' returns with m_File and m_CUE unset and m_OK False. Otherwise it records the path and folder
    ''' and parses the sheet right away, so a caller can check OK before showing the form.
    ''' </summary>
    Public Sub New(ByRef sFile As String, Optional ByVal LockEdits As Boolean = False)
        MyBase.New()

        InitializeComponent()

        ' Если передан пустой файл или не файл CUE - выходим
        If My.Computer.FileSystem.FileExists(sFile) = False Or mCD.IsCUEFile(sFile) = False Then
            ' Exit Sub here leaves the form constructed but empty. The caller has to check OK.
            ErrMsg(mGUI.LS(1001, Nothing, Nothing, Nothing, Nothing, Nothing))
            Exit Sub
        End If

        m_File = sFile
        ' Folder of the CUE file, taken from the path passed in.
        m_CurrentFolder = MyStr.mStrings.GetPathFromPath(sFile)
        m_LockEdits = LockEdits

        ' Parsing happens in the constructor, before any form event runs. Form_Load and InitRC
        ' assume m_CUE already holds the sheet.
        m_CUE = New CCUEfile(m_File)
        ' OK mirrors the parse result until InitRC runs and sets m_OK again.
        m_OK = m_CUE.OK
    End Sub

    ''' <summary>
    ''' Order matters here. Theme, saved bounds and captions come first. The genre combo must be
    ''' filled before the sheet's genre can be matched. InitRC then builds the grid and fills the
    ''' album fields. The lock check runs last because InitRC does not touch btnOK. Any exception
    ''' cancels the rest of the load silently, including InitRC.
    ''' </summary>
    Private Sub Form_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim lIdx_Genre As Integer
        Dim lIdx_SearchGenre As Integer

        Try
            ' Select all the flat controls
            DoFlatControls(Me, m_FlatControls, m_iFlatControlCount)

            ' Theming is applied before the frame images are set, so the later per-control images
            ' and colours take effect over it.
            mGUI.ApplyFormTheme(Me)

            ' Help file path is the application folder from prms plus the configured help file
            ' name.
            HelpProvider1.HelpNamespace = prms.AppPathSL & prms.HelpFile

            ' Форма
            Me.BackgroundImage = GetThemeImage(mGUI.THEME_BITMAP_IDS.BMP_CUE_EDIT, Me.BackgroundImage)

            ' Рамка окна
            imgTF.Image = mGUI.GetThemeImage(mGUI.THEME_BITMAP_IDS.BMP_FRAME_TOP_FILL, My.Resources.Img_FrameTF)
            ' Each frame piece uses the theme bitmap if there is one, otherwise the built-in
            ' resource. Form_Paint tiles these images and does not display them directly.
            imgRT.Image = mGUI.GetThemeImage(mGUI.THEME_BITMAP_IDS.BMP_FRAME_RIGHT_TOP, My.Resources.Img_FrameRT)
            imgLF.Image = mGUI.GetThemeImage(mGUI.THEME_BITMAP_IDS.BMP_FRAME_LEFT_FILL, My.Resources.Img_FrameLF)
            imgRF.Image = mGUI.GetThemeImage(mGUI.THEME_BITMAP_IDS.BMP_FRAME_RIGHT_FILL, My.Resources.Img_FrameRF)
            imgLB.Image = mGUI.GetThemeImage(mGUI.THEME_BITMAP_IDS.BMP_FRAME_LEFT_BOTTOM, My.Resources.Img_FrameLB)
            imgBF.Image = mGUI.GetThemeImage(mGUI.THEME_BITMAP_IDS.BMP_FRAME_BOTTOM_FILL, My.Resources.Img_FrameBF)
            imgRB.Image = mGUI.GetThemeImage(mGUI.THEME_BITMAP_IDS.BMP_FRAME_RIGHT_BOTTOM, My.Resources.Img_FrameRB)

            'Restore the form position
            Me.Left = GetRegInt(RegistrySections.REG_WINDOWS, RK_CUE_EDITOR_LEFT, 100)
            ' Defaults for a first run: 100,100 for the position and the working area minus 200 px
            ' for the size. For example, a 1920x1040 working area gives 1720x840.
            Me.Top = GetRegInt(RegistrySections.REG_WINDOWS, RK_CUE_EDITOR_TOP, 100)
            Me.Width = GetRegInt(RegistrySections.REG_WINDOWS, RK_CUE_EDITOR_WIDTH, My.Computer.Screen.WorkingArea.Width - 200)
            Me.Height = GetRegInt(RegistrySections.REG_WINDOWS, RK_CUE_EDITOR_HEIGHT, My.Computer.Screen.WorkingArea.Height - 200)
            ' Maximized is applied after the bounds are restored, so the restored bounds become
            ' the normal-state size.
            If GetRegBool(RegistrySections.REG_WINDOWS, RK_CUE_EDITOR_MAXIMIZED, False) Then
                Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            End If

            ' Цвет фона элементов 
            btnChangeCase.BackColor = mGUI.GetColor(ColorIDs.BACK2)

            ' Текст
            lblArtist.Text = mGUI.LS(33306, Nothing, Nothing, Nothing, Nothing, Nothing)
            lblAlbum.Text = mGUI.LS(33307, Nothing, Nothing, Nothing, Nothing, Nothing)
            lblYear.Text = mGUI.LS(33308, Nothing, Nothing, Nothing, Nothing, Nothing)
            btnCancel.Text = mGUI.LS(33311, Nothing, Nothing, Nothing, Nothing, Nothing)
            lblGenre.Text = mGUI.LS(33025, Nothing, Nothing, Nothing, Nothing, Nothing)
            lblChangeCase.Text = mGUI.LS(34111, Nothing, Nothing, Nothing, Nothing, Nothing)
            btnChangeCase.Text = mGUI.LS(34112, Nothing, Nothing, Nothing, Nothing, Nothing)
            optFirstLetterCaps.Text = mGUI.LS(34109, Nothing, Nothing, Nothing, Nothing, Nothing)
            optAllFirstLettersCaps.Text = mGUI.LS(34110, Nothing, Nothing, Nothing, Nothing, Nothing)
            chkUpdateAllColumns.Text = mGUI.LS(34113, Nothing, Nothing, Nothing, Nothing, Nothing)

            btnFindFiles.Text = mGUI.LS(35003, Nothing, Nothing, Nothing, Nothing, Nothing)
            ToolTip1.SetToolTip(btnFindFiles, mGUI.LS(40032, Nothing, Nothing, Nothing, Nothing, Nothing))

            ' Caption combines the artist column heading (33306) and the title column heading
            ' (33313) with " <> " to show that the two columns are swapped.
            btnSwapArtistAndTitle.Text = mGUI.LS(33306, Nothing, Nothing, Nothing, Nothing, Nothing) & " <> " & mGUI.LS(33313, Nothing, Nothing, Nothing, Nothing, Nothing)
            ToolTip1.SetToolTip(btnSwapArtistAndTitle, mGUI.LS(40033, Nothing, Nothing, Nothing, Nothing, Nothing))

            ' Both radio buttons are set explicitly so exactly one is checked. The saved value
            ' defaults to True, so "all first letters" is the choice on a first run.
            optAllFirstLettersCaps.Checked = GetRegBool(RegistrySections.REG_SETTINGS, RK_TAGS_FirstCaps, True)
            optFirstLetterCaps.Checked = Not optAllFirstLettersCaps.Checked

            ' Изменять все столбцы или только выделенный
            If GetRegBool(RegistrySections.REG_SETTINGS, RK_TAGS_AllColumns, True) Then
                ' Defaults to Checked, so on a first run the case change applies to both the
                ' artist and title columns.
                chkUpdateAllColumns.CheckState = CheckState.Checked
            Else
                chkUpdateAllColumns.CheckState = CheckState.Unchecked
            End If


            '--- Добавляем жанры
            For lIdx_Genre = 0 To Audio.mGenres.GenresCount
                ' Loop runs from 0 through GenresCount inclusive, so it adds GenresCount + 1
                ' entries. Each item keeps its loop index as ItemData.
                cmbGenre.Items.Add(New Compatibility.VB6.ListBoxItem(Audio.mGenres.GetGenreName(lIdx_Genre), lIdx_Genre))
            Next lIdx_Genre

            ' An exact name match selects the list entry. A genre that is not in the list is kept
            ' as free text, so saving does not replace it.
            lIdx_SearchGenre = cmbGenre.FindStringExact(m_CUE.Genre)
            If lIdx_SearchGenre = -1 Then
                cmbGenre.Text = m_CUE.Genre
            Else
                cmbGenre.SelectedIndex = lIdx_SearchGenre
            End If

            ' The status bar shows the file path until a grid row is selected.
            Status = m_File

            ' Показываем форму
            Me.Enabled = True
            btnOK.Visible = True
            btnCancel.Visible = True
            ' The set-artist button is enabled only while the album artist box has text. InitRC
            ' fills that box, and txtArtist_TextChanged keeps the state current after that.
            btnSetArtist.Enabled = (Len(txtArtist.Text) > 0)

            ' InitRC's Boolean result is not checked here. Failure shows only through the OK
            ' property and an empty grid.
            InitRC()
            Me.Show()
            rcList.Focus()

            ' Если не разрешено изменять данные
            If m_LockEdits Then btnOK.Enabled = False

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Anchors the buttons to the bottom-right corner and stretches the grid between its top and
    ''' the button row. Exceptions are swallowed, so a failed layout leaves the previous positions
    ''' in place.
    ''' </summary>
    Private Sub Form_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Try

            ' A minimized form has a tiny client area. Skipping layout here keeps the controls
            ' from collapsing to negative sizes.
            If WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub

            ' Buttons sit 30 px above the status strip. Cancel is 12 px in from the right edge,
            ' and OK sits 1 px to its left.
            btnOK.Top = Me.ClientRectangle.Height - StatusStrip1.Bounds.Height - 30
            btnCancel.Top = btnOK.Top
            btnCancel.Left = Me.ClientRectangle.Width - btnCancel.Width - 12
            btnOK.Left = btnCancel.Left - btnOK.Width - 1
            btnSwapArtistAndTitle.Top = btnOK.Top
            btnFindFiles.Top = btnOK.Top

            ' Grid keeps equal margins on both sides, minus 2 px. For example, Left 10 on an 800
            ' px client gives a width of 778.
            rcList.Width = Me.ClientRectangle.Width - rcList.Left * 2 - 2
            ' For example, with the grid top at 100 and btnOK.Top at 500: |100 - 500 + 10| - 12 =
            ' 378. The grid then ends at 478, 22 px above the buttons.
            rcList.Height = Math.Abs(rcList.Top - btnOK.Top + 10) - 12

            Me.Refresh()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws the frame by tiling images. The top strip runs from the right edge of the background
    ''' image to the client width, then comes the top-right corner. Side strips run from the
    ''' background's bottom down to the button row, and the bottom row sits 40 px above btnOK. The
    ''' flat controls are then refreshed. A missing image raises an exception that stops the rest of
    ''' the painting silently.
    ''' </summary>
    Private Sub Form_Paint(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Dim iIdx As Integer
        Dim lHeight As Integer
        Dim lSideHeight As Integer
        Dim lImgWidth As Integer
        Dim lImgHeight As Integer
        Dim lWidth, lTop As Integer
        Dim lCount As Integer

        Try
            ' Background image width is where the top fill starts. lTop holds the remaining client
            ' width still to cover, not a vertical position.
            lWidth = Me.BackgroundImage.Width
            lTop = Me.ClientRectangle.Width - lWidth
            ' Добавляем костыль, чтобы показать картинки
            lImgWidth = imgTF.Image.Width : lImgHeight = imgTF.Image.Height
            ' Tile count uses integer division, and the loop runs one tile past it. For example,
            ' 500 px left with 50 px tiles gives indexes 0 to 10, which is 11 tiles. The extra
            ' tile overruns the edge and is covered by the corner drawn next.
            lCount = lTop \ lImgWidth
            For iIdx = 0 To lCount
                e.Graphics.DrawImage(imgTF.Image, lWidth + iIdx * lImgWidth, 0, lImgWidth, lImgHeight)
            Next iIdx
            ' Угол
            lImgWidth = imgRT.Image.Width : lImgHeight = imgRT.Image.Height
            ' Corner is drawn after the fill, at the right edge, using the imgRT control width for
            ' placement and the image size for drawing.
            e.Graphics.DrawImage(imgRT.Image, Me.ClientRectangle.Width - imgRT.Width, 0, lImgWidth, lImgHeight)

            ' Боковушки
            ' Слева (высчитываем высоту)
            lWidth = Me.ClientRectangle.Width - imgRF.Width
            ' Side strips start just below the background image and stop 30 px above btnOK.
            lHeight = Me.BackgroundImage.Height
            ' If the window is short enough that this is negative, the integer division below
            ' gives 0 or less. At most one tile is drawn then.
            lSideHeight = btnOK.Top - 30 - lHeight
            ' Справа
            lImgWidth = imgLF.Image.Width : lImgHeight = imgLF.Image.Height
            ' The same tile count is used for both sides, so the right strip assumes the
            ' right-fill image is as tall as the left one.
            lCount = lSideHeight \ lImgHeight
            For iIdx = 0 To lCount
                e.Graphics.DrawImage(imgLF.Image, 0, lHeight + iIdx * lImgHeight, lImgWidth, lImgHeight)
            Next iIdx
            ' Right strip x is the client width minus the imgRF control width, computed above.
            lImgWidth = imgRF.Image.Width : lImgHeight = imgRF.Image.Height
            For iIdx = 0 To lCount
                e.Graphics.DrawImage(imgRF.Image, lWidth, lHeight + iIdx * lImgHeight, lImgWidth, lImgHeight)
            Next iIdx

            ' Нижняя часть ////////////////////////////////////////////////////////////
            ' Угол
            lWidth = imgLB.Width : lHeight = btnOK.Top - 40
            ' lWidth is the bottom-left corner width, and lTop again holds the width left for the
            ' bottom fill.
            lTop = Me.ClientRectangle.Width - lWidth
            ' Bottom row sits 40 px above btnOK, 10 px higher than where the side strips stop.
            e.Graphics.DrawImage(imgLB.Image, 0, lHeight, imgLB.Width, imgLB.Height)
            lImgWidth = imgBF.Image.Width : lImgHeight = imgBF.Image.Height
            ' Same tiling as the top: integer count plus one extra tile, covered by the
            ' bottom-right corner drawn afterwards.
            lCount = lTop \ lImgWidth
            For iIdx = 0 To lCount
                e.Graphics.DrawImage(imgBF.Image, lWidth + iIdx * lImgWidth, lHeight, lImgWidth, lImgHeight)
            Next iIdx
            ' Bottom-right corner is drawn last in the row, so it lies on top of the overrun fill
            ' tile.
            e.Graphics.DrawImage(imgRB.Image, Me.ClientRectangle.Width - imgRB.Width, lHeight, imgRB.Width, imgRB.Height)

            ' Flat controls are refreshed after the frame, so the frame drawing does not leave
            ' them partly covered.
            For Each eFC As GUI.CFlatControl In m_FlatControls
                eFC.Refresh()
            Next eFC

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Snaps the window to the working-area edges when it comes within 10 px. For example, Left = 7
    ''' with the area starting at 0 becomes 0. The right and bottom checks run after the left and
    ''' top ones, so a form nearly as large as the area ends up flush right and bottom.
    ''' </summary>
    Private Sub Form_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        On Error Resume Next

        ' Setting Left or Top raises Move again. The second pass finds the form already aligned
        ' and changes nothing.
        If Math.Abs(Me.Left - My.Computer.Screen.WorkingArea.Left) < 10 Then Me.Left = My.Computer.Screen.WorkingArea.Left
        If Math.Abs(Me.Top - My.Computer.Screen.WorkingArea.Top) < 10 Then Me.Top = My.Computer.Screen.WorkingArea.Top
        If Math.Abs(Me.Left + Me.Width - My.Computer.Screen.WorkingArea.Right) < 10 Then Me.Left = My.Computer.Screen.WorkingArea.Right - Me.Width
        If Math.Abs(Me.Top + Me.Height - My.Computer.Screen.WorkingArea.Bottom) < 10 Then Me.Top = My.Computer.Screen.WorkingArea.Bottom - Me.Height

    End Sub

    ''' <summary>
    ''' Persists the case-change options and window placement. The settings are written only if the
    ''' form was still visible when it closed.
    ''' </summary>
    Private Sub Form_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        On Error Resume Next

        ' Everything saved here is skipped when the form has already been hidden.
        If Me.Visible Then
            'Save the form position and state
            SetRegBool(RegistrySections.REG_SETTINGS, RK_TAGS_FirstCaps, optAllFirstLettersCaps.Checked)
            SetRegBool(RegistrySections.REG_SETTINGS, RK_TAGS_AllColumns, (chkUpdateAllColumns.CheckState = CheckState.Checked))

            SetRegBool(RegistrySections.REG_WINDOWS, RK_CUE_EDITOR_MAXIMIZED, Me.WindowState = FormWindowState.Maximized)
            ' Bounds are written only in the Normal state, so closing while maximized or minimized
            ' keeps the last normal position and size.
            If Me.WindowState = FormWindowState.Normal Then
                SetRegInt(RegistrySections.REG_WINDOWS, RK_CUE_EDITOR_LEFT, Me.Left)
                SetRegInt(RegistrySections.REG_WINDOWS, RK_CUE_EDITOR_TOP, Me.Top)
                SetRegInt(RegistrySections.REG_WINDOWS, RK_CUE_EDITOR_WIDTH, Me.Width)
                SetRegInt(RegistrySections.REG_WINDOWS, RK_CUE_EDITOR_HEIGHT, Me.Height)
            End If
        End If

    End Sub

    ''' <summary>
    ''' A single left click on the form background goes to FakeMouseDownEvent with the form's
    ''' handle. Double clicks and other buttons are ignored.
    ''' </summary>
    Private Sub Form_MouseDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If (e.Button = Windows.Forms.MouseButtons.Left) And (e.Clicks = 1) Then FakeMouseDownEvent(Me.Handle)
    End Sub

    ''' <summary>
    ''' Shift+Enter takes the same path as the OK button, including the lock check inside
    ''' cmdOK_Click.
    ''' </summary>
    Private Sub Form_KeyDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        On Error Resume Next

        ' In VB, = binds tighter than And, so this reads as Shift And (KeyCode = Return).
        If e.Shift And e.KeyCode = System.Windows.Forms.Keys.Return Then
            cmdOK_Click(btnOK, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' False when the constructor rejected the path or the parse failed, and after an InitRC
    ''' failure. True once InitRC has filled the grid.
    ''' </summary>
    Public ReadOnly Property OK() As Boolean
        Get
            OK = m_OK
        End Get
    End Property

    ''' <summary>
    ''' Text of the status-bar label. It shows the CUE path after loading and "artist - title" of
    ''' the focused grid row after each selection change.
    ''' </summary>
    Public Property Status() As String
        Get
            On Error Resume Next
            Return ssLabel.Text
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            ssLabel.Text = Value
        End Set
    End Property

    '============
    '   Buttons
    '============
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        On Error Resume Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' Changes letter case in the grid's artist and title columns. With "update all columns"
    ''' checked it touches both columns, otherwise only the focused one, and only if that is artist
    ''' or title. In "first letter" mode the first character is upper-cased and the rest
    ''' lower-cased, so "hELLO World" becomes "Hello world". The other mode passes the text to
    ''' MCase.
    ''' </summary>
    Private Sub cmdChangeCase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnChangeCase.Click

        Dim iIdx As Integer
        Dim eRow As XtremeReportControl.ReportRow
        Dim sStr As String

        ' Errors are skipped one statement at a time, so one bad cell does not stop the rest of
        ' the rows.
        On Error Resume Next

        ' Если будем менять все столбцы
        If chkUpdateAllColumns.CheckState = CheckState.Checked Then
            ' Group rows carry no track record and are skipped.
            For Each eRow In rcList.Rows
                If eRow.GroupRow = False Then
                    ' Loop covers only COL_ARTIST and COL_TITLE, the two adjacent enum values.
                    ' Timing and file columns are never re-cased.
                    For iIdx = ListColumns.COL_ARTIST To ListColumns.COL_TITLE
                        sStr = eRow.Record.Item(iIdx).Value
                        ' Empty cells are skipped. Otherwise Len(sStr) - 1 would be -1 and
                        ' VB.Right would raise an error.
                        If Len(sStr) > 0 Then
                            If optAllFirstLettersCaps.Checked Then
                                eRow.Record.Item(iIdx).Value = MyStr.mStrings.MCase(sStr)
                            Else
                                ' For a single character, Right takes 0 characters, so "a" becomes
                                ' "A".
                                eRow.Record.Item(iIdx).Value = UCase(VB.Left(sStr, 1)) & LCase(VB.Right(sStr, Len(sStr) - 1))
                            End If
                        End If
                    Next iIdx
                End If
            Next eRow
        Else
            ' A focused column outside artist..title (number, timings or file) makes the button do
            ' nothing.
            If rcList.FocusedColumn.Index < ListColumns.COL_ARTIST Or rcList.FocusedColumn.Index > ListColumns.COL_TITLE Then Exit Sub

            For Each eRow In rcList.Rows
                If eRow.GroupRow = False Then
                    sStr = eRow.Record.Item(rcList.FocusedColumn.Index).Value
                    If Len(sStr) > 0 Then
                        If optAllFirstLettersCaps.Checked Then
                            eRow.Record.Item(rcList.FocusedColumn.Index).Value = MyStr.mStrings.MCase(sStr)
                        Else
                            eRow.Record.Item(rcList.FocusedColumn.Index).Value = UCase(VB.Left(sStr, 1)) & LCase(VB.Right(sStr, Len(sStr) - 1))
                        End If
                    End If
                End If
            Next eRow
        End If

        ' Populate redraws the grid with the changed record values.
        rcList.Populate()
        rcList.Focus()

    End Sub

    ''' <summary>
    ''' Copies the album fields and every grid record back into m_CUE and writes the file. The form
    ''' closes only when WriteCUE reports success.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Dim iIdx As Integer

        ' With Resume Next, a failure on one row or field is skipped and copying goes on, so a
        ' partial sheet can still be written.
        On Error Resume Next

        ' A locked editor saves nothing, whichever key asks for OK.
        If m_LockEdits Then Exit Sub

        ' Сохраняем значения в файл
        m_CUE.Performer = txtArtist.Text
        ' The year is taken as typed, and the genre combo text is used, so a free-typed genre is
        ' kept.
        m_CUE.Title = txtAlbum.Text
        m_CUE.Year = txtYear.Text
        m_CUE.Genre = cmbGenre.Text

        ' Records are zero-based and tracks one-based: record i - 1 goes to track i. This relies
        ' on InitRC having added exactly one record per track in track order.
        For iIdx = 1 To rcList.Records.Count
            ' Only the artist, title and four timing columns are copied back. The number and file
            ' columns are display-only.
            m_CUE.Tracks(iIdx).Performer = rcList.Records.Record(iIdx - 1).Item(ListColumns.COL_ARTIST).Value
            m_CUE.Tracks(iIdx).Title = rcList.Records.Record(iIdx - 1).Item(ListColumns.COL_TITLE).Value
            ' Timing cells hold text in the form accepted by rcList_ValueChanging, and
            ' ParseTimeString turns it back into each track's time value.
            m_CUE.Tracks(iIdx).Pause.ParseTimeString(CStr(rcList.Records.Record(iIdx - 1).Item(ListColumns.COL_PAUSE).Value))
            ' START maps to index 1 of the track's Indexes.
            m_CUE.Tracks(iIdx).Indexes(1).ParseTimeString(CStr(rcList.Records.Record(iIdx - 1).Item(ListColumns.COL_START).Value))

            m_CUE.Tracks(iIdx).PreGap.ParseTimeString(CStr(rcList.Records.Record(iIdx - 1).Item(ListColumns.COL_PREGAP).Value))
            m_CUE.Tracks(iIdx).PostGap.ParseTimeString(CStr(rcList.Records.Record(iIdx - 1).Item(ListColumns.COL_POSTGAP).Value))
        Next iIdx

        ' Сохраняем написанное в файл. WriteCUE has shown why it failed, and the editor stays open.
        If Not m_CUE.WriteCUE(m_File) Then Exit Sub

        ' Closing goes through Form_FormClosed, which saves window state.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the album artist box into the artist column of every record. It does nothing when the
    ''' box is empty.
    ''' </summary>
    Private Sub cmdSetArtist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetArtist.Click

        Dim iIdx As Integer

        On Error Resume Next

        ' btnSetArtist is disabled for empty text anyway. This check also covers other callers.
        If Len(txtArtist.Text) > 0 Then
            For iIdx = 1 To rcList.Records.Count
                rcList.Records.Record(iIdx - 1).Item(ListColumns.COL_ARTIST).Value = txtArtist.Text
            Next iIdx
            rcList.Populate()
            rcList.Focus()
        End If

    End Sub

    '==========================
    '   Other ctls events
    '==========================
    Private Sub txtArtist_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArtist.TextChanged
        ' Keeps the set-artist button in step with the artist box, so it is never enabled for an
        ' empty value.
        btnSetArtist.Enabled = (Len(txtArtist.Text) > 0)
    End Sub

    ''' <summary>
    ''' Clicks on the status label are handled like clicks on the form background.
    ''' </summary>
    Private Sub ssLabel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ssLabel.MouseDown
        If (e.Button = Windows.Forms.MouseButtons.Left) And (e.Clicks = 1) Then FakeMouseDownEvent(Me.Handle)
    End Sub

    '==============
    '   Functions
    '==============
    Private Function InitRC() As Boolean
        ' Builds the grid columns, fills album fields and rows from m_CUE, hides the file column
        ' for single-file sheets, and resolves missing audio files by trying other extensions. It
        ' returns m_OK: True after filling, False if the sheet is not OK or anything throws.
        Dim eColumn As XtremeReportControl.ReportColumn
        Dim sFile As String = ""
        Dim sExts() As String
        Dim bFlag As Boolean = False
        Dim bFlag_SearchFiles As Boolean
        Dim iIdx As Integer
        Dim sCheckFile As String
        Dim sExt As String
        Dim sCUETime As String
        Dim sPrefixName As String

        Try
            ' Appearance is set before columns are added. SetCustomDraw turns on the BeforeDrawRow
            ' event used for row striping.
            mGUI.InitReportControlAppearance(rcList, Me, True)
            With rcList
                .SetCustomDraw(XtremeReportControl.XTPReportCustomDraw.xtpCustomBeforeDrawRow)

                ' Columns are added in ListColumns order, with the enum values as column ids.
                eColumn = .Columns.Add(ListColumns.COL_NUMBER, "No.", mGUI.DPICorrected(60), False)
                eColumn.Alignment = XtremeReportControl.XTPColumnAlignment.xtpAlignmentCenter
                eColumn.HeaderAlignment = XtremeReportControl.XTPColumnAlignment.xtpAlignmentCenter
                eColumn.Editable = False
                eColumn.Resizable = True

                eColumn = .Columns.Add(ListColumns.COL_ARTIST, mGUI.LS(33306, Nothing, Nothing, Nothing, Nothing, Nothing), 100, True)
                eColumn.AutoSize = True

                eColumn = .Columns.Add(ListColumns.COL_TITLE, mGUI.LS(33313, Nothing, Nothing, Nothing, Nothing, Nothing), 100, True)
                eColumn.AutoSize = True

                eColumn = .Columns.Add(ListColumns.COL_PAUSE, "PAUSE", mGUI.DPICorrected(60), False)
                eColumn.Alignment = XtremeReportControl.XTPColumnAlignment.xtpAlignmentCenter
                eColumn.HeaderAlignment = XtremeReportControl.XTPColumnAlignment.xtpAlignmentCenter
                eColumn.Resizable = True

                eColumn = .Columns.Add(ListColumns.COL_START, "START", mGUI.DPICorrected(60), False)
                eColumn.Alignment = XtremeReportControl.XTPColumnAlignment.xtpAlignmentCenter
                eColumn.HeaderAlignment = XtremeReportControl.XTPColumnAlignment.xtpAlignmentCenter
                eColumn.Resizable = True

                eColumn = .Columns.Add(ListColumns.COL_PREGAP, "PREGAP", mGUI.DPICorrected(60), False)
                eColumn.Alignment = XtremeReportControl.XTPColumnAlignment.xtpAlignmentCenter
                eColumn.HeaderAlignment = XtremeReportControl.XTPColumnAlignment.xtpAlignmentCenter
                eColumn.Resizable = True

                eColumn = .Columns.Add(ListColumns.COL_POSTGAP, "POSTGAP", mGUI.DPICorrected(60), False)
                eColumn.Alignment = XtremeReportControl.XTPColumnAlignment.xtpAlignmentCenter
                eColumn.HeaderAlignment = XtremeReportControl.XTPColumnAlignment.xtpAlignmentCenter
                eColumn.Resizable = True

                ' The file column is added last, so eColumn still points to it when its visibility
                ' is set after the rows are filled.
                eColumn = .Columns.Add(ListColumns.COL_FILE, mGUI.LS(33312, Nothing, Nothing, Nothing, Nothing, Nothing), 100, True)
                eColumn.AutoSize = True
                eColumn.Editable = False
                eColumn.Resizable = True

                '===================
                '   Now insert data
                '===================
                If m_CUE Is Nothing Then
                    ' Reparses only if the constructor left m_CUE unset.
                    m_CUE = New CCUEfile(m_File)
                End If
                ' A sheet that failed to parse gets an error message and an empty grid, and m_OK
                ' becomes False.
                If m_CUE.OK Then
                    Me.Text = mGUI.LS(35002, Nothing, Nothing, Nothing, Nothing, Nothing) & ": " & m_File
                    txtAlbum.Text = m_CUE.Title
                    txtArtist.Text = m_CUE.Performer
                    ' If gives "" when Year is Nothing, so the text box is never assigned Nothing.
                    txtYear.Text = If(m_CUE.Year, "")

                    ' Tracks are one-based. Each track becomes one record, in order, and
                    ' cmdOK_Click relies on that order.
                    For iIdx = 1 To m_CUE.TracksCount
                        ' Формируем название трека
                        sPrefixName = "T" & VB.Format(iIdx, "00") & " F" & VB.Format(m_CUE.Tracks(iIdx).FileID, "00")

                        ' Each time cell is filled from TimeString, the same text form that
                        ' ValueChanging later enforces for edits.
                        sCUETime = m_CUE.Tracks(iIdx).Pause.TimeString
                        ' Number cell is "T" plus the two-digit track number and " F" plus the
                        ' two-digit file id. For example, track 3 from file 2 is "T03 F02". The
                        ' file cell removes the CUE folder plus slash from the path, so a file in
                        ' the same folder shows only its name.
                        pAddListItem(sPrefixName, m_CUE.Tracks(iIdx).Performer, m_CUE.Tracks(iIdx).Title, sCUETime, m_CUE.Tracks(iIdx).Indexes(1).TimeString, m_CUE.Tracks(iIdx).PreGap.TimeString, m_CUE.Tracks(iIdx).PostGap.TimeString, Replace(m_CUE.Files(m_CUE.Tracks(iIdx).FileID), MyStr.mStrings.AddSlash(MyStr.mStrings.GetPathFromPath(m_File)), ""))
                    Next iIdx

                    ' Hidden when the sheet names a single file, because then every row would show
                    ' the same name.
                    eColumn.Visible = (m_CUE.FilesCount > 1)

                    bFlag_SearchFiles = False : bFlag = False
                    ' Fixed list of extensions, tried in this order, for a missing audio file.
                    ReDim sExts(4)
                    sExts(0) = ".wav"
                    sExts(1) = ".mp3"
                    sExts(2) = ".flac"
                    sExts(3) = ".ape"
                    sExts(4) = ".wv"


                    ' Proverim naliciye fayli
                    For iIdx = 1 To m_CUE.FilesCount
                        ' Only files that do not exist are searched for. Existing entries are left
                        ' unchanged.
                        If My.Computer.FileSystem.FileExists(m_CUE.Files(iIdx)) = False Then
                            bFlag = False

                            ' Возможно, нужно искать еще один файл
                            sCheckFile = System.IO.Path.GetDirectoryName(m_CUE.Files(iIdx))
                            ' Keeps the folder and base name and drops the extension. For example,
                            ' a missing "album.wav" tries album.wav, album.mp3, then album.flac,
                            ' and stops at the first one found.
                            sFile = MyStr.mStrings.AddSlash(sCheckFile) & System.IO.Path.GetFileNameWithoutExtension(m_CUE.Files(iIdx))
                            ' A match replaces the entry in m_CUE.Files in memory. The grid rows
                            ' already added still show the old name.
                            For Each sExt In sExts
                                sCheckFile = sFile & sExt
                                If My.Computer.FileSystem.FileExists(sCheckFile) Then
                                    m_CUE.Files(iIdx) = sCheckFile
                                    bFlag = True
                                    Exit For
                                End If
                            Next sExt
                            ' Any file that is still unresolved shows the Find Files button so the
                            ' user can pick it manually.
                            If bFlag = False Then bFlag_SearchFiles = True
                        End If
                    Next iIdx
                    btnFindFiles.Visible = bFlag_SearchFiles
                    ' Set only after all rows are added and the file check is done.
                    m_OK = True

                Else
                    ' Uses the same message as the constructor's rejection of a path.
                    ErrMsg(mGUI.LS(1001, Nothing, Nothing, Nothing, Nothing, Nothing))
                    m_OK = False
                End If

                rcList.Populate()

            End With

            ' Form_Load does not check this result.
            Return m_OK

        Catch ex As Exception
            ' An exception at any point, such as in column setup, leaves the grid part-filled but
            ' reports failure through OK.
            m_OK = False
            Return m_OK
        End Try
    End Function

    ''' <summary>
    ''' Adds one grid record with items in ListColumns order and returns it. It returns Nothing if
    ''' the record cannot be built. The number item gets fixed theme colours and cannot take focus.
    ''' The file item uses the HIDDEN text colour and cannot take focus either.
    ''' </summary>
    Private Function pAddListItem(ByRef sNumber As String, ByRef sArtist As String, ByRef sTitle As String, ByRef sPause As String, ByRef sStart As String, ByRef sPreGap As String, ByRef sPostGap As String, ByRef sFile As String) As XtremeReportControl.ReportRecord
        Dim oItem As XtremeReportControl.ReportRecordItem
        Dim oRecord As XtremeReportControl.ReportRecord

        Try
            ' Every item added below follows the column-id order, because other code reads items
            ' by ListColumns index.
            oRecord = rcList.Records.Add
            oItem = oRecord.AddItem(sNumber)
            ' The number cell cannot be focused, so keyboard navigation and editing skip it.
            oItem.Focusable = False
            oItem.BackColor = mGUI.GetColorUInt(ColorIDs.BACK2)
            oItem.ForeColor = mGUI.GetColorUInt(ColorIDs.TEXT)

            ' Artist, title and timing items keep the grid's default colours. BeforeDrawRow
            ' stripes their backgrounds.
            oItem = oRecord.AddItem(sArtist)
            oItem = oRecord.AddItem(sTitle)
            oItem = oRecord.AddItem(sPause)
            oItem = oRecord.AddItem(sStart)
            oItem = oRecord.AddItem(sPreGap)
            oItem = oRecord.AddItem(sPostGap)
            ' The file item is the last one, so oItem refers to it for the styling below.
            oItem = oRecord.AddItem(sFile)
            ' Text colour comes from the theme's HIDDEN entry, not from the normal TEXT entry used
            ' for the number cell.
            oItem.ForeColor = mGUI.GetColorUInt(mGUI.ColorIDs.HIDDEN)
            oItem.Focusable = False

            Return oRecord

        Catch ex As Exception
            ' Returning Nothing hides the failure. InitRC ignores the return value.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' For each audio file that still does not exist, opens a browse dialog with the missing name
    ''' and its folder filled in. A chosen file that exists replaces the entry in m_CUE.Files. The
    ''' button stays visible while any file is still unresolved.
    ''' </summary>
    Private Sub btnFindFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindFiles.Click
        Dim iIdx As Integer
        Dim bFlag_SearchFiles As Boolean
        Dim bFlag_SomeFileFinded As Boolean
        Dim sFile, sNewFile, sPath As String

        Try
            bFlag_SearchFiles = False : bFlag_SomeFileFinded = False

            ' Files already found, including ones found by the extension search in InitRC, are
            ' skipped, so each click asks only about files still missing.
            For iIdx = 1 To m_CUE.FilesCount
                If My.Computer.FileSystem.FileExists(m_CUE.Files(iIdx)) = False Then
                    sFile = System.IO.Path.GetFileName(m_CUE.Files(iIdx))
                    sPath = System.IO.Path.GetDirectoryName(m_CUE.Files(iIdx))
                    ' Filter lists the five extensions tried in InitRC plus more audio formats.
                    ' The missing file's name is used as both the dialog title and the default
                    ' file name.
                    sNewFile = Files.mFiles.BrowseForFile(Me, sFile, "Audio files|*.wav;*.mp3;*.flac;*.ape;*.wv;*.m4a;*.mpc;*.ogg;*.wma", 1, sFile, "*.wav", sPath, False)
                    ' A cancelled dialog or a path that does not exist counts as still missing.
                    If My.Computer.FileSystem.FileExists(sNewFile) Then
                        bFlag_SomeFileFinded = True
                        m_CUE.Files(iIdx) = sNewFile
                    Else
                        bFlag_SomeFileFinded = False
                        bFlag_SearchFiles = True
                    End If
                End If
            Next iIdx

            ' Hidden only when every file was resolved in this pass.
            btnFindFiles.Visible = bFlag_SearchFiles

            ' Focus returns to the grid only when nothing is left to find.
            If bFlag_SearchFiles = False Then rcList.Focus()

        Catch ex As Exception

        End Try
    End Sub
    '
    Private Sub btnSwapArtistAndTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSwapArtistAndTitle.Click
        ' Swaps the artist and title cells in every non-group row, then redraws the grid.
        Dim eRow As XtremeReportControl.ReportRow
        Dim sTemp As String

        On Error Resume Next

        ' With Resume Next, a row whose swap fails is skipped and the others are still swapped.
        For Each eRow In rcList.Rows
            If eRow.GroupRow = False Then
                sTemp = eRow.Record.Item(ListColumns.COL_ARTIST).Value
                eRow.Record.Item(ListColumns.COL_ARTIST).Value = eRow.Record.Item(ListColumns.COL_TITLE).Value
                eRow.Record.Item(ListColumns.COL_TITLE).Value = sTemp
            End If
        Next eRow
        rcList.Populate()
        rcList.Focus()

    End Sub

    '=================================
    '   rcList event handling methods
    '=================================
    Private Sub rcList_BeforeDrawRow(ByVal sender As Object, ByVal e As AxXtremeReportControl._DReportControlEvents_BeforeDrawRowEvent) Handles rcList.BeforeDrawRow
        ' Stripes row backgrounds for every column except the first. Item index 0 is skipped, so
        ' the number cell keeps its own colour. Striping stops while the grid is grouped.
        Dim sStr As String

        Try
            If Not e.item Is Nothing Then
                ' e.item.Index > 0 excludes the number column, and GroupsOrder.Count = 0 limits
                ' striping to an ungrouped grid.
                If e.item.Index > 0 And rcList.GroupsOrder.Count = 0 Then

                    ' Если в списке один файл
                    If m_CUE.FilesCount = 1 Then
                        ' With one file, rows alternate by position: row 0 gets EDIT_ENABLED, row
                        ' 1 LIST_BACK, and so on.
                        If e.row.Index Mod 2 > 0 Then
                            e.metrics.BackColor = mGUI.GetColorUInt(mGUI.ColorIDs.LIST_BACK)
                        Else
                            e.metrics.BackColor = mGUI.GetColorUInt(mGUI.ColorIDs.EDIT_ENABLED)
                        End If

                    Else
                        ' With several files, the colour comes from the last two characters of the
                        ' number cell, which hold the file id. For example, "T03 F02" gives 2,
                        ' which is even, so EDIT_ENABLED. All tracks of one file share a colour,
                        ' and the colour changes from one file to the next.
                        sStr = e.row.Record.Item(0).Value
                        ' A number cell whose last two characters are not numeric makes CInt
                        ' throw, and the catch leaves that row with the default colour.
                        If CInt(VB.Right(sStr, 2)) Mod 2 > 0 Then
                            e.metrics.BackColor = mGUI.GetColorUInt(mGUI.ColorIDs.LIST_BACK)
                        Else
                            e.metrics.BackColor = mGUI.GetColorUInt(mGUI.ColorIDs.EDIT_ENABLED)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Forces the number column back to the first position whenever the user reorders columns.
    ''' Other columns can move freely.
    ''' </summary>
    Private Sub rcList_ColumnOrderChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rcList.ColumnOrderChanged
        Try

            ' Find looks the column up by its ListColumns id, so this works wherever the column
            ' was dragged.
            If rcList.Columns.Find(ListColumns.COL_NUMBER).Index <> 0 Then
                rcList.Columns.Find(ListColumns.COL_NUMBER).Move(0)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts in the grid. Ctrl+Enter saves, Enter edits the focused cell, and Delete
    ''' clears it. Ctrl+G copies the focused column from the current row down to the clipboard.
    ''' Ctrl+V pastes lines of text into the focused column, one line per row going down. Any
    ''' exception ends the handler silently.
    ''' </summary>
    Private Sub rcList_KeyDownEvent(ByVal sender As Object, ByVal e As AxXtremeReportControl._DReportControlEvents_KeyDownEvent) Handles rcList.KeyDownEvent
        Dim lSelectStart As Integer
        Dim lIdx As Integer
        Dim eRow As XtremeReportControl.ReportRow
        Dim sClipboardString As String
        Dim sElement As String
        Dim sString() As String
        Dim bFlag_CtrlKey As Boolean

        Try
            ' Bit 2 of the shift mask is Ctrl in the VB6-style key event. Shift and Alt are bits 1
            ' and 4 and are not tested.
            bFlag_CtrlKey = ((e.shift And 2) <> 0)

            ' Если нажимаем Ctrk+Enter
            If bFlag_CtrlKey And e.keyCode = System.Windows.Forms.Keys.Return Then
                ' Goes through cmdOK_Click, so a locked editor does not save from here either.
                cmdOK_Click(btnOK, New System.EventArgs())
                Exit Sub
            ElseIf e.keyCode = System.Windows.Forms.Keys.Return Then
                ' Plain Enter starts editing the focused cell. The handler returns so Enter is not
                ' handled further below.
                rcList.EditItem(rcList.FocusedRow, rcList.FocusedColumn)
                Exit Sub
            End If

            ' Если нажимаем Del - очищаем элемент
            If e.keyCode = System.Windows.Forms.Keys.Delete Then
                ' Если начальник - выходим
                If rcList.FocusedRow.GroupRow Then Exit Sub

                ' Delete clears only editable text or gap columns. START is not in either case, so
                ' Delete leaves it unchanged.
                Select Case rcList.FocusedColumn.Index
                    Case ListColumns.COL_ARTIST, ListColumns.COL_TITLE
                        ' Artist and title become empty.
                        rcList.FocusedRow.Record.Item(rcList.FocusedColumn.Index).Value = Nothing
                        rcList.Populate()
                        ' After clearing, a Down keystroke moves focus to the next row, so Delete
                        ' can be pressed repeatedly down a column.
                        If rcList.FocusedRow.Index < rcList.Rows.Count Then VB6.Support.SendKeys("{Down}", False)

                    Case ListColumns.COL_PAUSE, ListColumns.COL_PREGAP, ListColumns.COL_POSTGAP
                        ' Pause and gap cells are reset to CUETime.ZeroCUETime, not emptied, so
                        ' cmdOK_Click still gets a time string to parse.
                        rcList.FocusedRow.Record.Item(rcList.FocusedColumn.Index).Value = CUETime.ZeroCUETime
                        rcList.Populate()
                        If rcList.FocusedRow.Index < rcList.Rows.Count Then VB6.Support.SendKeys("{Down}", False)
                End Select

                ' Если нажимаем Ctrl+G - копируем поля выбранного столбца в буфер обмена
            ElseIf bFlag_CtrlKey And e.keyCode = System.Windows.Forms.Keys.G Then
                ' Lines are joined with CRLF. No separator goes before the first line, and each
                ' value is trimmed. For example, "A " and "B" give "A" CRLF "B".
                sClipboardString = Nothing
                ' Starts at the focused row and stops at the last row or at the first group row,
                ' whichever comes first.
                For lIdx = rcList.FocusedRow.Index To rcList.Rows.Count - 1
                    eRow = rcList.Rows.Row(lIdx)
                    If eRow Is Nothing Then Exit For
                    If eRow.GroupRow Then Exit For

                    ' A cell whose value is Nothing ends the copy through the exception handler,
                    ' and the clipboard is then not set.
                    sClipboardString = sClipboardString & IIf(Len(sClipboardString) > 0, vbCrLf, Nothing) & CStr(eRow.Record.Item(rcList.FocusedColumn.Index).Value).Trim
                Next lIdx
                ' Clipboard is replaced only after the whole column has been gathered.
                My.Computer.Clipboard.SetText(sClipboardString)

                ' Если нажимаем Ctrl+V
            ElseIf bFlag_CtrlKey And e.keyCode = System.Windows.Forms.Keys.V Then
                ' Reads Unicode text. Single-line text does not meet the CRLF test below, so it is
                ' left to the grid's own handling.
                sClipboardString = My.Computer.Clipboard.GetText(System.Windows.Forms.TextDataFormat.UnicodeText)

                ' Requires at least one CRLF and a focused column other than the number column.
                ' Pasting into the number column is refused.
                If InStr(1, sClipboardString, vbCrLf) > 0 And rcList.FocusedColumn.Index > 0 Then
                    System.Windows.Forms.Application.DoEvents()
                    ' Each piece is trimmed before it is stored.
                    sString = sClipboardString.Split(vbCrLf)

                    eRow = rcList.FocusedRow
                    ' One clipboard line per row, starting at the focused row. Pasting stops at a
                    ' group row or when the lines run out.
                    For lSelectStart = LBound(sString) To UBound(sString)
                        If eRow Is Nothing Then Exit For
                        If eRow.GroupRow Then Exit For

                        sElement = sString(lSelectStart)
                        eRow.Record.Item(rcList.FocusedColumn.Index).Value = sElement.Trim
                        ' Moves focus down one row, so the next line goes into the row below.
                        rcList.Navigator.MoveDown(False, False)
                        ' If focus did not move past the row just written, the grid is at its last
                        ' row and the remaining lines are dropped. For example, three lines pasted
                        ' on the second-to-last row fill two rows.
                        If rcList.FocusedRow.Index <= eRow.Index Then Exit For

                        eRow = rcList.FocusedRow
                    Next lSelectStart

                    rcList.Populate()
                    Exit Sub
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A left press on empty report area, with no row hit, goes to FakeMouseDownEvent, like a click
    ''' on the form background. Presses on rows are left to the grid.
    ''' </summary>
    Private Sub rcList_MouseDownEvent(ByVal sender As Object, ByVal e As AxXtremeReportControl._DReportControlEvents_MouseDownEvent) Handles rcList.MouseDownEvent
        Dim oHit As XtremeReportControl.ReportHitTestInfo

        Try
            If e.button = VB6.MouseButtonConstants.LeftButton Then
                oHit = rcList.HitTest(e.X, e.Y)
                ' Both conditions are needed: no row under the pointer and a hit code for the
                ' report area. Headers and scroll bars do not qualify.
                If oHit.Row Is Nothing And oHit.Ht = XtremeReportControl.XTPReportHitTestInfoCode.xtpHitTestReportArea Then
                    FakeMouseDownEvent(Me.Handle)
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows "artist - title" of the focused row in the status bar. It does nothing when there is
    ''' no focused row or column, or when the row is a group row without a record.
    ''' </summary>
    Private Sub rcList_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rcList.SelectionChanged
        Try
            ' Selection can change while nothing is focused, for example while the grid is being
            ' populated.
            If rcList.FocusedRow Is Nothing Then Exit Sub
            If rcList.FocusedColumn Is Nothing Then Exit Sub


            If rcList.FocusedRow.GroupRow Then Exit Sub
            If rcList.FocusedRow.Record Is Nothing Then Exit Sub

            With rcList.FocusedRow
                ' Text is joined with " - " even when one side is empty.
                Status = .Record.Item(ListColumns.COL_ARTIST).Value & " - " & .Record.Item(ListColumns.COL_TITLE).Value
            End With

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Cancels edits to any of the four timing columns unless the new text has the form ##:##:##
    ''' (two digits, colon, two digits, colon, two digits). Other columns accept any edit.
    ''' </summary>
    Private Sub rcList_ValueChanging(ByVal sender As System.Object, ByVal e As AxXtremeReportControl._DReportControlEvents_ValueChangingEvent) Handles rcList.ValueChanging
        Try
            Select Case e.column.Index
                Case ListColumns.COL_PAUSE, ListColumns.COL_START, ListColumns.COL_PREGAP, ListColumns.COL_POSTGAP
                    ' Like matches # to one digit. For example, "03:45:12" passes, while "3:45:12"
                    ' and "03:45" are rejected, and cancelling keeps the old value.
                    If CStr(e.newValue) Like "##:##:##" = False Then
                        e.cancel = True
                    End If
            End Select

        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace

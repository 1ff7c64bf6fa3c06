Imports SYTEBEX.CD

''' <summary>The CUE editor, opened through CD.EditCUE as the host opens it, and driven through its grid.</summary>
Public Class CUEEditorTests

    ''' <summary>
    ''' The grid is taken as the first child control of rcList. The cast throws if that control is
    ''' not a DataGridView, so every test that reads or types into cells depends on this layout.
    ''' </summary>
    Private Shared Function Grid(ByVal frm As frmCUEEditor) As DataGridView
        Return CType(frm.rcList.Controls(0), DataGridView)
    End Function

    Private Shared Function GridColumn(ByVal frm As frmCUEEditor, ByVal sCaption As String) As Integer
        ' Columns are found by header caption, not by index, so the tests do not depend on column
        ' order. Single throws when no column, or more than one, has the caption.
        Return Grid(frm).Columns.Cast(Of DataGridViewColumn)().Single(Function(c) c.HeaderText = sCaption).Index
    End Function

    ''' <summary>Types the text into a cell and leaves it, as the user does.</summary>
    Private Shared Sub TypeInto(ByVal frm As frmCUEEditor, ByVal iRow As Integer, ByVal sCaption As String, ByVal sText As String)
        Dim oGrid As DataGridView = Grid(frm)
        ' BeginEdit works on the current cell, so the cell is selected first. The DataGridView
        ' indexer takes the column first, then the row.
        oGrid.CurrentCell = oGrid(GridColumn(frm, sCaption), iRow)
        ' BeginEdit(True) selects the cell's text. Asserting its result makes a read-only cell
        ' fail the test, where otherwise the typing would silently go nowhere.
        Assert.True(oGrid.BeginEdit(True))
        ' Setting the text changes only the editing control. EndEdit then commits it to the cell
        ' value through the grid's own parsing, as leaving the cell would.
        oGrid.EditingControl.Text = sText
        oGrid.EndEdit()
    End Sub

    ''' <summary>Opens the editor on the sheet, runs the action in it, and returns what EditCUE returned.</summary>
    Private Shared Function Edit(ByVal sFile As String, ByVal Action As Action(Of frmCUEEditor), Optional ByVal LockEdits As Boolean = False) As Boolean
        ' A failure inside the modal editor is kept here so that it can be rethrown once EditCUE
        ' has returned.
        Dim oError As Exception = Nothing
        ' The action is scheduled before EditCUE is called, because EditCUE shows the editor
        ' modally and does not return until the editor closes. The tick then fires inside that
        ' modal loop, with the form already open.
        OnNextTick(Sub()
                       ' Single needs exactly one open editor; an editor left open by another test
                       ' makes it throw.
                       Dim frm As frmCUEEditor = Application.OpenForms.OfType(Of frmCUEEditor)().Single()
                       Try
                           Action(frm)
                       Catch ex As Exception
                           oError = ex
                           ' Closing the editor on failure lets EditCUE return, so the test
                           ' reports the error instead of waiting on an open window.
                           frm.Close()
                       End Try
                   End Sub)
        ' The result is assigned through the function name, so it is returned when the action
        ' succeeds; if the action failed, the exception below is thrown instead.
        Edit = App().CD.EditCUE(sFile, LockEdits)
        ' The assertion that failed in the editor is kept as the inner exception.
        If oError IsNot Nothing Then Throw New Exception("In the editor", oError)
    End Function

    <Fact>
    Public Sub EditCUE_OKSavesTheEditedCellAndKeepsTimesValid()
        Dim sFile As String = CDTests.WriteSheet()
        Assert.True(Edit(sFile, Sub(frm)
                                    Assert.Equal("Редактирование файла CUE: " & sFile, frm.Text)
                                    ' Rows are zero-based and tracks one-based: row 1 is the track
                                    ' read back below as Tracks(2).
                                    Assert.Equal(4, Grid(frm).RowCount)
                                    Assert.Equal("Blood ""Type""", Grid(frm)(GridColumn(frm, "Название"), 1).Value)
                                    ' The audio files are missing, so Find Files is offered.
                                    Assert.True(frm.btnFindFiles.Visible)
                                    Assert.Equal("Rock", frm.cmbGenre.Text)
                                    Assert.Contains("Synthpop", frm.cmbGenre.Items.Cast(Of Object)().Select(Function(o) o.ToString()))
                                    TypeInto(frm, 1, "Название", "Blood Type")
                                    ' "1:2:3" is not in the two-digit mm:ss:ff shape, yet the
                                    ' sheet reads back 00:02:00 for this pause, so the editor
                                    ' stores a valid time rather than the text as typed.
                                    TypeInto(frm, 1, "PAUSE", "1:2:3")
                                    TypeInto(frm, 3, "POSTGAP", "00:02:00")
                                    ' OK saves and closes the editor, which ends EditCUE's modal
                                    ' wait with True.
                                    frm.btnOK.PerformClick()
                                End Sub))
        ' A fresh parser reads the file from disk, so the checks below see what was written, not
        ' the editor's state.
        Dim oCue As New CCUEfile(sFile)
        Assert.Equal("Blood Type", oCue.Tracks(2).Title)
        Assert.Equal("00:02:00", oCue.Tracks(2).Pause.TimeString)
        Assert.Equal("00:02:00", oCue.Tracks(4).PostGap.TimeString)
        ' Performer and year were not edited; checking them shows that the save keeps the fields
        ' the test left alone.
        Assert.Equal("Kino", oCue.Tracks(2).Performer)
        Assert.Equal("1999", oCue.Year)
        ' The window's place is kept.
        Assert.NotNull(My.Computer.Registry.GetValue(RegPath & "\Windows", "CUE.Editor.Width", Nothing))
    End Sub

    <Fact>
    Public Sub EditCUE_OpensASheetWithoutADateAndShowsNoEditorForAMissingOne()
        Dim sFile As String = IO.Path.Combine(NewFolder(), "album.cue")
        ' The sheet has no date line and one track whose audio file does not exist.
        IO.File.WriteAllText(sFile, "PERFORMER ""A""" & vbCrLf & "TITLE ""B""" & vbCrLf & "FILE ""missing.wav"" WAVE" & vbCrLf &
                             "  TRACK 01 AUDIO" & vbCrLf & "    TITLE ""One""" & vbCrLf & "    INDEX 01 00:00:00" & vbCrLf)
        ' Win gives the backslash path the host passes; the same form is used when the sheet is
        ' read back.
        Assert.True(Edit(Win(sFile), Sub(frm)
                                         ' With no date in the sheet, the year box stays empty.
                                         Assert.Equal("", frm.txtYear.Text)
                                         Assert.Equal("One", Grid(frm)(GridColumn(frm, "Название"), 0).Value)
                                         TypeInto(frm, 0, "Название", "Uno")
                                         frm.btnOK.PerformClick()
                                     End Sub))
        Assert.Equal("Uno", New CCUEfile(Win(sFile)).Tracks(1).Title)

        ' A missing sheet: the message is closed, and no editor may open after it.
        Dim iEditors As Integer = 0
        ' Every 50 ms this closes all open forms, so a message shown for the missing sheet cannot
        ' block the test; any editor found is counted before it is closed.
        Dim oCloser As New Timer With {.Interval = 50}
        AddHandler oCloser.Tick, Sub()
                                     ' ToList copies the collection, because closing a form
                                     ' changes Application.OpenForms during the loop.
                                     For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                         If TypeOf frm Is frmCUEEditor Then iEditors += 1
                                         frm.Close()
                                     Next
                                 End Sub
        oCloser.Start()
        ' EditCUE is called directly, because Edit's scheduled callback expects exactly one editor
        ' and would throw when none opens.
        Assert.False(App().CD.EditCUE(Win(sFile) & ".missing"))
        ' The timer is stopped here; left running, it would keep closing forms in later tests.
        oCloser.Stop()
        Assert.Equal(0, iEditors)
    End Sub

    <Fact>
    Public Sub EditCUE_CancelLeavesTheSheet()
        Dim sFile As String = CDTests.WriteSheet()
        ' The raw bytes are kept so that any rewrite of the sheet is caught, even one with the
        ' same text.
        Dim abBefore() As Byte = IO.File.ReadAllBytes(sFile)
        Edit(sFile, Sub(frm)
                        TypeInto(frm, 0, "Название", "Changed")
                        ' Cancel after an edit must leave the file untouched; EditCUE's result is
                        ' not checked here.
                        frm.btnCancel.PerformClick()
                    End Sub)
        Assert.Equal(abBefore, IO.File.ReadAllBytes(sFile))
    End Sub

    <Fact>
    Public Sub EditCUE_SavesNothingWhenLockedAndStaysOpenWhenTheSheetCannotBeWritten()
        Dim sFile As String = CDTests.WriteSheet()
        Dim abBefore() As Byte = IO.File.ReadAllBytes(sFile)
        ' Locked: OK is off, and neither Shift+Enter on the form nor Ctrl+Enter in the grid saves.
        Edit(sFile, Sub(frm)
                        Assert.False(frm.btnOK.Enabled)
                        ' Form.OnKeyDown is protected, so it is invoked by reflection to send
                        ' Shift+Enter to the form. Invoking the base method still dispatches to
                        ' any override in the form.
                        GetType(Form).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {New KeyEventArgs(Keys.Return Or Keys.Shift)})
                        PressKey(frm, Keys.Return Or Keys.Control)
                        ' The editor is still visible, so neither key saved and closed it.
                        Assert.True(frm.Visible)
                        frm.btnCancel.PerformClick()
                    End Sub, True)
        Assert.Equal(abBefore, IO.File.ReadAllBytes(sFile))

        ' The temporary file can't be made: the error is shown and the edits stay in the open editor.
        IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetDirectoryName(sFile.Replace("\", "/")), "album.cue.tmp"))
        Edit(sFile, Sub(frm)
                        TypeInto(frm, 0, "Название", "Changed")
                        ' PerformClick blocks while the error message is shown, so closing it is
                        ' scheduled first; the last open form is taken to be that message.
                        OnNextTick(Sub() Application.OpenForms.Cast(Of Form)().Last().Close())
                        frm.btnOK.PerformClick()
                        ' After the failed save the editor stays open and still holds the typed
                        ' title.
                        Assert.True(frm.Visible)
                        Assert.Equal("Changed", Grid(frm)(GridColumn(frm, "Название"), 0).Value)
                        frm.btnCancel.PerformClick()
                    End Sub)
        Assert.Equal(abBefore, IO.File.ReadAllBytes(sFile))
    End Sub

    <Fact>
    Public Sub EditorButtons_ChangeTheTracks()
        Dim sFile As String = CDTests.WriteSheet()
        Edit(sFile, Sub(frm)
                        ' Swap exchanges the artist and title columns; row 3's performer, and
                        ' track 4's saved title, show the result.
                        frm.btnSwapArtistAndTitle.PerformClick()
                        Assert.Equal("Legend", Grid(frm)(GridColumn(frm, "Исполнитель"), 3).Value)
                        ' First letter only, in the focused column (the title).
                        frm.chkUpdateAllColumns.Checked = False
                        frm.optFirstLetterCaps.Checked = True
                        ' With the all-columns box off, only the column of the current cell
                        ' changes, so the title cell is selected first.
                        Grid(frm).CurrentCell = Grid(frm)(GridColumn(frm, "Название"), 0)
                        frm.btnChangeCase.PerformClick()
                        Assert.Equal("Кино", Grid(frm)(GridColumn(frm, "Название"), 0).Value)
                        Assert.Equal("Звезда по имени Солнце", Grid(frm)(GridColumn(frm, "Исполнитель"), 0).Value)
                        ' Every word, in both columns.
                        frm.chkUpdateAllColumns.Checked = True
                        frm.optAllFirstLettersCaps.Checked = True
                        ' With every word capitalised in both columns, "по имени" in the performer
                        ' cell becomes "По Имени".
                        frm.btnChangeCase.PerformClick()
                        Assert.Equal("Звезда По Имени Солнце", Grid(frm)(GridColumn(frm, "Исполнитель"), 0).Value)
                        frm.txtArtist.Text = "ДДТ"
                        ' Set Artist puts the text box value into the album performer and into
                        ' each track's performer, as the loop below checks for all four tracks.
                        frm.btnSetArtist.PerformClick()
                        frm.btnOK.PerformClick()
                    End Sub)
        Dim oCue As New CCUEfile(sFile)
        Assert.Equal("ДДТ", oCue.Performer)
        For i As Integer = 1 To 4
            Assert.Equal("ДДТ", oCue.Tracks(i).Performer)
        Next
        Assert.Equal("Kino", oCue.Tracks(4).Title)
        ' Track 1's title stays "Кино", since the every-word change leaves a single capitalised
        ' word as it is.
        Assert.Equal("Кино", oCue.Tracks(1).Title)
    End Sub

    ''' <summary>A key pressed in the grid.</summary>
    Private Shared Sub PressKey(ByVal frm As frmCUEEditor, ByVal Key As Keys)
        ' DataGridView.OnKeyDown is protected, so it is invoked by reflection to pass the key to
        ' the grid's own key handling without a focused window.
        GetType(DataGridView).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid(frm), {New KeyEventArgs(Key)})
    End Sub

    <Fact>
    Public Sub Grid_KeepsTheNumberColumnFirstAndTakesTheEditorKeys()
        Dim sFile As String = CDTests.WriteSheet()
        ' The outer True shows that Ctrl+Enter saved and closed the editor, as OK does.
        Assert.True(Edit(sFile, Sub(frm)
                                    Dim oGrid As DataGridView = Grid(frm)
                                    ' The number column is moved away. The editor puts it back,
                                    ' and PumpUntil runs the message loop, because the move back
                                    ' may happen only after this line returns.
                                    oGrid.Columns(0).DisplayIndex = 2
                                    Assert.True(PumpUntil(Function() oGrid.Columns(0).DisplayIndex = 0))
                                    Assert.Equal(0, frm.rcList.Columns.Find(0).Index)
                                    ' Delete empties a title cell, and puts zero in a time cell.
                                    oGrid.CurrentCell = oGrid(GridColumn(frm, "Название"), 0)
                                    ' Delete empties the title, so the saved track 1 has no title.
                                    PressKey(frm, Keys.Delete)
                                    oGrid.CurrentCell = oGrid(GridColumn(frm, "PAUSE"), 1)
                                    ' Delete on a time cell writes zero: track 2's pause reads
                                    ' back as 00:00:00, while its PREGAP keeps 00:02:00, so only
                                    ' the current cell changes.
                                    PressKey(frm, Keys.Delete)
                                    ' Ctrl+Enter is OK.
                                    PressKey(frm, Keys.Return Or Keys.Control)
                                End Sub))
        Dim oCue As New CCUEfile(sFile)
        Assert.True(String.IsNullOrEmpty(oCue.Tracks(1).Title))
        Assert.Equal("00:00:00", oCue.Tracks(2).Pause.TimeString)
        Assert.Equal("00:02:00", oCue.Tracks(2).PreGap.TimeString)
    End Sub

    <Fact>
    Public Sub FindFiles_AsksForEachMissingAudioFile()
        Dim sFile As String = CDTests.WriteSheet()
        ' An empty file is enough; the dialog only needs a path that exists.
        Dim sFound As String = IO.Path.Combine(NewFolder(), "found.wav")
        IO.File.WriteAllText(sFound, "")
        Edit(sFile, Sub(frm)
                        ' The first file is found, the second dialog is cancelled: the button stays.
                        OnNextTick(Sub()
                                       FileDialogTests.Answer(sFound)
                                       OnNextTick(Sub() Application.OpenForms.Cast(Of Form)().Last().Close())
                                   End Sub)
                        frm.btnFindFiles.PerformClick()
                        ' One audio file is still missing, so the button stays.
                        Assert.True(frm.btnFindFiles.Visible)
                        OnNextTick(Sub() FileDialogTests.Answer(sFound))
                        frm.btnFindFiles.PerformClick()
                        ' A single answer on the second click is enough to hide the button.
                        Assert.False(frm.btnFindFiles.Visible)
                        frm.btnCancel.PerformClick()
                    End Sub)
    End Sub
End Class

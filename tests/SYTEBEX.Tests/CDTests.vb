Imports SYTEBEX.CD

''' <summary>CD numbers, CDDB against the stand-in server, and cue sheets.</summary>
Public Class CDTests
    Implements IDisposable

    Private ReadOnly m_Server As Net.HttpListener
    Private ReadOnly m_CDDB As String

    Public Sub New()
        Dim iPort As Integer = FreePort()
        m_Server = CddbServer.CddbServer.Start(iPort, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cddb"))
        m_CDDB = "localhost:" & iPort
        ' The protocol error is cleared so an error left by an earlier test can't satisfy the
        ' no-match test.
        App().Inet.ClearError()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener makes GetContext throw in the server's loop, which ends its
        ' thread.
        m_Server.Stop()
    End Sub

    <Fact>
    Public Sub TOCNumbers_GiveDiscIDAndLengths()
        Dim oCD = App().CD
        ' The id agrees with the CDDB disc id of a TOC read as track offsets then lead-out, in
        ' frames of 1/75 s: offsets 150 and 15000 are 2 s and 200 s, digit sums 2 and 2, total 4
        ' (04); play time 400 − 2 = 398 s (018e); 2 tracks (02). The spaces around the TOC are
        ' ignored.
        Assert.Equal("04018e02", oCD.GetCDMediaIDfromTOC(" 150 15000 30000 "))
        ' 398 s runs from the first track to the lead-out; the track lengths are (15000 − 150) /
        ' 75 = 198 and (30000 − 15000) / 75 = 200.
        Assert.Equal(398, oCD.GetCDAlbumLength("150 15000 30000"))
        Assert.Equal("198 200", oCD.GetCDTrackLength("150 15000 30000"))
        ' With one number there is no track to count: no id and no track lengths; an empty TOC
        ' gives a length of 0.
        Assert.Null(oCD.GetCDMediaIDfromTOC("150"))
        Assert.Equal(0, oCD.GetCDAlbumLength(""))
        Assert.True(String.IsNullOrEmpty(oCD.GetCDTrackLength("150")))
        ' No CD drive here: the drive answers no medium.
        Assert.Null(oCD.GetCDMediaIDByDriveLetter("D"))
        ' The extension check ignores case.
        Assert.True(oCD.IsCUEFile("C:\Music\Album.CUE"))
    End Sub

    <Fact>
    Public Sub GetCDDBServerList_GivesTheCountAndTheSites()
        Dim asSites() As String = App().CD.GetCDDBServerList(m_CDDB)
        ' Slot 0 holds the count, the sites follow it.
        Assert.Equal(New String() {"2", "localhost", "mirror.example"}, asSites.Take(3))
        ' With nothing listening on the port, the count slot is "0".
        Assert.Equal("0", App().CD.GetCDDBServerList("localhost:" & FreePort())(0))
    End Sub

    <Fact>
    Public Sub GetCDInfoByToc_ExactMatchFillsTheAlbum()
        Dim oInfo As CCDDBAlbumInfo = App().CD.GetCDInfoByToc("150 15000 30000", m_CDDB, False, 0)
        ' The query carries the id, the track count, each track offset and the disc length in
        ' seconds (30000 / 75 = 400).
        Assert.Equal("04018e02+2+150+15000+400", oInfo.QueryString)
        Assert.Equal(CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_EXACT, oInfo.MatchCode)
        Assert.Equal("rock", oInfo.Category)
        Assert.Equal(3, oInfo.Revision)
        Assert.Equal("The Testers", oInfo.Artist)
        Assert.Equal("First Light", oInfo.Album)
        Assert.Equal("1999", oInfo.Year)
        Assert.Equal("Rock", oInfo.Genre)
        Assert.Equal("Opening", oInfo.TrackNames(1))
        Assert.Equal("Second Song (Club Mix)", oInfo.TrackNames(2))
        Assert.Equal("First take", oInfo.TrackNotes(1))
        ' Notes of more than one line come back with CRLF between the lines.
        Assert.Equal("Recorded live." & vbCrLf & "Two takes.", oInfo.Notes)
    End Sub

    <Fact>
    Public Sub GetCDInfoByToc_DiscTitleWithoutSeparatorIsArtistAndAlbum()
        ' The xmcd format lets DTITLE hold one name, for artist and album alike.
        Dim sData As String = NewFolder()
        ' The id comes from the code under test and names the entry file, so the server's lookup
        ' finds exactly this entry.
        Dim sDiscID As String = App().CD.GetCDMediaIDfromTOC("150 17000 34000")
        IO.Directory.CreateDirectory(IO.Path.Combine(sData, "jazz"))
        IO.File.WriteAllText(IO.Path.Combine(sData, "jazz", sDiscID), "DISCID=" & sDiscID & vbLf & "DTITLE=Sampler" & vbLf & "TTITLE0=One" & vbLf & "TTITLE1=Two" & vbLf)
        Dim iPort As Integer = FreePort()
        ' A second server, with its own folder, keeps this entry out of the shared data; Finally
        ' stops it even when an assertion fails.
        Dim oServer As Net.HttpListener = CddbServer.CddbServer.Start(iPort, sData)
        Try
            Dim oInfo As CCDDBAlbumInfo = App().CD.GetCDInfoByToc("150 17000 34000", "localhost:" & iPort, False, 0)
            Assert.Equal(CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_EXACT, oInfo.MatchCode)
            Assert.Equal("Sampler", oInfo.Artist)
            Assert.Equal("Sampler", oInfo.Album)
            ' TrackNames counts from 1 while xmcd's TTITLE lines count from 0, so TTITLE1 is track
            ' 2.
            Assert.Equal("Two", oInfo.TrackNames(2))
        Finally
            oServer.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub GetCDInfoByToc_CyrillicEntryIsReadAgainInUTF8()
        Dim oInfo As CCDDBAlbumInfo = App().CD.GetCDInfoByToc("150 20000 40000 60000", m_CDDB, False, 0)
        Assert.Equal(CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_EXACT, oInfo.MatchCode)
        Assert.Equal("Кино", oInfo.Artist)
        Assert.Equal("Группа крови", oInfo.Album)
        Assert.Equal("Русский рок", oInfo.Genre)
        Assert.Equal("Закрой за мной дверь, я ухожу", oInfo.TrackNames(2))
        Assert.Equal("Война", oInfo.TrackNames(3))
    End Sub

    <Fact>
    Public Sub GetCDInfoByToc_SeveralMatches()
        ' The first match, from the UTF-8 answer since the other one can't carry it.
        Dim oInfo As CCDDBAlbumInfo = App().CD.GetCDInfoByToc("182 25000 50000", m_CDDB, True, 0)
        ' This TOC's id has entries in two categories, so the server answers 211 with both, folk
        ' listed before misc in ordinal category order.
        Assert.Equal(CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_MULTIPLE, oInfo.MatchCode)
        Assert.Equal("folk", oInfo.Category)
        Assert.Equal("Аквариум", oInfo.Artist)

        ' The user picks the second one in the dialog.
        Dim asListed As New List(Of String)
        ' Queued before the call, this runs while the selection dialog the call opens is waiting,
        ' reads the listed "Artist / Album" entries and picks the second.
        OnNextTick(Sub()
                       Dim frm As frmCDDBSelectAlbum = Application.OpenForms.OfType(Of frmCDDBSelectAlbum)().Single()
                       asListed.AddRange(frm.lstList.Items.Cast(Of String)())
                       frm.lstList.SelectedIndex = 1
                       frm.cmdSelect.PerformClick()
                   End Sub)
        ' The same TOC, with False this time, brings up the selection dialog answered above.
        oInfo = App().CD.GetCDInfoByToc("182 25000 50000", m_CDDB, False, 0)
        Assert.Equal(New String() {"Аквариум / Треугольник", "Various Artists / Triangle Sampler"}, asListed)
        Assert.Equal("misc", oInfo.Category)
        Assert.Equal("Various Artists", oInfo.Artist)
        Assert.Equal("Hook", oInfo.TrackNames(2))

        ' Cancel: no match.
        OnNextTick(Sub() Application.OpenForms.OfType(Of frmCDDBSelectAlbum)().Single().cmdSubmit.PerformClick())
        oInfo = App().CD.GetCDInfoByToc("182 25000 50000", m_CDDB, False, 0)
        Assert.Equal(CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_NONE, oInfo.MatchCode)
        Assert.Null(oInfo.Artist)
    End Sub

    <Fact>
    Public Sub GetCDInfoByToc_NoMatchSetsTheProtocolError()
        ' This TOC's id has no entry in the data, so the server answers 202.
        Dim oInfo As CCDDBAlbumInfo = App().CD.GetCDInfoByToc("150 16000 32000", m_CDDB, True, 0)
        Assert.Equal(CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_NONE, oInfo.MatchCode)
        ' The error comes from this call, since the constructor cleared any earlier one; the
        ' message names the server queried.
        Assert.Equal(1, App().Inet.ProtocolError)
        Assert.Equal("CDDB: на сервере " & m_CDDB & " ничего не найдено", App().Inet.ProtocolErrorDesc)
    End Sub

    ''' <summary>
    ''' The sheet gathers cases the reader must handle: REM fields, a disc-level performer and
    ''' title, track titles in "Artist - Title" and "Artist / Title" form, a doubled '' standing for
    ''' a quote, PREGAP and POSTGAP, a track whose INDEX 00 is in disc1.wav and INDEX 01 in
    ''' disc2.mp3, and a second FILE. Times are mm:ss:ff, with 75 frames a second.
    ''' </summary>
    Private Const SHEET As String = _
        "REM GENRE ""Rock""" & vbCrLf & "REM DATE 1999" & vbCrLf & "REM DISCID 2A0B3C04" & vbCrLf & "CATALOG 1234567890123" & vbCrLf & _
        "PERFORMER ""Кино""" & vbCrLf & "TITLE ""Звезда по имени Солнце""" & vbCrLf & _
        "FILE ""disc1.wav"" WAVE" & vbCrLf & _
        "  TRACK 01 AUDIO" & vbCrLf & "    TITLE ""Кино - Звезда по имени Солнце""" & vbCrLf & "    INDEX 01 00:00:00" & vbCrLf & _
        "  TRACK 02 AUDIO" & vbCrLf & "    PERFORMER ""Kino""" & vbCrLf & "    TITLE ""Blood ''Type''""" & vbCrLf & "    PREGAP 00:02:00" & vbCrLf & _
        "    INDEX 00 03:20:00" & vbCrLf & "    INDEX 01 03:22:00" & vbCrLf & _
        "  TRACK 03 AUDIO" & vbCrLf & "    TITLE ""Кино / Пачка сигарет""" & vbCrLf & "    INDEX 00 07:10:00" & vbCrLf & _
        "FILE ""disc2.mp3"" MP3" & vbCrLf & "    INDEX 01 00:00:00" & vbCrLf & _
        "  TRACK 04 AUDIO" & vbCrLf & "    PERFORMER ""Kino""" & vbCrLf & "    TITLE ""Legend""" & vbCrLf & "    INDEX 01 04:00:00" & vbCrLf & "    POSTGAP 00:01:00" & vbCrLf

    ''' <summary>A sheet in the ANSI code page, as the host's sheets are; its audio files are not there.</summary>
    Friend Shared Function WriteSheet() As String
        Dim sFile As String = IO.Path.Combine(NewFolder(), "album.cue")
        IO.File.WriteAllText(sFile, SHEET, Text.Encoding.Default)
        Return Win(sFile)
    End Function

    <Fact>
    Public Sub ReadCUE_ReadsTheSheet()
        Dim sFile As String = WriteSheet()
        ' The constructor reads the sheet; OK tells whether that worked.
        Dim oCue As New CCUEfile(sFile)
        Assert.True(oCue.OK)
        Assert.Equal("Rock", oCue.Genre)
        Assert.Equal("1999", oCue.Year)
        Assert.Equal("2A0B3C04", oCue.DiscID)
        Assert.Equal("1234567890123", oCue.CatalogID)
        Assert.Equal("Кино", oCue.Performer)
        Assert.Equal("Звезда по имени Солнце", oCue.Title)
        Assert.Equal(2, oCue.FilesCount)
        ' File names come back joined to the sheet's folder and numbered from 1.
        Assert.Equal(Win(IO.Path.GetDirectoryName(sFile)) & "\disc2.mp3", oCue.Files(2))
        Assert.Equal(4, oCue.TracksCount)
        ' "Artist - Title" and "Artist / Title" are split when the track has no performer.
        Assert.Equal("Кино", oCue.Tracks(1).Performer)
        Assert.Equal("Звезда по имени Солнце", oCue.Tracks(1).Title)
        Assert.Equal("Пачка сигарет", oCue.Tracks(3).Title)
        Assert.Equal("Blood ""Type""", oCue.Tracks(2).Title)
        Assert.Equal("00:02:00", oCue.Tracks(2).PreGap.TimeString)
        ' Track 2 has both a PREGAP and INDEX 00 03:20:00 to INDEX 01 03:22:00, and both give
        ' 00:02:00 here.
        Assert.Equal("00:02:00", oCue.Tracks(2).Pause.TimeString)
        ' INDEX 00 in the previous file: the track moves to the new file, and the pause is INDEX 00.
        Assert.Equal(2, oCue.Tracks(3).FileID)
        Assert.Equal("07:10:00", oCue.Tracks(3).Pause.TimeString)
        Assert.Equal("04:00:00", oCue.Tracks(4).Indexes(1).TimeString)
        Assert.Equal("00:01:00", oCue.Tracks(4).PostGap.TimeString)
        ' Track numbers run from 1 to TracksCount; past the end there is Nothing.
        Assert.Null(oCue.Tracks(5))

        ' Read again from a sheet without genre and disc id: nothing of the first sheet is kept.
        Dim sOther As String = IO.Path.Combine(NewFolder(), "other.cue")
        IO.File.WriteAllText(sOther, "FILE ""a.wav"" WAVE" & vbCrLf & "  TRACK 01 AUDIO" & vbCrLf & "    INDEX 01 00:00:00" & vbCrLf)
        Assert.True(oCue.ReadCUE(Win(sOther)))
        Assert.Null(oCue.Genre)
        Assert.Null(oCue.DiscID)
    End Sub

    <Fact>
    Public Sub WriteCUE_WritesWhatItReadsBack()
        Dim sFile As String = WriteSheet()
        Dim oCue As New CCUEfile(sFile)
        ' The sheet is written over the file it was read from.
        Assert.True(oCue.WriteCUE(sFile))
        Dim sWritten As String = IO.File.ReadAllText(sFile, Text.Encoding.Default)
        ' The writer ends lines with Environment.NewLine, so the expected text is built with it.
        Dim NL As String = Environment.NewLine
        ' A quote in a title is written back as '', as in the source sheet.
        Assert.Contains("    TITLE ""Blood ''Type''""" & NL, sWritten)
        ' Track 3's INDEX 00 stays under disc1.wav, before the second FILE line, and its INDEX 01
        ' follows that line.
        Assert.Contains("    INDEX 00 07:10:00" & NL & "FILE ""disc2.mp3"" MP3" & NL & "    INDEX 01 00:00:00" & NL, sWritten)
        Assert.Contains("FILE ""disc1.wav"" WAVE" & NL, sWritten)
        ' Reading the written sheet again must give the same tracks, files and times.
        Dim oBack As New CCUEfile(sFile)
        Assert.True(oBack.OK)
        Assert.Equal(oCue.TracksCount, oBack.TracksCount)
        For i As Integer = 1 To oCue.TracksCount
            Assert.Equal(oCue.Tracks(i).Performer, oBack.Tracks(i).Performer)
            Assert.Equal(oCue.Tracks(i).Title, oBack.Tracks(i).Title)
            Assert.Equal(oCue.Tracks(i).FileID, oBack.Tracks(i).FileID)
            Assert.Equal(oCue.Tracks(i).Pause.TimeString, oBack.Tracks(i).Pause.TimeString)
            Assert.Equal(oCue.Tracks(i).Indexes(1).TimeString, oBack.Tracks(i).Indexes(1).TimeString)
        Next
        Assert.Equal(oCue.Files(2), oBack.Files(2))
        ' A CCUEfile that has read nothing does not write, and reports False.
        Assert.False(New CCUEfile().WriteCUE(sFile))
    End Sub

    <Fact>
    Public Sub CUETime_ParsesCountsAndCompares()
        Dim oTime As New CUETime("02:30:10")
        ' (2 × 60 + 30) × 75 + 10 = 11260 frames.
        Assert.Equal(11260, oTime.TotalFrames)
        Assert.Equal("02:30:10", New CUETime(11260).TimeString)
        ' A time not in two-digit mm:ss:ff form, such as "1:2:3", gives zero.
        Assert.Equal("00:00:00", New CUETime("1:2:3").TimeString)
        Assert.Equal(0, New CUETime("1:2:3").TotalFrames)
        ' 11260 − 150 = 11110 frames, which is 148 s and 10 frames, or 02:28:10.
        Assert.Equal("02:28:10", (oTime - New CUETime("00:02:00")).TimeString)
        ' 00:29:70 is 29 × 75 + 70 = 2245 frames; 11260 + 2245 = 13505, which is 180 s and 5
        ' frames, or 03:00:05.
        Assert.Equal("03:00:05", (oTime + New CUETime("00:29:70")).TimeString)
        Assert.True(oTime > New CUETime("02:30:09"))
        Assert.True(oTime <= New CUETime("02:30:10"))
        ' A time compares with a time string and with a frame count alike.
        Assert.True(oTime = "02:30:10")
        Assert.True(oTime > 11259)
        ' A negative difference cannot be held and gives zero.
        Assert.Equal(0, (New CUETime("00:00:01") - oTime).TotalFrames)
    End Sub
End Class

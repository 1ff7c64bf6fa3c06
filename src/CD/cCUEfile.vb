' Loads a CUE sheet into album-level fields plus 1-based arrays of file paths and CUETrack
' objects, and can write that state back out as a CUE sheet. ReadCUE first resets everything
' through Init, then scans the sheet line by line using case-insensitive tag prefixes. It resolves
' relative FILE names against the sheet's folder and finally splits combined "performer / title"
' track titles. WriteCUE refuses to run until a ReadCUE has succeeded, turns each track's Pause
' back into an INDEX 00, and writes to a temporary file that replaces the target only once writing
' finishes.
Option Strict Off
Option Explicit On

Imports SYTEBEX.Audio.mAudioDefines
Imports SYTEBEX.CD.mCD
Imports SYTEBEX.MyStr
Imports SYTEBEX.mPublic

Namespace CD
<ComClass(CCUEfile.ClassId, CCUEfile.InterfaceId, CCUEfile.EventsId)> _
Public Class CCUEfile

	''' <summary>
	''' The ComClass attribute above takes these IDs. Registered COM clients depend on them, so they
	''' must never change.
	''' </summary>
	Public Const ClassId As String = "6e1c825a-8fc7-4222-92bb-e02a9a51003a"
	Public Const InterfaceId As String = "e98ab739-3c20-4e4c-be97-93b290fd215e"
	Public Const EventsId As String = "2457c80f-73e2-400a-8a5a-9db96b2ede6a"

	' Cue file tags
	Protected Const CUE_CATALOG_TAG As String = "CATALOG"
	Protected Const CUE_CDTEXTFILE_TAG As String = "CDTEXTFILE"
	Protected Const CUE_FILE_TAG As String = "FILE"
	Protected Const CUE_FLAGS_TAG As String = "FLAGS"
	Protected Const CUE_INDEX_TAG As String = "INDEX"
	Protected Const CUE_ISRC_TAG As String = "ISRC"
	Protected Const CUE_PERFORMER_TAG As String = "PERFORMER"
	Protected Const CUE_POSTGAP_TAG As String = "POSTGAP"
	Protected Const CUE_PREGAP_TAG As String = "PREGAP"
	Protected Const CUE_REM_TAG As String = "REM"
	Protected Const CUE_SONGWRITER_TAG As String = "SONGWRITER"
	Protected Const CUE_TITLE_TAG As String = "TITLE"
	Protected Const CUE_TRACK_TAG As String = "TRACK"

	Protected Const CUE_AUDIO_TAG As String = "AUDIO"
	Protected Const CUE_WAVE_TAG As String = "WAVE"
	Protected Const CUE_MP3_TAG As String = "MP3"

	Protected Const CUE_DATE_TAG As String = "DATE"
	Protected Const CUE_DISCID_TAG As String = "DISCID"
	Protected Const CUE_GENRE_TAG As String = "GENRE"
	Protected Const CUE_COMMENT_TAG As String = "COMMENT"

	''' <summary>
	''' Album-level values; PERFORMER and TITLE lines seen before the first audio TRACK land here.
	''' </summary>
	Private m_Performer As String
	Private m_Title As String
	Private m_Year As String
	Private m_CatalogID As String
	Private m_DiscID As String
	Private m_Genre As String
	Private m_FilesCount As Integer
	''' <summary>
	''' 1-based: slot 0 is unused and Init sizes both arrays to indices 0..100, so a sheet with more
	''' than 100 files or audio tracks makes ReadCUE fail through its outer Catch.
	''' </summary>
	Private m_Files() As String
	Private m_TracksCount As Integer
	Private m_Tracks() As CUETrack

	''' <summary>
	''' Set only at the very end of a successful ReadCUE; it gates WriteCUE and is exposed as OK.
	''' </summary>
	Private m_IsLoaded As Boolean

	''' <summary>
	''' ReDim discards all previous file and track entries, so a reload never mixes old and new
	''' data.
	''' </summary>
	Protected Sub Init()
		On Error Resume Next
		m_Performer = vbNullString
		m_Title = vbNullString
		m_Year = vbNullString
		m_CatalogID = vbNullString
		m_DiscID = vbNullString
		m_Genre = vbNullString
		m_FilesCount = 0
		ReDim m_Files(100)
		m_TracksCount = 0
		ReDim m_Tracks(100)
		m_IsLoaded = False
	End Sub

	Public Sub New()
		Init()
	End Sub

	''' <summary>
	''' ReadCUE calls Init itself; its Boolean result is dropped here, so callers must check OK
	''' afterwards.
	''' </summary>
	Public Sub New(ByRef CUEFilePath As String)
		ReadCUE(CUEFilePath)
	End Sub

	Public Property Performer() As String
		Get
			Performer = m_Performer
		End Get
		Set(ByVal Value As String)
			m_Performer = Value
		End Set
	End Property

	Public Property Title() As String
		Get
			Title = m_Title
		End Get
		Set(ByVal Value As String)
			m_Title = Value
		End Set
	End Property

	Public Property Year() As String
		Get
			Year = m_Year
		End Get
		Set(ByVal Value As String)
			m_Year = Value
		End Set
	End Property

	Public Property CatalogID() As String
		Get
			CatalogID = m_CatalogID
		End Get
		Set(ByVal Value As String)
			m_CatalogID = Value
		End Set
	End Property

	Public Property DiscID() As String
		Get
			DiscID = m_DiscID
		End Get
		Set(ByVal Value As String)
			m_DiscID = Value
		End Set
	End Property

	Public Property Genre() As String
		Get
			Genre = m_Genre
		End Get
		Set(ByVal Value As String)
			m_Genre = Value
		End Set
	End Property

	Public Property FilesCount() As Integer
		Get
			FilesCount = m_FilesCount
		End Get
		Set(ByVal Value As Integer)
			m_FilesCount = Value
		End Set
	End Property

	Public Property Files(ByVal idx As Integer) As String
		Get
			On Error Resume Next
			' Only indices 1..FilesCount return a path; 0, negatives and unused slots give
			' vbNullString.
			If idx > 0 And idx <= m_FilesCount Then
				Files = m_Files(idx)
			Else
				Files = vbNullString
			End If
		End Get

		Set(ByVal Value As String)
			On Error Resume Next
			' Writes any slot, but errors are swallowed, so an index outside 0..100 is silently
			' ignored; FilesCount is not adjusted.
			m_Files(idx) = Value
		End Set
	End Property

	Public Property TracksCount() As Integer
		Get
			TracksCount = m_TracksCount
		End Get
		Set(ByVal Value As Integer)
			m_TracksCount = Value
		End Set
	End Property

	Public Property Tracks(ByVal idx As Integer) As CUETrack
		Get
			Try
				' Same 1-based rule as Files; anything outside 1..TracksCount returns Nothing.
				If idx > 0 And idx <= m_TracksCount Then
					Tracks = m_Tracks(idx)
					Exit Property
				End If
				Tracks = Nothing
			Catch
				Tracks = Nothing
			End Try
		End Get
		Set(ByVal Value As CUETrack)
			On Error Resume Next
			m_Tracks(idx) = Value
		End Set
	End Property

	Public ReadOnly Property OK() As Boolean
		Get
			OK = m_IsLoaded
		End Get
	End Property

	''' <summary>
	''' Returns False without raising when the file is missing, is rejected by mCD.IsCUEFile, or
	''' cannot be opened; because Init runs first, a failed read leaves the object empty with OK
	''' False.
	''' </summary>
	Public Function ReadCUE(ByRef CUEFilePath As String) As Boolean
		Dim oStream As System.IO.FileStream
		Dim oReader As System.IO.StreamReader
		Dim sText As String
		Dim sField As String
		Dim nTracksCount As Integer
		Dim nFilesCount As Integer
		Dim nIndexes As Integer
		Dim nPos As Integer
		Dim i As Integer

		Init()

		If My.Computer.FileSystem.FileExists(CUEFilePath) = False Then
			ReadCUE = False
			Exit Function
		End If

		If mCD.IsCUEFile(CUEFilePath) = False Then
			ReadCUE = False
			Exit Function
		End If

		Try
			oStream = New System.IO.FileStream(CUEFilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
		Catch ex As Exception
			ErrMsg(ex.Message)
			ReadCUE = False
			Exit Function
		End Try

		Try
			oReader = New System.IO.StreamReader(oStream, System.Text.Encoding.Default)
		Catch ex As Exception
			ErrMsg(ex.Message)
			oStream.Close()
			ReadCUE = False
			Exit Function
		End Try

		Try
			nTracksCount = 0
			nFilesCount = 0
			nPos = 0
			While oReader.EndOfStream = False
				sText = oReader.ReadLine()
				' Tabs become spaces and the line is trimmed so indented track lines still match
				' the tag prefixes below.
				sText = sText.Replace(vbTab, " ").Trim()
				If StrComp(Left$(sText, 3), CUE_REM_TAG, CompareMethod.Text) = 0 Then
					' Drops "REM " so the sub-tag sits at the start, e.g. "REM DATE 1999" becomes
					' "DATE 1999", then "1999" after the next cut.
					sText = Right$(sText, Len(sText) - 4)
					If StrComp(Left$(sText, 4), CUE_DATE_TAG, CompareMethod.Text) = 0 Then
						sText = Right$(sText, Len(sText) - 5)
						m_Year = sText.Trim()
					ElseIf StrComp(Left$(sText, 6), CUE_DISCID_TAG, CompareMethod.Text) = 0 Then
						sText = Right$(sText, Len(sText) - 7)
						m_DiscID = sText.Trim()
					ElseIf StrComp(Left$(sText, 5), CUE_GENRE_TAG, CompareMethod.Text) = 0 Then
						sText = Right$(sText, Len(sText) - 6)
						m_Genre = Trim(sText.RemoveBoundaries(""""c, """"c))
					End If
				ElseIf StrComp(Left$(sText, 9), CUE_PERFORMER_TAG, CompareMethod.Text) = 0 Then
					sText = Right$(sText, Len(sText) - 10)
					sField = Trim(sText.RemoveBoundaries(""""c, """"c))
					' Turns two single quotes back into a double quote, undoing the escaping
					' WriteCUE applies.
					sField = Replace(sField, "''", """")
					' A PERFORMER (or TITLE) after the first audio TRACK belongs to the current
					' track, otherwise to the album.
					If nTracksCount > 0 Then
						m_Tracks(nTracksCount).Performer = sField
					Else
						m_Performer = sField
					End If
				ElseIf StrComp(Left$(sText, 5), CUE_TITLE_TAG, CompareMethod.Text) = 0 Then
					sText = Right$(sText, Len(sText) - 6).Trim()
					sField = sText.RemoveBoundaries(""""c, """"c)
					sField = Replace(sField, "''", """")
					If nTracksCount > 0 Then
						m_Tracks(nTracksCount).Title = sField
					Else
						m_Title = sField
					End If
				ElseIf StrComp(Left$(sText, 7), CUE_CATALOG_TAG, CompareMethod.Text) = 0 Then
					' Removes the seven-letter tag plus its separating space.
					m_CatalogID = Right$(sText, sText.Length() - (CUE_CATALOG_TAG.Length) - 1).Trim()
				ElseIf StrComp(Left$(sText, 4), CUE_FILE_TAG, CompareMethod.Text) = 0 Then
					' Counted even when no name is extracted, so FileID numbers stay aligned with
					' the order of FILE lines.
					nFilesCount = nFilesCount + 1
					sText = Right$(sText, Len(sText) - 5)
					If StrComp(Left$(sText, 1), """") = 0 Then
						' Quoted name: text between the opening quote and the next quote, e.g. "a
						' b.wav" WAVE gives nPos 9 and Mid(2, 7) = a b.wav.
						nPos = InStr(2, sText, """")
						If nPos > 2 Then
							m_Files(nFilesCount) = Mid$(sText, 2, nPos - 2).Trim()
						End If
					Else
						' Unquoted name ends at the first space, e.g. song.wav WAVE gives nPos 9
						' and song.wav.
						nPos = InStr(2, sText, " ")
						If nPos > 2 Then
							m_Files(nFilesCount) = Mid$(sText, 1, nPos - 1).Trim()
						End If
					End If
					' Names starting with a drive letter or "//" are kept as written; others are
					' prefixed with the sheet's folder and normalised to a full path only if that
					' file exists.
					If m_Files(nFilesCount) Like "?:\*" Or m_Files(nFilesCount) Like "//*" Then
					Else
						m_Files(nFilesCount) = MyStr.GetPathFromPath(CUEFilePath).AddSlash() + m_Files(nFilesCount)
						If My.Computer.FileSystem.FileExists(m_Files(nFilesCount)) = True Then
							m_Files(nFilesCount) = My.Computer.FileSystem.GetFileInfo(m_Files(nFilesCount)).FullName
						End If
					End If
				ElseIf StrComp(Left$(sText, 5), CUE_TRACK_TAG, CompareMethod.Text) = 0 Then
					' Only lines ending in AUDIO (a case-sensitive Like) create a track; FileID
					' records the most recent FILE line.
					If sText Like "*" + CUE_AUDIO_TAG Then
						nTracksCount = nTracksCount + 1
						m_Tracks(nTracksCount) = New CUETrack
						m_Tracks(nTracksCount).FileID = nFilesCount
						m_Tracks(nTracksCount).IndexesCount = 0
					End If
				ElseIf StrComp(Left$(sText, 6), CUE_PREGAP_TAG, CompareMethod.Text) = 0 Then
					' The last eight characters are the mm:ss:ff time.
					sText = Right$(sText, 8)
					m_Tracks(nTracksCount).PreGap.ParseTimeString(sText)
				ElseIf StrComp(Left$(sText, 5), CUE_INDEX_TAG, CompareMethod.Text) = 0 Then
					' The index number is the two characters after the first space, e.g. "INDEX 01
					' 03:12:40" gives 1 and time 03:12:40; IndexesCount becomes the highest index
					' seen plus one.
					nPos = InStr(1, sText, " ")
					Try
						nIndexes = Mid$(sText, nPos + 1, 2)
						m_Tracks(nTracksCount).Indexes(nIndexes) = New CUETime(Right$(sText, 8))
						m_Tracks(nTracksCount).IndexesCount = nIndexes + 1
					Catch ex As Exception
						Msg(ex.Message)
						' A bad INDEX line is reported and treated as index 0, which skips the
						' pause calculation below.
						nIndexes = 0
					End Try

					' On INDEX 01, a non-zero INDEX 00 becomes Pause: the difference of the two
					' when INDEX 01 is non-zero (03:10:00 and 03:12:00 give 00:02:00), or INDEX 00
					' itself when INDEX 01 is at 0, meaning the gap sits at the end of the
					' previous file.
					If nIndexes = 1 Then
						If m_Tracks(nTracksCount).Indexes(0).TotalFrames > 0 Then
							If m_Tracks(nTracksCount).Indexes(1).TotalFrames = 0 Then
								m_Tracks(nTracksCount).FileID = nFilesCount
								m_Tracks(nTracksCount).Pause = m_Tracks(nTracksCount).Indexes(0)
							Else
								m_Tracks(nTracksCount).Pause = m_Tracks(nTracksCount).Indexes(1) - m_Tracks(nTracksCount).Indexes(0)
							End If
						End If
					End If

				ElseIf StrComp(Left$(sText, 7), CUE_POSTGAP_TAG, CompareMethod.Text) = 0 Then
					sText = Right$(sText, 8)
					m_Tracks(nTracksCount).PostGap.ParseTimeString(sText)
				End If
			End While

			' Counts are published only after the whole sheet is read, so the Files and Tracks
			' getters never see half-built entries.
			m_FilesCount = nFilesCount
			m_TracksCount = nTracksCount
			oReader.Close()
			oStream.Close()

			' Tracks without their own performer get one split from the title: "Artist / Song"
			' splits at the slash, "A - B" at " - " (nPos 2, Left 1 = "A", Right of 5-2-2 = "B").
			For i = 1 To m_TracksCount
				If Len(m_Tracks(i).Performer) = 0 Then
					sField = m_Tracks(i).Title
					nPos = InStr(1, sField, "/")
					If nPos > 0 Then
						m_Tracks(i).Performer = Left$(sField, nPos - 1).Trim()
						m_Tracks(i).Title = Right$(sField, Len(sField) - nPos).Trim()
					Else
						nPos = InStr(1, sField, " - ")
						If nPos > 0 Then
							m_Tracks(i).Performer = Left$(sField, nPos - 1).Trim()
							m_Tracks(i).Title = Right$(sField, Len(sField) - nPos - 2).Trim()
						End If
					End If
				End If
			Next

			m_IsLoaded = True
			ReadCUE = True
		Catch ex As Exception
			ExMsg(ex, "ReadCUE", True)
			oReader.Close()
			oStream.Close()
			ReadCUE = False
		End Try
	End Function

	''' <summary>
	''' Fails unless a ReadCUE has succeeded; it also overwrites each track's Indexes(0) with the
	''' value rebuilt from Pause.
	''' </summary>
	Public Function WriteCUE(ByRef CUEFilePath As String) As Boolean
		Dim oStream As System.IO.FileStream
		Dim oWriter As System.IO.StreamWriter
		Dim sDestFilePath As String
		Dim sField As String
		Dim nTrack As Integer
		Dim nIndex As Integer
		Dim nFileId As Integer
		Dim nPauseFr As Integer
		Dim nIndex0Fr As Integer
		Dim nIndex1Fr As Integer
		Dim sFilePath As String
		Dim sFileName As String

		Try
			If mCD.IsCUEFile(CUEFilePath) = False Then
				WriteCUE = False
				Exit Function
			End If

			If m_IsLoaded = False Then
				WriteCUE = False
				Exit Function
			End If
		Catch
			WriteCUE = False
			Exit Function
		End Try

		' Output goes to a temporary sibling file first, so the real target is replaced only after
		' a complete write.
		sDestFilePath = CUEFilePath + TMP_DOT_FILE

		Try
			oStream = New System.IO.FileStream(sDestFilePath, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
		Catch ex As Exception
			ErrMsg(ex.Message)
			If My.Computer.FileSystem.FileExists(sDestFilePath) = True Then
				My.Computer.FileSystem.DeleteFile(sDestFilePath, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
			End If
			WriteCUE = False
			Exit Function
		End Try

		Try
			oWriter = New System.IO.StreamWriter(oStream, System.Text.Encoding.Default)
		Catch ex As Exception
			ErrMsg(ex.Message)
			oStream.Close()
			If My.Computer.FileSystem.FileExists(sDestFilePath) = True Then
				My.Computer.FileSystem.DeleteFile(sDestFilePath, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
			End If
			WriteCUE = False
			Exit Function
		End Try

		Try
			sFilePath = MyStr.GetPathFromPath(CUEFilePath)

			If Len(m_Genre) > 0 Then
				oWriter.WriteLine("REM GENRE """ + m_Genre + """")
			End If
			' A year shorter than four characters is not written.
			If Len(m_Year) >= 4 Then
				oWriter.WriteLine("REM DATE " + m_Year)
			End If
			If Len(m_DiscID) > 0 Then
				oWriter.WriteLine("REM DISCID " + m_DiscID)
			End If
			oWriter.WriteLine("REM COMMENT """ + prms.AppName + " " + prms.AppVersion + """")

			If Len(m_Performer) > 0 Then
				' Text fields are cut to 80 characters and double quotes become two single quotes,
				' which ReadCUE converts back.
				sField = Left(m_Performer.Trim(), 80)
				sField = sField.Replace("""", "''")
				oWriter.WriteLine("PERFORMER """ + sField + """")
			End If

			If Len(m_Title) > 0 Then
				sField = Left(m_Title.Trim(), 80)
				sField = sField.Replace("""", "''")
				oWriter.WriteLine("TITLE """ + sField + """")
			End If

			If Len(m_CatalogID) > 0 Then
				oWriter.WriteLine("CATALOG " & m_CatalogID)
			End If

			' The first FILE line comes from track 1's file, so at least one track is needed or
			' the Catch below fires.
			nFileId = m_Tracks(1).FileID
			sFileName = m_Files(nFileId)
			' Paths inside the sheet's folder (compared case-insensitively) are written relative
			' to it.
			If StrComp(Left(sFileName, Len(sFilePath)), sFilePath, CompareMethod.Text) = 0 Then
				sFileName = Replace(sFileName, sFilePath.AddSlash(), vbNullString, 1, -1, CompareMethod.Text)
			End If
			If IsMP3File(sFileName) Then
				oWriter.WriteLine("FILE """ + sFileName + """ MP3")
			Else
				oWriter.WriteLine("FILE """ + sFileName + """ WAVE")
			End If

			' Indexes(0) is rebuilt from Pause, the inverse of ReadCUE: with INDEX 01 at 03:12:00
			' and Pause 00:02:00, INDEX 00 becomes 03:10:00; with INDEX 01 at 0 it becomes Pause
			' itself, and with no Pause it is reset.
			For nTrack = 1 To m_TracksCount
				nIndex0Fr = m_Tracks(nTrack).Indexes(0).TotalFrames
				nIndex1Fr = m_Tracks(nTrack).Indexes(1).TotalFrames
				nPauseFr = m_Tracks(nTrack).Pause.TotalFrames
				If nPauseFr > 0 Then
					If nIndex1Fr = 0 Then
						m_Tracks(nTrack).Indexes(0) = m_Tracks(nTrack).Pause
					Else
						m_Tracks(nTrack).Indexes(0) = m_Tracks(nTrack).Indexes(1) - m_Tracks(nTrack).Pause
					End If
				Else
					m_Tracks(nTrack).Indexes(0).Reset()
				End If

				nIndex0Fr = m_Tracks(nTrack).Indexes(0).TotalFrames

				' With no INDEX 00, a change of file is written before the TRACK line.
				If nIndex0Fr = 0 AndAlso m_Tracks(nTrack).FileID <> nFileId Then
					nFileId = m_Tracks(nTrack).FileID
					sFilePath = MyStr.GetPathFromPath(CUEFilePath)
					sFileName = m_Files(nFileId)
					If StrComp(Left(sFileName, Len(sFilePath)), sFilePath, CompareMethod.Text) = 0 Then
						sFileName = Replace(sFileName, sFilePath.AddSlash(), vbNullString, 1, -1, CompareMethod.Text)
					End If
					If IsMP3File(sFileName) Then
						oWriter.WriteLine("FILE """ + sFileName + """ MP3")
					Else
						oWriter.WriteLine("FILE """ + sFileName + """ WAVE")
					End If
				End If

				oWriter.WriteLine("  TRACK " + CStr(nTrack).PadLeft(2, "0"c) + " AUDIO")

				If Len(m_Tracks(nTrack).Performer) > 0 Then
					sField = Left(m_Tracks(nTrack).Performer.Trim(), 80)
					sField = sField.Replace("""", "''")
					oWriter.WriteLine("    PERFORMER """ + sField + """")
				End If

				If Len(m_Tracks(nTrack).Title) > 0 Then
					sField = Left(m_Tracks(nTrack).Title.Trim(), 80)
					sField = sField.Replace("""", "''")
					oWriter.WriteLine("    TITLE """ + sField + """")
				End If

				If m_Tracks(nTrack).PreGap > 0 Then
					oWriter.WriteLine("    PREGAP " + m_Tracks(nTrack).PreGap.TimeString)
				End If

				' INDEX 00 is written when non-zero, or as zero when the track starts a new file
				' or is track 1 with a non-zero INDEX 01.
				If nIndex0Fr > 0 Or (nIndex0Fr = 0 And nIndex1Fr > 0 And (m_Tracks(nTrack).FileID <> nFileId Or nTrack = 1)) Then
					oWriter.WriteLine("    INDEX 00 " + m_Tracks(nTrack).Indexes(0).TimeString)
				Else
					If nTrack > 1 AndAlso (nIndex0Fr = 0 And nIndex1Fr > 0 And m_Tracks(nTrack).FileID > m_Tracks(nTrack - 1).FileID) Then
						oWriter.WriteLine("    INDEX 00 " + m_Tracks(nTrack).Indexes(0).TimeString)
					End If
				End If

				' Reached only when INDEX 00 was written for the previous file, so the FILE switch
				' falls between INDEX 00 and INDEX 01.
				If (nIndex0Fr > 0 Or (nIndex0Fr = 0 And nIndex1Fr > 0)) AndAlso m_Tracks(nTrack).FileID <> nFileId Then
					nFileId = m_Tracks(nTrack).FileID
					sFilePath = MyStr.GetPathFromPath(CUEFilePath)
					sFileName = m_Files(nFileId)
					If StrComp(Left(sFileName, Len(sFilePath)), sFilePath, CompareMethod.Text) = 0 Then
						sFileName = Replace(sFileName, sFilePath.AddSlash(), vbNullString, 1, -1, CompareMethod.Text)
					End If
					If IsMP3File(sFileName) Then
						oWriter.WriteLine("FILE """ + sFileName + """ MP3")
					Else
						oWriter.WriteLine("FILE """ + sFileName + """ WAVE")
					End If
				End If

				oWriter.WriteLine("    INDEX 01 " + m_Tracks(nTrack).Indexes(1).TimeString)

				' Extra indexes are written in order and stop at the first missing or
				' non-increasing one.
				For nIndex = 2 To m_Tracks(nTrack).IndexesCount
					If m_Tracks(nTrack).Indexes(nIndex) Is Nothing Then Exit For
					If m_Tracks(nTrack).Indexes(nIndex) <= m_Tracks(nTrack).Indexes(nIndex - 1) Then Exit For
					oWriter.WriteLine("    INDEX " + CStr(nIndex).PadLeft(2, "0"c) + " " + m_Tracks(nTrack).Indexes(nIndex).TimeString)
				Next

				If m_Tracks(nTrack).PostGap > 0 Then
					oWriter.WriteLine("    POSTGAP " + m_Tracks(nTrack).PostGap.TimeString)
				End If
			Next

			oWriter.Close()
			oStream.Close()

			' Overwrites the target with the finished temporary file.
			My.Computer.FileSystem.MoveFile(sDestFilePath, CUEFilePath, True)

			WriteCUE = True
		Catch ex As Exception
			' On any failure the temporary file is deleted and the existing target is left as it
			' was.
			ExMsg(ex, "ReadCUE" + vbCrLf + ex.StackTrace, True)
			oWriter.Close()
			oStream.Close()
			If My.Computer.FileSystem.FileExists(sDestFilePath) = True Then
				My.Computer.FileSystem.DeleteFile(sDestFilePath, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
			End If
			WriteCUE = False
		End Try
	End Function

End Class

End Namespace

' Holds the program's shared GUI state: a table of language strings loaded from .lng files, the
' interface colours read from the registry, and the names of the theme bitmaps. It also has
' helpers that paint forms and report controls with those colours. InitLS fills the string table,
' and LS reads it back with placeholders filled in. InitDefaultTheme must run before
' ResetInterfaceColors or LoadInterfaceTheme, because both copy from m_DefaultColors into
' m_Colors. GetColor and its variants read m_Colors for ApplyFormTheme,
' InitReportControlAppearance and other callers. LoadInterfaceTheme also resolves the bitmap names
' that GetThemeImage later loads, and GetThemeImage falls back to a caller-supplied image.
Imports System.IO
Imports AxXtremeReportControl
Imports XtremeReportControl
Imports SYTEBEX.MyStr

Namespace GUI

	Module mGUI
		''' <summary>
		''' Slots 1 to 36 of the colour arrays below. MENU_HIGHLIGHT_BACK, MENU_HIGHLIGHT_TEXT and
		''' MENU_HIGHLIGHT_DISABLED share the values 24, 23 and 26 with the EDIT_ members, so they
		''' read and write the same slots.
		''' </summary>
		Friend Enum ColorIDs As Integer
			BACK = 20
			BACK2 = 31
			TEXT = 21
			TITLE_TEXT = 30
			GRAY_TEXT = 36
			NOTE_TEXT = 25
			WARNING_TEXT = 27
			LINES = 32
			BAR_BACK = 28
			BAR_TEXT = 22
			BAR_NOTE_TEXT = 29
			LIST_TEXT = 1
			LIST_BACK = 2
			GRID_LINES = 35
			EDIT_TEXT = 23
			EDIT_ENABLED = 24
			EDIT_DISABLED = 26
			HIGHLIGHT_BACK = 33
			HIGHLIGHT_TEXT = 34
			BITRATE_BEST = 15
			BITRATE_FINE = 16
			BITRATE_GOOD = 17
			BITRATE_POOR = 18
			FILE_M3U = 9
			FILE_MP3 = 5
			FILE_MPC = 7
			FILE_MXC = 11
			FILE_OGG = 6
			FILE_SIZE = 4
			FILE_WAV = 10
			FILE_WMA = 8
			GENRE = 19
			HIDDEN = 3
			TAGS = 12
			YEAR_CURRENT = 13
			YEAR_PREVIOUS = 14
			MENU_HIGHLIGHT_BACK = 24
			MENU_HIGHLIGHT_TEXT = 23
			MENU_HIGHLIGHT_DISABLED = 26
		End Enum

		''' <summary>
		''' Indexes 1 to 25 into m_BitmapFiles and m_BitmapRegKeys; each member's name equals the
		''' registry value name at the same index of m_BitmapRegKeys.
		''' </summary>
		Friend Enum THEME_BITMAP_IDS As Integer
			BMP_COMPRESS_CD = 1
			BMP_CHANGE_TAGS = 2
			BMP_CHANGE_TAGS_EX = 3
			BMP_COLUMNS = 4
			BMP_CUSTOM_SORT = 5
			BMP_ENCODE = 6
			BMP_ENCODE_PORTABLE = 7
			BMP_TRIM = 8
			BMP_CUE_EDIT = 9
			BMP_FILE_INFO = 10
			BMP_TAG_EDIT = 11
			BMP_RENAME = 12
			BMP_SETUP = 13
			BMP_MONITOR = 14
			BMP_FRAME_TOP_FILL = 15
			BMP_FRAME_TOP_FILL2 = 16
			BMP_FRAME_RIGHT_TOP = 17
			BMP_FRAME_RIGHT_TOP2 = 18
			BMP_FRAME_LEFT_FILL = 19
			BMP_FRAME_RIGHT_FILL = 20
			BMP_FRAME_LEFT_BOTTOM = 21
			BMP_FRAME_BOTTOM_FILL = 22
			BMP_FRAME_RIGHT_BOTTOM = 23
			BMP_DELETE_N = 24
			BMP_DELETE_F = 25
		End Enum

		''' <summary>
		''' Follows the Windows GetSysColor index numbering: 25 is absent, and the gradient caption
		''' colours have a second name on the same value.
		''' </summary>
		Friend Enum SystemIDs As Integer
			COLOR_SCROLLBAR = 0
			COLOR_BACKGROUND = 1
			COLOR_ACTIVECAPTION = 2
			COLOR_INACTIVECAPTION = 3
			COLOR_MENU = 4
			COLOR_WINDOW = 5
			COLOR_WINDOWFRAME = 6
			COLOR_MENUTEXT = 7
			COLOR_WINDOWTEXT = 8
			COLOR_CAPTIONTEXT = 9
			COLOR_ACTIVEBORDER = 10
			COLOR_INACTIVEBORDER = 11
			COLOR_APPWORKSPACE = 12
			COLOR_HIGHLIGHT = 13
			COLOR_HIGHLIGHTTEXT = 14
			COLOR_BTNFACE = 15
			COLOR_BTNSHADOW = 16
			COLOR_GRAYTEXT = 17
			COLOR_BTNTEXT = 18
			COLOR_INACTIVECAPTIONTEXT = 19
			COLOR_BTNHIGHLIGHT = 20
			COLOR_3DDKSHADOW = 21
			COLOR_3DLIGHT = 22
			COLOR_INFOTEXT = 23
			COLOR_INFOBK = 24
			COLOR_HOTLIGHT = 26
			COLOR_GRADIENTACTIVECAPTION = 27
			COLOR_ACTIVECAPTION2 = 27
			COLOR_GRADIENTINACTIVECAPTION = 28
			COLOR_INACTIVECAPTION2 = 28
		End Enum

		''' <summary>Language string IDs of captions shared by several windows.</summary>
		Friend Enum ALLLabels As Integer
			ALBUM_ART = 33401
		End Enum

		''' <summary>Language string IDs of menu items.</summary>
		Friend Enum MenuLabels As Integer
			SELECT_ALBUMIMAGE_ON_TOP = 37101
			SELECT_ALBUMIMAGE_HIDE = 37102
			SELECT_ALBUMIMAGE_SAVE = 37103
		End Enum

		''' <summary>
		''' Base of the file-dialog filters of the album-art picture types: the filter of MIME id n
		''' is the language string _BMP + n.
		''' </summary>
		Friend Enum MIMELabels As Integer
			_BMP = 36100
		End Enum

		Friend Const ALPHA_LEVEL_DEFAULT As Byte = 240
		Friend Const ALPHA_DELAY As Long = 250

		Friend Const DEFAULT_HELP_FILE As String = "osmpx.chm"

		Friend Const LANGUAGE_FILES_FOLDER As String = "Languages"
		Friend Const LNG_FILE As String = "lng"
		Friend Const LNG_DOT_FILE As String = "." & LNG_FILE

		''' <summary>
		''' Highest string ID. ReDim's bound is inclusive, so the table has LS_MAX_COUNT + 1
		''' entries, and IDs 0 to 50000 are valid.
		''' </summary>
		Friend Const LS_MAX_COUNT As Integer = 50000

		''' <summary>
		''' Stays Nothing until InitLS or LoadLngFile allocates it. Slot 0 holds the table size as
		''' text, and slot 1 holds the help file name.
		''' </summary>
		Private m_LanguageStrings() As String

		''' <summary>
		''' Looks up the string and replaces %1 to %5 with the parameters, so "Found %1 files" with
		''' Param1 "3" gives "Found 3 files". An ID outside 0 to LS_MAX_COUNT returns Nothing. Any
		''' exception also returns Nothing, including a call before the table exists.
		''' </summary>
		Friend Function LS(ByVal ID As Integer, Optional ByVal Param1 As String = Nothing, Optional ByVal Param2 As String = Nothing, Optional ByVal Param3 As String = Nothing, Optional ByVal Param4 As String = Nothing, Optional ByVal Param5 As String = Nothing) As String
			Try
				Dim s As String

				If ID >= 0 And ID <= LS_MAX_COUNT Then s = m_LanguageStrings(ID) Else Return Nothing
				s = Replace(s, "%1", Param1)
				s = Replace(s, "%2", Param2)
				s = Replace(s, "%3", Param3)
				s = Replace(s, "%4", Param4)
				s = Replace(s, "%5", Param5)
				' Language files hold line breaks as the two characters backslash and n, because
				' each entry must fit on one line.
				s = Replace(s, "\n", vbNewLine)
				Return s
			Catch
				Return Nothing
			End Try
		End Function

		''' <summary>
		''' Allocates the table and sets the default help file. It then picks the built-in Russian
		''' text when the current region is RUS, and English text otherwise. An existing default.lng
		''' is never overwritten, so a later change of region keeps the old file. Errors are skipped
		''' silently by On Error Resume Next.
		''' </summary>
		Friend Sub InitLS()
			On Error Resume Next
			If m_LanguageStrings Is Nothing Then
				ReDim m_LanguageStrings(LS_MAX_COUNT)
				m_LanguageStrings(0) = CStr(LS_MAX_COUNT)
			End If
			prms.HelpFile = DEFAULT_HELP_FILE
			Dim File As String
			Dim Content As String
			If StrComp(System.Globalization.RegionInfo.CurrentRegion.ThreeLetterISORegionName, "RUS") = 0 Then
				Content = My.Resources.LNG_RU
			Else
				Content = My.Resources.LNG_EN
			End If
			File = prms.AppTempPathSL & "default" & LNG_DOT_FILE
			' GetBytes emits no byte-order mark, so LoadLngFile reads this file as UTF-8 only when
			' its first line contains UTF8.
			If Not My.Computer.FileSystem.FileExists(File) Then My.Computer.FileSystem.WriteAllBytes(File, System.Text.Encoding.UTF8.GetBytes(Content), False)
			LoadLngFile(File)
		End Sub

		''' <summary>
		''' Parses a language file of ID=Value lines into the table. Only IDs present in the file
		''' are overwritten, so strings a new language lacks keep their earlier text. Returns True
		''' on success and sets the help file from string 1. Returns False if the file is missing,
		''' cannot be opened, has an empty first line, or fails while parsing.
		''' </summary>
		Friend Function LoadLngFile(ByRef LngFile As String) As Boolean
			If Not My.Computer.FileSystem.FileExists(LngFile) Then Return False
			If m_LanguageStrings Is Nothing Then
				ReDim m_LanguageStrings(LS_MAX_COUNT)
				m_LanguageStrings(0) = CStr(LS_MAX_COUNT)
			End If
			Dim fsi As FileStream
			Try
				fsi = New FileStream(LngFile, FileMode.Open, FileAccess.Read, FileShare.Read)
			Catch ex As Exception
				ErrMsg(ex.Message)
				Return False
			End Try
			Dim sti As StreamReader
			Try
				sti = New StreamReader(fsi, Text.Encoding.Default)
			Catch ex As Exception
				ErrMsg(ex.Message)
				fsi.Close()
				Return False
			End Try
			Try
				Dim bUtf8 As Boolean = False
				Dim line As String
				Dim Token As String
				Dim Value As String
				Dim Index As Integer
				' The first line is read with the system ANSI encoding and treated as a header; it
				' is never stored in the ANSI case. An empty file makes ReadLine return Nothing,
				' and Trim then throws into the outer Catch.
				line = sti.ReadLine.Trim
				If Len(line) > 0 Then
					' The three characters are the UTF-8 byte order mark as seen through the ANSI
					' decoder; a header containing "UTF8" also switches the encoding.
					If StrComp(Left(line, 3), Chr(239) & Chr(187) & Chr(191)) = 0 Or InStr(1, line, "UTF8", CompareMethod.Text) > 0 Then
						bUtf8 = True
						Try
							' Rewinding and rereading with UTF-8 means the loop sees the header
							' line again. The header is only stored if it happens to parse as an
							' ID=Value entry.
							fsi.Position = 0
							sti = New StreamReader(fsi, Text.Encoding.UTF8)
						Catch ex As Exception
							ErrMsg(ex.Message)
							fsi.Close()
							Return False
						End Try
					End If
				Else
					' A blank first line rejects the whole file before any entry is read.
					fsi.Close()
					Return False
				End If
				Do Until sti.EndOfStream
					line = sti.ReadLine.Trim
					If Len(line) > 0 Then
						' Lines starting with a semicolon are comments.
						If Asc(Left(line, 1)) <> Asc(";") Then
							Index = InStr(1, line, "=")
							' The "=" must fall in columns 1 to 9, so IDs have at most eight
							' characters and "33401=Album art" (Index 6) passes. A line starting
							' with "=" gives an empty token, which CInt rejects.
							If Index > 0 And Index < 10 Then
								Token = Left(line, Index - 1).Trim
								' The value is everything after "=", trimmed, so "12= Hello" and
								' "12=Hello" both give "Hello", and "12=" gives an empty value.
								Value = Mid(line, Index + 1).Trim
								Value = RemoveBoundaries(Value, """"c, """"c)
								Dim i As Integer
								Try
									' A token that is not a number becomes the -1 sentinel and the
									' line is skipped. A numeric ID outside 0 to LS_MAX_COUNT
									' throws at the assignment below, which ends the whole load
									' through the outer Catch.
									i = CInt(Token)
								Catch ex1 As Exception
									i = -1
								End Try
								If i <> -1 Then
									' A value starting with "#" is not stored, so that ID keeps
									' its previous text.
									If Left(Value, 1) <> "#" Then
										' Entry 1 is the help file name, and anything from ">"
										' onward is cut, so "osmpx.chm>Help" stores "osmpx.chm".
										If i = 1 Then
											Index = InStr(1, Value, ">")
											If Index > 0 Then Value = Left(Value, Index - 1)
										End If
										m_LanguageStrings(i) = Value
									End If
								End If
							End If
						End If
					End If
				Loop
				fsi.Close()
				' If the file had no entry 1, this takes whatever slot 1 already held.
				prms.HelpFile = LS(1)
				Return True
			Catch ex As Exception
				' Entries parsed before the failure stay in the table; only the help file is
				' reset.
				fsi.Close()
				prms.HelpFile = DEFAULT_HELP_FILE
				ExMsg(ex, "LoadLngFile", True)
				Return False
			End Try
		End Function

		''' <summary>
		''' Bitmap file names relative to the theme bitmaps folder, indexed by THEME_BITMAP_IDS.
		''' Nothing means the caller's built-in image is used.
		''' </summary>
		Private m_BitmapFiles(BITMAPS_COUNT) As String
		''' <summary>
		''' Current colours, as OLE colour integers in BGR byte order. Slot 0 is unused.
		''' </summary>
		Private m_Colors(MAX_COLORS) As Integer
		''' <summary>
		''' Built-in colours that InitDefaultTheme writes; the registry and ResetInterfaceColors
		''' fall back to them.
		''' </summary>
		Private m_DefaultColors(MAX_COLORS) As Integer
		''' <summary>
		''' Language string ID of each colour's display name, in the range 34201 to 34236.
		''' </summary>
		Private m_ColorDefinitions(MAX_COLORS) As Integer
		''' <summary>
		''' System colour index matching each interface colour, or -1 where none applies.
		''' </summary>
		Private m_SystemColorIDs(MAX_COLORS) As Integer

		Private Const MAX_SYSCOLOR As Short = 4
		Private m_SysColorIDs(MAX_SYSCOLOR) As Integer
		Private m_OriginalSysColors(MAX_SYSCOLOR) As Integer
		Private m_NewSysColors(MAX_SYSCOLOR) As Integer

		''' <summary>
		''' Equals the highest ColorIDs value (GRAY_TEXT = 36), so every colour slot fits in the
		''' arrays sized by it.
		''' </summary>
		Friend Const MAX_COLORS As Integer = 36
		Friend Const BITMAPS_COUNT As Integer = 25
		Friend Const WSE_CLR_BACK As Integer = &HFCF6F5

		Friend Const THEME_FILES_FOLDER As String = "Themes"
		Friend Const THEME_FILE As String = "mxt"
		Friend Const THEME_DOT_FILE As String = "." & THEME_FILE

		Friend Const REG_THEME_FILE As String = "ThemeFile"
		Friend Const REG_THEME_PATH As String = "ThemePath"
		Friend Const REG_THEME_BITMAPS_PATH As String = "ThemeBitmapsPath"
		''' <summary>
		''' Colour values are stored under this prefix plus a three-digit slot, such as COLOR_005
		''' for FILE_MP3.
		''' </summary>
		Friend Const REG_COLOR_PREFIX As String = "COLOR_"
		Friend Const REG_SYSCOLOR_PREFIX As String = "SYSCOLOR_"
		Friend Const REG_SYSCOLORS_RESTORED As String = "SysColorsRestored"

		Private m_ThemeFile As String
		Private m_ThemePath As String
		Private m_ThemePathSL As String
		Private m_ThemeBitmapsPath As String
		Private m_ThemeBitmapsPathSL As String
		''' <summary>
		''' Entry 0 holds the count as text. Entries 1 to 25 are registry value names in
		''' THEME_BITMAP_IDS order, which is why loops over it start at 1.
		''' </summary>
		Private m_BitmapRegKeys() As String = New String() {CStr(BITMAPS_COUNT), "BMP_COMPRESS_CD", "BMP_CHANGE_TAGS", "BMP_CHANGE_TAGS_EX", "BMP_COLUMNS", "BMP_CUSTOM_SORT", "BMP_ENCODE", "BMP_ENCODE_PORTABLE", "BMP_TRIM", "BMP_CUE_EDIT", "BMP_FILE_INFO", "BMP_TAG_EDIT", "BMP_RENAME", "BMP_SETUP", "BMP_MONITOR", "BMP_FRAME_TOP_FILL", "BMP_FRAME_TOP_FILL2", "BMP_FRAME_RIGHT_TOP", "BMP_FRAME_RIGHT_TOP2", "BMP_FRAME_LEFT_FILL", "BMP_FRAME_RIGHT_FILL", "BMP_FRAME_LEFT_BOTTOM", "BMP_FRAME_BOTTOM_FILL", "BMP_FRAME_RIGHT_BOTTOM", "BMP_DELETE_N", "BMP_DELETE_F"}
		''' <summary>
		''' When True, GetThemeImage and pLoadThemeBMP ignore the theme folder and use built-in
		''' images.
		''' </summary>
		Private m_DisableExternalBitmaps As Boolean


		''' <summary>
		''' Fills all 36 default colours, then the name IDs and system colour mapping, then clears
		''' the bitmap names. It must run before LoadInterfaceTheme or ResetInterfaceColors. Values
		''' are in OLE BGR order: &amp;HFF is pure red, the same as RGB(255, 0, 0).
		''' </summary>
		Friend Sub InitDefaultTheme()
			On Error Resume Next
			m_DefaultColors(ColorIDs.BACK) = &HDAE5CF
			m_DefaultColors(ColorIDs.BACK2) = &HCFD5B6
			m_DefaultColors(ColorIDs.TEXT) = &H3A3C59
			m_DefaultColors(ColorIDs.NOTE_TEXT) = &H588578
			m_DefaultColors(ColorIDs.WARNING_TEXT) = &HFF
			m_DefaultColors(ColorIDs.TITLE_TEXT) = &H616396
			m_DefaultColors(ColorIDs.GRAY_TEXT) = &H808080
			m_DefaultColors(ColorIDs.LINES) = &H3A3C59
			m_DefaultColors(ColorIDs.HIGHLIGHT_BACK) = &H98A464
			m_DefaultColors(ColorIDs.HIGHLIGHT_TEXT) = &HFFFFFF
			m_DefaultColors(ColorIDs.BAR_BACK) = &HB5C5FF
			m_DefaultColors(ColorIDs.BAR_TEXT) = &H3A3C59
			m_DefaultColors(ColorIDs.BAR_NOTE_TEXT) = &H588578
			m_DefaultColors(ColorIDs.EDIT_TEXT) = &H3A3C59
			m_DefaultColors(ColorIDs.EDIT_ENABLED) = &HE1F1FF
			m_DefaultColors(ColorIDs.EDIT_DISABLED) = &HDAE5CF
			m_DefaultColors(ColorIDs.LIST_TEXT) = &H3A3C59
			m_DefaultColors(ColorIDs.LIST_BACK) = &HF3FFE7
			m_DefaultColors(ColorIDs.GRID_LINES) = &HE0E0E0
			m_DefaultColors(ColorIDs.HIDDEN) = &H808080
			m_DefaultColors(ColorIDs.FILE_SIZE) = &H808080
			m_DefaultColors(ColorIDs.FILE_MP3) = &HA00000
			m_DefaultColors(ColorIDs.FILE_OGG) = &H4080FF
			m_DefaultColors(ColorIDs.FILE_MPC) = &HFF8000
			m_DefaultColors(ColorIDs.FILE_WMA) = &HC08000
			m_DefaultColors(ColorIDs.FILE_M3U) = &H408000
			m_DefaultColors(ColorIDs.FILE_WAV) = &H4040FF
			m_DefaultColors(ColorIDs.FILE_MXC) = RGB(0, 80, 80)
			m_DefaultColors(ColorIDs.YEAR_CURRENT) = RGB(255, 0, 0)
			m_DefaultColors(ColorIDs.YEAR_PREVIOUS) = RGB(0, 0, 255)
			m_DefaultColors(ColorIDs.BITRATE_BEST) = RGB(255, 0, 0)
			m_DefaultColors(ColorIDs.BITRATE_FINE) = RGB(0, 0, 255)
			m_DefaultColors(ColorIDs.BITRATE_GOOD) = RGB(0, 128, 0)
			m_DefaultColors(ColorIDs.BITRATE_POOR) = &H808080
			m_DefaultColors(ColorIDs.TAGS) = &H808080
			m_DefaultColors(ColorIDs.GENRE) = &H808080

			m_ColorDefinitions(ColorIDs.LIST_TEXT) = 34201
			m_ColorDefinitions(ColorIDs.LIST_BACK) = 34202
			m_ColorDefinitions(ColorIDs.HIDDEN) = 34203
			m_ColorDefinitions(ColorIDs.FILE_SIZE) = 34204
			m_ColorDefinitions(ColorIDs.FILE_MP3) = 34205
			m_ColorDefinitions(ColorIDs.FILE_OGG) = 34206
			m_ColorDefinitions(ColorIDs.FILE_MPC) = 34207
			m_ColorDefinitions(ColorIDs.FILE_WMA) = 34218
			m_ColorDefinitions(ColorIDs.FILE_M3U) = 34208
			m_ColorDefinitions(ColorIDs.FILE_WAV) = 34209
			m_ColorDefinitions(ColorIDs.FILE_MXC) = 34210
			m_ColorDefinitions(ColorIDs.TAGS) = 34211
			m_ColorDefinitions(ColorIDs.YEAR_CURRENT) = 34212
			m_ColorDefinitions(ColorIDs.YEAR_PREVIOUS) = 34213
			m_ColorDefinitions(ColorIDs.BITRATE_BEST) = 34214
			m_ColorDefinitions(ColorIDs.BITRATE_FINE) = 34215
			m_ColorDefinitions(ColorIDs.BITRATE_GOOD) = 34216
			m_ColorDefinitions(ColorIDs.BITRATE_POOR) = 34217
			m_ColorDefinitions(ColorIDs.GENRE) = 34219
			m_ColorDefinitions(ColorIDs.BACK) = 34220
			m_ColorDefinitions(ColorIDs.BACK2) = 34231
			m_ColorDefinitions(ColorIDs.TEXT) = 34221
			m_ColorDefinitions(ColorIDs.NOTE_TEXT) = 34225
			m_ColorDefinitions(ColorIDs.WARNING_TEXT) = 34227
			m_ColorDefinitions(ColorIDs.TITLE_TEXT) = 34230
			m_ColorDefinitions(ColorIDs.GRAY_TEXT) = 34236
			m_ColorDefinitions(ColorIDs.LINES) = 34232
			m_ColorDefinitions(ColorIDs.GRID_LINES) = 34235
			m_ColorDefinitions(ColorIDs.HIGHLIGHT_BACK) = 34233
			m_ColorDefinitions(ColorIDs.HIGHLIGHT_TEXT) = 34234
			m_ColorDefinitions(ColorIDs.BAR_BACK) = 34228
			m_ColorDefinitions(ColorIDs.BAR_TEXT) = 34222
			m_ColorDefinitions(ColorIDs.BAR_NOTE_TEXT) = 34229
			m_ColorDefinitions(ColorIDs.EDIT_TEXT) = 34223
			m_ColorDefinitions(ColorIDs.EDIT_ENABLED) = 34224
			m_ColorDefinitions(ColorIDs.EDIT_DISABLED) = 34226

			' Slots left at -1 have no system equivalent: the file-type, year and
			' bitrate-best/fine/good colours, and WARNING_TEXT. Slot 0 stays 0 because the loop
			' starts at 1.
			For iSysColor As Short = 1 To MAX_COLORS
				m_SystemColorIDs(iSysColor) = -1
			Next
			m_SystemColorIDs(ColorIDs.BACK) = SystemIDs.COLOR_BTNFACE
			m_SystemColorIDs(ColorIDs.BACK2) = SystemIDs.COLOR_BTNFACE
			m_SystemColorIDs(ColorIDs.TEXT) = SystemIDs.COLOR_BTNTEXT
			m_SystemColorIDs(ColorIDs.NOTE_TEXT) = SystemIDs.COLOR_GRAYTEXT
			m_SystemColorIDs(ColorIDs.TITLE_TEXT) = SystemIDs.COLOR_BTNTEXT
			m_SystemColorIDs(ColorIDs.GRAY_TEXT) = SystemIDs.COLOR_GRAYTEXT
			m_SystemColorIDs(ColorIDs.LINES) = SystemIDs.COLOR_GRAYTEXT
			m_SystemColorIDs(ColorIDs.BAR_BACK) = SystemIDs.COLOR_BTNFACE
			m_SystemColorIDs(ColorIDs.BAR_TEXT) = SystemIDs.COLOR_BTNTEXT
			m_SystemColorIDs(ColorIDs.BAR_NOTE_TEXT) = SystemIDs.COLOR_GRAYTEXT
			m_SystemColorIDs(ColorIDs.EDIT_TEXT) = SystemIDs.COLOR_WINDOWTEXT
			m_SystemColorIDs(ColorIDs.EDIT_ENABLED) = SystemIDs.COLOR_WINDOW
			m_SystemColorIDs(ColorIDs.EDIT_DISABLED) = SystemIDs.COLOR_BTNFACE
			m_SystemColorIDs(ColorIDs.HIGHLIGHT_BACK) = SystemIDs.COLOR_HIGHLIGHT
			m_SystemColorIDs(ColorIDs.HIGHLIGHT_TEXT) = SystemIDs.COLOR_HIGHLIGHTTEXT
			m_SystemColorIDs(ColorIDs.LIST_TEXT) = SystemIDs.COLOR_WINDOWTEXT
			m_SystemColorIDs(ColorIDs.LIST_BACK) = SystemIDs.COLOR_WINDOW
			m_SystemColorIDs(ColorIDs.GRID_LINES) = SystemIDs.COLOR_GRAYTEXT
			m_SystemColorIDs(ColorIDs.HIDDEN) = SystemIDs.COLOR_GRAYTEXT
			m_SystemColorIDs(ColorIDs.FILE_SIZE) = SystemIDs.COLOR_GRAYTEXT
			m_SystemColorIDs(ColorIDs.TAGS) = SystemIDs.COLOR_GRAYTEXT
			m_SystemColorIDs(ColorIDs.GENRE) = SystemIDs.COLOR_GRAYTEXT
			m_SystemColorIDs(ColorIDs.FILE_MXC) = SystemIDs.COLOR_GRAYTEXT
			m_SystemColorIDs(ColorIDs.BITRATE_POOR) = SystemIDs.COLOR_GRAYTEXT

			' Index 0 is cleared too, although bitmap IDs start at 1.
			For iBmpIndex As Short = 0 To BITMAPS_COUNT
				m_BitmapFiles(iBmpIndex) = Nothing
			Next
		End Sub

		''' <summary>
		''' Copies the defaults into the live colours without touching the registry. Before
		''' InitDefaultTheme runs, this yields 0, which is black, for every slot.
		''' </summary>
		Friend Sub ResetInterfaceColors()
			On Error Resume Next
			For i As Integer = 1 To MAX_COLORS
				m_Colors(i) = m_DefaultColors(i)
			Next i
		End Sub

		''' <summary>
		''' Case-insensitive suffix test: "Blue.MXT" passes, but a name ending in "mxt" without the
		''' dot does not.
		''' </summary>
		Friend Function IsThemeFile(ByRef File As String) As Boolean
			On Error Resume Next
			Return (StrComp(Right(File, Len(THEME_DOT_FILE)), THEME_DOT_FILE, CompareMethod.Text) = 0)
		End Function

		''' <summary>
		''' Converts the stored BGR integer through FromOle. An id outside 1 to 36 leaves the return
		''' value unset, so the result is an empty Color.
		''' </summary>
		Friend Function GetColor(ByVal id As ColorIDs) As System.Drawing.Color
			On Error Resume Next
			If id > 0 And id <= MAX_COLORS Then
				GetColor = ColorTranslator.FromOle(m_Colors(id))
			Else
			End If
		End Function

		''' <summary>
		''' Returns the raw OLE integer, or 0 for an id outside 1 to 36.
		''' </summary>
		Friend Function GetColorInt(ByVal id As ColorIDs) As Integer
			On Error Resume Next
			If id > 0 And id <= MAX_COLORS Then
				GetColorInt = m_Colors(id)
			Else
			End If
		End Function

		''' <summary>
		''' Unsigned form for the report control's colour properties. An out-of-range id, or a
		''' conversion that fails, returns 0.
		''' </summary>
		Friend Function GetColorUInt(ByVal id As ColorIDs) As UInt32
			On Error Resume Next
			If id > 0 And id <= MAX_COLORS Then
				GetColorUInt = CType(m_Colors(id), UInt32)
			Else
			End If
		End Function

		''' <summary>
		''' Scales a pixel size by the DPI factor. CInt rounds halves to even, so 10 at a factor of
		''' 1.25 gives 12.5, which becomes 12.
		''' </summary>
		Friend Function DPICorrected(ByVal Size As Integer) As Integer
			DPICorrected = CInt(Size * prms.DPIFactor)
		End Function

		''' <summary>
		''' Needs InitDefaultTheme first, because each registry read falls back to m_DefaultColors:
		''' slot 5 reads COLOR_005 or gets the FILE_MP3 default. External bitmaps are enabled only
		''' when the theme file, theme path and bitmaps path are all set, the theme file exists, and
		''' the bitmaps folder exists. On an exception, colours already read stay and the function
		''' returns False.
		''' </summary>
		Friend Function LoadInterfaceTheme() As Boolean
			Try
				For iColor As Integer = 1 To MAX_COLORS
					m_Colors(iColor) = GetRegBinInt(RegistrySections.REG_THEME, REG_COLOR_PREFIX & Format(iColor, "000"), m_DefaultColors(iColor))
				Next
				m_ThemeFile = GetRegStr(RegistrySections.REG_THEME, REG_THEME_FILE, Nothing)
				m_ThemePath = GetRegStr(RegistrySections.REG_THEME, REG_THEME_PATH, Nothing)
				m_ThemePathSL = AddSlash(m_ThemePath)
				m_ThemeBitmapsPath = GetRegStr(RegistrySections.REG_THEME, REG_THEME_BITMAPS_PATH, Nothing)
				m_ThemeBitmapsPathSL = AddSlash(m_ThemeBitmapsPath)
				If Len(m_ThemeFile) = 0 Or Len(m_ThemePath) = 0 Or Len(m_ThemeBitmapsPath) = 0 Then
					m_ThemeFile = Nothing
					m_ThemePath = Nothing
					m_ThemePathSL = Nothing
					m_ThemeBitmapsPath = Nothing
					m_ThemeBitmapsPathSL = Nothing
					m_DisableExternalBitmaps = True
				Else
					If Not My.Computer.FileSystem.FileExists(AddSlash(m_ThemePath) & m_ThemeFile) Or Not My.Computer.FileSystem.DirectoryExists(m_ThemeBitmapsPath) Then
						m_ThemeFile = Nothing
						m_ThemePath = Nothing
						m_ThemePathSL = Nothing
						m_ThemeBitmapsPath = Nothing
						m_ThemeBitmapsPathSL = Nothing
						m_DisableExternalBitmaps = True
					Else
						m_DisableExternalBitmaps = False
					End If
				End If
				' Starts at 1 to skip the count held in entry 0 of m_BitmapRegKeys.
				For iBmpKey As Integer = 1 To BITMAPS_COUNT
					m_BitmapFiles(iBmpKey) = pLoadThemeBMP(m_BitmapRegKeys(iBmpKey))
				Next
				Return True
			Catch ex As Exception
				ExMsg(ex, "LoadInterfaceTheme", True)
			End Try
		End Function

		''' <summary>
		''' Returns the registry's file name only when that file exists in the bitmaps folder. A
		''' missing value leaves just the folder path, which FileExists reports as False.
		''' </summary>
		Private Function pLoadThemeBMP(ByVal sRegKey As String) As String
			Try
				If Not m_DisableExternalBitmaps Then
					Dim sBMP As String = mPublic.GetRegStr(RegistrySections.REG_THEME, sRegKey, Nothing)
					If My.Computer.FileSystem.FileExists(m_ThemeBitmapsPathSL & sBMP) Then
						Return sBMP
					End If
				End If
				Return Nothing
			Catch
				Return Nothing
			End Try
		End Function

		''' <summary>
		''' Editable controls get EDIT_ENABLED as background, and read-only ones get EDIT_DISABLED.
		''' </summary>
		Friend Function CheckBackColor(ByVal bIsEnabled As Boolean) As System.Drawing.Color
			On Error Resume Next
			If bIsEnabled Then
				Return GetColor(ColorIDs.EDIT_ENABLED)
			Else
				Return GetColor(ColorIDs.EDIT_DISABLED)
			End If
		End Function

		''' <summary>
		''' Loads a new Bitmap from the theme folder on every call; GDI+ keeps the file open while
		''' that Bitmap lives. The caller's objResImage comes back when external bitmaps are
		''' disabled, the name is unset, the file is missing, or loading fails.
		''' </summary>
		Friend Function GetThemeImage(ByVal iBmpID As THEME_BITMAP_IDS, Optional ByRef objResImage As Image = Nothing) As Image
			Dim sBMP As String
			Try
				If m_DisableExternalBitmaps Then Return objResImage
				sBMP = m_ThemeBitmapsPathSL & m_BitmapFiles(iBmpID)
				If My.Computer.FileSystem.FileExists(sBMP) Then Return New Bitmap(sBMP)
				Return objResImage
			Catch
				Return objResImage
			End Try
		End Function

		''' <summary>
		''' Sets grid style, blank empty-list texts, and all row, header, group and sort-shading
		''' colours from the current theme. It should run after the theme is loaded. On Error Resume
		''' Next skips any property the control rejects and applies the rest.
		''' </summary>
		Friend Sub InitReportControlAppearance(ByRef rcCtl As AxReportControl, ByRef frm As Form, Optional ByVal bVerticalLines As Boolean = True)
			On Error Resume Next
			With rcCtl.PaintManager
				.HorizontalGridStyle = XTPReportGridStyle.xtpReportGridSolid
				.VerticalGridStyle = IIf(bVerticalLines, XTPReportGridStyle.xtpReportGridSolid, XTPReportGridStyle.xtpReportGridNoLines)
				.FixedRowHeight = True
				.NoFieldsAvailableText = Nothing
				.NoGroupByText = Nothing
				.NoItemsText = Nothing
				.SortByText = Nothing
				.HideSelection = False
				.UseColumnTextAlignment = True
				.UseEditTextAlignment = True
				.BackColor = GetColorUInt(ColorIDs.LIST_BACK)
				.ForeColor = GetColorUInt(ColorIDs.LIST_TEXT)
				.GridLineColor = GetColorUInt(ColorIDs.GRID_LINES)
				.HighlightBackColor = GetColorUInt(ColorIDs.HIGHLIGHT_BACK)
				.HighlightForeColor = GetColorUInt(ColorIDs.HIGHLIGHT_TEXT)
				.ColumnStyle = XTPReportColumnStyle.xtpColumnOffice2003
				.CaptionForeColor = GetColorUInt(ColorIDs.TEXT)
				.CaptionBackColor = GetColorUInt(ColorIDs.BACK2)
				.CaptionBackGradientColorLight = GetColorUInt(ColorIDs.LIST_BACK)
				.CaptionBackGradientColorDark = GetColorUInt(ColorIDs.BACK2)
				.ColumnHotGradientColorLight = GetColorUInt(ColorIDs.EDIT_ENABLED)
				.ColumnHotGradientColorDark = GetColorUInt(ColorIDs.HIGHLIGHT_BACK)
				.ColumnPushedGradientColorLight = GetColorUInt(ColorIDs.EDIT_ENABLED)
				.ColumnPushedGradientColorDark = GetColorUInt(ColorIDs.LIST_BACK)
				.GroupBoxBackColor = GetColorUInt(ColorIDs.BACK2)
				.GroupForeColor = GetColorUInt(ColorIDs.TEXT)
				.GroupRowTextBold = True
				.ShadeGroupHeadings = True
				.GroupShadeBackColor = GetColorUInt(ColorIDs.EDIT_ENABLED)
				.GroupShadeForeColor = GetColorUInt(ColorIDs.EDIT_TEXT)
				.GroupShadeBorderColor = GetColorUInt(ColorIDs.EDIT_DISABLED)
				.ShadeSortColumn = True
				.ShadeSortColor = GetColorUInt(ColorIDs.EDIT_ENABLED)
			End With
		End Sub

		''' <summary>
		''' Visits only the form's direct child controls and matches exact type names, so controls
		''' inside containers and derived types are skipped. Each match grows the caller's array and
		''' increments iCount, and the caller holds the CFlatControl objects. If Attach throws,
		''' iCount is not advanced, so the next control reuses that slot.
		''' </summary>
		Friend Sub DoFlatControls(ByRef frm As Form, ByRef arFlatControls() As CFlatControl, ByRef iCount As Integer)
			Dim ctl As Control

			Dim oTXT As TextBox
			Try
				For Each ctl In frm.Controls
					Select Case ctl.GetType().Name
						Case "ComboBox"
							Try
								ReDim Preserve arFlatControls(iCount)
								arFlatControls(iCount) = New CFlatControl
								arFlatControls(iCount).Attach(ctl.Handle.ToInt32(), True)
								iCount += 1
							Catch ex As Exception
							End Try
						Case "TextBox"
							Try
								oTXT = CType(ctl, System.Windows.Forms.TextBox)
								With oTXT
									.BorderStyle = BorderStyle.None
									' The three moves inset the box 3 px on each side: Left 10,
									' Width 100 becomes Left 13, Width 94, so the right edge moves
									' from 110 to 107. Calling this twice on one form shifts the
									' boxes again.
									.Left = .Left + 3
									.Top = .Top + 3
									.Width = .Width - 6
									ReDim Preserve arFlatControls(iCount)
									arFlatControls(iCount) = New CFlatControl
									arFlatControls(iCount).Attach(.Handle.ToInt32(), False)
									iCount += 1
								End With
							Catch ex As Exception
							End Try
						Case "MaskedTextBox"
							Dim oMTB As MaskedTextBox
							Try
								oMTB = CType(ctl, MaskedTextBox)
								With oMTB
									.BorderStyle = BorderStyle.None
									.Left = .Left + 3
									.Top = .Top + 3
									.Width = .Width - 6
									ReDim Preserve arFlatControls(iCount)
									arFlatControls(iCount) = New CFlatControl
									arFlatControls(iCount).Attach(.Handle.ToInt32(), False)
									iCount += 1
								End With
							Catch ex As Exception
							End Try
					End Select
				Next
			Catch ex As Exception
				ExMsg(ex, "DoFlatControls", False)
			End Try
		End Sub

		''' <summary>
		''' Sets the application icon and form background, then colours the form's direct child
		''' controls by exact type name using the current theme. Nested controls are left as they
		''' are. A failure on one control is ignored, and the loop goes on to the next.
		''' </summary>
		Friend Sub ApplyFormTheme(ByRef frm As Form)
			Dim ControlName As String
			Dim oLBL As Label
			Dim oBTN As Button
			Dim oSB As StatusStrip
			Try
				frm.Icon = My.Resources.AppIcon
				frm.BackColor = GetColor(ColorIDs.BACK)
				For Each ctl As Control In frm.Controls
					ControlName = ctl.GetType().Name
					Try
						Select Case ControlName
							Case "ComboBox", "TextBox", "MaskedTextBox"
								With ctl
									.BackColor = GetColor(ColorIDs.EDIT_ENABLED)
									.ForeColor = GetColor(ColorIDs.EDIT_TEXT)
								End With
							Case "Label"
								oLBL = CType(ctl, Label)
								oLBL.ForeColor = GetColor(ColorIDs.TEXT)
							Case "Button"
								oBTN = CType(ctl, Button)
								With oBTN
									.BackColor = GetColor(ColorIDs.BAR_BACK)
									.ForeColor = GetColor(ColorIDs.TEXT)
								End With
							Case "RadioButton", "CheckBox"
								With ctl
									.BackColor = GetColor(ColorIDs.BACK2)
									.ForeColor = GetColor(ColorIDs.TEXT)
								End With
							Case "StatusStrip"
								oSB = CType(ctl, StatusStrip)
								With oSB
									.BackColor = GetColor(ColorIDs.BAR_BACK)
									.ForeColor = GetColor(ColorIDs.BAR_TEXT)
									.Font = SystemFonts.StatusFont
								End With
						End Select
					Catch ex As Exception
					End Try
				Next
			Catch ex As Exception
				ExMsg(ex, "ApplyFormTheme", False)
			End Try
		End Sub

	End Module
End Namespace

Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility

Namespace CD
Module mCD

	'CD file
	Public Const CUE_MAX As Byte = 99 'Maximum number of CUE tracks
	Public Const CUE_FILE As String = "cue"
	Public Const CUE_FILE_TYPE As String = "CUE"
	Public Const CUE_DOT_FILE As String = "." & CUE_FILE
	''' <summary>
	''' Gives "*.cue".
	''' </summary>
	Public Const CUE_FILE_MASK As String = "*" & CUE_DOT_FILE

	Private Declare Function GetVolumeInformation Lib "kernel32"  Alias "GetVolumeInformationA"(ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer
	
	'***   functions that will operate on CD media
	' get those drives on the source system that identify as "CD drives
	Friend Function GetCDDrives() As String
		Dim sFullList As String
		Dim CDir As IO.DriveInfo
		' return a list of available CD drives
		On Error Resume Next
		sFullList=Nothing

		For Each CDir In My.Computer.FileSystem.Drives
			' The result holds one letter and a "|" per CD drive, for example "D|E|". It stays
			' Nothing when there are none.
			If CDir.DriveType=IO.DriveType.CDRom Then sFullList=sFullList & VB.Left(CDir.Name, 1) & "|"
		Next CDir

		GetCDDrives=sFullList
	End Function
	
	'***   get the actual CD ID (based on the CD media toc) - must be exactly 8 chars in length
	Friend Function GetCDMediaIDfromTOC(ByVal MediaTOC As String) As String
		Dim ID As Integer
		Dim nCDLength As Integer
		Dim aryIDStr() As String
		Dim num_of_tracks As Integer
		Dim ix As Integer
		Dim tmp As Integer
		Dim buf1 As String
		
		Try
			buf1=MediaTOC.Trim
			' At least two fields are needed, a track start and the lead-out.
			If (Len(buf1)=0) Or (InStr(1, buf1, " ") = 0) Then
				'indicates error
				GetCDMediaIDfromTOC=Nothing
				Exit Function
			End If
			
			' Split the MediaTOC string to each track
			' the track starting position (unit is 1/75 second)
			aryIDStr=VB.Split(buf1, " ", CUE_MAX + 1)
			
			' Total number of tracks
			num_of_tracks=UBound(aryIDStr)
			
			' compute disc's playing time in sec, as needed for ID algorithm
			nCDLength=CInt(aryIDStr(num_of_tracks)) \ 75 - CInt(aryIDStr(0)) \ 75
			
			' Each track start is turned into whole seconds and its decimal digits are summed,
			' leaving out the last entry, the lead-out. For TOC "150 15000 30000" the starts give
			' 2 and 200, digit sum 4, and the length is 400 - 2 = 398 = &H18E, so the ID is
			' "04018e02".
			For ix=0 To num_of_tracks - 1
				'string starting index is 0
				' get rid of frames portion of toc - divide by 75
				tmp=CInt(aryIDStr(ix)) \ 75
				Do While tmp>0
					' Sum all the tracks' starting position
					ID=ID + (tmp Mod 10)
					tmp\=10
				Loop 
			Next ix
			
			' get CDDB media ID 
			GetCDMediaIDfromTOC=LCase(Hex(ID Mod &HFF).PadLeft(2, "0") & Hex(nCDLength).PadLeft(4, "0") & Hex(num_of_tracks).PadLeft(2, "0"))
		Catch ex As Exception
			GetCDMediaIDfromTOC=Nothing
		End Try
	End Function
	
	'***   gets the disc ID of a CD in a specific drive
	Friend Function GetCDMediaIDByDriveLetter(ByVal DriveLetter As String) As String
		Dim result, len0, flags As Integer
		Dim serial As Integer
		Dim sRoot, buf1, buf2, name, vsn As String
		
		On Error Resume Next
		' The buffer lengths must match the sizes passed at the call below, or the API may write
		' past them.
		buf1=New String(" ", 32)
		buf2=New String(" ", 16)
		sRoot=VB.Left(DriveLetter.Trim, 1) & ":"
		
		result=GetVolumeInformation(sRoot, buf1, 32, serial, len0, flags, buf2, 16)
		'if successful and is a CD, return formatted serial number
		name=buf2
		' Hex of a negative Integer still gives 8 digits, the two's complement form.
		vsn=Hex(serial).PadLeft(8, "0")
		
		' Nothing is returned unless the call succeeded and the file system name starts with
		' "CDFS".
		If (result > 0) And (StrComp(VB.Left(name, 4), "CDFS") = 0) Then
			GetCDMediaIDByDriveLetter=vsn
		Else
			'return nothing
		End If
	End Function
	
	'***   gets the CD length in seconds from minute/second info returned from CD
	Friend Function GetCDAlbumLength(ByVal MediaTOC As String) As Integer
		Dim aryIDStr() As String
		Dim num_of_tracks As Integer
		Dim buf1 As String

		Try
			buf1=MediaTOC.Trim
			If (Len(buf1)=0) Or (InStr(1, buf1, " ") = 0) Then
				'indicates error
				GetCDAlbumLength=0
				Exit Function
			End If

			' Split stops at CUE_MAX + 1 pieces, which is 99 starts plus the lead-out. Any further
			' fields stay in the last piece, CInt then fails, and 0 is returned.
			aryIDStr=VB.Split(buf1, " ", CUE_MAX + 1)
			num_of_tracks=UBound(aryIDStr)

			' compute disc's playing time in sec
			GetCDAlbumLength=(CInt(aryIDStr(num_of_tracks)) \ 75) - (CInt(aryIDStr(0)) \ 75)
		Catch ex As Exception
			GetCDAlbumLength=0
		End Try
	End Function

	'***   gets the invdividual track lengths, suitable for CUE file
	Friend Function GetCDTrackLength(ByVal MediaTOC As String) As String
		Dim aryIDStr() As String
		Dim num_of_tracks, ix As Integer
		Dim sTOC, buf1 As String

		Try
			sTOC=Trim(MediaTOC)
			If (Len(sTOC)=0) Or (InStr(1, sTOC, " ") = 0) Then
				'indicates error
				GetCDTrackLength=vbNullString
				Exit Function
			End If

			aryIDStr=VB.Split(sTOC, " ", CUE_MAX + 1)
			num_of_tracks=UBound(aryIDStr)
			' Lengths come from the difference of neighbouring offsets in frames, cut down to
			' whole seconds. For 150 and 15000 that is 14850 \ 75 = 198. N + 1 offsets give N
			' lengths joined by spaces.
			buf1=vbNullString

			' compute track's playing time in sec
			For ix=1 To num_of_tracks
				'Here we calculate the track length based on the difference in the track start time
				'We calculate the length in seconds instead of frames so the MM Tagger will set the track length correctly
				buf1=buf1 & (CInt(aryIDStr(ix)) - CInt(aryIDStr(ix - 1))) \ 75 & " "
			Next ix

			GetCDTrackLength=buf1.Trim
		Catch ex As Exception
			GetCDTrackLength=vbNullString
		End Try
	End Function

	Friend Function GetCDDBServerList(ByRef sCDDBServer As String) As String()
		Dim arySites(), sResU(), sIn, sd, sRes As String
		Dim ix, pos1, pos2 As Integer

		WEB.ErrClear()

		Try
			sd=prms.AppName.Replace(" "c, "_"c)

			' A server name containing "cddb" makes the request identify itself as
			' "WinampCDPlugin" instead of the application name.
			If sCDDBServer.ToLower Like "*cddb*" Then
				sd="WinampCDPlugin"
			End If

			sIn=prms.AppVersion.Replace(" "c, "_"c)
			sd="http://" & sCDDBServer & "/~cddb/cddb.cgi/?cmd=sites+&hello=sytebex_user+musicapp.example+" & sd & "+" & sIn & "&proto=5"

			sRes=WEB.OpenURL(sd, False)
			If Len(sRes) > 0 Then
				' A reply that does not start with a numeric code makes CInt throw. The Catch then
				' returns the empty list.
				ix=CInt(Left(sRes, 3))
				If ix=210 Then
					sResU=Split(sRes, vbCrLf)
					' One slot per response line is always enough, because slot 0 holds the count
					' and every kept line takes one slot.
					ReDim arySites(UBound(sResU))
					pos1=1

					For pos2=1 To UBound(sResU)
						sIn=sResU(pos2)

						If sIn="." Then Exit For

						' Only lines holding "http" are kept, cut at the first space after column
						' 1.
						If InStr(1, sIn, "http") > 0 Then
							ix=InStr(2, sIn, " ")

							If (ix > 0) Then
								arySites(pos1)=Left(sIn, ix - 1)
								pos1=pos1 + 1
							End If
						End If
					Next pos2

					' Slot 0 holds the site count as text, and sites sit in slots 1 to count.
					arySites(0)=CStr(pos1 - 1)

					GetCDDBServerList=arySites
					Exit Function
				End If
			End If
			ReDim arySites(1)
			' When no list was read, the result is {"0", Nothing}.
			arySites(0)="0"

			GetCDDBServerList=arySites
		Catch ex As Exception
			mPublic.ExMsg(ex, "GetCDDBServersList", False)
			ReDim arySites(1)
			arySites(0)="0"
			GetCDDBServerList=arySites
		End Try
	End Function
	
	Friend Function GetCDInfoByToc(ByRef MediaTOC As String, ByRef sCDDBServer As String, ByVal bUseFirstMatch As Boolean, ByVal hWnd As Integer) As CCDDBAlbumInfo
		Dim sTOC As String
		Dim myQuery As String
		Dim bReQueryInUtf8 As Boolean
		Dim sClientName, sVersion, sHello As String
		Dim sAuthority, sQUERY, sQueryResp1, sQueryResp2, sReadResp1 As String
		Dim aritemp() As String
		Dim aryTrackNames() As String
		Dim idx As Integer
		Dim igl As Integer
		Dim sTrackName, sTrackNames As String
		Dim currentLine As String
		Dim currentLineLength As Integer
		Dim currentTrackNumber As Integer
		Dim r3 As Integer
		Dim myTrackNamePreviousTrackNumber As String
		Dim myTrackDetailPreviousTrackNumber As String

		WEB.ErrClear()

		' fill in album details
		sTOC=MediaTOC.Trim
		GetCDInfoByToc=New CCDDBAlbumInfo(sTOC)

		Try
			'only continue if a MediaTOC is given
			If (Len(sTOC) > 0) And (InStr(1, sTOC, " ") > 0) Then

				' checks if cddb serve should be supported with UTF-8
				' if cddb server supports it, you should obey by the rule.
				' if so, you need to get the information again by different protocol
				'  The music store is same as Winamp CD plugin's. make sure you input correct cddb 
				' server address, otherwise default is used, and you may not have expected store.
				myQuery = GetCDInfoByToc.QueryString

				sClientName = prms.AppName.Replace(" "c, "_"c)
				If sCDDBServer.ToLower Like "*cddb*" Then
					sClientName = "WinampCDPlugin"
				End If
				sVersion = prms.AppVersion.Replace(" "c, "_"c)
				sAuthority = "http://" & sCDDBServer & "/~cddb/cddb.cgi/?cmd="
				sHello = "&hello=sytebex_user+musicapp.example+" & sClientName & "+" & sVersion

				' add in disc's TOC info to the query call
				sQUERY=sAuthority & "cddb+query+" & myQuery & sHello
				' The same query is sent twice. "???" in the proto 5 answer marks characters that
				' answer could not carry, and the read is then sent with proto 6.
				sQueryResp1=WEB.OpenURL(sQUERY & "&proto=5", False)
				sQueryResp2=WEB.OpenURL(sQUERY & "&proto=6", False)

				' check if there are any "???"
				bReQueryInUtf8=(InStr(sQueryResp1, "???") > 0)

				' parse response and send appropriate response
				If Len(sQueryResp1) > 0 Then
					Select Case CInt(Left(sQueryResp1, 3))

						'exact match (200) - category and disc id returned as 2nd parameters.
						Case 200
							GetCDInfoByToc.MatchCode = CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_EXACT
							' find the category tag from the reply
							If bReQueryInUtf8 Then
								'get the category from Utf-8 reponse
								GetCDInfoByToc.Category=Mid(sQueryResp2, 5, InStr(5, sQueryResp2, " ") - 5)
							Else
								' Takes the text between "200 " and the next space, the category
								' field.
								GetCDInfoByToc.Category=Mid(sQueryResp1, 5, InStr(5, sQueryResp1, " ") - 5)
							End If

						'inexact match list follows "210"/"211" - category and disc id returned as 1st and 2nd parameters of each line.
						'once an entry is selected it is treated the same as a 200 exact match
						Case 210, 211	'found inexact matches chained in list (format like in exact match)
							GetCDInfoByToc.MatchCode = CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_MULTIPLE

							Dim iMatchNumber As Integer
							Dim sMatch As String

							'if more than 1 fit and we are not picking the first one,
							'go through list and make a choice via a popup dialog
							iMatchNumber=0

							If bUseFirstMatch Then
								iMatchNumber=1
								' -1 takes the first match from the UTF-8 answer.
								If bReQueryInUtf8 Then iMatchNumber=-1
							Else
								iMatchNumber=GetUserSelection(sQueryResp1, sQueryResp2, hWnd)
								'NOTE positive numbers indicate that the matchcode was determined on the ANSI answer
								'negative numbers indicate that the matchcode was determined on the UTF8 answer,
								' so therefore subsequent queries must be using protocol 6 (UTF8)
								If iMatchNumber=0 Then
									GetCDInfoByToc.MatchCode = CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_NONE
								End If
							End If

							If GetCDInfoByToc.MatchCode <> CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_NONE Then

								Dim pos1 As Integer
								'fill media ID with category and tag exactly like a success return from the cddb query
								Dim aryQueryAnsi() As String
								Dim aryQueryUtf8() As String

								aryQueryAnsi=Split(sQueryResp1, vbCrLf)
								aryQueryUtf8=Split(sQueryResp2, vbCrLf)

								' The sign of iMatchNumber picks the list and the protocol. Index
								' 0 of either list is the status line, so matches start at 1.
								If iMatchNumber < 0 Then
									'meaning a utf8 query must be done
									sMatch=aryQueryUtf8(Math.Abs(iMatchNumber))
									'now all subsequent commands must use utf8
									bReQueryInUtf8=True
								Else
									'meaning an ANSI query is at issue here
									sMatch=aryQueryAnsi(iMatchNumber)
									bReQueryInUtf8=False
								End If

								' A match line starts with the category, then the disc ID, each
								' followed by a space.
								GetCDInfoByToc.Category=Left(sMatch, InStr(1, sMatch, " ") - 1)
								pos1=InStr(1, sMatch, " ", CompareMethod.Text) + 1
								GetCDInfoByToc.MediaID=Mid(sMatch, pos1, InStr(pos1, sMatch, " ") - pos1)
							End If

						' 202 - not found in db (no need to update info from cddb)
						Case 202
							GetCDInfoByToc.MatchCode = CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_NONE
					End Select

					If GetCDInfoByToc.MatchCode <> CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_NONE Then

						'send a read request to cddb to get the album information
						sQUERY=sAuthority & "cddb+read+" & GetCDInfoByToc.Category & "+" & GetCDInfoByToc.MediaID & sHello

						'to support UTF-8 correctly
						If bReQueryInUtf8 Then
							sReadResp1=WEB.OpenURL(sQUERY & "&proto=6", False)
						Else
							sReadResp1=WEB.OpenURL(sQUERY & "&proto=5", False)
						End If
						
						If Len(sReadResp1) > 0 Then
							idx=0
							myTrackNamePreviousTrackNumber=vbNullString
							myTrackDetailPreviousTrackNumber=vbNullString
							sTrackNames=vbNullString
							currentTrackNumber=1
							r3=1

							Select Case CInt(Left(sReadResp1, 3))
								Case 210	'good response - disc data follows

									aritemp = Split(sReadResp1, vbCrLf)
									For igl = 0 To UBound(aritemp)
										currentLine = aritemp(igl)
										currentLineLength = Len(aritemp(igl))
										If StrComp(currentLine, ".") = 0 Then Exit For

										If (InStr(1, currentLine, "# Revision:", CompareMethod.Text) > 0) Then
											'get revision
											GetCDInfoByToc.Revision = CInt(Mid(currentLine, 13, currentLineLength - 12))
										ElseIf (InStr(1, currentLine, "DYEAR=", CompareMethod.Text) > 0) Then
											'find the year from the disc
											GetCDInfoByToc.Year = Mid(currentLine, 7, currentLineLength - 6)
										ElseIf (InStr(1, currentLine, "DGENRE=", CompareMethod.Text) > 0) Then
											'find the genre from the disc
											' cddb genre today doesn't follow the MM genre list, there is no way to do the Matching.
											' To provide backward compatibiltiy, I simply provide the genre from CDDB.
											If Len(Mid(currentLine, 8, currentLineLength - 7)) > 0 Then
												GetCDInfoByToc.Genre = Mid(currentLine, 8, currentLineLength - 7)
											End If
										ElseIf (InStr(1, currentLine, "DTITLE=", CompareMethod.Text) > 0) Then
											sTrackNames &= Mid(currentLine, 8, currentLineLength - 7)
											' DTITLE is split on " / " into artist and album. An
											' empty or absent album falls back to the artist, and
											' an empty artist becomes Nothing.
											aryTrackNames = Split(sTrackNames, " / ")
											GetCDInfoByToc.Artist = aryTrackNames(0)
											If Len(GetCDInfoByToc.Artist) = 0 Or Err.Number > 0 Then GetCDInfoByToc.Artist = Nothing
											If UBound(aryTrackNames) > 0 Then GetCDInfoByToc.Album = aryTrackNames(1)
											If Len(GetCDInfoByToc.Album) = 0 Or Err.Number > 0 Then GetCDInfoByToc.Album = GetCDInfoByToc.Artist
										ElseIf (InStr(1, currentLine, "TTITLE", CompareMethod.Text) > 0) Then
											idx = InStr(1, currentLine, "=")
											sTrackName = Mid(currentLine, idx + 1, currentLineLength - idx)
											' a track name may span more than one line with the same TTITLE number
											If StrComp(myTrackNamePreviousTrackNumber, Mid(currentLine, idx - 1, 1)) <> 0 Then
												myTrackNamePreviousTrackNumber = Mid(currentLine, idx - 1, 1)
												GetCDInfoByToc.TrackNames(currentTrackNumber) = sTrackName
												currentTrackNumber = currentTrackNumber + 1
											Else
												GetCDInfoByToc.TrackNames(currentTrackNumber - 1) &= sTrackName
											End If
										ElseIf (InStr(1, currentLine, "EXTT", CompareMethod.Text) > 0) Then
											idx = InStr(1, currentLine, "=")
											sTrackName = Mid(currentLine, idx + 1, currentLineLength - idx)
											If Len(sTrackName) > 0 Then
												' Literal "\n" escapes in the text become real line
												' breaks.
												sTrackName = Replace(sTrackName, "\n", vbCrLf)
											End If

											If StrComp(myTrackDetailPreviousTrackNumber, Mid(currentLine, idx - 1, 1)) <> 0 Then
												myTrackDetailPreviousTrackNumber = Mid(currentLine, idx - 1, 1)
												GetCDInfoByToc.TrackNotes(r3) = sTrackName
												r3 = r3 + 1
											Else
												GetCDInfoByToc.TrackNotes(r3 - 1) &= sTrackName
											End If
										ElseIf (InStr(1, currentLine, "EXTD=", CompareMethod.Text) > 0) Then
											GetCDInfoByToc.Notes &= Mid(currentLine, 6, currentLineLength - 5)
											'replace occurences of newlines in the album notes
											If Len(GetCDInfoByToc.Notes) > 0 Then
												GetCDInfoByToc.Notes = Replace(GetCDInfoByToc.Notes, "\n", vbCrLf)
											End If
										End If
									Next
								Case 401
									If (InStr(1, sReadResp1, " No such CD entry", CompareMethod.Text) > 0) Then
										'code to handle no such CD entry
										GetCDInfoByToc.MatchCode = CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_NONE
									End If
							End Select
						End If
					Else
						' Reached for a 202 answer or when no match was picked.
						WEB.ProtocolError=1
						WEB.ProtocolErrorDesc=GUI.LS(33116, sCDDBServer, Nothing, Nothing, Nothing, Nothing)
					End If
				End If
			End If
		Catch ex As Exception
			' Fields filled before the error are kept, but the result is marked as no match.
			GetCDInfoByToc.MatchCode = CCDDBAlbumInfo.CDDB_MATCH_CODE.MATCH_NONE
		End Try
	End Function
	
	'returns the index of the selected match, negative if taken from the UTF8 answer, 0 if nothing was selected
	Friend Function GetUserSelection(ByRef ANSIText As String, ByRef UTF8Text As String, ByVal hWnd As Integer) As Integer
		'goes thru the list of albums and picks 1 of them
		Dim frmSelectAlbumToImportMedia As New frmCDDBSelectAlbum
		Dim bMatchOnUTF8 As Boolean
		Dim bHasUnknownChars As Boolean
		Dim bDecisions() As Boolean
		Dim ix, idx As Integer
		Dim aryQueryAnsi() As String
		Dim sDispName As String
		Dim aryQueryUTF8() As String

		Try
			' split response
			aryQueryAnsi=Split(ANSIText, vbCrLf)
			aryQueryUTF8=Split(UTF8Text, vbCrLf)

			'check if the ANSI and UTF8 answers to the query are the same...if they are, can use either
			bMatchOnUTF8=Not (StrComp(ANSIText, UTF8Text) = 0)

			' bDecisions(ix) True means the name shown came from the UTF-8 list, so the returned
			' index is made negative. Line ix of both answers is assumed to be the same match.
			ReDim bDecisions(UBound(aryQueryAnsi))
			For ix=1 To UBound(aryQueryAnsi)

				If StrComp(aryQueryAnsi(ix), ".") = 0 Then Exit For

				'skip category and disc id
				idx=InStr(1, aryQueryAnsi(ix), " ", CompareMethod.Text) + 1
				idx=InStr(idx, aryQueryAnsi(ix), " ", CompareMethod.Text) + 1

				'sDispName should contain the album Artist name and the album name
				sDispName=Mid(aryQueryAnsi(ix), idx, Len(aryQueryAnsi(ix)) - idx + 1)

				bDecisions(ix)=False
				If bMatchOnUTF8 Then
					'meaning the answers are NOT the same so we are forced to check the language
					bHasUnknownChars=InStr(sDispName, "???") > 0
					If bHasUnknownChars Then
						' the entry DOES feature strange characters (see the ???)
						'so we take this entry out of the UTF8 array
						' and stuff it into sDispName
						bDecisions(ix)=True
						idx=InStr(1, aryQueryUTF8(ix), " ", CompareMethod.Text) + 1
						idx=InStr(idx, aryQueryUTF8(ix), " ", CompareMethod.Text) + 1
						sDispName=Mid(aryQueryUTF8(ix), idx, Len(aryQueryUTF8(ix)) - idx + 1)
					End If
				End If
				frmSelectAlbumToImportMedia.ListAdd(sDispName)
			Next ix

			' Slot 0 of bDecisions is never set True, so a 0 result stays 0.
			idx=frmSelectAlbumToImportMedia.GetSelection(False, hWnd) 'returns 0 if nothing selected
			'this procedure returns the selected ID from the album choices
			If bDecisions(idx) Then idx=-idx

			GetUserSelection=idx
		Catch ex As Exception
			mPublic.ExMsg(ex, "GetUserSelection", False)

			frmSelectAlbumToImportMedia.Close()
			' A failure falls back to 1, the first match of the ANSI answer.
			GetUserSelection=1
		End Try
	End Function
	
	Friend Function IsCUEFile(ByRef File As String) As Boolean
	   On Error Resume Next

	   ' Matches any name whose last four characters are ".cue" in any case, for example
	   ' "Album.CUE".
	   IsCUEFile=(StrComp(Right(File, 4), CUE_DOT_FILE, vbTextCompare) = 0)
	End Function
End Module
End Namespace

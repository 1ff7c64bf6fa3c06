' Helpers for file paths, file-name cleanup, Russian transliteration and title casing of names,
' plus MD5 and HMAC-MD5 hashing. The code pages are switched with Encoding.Default as one side and
' UTF-8 or UTF-16 as the other. Most routines work on a trimmed copy of the input. Errors are
' either swallowed by On Error Resume Next or reported through ExMsg, and the routine then falls
' back to the trimmed source. The transliteration tables are shared by DoTranslite and
' DoReverseTranslite, and both index them by the ANSI code of a Cyrillic letter. hmac relies on
' the private helpers strPack and strXor and on GetMD5Hash.
Imports System.Text
Imports System.Security.Cryptography

Namespace MyStr
Module mStrings
    ''' <summary>
    ''' Each table has 32 entries, one per letter from А to Я in alphabet order; Ё is handled
    ''' separately. An empty entry (ъ and ь here) drops the letter in DoTranslite and is skipped in
    ''' DoReverseTranslite.
    ''' </summary>
    Private arTransliterationUpperCase() As String = New String() {"A", "B", "V", "G", "D", "E", "Zh", "Z", "I", "J", "K", _
                                                                   "L", "M", "N", "O", "P", "R", "S", "T", "U", "F", "Kh", _
                                                                   "C", "Ch", "Sh", "Shh", "", "Y", "", "E", "Ju", "Ja"}


    Private arTransliterationLowerCase() As String = New String() {"a", "b", "v", "g", "d", "e", "zh", "z", "i", "j", "k", _
                                                                   "l", "m", "n", "o", "p", "r", "s", "t", "u", "f", "kh", _
                                                                   "c", "ch", "sh", "shh", "", "y", "", "e", "ju", "ja"}

    ''' <summary>
    ''' GOST variant: й becomes "Jj", ъ becomes "''", ь becomes "'" and э becomes "Je". These marks
    ''' let DoReverseTranslite recover those letters.
    ''' </summary>
    Private arTransliterationUpperCaseGOST() As String = New String() {"A", "B", "V", "G", "D", "E", "Zh", "Z", "I", "Jj", "K", _
                                                                       "L", "M", "N", "O", "P", "R", "S", "T", "U", "F", "Kh", _
                                                                       "C", "Ch", "Sh", "Shh", "''", "Y", "'", "Je", "Ju", "Ja"}


    Private arTransliterationLowerCaseGOST() As String = New String() {"a", "b", "v", "g", "d", "e", "zh", "z", "i", "jj", "k", _
                                                                       "l", "m", "n", "o", "p", "r", "s", "t", "u", "f", "kh", _
                                                                       "c", "ch", "sh", "shh", "''", "y", "'", "je", "ju", "ja"}



    ''' <summary>
    ''' Encodes the text with Encoding.Default and decodes those bytes as UTF-8, which repairs UTF-8
    ''' bytes that were read as single-byte characters. Trailing and leading Chr(0) are trimmed. An
    ''' empty or Nothing input returns "#", not Nothing.
    ''' </summary>
    Friend Function UTF8Decode(ByRef strSource As String) As String
        On Error Resume Next
        Dim bytSource() As Byte
        If Len(strSource) = 0 Then
            UTF8Decode = "#"
            Exit Function
        End If
        bytSource = System.Text.Encoding.Default.GetBytes(strSource)
        UTF8Decode = System.Text.Encoding.UTF8.GetString(bytSource).Trim(Chr(0))
    End Function

    ''' <summary>
    ''' Inverse of UTF8Decode: it takes the UTF-8 bytes and reads them back as Encoding.Default
    ''' characters. Empty input returns Nothing.
    ''' </summary>
    Friend Function UTF8Encode(ByRef strSource As String) As String
        On Error Resume Next
        Dim bytSource() As Byte
        If Len(strSource) = 0 Then
            UTF8Encode = Nothing
            Exit Function
        End If
        bytSource = System.Text.Encoding.UTF8.GetBytes(strSource)
        UTF8Encode = System.Text.Encoding.Default.GetString(bytSource)
    End Function


    ''' <summary>
    ''' Same reinterpretation as UTF8Decode, but the bytes are decoded as UTF-16 little-endian, so
    ''' every two bytes make one character. Empty input returns Nothing.
    ''' </summary>
    Friend Function UTF16Decode(ByRef strSource As String) As String
        On Error Resume Next
        Dim bytSource() As Byte
        If Len(strSource) = 0 Then
            UTF16Decode = Nothing
            Exit Function
        End If
        bytSource = System.Text.Encoding.Default.GetBytes(strSource)
        UTF16Decode = System.Text.Encoding.Unicode.GetString(bytSource).Trim(Chr(0))
    End Function
    ''' <summary>
    ''' Turns each character into its two UTF-16 bytes and reads those bytes as Encoding.Default
    ''' characters. The result is usually twice the length of the input.
    ''' </summary>
    Friend Function UTF16Encode(ByRef strSource As String) As String
        On Error Resume Next
        Dim bytSource() As Byte
        If Len(strSource) = 0 Then
            UTF16Encode = Nothing
            Exit Function
        End If
        bytSource = System.Text.Encoding.Unicode.GetBytes(strSource)
        UTF16Encode = System.Text.Encoding.Default.GetString(bytSource)
    End Function

    ''' <summary>
    ''' Hashes the Encoding.Default bytes of the text and returns 32 lowercase hex digits, two per
    ''' hash byte through "x2". hmac feeds raw packed characters through here, so their byte values
    ''' depend on that same encoding.
    ''' </summary>
    Friend Function GetMD5Hash(ByRef strSource As String) As String
        On Error Resume Next
        Dim bytHash As Byte()

        Dim objMD5 As MD5 = MD5.Create

        bytHash = objMD5.ComputeHash(System.Text.Encoding.Default.GetBytes(strSource))

        Dim output As New System.Text.StringBuilder
        For i As Integer = 0 To bytHash.Length - 1
            output.Append(bytHash(i).ToString("x2"))
        Next
        GetMD5Hash = output.ToString
    End Function

    ''' <summary>
    ''' Extension method that ensures one trailing backslash, so "C:\dir" becomes "C:\dir\" and
    ''' "C:\dir\" is unchanged. An empty string returns Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> Friend Function AddSlash(ByRef sPath As String) As String
        On Error Resume Next
        If Len(sPath) > 0 Then
            If StrComp(Microsoft.VisualBasic.Right(sPath, 1), "\") = 0 Then
                AddSlash = sPath
            Else
                AddSlash = sPath & "\"
            End If
        Else
            AddSlash = Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns the text before the last backslash, so "C:\dir\a.txt" gives "C:\dir". It returns
    ''' Nothing when there is no backslash or when the only one is the first character.
    ''' </summary>
    Friend Function GetPathFromPath(ByRef strPath As String) As String
        On Error Resume Next
        Dim rslash As Integer
        rslash = InStrRev(strPath, "\")
        If rslash > 1 Then
            GetPathFromPath = Left(strPath, rslash - 1)
        Else
            GetPathFromPath = Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash, so "C:\dir\a.txt" gives "a.txt". With no
    ''' backslash, or one only at position 1, the whole string comes back unchanged.
    ''' </summary>
    Friend Function GetNameFromPath(ByRef strPath As String) As String
        On Error Resume Next
        Dim rslash As Integer
        rslash = InStrRev(strPath, "\")
        If rslash > 1 Then
            GetNameFromPath = Microsoft.VisualBasic.Right(strPath, Len(strPath) - rslash)
        Else
            GetNameFromPath = strPath
        End If
    End Function

    ''' <summary>
    ''' Keeps everything before the first Chr(0), so "abc" &amp; Chr(0) &amp; "x" gives "abc". A
    ''' string without Chr(0) is returned as is.
    ''' </summary>
    Friend Function CutNulls(ByRef sString As String) As String
        On Error Resume Next
        Dim ipos As Integer

        ipos = InStr(1, sString, Chr(0))

        If ipos > 0 Then
            CutNulls = Left(sString, ipos - 1)
        Else
            CutNulls = sString
        End If

    End Function

    ''' <summary>
    ''' Source must not be Nothing, since Trim runs before the Try. The string is walked as UTF-16
    ''' byte pairs, and only characters whose high byte is zero (code below 256) are rewritten or
    ''' collapsed.
    ''' </summary>
    Friend Function Str2FileName(ByRef Source As String, Optional ByVal bRemoveSlash As Boolean = True) As String
        'конвертим в строку, подходящую для использования в имени файла
        'замечание: В случае любого расширения файла в веб (asp.net)
        'используй Str2WebFileName(..) иначе можно получить 403 ошибку!
        ' !!! функцию применять только для формирования имен файлов и путей
        ' !!! НЕЛЬЗЯ ПРИМЕНЯТЬ к строке подключения!!!

        Dim strSource As String = Source.Trim
        Dim BSource() As Byte, b1 As Byte, b2 As Byte, b0 As Byte = 0
        Dim i As Integer = 0, iMax As Integer, lB As Integer = 0
        Dim bBuf() As Byte
        iMax = strSource.Length
        Try
NextStep1:
            BSource = System.Text.Encoding.Unicode.GetBytes(strSource)
            ' The buffer holds iMax characters plus one spare; lB counts the characters actually
            ' written, and the final Left$ cuts the zero-filled rest.
            ReDim bBuf(iMax * 2 + 1)
            Do While i < iMax
                b1 = BSource(i * 2)
                b2 = BSource(i * 2 + 1)
                ' Illegal file-name signs become "_", the backslash also becomes "_" when
                ' bRemoveSlash is set, and double quotes and backticks become an apostrophe. For
                ' example "a::b" gives "a__b" before collapsing.
                If b2 = 0 Then ' 1st language, 2nd both
                    'change most non-legal signs
                    If InStr(1, ":/*<>^?", Chr(b1)) > 0 Then
                        b1 = 95 ' _
                    ElseIf b1 = 92 And bRemoveSlash Then
                        b1 = 95 ' _
                    ElseIf InStr(1, """`", Chr(b1)) > 0 Then
                        b1 = 39
                    End If
                    'Mutiple same words
                    If b1 = 32 And b0 = 32 Then
                        ' A repeated space or underscore is skipped without being written, so runs
                        ' shrink to one: "a::b" ends as "a_b".
                        i += 1
                    ElseIf b1 = 95 And b0 = 95 Then
                        i += 1
                    Else
                        b0 = b1
                        bBuf(lB * 2) = b1
                        bBuf(lB * 2 + 1) = b2
                        lB += 1 : i += 1
                    End If
                Else
                    ' b0 remembers ASCII only: the low byte of "Р" (0x0420) is that of a space.
                    b0 = 0
                    bBuf(lB * 2) = b1
                    bBuf(lB * 2 + 1) = b2
                    lB += 1 : i += 1
                End If

            Loop
            'Сторим конечный результат
            If (b1 = 32 Or b1 = 95) And b2 = 0 Then lB -= 1
            ' If the last character read was a space or underscore, the last written character is
            ' dropped, so "name:" gives "name" rather than "name_".
            Str2FileName = Left$(System.Text.Encoding.Unicode.GetString(bBuf), lB)
        Catch ex As Exception
            ExMsg(ex, "Str2FileName (""" & Source & ")""", False)
            Str2FileName = strSource
        End Try

    End Function

    ''' <summary>
    ''' Same byte-pair walk as Str2FileName, but with a wider set of signs turned into "_": space,
    ''' dot, punctuation, quotes and apostrophe. Runs of "_" still collapse, so "My song.mp3" gives
    ''' "My_song_mp3".
    ''' </summary>
    Friend Function Str2WebFileName(ByRef Source As String, Optional ByVal bRemoveSlash As Boolean = True) As String
        'конвертим в строку, подходящую для использования в имени файла, в Интернете

        Dim strSource As String = Source.Trim
        Dim BSource() As Byte, b1 As Byte, b2 As Byte, b0 As Byte = 0
        Dim i As Integer = 0, iMax As Integer, lB As Integer = 0
        Dim bBuf() As Byte

        iMax = strSource.Length
        Try
NextStep1:
            BSource = System.Text.Encoding.Unicode.GetBytes(strSource)
            ReDim bBuf(iMax * 2 + 1)
            Do While i < iMax
                b1 = BSource(i * 2)
                b2 = BSource(i * 2 + 1)
                If b2 = 0 Then ' 1st language, 2nd both
                    'change most non-legal signs
                    If InStr(1, " .!,:/*+<>^?""'", Chr(b1)) > 0 Then
                        b1 = 95 ' _
                    ElseIf b1 = 92 And bRemoveSlash Then
                        b1 = 95 ' _
                    End If
                    'Mutiple same words
                    If b1 = 32 And b0 = 32 Then
                        i += 1
                    ElseIf b1 = 95 And b0 = 95 Then
                        i += 1
                    Else
                        b0 = b1
                        bBuf(lB * 2) = b1
                        bBuf(lB * 2 + 1) = b2
                        lB += 1 : i += 1
                    End If
                Else
                    ' b0 remembers ASCII only: the low byte of "Р" (0x0420) is that of a space.
                    b0 = 0
                    bBuf(lB * 2) = b1
                    bBuf(lB * 2 + 1) = b2
                    lB += 1 : i += 1
                End If

            Loop
            'Сторим конечный результат
            If (b1 = 32 Or b1 = 95) And b2 = 0 Then lB -= 1
            Str2WebFileName = Left$(System.Text.Encoding.Unicode.GetString(bBuf), lB)
        Catch ex As Exception
            ExMsg(ex, "Str2WebFileName (""" & Source & ")""", False)
            Str2WebFileName = strSource
        End Try

    End Function

    ''' <summary>
    ''' Transliterates Cyrillic to Latin one character at a time; characters outside А–я, Ё and ё
    ''' pass through unchanged. The table index assumes the ANSI code page places А–Я at 192–223 and
    ''' а–я at 224–255, as Windows-1251 does.
    ''' </summary>
    Friend Function DoTranslite(ByRef Source As String) As String
        Dim i As Integer, j As Integer, strWorkChar As String
        Dim strResult As String
        Dim strSource As String = Source.Trim

        strResult = Nothing
        j = Len(strSource)

        Try
NextStep1:
            ' The scheme comes from the TransliteByGOST setting: GOST gives "Ё"→"Jo" and keeps
            ' marks for ъ, ь and й, while the plain scheme gives "Yo" and drops ъ and ь.
            If prms.TransliteByGOST Then
                For i = 1 To j
                    'проверяем символ на русскую букву и транслитим
                    strWorkChar = Mid$(strSource, i, 1)
                    Select Case strWorkChar
                        Case "А" To "Я"
                            ' Example: "Щ" has ANSI code 217, and 217 − 192 = 25 selects "Shh".
                            strWorkChar = arTransliterationUpperCaseGOST(Asc(strWorkChar) - 192)
                        Case "а" To "я"
                            strWorkChar = arTransliterationLowerCaseGOST(Asc(strWorkChar) - 224)
                        Case "Ё"
                            strWorkChar = "Jo"
                        Case "ё"
                            strWorkChar = "jo"
                    End Select
                    strResult &= strWorkChar
                Next
                DoTranslite = strResult
            Else
                For i = 1 To j
                    'проверяем символ на русскую букву и транслитим
                    strWorkChar = Mid$(strSource, i, 1)
                    Select Case strWorkChar
                        Case "А" To "Я"
                            strWorkChar = arTransliterationUpperCase(Asc(strWorkChar) - 192)
                        Case "а" To "я"
                            strWorkChar = arTransliterationLowerCase(Asc(strWorkChar) - 224)
                        Case "Ё"
                            strWorkChar = "Yo"
                        Case "ё"
                            strWorkChar = "yo"
                    End Select
                    strResult &= strWorkChar
                Next
                ' Only in the plain scheme, every "ii" in the joined result becomes "y", so "ии"
                ' yields "y".
                strResult = Replace$(strResult, "ii", "y")
                DoTranslite = strResult
            End If
        Catch ex As Exception
            ExMsg(ex, "DoTranslite (""" & Source & ")""", False)
            DoTranslite = strSource
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds Cyrillic from Latin with ordinal String.Replace calls on the whole string. The
    ''' order matters: longer and multi-letter sequences are replaced before the single letters they
    ''' contain, so "Zh" becomes Ж before Z→З or h→х could split it.
    ''' </summary>
    Friend Function DoReverseTranslite(ByRef Source As String) As String
        Dim i As Integer, j As Integer
        Dim strResult As String
        Dim strSource As String = Source.Trim

        strResult = Nothing
        j = Len(strSource)

        Try
NextStep1:
            'Определяем прямое соотвествие
            strResult = strSource.Replace("JO", "Ё")
            strResult = strResult.Replace("Jo", "Ё")
            strResult = strResult.Replace("jo", "ё")
            strResult = strResult.Replace("YO", "Ё")
            strResult = strResult.Replace("Yo", "Ё")
            strResult = strResult.Replace("yo", "ё")
            strResult = strResult.Replace("ZH", "Ж")
            strResult = strResult.Replace("Zh", "Ж")
            strResult = strResult.Replace("zh", "ж")
            strResult = strResult.Replace("JJ", "Й")
            strResult = strResult.Replace("Jj", "Й")
            strResult = strResult.Replace("jj", "й")
            strResult = strResult.Replace("KH", "Х")
            strResult = strResult.Replace("Kh", "Х")
            strResult = strResult.Replace("kh", "х")
            strResult = strResult.Replace("SHH", "Щ")
            strResult = strResult.Replace("SHh", "Щ")
            strResult = strResult.Replace("Shh", "Щ")
            strResult = strResult.Replace("shh", "щ")
            strResult = strResult.Replace("SCH", "Щ")
            strResult = strResult.Replace("SCh", "Щ")
            strResult = strResult.Replace("Sch", "Щ")
            strResult = strResult.Replace("sch", "щ")
            strResult = strResult.Replace("SHCH", "Щ")
            strResult = strResult.Replace("SHCh", "Щ")
            strResult = strResult.Replace("SHch", "Щ")
            strResult = strResult.Replace("Shch", "Щ")
            strResult = strResult.Replace("shch", "щ")
            strResult = strResult.Replace("TS", "Ц")
            strResult = strResult.Replace("Ts", "Ц")
            strResult = strResult.Replace("ts", "ц")
            strResult = strResult.Replace("CH", "Ч")
            strResult = strResult.Replace("Ch", "Ч")
            strResult = strResult.Replace("ch", "ч")
            strResult = strResult.Replace("SH", "Ш")
            strResult = strResult.Replace("Sh", "Ш")
            strResult = strResult.Replace("sh", "ш")
            ' The doubled apostrophe must go before the single one; otherwise "''" would become
            ' two ь.
            strResult = strResult.Replace("''", "ъ")
            strResult = strResult.Replace("'", "ь")
            strResult = strResult.Replace("JE", "Э")
            strResult = strResult.Replace("Je", "Э")
            strResult = strResult.Replace("je", "э")
            strResult = strResult.Replace("EH", "Э")
            strResult = strResult.Replace("Eh", "Э")
            strResult = strResult.Replace("eh", "э")
            strResult = strResult.Replace("JU", "Ю")
            strResult = strResult.Replace("Ju", "Ю")
            strResult = strResult.Replace("ju", "ю")
            strResult = strResult.Replace("YU", "Ю")
            strResult = strResult.Replace("Yu", "Ю")
            strResult = strResult.Replace("yu", "ю")
            strResult = strResult.Replace("JA", "Я")
            strResult = strResult.Replace("Ja", "Я")
            strResult = strResult.Replace("ja", "я")
            strResult = strResult.Replace("YA", "Я")
            strResult = strResult.Replace("Ya", "Я")
            strResult = strResult.Replace("ya", "я")
            'меняем что есть
            For i = Asc("А") To Asc("Я")
                ' Remaining letters come from the plain table, upper case first. Empty entries are
                ' skipped because String.Replace rejects an empty search string. "E" is met at
                ' index 5 first, so a bare E becomes Е; Э comes only from JE or EH above.
                If Len(arTransliterationUpperCase(i - 192)) > 0 Then strResult = strResult.Replace(arTransliterationUpperCase(i - 192), Chr(i))
            Next
            For i = Asc("а") To Asc("я")
                If Len(arTransliterationLowerCase(i - 224)) > 0 Then strResult = strResult.Replace(arTransliterationLowerCase(i - 224), Chr(i))
            Next
            ' Leftover Latin letters without a table entry (J, H, X, W) get fixed Cyrillic
            ' equivalents last, after every longer pattern has been consumed.
            strResult = strResult.Replace("J", "Й")
            strResult = strResult.Replace("j", "й")
            strResult = strResult.Replace("H", "Х")
            strResult = strResult.Replace("h", "х")
            strResult = strResult.Replace("X", "Х")
            strResult = strResult.Replace("x", "х")
            strResult = strResult.Replace("W", "Щ")
            strResult = strResult.Replace("w", "щ")
            DoReverseTranslite = strResult
        Catch ex As Exception
            ExMsg(ex, "DoReverseTranslite (""" & Source & ")""", False)
            DoReverseTranslite = strSource
        End Try

    End Function

    ''' <summary>
    ''' Title-cases a string: it normalises spacing around ";", "," and " . " and turns quote
    ''' variants into an apostrophe. It then walks the characters, deciding the case of each from
    ''' the one before it. Empty input returns Nothing; on an exception the untrimmed input is
    ''' returned.
    ''' </summary>
    Friend Function MCase(ByRef StrToConvert As String) As String
        'заглавные буквы слов
        'прописные буквы в словах на <S

        Dim i As Integer, j As Integer, bIsDelim As Boolean, strWorkChar As String
        Dim strResult As String, strThisPrev As String, strThisNext As String

        Dim strSource As String

        If Len(StrToConvert) = 0 Then Return Nothing

        Try
NextStep1:
            strSource = StrToConvert.Trim

            strSource = strSource.Replace(" ;", ";")
            strSource = strSource.Replace(";", "; ")
            strSource = strSource.Replace(" . ", ". ")
            strSource = strSource.Replace(" ,", ",")
            strSource = strSource.Replace(",", ", ")
            strSource = strSource.Replace("`", "'")
            strSource = strSource.Replace("’", "'")
            strSource = strSource.Replace(Chr(180), "'")
            j = Len(strSource)
            'Предположим, что в начале была пробивк
            i = 1
            bIsDelim = True
            strResult = Nothing
            strThisPrev = Nothing
            strThisNext = Nothing

            Do While i <= j
                strWorkChar = Mid$(strSource, i, 1)
                ' Проверяем имеем ли дело с разделителем
                If InStr(1, " -/\", strWorkChar) > 0 Then
                    ' strThisNext keeps the character before strThisPrev, which the apostrophe
                    ' case uses as a two-character lookback.
                    strThisNext = strThisPrev
                    strThisPrev = strWorkChar
                    ' Skips a run of the same delimiter, so strWorkChar ends on the first
                    ' different character, or on "" past the end.
                    While strWorkChar = strThisPrev And Len(strWorkChar) > 0
                        i += 1
                        strWorkChar = Mid$(strSource, i, 1)
                    End While
                End If
                ' The first character is always upper-cased, as if a separator came before it.
                If i = 1 Then
                    strResult &= strWorkChar.ToUpper
                Else
                    strThisNext = strThisPrev
                    ' strThisPrev is re-read from the source, so after a run of spaces it is the
                    ' last delimiter of that run.
                    strThisPrev = Mid$(strSource, i - 1, 1)

                    Select Case strThisPrev
                        Case " ", "-", "\", "/", ","
                            ' A separator that ended a space run was added on the pass before.
                            If Right$(strResult, 1) <> strThisPrev Then strResult &= strThisPrev
                            ' The next should be capital
                            If Len(strWorkChar) > 0 AndAlso Asc(strWorkChar) <> 32 Then
                                strResult &= strWorkChar.ToUpper
                            End If
                        Case "(", "[", "#", "$", "%", "@", "."
                            ' The next should be capital
                            strResult &= strWorkChar.ToUpper
                        ' After an apostrophe, the letter is upper-cased only when the character
                        ' before the apostrophe is a separator or bracket, or there is none. So
                        ' "'em" gives "'Em", while "o'neil" gives "O'neil" because "o" precedes
                        ' the apostrophe.
                        Case "'"
                            If InStr(1, " .,'/\()[]#$%@", strThisNext) > 0 Or Len(strThisNext) = 0 Then
                                strResult &= strWorkChar.ToUpper
                            Else
                                strResult &= strWorkChar.ToLower
                            End If
                        Case Else
                            ' the next should be in lowercase
                            strResult &= strWorkChar.ToLower
                    End Select
                End If

                i += 1
            Loop
            ' Fixes words after casing, ignoring case in the match. For example "hello  world ft
            ' x" becomes "Hello World feat. X": the space run collapses in the loop, " Ft " is
            ' matched here, and X was already capitalised after the space.
            strResult = Replace$(strResult, " Feat ", " feat. ", , , vbTextCompare)
            strResult = Replace$(strResult, " Feat. ", " feat. ", , , vbTextCompare)
            strResult = Replace$(strResult, " Ft ", " feat. ", , , vbTextCompare)
            strResult = Replace$(strResult, " Ft. ", " feat. ", , , vbTextCompare)
            strResult = Replace$(strResult, " Vs ", " vs ", , , vbTextCompare)
            strResult = Replace$(strResult, " Vs. ", " vs ", , , vbTextCompare)
            strResult = Replace$(strResult, " cdm", " CDM", , , vbTextCompare)
            strResult = Replace$(strResult, " cds", " CDS", , , vbTextCompare)
            strResult = Replace$(strResult, " cd1", " CD1", , , vbTextCompare)
            strResult = Replace$(strResult, " cd2", " CD2", , , vbTextCompare)
            strResult = Replace$(strResult, " cd3", " CD3", , , vbTextCompare)
            strResult = Replace$(strResult, " cd4", " CD4", , , vbTextCompare)
            strResult = Replace$(strResult, " cd5", " CD5", , , vbTextCompare)
            ' One pass only; a run of three spaces left by the replacements would shrink to two,
            ' not one.
            strResult = strResult.Replace("  ", " ")
            MCase = strResult
        Catch ex As Exception
            ExMsg(ex, "MCase (""" & StrToConvert & ")""", False)
            MCase = StrToConvert
        End Try


    End Function

    ''' <summary>
    ''' Splits a trailing bracket group off a title. For "Song (Club Mix)", k=15 and j=6, so sMix =
    ''' Mid(7, 8) = "Club Mix" and sTitle = "Song". Round brackets are tried before square ones. The
    ''' last opening bracket wins, so only the innermost or final group is taken.
    ''' </summary>
    Friend Function SplitTitleMix(ByRef sSource As String, ByRef sTitle As String, ByRef sMix As String) As Boolean
        'разделяем строку на название и микс
        'функция возвращает Истина, если найдены оба элемента
        Dim strSource As String = sSource.Trim
        Dim k As Integer = strSource.Length, j As Integer

        Try
NextStep1:
            j = InStrRev(strSource, "(")
            If j > 0 And Microsoft.VisualBasic.Right(strSource, 1) = ")" Then
                sMix = Trim(Mid$(strSource, j + 1, k - j - 1))
                sTitle = Trim(Microsoft.VisualBasic.Left(strSource, j - 1))
                Return True
            End If
            j = InStrRev(strSource, "[")
            If j > 0 And Microsoft.VisualBasic.Right(strSource, 1) = "]" Then
                sMix = Trim(Mid$(strSource, j + 1, k - j - 1))
                sTitle = Trim(Microsoft.VisualBasic.Left(strSource, j - 1))
                Return True
            End If
            ' With no closing bracket at the end, the trimmed string becomes the title, sMix is
            ' set to Nothing and the result is False.
            sTitle = strSource
            sMix = Nothing
            Return False
        Catch ex As Exception
            ExMsg(ex, "SplitTitleMix (""" & sSource & ")""", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Strips StartSymbols and EndSymbols when the trimmed string starts and ends with them, using
    ''' case-sensitive binary StrComp. Example: "&lt;abc&gt;" with "&lt;" and "&gt;" gives "abc". If
    ''' the boundaries overlap, the Mid length goes negative; the error is swallowed and Nothing is
    ''' returned.
    ''' </summary>
    Friend Function RemoveBoundaries(ByRef Source As String, ByRef StartSymbols As String, ByRef EndSymbols As String) As String
        'если <String> начинается на <StartSymbols as String> и заканчивается на <EndSymbols as String>
        On Error Resume Next
        Dim i As Integer, j As Integer, strSource As String = Source.Trim
        j = Len(StartSymbols)
        i = Len(EndSymbols)
        If StrComp(Microsoft.VisualBasic.Left(strSource, j), StartSymbols) = 0 And StrComp(Microsoft.VisualBasic.Right(strSource, i), EndSymbols) = 0 Then
            RemoveBoundaries = Mid$(strSource, j + 1, Len(strSource) - j - i)
        Else
            RemoveBoundaries = strSource
        End If

    End Function

    ''' <summary>
    ''' Char overload and extension method of the same idea: "[x]" with "[" and "]" gives "x". A
    ''' single-character string that matches both ends makes the Mid length −1, so Nothing is
    ''' returned.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> Friend Function RemoveBoundaries(ByRef Source As String, ByRef StartSymbol As Char, ByRef EndSymbol As Char) As String
        'если <String> начинается на <StartSymbol as Char> и заканчивается на <EndSymbol as Char>
        On Error Resume Next
        Dim strSource As String = Source.Trim
        If StrComp(Microsoft.VisualBasic.Left(strSource, 1), StartSymbol) = 0 And StrComp(Microsoft.VisualBasic.Right(strSource, 1), EndSymbol) = 0 Then
            RemoveBoundaries = Mid$(strSource, 2, Len(strSource) - 2)
        Else
            RemoveBoundaries = strSource
        End If

    End Function

    ''' <summary>
    ''' HMAC with MD5 over 64-character blocks: key XOR 0x36 is hashed with Data, and that digest,
    ''' packed to raw characters, is hashed after key XOR 0x5C. The result is 32 hex digits.
    ''' Characters turn into bytes through GetMD5Hash's Encoding.Default.
    ''' </summary>
    Friend Function hmac(ByVal Key As String, ByVal Data As String) As String
        On Error Resume Next
        Dim blocksize As Byte = 64
        Dim paddedKey As String, ipadkey As String, opadkey As String
        ' A key longer than the block is replaced by its 16-character packed MD5 digest before
        ' padding.
        If Len(Key) > blocksize Then
            Key = strPack(GetMD5Hash(Key))
        End If
        ' Padding with Chr(0) to exactly 64 characters makes the key as long as the pad strings,
        ' which strXor needs.
        paddedKey = Key.PadRight(blocksize, Chr(0))
        ipadkey = New String(Chr(54), blocksize)
        opadkey = New String(Chr(&H5C), blocksize)
        opadkey = strXor(paddedKey, opadkey)
        ipadkey = strXor(paddedKey, ipadkey)

        hmac = GetMD5Hash(opadkey & strPack(GetMD5Hash(ipadkey & Data)))

    End Function

    ''' <summary>
    ''' Converts a hex string into one character per two digits, so "3f41" gives Chr(63) &amp;
    ''' Chr(65). With an odd length, the last Mid reads a single digit.
    ''' </summary>
    Private Function strPack(ByVal S As String) As String
        On Error Resume Next
        Dim p As String = Nothing, i As Integer

        For i = 1 To Len(S)
            p &= Chr(CInt("&H" & Mid$(S, i, 2)))
            ' This extra increment plus Next's own step moves i by two per pass.
            i += 1
        Next
        strPack = p
    End Function

    ''' <summary>
    ''' XORs the character codes pairwise over the length of str1; str2 must be at least as long, or
    ''' the failing step is skipped and that character is missing from the result.
    ''' </summary>
    Private Function strXor(ByVal str1 As String, ByVal str2 As String) As String
        On Error Resume Next
        Dim xorstr As String = Nothing, i As Integer

        For i = 1 To Len(str1)
            xorstr &= Chr(Asc(Mid(str1, i, 1)) Xor Asc(Mid(str2, i, 1)))
        Next
        strXor = xorstr

    End Function

    ''' <summary>
    ''' Same pairwise walk as strXor, combining character codes with bitwise And.
    ''' </summary>
    Private Function strAnd(ByVal str1 As String, ByVal str2 As String) As String
        On Error Resume Next
        Dim answer As String = Nothing, i As Integer

        For i = 1 To Len(str1)
            answer &= Chr(Asc(Mid(str1, i, 1)) And Asc(Mid(str2, i, 1)))
        Next
        strAnd = answer
    End Function
End Module

End Namespace

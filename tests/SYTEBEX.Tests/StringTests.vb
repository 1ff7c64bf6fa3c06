''' <summary>The string functions of Strings, as the host calls them.</summary>
Public Class StringTests

    <Fact>
    Public Sub DoTranslite_FollowsTheGOSTSettingAndTurnsBack()
        Dim oStrings = App().Strings
        ' GOST is on by default (the start-up test asserts it): Щ becomes "Shh" and Ё "Jo", and
        ' the reverse call turns them back.
        Assert.Equal("Shhukin Jozhik", oStrings.DoTranslite("Щукин Ёжик"))
        Assert.Equal("Щукин Ёжик", oStrings.DoReverseTranslite("Shhukin Jozhik"))
        ' Ъ, Ь and Э differ between the tables; the plain one drops the signs and folds "ii".
        Assert.Equal("Pod''ezd ""Je"" Vasilijj", oStrings.DoTranslite("Подъезд ""Э"" Василий"))
        Try
            ' The setting is stored as the text "False" and takes effect only through
            ' ReloadSettings.
            My.Computer.Registry.SetValue(RegPath & "\Settings", "TransliteByGOST", "False")
            App().ReloadSettings()
            Assert.Equal("Shhukin Yozhik", oStrings.DoTranslite("Щукин Ёжик"))
            Assert.Equal("Podezd ""E"" Vasilij Vasyy", oStrings.DoTranslite("Подъезд ""Э"" Василий Васииы"))
        Finally
            ' The setting is put back in Finally, because every test shares App().
            My.Computer.Registry.SetValue(RegPath & "\Settings", "TransliteByGOST", "True")
            App().ReloadSettings()
        End Try
    End Sub

    <Fact>
    Public Sub MCase_CapitalisesWordsAndKeepsItsExceptions()
        Dim oStrings = App().Strings
        ' The ends are trimmed, each word gets one capital, the letter after an opening quote is
        ' raised too, and "ft." is written as "feat.".
        Assert.Equal("Rock 'N' Roll feat. The Band", oStrings.MCase("  rock 'n' ROLL ft. the band "))
        ' "VS." becomes "vs" and "cd1" becomes "CD1", while "dj" gets only its first capital; the
        ' word after "(" is capitalised.
        Assert.Equal("Don't Stop (Club Mix) vs Dj CD1", oStrings.MCase("don't stop (club mix) VS. dj cd1"))
        Assert.Equal("Кино - Группа Крови", oStrings.MCase("кино - группа крови"))
        ' An empty string gives Nothing, not an empty string.
        Assert.Null(oStrings.MCase(""))
    End Sub

    <Fact>
    Public Sub FileNames_ReplaceWhatAFileNameCannotHold()
        Dim oStrings = App().Strings
        ' The slash and the colon each become "_", the two spaces after the colon become one, and
        ' the trailing "?" is dropped.
        Assert.Equal("AC_DC_ Back In Black", oStrings.Str2FileName("AC/DC:  Back In Black?"))
        ' With False, the backslash is kept, while "*" still becomes "_".
        Assert.Equal("a\b_c", oStrings.Str2FileName("a\b*c", False))
        ' Double quotes become single quotes.
        Assert.Equal("'Кино' Группа крови", oStrings.Str2FileName("""Кино"" Группа крови"))
        ' "Р" is U+0420: its low byte is that of a space, and the space after it stays.
        Assert.Equal("ВЕТЕР ПЕРЕМЕН", oStrings.Str2FileName("ВЕТЕР ПЕРЕМЕН"))
        ' Spaces and the dot become "_", and the comma is dropped.
        Assert.Equal("My_Song_Vol_2", oStrings.Str2WebFileName("My Song, Vol.2"))
    End Sub

    <Fact>
    Public Sub Encodings_RoundTripAndHash()
        Dim oStrings = App().Strings
        Dim sText As String = "Ёжик é ✓"
        Dim sUtf8 As String = oStrings.UTF8Encode(sText)
        ' One character per UTF-8 byte: Ё, ж, и, к and é take 2 bytes each, ✓ takes 3, and the two
        ' spaces 1 each, so the length is 15.
        Assert.Equal(Text.Encoding.UTF8.GetByteCount(sText), sUtf8.Length)
        Assert.Equal(sText, oStrings.UTF8Decode(sUtf8))
        Assert.Equal("#", oStrings.UTF8Decode(""))
        ' One character per byte, low byte first, so "A" gives &H41 then 0.
        Assert.Equal("A" & vbNullChar, oStrings.UTF16Encode("A"))
        Assert.Equal("Ёжик", oStrings.UTF16Decode(oStrings.UTF16Encode("Ёжик")))
        ' This is the well-known MD5 digest of "abc", in lower-case hex.
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", oStrings.MD5Hash("abc"))
    End Sub

    <Fact>
    Public Sub SplitTitleMix_SplitsTheLastBracket()
        Dim sTitle As String = Nothing, sMix As String = Nothing
        ' Only the last bracket is split off; earlier brackets stay in the title, which is
        ' trimmed.
        Assert.True(App().Strings.SplitTitleMix("Song (Intro) (Club Mix)", sTitle, sMix))
        Assert.Equal("Song (Intro)", sTitle)
        Assert.Equal("Club Mix", sMix)
        ' Square brackets count as well.
        Assert.True(App().Strings.SplitTitleMix("Song [Live]", sTitle, sMix))
        Assert.Equal("Live", sMix)
        ' With no bracket it returns False, but it still sets the trimmed title and sets the mix
        ' to Nothing.
        Assert.False(App().Strings.SplitTitleMix(" Song ", sTitle, sMix))
        Assert.Equal("Song", sTitle)
        Assert.Null(sMix)
    End Sub
End Class

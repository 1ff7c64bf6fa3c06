Namespace Audio
''' <summary>The ID3v1 genre list with the Winamp additions, numbered 0 to GenresCount.</summary>
Friend Module mGenres
    ''' <summary>
    ''' The index of each name is its genre number, so entries must never be reordered or removed.
    ''' The list holds 148 names: 0 is "Blues", 17 is "Rock" and the last, "Synthpop", is 147.
    ''' </summary>
    Private ReadOnly m_Genres() As String = New String() { _
        "Blues", "Classic Rock", "Country", "Dance", "Disco", "Funk", "Grunge", "Hip-Hop", "Jazz", "Metal", _
        "New Age", "Oldies", "Other", "Pop", "R&B", "Rap", "Reggae", "Rock", "Techno", "Industrial", _
        "Alternative", "Ska", "Death Metal", "Pranks", "Soundtrack", "Euro-Techno", "Ambient", "Trip-Hop", "Vocal", "Jazz+Funk", _
        "Fusion", "Trance", "Classical", "Instrumental", "Acid", "House", "Game", "Sound Clip", "Gospel", "Noise", _
        "AlternRock", "Bass", "Soul", "Punk", "Space", "Meditative", "Instrumental Pop", "Instrumental Rock", "Ethnic", "Gothic", _
        "Darkwave", "Techno-Industrial", "Electronic", "Pop-Folk", "Eurodance", "Dream", "Southern Rock", "Comedy", "Cult", "Gangsta", _
        "Top 40", "Christian Rap", "Pop/Funk", "Jungle", "Native American", "Cabaret", "New Wave", "Psychadelic", "Rave", "Showtunes", _
        "Trailer", "Lo-Fi", "Tribal", "Acid Punk", "Acid Jazz", "Polka", "Retro", "Musical", "Rock & Roll", "Hard Rock", _
        "Folk", "Folk-Rock", "National Folk", "Swing", "Fast Fusion", "Bebob", "Latin", "Revival", "Celtic", "Bluegrass", _
        "Avantgarde", "Gothic Rock", "Progressive Rock", "Psychedelic Rock", "Symphonic Rock", "Slow Rock", "Big Band", "Chorus", "Easy Listening", "Acoustic", _
        "Humour", "Speech", "Chanson", "Opera", "Chamber Music", "Sonata", "Symphony", "Booty Bass", "Primus", "Porn Groove", _
        "Satire", "Slow Jam", "Club", "Tango", "Samba", "Folklore", "Ballad", "Power Ballad", "Rhythmic Soul", "Freestyle", _
        "Duet", "Punk Rock", "Drum Solo", "A capella", "Euro-House", "Dance Hall", "Goa", "Drum & Bass", "Club-House", "Hardcore", _
        "Terror", "Indie", "BritPop", "Negerpunk", "Polsk Punk", "Beat", "Christian Gangsta Rap", "Heavy Metal", "Black Metal", "Crossover", _
        "Contemporary Christian", "Christian Rock", "Merengue", "Salsa", "Thrash Metal", "Anime", "JPop", "Synthpop"}

    ''' <summary>The highest genre number.</summary>
    Friend ReadOnly Property GenresCount() As Integer
        Get
            ' UBound gives the last index, not the number of names. With 148 entries it returns
            ' 147, so a loop from 0 To GenresCount visits every genre once.
            Return UBound(m_Genres)
        End Get
    End Property

    ''' <summary>Nothing for a number outside 0 to GenresCount.</summary>
    Friend Function GetGenreName(ByVal Genre As Integer) As String
        ' Both bounds are checked, so -1, 148 or 255 all give Nothing rather than an index error.
        ' Or evaluates both comparisons, which costs nothing here.
        If Genre < 0 Or Genre > UBound(m_Genres) Then Return Nothing
        ' A number that passed the check is used directly as the index: 13 gives "Pop" and 147
        ' gives "Synthpop".
        Return m_Genres(Genre)
    End Function
End Module
End Namespace

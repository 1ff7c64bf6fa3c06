Option Explicit On

Namespace CD
''' <summary>
''' What a CDDB server knows of one disc, as GetCDInfoByToc fills it for the host. Tracks are
''' 1-based, up to CUE_MAX.
''' </summary>
<ComClass(CCDDBAlbumInfo.ClassId, CCDDBAlbumInfo.InterfaceId, CCDDBAlbumInfo.EventsId)> Public Class CCDDBAlbumInfo

#Region "COM GUIDs"
    Public Const ClassId As String = "d347fc71-d446-466f-ad5b-13ba67fb8585"
    Public Const InterfaceId As String = "dc149458-c304-4d8b-a9db-ef3abb630db3"
    Public Const EventsId As String = "1cc7626f-00ef-4d8f-a24c-02ef728b3b32"
#End Region

    Public Enum CDDB_MATCH_CODE
        MATCH_NONE = 0
        MATCH_EXACT = 1
        MATCH_MULTIPLE = 2
    End Enum

    Private m_TOC As String
    Private m_TrackNames(CUE_MAX) As String
    Private m_TrackNotes(CUE_MAX) As String

    Public MediaID As String
    Public MatchCode As CDDB_MATCH_CODE = CDDB_MATCH_CODE.MATCH_NONE
    Public Category As String
    Public Revision As Integer
    Public Year As String
    Public Genre As String
    Public Artist As String
    Public Album As String
    Public Notes As String

    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(ByVal TOC As String)
        m_TOC = Trim(TOC)
        MediaID = GetCDMediaIDfromTOC(m_TOC)
    End Sub

    ''' <summary>
    ''' The arguments of a CDDB query for this TOC: disc id, track count, each track's offset and
    ''' the disc's length in seconds, joined by "+". "150 15000 30000" gives
    ''' "04018e02+2+150+15000+400".
    ''' </summary>
    Public ReadOnly Property QueryString() As String
        Get
            Dim asOffsets() As String = Split(m_TOC, " ")
            Dim iTracks As Integer = UBound(asOffsets)
            Dim iLeadOut As Integer = CInt(asOffsets(iTracks))
            ReDim Preserve asOffsets(iTracks - 1)
            Return MediaID & "+" & iTracks & "+" & Join(asOffsets, "+") & "+" & iLeadOut \ 75
        End Get
    End Property

    Public Property TrackNames(ByVal idx As Integer) As String
        Get
            Return m_TrackNames(idx)
        End Get
        Set(ByVal Value As String)
            m_TrackNames(idx) = Value
        End Set
    End Property

    Public Property TrackNotes(ByVal idx As Integer) As String
        Get
            Return m_TrackNotes(idx)
        End Get
        Set(ByVal Value As String)
            m_TrackNotes(idx) = Value
        End Set
    End Property
End Class
End Namespace

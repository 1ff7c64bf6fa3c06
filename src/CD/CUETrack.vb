' Holds the data for one CUE sheet track: performer, title, a file number, pregap, postgap and
' pause times, and up to 100 index times as CUETime objects. The constructor gives every time
' field a zero CUETime, but fills only index slots 0 and 1. Index slots are reached through the
' Indexes property, which checks the 0–99 range. IndexesCount is a separate value that callers
' must keep in step with the slots they fill.
Option Explicit On

Namespace CD
<ComClass(CUETrack.ClassId, CUETrack.InterfaceId, CUETrack.EventsId)> Public Class CUETrack

#Region "COM GUIDs"
    Public Const ClassId As String = "02f354d5-cded-43dd-943b-68263b945e4e"
    Public Const InterfaceId As String = "dc09a337-199f-4a38-8069-e8cb1a402510"
    Public Const EventsId As String = "6d01335f-1e51-47c1-8d20-5c2559602c45"
#End Region

    '
    ' CUE Track Structure
    '

#Region "Interface/Class Members"
    '
    ' File Information
    '
    Protected m_Performer As String
    Protected m_Title As String

    '
    ' File ID
    '
    Protected m_FileID As Integer

    '
    ' Track Indexes
    '
    Protected m_PreGap As CUETime
    Protected m_PostGap As CUETime
    Protected m_Pause As CUETime
    ''' <summary>
    ''' ReDim with an upper bound of 99 gives 100 slots, 0 through 99, the same range the Indexes
    ''' property accepts.
    ''' </summary>
    Protected m_Indexes() As CUETime
    ''' <summary>
    ''' Nothing in this class derives this from the array, so it can differ from the number of
    ''' filled slots.
    ''' </summary>
    Protected m_IndexesCount As Integer
#End Region

#Region "Interface/Class Methods"
    '
    ' Constructors
    '
    Public Sub New()
        ' Ensure Error-safe CUE Execution
        On Error Resume Next

        ' Pregap/Postgap/Pause Default Overrides
        m_PreGap = New CUETime
        m_PostGap = New CUETime
        m_Pause = New CUETime

        ' Allocate Indexes Array
        ReDim m_Indexes(99)

        ' Create Interior Objects
        m_Indexes(0) = New CUETime

        ' Indexes Setup
        m_Indexes(1) = New CUETime
        m_FileID = 0
        ' Starts at 0 even though slots 0 and 1 already hold zero times.
        m_IndexesCount = 0
    End Sub

    '
    ' Properties
    '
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

    Public Property FileID() As Integer
        Get
            FileID = m_FileID
        End Get
        Set(ByVal Value As Integer)
            m_FileID = Value
        End Set
    End Property

    Public Property PreGap() As CUETime
        Get
            PreGap = m_PreGap
        End Get
        Set(ByVal Value As CUETime)
            ' Stores the reference passed in, so later changes made through the caller's object
            ' also show here.
            m_PreGap = Value
        End Set
    End Property

    Public Property PostGap() As CUETime
        Get
            PostGap = m_PostGap
        End Get
        Set(ByVal Value As CUETime)
            m_PostGap = Value
        End Set
    End Property

    Public Property Pause() As CUETime
        Get
            Pause = m_Pause
        End Get
        Set(ByVal Value As CUETime)
            m_Pause = Value
        End Set
    End Property

    Public Property Indexes(ByVal idx As Integer) As CUETime
        Get
            Try
                ' An index such as 100 or -1 returns a new zero CUETime, so changes made to it are
                ' not kept. An unfilled slot inside the range returns Nothing.
                If idx >= 0 And idx <= 99 Then
                    Indexes = m_Indexes(idx)
                Else
                    Indexes = New CUETime
                End If
            Catch
                Indexes = New CUETime
            End Try
        End Get
        Set(ByVal Value As CUETime)
            On Error Resume Next
            ' Out-of-range writes are dropped without an error.
            If idx >= 0 And idx <= 99 Then m_Indexes(idx) = Value
        End Set
    End Property

    Public Property IndexesCount() As Integer
        Get
            IndexesCount = m_IndexesCount
        End Get
        Set(ByVal Value As Integer)
            m_IndexesCount = Value
        End Set
    End Property
#End Region

End Class
End Namespace

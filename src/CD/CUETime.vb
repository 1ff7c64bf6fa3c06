Option Explicit On

Namespace CD
''' <summary>
''' A time in minutes, seconds and frames at 75 frames per second, held as three fields, a total
''' frame count and a string. Constructors, ParseTimeString and Reset set all five together. The
''' property setters change only one.
''' </summary>
<ComClass(CUETime.ClassId, CUETime.InterfaceId, CUETime.EventsId)> Public Class CUETime

#Region "COM GUIDs"
    Public Const ClassId As String = "7cbc9c01-1dc0-4598-9d6c-2786b9d6530b"
    Public Const InterfaceId As String = "83c4471f-c2d6-4178-ba68-1b764172b52d"
    Public Const EventsId As String = "63767b56-7bc8-4b3c-b9a7-badccbbf3b19"
#End Region

    '
    ' CUE Time Structure (Minutes, Seconds, Frames)
    '
    Protected m_Minutes As Byte
    Protected m_Seconds As Byte
    Protected m_Frames As Byte
    Protected m_TimeString As String
    Protected m_TotalFrames As Integer

    '
    ' Default (Zero) Time String
    '
    Friend Const ZeroCUETime As String = "00:00:00"
    ''' <summary>
    ''' Returns the stored string as last parsed or built. It is not rebuilt from the fields.
    ''' </summary>
    Public Function ToString() As String
        ToString = m_TimeString
    End Function

    '
    ' Reset
    '
    Public Sub Reset()
        m_TimeString = ZeroCUETime
        m_Minutes = 0
        m_Seconds = 0
        m_Frames = 0
        m_TotalFrames = 0
    End Sub

    '
    ' Parse CUE Time String Format ("MM:SS:FF")
    '
    Public Sub ParseTimeString(ByRef CUETimeString As String)
        ' Error-safe CUE Parsing
        Try
            ' Parse Time String
            If CUETimeString Like "##:##:##" Then      ' Pattern Check
                ' The pattern checks only for two digits per field, so seconds or frames above
                ' their usual range are stored as given. Any other input, or a failed conversion,
                ' resets the time to zero.
                m_TimeString = CUETimeString
                m_Minutes = Left(CUETimeString, 2)
                m_Seconds = Mid(CUETimeString, 4, 2)
                m_Frames = Right(CUETimeString, 2)
                ' For "02:30:10": (2 * 60 + 30) * 75 + 10 = 11260.
                m_TotalFrames = ((m_Minutes * 60) + m_Seconds) * 75 + m_Frames
            Else
                Reset()
            End If
        Catch
            Reset()
        End Try
    End Sub

#Region "Object Constructors"
    '
    ' Default Constructor
    '
    Public Sub New()

        '
        ' Initialization
        '
        Reset()
    End Sub

    '
    ' Copy Constructor
    '
    Public Sub New(ByRef cue As CUETime)

        '
        ' Initialization
        '
        m_Minutes = cue.Minutes
        m_Seconds = cue.Seconds
        m_Frames = cue.Frames
        m_TotalFrames = cue.TotalFrames
        m_TimeString = cue.TimeString
    End Sub

    '
    ' CUE Time String Constructor
    '
    Public Sub New(ByRef CUETimeString As String)

        '
        ' Initialization
        '
        ParseTimeString(CUETimeString)
    End Sub

    '
    ' Fields Constructor
    '
    Public Sub New(ByVal Minutes As Byte, ByVal Seconds As Byte, ByVal Frames As Byte)

        '
        ' Error-safe Initialization
        '
        Try
            ' Set Time Fields
            m_Minutes = Minutes
            m_Seconds = Seconds
            m_Frames = Frames
            ' The Byte fields widen to Integer here, so even 255:255:255 fits. For 1, 2, 3: (60 +
            ' 2) * 75 + 3 = 4653.
            m_TotalFrames = ((m_Minutes * 60) + m_Seconds) * 75 + m_Frames
            ' Minutes above 99 give three digits, which ParseTimeString would not accept back.
            UpdateTimeString()
        Catch
            Reset()
        End Try
    End Sub

    '
    ' Total Frames Constructor
    '
    Public Sub New(ByVal TotalFrames As Integer)

        ' Error-safe CUE Parsing
        Try
            ' Parse Total Frames Number
            m_TotalFrames = TotalFrames
            ' For 11260: 11260 \ 4500 = 2 minutes, remainder 2260, 2260 \ 75 = 30 seconds, 2260
            ' Mod 75 = 10 frames. A negative total, or one that needs 256 minutes or more,
            ' overflows a Byte field and resets the time to zero.
            m_Minutes = TotalFrames \ (60 * 75)
            m_Seconds = (TotalFrames Mod (60 * 75)) \ 75
            m_Frames = (TotalFrames Mod (60 * 75)) Mod 75
            UpdateTimeString()
        Catch
            Reset()
        End Try
    End Sub
#End Region

#Region "Time To Time Relational CUETime Operators"
    '
    ' Relational Operators (CUETime Equality)
    '
    Public Overloads Shared Operator =(ByVal cue As CUETime, ByVal CUETimeString As String) As Boolean
        ' Relational Operators (CUETime Equality)
        Return (StrComp(cue.TimeString, CUETimeString, CompareMethod.Binary) = 0)
    End Operator
    ''' <summary>
    ''' Comparisons with a string look only at TimeString and need an exact ordinal match, so
    ''' "0:00:00" does not equal a zero time.
    ''' </summary>
    Public Overloads Shared Operator <>(ByVal cue As CUETime, ByVal CUETimeString As String) As Boolean
        ' Relational Operators (CUETime Inequality)
        Return (StrComp(cue.TimeString, CUETimeString, CompareMethod.Binary) <> 0)
    End Operator

    '
    ' Relational Operators (Fields Equality)
    '
    Public Overloads Shared Operator =(ByVal cue1 As CUETime, ByVal cue2 As CUETime) As Boolean
        ' Relational Operators (CUETime Equality)
        Return (StrComp(cue1.TimeString, cue2.TimeString, CompareMethod.Binary) = 0 And
                cue1.Minutes = cue2.Minutes And
                cue1.Seconds = cue2.Seconds And
                cue1.Frames = cue2.Frames And
                cue1.TotalFrames = cue2.TotalFrames)
    End Operator
    ''' <summary>
    ''' Equality needs all five members to match, while the ordering operators below use only
    ''' TotalFrames. Two times can therefore be neither less nor greater yet still unequal.
    ''' </summary>
    Public Overloads Shared Operator <>(ByVal cue1 As CUETime, ByVal cue2 As CUETime) As Boolean
        ' Relational Operators (CUETime Inequality)
        Return (StrComp(cue1.TimeString, cue2.TimeString, CompareMethod.Binary) <> 0 Or
                cue1.Minutes <> cue2.Minutes Or
                cue1.Seconds <> cue2.Seconds Or
                cue1.Frames <> cue2.Frames Or
                cue1.TotalFrames <> cue2.TotalFrames)
    End Operator

    '
    ' Relational Operators (CUETime Less Than)
    '
    Public Overloads Shared Operator <(ByVal cue1 As CUETime, ByVal cue2 As CUETime) As Boolean
        ' Relational Operators (CUETime Less Than)
        Return (cue1.TotalFrames < cue2.TotalFrames)
    End Operator

    '
    ' Relational Operators (CUETime Greater Than)
    '
    Public Overloads Shared Operator >(ByVal cue1 As CUETime, ByVal cue2 As CUETime) As Boolean
        ' Relational Operators (CUETime Greater Than)
        Return (cue1.TotalFrames > cue2.TotalFrames)
    End Operator

    '
    ' Relational Operators (CUETime Less Than or Equal To)
    '
    Public Overloads Shared Operator <=(ByVal cue1 As CUETime, ByVal cue2 As CUETime) As Boolean
        ' Relational Operators (CUETime Less Than or Equal To)
        Return (cue1.TotalFrames <= cue2.TotalFrames)
    End Operator

    '
    ' Relational Operators (CUETime Greater Than or Equal To)
    '
    Public Overloads Shared Operator >=(ByVal cue1 As CUETime, ByVal cue2 As CUETime) As Boolean
        ' Relational Operators (CUETime Greater Than or Equal To)
        Return (cue1.TotalFrames >= cue2.TotalFrames)
    End Operator

    '
    ' Substract Two CUETime Values
    '
    Public Overloads Shared Operator -(ByVal cue1 As CUETime, ByVal cue2 As CUETime) As CUETime
        ' If cue2 is later than cue1 the total is negative, so the result resets to 00:00:00.
        Return (New CUETime(cue1.TotalFrames - cue2.TotalFrames))
    End Operator

    '
    ' Add Two CUETime Values
    '
    Public Overloads Shared Operator +(ByVal cue1 As CUETime, ByVal cue2 As CUETime) As CUETime
        ' For 00:01:00 (75 frames) + 00:00:50 (50 frames): 125 frames, giving 00:01:50.
        Return (New CUETime(cue1.TotalFrames + cue2.TotalFrames))
    End Operator
#End Region

#Region "Time Relational Operators (CUETime to Frames)"
    '
    ' Relational Operators ("Less Than")
    '
    Public Shared Operator <(ByVal cue As CUETime, ByVal Frames As Integer) As Boolean
        ' Relational Operators ("Less Than")
        Return (cue.TotalFrames < Frames)
    End Operator

    '
    ' Relational Operators ("Greater Than")
    '
    Public Shared Operator >(ByVal cue As CUETime, ByVal Frames As Integer) As Boolean
        ' Relational Operators ("Greater Than")
        Return (cue.TotalFrames > Frames)
    End Operator

    '
    ' Relational Operators ("Less Than or Equal To")
    '
    Public Shared Operator <=(ByVal cue As CUETime, ByVal Frames As Integer) As Boolean
        ' Relational Operators ("Less Than or Equal To")
        Return (cue.TotalFrames <= Frames)
    End Operator

    '
    ' Relational Operators ("Greater Than or Equal To")
    '
    Public Shared Operator >=(ByVal cue As CUETime, ByVal Frames As Integer) As Boolean
        ' Relational Operators ("Greater Than or Equal To")
        Return (cue.TotalFrames >= Frames)
    End Operator
#End Region

#Region "CUETime Update (Fields to String)"
    '
    ' Update CUETime String from Fields
    '
    Public Sub UpdateTimeString()

        ' Error-safe Updating
        Try

            '
            ' Update TimeString as MM:SS:FF from internal fields
            '   ... or "00:00:00"
            '
            m_TimeString = CStr(m_Minutes).PadLeft(2, "0"c) & ":" &
                           CStr(m_Seconds).PadLeft(2, "0"c) & ":" &
                           CStr(m_Frames).PadLeft(2, "0"c)
        Catch
            m_TimeString = ZeroCUETime
        End Try
    End Sub
#End Region

    '
    ' Properties
    '
    Public Property Minutes() As Byte
        Get
            Minutes = m_Minutes
        End Get
        Set(ByVal Value As Byte)
            ' Setting one field leaves TotalFrames and TimeString unchanged. UpdateTimeString
            ' rebuilds only the string.
            m_Minutes = Value
        End Set
    End Property

    Public Property Seconds() As Byte
        Get
            Seconds = m_Seconds
        End Get
        Set(ByVal Value As Byte)
            m_Seconds = Value
        End Set
    End Property

    Public Property Frames() As Byte
        Get
            Frames = m_Frames
        End Get
        Set(ByVal Value As Byte)
            m_Frames = Value
        End Set
    End Property

    Public Property TimeString() As String
        Get
            TimeString = m_TimeString
        End Get
        Set(ByVal Value As String)
            m_TimeString = Value
        End Set
    End Property

    Public Property TotalFrames() As Integer
        Get
            TotalFrames = m_TotalFrames
        End Get
        Set(ByVal Value As Integer)
            ' Setting TotalFrames does not update the fields or the string, yet arithmetic and
            ' ordering read only this value.
            m_TotalFrames = Value
        End Set
    End Property
End Class
End Namespace

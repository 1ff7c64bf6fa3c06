Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Imports SYTEBEX.MyStr.mStrings

''' <summary>
''' Program-wide constants, registry access by section, message boxes, window dragging and console
''' launching. The registry helpers take their key paths from prms. Until prms is set, reads return
''' the default and writes are dropped.
''' </summary>
Friend Module mPublic
    '==== C O N S T A N T S ==(START)== 
    ' Название программы
    Friend Const MY_APP_NAME As String = "PrineVia Music Manager"

    ' REGISTRY PARAMETERS
    '------------------------------------------------------------------------------
    Friend Const MY_APP_REGPATH As String = "HKEY_CURRENT_USER\Software\PrineVia\" & MY_APP_NAME & "\" & MY_APP_VERSION
    ''' <summary>
    ''' Constant order does not matter in a module, so MY_APP_REGPATH can use this. The version is
    ''' the last path segment, e.g. ending in "\4.0", so a new version reads from a fresh key.
    ''' </summary>
    Friend Const MY_APP_VERSION As String = "4.0"

    ' File extensions
    Friend Const TMP_FILE As String = "tmp"
    ''' <summary>
    ''' Dotted forms are for appending to names, e.g. "song" &amp; TMP_DOT_FILE gives "song.tmp".
    ''' </summary>
    Friend Const TMP_DOT_FILE As String = "." & TMP_FILE
    Friend Const BAK_FILE As String = "bak"
    Friend Const BAK_DOT_FILE As String = "." & BAK_FILE
    Friend Const ALLFILES_MASK As String = "*.*"

    ' Имена разделов в реестр
    Friend Const RS_SETTINGS As String = "\Settings"
    ''' <summary>
    ''' Each section name starts with a backslash so it can be appended to a registry path without
    ''' adding a separator.
    ''' </summary>
    Friend Const RS_HISTORY As String = "\History"
    Friend Const RS_WINDOWS As String = "\Windows"
    Friend Const RS_THEME As String = "\Theme"

    ' Перемещение окна за любую точку.
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    ''' <summary>
    ''' Title-bar hit-test code. Sent with WM_NCLBUTTONDOWN, it makes Windows start moving the
    ''' window as if its caption had been pressed.
    ''' </summary>
    Private Const HTCAPTION As Short = 2
    '==== C O N S T A N T S ==( E N D )== 

    '==== E N U M S ==(START)== 
    Friend Enum RegistrySections
        ''' <summary>
        ''' Values start at 1. Any value outside 1 to 4 reaches Case Else in the registry helpers:
        ''' it asserts in debug builds, reads return the default and writes do nothing.
        ''' </summary>
        REG_SETTINGS = 1
        REG_WINDOWS = 2
        REG_HISTORY = 3
        REG_THEME = 4
    End Enum
    '==== E N U M S ==( E N D )== 

    '==== F U N C T I O N S ==( P R O T O T Y P E S )== 
    ' Перемещение окна за любое его место.
    Private Declare Function SendMessageLong Lib "user32" Alias "SendMessageA" _
    (ByVal hWnd As Int32, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Integer

    ''' <summary>
    ''' Frees the mouse capture taken by the control that got the mouse-down, so the title-bar
    ''' message can start the drag.
    ''' </summary>
    Private Declare Function ReleaseCapture Lib "user32" Alias "ReleaseCapture" () As Integer
    '==== (END) F U N C T I O N S ==( P R O T O T Y P E S )== 

    '==== T Y P E S ==(START)== 
    '==== T Y P E S ==( E N D )== 

    '==== V A R I A B L E S ==(START)== 
    Friend prms As cSettings ' Все общие параметры для старта программы
    '==== V A R I A B L E S ==( E N D )== 

    '==== F U N C T I O N S ==(START)== 
    ''' <summary>Get integer from Registry</summary>
    ''' <param name="iSection">HKEY_CURRENT_USER path</param>
    ''' <param name="sKeyName">Key name</param>
    ''' <param name="iDefValue">Default value when Key is not found</param>
    Friend Function GetRegInt(ByVal iSection As RegistrySections, ByRef sKeyName As String, ByVal iDefValue As Integer) As Integer
        Try
            Select Case iSection
                Case RegistrySections.REG_SETTINGS ' 1
                    ' A missing value name yields iDefValue. A missing key yields Nothing, which
                    ' is replaced by iDefValue too.
                    Return CInt(If(My.Computer.Registry.GetValue(prms.AppRegSettings, sKeyName, iDefValue), iDefValue))
                Case RegistrySections.REG_WINDOWS ' 2
                    Return CInt(If(My.Computer.Registry.GetValue(prms.AppRegWindows, sKeyName, iDefValue), iDefValue))
                Case RegistrySections.REG_HISTORY
                    Return CInt(If(My.Computer.Registry.GetValue(prms.AppRegHistory, sKeyName, iDefValue), iDefValue))
                Case RegistrySections.REG_THEME
                    Return CInt(If(My.Computer.Registry.GetValue(prms.AppRegTheme, sKeyName, iDefValue), iDefValue))
                Case Else
                    Debug.Assert(1 = 0)
                    GetRegInt = iDefValue
            End Select
        Catch
            ' Any failure, such as a stored value that cannot convert to Integer or prms not yet
            ' set, returns the default.
            GetRegInt = iDefValue
        End Try
    End Function

    ''' <summary>Get string from Registry</summary>
    ''' <param name="iSection">HKEY_CURRENT_USER path</param>
    ''' <param name="sKeyName">Key name</param>
    ''' <param name="sDefValue">Default value when Key is not found</param>
    Friend Function GetRegStr(ByVal iSection As RegistrySections, ByRef sKeyName As String, Optional ByVal sDefValue As String = Nothing) As String
        Try
            Select Case iSection
                Case RegistrySections.REG_SETTINGS ' 1
                    ' CStr converts other stored types, e.g. a DWORD 5 is returned as "5".
                    Return CStr(If(My.Computer.Registry.GetValue(prms.AppRegSettings, sKeyName, sDefValue), sDefValue))
                Case RegistrySections.REG_WINDOWS ' 2
                    Return CStr(If(My.Computer.Registry.GetValue(prms.AppRegWindows, sKeyName, sDefValue), sDefValue))
                Case RegistrySections.REG_HISTORY
                    Return CStr(If(My.Computer.Registry.GetValue(prms.AppRegHistory, sKeyName, sDefValue), sDefValue))
                Case RegistrySections.REG_THEME
                    Return CStr(If(My.Computer.Registry.GetValue(prms.AppRegTheme, sKeyName, sDefValue), sDefValue))
                Case Else
                    Debug.Assert(1 = 0)
                    GetRegStr = sDefValue
            End Select
        Catch
            GetRegStr = sDefValue
        End Try
    End Function

    ''' <summary>Get boolean value from Registry</summary>
    ''' <param name="iSection">MY_APP_REGPATH\...</param>
    ''' <param name="sKeyName">Key name</param>
    ''' <param name="bDefValue">Default value when Key is not found</param>
    Friend Function GetRegBool(ByVal iSection As RegistrySections, ByRef sKeyName As String, ByVal bDefValue As Boolean) As Boolean
        Try
            Select Case iSection
                Case RegistrySections.REG_SETTINGS ' 1
                    ' CBool accepts a DWORD, where 0 is False and any other number True, or the
                    ' text "True" or "False" that SetRegBool writes.
                    Return CBool(If(My.Computer.Registry.GetValue(prms.AppRegSettings, sKeyName, bDefValue), bDefValue))
                Case RegistrySections.REG_WINDOWS ' 2
                    Return CBool(If(My.Computer.Registry.GetValue(prms.AppRegWindows, sKeyName, bDefValue), bDefValue))
                Case RegistrySections.REG_HISTORY
                    Return CBool(If(My.Computer.Registry.GetValue(prms.AppRegHistory, sKeyName, bDefValue), bDefValue))
                Case RegistrySections.REG_THEME
                    Return CBool(If(My.Computer.Registry.GetValue(prms.AppRegTheme, sKeyName, bDefValue), bDefValue))
                Case Else
                    Debug.Assert(1 = 0)
                    GetRegBool = bDefValue
            End Select
        Catch
            GetRegBool = bDefValue
        End Try
    End Function

    ''' <summary>Возвращает целое значение из реестра</summary>
    ''' <param name="iSection">Раздел реестра MY_APP_REGPATH\...</param>
    ''' <param name="sKeyName">Имя параметра</param>
    ''' <param name="iDefValue">Значение по умолчанию</param>
    Friend Function GetRegBinInt(ByVal iSection As RegistrySections, ByRef sKeyName As String, ByRef iDefValue As Integer) As Integer
        Dim Bytes() As Byte
        Dim DefBytes() As Byte
        Try
            ' The number is kept as its decimal text in a binary value, encoded with the system
            ' ANSI code page, e.g. 42 is stored as the bytes of "42". The default is encoded the
            ' same way so both paths parse alike.
            DefBytes = System.Text.Encoding.Default.GetBytes(CStr(iDefValue))
            Select Case iSection
                Case RegistrySections.REG_SETTINGS ' 1
                    Bytes = CType(My.Computer.Registry.GetValue(prms.AppRegSettings, sKeyName, DefBytes), Byte())
                    ' A stored value that is not binary fails the cast, and text that is not a
                    ' number makes CInt throw. In both cases the Catch returns iDefValue.
                    Return CInt(System.Text.Encoding.Default.GetString(Bytes))

                Case RegistrySections.REG_WINDOWS ' 2
                    Bytes = CType(My.Computer.Registry.GetValue(prms.AppRegWindows, sKeyName, DefBytes), Byte())
                    Return CInt(System.Text.Encoding.Default.GetString(Bytes))

                Case RegistrySections.REG_HISTORY ' 3
                    Bytes = CType(My.Computer.Registry.GetValue(prms.AppRegHistory, sKeyName, DefBytes), Byte())
                    Return CInt(System.Text.Encoding.Default.GetString(Bytes))

                Case RegistrySections.REG_THEME
                    Bytes = CType(My.Computer.Registry.GetValue(prms.AppRegTheme, sKeyName, DefBytes), Byte())
                    Return CInt(System.Text.Encoding.Default.GetString(Bytes))

                Case Else
                    Debug.Assert(1 = 0)
                    GetRegBinInt = iDefValue
            End Select
        Catch ex As Exception
            GetRegBinInt = iDefValue
        End Try
    End Function

    ''' <summary>Возвращает строку из реестра</summary>
    ''' <param name="iSection">Раздел реестра MY_APP_REGPATH\...</param>
    ''' <param name="sKeyName">Имя параметра</param>
    ''' <param name="DefValue">Значение по умолчанию</param>
    Friend Function GetRegBinStr(ByVal iSection As RegistrySections, ByRef sKeyName As String, ByRef DefValue As String) As String
        Dim Bytes() As Byte
        Dim DefBytes() As Byte
        Try
            ' A Nothing DefValue makes GetBytes throw, so the Catch returns Nothing.
            DefBytes = System.Text.Encoding.Default.GetBytes(DefValue)
            Select Case iSection
                Case RegistrySections.REG_SETTINGS ' 1
                    Bytes = CType(My.Computer.Registry.GetValue(prms.AppRegSettings, sKeyName, DefBytes), Byte())
                    ' Binary data is decoded with the ANSI code page. Any other stored type fails
                    ' the cast and the default is returned.
                    Return System.Text.Encoding.Default.GetString(Bytes)

                Case RegistrySections.REG_WINDOWS ' 2
                    Bytes = CType(My.Computer.Registry.GetValue(prms.AppRegWindows, sKeyName, DefBytes), Byte())
                    Return System.Text.Encoding.Default.GetString(Bytes)

                Case RegistrySections.REG_HISTORY ' 3
                    Bytes = CType(My.Computer.Registry.GetValue(prms.AppRegHistory, sKeyName, DefBytes), Byte())
                    Return System.Text.Encoding.Default.GetString(Bytes)

                Case RegistrySections.REG_THEME
                    Bytes = CType(My.Computer.Registry.GetValue(prms.AppRegTheme, sKeyName, DefBytes), Byte())
                    Return System.Text.Encoding.Default.GetString(Bytes)

                Case Else
                    Debug.Assert(1 = 0)
                    GetRegBinStr = DefValue
            End Select
        Catch ex As Exception
            GetRegBinStr = DefValue
        End Try
    End Function

    ''' <summary>Записывает целое значение в реестр</summary>
    ''' <param name="iSection">Cекции Registry.XXX</param>
    ''' <param name="sKeyName">Имя ключа</param>
    ''' <param name="iValue">Значение</param>
    Friend Sub SetRegInt(ByVal iSection As RegistrySections, ByRef sKeyName As String, ByVal iValue As Integer)
        ' Write failures are ignored and the caller is not told. An unknown section writes
        ' nothing.
        On Error Resume Next
        Select Case iSection
            Case RegistrySections.REG_SETTINGS ' 1
                ' An Integer is stored as a DWORD value. Registry.SetValue creates the key path
                ' when it does not exist.
                My.Computer.Registry.SetValue(prms.AppRegSettings, sKeyName, iValue)
            Case RegistrySections.REG_WINDOWS
                My.Computer.Registry.SetValue(prms.AppRegWindows, sKeyName, iValue)
            Case RegistrySections.REG_HISTORY
                My.Computer.Registry.SetValue(prms.AppRegHistory, sKeyName, iValue)
            Case RegistrySections.REG_THEME
                My.Computer.Registry.SetValue(prms.AppRegTheme, sKeyName, iValue)
            Case Else
        End Select
    End Sub

    ''' <summary>Записывает строку в реестр</summary>
    ''' <param name="iSection">Cекции Registry.XXX</param>
    ''' <param name="sKeyName">Имя ключа</param>
    ''' <param name="sValue">Значение</param>
    Friend Sub SetRegStr(ByVal iSection As RegistrySections, ByRef sKeyName As String, ByVal sValue As String)
        On Error Resume Next
        Select Case iSection
            Case RegistrySections.REG_SETTINGS ' 1
                ' A Nothing sValue makes SetValue throw, so nothing is written.
                My.Computer.Registry.SetValue(prms.AppRegSettings, sKeyName, sValue)
            Case RegistrySections.REG_WINDOWS
                My.Computer.Registry.SetValue(prms.AppRegWindows, sKeyName, sValue)
            Case RegistrySections.REG_HISTORY
                My.Computer.Registry.SetValue(prms.AppRegHistory, sKeyName, sValue)
            Case RegistrySections.REG_THEME
                My.Computer.Registry.SetValue(prms.AppRegTheme, sKeyName, sValue)
            Case Else
        End Select
    End Sub

    ''' <summary>Записывает булево значение в Registry</summary>
    ''' <param name="iSection">Cекции Registry.XXX</param>
    ''' <param name="sKeyName">Имя ключа</param>
    ''' <param name="iValue">Значение</param>
    Friend Sub SetRegBool(ByVal iSection As RegistrySections, ByRef sKeyName As String, ByVal iValue As Boolean)
        On Error Resume Next
        Select Case iSection
            Case RegistrySections.REG_SETTINGS ' 1
                ' A Boolean is not a native registry type, so it is stored as the string "True" or
                ' "False".
                My.Computer.Registry.SetValue(prms.AppRegSettings, sKeyName, iValue)
            Case RegistrySections.REG_WINDOWS
                My.Computer.Registry.SetValue(prms.AppRegWindows, sKeyName, iValue)
            Case RegistrySections.REG_HISTORY
                My.Computer.Registry.SetValue(prms.AppRegHistory, sKeyName, iValue)
            Case RegistrySections.REG_THEME
                My.Computer.Registry.SetValue(prms.AppRegTheme, sKeyName, iValue)
            Case Else
        End Select
    End Sub
#Region "ERROR & MESSAGES"
    ''' <summary>Show ERROR message</summary>
    Friend Sub ErrMsg(ByRef MsgText As String)
        On Error Resume Next
        ' The caption comes from prms.AppName. If prms is not set, the error is ignored and no box
        ' appears.
        MsgBox(MsgText, MsgBoxStyle.Exclamation, prms.AppName)
    End Sub

    ''' <summary>Show information message</summary>
    Friend Sub Msg(ByRef MsgText As String)
        On Error Resume Next
        MsgBox(MsgText, MsgBoxStyle.Information, prms.AppName)
    End Sub

    ''' <summary>Show EXCEPTION message</summary>
    Friend Sub ExMsg(ByRef ex As Exception, Optional ByRef sCallerID As String = Nothing, Optional ByVal bShowMsg As Boolean = True)
        On Error Resume Next
        ' Len treats Nothing as 0, so without a caller ID only the exception text is shown.
        ' Otherwise the ID goes on its own line, e.g. "BrowseForFile: " followed by the message.
        ' With bShowMsg False nothing is shown and the exception is discarded.
        If Len(sCallerID) > 0 Then
            If bShowMsg Then ErrMsg(sCallerID & ": " & vbCrLf & ex.Message)
        Else
            If bShowMsg Then ErrMsg(ex.Message)
        End If
    End Sub

    ''' <summary>Show ERROR message</summary>
    Friend Sub ExMsg(ByRef Msg As String, Optional ByRef sCallerID As String = Nothing, Optional ByVal bShowMsg As Boolean = True)
        ' Same format as the exception overload, but for plain message text.
        On Error Resume Next
        If Len(sCallerID) > 0 Then
            If bShowMsg Then ErrMsg(sCallerID & ": " & vbCrLf & Msg)
        Else
            If bShowMsg Then ErrMsg(Msg)
        End If
    End Sub
#End Region

    ''' <summary>Перемещение окна за любую точку.</summary>
    Friend Sub FakeMouseDownEvent(ByVal hWnd As System.IntPtr)
        'Перемещение окна за любую точку.
        On Error Resume Next
        ' Capture is released first so that the following title-bar message can take over the
        ' mouse and drag the window.
        ReleaseCapture()
        Call SendMessageLong(hWnd.ToInt32(), WM_NCLBUTTONDOWN, HTCAPTION, 0)
    End Sub
#Region "ShellConsoleAppAndGetResults"
    ''' <summary>
    ''' Starts File hidden and returns a reader over its standard output. The caller reads and owns
    ''' the reader. Nothing is returned when the start fails, and that failure is shown to the user.
    ''' </summary>
    Public Function ShellConsoleAppAndGetResults(ByRef File As String, _
    Optional ByRef Arguments As String = Nothing) As IO.StreamReader
        Try
            Dim myProcessStartInfo As New ProcessStartInfo
            myProcessStartInfo.FileName = File
            myProcessStartInfo.Arguments = Arguments
            myProcessStartInfo.CreateNoWindow = True
            myProcessStartInfo.RedirectStandardOutput = True
            ' Redirecting standard output requires UseShellExecute False, so File must be an
            ' executable path, not a document.
            myProcessStartInfo.UseShellExecute = False
            ' Only the output stream is handed back. The process object is released then, and the
            ' stream stays open.
            Dim myProcess As Process = Process.Start(myProcessStartInfo)
            Using myProcess
                Return myProcess.StandardOutput
            End Using
        Catch ex As Exception
            ExMsg(ex, "ShellConsoleAppAndGetResults", True)
            Return Nothing
        End Try
    End Function
#End Region
    '==== (END) F U N C T I O N S ==(START)== 
End Module 'mPublic

' Holds application-wide paths, registry locations and user preferences in one structure. InitApp
' fills the fixed paths from values the caller supplies and builds the registry subkey paths.
' LoadSettings then reads the preferences from the settings subkey. Along the way it calls
' LoadPriorityClass, the MP3 encoder version lookup, the language file loader and the theme
' loader. Because this is a structure, its methods change only the instance they are called on, so
' they must be called on the stored instance rather than on a copy.
Option Explicit On

Friend Structure cSettings
    Private Const RK_BEGINNER_MODE As String = "BeginnerMode"
    Private Const RK_PRIORITY As String = "Priority"
    Private Const RK_USE_RECYCLE_BIN As String = "DeleteToRecycleBin"
    Private Const RK_TRANSLITE_BY_GOST As String = "TransliteByGOST"
    Private Const RK_LNG_FILE As String = "LangFile"
    Private Const RK_LNG_ENABLED As String = "LangFileEn"
    Private Const RK_ALPHA_ENABLED As String = "AlphaEnabled"
    Private Const RK_ALPHA_LEVEL As String = "AlphaLevel"
    Private Const RK_ALPHA_COLOR As String = "AlphaColor"
    Private Const RK_PROXY_ENABLED As String = "Proxy.Enabled"
    Private Const RK_PROXY_SERVER As String = "Proxy.Server"
    Private Const RK_PROXY_PORT As String = "Proxy.Port"
    Friend Const IDLE_PRIORITY_CLASS_NAME As String = "Idle"
    Friend Const NORMAL_PRIORITY_CLASS_NAME As String = "Normal"
    Friend Const HIGH_PRIORITY_CLASS_NAME As String = "High"

    ''' <summary>
    ''' The values equal the Windows idle, normal and high process priority class flags.
    ''' </summary>
    Friend Enum ProcessPriority
        IDLE = &H40
        NORMAL = &H20
        HIGH = &H80
    End Enum

    Friend AppName As String
    Friend AppVersion As String
    Friend AppPath As String
    Friend AppPathSL As String
    Friend AppTempPath As String
    Friend AppTempPathSL As String
    Friend AppRegistryPath As String
    Friend AppRegSettings As String
    Friend AppRegWindows As String
    Friend AppRegHistory As String
    Friend AppRegTheme As String

    Friend DPIFactor As Single
    Friend BeginnerMode As Boolean
    Friend PriorityClass As ProcessPriority
    Friend UseRecycleBin As Boolean
    Friend HelpFile As String
    Friend TransliteByGOST As Boolean
    Friend LAMEVersion As String
    Friend LngFile As String
    Friend EnableLngFile As Boolean
    Friend AlphaEnabled As Boolean
    Friend AlphaLevel As Integer
    Friend AlphaColor As Integer
    Friend UseProxy As Boolean
    Friend ProxyServer As String
    Friend ProxyPort As Integer

    ''' <summary>
    ''' Stores the given paths, with AddSlash filling the SL variants, and creates the temp
    ''' directory when it is absent. It also appends each section name to the registry root to form
    ''' the subkey paths.
    ''' </summary>
    Friend Sub InitApp(ByRef AppName As String, ByRef AppVersion As String, ByRef AppPath As String, _
                           ByRef AppTempPath As String, ByRef AppRegPath As String)
        ' A failing step is skipped and the rest still run, so a failed directory creation still
        ' leaves the registry paths set.
        On Error Resume Next

        Me.AppName = AppName
        Me.AppVersion = AppVersion
        Me.AppPath = AppPath
        Me.AppPathSL = MyStr.mStrings.AddSlash(AppPath)
        Me.AppTempPath = AppTempPath
        Me.AppTempPathSL = MyStr.mStrings.AddSlash(AppTempPath)
        If Not My.Computer.FileSystem.DirectoryExists(AppTempPath) Then _
            My.Computer.FileSystem.CreateDirectory(AppTempPath)
        Me.AppRegistryPath = AppRegPath
        Me.AppRegSettings = AppRegPath & RS_SETTINGS
        Me.AppRegWindows = AppRegPath & RS_WINDOWS
        Me.AppRegHistory = AppRegPath & RS_HISTORY
        Me.AppRegTheme = AppRegPath & RS_THEME

        Dim ACT1 As String = "XXX"
        Dim ACT2 As String = "XXX"
        Dim ACT3 As String = "XXX"
        Dim ACT4 As String = "XXX"
        Dim s1 As String = "Report Control Copyright (c) 2003-2008 Codejock Software"
        Dim s2 As String = "PRODUCT-ID: Codejock.ReportControl.ActiveX.v12.1"
        Dim s3 As String = "VALIDATE-CODE: "
        ' Sets the report control's global license text as three lines joined by CrLf, with the
        ' four activation parts joined by hyphens on the last line.
        Dim ReportPro As New XtremeReportControl.ReportControlGlobalSettingsClass
        With ReportPro
            .License = s1 & vbCrLf & s2 & vbCrLf & s3 & ACT1 & "-" & ACT2 & "-" & ACT3 & "-" & ACT4
        End With

    End Sub

    Friend Sub LoadSettings()
        On Error Resume Next

        ' Falls back to 96 when the value is missing, which gives a factor of 1; an AppliedDPI of
        ' 144 gives 144 / 96 = 1.5.
        DPIFactor = If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Control Panel\Desktop\WindowMetrics", _
                                "AppliedDPI", 96), 96) / 96
        BeginnerMode = GetRegBool(RegistrySections.REG_SETTINGS, RK_BEGINNER_MODE, False)
        UseRecycleBin = GetRegBool(RegistrySections.REG_SETTINGS, RK_USE_RECYCLE_BIN, True)
        TransliteByGOST = GetRegBool(RegistrySections.REG_SETTINGS, RK_TRANSLITE_BY_GOST, True)
        ' Must come after the BeginnerMode read, because beginner mode forces idle priority.
        LoadPriorityClass()
        Audio.mMP3.GetLAMEVersion()
        LngFile = GetRegStr(RegistrySections.REG_SETTINGS, RK_LNG_FILE)
        EnableLngFile = GetRegBool(RegistrySections.REG_SETTINGS, RK_LNG_ENABLED, False)
        ' The language file is loaded only when it is enabled and exists on disk; otherwise the
        ' stored path is kept but not used.
        If EnableLngFile Then
            If My.Computer.FileSystem.FileExists(LngFile) Then GUI.mGUI.LoadLngFile(LngFile)
        End If
        AlphaEnabled = GetRegBool(RegistrySections.REG_SETTINGS, RK_ALPHA_ENABLED, False)
        AlphaLevel = GetRegInt(RegistrySections.REG_SETTINGS, RK_ALPHA_LEVEL, GUI.mGUI.ALPHA_LEVEL_DEFAULT)
        ' Only the upper bound is enforced, so a stored 300 becomes 255 while a negative value is
        ' left as it is.
        If AlphaLevel > 255 Then
            AlphaLevel = 255
        End If
        GUI.mGUI.LoadInterfaceTheme()
        UseProxy = GetRegBool(RegistrySections.REG_SETTINGS, RK_PROXY_ENABLED, False)
        ProxyServer = GetRegStr(RegistrySections.REG_SETTINGS, RK_PROXY_SERVER)
        ProxyPort = GetRegInt(RegistrySections.REG_SETTINGS, RK_PROXY_PORT, 0)
        ' The proxy is switched off unless both a server name and a nonzero port are stored,
        ' whatever the enabled flag says.
        If Len(ProxyServer) = 0 Or ProxyPort = 0 Then UseProxy = False
    End Sub

    Friend Sub SaveSettings()

    End Sub

    ''' <summary>
    ''' Stores the priority in PriorityClass and also returns it. Names are matched
    ''' case-insensitively, so "high" selects HIGH, while a missing, unknown or unreadable value
    ''' yields IDLE.
    ''' </summary>
    Friend Function LoadPriorityClass() As ProcessPriority
        Try
            If BeginnerMode Then
                PriorityClass = ProcessPriority.IDLE
                Return PriorityClass
            End If
            Dim stPriorityClass As String = GetRegStr(RegistrySections.REG_SETTINGS, RK_PRIORITY, Nothing)
            If StrComp(stPriorityClass, IDLE_PRIORITY_CLASS_NAME, CompareMethod.Text) = 0 Then
                PriorityClass = ProcessPriority.IDLE
            ElseIf StrComp(stPriorityClass, NORMAL_PRIORITY_CLASS_NAME, CompareMethod.Text) = 0 Then
                PriorityClass = ProcessPriority.NORMAL
            ElseIf StrComp(stPriorityClass, HIGH_PRIORITY_CLASS_NAME, CompareMethod.Text) = 0 Then
                PriorityClass = ProcessPriority.HIGH
            Else
                PriorityClass = ProcessPriority.IDLE
            End If
        Catch
            PriorityClass = ProcessPriority.IDLE
        End Try
        Return PriorityClass
    End Function

End Structure

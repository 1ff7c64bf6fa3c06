' Acts as the COM entry point. Construction creates one instance of each sub-wrapper, and the
' read-only properties hand those instances out. InitApp runs the startup order: application paths
' go to mPublic.prms first, then language support and the default theme are set up, and saved
' settings load last.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports SYTEBEX.GUI

Namespace Wrappers
<ComClass(cGlobalCOMWrapper.ClassId, cGlobalCOMWrapper.InterfaceId, cGlobalCOMWrapper.EventsId)> _
Public Class cGlobalCOMWrapper

#Region "COM GUIDs"
' These GUIDs provide the COM identity for this class 
' and its COM interfaces. If you change them, existing 
' clients will no longer be able to access the class.
    Public Const ClassId As String = "5ea5486f-608c-427a-a4dd-ec94d4b89f16"
    Public Const InterfaceId As String = "057fe77a-17fd-4172-804d-1d7202102b82"
    Public Const EventsId As String = "be15cd31-f2b2-409c-aec2-72b9646e90e1"
#End Region

    ' Objects to access functions
    Private m_AudioSubs As cAudioSubsCOMWrapper
    Private m_CDSubs As cCDSubsCOMWrapper
    Private m_FileSubs As cFileSubsCOMWrapper
    Private m_InetSubs As cInternetCOMWrapper
    Private m_StringSubs As cStringSubsCOMWrapper

    Sub New()
        m_AudioSubs = New cAudioSubsCOMWrapper
        m_CDSubs = New cCDSubsCOMWrapper
        m_FileSubs = New cFileSubsCOMWrapper
        m_InetSubs = New cInternetCOMWrapper
        ' The proxy is switched off at construction, so the Internet wrapper starts with the proxy
        ' disabled; callers can turn it back on through Inet.EnableProxy.
        m_InetSubs.DisableProxy()
        m_StringSubs = New cStringSubsCOMWrapper
    End Sub

    ''' <summary>
    ''' Each property returns the same instance created in the constructor rather than a new one, so
    ''' every caller holding this object shares those sub-wrappers.
    ''' </summary>
    Public ReadOnly Property Audio() As cAudioSubsCOMWrapper
        Get
            Return m_AudioSubs
        End Get
    End Property

    Public ReadOnly Property CD() As cCDSubsCOMWrapper
        Get
            Return m_CDSubs
        End Get
    End Property

    Public ReadOnly Property Files() As cFileSubsCOMWrapper
        Get
            Return m_FileSubs
        End Get
    End Property

    Public ReadOnly Property Inet() As cInternetCOMWrapper
        Get
            Return m_InetSubs
        End Get
    End Property

    Public ReadOnly Property Strings() As cStringSubsCOMWrapper
        Get
            Return m_StringSubs
        End Get
    End Property

    ' Global funtions
    Public Sub InitApp(ByRef AppName As String, ByRef AppVersion As String, ByRef AppPath As String, ByRef AppTempPath As String, ByRef AppRegPath As String)
        mPublic.prms.InitApp(AppName, AppVersion, AppPath, AppTempPath, AppRegPath)

        mGUI.InitLS()
        mGUI.InitDefaultTheme()

        ' Settings load last, once paths, language support and the default theme are already in
        ' place.
        mPublic.prms.LoadSettings()
    End Sub

    Public Sub InitLS()
        mGUI.InitLS()
    End Sub

    Public Sub LoadLngFile(ByRef LngFilePath As String)
        mGUI.LoadLngFile(LngFilePath)
    End Sub

    Public Sub InitDefaultTheme()
        mGUI.InitDefaultTheme()
    End Sub

    ''' <summary>
    ''' ReloadSettings repeats only the last InitApp step and reuses whatever paths an earlier
    ''' InitApp gave mPublic.prms.
    ''' </summary>
    Public Sub ReloadSettings()
        mPublic.prms.LoadSettings()
    End Sub

    ''' <summary>
    ''' InitApp loads the theme already, through LoadSettings; this reloads the theme alone.
    ''' </summary>
    Public Sub ReloadTheme()
        mGUI.LoadInterfaceTheme()
    End Sub

End Class
End Namespace

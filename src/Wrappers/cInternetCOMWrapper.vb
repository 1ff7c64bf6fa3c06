' Exposes proxy control, URL fetching and protocol error state to COM clients, with each member
' forwarding straight to WEB. This class keeps no fields of its own, so every instance reads and
' changes the same state inside WEB.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Namespace Wrappers
<ComClass(cInternetCOMWrapper.ClassId, cInternetCOMWrapper.InterfaceId, cInternetCOMWrapper.EventsId)> _
Public Class cInternetCOMWrapper

#Region "COM GUIDs"
    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "81994084-bfbd-4340-8120-ead42aeb32e7"
    Public Const InterfaceId As String = "ecc20434-4f4a-45b2-827a-5115a00307da"
    Public Const EventsId As String = "43470d92-7052-428f-8f2a-079ddcc3324c"

#End Region

    Public Sub EnableProxy(ByRef ProxyServer As String, ByVal ProxyPort As Integer)
        SYTEBEX.WEB.EnableProxy(ProxyServer, ProxyPort)
    End Sub

    Public Sub DisableProxy()
        SYTEBEX.WEB.DisableProxy()
    End Sub

    ''' <summary>
    ''' ProtocolError and ProtocolErrorDesc read what WEB has recorded, and ClearError resets it
    ''' through WEB.ErrClear.
    ''' </summary>
    Public ReadOnly Property ProtocolError() As Integer
        Get
            ProtocolError = WEB.ProtocolError
        End Get
    End Property

    Public ReadOnly Property ProtocolErrorDesc() As String
        Get
            ProtocolErrorDesc = WEB.ProtocolErrorDesc
        End Get
    End Property

    Public Sub ClearError()
        WEB.ErrClear()
    End Sub

    ''' <summary>
    ''' BypassProxy defaults to False when the COM caller omits it and is passed to WEB.OpenURL as
    ''' is.
    ''' </summary>
    Public Function OpenURL(ByVal sURL As String, Optional ByVal BypassProxy As Boolean = False) As String
        Return WEB.OpenURL(sURL, BypassProxy)
    End Function

    Public Function TestProxy(ByRef ProxyServer As String, ByVal ProxyPort As Integer) As Boolean
        TestProxy = WEB.TestProxy(ProxyServer, ProxyPort)
    End Function
End Class
End Namespace

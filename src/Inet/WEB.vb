Imports System.Net

''' <summary>
''' HTTP access for the CDDB functions and the host. The proxy and the last protocol error are kept
''' here, for every wrapper alike.
''' </summary>
Friend Module WEB
    Private Const TIMEOUT_MS As Integer = 15000

    Private m_Proxy As WebProxy

    Friend ProtocolError As Integer
    Friend ProtocolErrorDesc As String

    Friend Sub ErrClear()
        ProtocolError = 0
        ProtocolErrorDesc = Nothing
    End Sub

    Friend Sub EnableProxy(ByRef ProxyServer As String, ByVal ProxyPort As Integer)
        m_Proxy = New WebProxy(ProxyServer, ProxyPort)
    End Sub

    Friend Sub DisableProxy()
        m_Proxy = Nothing
    End Sub

    ''' <summary>
    ''' GETs the URL and returns the body, decoded with the charset the server names, else with the
    ''' ANSI code page. On failure it returns Nothing, with the HTTP status (or -1 when there was
    ''' no answer) in ProtocolError and the message in ProtocolErrorDesc.
    ''' </summary>
    Friend Function OpenURL(ByVal sURL As String, ByVal BypassProxy As Boolean) As String
        Try
            Dim oRequest As HttpWebRequest = CType(WebRequest.Create(sURL), HttpWebRequest)
            oRequest.Timeout = TIMEOUT_MS
            oRequest.Proxy = If(BypassProxy, Nothing, m_Proxy)
            Using oResponse As HttpWebResponse = CType(oRequest.GetResponse(), HttpWebResponse)
                Dim oEncoding As Text.Encoding = Text.Encoding.Default
                If Len(oResponse.CharacterSet) > 0 And InStr(1, oResponse.ContentType, "charset", CompareMethod.Text) > 0 Then
                    oEncoding = Text.Encoding.GetEncoding(oResponse.CharacterSet)
                End If
                Using oReader As New IO.StreamReader(oResponse.GetResponseStream(), oEncoding)
                    Return oReader.ReadToEnd()
                End Using
            End Using
        Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
            ProtocolError = CInt(CType(ex.Response, HttpWebResponse).StatusCode)
            ProtocolErrorDesc = ex.Message
            Return Nothing
        Catch ex As Exception
            ProtocolError = -1
            ProtocolErrorDesc = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>True when something accepts connections at the proxy's address.</summary>
    Friend Function TestProxy(ByRef ProxyServer As String, ByVal ProxyPort As Integer) As Boolean
        Try
            Using oClient As New Sockets.TcpClient
                Return oClient.ConnectAsync(ProxyServer, ProxyPort).Wait(TIMEOUT_MS) And oClient.Connected
            End Using
        Catch
            Return False
        End Try
    End Function
End Module

''' <summary>Inet: OpenURL with and without a proxy (Debian's tinyproxy), TestProxy and the error state.</summary>
Public Class InternetTests
    Implements IDisposable

    Private ReadOnly m_Server As New Net.HttpListener
    Private ReadOnly m_URL As String
    ''' <summary>
    ''' The proxy's port is picked when the instance is made, so the config file and each call use
    ''' the same number.
    ''' </summary>
    Private ReadOnly m_ProxyPort As Integer = FreePort()
    Private ReadOnly m_Proxy As Process

    Public Sub New()
        ' A page on this machine that tells whether the request came through a proxy. A proxy is
        ' never used for "localhost", so the page is named by another name of the loopback address in
        ' the hosts file (not the machine's own name, which the framework resolves to its interfaces).
        Dim sHost As String = (From sLine In IO.File.ReadAllLines("/etc/hosts") Let asWords = sLine.Split({" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
                               Where asWords.Length > 1 AndAlso asWords(0).StartsWith("127.")
                               From sName In asWords.Skip(1) Where sName <> "localhost" And sName <> Net.Dns.GetHostName() Select sName).First()
        ' The chosen name must resolve only to loopback addresses, so requests to it stay on this
        ' machine.
        Assert.True(Net.Dns.GetHostAddresses(sHost).All(Function(a) Net.IPAddress.IsLoopback(a)))
        Dim iPort As Integer = FreePort()
        m_URL = "http://" & sHost & ":" & iPort & "/"
        ' HttpListener answers only for the host in its prefix, so every request uses this same
        ' URL.
        m_Server.Prefixes.Add(m_URL)
        m_Server.Start()
        ' A background thread keeps the blocking serve loop from holding the test process open.
        Dim oThread As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        oThread.Start()

        Dim sConf As String = IO.Path.Combine(NewFolder(), "tinyproxy.conf")
        ' Listen and Allow keep the proxy on loopback; it listens on the port picked above.
        IO.File.WriteAllText(sConf, "Port " & m_ProxyPort & vbLf & "Listen 127.0.0.1" & vbLf & "Allow 127.0.0.1" & vbLf & "Timeout 10" & vbLf & "MaxClients 5" & vbLf)
        ' -d keeps tinyproxy in the foreground, so the started process is the proxy itself and
        ' Kill stops it.
        m_Proxy = Process.Start(New ProcessStartInfo("tinyproxy", "-d -c " & sConf) With {.UseShellExecute = False})
        ' Probing until the proxy answers may leave an error behind, so it is cleared and each
        ' test starts from ProtocolError 0.
        Assert.True(PumpUntil(Function() App().Inet.TestProxy("127.0.0.1", m_ProxyPort)))
        App().Inet.ClearError()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The proxy is turned off before it is killed, because every test shares App().
        App().Inet.DisableProxy()
        m_Proxy.Kill()
        m_Server.Stop()
    End Sub

    Private Sub Serve()
        Try
            Do
                ' GetContext blocks; Stop in Dispose makes it throw, and the empty Catch ends the
                ' thread.
                Dim oContext As Net.HttpListenerContext = m_Server.GetContext()
                ' A proxy adds a Via header, so the body says whether the request came through
                ' one; "none" means it came directly.
                Dim sBody As String = "Ёжик via " & If(oContext.Request.Headers("Via"), "none")
                Dim abBody() As Byte
                If oContext.Request.Url.AbsolutePath = "/missing" Then
                    oContext.Response.StatusCode = 404
                    abBody = New Byte() {}
                ElseIf oContext.Request.Url.AbsolutePath = "/ansi" Then
                    oContext.Response.ContentType = "text/plain"
                    ' Code page 1251 is the Windows Cyrillic page, and this response declares no
                    ' charset.
                    abBody = Text.Encoding.GetEncoding(1251).GetBytes(sBody)
                Else
                    oContext.Response.ContentType = "text/plain; charset=utf-8"
                    abBody = Text.Encoding.UTF8.GetBytes(sBody)
                End If
                oContext.Response.OutputStream.Write(abBody, 0, abBody.Length)
                oContext.Response.Close()
            Loop
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub OpenURL_GoesThroughTheProxyUnlessBypassedOrDisabled()
        Dim oInet = App().Inet
        Assert.Equal("Ёжик via none", oInet.OpenURL(m_URL))
        oInet.EnableProxy("127.0.0.1", m_ProxyPort)
        ' Through the proxy, the Via header names tinyproxy.
        Assert.Contains("tinyproxy", oInet.OpenURL(m_URL))
        ' The second argument bypasses the proxy for this call only.
        Assert.Equal("Ёжик via none", oInet.OpenURL(m_URL, True))
        oInet.DisableProxy()
        Assert.Equal("Ёжик via none", oInet.OpenURL(m_URL))
        ' Without a charset the body is read in the ANSI code page.
        Assert.Equal("Ёжик via none", oInet.OpenURL(m_URL & "ansi"))
        Assert.Equal(0, oInet.ProtocolError)
    End Sub

    <Fact>
    Public Sub Errors_LandInProtocolErrorUntilCleared()
        Dim oInet = App().Inet
        ' A 404 yields Nothing and leaves the status code and a description in the error state.
        Assert.Null(oInet.OpenURL(m_URL & "missing"))
        Assert.Equal(404, oInet.ProtocolError)
        Assert.False(String.IsNullOrEmpty(oInet.ProtocolErrorDesc))
        oInet.ClearError()
        Assert.Equal(0, oInet.ProtocolError)
        Assert.Null(oInet.ProtocolErrorDesc)
        ' No server listens on a fresh port, so there is no HTTP status, and -1 is stored instead.
        Assert.Null(oInet.OpenURL("http://localhost:" & FreePort() & "/"))
        Assert.Equal(-1, oInet.ProtocolError)
        Assert.False(oInet.TestProxy("127.0.0.1", FreePort()))
    End Sub
End Class

Imports SYTEBEX.Wrappers


''' <summary>Starts the library the way the host does, once per test run, in its own registry key and temp folder.</summary>
Friend Module Helpers
    Friend ReadOnly RegPath As String = "HKEY_CURRENT_USER\Software\SYTEBEX.Tests\" & Guid.NewGuid().ToString("N")
    Friend ReadOnly TempPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "SYTEBEX.Tests." & Guid.NewGuid().ToString("N"))
    Private m_App As cGlobalCOMWrapper

    ''' <summary>The started library; InitApp runs on the first call.</summary>
    Friend Function App() As cGlobalCOMWrapper
        If m_App Is Nothing Then
            m_App = New cGlobalCOMWrapper
            m_App.InitApp("SYTEBEX Tests", "4.0", AppDomain.CurrentDomain.BaseDirectory, TempPath, RegPath)
        End If
        Return m_App
    End Function

    ''' <summary>A new empty folder under the temp folder.</summary>
    Friend Function NewFolder() As String
        Dim sFolder As String = IO.Path.Combine(TempPath, Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>Windows form of a path, as the host passes it.</summary>
    Friend Function Win(ByVal sPath As String) As String
        Return sPath.Replace("/", "\")
    End Function

    ''' <summary>Runs the message loop until the condition holds or five seconds pass.</summary>
    Friend Function PumpUntil(ByVal Condition As Func(Of Boolean)) As Boolean
        Dim dtEnd As Date = Now.AddSeconds(5)
        Do Until Condition()
            If Now > dtEnd Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>Runs the action on the next tick of the message loop, e.g. inside a modal dialog.</summary>
    Friend Sub OnNextTick(ByVal Action As Action)
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    oTimer.Stop()
                                    Action()
                                End Sub
        oTimer.Start()
    End Sub

    Friend Function FreePort() As Integer
        Dim oListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oListener.Start()
        FreePort = CType(oListener.LocalEndpoint, Net.IPEndPoint).Port
        oListener.Stop()
    End Function
End Module

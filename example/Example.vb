Option Strict Off

''' <summary>
''' Does the host's part: creates the library's COM object by its name, starts it and opens the CUE
''' editor on the .cue file named on the command line.
''' </summary>
Module Example
    <STAThread()> Sub Main(ByVal args() As String)
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: Example.exe FILE.cue")
            Environment.Exit(2)
        End If
        ' The host passes Windows paths.
        Dim sCueFile As String = Replace(IO.Path.GetFullPath(args(0)), "/", "\")
        Dim sAppPath As String = Replace(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c), "/", "\")
        Dim sTempPath As String = Replace(IO.Path.Combine(IO.Path.GetTempPath(), "SYTEBEX"), "/", "\")

        ' COM finds the library from its registration; here it is loaded first, then asked for by name.
        Reflection.Assembly.Load("SYTEBEX")
        Dim oSytebex As Object = CreateObject("SYTEBEX.Wrappers.cGlobalCOMWrapper")
        oSytebex.InitApp(SYTEBEX.mPublic.MY_APP_NAME, SYTEBEX.mPublic.MY_APP_VERSION, sAppPath, sTempPath, SYTEBEX.mPublic.MY_APP_REGPATH)
        Console.WriteLine("EditCUE: " & oSytebex.CD.EditCUE(sCueFile))
    End Sub
End Module

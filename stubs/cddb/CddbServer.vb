Option Strict On

Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' Stand-in for a CDDB server, for the CDDB functions of SYTEBEX: answers /~cddb/cddb.cgi on
''' localhost from a folder of xmcd entries, one file a disc, named by disc id, in a folder a
''' category; the file "sites" lists the servers that "sites" reports. proto=5 answers in
''' ISO-8859-1 with "?" for what it can't carry, proto=6 in UTF-8.
''' Usage: CddbServer.exe PORT [DATA_FOLDER]
''' </summary>
Public Module CddbServer
    Private Const EOL As String = vbCrLf

    Sub Main(ByVal args() As String)
        Dim sData As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cddb"))
        Start(CInt(args(0)), sData)
        Console.WriteLine("CDDB server on http://localhost:" & args(0) & "/~cddb/cddb.cgi, data in " & sData)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts answering on the port; Stop the listener to end.</summary>
    Public Function Start(ByVal Port As Integer, ByVal DataFolder As String) As HttpListener
        Dim oListener As New HttpListener
        oListener.Prefixes.Add("http://localhost:" & Port & "/")
        oListener.Start()
        Dim oThread As New Threading.Thread(Sub() Serve(oListener, DataFolder)) With {.IsBackground = True}
        oThread.Start()
        Return oListener
    End Function

    Private Sub Serve(ByVal oListener As HttpListener, ByVal sData As String)
        Do While oListener.IsListening
            Dim oContext As HttpListenerContext
            Try
                oContext = oListener.GetContext()
            Catch
                Exit Sub
            End Try
            Dim oArgs As Dictionary(Of String, String) = ParseQuery(oContext.Request.Url.Query)
            Dim iProto As Integer = If(oArgs.ContainsKey("proto"), CInt(oArgs("proto")), 1)
            Dim sAnswer As String
            If oContext.Request.Url.AbsolutePath.TrimEnd("/"c) <> "/~cddb/cddb.cgi" Then
                sAnswer = "500 Unrecognized command" & EOL
            Else
                sAnswer = Answer(If(oArgs.ContainsKey("cmd"), oArgs("cmd"), ""), sData)
            End If
            Dim oEncoding As Encoding = If(iProto >= 6, New UTF8Encoding(False), Encoding.GetEncoding("ISO-8859-1", New EncoderReplacementFallback("?"), DecoderFallback.ReplacementFallback))
            Dim abBody() As Byte = oEncoding.GetBytes(sAnswer)
            oContext.Response.ContentType = "text/plain; charset=" & oEncoding.WebName
            oContext.Response.ContentLength64 = abBody.Length
            oContext.Response.OutputStream.Write(abBody, 0, abBody.Length)
            oContext.Response.Close()
        Loop
    End Sub

    Private Function ParseQuery(ByVal sQuery As String) As Dictionary(Of String, String)
        Dim oArgs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each sPair As String In sQuery.TrimStart("?"c).Split("&"c)
            Dim iEq As Integer = sPair.IndexOf("="c)
            If iEq > 0 Then oArgs(sPair.Substring(0, iEq)) = Uri.UnescapeDataString(sPair.Substring(iEq + 1).Replace("+", " ")).Trim()
        Next
        Return oArgs
    End Function

    ''' <summary>The answer to one command, lines ended by CRLF.</summary>
    Friend Function Answer(ByVal sCmd As String, ByVal sData As String) As String
        Dim asWords() As String = sCmd.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim sVerb As String = String.Join(" ", asWords.Take(2)).ToLowerInvariant()
        ' Only sites, cddb query and cddb read are answered here; other CDDB commands that CDDB
        ' servers answer, such as lscat, stat, motd or ver, fall through to 500 Unrecognized
        ' command in this stub.
        If asWords.Length > 0 AndAlso asWords(0).ToLowerInvariant() = "sites" Then
            Dim sSites As String = Path.Combine(sData, "sites")
            If Not File.Exists(sSites) Then Return "401 No site information available." & EOL
            Return "210 OK, site information follows (until terminating `.')" & EOL & ReadLines(sSites) & "." & EOL
        ElseIf sVerb = "cddb query" And asWords.Length >= 3 Then
            ' The query is matched on the disc id alone: the track count, offsets and disc length
            ' that follow it in a cddb query are not read, and a file with that id in any category
            ' counts as a match.
            Dim lMatches As List(Of String) = FindEntries(sData, asWords(2).ToLowerInvariant())
            Select Case lMatches.Count
                Case 0
                    Return "202 No match found" & EOL
                Case 1
                    Return "200 " & MatchLine(lMatches(0)) & EOL
                Case Else
                    Return "211 Found inexact matches, list follows (until terminating `.')" & EOL & _
                        String.Join("", lMatches.Select(Function(s) MatchLine(s) & EOL)) & "." & EOL
            End Select
        ElseIf sVerb = "cddb read" And asWords.Length >= 4 Then
            Dim sCategory As String = asWords(2).ToLowerInvariant()
            Dim sDiscID As String = asWords(3).ToLowerInvariant()
            Dim sEntry As String = Path.Combine(Path.Combine(sData, sCategory), sDiscID)
            If Not File.Exists(sEntry) Then Return "401 " & sCategory & " " & sDiscID & " No such CD entry in database." & EOL
            Return "210 " & sCategory & " " & sDiscID & " CD database entry follows (until terminating `.')" & EOL & ReadLines(sEntry) & "." & EOL
        End If
        Return "500 Unrecognized command" & EOL
    End Function

    ''' <summary>The entry files of the disc id, one a category, in category order.</summary>
    Private Function FindEntries(ByVal sData As String, ByVal sDiscID As String) As List(Of String)
        Dim lEntries As New List(Of String)
        If Not Directory.Exists(sData) Then Return lEntries
        For Each sCategory As String In Directory.GetDirectories(sData).OrderBy(Function(s) s, StringComparer.Ordinal)
            If File.Exists(Path.Combine(sCategory, sDiscID)) Then lEntries.Add(Path.Combine(sCategory, sDiscID))
        Next
        Return lEntries
    End Function

    ''' <summary>"category discid dtitle" of an entry file.</summary>
    Private Function MatchLine(ByVal sEntry As String) As String
        Dim sTitle As String = File.ReadAllLines(sEntry, Encoding.UTF8).Where(Function(s) s.StartsWith("DTITLE=")).Select(Function(s) s.Substring(7)).FirstOrDefault()
        Return Path.GetFileName(Path.GetDirectoryName(sEntry)) & " " & Path.GetFileName(sEntry) & " " & sTitle
    End Function

    Private Function ReadLines(ByVal sFile As String) As String
        Return String.Join("", File.ReadAllLines(sFile, Encoding.UTF8).Select(Function(s) s & EOL))
    End Function
End Module

Imports SYTEBEX.GUI

''' <summary>Start-up, language files, theme and the LAME version.</summary>
Public Class StartupTests

    <Fact>
    Public Sub InitApp_WritesAndLoadsTheDefaultLanguageAndReadsSettings()
        App()
        Dim sDefault As String = IO.Path.Combine(TempPath, "default.lng")
        Assert.True(IO.File.Exists(sDefault))
        ' Under a Russian region the default file is the Russian one.
        Assert.Contains("33306= Исполнитель", IO.File.ReadAllText(sDefault, Text.Encoding.UTF8))
        Assert.Equal("Исполнитель", mGUI.LS(33306))
        Assert.Equal("osmpx.chm", SYTEBEX.mPublic.prms.HelpFile)
        Assert.True(SYTEBEX.mPublic.prms.TransliteByGOST)
        Assert.Equal(1.0!, SYTEBEX.mPublic.prms.DPIFactor)
        ' A stored priority is taken on ReloadSettings, "High" as high.
        Try
            My.Computer.Registry.SetValue(RegPath & "\Settings", "Priority", "High")
            App().ReloadSettings()
            Assert.Equal(cSettings.ProcessPriority.HIGH, SYTEBEX.mPublic.prms.PriorityClass)
        Finally
            My.Computer.Registry.CurrentUser.OpenSubKey(RegPath.Substring(18) & "\Settings", True).DeleteValue("Priority")
            App().ReloadSettings()
        End Try
        Assert.Equal(cSettings.ProcessPriority.IDLE, SYTEBEX.mPublic.prms.PriorityClass)
    End Sub

    <Fact>
    Public Sub LoadLngFile_ReplacesNamedCaptionsAndKeepsTheOthers()
        App()
        Dim sFile As String = IO.Path.Combine(NewFolder(), "test.lng")
        ' With or without a space after "=", quoted or not; an empty value is taken and the load goes on.
        IO.File.WriteAllText(sFile, "; test file (UTF8)" & vbCrLf & "33306=Performer" & vbCrLf & "33307= #" & vbCrLf & "; 33308= Never" & vbCrLf &
                             "33311=" & vbCrLf & "33312=""File""" & vbCrLf, Text.Encoding.UTF8)
        ' A message shown by a failed load is closed, so that the test fails instead of waiting.
        Dim oCloser As New Timer With {.Interval = 50}
        AddHandler oCloser.Tick, Sub() Application.OpenForms.Cast(Of Form)().ToList().ForEach(Sub(f) f.Close())
        Try
            oCloser.Start()
            App().LoadLngFile(sFile)
            oCloser.Stop()
            Assert.Equal("Performer", mGUI.LS(33306))
            Assert.True(String.IsNullOrEmpty(mGUI.LS(33311)))
            Assert.Equal("File", mGUI.LS(33312))
            Assert.Equal("Альбом", mGUI.LS(33307))
            Assert.Equal("Год", mGUI.LS(33308))
            Assert.Equal("CDDB: на сервере cddb.example ничего не найдено", mGUI.LS(33116, "cddb.example"))
        Finally
            App().LoadLngFile(IO.Path.Combine(TempPath, "default.lng"))
        End Try
        Assert.Equal("Исполнитель", mGUI.LS(33306))
    End Sub

    <Fact>
    Public Sub ReloadTheme_GivesTheStoredColourToTheDialogs()
        App()
        Try
            ' COLOR_021 is TEXT, stored as the ANSI text of the OLE colour &HFF (red).
            My.Computer.Registry.SetValue(RegPath & "\Theme", "COLOR_021", Text.Encoding.Default.GetBytes(CStr(&HFF)))
            App().ReloadTheme()
            Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), mGUI.GetColor(mGUI.ColorIDs.TEXT).ToArgb())
            Using frm As New Form, lbl As New Label
                frm.Controls.Add(lbl)
                mGUI.ApplyFormTheme(frm)
                Assert.Equal(Color.Red.ToArgb(), lbl.ForeColor.ToArgb())
                ' BACK has nothing stored, so it keeps the default theme colour.
                Assert.Equal(ColorTranslator.FromOle(&HDAE5CF).ToArgb(), frm.BackColor.ToArgb())
            End Using
        Finally
            My.Computer.Registry.CurrentUser.OpenSubKey(RegPath.Substring(18) & "\Theme", True).DeleteValue("COLOR_021")
            App().ReloadTheme()
        End Try
        Assert.Equal(ColorTranslator.FromOle(&H3A3C59).ToArgb(), mGUI.GetColor(mGUI.ColorIDs.TEXT).ToArgb())
    End Sub

    <Fact>
    Public Sub LAMEVersion_IsTheVersionTheEncoderPrints()
        Dim oProcess As Process = Process.Start(New ProcessStartInfo("lame", "--version") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim sOutput As String = oProcess.StandardOutput.ReadToEnd()
        Assert.False(String.IsNullOrEmpty(App().Audio.LAMEVersion))
        Assert.Contains("version " & App().Audio.LAMEVersion & " ", sOutput)
    End Sub
End Class

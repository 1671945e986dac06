<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests

    <Fact>
    Sub StartShowsTheStaffAndF1SavesTheSettingsForTheNextStart()
        ChangeSettings(Sub(xml) xml.Xml担当Level = 0)
        RunForm(Sub(frm)
                    Assert.Equal("山田 太郎", frm.CntHP.mcntHP_NAME(9))
                    Press(frm, Keys.F1)
                    Assert.True(frm.IsDisposed)
                End Sub)
        ' The staff member's level from the database, saved by the close and read by the next start.
        Assert.Equal(1L, Settings().Xml初期設定.Xml担当者)
        Assert.Equal(5, Settings().Xml初期設定.Xml担当Level)
    End Sub

    <Fact>
    Sub AnUnknownStaffMemberIsShownUnregistered()
        ChangeSettings(Sub(xml) xml.Xml担当者 = 99)
        Try
            RunForm(Sub(frm) Assert.Equal("担当者未登録", frm.CntHP.mcntHP_NAME(9)))
        Finally
            ChangeSettings(Sub(xml) xml.Xml担当者 = 1)
        End Try
    End Sub

    ' The program itself, with settings it can't read, a database it can't reach or no staff number:
    ' it says so and, once the user presses Enter, ends at once, leaving its settings as they were.
    <Theory>
    <InlineData("</cls初期設定>", "")>
    <InlineData("Host=", "Port=1;Host=")>
    <InlineData("<Xml担当者>1<", "<Xml担当者>0<")>
    Sub StartEndsWhenItCannotStart(ByVal strFind As String, ByVal strReplace As String)
        Dim strFile As String = Path.Combine(Application.StartupPath, "初期設定.xml")
        Dim strKeep As String = File.ReadAllText(strFile)
        Dim strSettings As String = strKeep.Replace(strFind, strReplace)
        File.WriteAllText(strFile, strSettings)
        Try
            Using prc As Process = Process.Start(New ProcessStartInfo("mono", Path.Combine(Application.StartupPath, "H8424NE.exe")) With {.UseShellExecute = False})
                Using key As Process = Process.Start("xdotool", "search --sync --onlyvisible --name ^H8424NE$ sleep 1 key Return")
                    Assert.True(key.WaitForExit(60000))
                End Using
                Dim blnEnded As Boolean = prc.WaitForExit(30000)
                If Not blnEnded Then prc.Kill()
                Assert.True(blnEnded)
                Assert.Equal(0, prc.ExitCode)
            End Using
            Assert.Equal(strSettings, File.ReadAllText(strFile))
        Finally
            File.WriteAllText(strFile, strKeep)
        End Try
    End Sub
End Class

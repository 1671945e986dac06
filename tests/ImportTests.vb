''' <summary>
''' Runs the JX import screen end to end against the database. Each test drives the form through
''' RunForm: it queues dialog answers first, then presses F4 to choose a file and F12 to import.
''' Answers must be queued before the key that opens the dialog, because a timer takes them in order
''' while that dialog is modal, and clicks OK when none is left. Afterwards the tests read back
''' SITZM, SITZT, SIPRM and SIPRT, the message box texts, the backup folder and the log to check
''' what the run did.
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' xUnit makes a new instance for each Fact, so these deletes run before every test and no
    ''' earlier rows reach its assertions.
    ''' </summary>
    Public Sub New()
        For Each strTable In {"SITZM", "SITZT", "SIPRM", "SIPRT"}
            Scalar("DELETE FROM " & strTable)
        Next
    End Sub

    ' Slip 101 (type 10, supplier 1001): two known products, one missing, one deleted.
    ' Slip 102 (type 20, supplier 1002): one known product.
    <Fact>
    Sub F12ImportsEachSlipAndMovesTheFileToBackup()
        ' Deleted first so the log checks at the end see only this run's lines.
        Dim strLog As String = Path.Combine(Settings().Xml初期設定.XmlLOG_PATH, Settings().Xml初期設定.XmlLOG)
        File.Delete(strLog)
        RunForm(Sub(frm)
                    Dim strBackup As String = Path.Combine(gstr保存先, "backup")
                    Directory.CreateDirectory(strBackup)
                    ' A backup dated three months and a day back. The run is expected to delete
                    ' it, while the new backup stays.
                    Dim strOld As String = Path.Combine(strBackup, Format(Now.AddMonths(-3).AddDays(-1), "yyyyMMdd") & "_000000_JR_OLD.DAT")
                    File.WriteAllText(strOld, "")
                    ' The time of day down to milliseconds makes a fresh name each run, so
                    ' Assert.Single below matches only this run's backup.
                    Dim strName As String = "JR" & Format(Now, "HHmmssfff") & ".DAT"
                    Dim strFile As String = JxFile(strName, B(101, 10, 1001), D(1, 4900000000011), D(2, 4900000000028), D(3, 4900000000099), D(4, 4900000000035), B(102, 20, 1002), D(1, 4900000000011))
                    ' Queued before F4 so the timer answers the file dialog that F4 opens.
                    Answers.Enqueue(ChooseFile(strFile))
                    Press(frm, Keys.F4)
                    ' Answers the confirmation that F12 shows before importing.
                    Answers.Enqueue(Click("Yes"))
                    Press(frm, Keys.F12)
                    ' The last message box of the run reports that some products were not in the
                    ' master.
                    Assert.Contains("商品マスタが未登録のものがあります。", Messages.Last)
                    Assert.False(File.Exists(strFile))
                    Assert.Single(Directory.GetFiles(strBackup, "*_" & strName))
                    Assert.False(File.Exists(strOld))
                End Sub)
        For Each strTable In {"SITZM", "SIPRM"}
            ' Only the known products of slip 101 are stored, keeping their line numbers 1 and 2.
            ' The products not found and the deleted one leave no row, and the プリメモ table must
            ' match the real one.
            Assert.Equal("101-1 101-2 102-1", Scalar("SELECT STRING_AGG(DENP || '-' || GYO, ' ' ORDER BY DENP, GYO) FROM " & strTable))
        Next
        For Each strTable In {"SITZT", "SIPRT"}
            Assert.Equal("101-999-11 102-999-22", Scalar("SELECT STRING_AGG(DENP || '-' || GYO || '-' || CYOUAI, ' ' ORDER BY DENP) FROM " & strTable))
        Next
        ' Slip 102 holds only the SIRTAX 1 product, so none of slip 101's tax totals may carry over.
        Assert.Equal("0.000 -1206.000 -1206.000", Scalar("SELECT SZEI_TAISYO_D || ' ' || UZEI_TAISYO_D || ' ' || SZEI_TAISYO_K FROM SITZT WHERE DENP = 102"))
        Dim objTAX As New cls共通.mclsTAX
        ' Rounding mode 1 turns 100.5 at 10% into 111 and at 8% into 109, so the two lines must
        ' carry different tax rates.
        Assert.Equal(objTAX.GetPriceWithTax(100.5D, 10, 0, 1), CDec(Scalar("SELECT DKINS FROM SITZM WHERE DENP = 101 AND GYO = 1")))
        Assert.Equal(objTAX.GetPriceWithTax(100.5D, 8, 0, 1), CDec(Scalar("SELECT DKINS FROM SITZM WHERE DENP = 101 AND GYO = 2")))
        ' Type 10 stores KUBN 1 with positive amounts and type 20 stores KUBN 2 with the sign
        ' flipped: 12 × 100.5 = 1206 becomes -1206.
        Assert.Equal("1 12.000 1206.000 | 2 -12.000 -1206.000", Scalar("SELECT STRING_AGG(KUBN || ' ' || KOSU || ' ' || DKEI, ' | ' ORDER BY DENP) FROM SITZM WHERE GYO = 1"))
        Dim strLogText As String = File.ReadAllText(strLog)
        ' Each skipped product's JAN is written to the log.
        Assert.Contains("JAN:4900000000099", strLogText)
        Assert.Contains("JAN:4900000000035", strLogText)
    End Sub

    ''' <summary>
    ''' A file with a header but no detail lines loads nothing. Comparing the whole list checks that
    ''' no confirmation or other box appeared.
    ''' </summary>
    <Fact>
    Sub F12AfterAFileOfHeadersOnlySaysNothingIsLoaded()
        RunForm(Sub(frm)
                    Answers.Enqueue(ChooseFile(JxFile("JX_HEAD.DAT", B(301, 10, 1001))))
                    Press(frm, Keys.F4)
                    Press(frm, Keys.F12)
                    Assert.Equal({"仕入データが読み込まれていません。"}, Messages)
                End Sub)
    End Sub

    <Fact>
    Sub F12CommitsNothingWhenAnInsertFails()
        ' A NOT NULL column that the insert never fills makes the SIPRT insert fail. The Finally
        ' block drops it even when an assertion fails, so later tests see the usual table.
        Scalar("ALTER TABLE SIPRT ADD BROKEN INTEGER NOT NULL")
        Try
            RunForm(Sub(frm)
                        Answers.Enqueue(ChooseFile(JxFile("JX_FAIL.DAT", B(401, 10, 1001), D(1, 4900000000011))))
                        Press(frm, Keys.F4)
                        Answers.Enqueue(Click("Yes"))
                        Press(frm, Keys.F12)
                        Assert.Equal("JX仕入取込処理が異常終了しました。", Messages.Last)
                    End Sub)
        Finally
            Scalar("ALTER TABLE SIPRT DROP COLUMN BROKEN")
        End Try
        ' An empty SITZM shows that the rows inserted before the failure were rolled back, not
        ' committed.
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM SITZM"))
    End Sub

    ' Supplier 9999 is not in the master: that run ends undone, and the next one starts afresh.
    <Fact>
    Sub F12RunsAgainAfterAFailedLookup()
        ' Both runs happen in one form session, so the second must work after the first one fails.
        RunForm(Sub(frm)
                    For Each strFile In {JxFile("JX_NOSIIRE.DAT", B(501, 10, 9999), D(1, 4900000000011)), JxFile("JX_AGAIN.DAT", B(502, 10, 1001), D(1, 4900000000011))}
                        Answers.Enqueue(ChooseFile(strFile))
                        Press(frm, Keys.F4)
                        Answers.Enqueue(Click("Yes"))
                        Press(frm, Keys.F12)
                    Next
                    ' Contains rather than Last, because the second run's messages come after the
                    ' failure message.
                    Assert.Contains("JX仕入取込処理が異常終了しました。", Messages)
                End Sub)
        For Each strTable In {"SITZM", "SITZT", "SIPRM", "SIPRT"}
            ' Only slip 502 in every table: the failed slip 501 left nothing behind, and nothing
            ' from it carried into the second run.
            Assert.Equal("502", Scalar("SELECT STRING_AGG(DISTINCT DENP::TEXT, ' ') FROM " & strTable))
        Next
    End Sub
End Class

''' <summary>
''' Writes JX files of 128-byte B and D records, reads them with F4, and checks the table in
''' gdtbCSV, the header text and F12. A file holding any other record type must leave no table.
''' </summary>
Public Class ReadTests

    <Fact>
    Sub F4ReadsARowPerDetailLineWithItsSlipHeader()
        RunForm(Sub(frm)
                    Answers.Enqueue(ChooseFile(JxFile("JX_READ.DAT", B(101, 10, 1001), D(1, 4900000000011), D(2, 4900000000028), B(102, 20, 1002), D(1, 4900000000011))))
                    Press(frm, Keys.F4)
                    ' Two slips, with two and one detail lines, give three rows.
                    Assert.Equal(3, gdtbCSV.Rows.Count)
                    Dim row As DataRow = gdtbCSV.Rows(2)
                    ' Row 2 is slip 102's only D line. It takes the slip number, type 20, supplier
                    ' 1002 and both dates, widened to eight digits, from its B header.
                    Assert.Equal({"000000102", "00001", "20", "20261201", "20261202", "001002", "01", "4900000000011", "000120", "000010050"},
                                 {"DENP", "TENPO", "DENKUBN", "HDATE", "NDATE", "SIIRE", "GYO", "JAN", "KOSU2", "DKIN"}.Select(Function(col) row(col).ToString()))
                    ' FLAG is 1 only on each slip's first detail row.
                    Assert.Equal({1, 0, 1}, gdtbCSV.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("FLAG"))))
                    Assert.Equal({"B  000000101", "B  000000102"}, frm.txtヘッダ.Lines.Where(Function(l) l <> "").Select(Function(l) l.Substring(0, 12)))
                    Assert.True(frm.CntFP.mcntFPintF_FUNC(12))
                End Sub)
    End Sub

    <Fact>
    Sub F4RejectsAFileWithARecordThatIsNeitherBNorD()
        RunForm(Sub(frm)
                    Answers.Enqueue(ChooseFile(JxFile("JX_BAD.DAT", B(101, 10, 1001), D(1, 4900000000011), "X".PadRight(128))))
                    Press(frm, Keys.F4)
                    Assert.Null(gdtbCSV)
                    Assert.Equal("リストの読込がに失敗しました。", frm.CntFP.mcntFPstrMsg)
                    Press(frm, Keys.F12)
                    Assert.Equal({"仕入データが読み込まれていません。"}, Messages)
                End Sub)
    End Sub
End Class

Public Class ProbeTests
    <Fact>
    Sub Probe()
        Dim path = "/tmp/h8424ne/jx/JRTEST.DAT"
        Dim enc = Text.Encoding.GetEncoding(932)
        Dim rec = Function(s As String) s.PadRight(128)
        File.WriteAllBytes(path, enc.GetBytes(rec("B  000000101    00001    10261201261202001001") & rec("D  014900000000011000100010100001000000010000000150000000010000000000150")))
        Answers.Enqueue(ChooseFile(path))
        RunForm(Sub(frm)
                    Press(frm, Keys.F4)
                    File.WriteAllText("/tmp/probe4.txt", String.Join(vbLf, Messages) & vbLf & If(gdtbCSV Is Nothing, "nothing", gdtbCSV.Rows.Count.ToString()) & vbLf & Application.OpenForms.Count)
                End Sub)
    End Sub
End Class

''' <summary>
''' Checks that F12 stays off until F4 reads a JX file, and that F3 then empties the header text and
''' turns F12 off again.
''' </summary>
Public Class KeyTests

    <Fact>
    Sub F12IsOffUntilF4AndF3ClearsTheScreen()
        RunForm(Sub(frm)
                    ' F12 before any read raises nothing: run, it would fail on the missing table.
                    Press(frm, Keys.F12)
                    ' The queued answer picks this file when F4 opens its file choice.
                    Answers.Enqueue(ChooseFile(JxFile("JX_KEY.DAT", B(201, 10, 1001), D(1, 4900000000011))))
                    Press(frm, Keys.F4)
                    Assert.True(frm.CntFP.mcntFPintF_FUNC(12))
                    Assert.NotEqual("", frm.txtヘッダ.Text)
                    Press(frm, Keys.F3)
                    Assert.Equal("", frm.txtヘッダ.Text)
                    Assert.False(frm.CntFP.mcntFPintF_FUNC(12))
                    Press(frm, Keys.F12)
                    Assert.Empty(Messages)
                End Sub)
    End Sub
End Class

Imports Oracle.DataAccess.Client

''' <summary>
''' The program's settings, its database and JX files, as the tests set them up and read them back.
''' </summary>
Friend Module TestData
    Friend ReadOnly Enc As Text.Encoding = Text.Encoding.GetEncoding(932)

    ' The settings beside the program, as its start reads them.
    Friend Function Settings() As clsCommDB.mclsCommDB
        Dim objDB As New clsCommDB.mclsCommDB With {.mstrPATH = Application.StartupPath}
        Assert.True(objDB.pfc共通開始(Nothing))
        Return objDB
    End Function

    Friend Sub ChangeSettings(ByVal change As Action(Of clsCommDB.cls初期設定))
        Dim objDB = Settings()
        change(objDB.Xml初期設定)
        objDB.psb共通終了()
    End Sub

    Friend Function Scalar(ByVal strSQL As String) As Object
        Dim objDB = Settings()
        Assert.True(objDB.pfcDBOpen())
        Try
            Using cmd As New OracleCommand(strSQL, objDB.mcnnMate)
                Return cmd.ExecuteScalar()
            End Using
        Finally
            objDB.mcnnMate.Close()
        End Try
    End Function

    ' A slip header: slip number, slip type, supplier (store 1, ordered 2026-12-01, delivered 2026-12-02).
    Friend Function B(ByVal denp As Integer, ByVal kubun As Integer, ByVal siire As Integer) As String
        Return Record("B  " & denp.ToString("000000000") & Space(4) & "00001" & Space(4) & kubun.ToString("00") & "261201261202" & siire.ToString("000000") & "ＪＸ商事")
    End Function

    ' A detail line: 12.0 units at cost 100.50 and price 150.
    Friend Function D(ByVal gyo As Integer, ByVal jan As Long) As String
        Return Record("D  " & gyo.ToString("00") & jan.ToString("0000000000000") & "00010010" & "01" & "000120" & "000010050" & "0000150" & "0000001206" & "0000001800")
    End Function

    Private Function Record(ByVal str As String) As String
        Return str & Space(128 - Enc.GetByteCount(str))
    End Function

    ' Writes the records, with no line breaks, as a JX file in the program's JX folder.
    Friend Function JxFile(ByVal strName As String, ParamArray records() As String) As String
        Dim strPath As String = Path.Combine(gstr保存先, strName)
        File.WriteAllBytes(strPath, Enc.GetBytes(String.Concat(records)))
        Return strPath
    End Function
End Module

Imports System.IO
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

Namespace clsCommDB

    ''' <summary>
    ''' 初期設定ファイル(初期設定.xml)の内容
    ''' </summary>
    Public Class cls初期設定
        Public Xml会社 As Integer
        Public Xml店舗 As Integer
        Public Xml名称 As String
        Public Xml端末 As Integer
        Public Xml端末名称 As String
        Public Xml担当者 As Long
        Public Xml複数起動 As Integer
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As Integer
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As Integer
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As Integer
        Public Xml担当Level As Integer
        Public XmlメンテMode As Integer
        Public Xml実行チェック As Boolean
        Public XmlSuperPassWord As Integer
        Public XmlPrintNo As Integer
        Public Xml検索 As Integer
        Public Xml処理店舗 As Integer
    End Class

    ''' <summary>
    ''' 共通DB操作: 初期設定の読み書き、データベース接続、日付と連番の取得、ログ出力
    ''' </summary>
    Public Class mclsCommDB
        Private Const mstr設定ファイル As String = "初期設定.xml"
        Private ReadOnly mxml As New XmlSerializer(GetType(cls初期設定))

        ''' <summary>
        ''' Base folder that pfc共通開始 and psb共通終了 combine with the settings file name, so it must be
        ''' set before either one is called.
        ''' </summary>
        Public mstrPATH As String
        ''' <summary>
        ''' Holds defaults (zero or Nothing) until pfc共通開始 succeeds. A failed read leaves those
        ''' defaults in place, and psb共通終了 would then write them back to the file.
        ''' </summary>
        Public Xml初期設定 As New cls初期設定
        ''' <summary>
        ''' Nothing until pfcDBOpen runs. Every query method here uses this connection, so pfcDBOpen
        ''' must come first.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mintSirtzSEQ_888 As Integer
        Public mintSirtzSEQ_999 As Integer

        ' 初期設定ファイルを読み込む。読めなければ False
        Public Function pfc共通開始(ByVal objForm As Form) As Boolean
            ' Any exception, whether the file is missing or the XML is malformed, gives False and
            ' leaves Xml初期設定 unchanged.
            Try
                Using sr As New StreamReader(Path.Combine(mstrPATH, mstr設定ファイル))
                    ' XmlSerializer reads each public field of cls初期設定 from the XML element of the
                    ' same name. If a field is renamed, an existing file's value for it falls back
                    ' to the default.
                    Xml初期設定 = mxml.Deserialize(sr)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ' 初期設定の接続文字列でデータベースを開く。開けなければ False
        Public Function pfcDBOpen() As Boolean
            Try
                ' The field is assigned before Open, so when Open fails it still refers to the
                ' connection that could not be opened.
                mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ' データベースの現在日時を mintSYSDATE(yyyyMMdd) と mintSYSDATE_Time(HHmmss) へ
        Public Function pfcGetSysdate() As Integer
            ' Date and time are taken from the database server in one query, not from the local
            ' clock that psbログ出力 uses.
            Using cmd As New OracleCommand("SELECT TO_CHAR(CURRENT_TIMESTAMP, 'YYYYMMDD') AS SDATE, TO_CHAR(CURRENT_TIMESTAMP, 'HH24MISS') AS STIME FROM DUAL", mcnnMate)
                Using rdr = cmd.ExecuteReader()
                    rdr.Read()
                    ' The text is converted to Integer implicitly, so leading zeros of the time
                    ' are lost: 093005 becomes 93005.
                    mintSYSDATE = rdr("SDATE")
                    mintSYSDATE_Time = rdr("STIME")
                End Using
            End Using
            Return mintSYSDATE
        End Function

        Public Function pfcGetSirtzSEQ_888() As Integer
            ' The value is both kept in the field and returned. On failure both hold -1.
            mintSirtzSEQ_888 = fnc連番("SIRTZSEQ_888")
            Return mintSirtzSEQ_888
        End Function

        Public Function pfcGetSirtzSEQ_999() As Integer
            mintSirtzSEQ_999 = fnc連番("SIRTZSEQ_999")
            Return mintSirtzSEQ_999
        End Function

        ' シーケンスの次の値。取得できなければ -1
        Private Function fnc連番(ByVal strSEQ As String) As Integer
            Try
                Using cmd As New OracleCommand("SELECT " & strSEQ & ".NEXTVAL FROM DUAL", mcnnMate)
                    ' The Object from ExecuteScalar is converted to Integer implicitly. Any
                    ' exception, such as an unknown sequence name or a closed connection, turns
                    ' into -1.
                    Return cmd.ExecuteScalar()
                End Using
            Catch ex As Exception
                Return -1
            End Try
        End Function

        ' ログフォルダのログファイルへ日時付きで1行追記する
        Public Sub psbログ出力(ByVal strMsg As String)
            ' CreateDirectory does nothing when the folder already exists, so it is safe to call
            ' before every write.
            Directory.CreateDirectory(Xml初期設定.XmlLOG_PATH)
            ' The time stamp comes from the local clock. Exceptions from the write are not caught
            ' and reach the caller.
            File.AppendAllText(Path.Combine(Xml初期設定.XmlLOG_PATH, Xml初期設定.XmlLOG), Format(Now, "yyyy/MM/dd HH:mm:ss ") & strMsg & vbCrLf)
        End Sub

        ' 初期設定を初期設定ファイルへ書き戻す
        Public Sub psb共通終了()
            ' Overwrites the whole file with the current object, including any values changed
            ' during the run. Errors are not caught.
            Using sw As New StreamWriter(Path.Combine(mstrPATH, mstr設定ファイル))
                mxml.Serialize(sw, Xml初期設定)
            End Using
        End Sub
    End Class
End Namespace

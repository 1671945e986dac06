Imports Oracle.DataAccess.Client

Namespace clsTANTO

    ''' <summary>
    ''' 担当者マスタ(TANTO)
    ''' </summary>
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' Key fields that the caller sets before calling fncTANTO_Check.
        ''' </summary>
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mstrTANTO_Name As String
        Public mintPassWord As Integer
        Public mintLevel As Integer

        ' 担当者が登録されていれば名前、パスワード、レベルを取得して True
        Public Function fncTANTO_Check() As Boolean
            Using cmd As New OracleCommand("SELECT NAME, PASSWD, TLEVEL FROM TANTO WHERE KAISYA = :KAISYA AND CD = :CD", mcnnMate)
                cmd.Parameters.Add("KAISYA", mintKAISYA)
                cmd.Parameters.Add("CD", mlngCD)
                Using rdr = cmd.ExecuteReader()
                    ' An unknown employee gives False, but name, password and level still hold the
                    ' values from the previous successful check.
                    If Not rdr.Read() Then Return False
                    mstrTANTO_Name = rdr("NAME")
                    ' An Integer, as is mFrmPassWord.mintPassWord, so the two can be compared
                    ' directly.
                    mintPassWord = rdr("PASSWD")
                    mintLevel = rdr("TLEVEL")
                End Using
            End Using
            Return True
        End Function
    End Class
End Namespace

Imports Oracle.DataAccess.Client

Namespace clsSYSTM

    ''' <summary>
    ''' The caller sets mintKAISYA. fncシステム_get fills HASU and SIDENGYO.
    ''' </summary>
    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHASU As Integer
        Public mintSIDENGYO As Integer
    End Structure

    ''' <summary>
    ''' システムマスタ(SYSTM)
    ''' </summary>
    Public Class mclsSYSTM
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            ReDim mudtSYSTM(0)
        End Sub

        ' mudtSYSTM(0).mintKAISYA の会社のシステム設定を取得する
        Public Function fncシステム_get() As Boolean
            ' One row per company is expected. The first row read is the one used.
            Using cmd As New OracleCommand("SELECT HASU, SIDENGYO FROM SYSTM WHERE KAISYA = :KAISYA", mcnnMate)
                cmd.Parameters.Add("KAISYA", mudtSYSTM(0).mintKAISYA)
                Using rdr = cmd.ExecuteReader()
                    ' An unknown company gives False with HASU and SIDENGYO unchanged.
                    If Not rdr.Read() Then Return False
                    mudtSYSTM(0).mintHASU = rdr("HASU")
                    mudtSYSTM(0).mintSIDENGYO = rdr("SIDENGYO")
                End Using
            End Using
            Return True
        End Function
    End Class
End Namespace

Imports Oracle.DataAccess.Client

Namespace clsSIIRE

    ''' <summary>
    ''' The caller sets mintKAISYA and mintCD. fnc仕入先_get fills mintCYOUAI and mintHAHOU.
    ''' </summary>
    Public Structure udtSIIRE
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mintCYOUAI As Integer
        Public mintHAHOU As Integer
    End Structure

    ''' <summary>
    ''' 仕入先マスタ(SIIRE)
    ''' </summary>
    Public Class mclsSIIRE
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSIIRE(0) As udtSIIRE

        Public Sub sub_Clear_All()
            ' ReDim without Preserve makes a fresh zeroed element, so the keys are cleared as well
            ' as the results.
            ReDim mudtSIIRE(0)
        End Sub

        ' mudtSIIRE(0) の会社と仕入先コードの帳合と支払方法を取得する
        Public Function fnc仕入先_get() As Boolean
            Using cmd As New OracleCommand("SELECT CYOUAI, HAHOU FROM SIIRE WHERE KAISYA = :KAISYA AND CD = :CD", mcnnMate)
                cmd.Parameters.Add("KAISYA", mudtSIIRE(0).mintKAISYA)
                cmd.Parameters.Add("CD", mudtSIIRE(0).mintCD)
                Using rdr = cmd.ExecuteReader()
                    ' When no supplier matches, the result is False and CYOUAI and HAHOU keep
                    ' whatever they held before.
                    If Not rdr.Read() Then Return False
                    ' A NULL column arrives as DBNull, and its conversion to Integer throws
                    ' instead of giving 0.
                    mudtSIIRE(0).mintCYOUAI = rdr("CYOUAI")
                    mudtSIIRE(0).mintHAHOU = rdr("HAHOU")
                End Using
            End Using
            Return True
        End Function
    End Class
End Namespace

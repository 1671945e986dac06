Imports Oracle.DataAccess.Client

Namespace clsSNAME

    ''' <summary>
    ''' The caller sets KAISYA, MAIN and SUB as the key. fncその他名_get fills NM2.
    ''' </summary>
    Public Structure udtSNAME
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mstrNM2 As String
    End Structure

    ''' <summary>
    ''' その他名マスタ(SNAME)
    ''' </summary>
    Public Class mclsSNAME
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSNAME(0) As udtSNAME

        Public Sub subその他名_Clear_All()
            ' Replaces the element with a new empty one, clearing the key fields as well as NM2.
            ReDim mudtSNAME(0)
        End Sub

        ' mudtSNAME(0) の会社、主番号、副番号の名称を取得する
        Public Function fncその他名_get() As Boolean
            Using cmd As New OracleCommand("SELECT NM2 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB", mcnnMate)
                cmd.Parameters.Add("KAISYA", mudtSNAME(0).mintKAISYA)
                cmd.Parameters.Add("MAIN", mudtSNAME(0).mintMAIN)
                cmd.Parameters.Add("SUB", mudtSNAME(0).mlngSUB)
                Using rdr = cmd.ExecuteReader()
                    ' No matching row gives False, and mstrNM2 keeps its previous value.
                    If Not rdr.Read() Then Return False
                    ' A NULL NM2 arrives as DBNull, whose conversion to String throws.
                    mudtSNAME(0).mstrNM2 = rdr("NM2")
                End Using
            End Using
            Return True
        End Function
    End Class
End Namespace

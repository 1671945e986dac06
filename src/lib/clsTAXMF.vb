Imports Oracle.DataAccess.Client

Namespace clsTAXMF

    Public Structure TaxInfo
        ' 税率(%)
        Public RITU As Decimal
    End Structure

    ''' <summary>
    ''' 税率マスタ(TAXMF): 税番号ごとの適用開始日と税率
    ''' </summary>
    Public Class mclsTAXMF
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ' 税番号の、日付(yyyyMMdd)時点で適用されている税率。開始日がその日以前で最も新しいもの
        Public Function GetTaxInfo(ByVal intTAXNO As Integer, ByVal intDATE As Integer) As TaxInfo
            ' Starts zeroed, so a tax number with no row on or before the date gives RITU 0.
            Dim uTaxInfo As TaxInfo
            ' Descending start dates put the latest applicable row first. With starts 100 at 5%
            ' and 200 at 8%, date 150 gives 5 and date 250 gives 8.
            Using cmd As New OracleCommand("SELECT RITU FROM TAXMF WHERE TAXNO = :TAXNO AND SDATE <= :SDATE ORDER BY SDATE DESC", mcnnMate)
                cmd.Parameters.Add("TAXNO", intTAXNO)
                cmd.Parameters.Add("SDATE", intDATE)
                Using rdr = cmd.ExecuteReader()
                    If rdr.Read() Then uTaxInfo.RITU = rdr("RITU")
                End Using
            End Using
            Return uTaxInfo
        End Function
    End Class
End Namespace

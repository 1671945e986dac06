Imports Oracle.DataAccess.Client

Namespace clsSSYOHN

    ''' <summary>
    ''' 店舗商品マスタ: この処理では接続を受け取るだけ
    ''' </summary>
    Public Class mclsSSYOHN
        ''' <summary>
        ''' Only these two fields; this class has no methods.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

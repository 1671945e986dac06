Imports Oracle.DataAccess.Client

Namespace clsSYOHN

    ''' <summary>
    ''' The caller sets KAISYA, TENPO and CD as the key. Every other field is filled by fnc商品_get.
    ''' </summary>
    Public Structure udtSYOHN
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        ''' <summary>
        ''' Long because a 13-digit JAN such as 4900000000011 is beyond Integer's 2147483647.
        ''' </summary>
        Public mlngCD As Long
        Public mintDELDATE As Integer
        Public mintMAKER As Integer
        Public mintBUMON As Integer
        Public mintITAK As Integer
        Public mintSIRTAX As Integer
        Public mintURITAX As Integer
        Public mstrHINBAN As String
        Public mintCOLONO As Integer
        Public mintSIZENO As Integer
        Public mintKISETU As Integer
        Public mstrCOLOR As String
        Public mstrSSIZE As String
        ' 売上の税番号
        Public EffectiveTaxNo1 As Integer
        ' 仕入の税番号。商品に仕入の税番号がなければ売上の税番号
        Public EffectiveTaxNoD As Integer
    End Structure

    ''' <summary>
    ''' 商品マスタ(SYOHN)
    ''' </summary>
    Public Class mclsSYOHN
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYOHN(0) As udtSYOHN

        Public Sub sub商品_Clear_All()
            ReDim mudtSYOHN(0)
        End Sub

        ' mudtSYOHN(0) の会社、店舗、JANコードの商品を取得する
        Public Function fnc商品_get() As Boolean
            ' COALESCE makes the fallback in SQL: with TAXNO_D NULL and TAXNO1 2, the column
            ' TAXNO_D reads 2. DELDATE is only returned, so deleted products are still found.
            Using cmd As New OracleCommand("SELECT DELDATE, MAKER, BUMON, ITAK, SIRTAX, URITAX, HINBAN, COLONO, SIZENO, KISETU, COLOR, SSIZE, TAXNO1, COALESCE(TAXNO_D, TAXNO1) AS TAXNO_D FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD", mcnnMate)
                ' With on an array element of a structure works on the element in place, so the
                ' assignments below update mudtSYOHN(0) itself.
                With mudtSYOHN(0)
                    cmd.Parameters.Add("KAISYA", .mintKAISYA)
                    cmd.Parameters.Add("TENPO", .mintTENPO)
                    cmd.Parameters.Add("CD", .mlngCD)
                    Using rdr = cmd.ExecuteReader()
                        ' No row gives False and leaves the earlier values of every result field
                        ' in place. Using still disposes the reader and the command.
                        If Not rdr.Read() Then Return False
                        .mintDELDATE = rdr("DELDATE")
                        .mintMAKER = rdr("MAKER")
                        .mintBUMON = rdr("BUMON")
                        .mintITAK = rdr("ITAK")
                        .mintSIRTAX = rdr("SIRTAX")
                        .mintURITAX = rdr("URITAX")
                        .mstrHINBAN = rdr("HINBAN")
                        .mintCOLONO = rdr("COLONO")
                        .mintSIZENO = rdr("SIZENO")
                        .mintKISETU = rdr("KISETU")
                        .mstrCOLOR = rdr("COLOR")
                        .mstrSSIZE = rdr("SSIZE")
                        .EffectiveTaxNo1 = rdr("TAXNO1")
                        ' Any other NULL column, such as HINBAN or COLOR, arrives as DBNull and
                        ' throws on conversion.
                        .EffectiveTaxNoD = rdr("TAXNO_D")
                    End Using
                End With
            End Using
            Return True
        End Function
    End Class
End Namespace

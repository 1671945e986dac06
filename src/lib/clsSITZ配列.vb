Imports System.Reflection
Imports Oracle.DataAccess.Client

Namespace clsSITZ配列

    ''' <summary>
    ''' 仕入データの配列: Mm は仕入明細(SITZM, プリメモ SIPRM)、Tm は仕入伝票合計(SITZT, プリメモ SIPRT)。
    ''' 配列ひとつがテーブルの列ひとつで、列名は配列名から Mm/Tm と型(int, lng, dec, str)を除いたもの。
    ''' </summary>
    Public Class mclsSITZ配列
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mtrnOracle As OracleTransaction
        ' 次の登録で書き込む件数(添字 0 ～ gintMax - 1)
        Public gintMax As Integer

        '仕入明細
        Public MmintPRSEQ(), MmintPRMODE(), MmintPRTYPE(), MmintKAISYA(), MmintSDATE(), MmintTENPO(), _
            MmintKUBN(), MmintMKUBN(), MmintSIIRE(), MmintSEQ(), MmintDDATE(), MmintDENP(), _
            MmintGYO(), MmintBGYO(), MmintMAKER(), MmintBUMON(), MmintTOKUBAI(), MmintHAHOU(), _
            MmintITAK(), MmintTAXKUBN(), MmintZKOSIN(), MmintSETDATE(), MmintHENDATE(), MmintDELDATE(), _
            MmintKOSDATE(), MmintKOSTIME(), MmintTNMTNO(), MmintCOLONO(), MmintSIZENO(), MmintKISETU(), _
            MmintNDATE(), MmintHSDATE(), MmintHDENP(), MmintHGYO(), MmintMGYO(), MmintCYOUAI(), _
            MmintSIZEPAT(), MmintMPOS(), MmintNFLAG(), MmintWDKIN(), MmintSENDFLAG(), MmintCLASS(), _
            MmintHINBAN_N(), MmintCOLOR_N(), MmintTEIKA(), MmintTAXNO(), MmintTAXNO_D() As Integer
        Public MmlngTANTO(), MmlngJAN() As Long
        Public MmdecKOSU(), MmdecDKIN(), MmdecDKINS(), MmdecDKINN(), MmdecUKIN(), MmdecUKINS(), _
            MmdecUKINN(), MmdecDKEI(), MmdecDKEIS(), MmdecDKEIN(), MmdecUKEI(), MmdecUKEIS(), _
            MmdecUKEIN(), MmdecKKEI(), MmdecKKEIS(), MmdecKKEIN(), MmdecPKEIN(), MmdecNKOSU(), _
            MmdecNODKIN(), MmdecNODKINS(), MmdecNNDKIN(), MmdecNNDKINS(), MmdecNRITU(), MmdecNOUKIN(), _
            MmdecNOUKINS(), MmdecNNUKIN(), MmdecNNUKINS(), MmdecNRITUU(), MmdecTAXRATE(), MmdecTAXRATE_D() As Decimal
        Public MmstrPGMID(), MmstrHINBAN(), MmstrCOLOR(), MmstrSSIZE() As String

        '仕入伝票合計
        Public TmintPRSEQ(), TmintPRMODE(), TmintKAISYA(), TmintSDATE(), TmintTENPO(), TmintKUBN(), _
            TmintSIIRE(), TmintSEQ(), TmintDDATE(), TmintDENP(), TmintGYO(), TmintITAK(), _
            TmintTEDATE(), TmintSETDATE(), TmintHENDATE(), TmintDELDATE(), TmintKOSDATE(), TmintKOSTIME(), _
            TmintTNMTNO(), TmintDENPR(), TmintCYOUAI(), TmintEXCODE(), TmintEXDATE(), TmintNDATE(), _
            TmintODATE(), TmintSENDFLAG() As Integer
        ''' <summary>
        ''' The Tm fields are handled the same way: TmlngTEGATA gives column TEGATA in both SITZT
        ''' and SIPRT, so a new Tm field needs that column in both tables.
        ''' </summary>
        Public TmlngTANTO(), TmlngTEGATA(), TmlngZAN() As Long
        Public TmdecKOSU(), TmdecDKEI(), TmdecDKEIS(), TmdecDKEIN(), TmdecUKEI(), TmdecUKEIS(), _
            TmdecUKEIN(), TmdecSZEI_TAISYO_D(), TmdecSZEI_TAISYO_U(), TmdecUZEI_TAISYO_D(), TmdecUZEI_TAISYO_U(), TmdecHZEI_TAISYO_D(), _
            TmdecHZEI_TAISYO_U(), TmdecNEBIKI(), TmdecSORYO(), TmdecTAXKIN(), TmdecSKEI(), TmdecTESURYO(), _
            TmdecTKKEI(), TmdecTKKEIS(), TmdecTKKEIN(), TmdecSZEI_TAISYO_K(), TmdecTPKEIN(), TmdecTAXKKIN(), _
            TmdecEXRATE() As Decimal
        Public TmstrMEMO(), TmstrPGMID() As String

        Public Sub SubSITZM_配列_Clear()
            sub配列_Clear("Mm")
        End Sub

        Public Sub SubSITZT_配列_Clear()
            sub配列_Clear("Tm")
        End Sub

        Public Sub SubSITZM_配列_ReDim(ByVal intMAX As Integer)
            sub配列_ReDim("Mm", intMAX)
        End Sub

        Public Sub SubSITZT_配列_ReDim(ByVal intMAX As Integer)
            sub配列_ReDim("Tm", intMAX)
        End Sub

        Public Function FncSITZM_InSert配列() As Boolean
            Return fnc配列_Insert("SITZM", "Mm")
        End Function

        Public Function FncSITZT_InSert配列() As Boolean
            Return fnc配列_Insert("SITZT", "Tm")
        End Function

        Public Function FncSIPRM_Insert配列() As Boolean
            Return fnc配列_Insert("SIPRM", "Mm")
        End Function

        Public Function FncSIPRT_Insert配列() As Boolean
            Return fnc配列_Insert("SIPRT", "Tm")
        End Function

        Private Function fnc配列(ByVal strHEAD As String) As FieldInfo()
            ' Matches by prefix over the public fields. mcnnMate, mobjcommDB, mtrnOracle and
            ' gintMax are not selected, because the comparison is case-sensitive and their names
            ' do not start with Mm or Tm.
            Return Me.GetType().GetFields().Where(Function(fld) fld.Name.StartsWith(strHEAD)).ToArray()
        End Function

        Private Sub sub配列_Clear(ByVal strHEAD As String)
            For Each fld In fnc配列(strHEAD)
                ' After this, an insert with gintMax above 0 fails on the Nothing arrays, and
                ' fnc配列_Insert returns False.
                fld.SetValue(Me, Nothing)
            Next
        End Sub

        ' 上限 intMAX に作り直す。値は残し、縮めると末尾が落ちる
        Private Sub sub配列_ReDim(ByVal strHEAD As String, ByVal intMAX As Integer)
            For Each fld In fnc配列(strHEAD)
                ' Works like ReDim Preserve, but over every matching field through reflection.
                Dim arrOld As Array = fld.GetValue(Me)
                Dim arrNew As Array = Array.CreateInstance(fld.FieldType.GetElementType(), intMAX + 1)
                ' Old values up to the shorter length are copied and new slots hold defaults (0 or
                ' Nothing). Shrinking a 3-element array with ReDim(1) keeps elements 0 and 1.
                If arrOld IsNot Nothing Then Array.Copy(arrOld, arrNew, Math.Min(arrOld.Length, arrNew.Length))
                fld.SetValue(Me, arrNew)
            Next
        End Sub

        ' 添字 0 ～ gintMax - 1 を1件1行でテーブルへ登録する(mtrnOracle のトランザクション内)。
        ' データベースのエラーは False
        Private Function fnc配列_Insert(ByVal strTABLE As String, ByVal strHEAD As String) As Boolean
            Dim fldS() As FieldInfo = fnc配列(strHEAD)
            ' Columns and values come from the same fldS array, so their order matches whatever
            ' order GetFields returns.
            Dim strCOL() As String = fldS.Select(Function(fld) fld.Name.Substring(5)).ToArray()
            ' Gives "INSERT INTO SITZM (PRSEQ, PRMODE, ...) VALUES (:PRSEQ, :PRMODE, ...)", one
            ' bind name per column.
            Dim strSQL As String = "INSERT INTO " & strTABLE & " (" & String.Join(", ", strCOL) & ") VALUES (:" & String.Join(", :", strCOL) & ")"
            Try
                ' One command per row. When gintMax is 0 nothing is written and the result is
                ' True.
                For intI = 0 To gintMax - 1
                    Using cmd As New OracleCommand(strSQL, mcnnMate)
                        For intC = 0 To fldS.Length - 1
                            ' Element intI of each array, so every array must have at least
                            ' gintMax elements. A shorter or Nothing array throws and the result
                            ' is False.
                            cmd.Parameters.Add(strCOL(intC), CType(fldS(intC).GetValue(Me), Array).GetValue(intI))
                        Next
                        ' When a later row fails, the rows already executed stay in place until
                        ' the caller commits or rolls back.
                        cmd.ExecuteNonQuery()
                    End Using
                Next
                Return True
            Catch ex As Exception
                ' The exception is discarded; the caller sees only False.
                Return False
            End Try
        End Function
    End Class
End Namespace

''' <summary>
''' Holds program-wide state as Public module fields, so every form and routine in the project reads
''' and writes the same single copy. Each helper object is created with New when the module is first
''' used, then shared by all callers rather than built per use. The remaining fields have no
''' initializer, so numbers start at 0, the Boolean at False, and strings and the DataTable at
''' Nothing until other code assigns them.
''' </summary>
Module ModH8403NE_Main

    '編集履歴　2020.05.18 税1/10反映
    Public gstrName As String = "WELVOLOR_MATE"
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string operations on it work before any
    ''' value is assigned.
    ''' </summary>
    Public gstrVER As String = ""
    Public gstrPGMID As String = "H8424NE"

    '-------------------------------------
    ' 処理のクラスを定義
    '-------------------------------------
    Public gobjCommDB As New clsCommDB.mclsCommDB    'DB操作用 最新のものにする。
    Public gobjTanto As New clsTANTO.mclsTANTO  '2017.06.19 担当者マスタにて
    Public gobjPassWord As New cls共通.mFrmPassWord
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjSSyohn As New clsSSYOHN.mclsSSYOHN
    Public gobjSITZ As New clsSITZ配列.mclsSITZ配列
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjTaxmf As New clsTAXMF.mclsTAXMF
    Public gobjSNAME As New clsSNAME.mclsSNAME
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    '-------------------------------------
    ' Modureの変数を定義       2019.04.28    2020.06.08
    '-------------------------------------
    Public gintIni会社 As Integer                   'Mod          2019.02.1　追加 Ver.4.5.0
    Public gintIni店舗 As Integer                   '2018.02.28
    Public gstrIni名称 As String                    '2018.02.28
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String                '2016.09.27
    Public glngIni担当者 As Long                     '2018.04.26
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer   '2018.02.28
    ''' <summary>
    ''' Starts as Nothing, so a table must be assigned before its rows or columns are read.
    ''' </summary>
    Public gdtbCSV As DataTable
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    '-------------------------------------
    ' Shareの変数を定義
    '-------------------------------------
    Public gint端数処理 As Integer
    Public gintMAX伝票行 As Integer
    Public gstr保存先 As String
End Module

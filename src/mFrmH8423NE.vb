' Imports a fixed-length supplier purchase file into the purchase tables through a single form.
' Load opens the shared database connection, copies the XML settings into module globals and reads
' the rounding mode and the backup folder from two masters. Shown builds the header and
' function-key bar and checks the staff code. F4 asks for a file and parses its 128-byte B (slip
' header) and D (line) records into the shared table gdtbCSV, after which F12 is enabled. F12
' turns that table into detail and slip-total arrays on gobjSITZ, inserts them inside a
' transaction begun on gobjSITZ's connection, moves the file into a backup folder and then commits
' or rolls back.
Option Strict Off
Option Explicit On
Imports Oracle.DataAccess.Client

Public Class mFrmH8423NE
    '----------------------------------------------------------------------------------------
    Dim Fkey(24) As Boolean
    ''' <summary>
    ''' When True, subTANTO_Get skips the staff lookup. It is reset to False at the end of that
    ''' method and again by sub画面初期化.
    ''' </summary>
    Dim mblnChk_Cancel As Boolean '前画面へ戻ります true  通常は false
    ''' <summary>
    ''' Set True at the start of each staff lookup and cleared only by subTANTO_OK, so it stays True
    ''' after an unknown code or a wrong password.
    ''' </summary>
    Dim mblnERR_On As Boolean '入力エラー発生中

    Dim mconCONTROL As New Control
    '----------------------------------------------------------------------------------------
    '   定数
    '----------------------------------------------------------------------------------------
    Private Const F終了 As Integer = 1
    ''' <summary>
    ''' These key numbers, like F終了 above, are the values CntFP raises in cntFkey_Down and also the
    ''' indexes into Fkey. KeyDown maps F1 to F24 onto 1 to 24, so F3 is 3 and F12 is 12.
    ''' </summary>
    Private Const F中止 As Integer = 3
    Private Const F読込 As Integer = 4
    Private Const F実行 As Integer = 12
    Private Const F担当 As Integer = 13
    Private Const F設定 As Integer = 17
    '----------------------------------------------------------------------------------------
    '   変数
    ' トランザクション
    Private mtrnOracle As OracleTransaction
    ''' <summary>
    ''' Path of the file picked by F4. subCSV読込処理 writes it through its ByRef parameter, and F12
    ''' passes it on to sub実行処理, which copies that file to backup and deletes it.
    ''' </summary>
    Private strFileName As String = ""
    Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Entry point that runs the form on an STA thread, which the OpenFileDialog opened by F4
    ''' requires.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main()
        Application.Run(New mFrmH8423NE)
    End Sub

    ''' <summary>
    ''' Writes the current staff code, its level and the last CSV write path back into the XML
    ''' settings object before psb共通終了 runs. The connection is closed and the shared objects are
    ''' released only after that call has run.
    ''' </summary>
    Private Sub mFrmH8423NE_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' Format with ####0 turns the numeric code into a plain digit string: 123 gives "123" and
        ' 0 gives "0".
        gobjCommDB.Xml初期設定.Xml担当者 = Format(ModH8403NE_Main.glngIni担当者, "####0")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(ModH8403NE_Main.gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = ModH8403NE_Main.gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()
        gobjCommDB.mcnnMate.Close()
        gobjCommDB = Nothing
        gobjTanto = Nothing
        gobjPassWord = Nothing

    End Sub

    ''' <summary>
    ''' Prepares the shared database objects and settings before the form is shown. pfcDBOpen
    ''' follows pfc共通開始, the helper objects receive the connection only after it opens, and the
    ''' company code is read from the XML settings before the two master lookups that are keyed on
    ''' it.
    ''' </summary>
    Private Sub mFrmH8423NE_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Version text that the Shown handler puts into header slot 2.
        ModH8403NE_Main.gstrVER = "Ver " & Me.ProductVersion

        '最大化・最小化ボタンを表示しない
        Me.ControlBox = False
        'コントロールボックスは　[×]だけ有効とする
        Me.Text = " "
        '   サイズ変更バーを表示しない
        Me.SizeGripStyle = SizeGripStyle.Hide
        '   フォームのサイズは変更できない
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D

        'アプリケーション　パス取得
        ModH8403NE_Main.gstrAPL_PATH = Application.StartupPath
        ' gobjCommDB gets the startup folder before pfc共通開始 is called.
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' End stops the process at once, so nothing below runs when start-up or the database
        ' connection fails.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        'DB接続
        If gobjCommDB.pfcDBOpen() = False Then
            MsgBox("データベースに接続できませんでした。強制終了いたします。")
            End
        End If
        ' The helper objects share this one connection and the same gobjCommDB, so their master
        ' reads and the later inserts all go through the same OracleConnection.
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB

        ' Captures the database date and time as the run's start stamp. mintSYSDATE is also the
        ' date that sub実行処理 later uses to pick tax rates.
        gobjCommDB.pfcGetSysdate()
        ModH8403NE_Main.gintSTART_Date = gobjCommDB.mintSYSDATE
        ModH8403NE_Main.gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        gobjSystm.mobjcommDB = gobjCommDB
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate

        ' Copies every XML setting into module globals. The staff code and level copied here are
        ' the values that FormClosed writes back.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル   '20200217追加
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗

        ' Clears the system-master buffer and keys slot 0 by company before the fetch, which reads
        ' its result into that same slot.
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社

        ' The rounding mode gint端数処理 chooses truncate, round half away from zero or ceiling when
        ' sub実行処理 computes line amounts. The maximum number of slip lines falls back to 100 when
        ' the master holds zero or less.
        If gobjSystm.fncシステム_get() = True Then
            gint端数処理 = gobjSystm.mudtSYSTM(0).mintHASU
            gintMAX伝票行 = 100
            ' For example, SIDENGYO 0 leaves the limit at 100, while SIDENGYO 40 sets it to 40.
            If 0 < gobjSystm.mudtSYSTM(0).mintSIDENGYO Then
                gintMAX伝票行 = gobjSystm.mudtSYSTM(0).mintSIDENGYO
            End If
        Else
            MsgBox("システム設定の取得に失敗しました。")
            ' Unlike End, Application.Exit returns to the caller, so the other-name lookup below
            ' still runs.
            Application.Exit()
        End If

        ' Other-name master entry main 381, sub 1, for the company supplies in NM2 the folder used
        ' as the file dialog's start folder and as the root of the backup folder.
        gobjSNAME.subその他名_Clear_All()
        gobjSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        gobjSNAME.mudtSNAME(0).mintMAIN = 381
        gobjSNAME.mudtSNAME(0).mlngSUB = 1
        If gobjSNAME.fncその他名_get() = True Then
            gstr保存先 = gobjSNAME.mudtSNAME(0).mstrNM2

        Else
            MsgBox("その他名マスタの取得に失敗しました。")
            Application.Exit()
        End If


    End Sub

    ''' <summary>
    ''' Builds the header and function bar, then verifies the staff code taken from the XML
    ''' settings. Fkey is filled from the bar's state here, so sub画面初期化 and subFkey_Function later
    ''' start from this layout. F12 starts disabled and stays so until a file has been read.
    ''' </summary>
    Private Sub mFrmH8423NE_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CntHP.mcntHP_Init()
        CntFP.mcntFP_Init()

        ' Header slots 0 to 8 hold the title, program ID and version, followed by label/value
        ' pairs for store, terminal and staff. mcntHP_Disp redraws them.
        CntHP.mcntHP_NAME(0) = "ＪＸ仕入データ取込処理"
        CntHP.mcntHP_NAME(1) = gstrPGMID
        CntHP.mcntHP_NAME(2) = gstrVER
        CntHP.mcntHP_NAME(3) = "店舗番号:"
        CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")

        CntHP.mcntHP_NAME(5) = "端末番号:"
        CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
        CntHP.mcntHP_NAME(7) = "担当者:"
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
        CntHP.mcntHP_Disp()

        ' Slot 0 is set True together with the keys. F1, F3 and F4 start enabled and F12 starts
        ' disabled.
        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = Color.Black

        'F3:中止
        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red

        CntFP.mcntFPintF_FUNC(F読込) = True
        CntFP.mcntFPstrL_NAME(F読込) = "F4"
        CntFP.mcntFPstrB_NAME(F読込) = "読込"
        CntFP.mcntFPcolBColor(F読込) = Color.LightPink
        CntFP.mcntFPcolFColor(F読込) = Color.Blue

        CntFP.mcntFPintF_FUNC(F実行) = False
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen

        ' Takes a snapshot of the bar's enable flags. From here on, Fkey is the source that
        ' subFkey_Function copies back onto the bar.
        Dim int As Integer
        For int = 1 To 24
            Fkey(int) = CntFP.mcntFPintF_FUNC(int)
        Next
        '----------------------------------------------------------------------------------------
        '   初期値の設定
        '----------------------------------------------------------------------------------------
        CntFP.cntsubFP_Disp(1)
        ' sub画面初期化 clears the header text box, empties the message and progress bar, and
        ' re-applies Fkey with F12 switched off.
        Call sub画面初期化()
        mblnChk_Cancel = False

        ' Passing False skips the password prompt, so a registered staff code is accepted as it
        ' is. On success, subTANTO_OK refills header slots 8 and 9 and the staff level.
        Call subTANTO_Get(False)
        ' Slot 8 is rewritten from glngIni担当者, which subTANTO_OK updates only on a successful
        ' lookup. For example, a code of 0 from the settings ends the program below.
        CntHP.mcntHP_NAME(8) = (Format(glngIni担当者, "####0"))
        If CLng(CntHP.mcntHP_NAME(8)) <= 0 Then
            ' Nothing on this screen changes the staff number, so it ends here as Load does.
            MsgBox("担当者が設定されていません。強制終了いたします。")
            End
        End If

        CntHP.mcntHP_Disp()


    End Sub

    ''' <summary>
    ''' Copies Fkey slots 1 to 24 onto the function bar and redraws it with display mode 1, the same
    ''' mode Shown uses for its first draw.
    ''' </summary>
    Private Sub subFkey_Function()
        Dim int As Integer ' シーケンス
        For int = 1 To 24
            CntFP.mcntFPintF_FUNC(int) = Fkey(int)
        Next int
        CntFP.cntsubFP_Disp(1)
    End Sub

    ''' <summary>
    ''' Returns the screen to its pre-read state and is used both at start and by F3. It does not
    ''' clear gdtbCSV, so a table read earlier stays loaded, but F12 is switched off until F4 runs
    ''' again.
    ''' </summary>
    Private Sub sub画面初期化()
        Fkey(F終了) = True
        Fkey(F実行) = False
        txtヘッダ.Text = ""
        Call subFkey_Function()
        With CntFP
            ' In this file, mode 5 redraws the message text set just before it, and mode 6 redraws
            ' the progress-bar values set just before it.
            .mcntFPstrMsg = ""
            .cntsubFP_Disp(5)
            .mcntFPintPbar(0) = 0
            .mcntFPintPbar(1) = 0
            .cntsubFP_Disp(6)
            .Refresh()
        End With
        mblnChk_Cancel = False
    End Sub

    Private Sub mFrmH8423NE_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Keys.F1 is 112, so subtracting 111 gives the key number: F1 gives 1, F12 (123) gives 12
        ' and F24 (135) gives 24, matching the F constants.
        If e.KeyCode >= System.Windows.Forms.Keys.F1 And e.KeyCode <= System.Windows.Forms.Keys.F24 Then
            'ファンクション　キー　サーチ
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        End If
    End Sub

    Private Sub mFrmH8423NE_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' The function key has already been acted on in KeyDown, so each key-up is simply marked
        ' handled.
        e.Handled = True
    End Sub

    Private Sub CntFP_cntFkey_Mouse(e As Boolean, intI As Integer) Handles CntFP.cntFkey_Mouse

    End Sub

    ''' <summary>
    ''' Dispatches the key number that the bar raises. F4 enables F12 whatever subCSV読込処理 returns,
    ''' even after a cancelled dialog, which is why sub実行処理 checks that gdtbCSV holds rows. F12 is
    ''' switched off again after every run, whether it succeeded or failed.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(e As Integer) Handles CntFP.cntFkey_Down
        Select Case e

            Case F終了
                Call Me.Close()
            Case F中止
                Call sub画面初期化()
            Case F読込
                ' strFileName is passed ByRef, so the picked path lands in the form field that F12
                ' then uses.
                Call subCSV読込処理(strFileName)
                Fkey(F実行) = True
                Call subFkey_Function()
            Case F実行
                Call sub実行処理(strFileName)
                Fkey(F実行) = False
                Call subFkey_Function()
        End Select
        e = 0 'ファンクションキー
    End Sub

    ''' <summary>
    ''' Looks up the staff code shown in header slot 8 for the configured company. With blnCheck
    ''' True, a staff member whose stored password is non-zero must type the same password in
    ''' gobjPassWord's dialog. With False, as Shown calls it, no password is asked for. For an
    ''' unregistered code, slot 9 shows a notice and glngIni担当者 keeps its value.
    ''' </summary>
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)

        Dim lngTANTO As Long
        mblnERR_On = True
        If mblnChk_Cancel = False Then
            ' CLng needs slot 8 to hold digits. Shown fills that slot with Format(..., "####0")
            ' before calling this method.
            lngTANTO = CLng(CntHP.mcntHP_NAME(8))
            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngTANTO
            If gobjTanto.fncTANTO_Check() = True Then
                If blnCheck = False Then
                    Call subTANTO_OK(lngTANTO)
                Else
                    ' A stored password of 0 skips the dialog and the code is accepted directly.
                    If gobjTanto.mintPassWord = 0 Then
                        Call subTANTO_OK(lngTANTO)
                    Else
                        gobjPassWord.ShowDialog()
                        ' The entered password must equal the stored one. Otherwise mblnERR_On
                        ' stays True and slot 8 keeps the typed code.
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then

                            Call subTANTO_OK(lngTANTO)
                        Else
                            'パスワード　チェック
                            MsgBox("パスワードが違います。担当者入力できません")
                            mblnERR_On = True
                        End If
                    End If
                End If
            Else
                ' Slot 9 normally shows the staff name. Here it shows the not-registered text
                ' instead.
                CntHP.mcntHP_NAME(9) = "担当者未登録"
                mblnERR_On = True
            End If
        End If
        CntHP.mcntHP_Disp()
        ' mblnChk_Cancel is cleared after every call so that the next lookup runs.
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' Applies an accepted staff code. Header slot 8 gets the zero-padded code (42 becomes "00042")
    ''' and slot 9 the name, while the globals get the code and level that FormClosed later saves.
    ''' In this file it is the only place that clears mblnERR_On.
    ''' </summary>
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)
        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name

        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False
    End Sub

    ''' <summary>
    ''' Turns the rows in gdtbCSV into detail (Mm) and slip-total (Tm) arrays on gobjSITZ and
    ''' inserts them in one transaction. Rows are walked in file order. Each change of slip number,
    ''' and the last row, closes a slip by writing the totals accumulated from its detail rows, and
    ''' a fresh pair of sequence numbers is then fetched for the next slip. bool確定OK starts True,
    ''' and any failed lookup, sequence fetch or insert sets it False, which decides between Commit
    ''' and Rollback at the end.
    ''' </summary>
    Private Sub sub実行処理(ByVal strFileName As String)

        Dim bool確定OK As Boolean = True
        Dim objTAX As cls共通.mclsTAX
        Dim Result As System.Windows.Forms.DialogResult
        Dim int伝票No As Integer = 0
        Dim int税区分 As Integer
        Dim intHenkanKubun As Integer

        ' All masters are read through the same gobjCommDB connection on which the transaction is
        ' opened below.
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate

        gobjSITZ.mobjcommDB = gobjCommDB
        gobjSITZ.mcnnMate = gobjCommDB.mcnnMate

        gobjTaxmf.mobjcommDB = gobjCommDB
        gobjTaxmf.mcnnMate = gobjCommDB.mcnnMate


        gobjSSyohn.mobjcommDB = gobjCommDB
        gobjSSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mobjcommDB = gobjCommDB
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate


        '20200217　追加
        objTAX = New cls共通.mclsTAX()

        '表示データの確認
        If gdtbCSV Is Nothing OrElse gdtbCSV.Rows.Count = 0 Then
            MsgBox("仕入データが読み込まれていません。")
            Exit Sub
        End If

        ' The guard above covers F12 pressed without a successful read, because F4 enables F12
        ' even when the read fails. This question lets the user back out before any transaction
        ' exists.
        Result = MessageBox.Show("実行します。よろしいですか？",
                                 "確認",
                                 System.Windows.Forms.MessageBoxButtons.YesNo)


        If Result = System.Windows.Forms.DialogResult.No Then

            Exit Sub
        End If
        ' The transaction starts only after the confirmation, so the early exits above leave
        ' nothing open. The normal path below then ends in Commit or Rollback.
        gobjCommDB.psbログ出力("仕入データ取込開始    --> ")
        'トランザクチョン設定
        gobjSITZ.mtrnOracle = gobjSITZ.mcnnMate.BeginTransaction()
        ' int主エラーキー indexes the Mm detail arrays and int明細エラーキー indexes the Tm slip-total arrays.
        ' Both start at -1 and are incremented before use, so the first entry written to each is
        ' slot 0.
        Dim int主エラーキー As Integer
        int主エラーキー = -1
        Dim int明細エラーキー As Integer
        int明細エラーキー = -1
        Dim int行 As Integer = 0
        ' These dec variables accumulate the current slip's totals from its detail rows and are
        ' zeroed after each slip total is written. The _500 and _800 pairs gather lines whose
        ' purchase tax class is 1 and 2, and the unsuffixed pair gathers class 0.
        Dim dec仕入個数 As Decimal = 0
        Dim dec仕入個数期間 As Decimal = 0
        Dim dec課税対象金額_500 As Decimal = 0
        Dim dec課税対象金額_800 As Decimal = 0
        Dim dec課税対象金額 As Decimal = 0
        Dim dec課税対象金額期間 As Decimal = 0
        Dim dec期間計数 As Decimal = 0
        Dim dec仕入金額 As Decimal = 0
        Dim dec仕入金額期間 As Decimal = 0
        Dim dec消費税_500 As Decimal = 0
        Dim dec消費税_800 As Decimal = 0
        Dim dec消費税 As Decimal = 0
        Dim dec消費税期間 As Decimal = 0
        Dim intErrorFlag As Integer = 0
        ' int店舗, int相手先, int処理日 and int変換区分 hold the previous row's header values, set at the end
        ' of each row. A slip total written on a change of slip number therefore describes the
        ' slip just finished.
        Dim int店舗 As Integer = 0
        Dim int相手先 As Integer = 0
        Dim int処理日 As Integer = 0
        Dim int変換区分 As Integer = 0
        Dim intCountd As Integer = 0
        Dim intCounts As Integer = 0
        Dim int伝票数 As Integer = 0
        Dim int日付 As Integer = 0
        Dim strMessage As String = ""
        Dim uTaxInfo As clsTAXMF.TaxInfo
        Dim uTaxInfoD As clsTAXMF.TaxInfo
        Dim strFilePath As String '読込ファイル(フルパス)
        Dim intFile As Integer

        '処理中件数設定
        With CntFP
            ' The bar's maximum is the last row index because the loop below reports intCountd,
            ' which ends at Rows.Count - 1.
            .mcntFPintPbar(0) = gdtbCSV.Rows.Count - 1
            .mcntFPintPbar(1) = 0
            .cntsubFP_Disp(6)
            .mcntFPstrMsg = "仕入データ作成中・・・・"
            .cntsubFP_Disp(5)
            ' 画面'再表示
            .Refresh()
        End With

        '仕入データ作成
        For intCountd = 0 To gdtbCSV.Rows.Count - 1
            '登録データ数の確認
            If gdtbCSV.Rows(intCountd).Item("FLAG") = 1 Then
                ' FLAG is 1 only on the first line of each slip, so int伝票数 counts slips while
                ' intCounts counts every line. For example, two slips of 3 and 2 lines give 2 and
                ' 5.
                int伝票数 += 1
                intCounts += 1

            Else
                intCounts += 1

            End If

        Next

        '商品マスタ照会定時用
        If intCounts > 0 Then
            ' Both array sets are cleared and then sized from the counts above before any slot is
            ' written. The detail set can shrink later when a product is missing.
            With gobjSITZ
                .SubSITZT_配列_Clear()
                .SubSITZM_配列_Clear()
            End With

            With gobjSITZ

                .SubSITZT_配列_ReDim(int伝票数)
                .SubSITZM_配列_ReDim(intCounts)


            End With

            '連番取得

            If gobjCommDB.pfcGetSirtzSEQ_888() < 0 Then

                ' A negative result from either sequence fetch marks a failure. The pair fetched
                ' here serves the first slip's lines and that slip's total.
                bool確定OK = False
            End If
            If gobjCommDB.pfcGetSirtzSEQ_999() < 0 Then

                bool確定OK = False
            End If
            If bool確定OK = True Then

                'データ作成
                int伝票No = gdtbCSV.Rows(0).Item("DENP")
                ' int伝票No starts at the first row's slip number, so the first row does not close
                ' an empty slip.
                For intCountd = 0 To gdtbCSV.Rows.Count - 1

                    int主エラーキー = int主エラーキー + 1
                    int行 = int行 + 1

                    ' DENKUBN 10 keeps quantities and amounts positive and uses class 1. Any other
                    ' value negates them through intHenkanKubun -1 and uses class 2, so KOSU2
                    ' "000125" becomes 12.5 or -12.5.
                    If gdtbCSV.Rows(intCountd).Item("DENKUBN") = 10 Then
                        intHenkanKubun = 1
                        int税区分 = 1
                    Else
                        intHenkanKubun = -1
                        int税区分 = 2
                    End If
                    ' The product lookup key is the company, the row's store and its JAN. The
                    ' string columns are converted implicitly because Option Strict is Off.
                    With gobjSyohn
                        'クリア
                        .sub商品_Clear_All()
                        '商品マスタ検索

                        With .mudtSYOHN(0)
                            .mintKAISYA = gintIni会社
                            .mintTENPO = gdtbCSV.Rows(intCountd).Item("TENPO")
                            .mlngCD = gdtbCSV.Rows(intCountd).Item("JAN")
                        End With

                        ' A new slip number closes the previous slip. Its total row is filled from
                        ' the accumulators and from the header values saved on the previous row,
                        ' before the current row's product is read.
                        If Not gdtbCSV.Rows(intCountd).Item("DENP") = int伝票No Then
                            'データ作成処理(伝票データ)
                            int明細エラーキー = int明細エラーキー + 1
                            ' The total shares the sequence pair that its lines were written with.
                            ' A new pair is fetched only at the end of this block.
                            gobjSITZ.TmintPRSEQ(int明細エラーキー) = gobjCommDB.mintSirtzSEQ_888
                            gobjSITZ.TmintPRMODE(int明細エラーキー) = 1
                            gobjSITZ.TmintKAISYA(int明細エラーキー) = gintIni会社
                            gobjSITZ.TmintSDATE(int明細エラーキー) = int処理日
                            gobjSITZ.TmintTENPO(int明細エラーキー) = int店舗
                            gobjSITZ.TmintKUBN(int明細エラーキー) = int変換区分
                            gobjSITZ.TmintSIIRE(int明細エラーキー) = int相手先
                            gobjSITZ.TmintSEQ(int明細エラーキー) = gobjCommDB.mintSirtzSEQ_999
                            gobjSITZ.TmintDDATE(int明細エラーキー) = int処理日
                            gobjSITZ.TmintDENP(int明細エラーキー) = int伝票No
                            ' Slip totals are written with line number 999 in both places that
                            ' build them. TmintKUBN ends up 1 for DENKUBN 10 and 2 otherwise.
                            gobjSITZ.TmintGYO(int明細エラーキー) = 999
                            gobjSITZ.TmlngTANTO(int明細エラーキー) = glngIni担当者
                            gobjSITZ.TmdecKOSU(int明細エラーキー) = dec仕入個数
                            gobjSITZ.TmdecDKEI(int明細エラーキー) = dec期間計数
                            gobjSITZ.TmdecDKEIS(int明細エラーキー) = dec仕入金額
                            gobjSITZ.TmdecDKEIN(int明細エラーキー) = dec仕入金額期間
                            gobjSITZ.TmdecUKEI(int明細エラーキー) = dec仕入個数期間
                            gobjSITZ.TmdecUKEIS(int明細エラーキー) = dec課税対象金額期間
                            gobjSITZ.TmdecUKEIN(int明細エラーキー) = dec消費税期間
                            gobjSITZ.TmdecSZEI_TAISYO_D(int明細エラーキー) = dec課税対象金額
                            gobjSITZ.TmdecSZEI_TAISYO_U(int明細エラーキー) = dec消費税
                            gobjSITZ.TmdecUZEI_TAISYO_D(int明細エラーキー) = dec課税対象金額_500
                            gobjSITZ.TmdecUZEI_TAISYO_U(int明細エラーキー) = dec消費税_500
                            gobjSITZ.TmdecHZEI_TAISYO_D(int明細エラーキー) = dec課税対象金額_800
                            gobjSITZ.TmdecHZEI_TAISYO_U(int明細エラーキー) = dec消費税_800
                            gobjSITZ.TmdecNEBIKI(int明細エラーキー) = 0
                            gobjSITZ.TmdecSORYO(int明細エラーキー) = 0

                            gobjSITZ.TmdecTAXKIN(int明細エラーキー) = 0
                            gobjSITZ.TmintITAK(int明細エラーキー) = 0
                            gobjSITZ.TmdecSKEI(int明細エラーキー) = 0
                            gobjSITZ.TmlngTEGATA(int明細エラーキー) = 0
                            gobjSITZ.TmintTEDATE(int明細エラーキー) = 0
                            gobjSITZ.TmdecTESURYO(int明細エラーキー) = 0
                            gobjSITZ.TmlngZAN(int明細エラーキー) = 0
                            gobjSITZ.TmstrMEMO(int明細エラーキー) = " "
                            gobjSITZ.TmintSETDATE(int明細エラーキー) = Format(Now, "yyyyMMdd")
                            gobjSITZ.TmintHENDATE(int明細エラーキー) = 0
                            gobjSITZ.TmintDELDATE(int明細エラーキー) = 0
                            gobjSITZ.TmintKOSDATE(int明細エラーキー) = Format(Now, "yyyyMMdd")
                            gobjSITZ.TmintKOSTIME(int明細エラーキー) = Format(Now, "HHmmss")
                            gobjSITZ.TmintTNMTNO(int明細エラーキー) = gintIni端末
                            gobjSITZ.TmstrPGMID(int明細エラーキー) = gstrPGMID
                            gobjSITZ.TmintDENPR(int明細エラーキー) = 0
                            ' SZEI_TAISYO_K is the sum of the class 0 and class 1 cost totals. For
                            ' example, 1000 and 500 give 1500.
                            If int税区分 = 1 Or int税区分 = 2 Or int税区分 = 3 Then
                                gobjSITZ.TmdecTKKEI(int明細エラーキー) = dec期間計数
                                gobjSITZ.TmdecTKKEIS(int明細エラーキー) = dec仕入金額
                                gobjSITZ.TmdecTKKEIN(int明細エラーキー) = dec仕入金額期間
                                gobjSITZ.TmdecSZEI_TAISYO_K(int明細エラーキー) = dec課税対象金額 + dec課税対象金額_500
                                gobjSITZ.TmdecTPKEIN(int明細エラーキー) = 0
                                gobjSITZ.TmdecTAXKKIN(int明細エラーキー) = 0
                            Else
                                gobjSITZ.TmdecTKKEI(int明細エラーキー) = 0
                                gobjSITZ.TmdecTKKEIS(int明細エラーキー) = 0
                                gobjSITZ.TmdecTKKEIN(int明細エラーキー) = 0
                                gobjSITZ.TmdecSZEI_TAISYO_K(int明細エラーキー) = 0
                                gobjSITZ.TmdecTPKEIN(int明細エラーキー) = 0
                                gobjSITZ.TmdecTAXKKIN(int明細エラーキー) = 0
                            End If

                            ' CYOUAI is taken from the supplier master. A missing supplier stops
                            ' the loop, and the whole import is then rolled back.
                            With gobjSiire
                                .sub_Clear_All()
                                .mudtSIIRE(0).mintKAISYA = gintIni会社
                                .mudtSIIRE(0).mintCD = int相手先
                                If .fnc仕入先_get() = True Then
                                    gobjSITZ.TmintCYOUAI(int明細エラーキー) = .mudtSIIRE(0).mintCYOUAI
                                Else
                                    bool確定OK = False
                                    Exit For
                                End If
                            End With

                            gobjSITZ.TmintEXCODE(int明細エラーキー) = 0
                            gobjSITZ.TmintEXDATE(int明細エラーキー) = 0
                            gobjSITZ.TmdecEXRATE(int明細エラーキー) = 0
                            gobjSITZ.TmintNDATE(int明細エラーキー) = 0
                            gobjSITZ.TmintODATE(int明細エラーキー) = 0
                            gobjSITZ.TmintSENDFLAG(int明細エラーキー) = 0
                            gobjSITZ.TmstrMEMO(int明細エラーキー) = "JX仕入データ取込 伝票番号: " & int伝票No

                            ' Each closed slip is logged. Format with 0000/00/00 inserts slashes
                            ' into the eight-digit date.
                            strMessage = "処理日:" & Format(gobjSITZ.TmintSDATE(int明細エラーキー), "0000/00/00") & ","
                            strMessage = strMessage & "店舗:" & Format(gobjSITZ.TmintTENPO(int明細エラーキー), "#0") & ","
                            strMessage = strMessage & "区分:" & Format(gobjSITZ.TmintKUBN(int明細エラーキー), "#0") & ","
                            strMessage = strMessage & "仕入先:" & Format(gobjSITZ.TmintSIIRE(int明細エラーキー), "#0") & ","
                            strMessage = strMessage & "伝票番号:" & Format(gobjSITZ.TmintDENP(int明細エラーキー), "#0")

                            gobjCommDB.psbログ出力(strMessage)


                            ' Zeroing the accumulators here lets the new slip's totals start with
                            ' the current row, which is added further down.
                            dec仕入個数 = 0
                            dec期間計数 = 0
                            dec仕入金額 = 0
                            dec仕入金額期間 = 0
                            dec仕入個数期間 = 0
                            dec課税対象金額期間 = 0
                            dec消費税期間 = 0
                            dec課税対象金額 = 0
                            dec消費税 = 0
                            dec課税対象金額_500 = 0
                            dec消費税_500 = 0
                            dec課税対象金額_800 = 0
                            dec消費税_800 = 0

                            '連番取得
                            If gobjCommDB.pfcGetSirtzSEQ_888() < 0 Then
                                ' A fresh sequence pair is fetched for the new slip. Its lines,
                                ' and later its total, take these values.
                                bool確定OK = False
                                Exit For
                            End If
                            If gobjCommDB.pfcGetSirtzSEQ_999() < 0 Then
                                bool確定OK = False
                                Exit For
                            End If

                        End If


                        ' A product counts as found only when fnc商品_get succeeds and its DELDATE
                        ' is 0. Otherwise the row is skipped by the Else branch below.
                        If .fnc商品_get() = True And .mudtSYOHN(0).mintDELDATE = 0 Then

                            '          ●インサート
                            gobjSITZ.MmintPRSEQ(int主エラーキー) = gobjCommDB.mintSirtzSEQ_888
                            ' Each found row fills slot int主エラーキー of every Mm array. Dates, store,
                            ' supplier, slip and line come from the row, while maker, section and
                            ' tax class come from the product.
                            gobjSITZ.MmintPRMODE(int主エラーキー) = 1
                            gobjSITZ.MmintPRTYPE(int主エラーキー) = 1
                            gobjSITZ.MmintKAISYA(int主エラーキー) = gintIni会社
                            gobjSITZ.MmintSDATE(int主エラーキー) = gdtbCSV.Rows(intCountd).Item("NDATE")
                            gobjSITZ.MmintTENPO(int主エラーキー) = gdtbCSV.Rows(intCountd).Item("TENPO")
                            gobjSITZ.MmintKUBN(int主エラーキー) = int税区分
                            gobjSITZ.MmintMKUBN(int主エラーキー) = 0
                            gobjSITZ.MmintSIIRE(int主エラーキー) = gdtbCSV.Rows(intCountd).Item("SIIRE")
                            gobjSITZ.MmintSEQ(int主エラーキー) = gobjCommDB.mintSirtzSEQ_999
                            gobjSITZ.MmintDDATE(int主エラーキー) = gdtbCSV.Rows(intCountd).Item("NDATE")
                            gobjSITZ.MmintDENP(int主エラーキー) = gdtbCSV.Rows(intCountd).Item("DENP")
                            gobjSITZ.MmintGYO(int主エラーキー) = gdtbCSV.Rows(intCountd).Item("GYO")
                            gobjSITZ.MmintBGYO(int主エラーキー) = 0
                            gobjSITZ.MmintPRSEQ(int主エラーキー) = gobjCommDB.mintSirtzSEQ_888
                            gobjSITZ.MmintMAKER(int主エラーキー) = .mudtSYOHN(0).mintMAKER
                            gobjSITZ.MmintBUMON(int主エラーキー) = .mudtSYOHN(0).mintBUMON
                            gobjSITZ.MmlngJAN(int主エラーキー) = gdtbCSV.Rows(intCountd).Item("JAN")
                            gobjSITZ.MmintTOKUBAI(int主エラーキー) = 0
                            gobjSITZ.MmintITAK(int主エラーキー) = .mudtSYOHN(0).mintITAK
                            gobjSITZ.MmintTAXKUBN(int主エラーキー) = .mudtSYOHN(0).mintSIRTAX
                            ' KOSU2 carries one implied decimal and DKIN carries two: KOSU2
                            ' "000125" gives 12.5 and DKIN "000012345" gives 123.45. The quantity
                            ' also takes its sign from DENKUBN.
                            gobjSITZ.MmdecKOSU(int主エラーキー) = CDec(gdtbCSV.Rows(intCountd).Item("KOSU2")) / 10 * intHenkanKubun
                            gobjSITZ.MmdecDKIN(int主エラーキー) = CDec(gdtbCSV.Rows(intCountd).Item("DKIN")) / 100
                            ' Tax rates come from the tax master for the product's effective tax
                            ' numbers, as of the database date captured in Load.
                            uTaxInfo = gobjTaxmf.GetTaxInfo(gobjSyohn.mudtSYOHN(0).EffectiveTaxNo1, gobjCommDB.mintSYSDATE)
                            uTaxInfoD = gobjTaxmf.GetTaxInfo(gobjSyohn.mudtSYOHN(0).EffectiveTaxNoD, gobjCommDB.mintSYSDATE)

                            ' For purchase tax classes other than 2, the unit price with tax comes
                            ' from GetPriceWithTax using the rate and the rounding mode. Class 2
                            ' copies the cost unit price unchanged.
                            Select Case .mudtSYOHN(0).mintSIRTAX
                                Case 0 '内税(含む) 則(おち)
                                    gobjSITZ.MmdecDKINS(int主エラーキー) = objTAX.GetPriceWithTax(gobjSITZ.MmdecDKIN(int主エラーキー), uTaxInfo.RITU, 0, gint端数処理)
                                Case 1 '外税(含まず) 則(おち)
                                    gobjSITZ.MmdecDKINS(int主エラーキー) = objTAX.GetPriceWithTax(gobjSITZ.MmdecDKIN(int主エラーキー), uTaxInfo.RITU, 0, gint端数処理)
                                Case 2 '非課税
                                    gobjSITZ.MmdecDKINS(int主エラーキー) = gobjSITZ.MmdecDKIN(int主エラーキー)
                                Case Else
                                    gobjSITZ.MmdecDKINS(int主エラーキー) = objTAX.GetPriceWithTax(gobjSITZ.MmdecDKIN(int主エラーキー), uTaxInfo.RITU, 0, gint端数処理)
                            End Select
                            gobjSITZ.MmdecDKINN(int主エラーキー) = gobjSITZ.MmdecDKIN(int主エラーキー)
                            gobjSITZ.MmdecUKIN(int主エラーキー) = gdtbCSV.Rows(intCountd).Item("UKIN")
                            ' The selling price is handled the same way, keyed on the product's
                            ' selling tax class and using the same rate.
                            Select Case .mudtSYOHN(0).mintURITAX
                                Case 0 '内税(含む) 則(おち)
                                    gobjSITZ.MmdecUKINS(int主エラーキー) = objTAX.GetPriceWithTax(gobjSITZ.MmdecUKIN(int主エラーキー), uTaxInfo.RITU, 0, gint端数処理)
                                Case 1 '外税(含まず) 則(おち)
                                    gobjSITZ.MmdecUKINS(int主エラーキー) = objTAX.GetPriceWithTax(gobjSITZ.MmdecUKIN(int主エラーキー), uTaxInfo.RITU, 0, gint端数処理)
                                Case 2 '非課税
                                    gobjSITZ.MmdecUKINS(int主エラーキー) = gobjSITZ.MmdecUKIN(int主エラーキー)
                                Case Else
                                    gobjSITZ.MmdecUKINS(int主エラーキー) = objTAX.GetPriceWithTax(gobjSITZ.MmdecUKIN(int主エラーキー), uTaxInfo.RITU, 0, gint端数処理)
                            End Select
                            gobjSITZ.MmdecUKINN(int主エラーキー) = gobjSITZ.MmdecUKIN(int主エラーキー)
                            gobjSITZ.MmdecDKEI(int主エラーキー) = CDec(gdtbCSV.Rows(intCountd).Item("DKEI")) * intHenkanKubun
                            '20200217　追加
                            Select Case gint端数処理
                                ' The cost amount with tax is the unit price with tax times the
                                ' quantity, rounded by the system-master mode. For example, 123.45
                                ' x 12.5 = 1543.125 gives 1543 when truncated or rounded and 1544
                                ' with Ceiling. For a quantity of -12.5, all three modes give
                                ' -1543, because Ceiling moves negative values toward zero.
                                Case 0 '0 : 切り捨て
                                    gobjSITZ.MmdecDKEIS(int主エラーキー) = Math.Truncate(gobjSITZ.MmdecDKINS(int主エラーキー) * gobjSITZ.MmdecKOSU(int主エラーキー))
                                Case 1 '1 四捨五入
                                    gobjSITZ.MmdecDKEIS(int主エラーキー) = Math.Round(gobjSITZ.MmdecDKINS(int主エラーキー) * gobjSITZ.MmdecKOSU(int主エラーキー), MidpointRounding.AwayFromZero)
                                Case 2 '2 : 切り上げ
                                    gobjSITZ.MmdecDKEIS(int主エラーキー) = Math.Ceiling(gobjSITZ.MmdecDKINS(int主エラーキー) * gobjSITZ.MmdecKOSU(int主エラーキー))
                                Case Else
                                    gobjSITZ.MmdecDKEIS(int主エラーキー) = Math.Truncate(gobjSITZ.MmdecDKINS(int主エラーキー) * gobjSITZ.MmdecKOSU(int主エラーキー))
                            End Select
                            gobjSITZ.MmdecDKEIN(int主エラーキー) = gobjSITZ.MmdecDKEI(int主エラーキー)
                            ' UKEI takes the file's amount with the same sign. UKEIS below is
                            ' rounded in the same way from UKINS times the quantity.
                            gobjSITZ.MmdecUKEI(int主エラーキー) = CDec(gdtbCSV.Rows(intCountd).Item("UKEI")) * intHenkanKubun
                            '20200217　追加
                            Select Case gint端数処理
                                Case 0 '0 : 切り捨て
                                    gobjSITZ.MmdecUKEIS(int主エラーキー) = Math.Truncate(gobjSITZ.MmdecUKINS(int主エラーキー) * gobjSITZ.MmdecKOSU(int主エラーキー))
                                Case 1 '1 四捨五入
                                    gobjSITZ.MmdecUKEIS(int主エラーキー) = Math.Round(gobjSITZ.MmdecUKINS(int主エラーキー) * gobjSITZ.MmdecKOSU(int主エラーキー), MidpointRounding.AwayFromZero)
                                Case 2 '2 : 切り上げ
                                    gobjSITZ.MmdecUKEIS(int主エラーキー) = Math.Ceiling(gobjSITZ.MmdecUKINS(int主エラーキー) * gobjSITZ.MmdecKOSU(int主エラーキー))
                                Case Else
                                    gobjSITZ.MmdecUKEIS(int主エラーキー) = Math.Truncate(gobjSITZ.MmdecUKINS(int主エラーキー) * gobjSITZ.MmdecKOSU(int主エラーキー))
                            End Select
                            gobjSITZ.MmdecUKEIN(int主エラーキー) = gobjSITZ.MmdecUKEI(int主エラーキー)
                            gobjSITZ.MmintZKOSIN(int主エラーキー) = 0
                            gobjSITZ.MmintSETDATE(int主エラーキー) = Format(Now, "yyyyMMdd")
                            gobjSITZ.MmintHENDATE(int主エラーキー) = 0
                            gobjSITZ.MmintDELDATE(int主エラーキー) = 0
                            gobjSITZ.MmintKOSDATE(int主エラーキー) = Format(Now, "yyyyMMdd")      '処理日付
                            gobjSITZ.MmintKOSTIME(int主エラーキー) = Format(Now, "HHmmss")      '処理時間
                            gobjSITZ.MmintTNMTNO(int主エラーキー) = gintIni端末  '端末番号
                            gobjSITZ.MmstrPGMID(int主エラーキー) = gstrPGMID       'プログラムID

                            gobjSITZ.MmstrHINBAN(int主エラーキー) = .mudtSYOHN(0).mstrHINBAN
                            gobjSITZ.MmintCOLONO(int主エラーキー) = .mudtSYOHN(0).mintCOLONO
                            gobjSITZ.MmintSIZENO(int主エラーキー) = .mudtSYOHN(0).mintSIZENO
                            gobjSITZ.MmintKISETU(int主エラーキー) = .mudtSYOHN(0).mintKISETU

                            gobjSITZ.MmdecKKEI(int主エラーキー) = gobjSITZ.MmdecDKEI(int主エラーキー)
                            gobjSITZ.MmdecKKEIS(int主エラーキー) = gobjSITZ.MmdecDKEIS(int主エラーキー)
                            gobjSITZ.MmdecKKEIN(int主エラーキー) = gobjSITZ.MmdecDKEI(int主エラーキー)
                            gobjSITZ.MmdecPKEIN(int主エラーキー) = 0
                            gobjSITZ.MmintNDATE(int主エラーキー) = 0
                            gobjSITZ.MmintHSDATE(int主エラーキー) = 0
                            gobjSITZ.MmintHDENP(int主エラーキー) = 0
                            gobjSITZ.MmintHGYO(int主エラーキー) = 0
                            gobjSITZ.MmintMGYO(int主エラーキー) = 0
                            ' The supplier is looked up again for each line to fill CYOUAI and
                            ' HAHOU. A miss rolls the import back, just like the slip-level
                            ' lookup.
                            With gobjSiire
                                .sub_Clear_All()
                                .mudtSIIRE(0).mintKAISYA = gintIni会社
                                .mudtSIIRE(0).mintCD = gdtbCSV.Rows(intCountd).Item("SIIRE")
                                If .fnc仕入先_get() = True Then
                                    gobjSITZ.MmintCYOUAI(int主エラーキー) = .mudtSIIRE(0).mintCYOUAI
                                    gobjSITZ.MmintHAHOU(int主エラーキー) = .mudtSIIRE(0).mintHAHOU
                                Else
                                    bool確定OK = False
                                    Exit For
                                End If
                            End With

                            gobjSITZ.MmstrCOLOR(int主エラーキー) = .mudtSYOHN(0).mstrCOLOR
                            gobjSITZ.MmstrSSIZE(int主エラーキー) = .mudtSYOHN(0).mstrSSIZE
                            gobjSITZ.MmintSIZEPAT(int主エラーキー) = 0
                            gobjSITZ.MmintMPOS(int主エラーキー) = 0
                            gobjSITZ.MmintNFLAG(int主エラーキー) = 0
                            gobjSITZ.MmdecNKOSU(int主エラーキー) = 0
                            gobjSITZ.MmdecNODKIN(int主エラーキー) = 0
                            gobjSITZ.MmdecNODKINS(int主エラーキー) = 0
                            gobjSITZ.MmdecNNDKIN(int主エラーキー) = 0
                            gobjSITZ.MmdecNNDKINS(int主エラーキー) = 0
                            gobjSITZ.MmdecNRITU(int主エラーキー) = 0
                            gobjSITZ.MmdecNOUKIN(int主エラーキー) = 0
                            gobjSITZ.MmdecNOUKINS(int主エラーキー) = 0
                            gobjSITZ.MmdecNNUKIN(int主エラーキー) = 0
                            gobjSITZ.MmdecNNUKINS(int主エラーキー) = 0
                            gobjSITZ.MmdecNRITUU(int主エラーキー) = 0
                            gobjSITZ.MmintWDKIN(int主エラーキー) = 0
                            gobjSITZ.MmintSENDFLAG(int主エラーキー) = 0
                            gobjSITZ.MmintCLASS(int主エラーキー) = 0
                            gobjSITZ.MmintHINBAN_N(int主エラーキー) = 0
                            gobjSITZ.MmintCOLOR_N(int主エラーキー) = 0
                            gobjSITZ.MmintTEIKA(int主エラーキー) = 0

                            ' The tax numbers and rates actually used are stored on the line
                            ' itself.
                            gobjSITZ.MmintTAXNO(int主エラーキー) = .mudtSYOHN(0).EffectiveTaxNo1
                            gobjSITZ.MmintTAXNO_D(int主エラーキー) = .mudtSYOHN(0).EffectiveTaxNoD
                            gobjSITZ.MmdecTAXRATE(int主エラーキー) = uTaxInfo.RITU
                            gobjSITZ.MmdecTAXRATE_D(int主エラーキー) = uTaxInfoD.RITU

                            ' Each found line adds into the current slip's totals. Lines skipped
                            ' for a missing product add nothing.
                            dec仕入個数 = dec仕入個数 + gobjSITZ.MmdecKOSU(int主エラーキー)
                            dec期間計数 = dec期間計数 + gobjSITZ.MmdecDKEI(int主エラーキー)
                            dec仕入金額 = dec仕入金額 + gobjSITZ.MmdecDKEIS(int主エラーキー)
                            dec仕入金額期間 = dec仕入金額期間 + gobjSITZ.MmdecDKEIN(int主エラーキー)
                            dec仕入個数期間 = dec仕入個数期間 + gobjSITZ.MmdecUKEI(int主エラーキー)
                            dec課税対象金額期間 = dec課税対象金額期間 + gobjSITZ.MmdecUKEIS(int主エラーキー)
                            dec消費税期間 = dec消費税期間 + gobjSITZ.MmdecUKEIN(int主エラーキー)


                            ' Class 0 adds into the unsuffixed pair, 1 into _500 and 2 into _800.
                            ' Any other class adds to none of these pairs but still counts in the
                            ' overall sums above.
                            Select Case gobjSITZ.MmintTAXKUBN(int主エラーキー)
                                Case 0 '内税
                                    dec課税対象金額 = dec課税対象金額 + gobjSITZ.MmdecDKEI(int主エラーキー)
                                    dec消費税 = dec消費税 + gobjSITZ.MmdecUKEI(int主エラーキー)

                                Case 1 '外税
                                    dec課税対象金額_500 = dec課税対象金額_500 + gobjSITZ.MmdecDKEI(int主エラーキー)
                                    dec消費税_500 = dec消費税_500 + gobjSITZ.MmdecUKEI(int主エラーキー)
                                Case 2
                                    dec課税対象金額_800 = dec課税対象金額_800 + gobjSITZ.MmdecDKEI(int主エラーキー)
                                    dec消費税_800 = dec消費税_800 + gobjSITZ.MmdecUKEI(int主エラーキー)
                            End Select

                            gobjSITZ.MmlngTANTO(int主エラーキー) = glngIni担当者

                        Else
                            ' A missing product is skipped rather than treated as fatal. The key
                            ' steps back so the next row reuses the slot, and the detail arrays
                            ' shrink by one so intCounts keeps matching the entries built.
                            ' intErrorFlag turns the final success message into a warning.
                            intErrorFlag = 1
                            intCounts = intCounts - 1
                            Call SubSITZM_配列_ReDim(intCounts)
                            int主エラーキー = int主エラーキー - 1

                            strMessage = "商品マスタ未登録 店舗:" & gdtbCSV.Rows(intCountd).Item("TENPO") & " 伝票番号:" & gdtbCSV.Rows(intCountd).Item("DENP") & " 行:" & gdtbCSV.Rows(intCountd).Item("GYO") & " JAN:" & gdtbCSV.Rows(intCountd).Item("JAN")
                            gobjCommDB.psbログ出力(strMessage)

                        End If


                        ' The row's slip number and header values are saved for the next
                        ' iteration, which uses them if it closes this slip.
                        int伝票No = gdtbCSV.Rows(intCountd).Item("DENP")
                        int店舗 = gdtbCSV.Rows(intCountd).Item("TENPO")
                        int日付 = gdtbCSV.Rows(intCountd).Item("HDATE")
                        int相手先 = gdtbCSV.Rows(intCountd).Item("SIIRE")
                        int処理日 = gdtbCSV.Rows(intCountd).Item("NDATE")

                        ' This follows the same rule as int税区分: 1 for DENKUBN 10, otherwise 2.
                        If gdtbCSV.Rows(intCountd).Item("DENKUBN") = 10 Then
                            int変換区分 = 1
                        Else
                            int変換区分 = 2
                        End If

                        'プログレスバーの値を増やす
                        With CntFP
                            .mcntFPintPbar(1) = intCountd
                            .cntsubFP_Disp(6)
                            ' 画面'再表示
                            .Refresh()
                        End With

                        ' The last row has no following row to trigger a close, so its slip total
                        ' is written here from the current row's values, after that row's amounts
                        ' were added.
                        If intCountd = gdtbCSV.Rows.Count - 1 Then

                            int明細エラーキー = int明細エラーキー + 1
                            gobjSITZ.TmintPRSEQ(int明細エラーキー) = gobjCommDB.mintSirtzSEQ_888
                            gobjSITZ.TmintPRMODE(int明細エラーキー) = 1
                            gobjSITZ.TmintKAISYA(int明細エラーキー) = gintIni会社
                            gobjSITZ.TmintSDATE(int明細エラーキー) = gdtbCSV.Rows(intCountd).Item("NDATE")
                            gobjSITZ.TmintTENPO(int明細エラーキー) = gdtbCSV.Rows(intCountd).Item("TENPO")
                            gobjSITZ.TmintKUBN(int明細エラーキー) = int税区分
                            gobjSITZ.TmintSIIRE(int明細エラーキー) = gdtbCSV.Rows(intCountd).Item("SIIRE")
                            gobjSITZ.TmintSEQ(int明細エラーキー) = gobjCommDB.mintSirtzSEQ_999
                            gobjSITZ.TmintDDATE(int明細エラーキー) = gdtbCSV.Rows(intCountd).Item("NDATE")
                            gobjSITZ.TmintDENP(int明細エラーキー) = gdtbCSV.Rows(intCountd).Item("DENP")
                            gobjSITZ.TmintGYO(int明細エラーキー) = 999
                            gobjSITZ.TmlngTANTO(int明細エラーキー) = glngIni担当者
                            gobjSITZ.TmdecKOSU(int明細エラーキー) = dec仕入個数
                            gobjSITZ.TmdecDKEI(int明細エラーキー) = dec期間計数
                            gobjSITZ.TmdecDKEIS(int明細エラーキー) = dec仕入金額
                            gobjSITZ.TmdecDKEIN(int明細エラーキー) = dec仕入金額期間
                            gobjSITZ.TmdecUKEI(int明細エラーキー) = dec仕入個数期間
                            gobjSITZ.TmdecUKEIS(int明細エラーキー) = dec課税対象金額期間
                            gobjSITZ.TmdecUKEIN(int明細エラーキー) = dec消費税期間
                            gobjSITZ.TmdecSZEI_TAISYO_D(int明細エラーキー) = dec課税対象金額
                            gobjSITZ.TmdecSZEI_TAISYO_U(int明細エラーキー) = dec消費税
                            gobjSITZ.TmdecUZEI_TAISYO_D(int明細エラーキー) = dec課税対象金額_500
                            gobjSITZ.TmdecUZEI_TAISYO_U(int明細エラーキー) = dec消費税_500
                            gobjSITZ.TmdecHZEI_TAISYO_D(int明細エラーキー) = dec課税対象金額_800
                            gobjSITZ.TmdecHZEI_TAISYO_U(int明細エラーキー) = dec消費税_800
                            gobjSITZ.TmdecNEBIKI(int明細エラーキー) = 0
                            gobjSITZ.TmdecSORYO(int明細エラーキー) = 0
                            gobjSITZ.TmdecTAXKIN(int明細エラーキー) = 0
                            gobjSITZ.TmintITAK(int明細エラーキー) = 0
                            gobjSITZ.TmdecSKEI(int明細エラーキー) = 0
                            gobjSITZ.TmlngTEGATA(int明細エラーキー) = 0
                            gobjSITZ.TmintTEDATE(int明細エラーキー) = 0
                            gobjSITZ.TmdecTESURYO(int明細エラーキー) = 0
                            gobjSITZ.TmlngZAN(int明細エラーキー) = 0
                            gobjSITZ.TmstrMEMO(int明細エラーキー) = " "
                            gobjSITZ.TmintSETDATE(int明細エラーキー) = Format(Now, "yyyyMMdd")
                            gobjSITZ.TmintHENDATE(int明細エラーキー) = 0
                            gobjSITZ.TmintDELDATE(int明細エラーキー) = 0
                            gobjSITZ.TmintKOSDATE(int明細エラーキー) = Format(Now, "yyyyMMdd")
                            gobjSITZ.TmintKOSTIME(int明細エラーキー) = Format(Now, "HHmmss")
                            gobjSITZ.TmintTNMTNO(int明細エラーキー) = gintIni端末
                            gobjSITZ.TmstrPGMID(int明細エラーキー) = gstrPGMID
                            gobjSITZ.TmintDENPR(int明細エラーキー) = 0
                            If int税区分 = 1 Or int税区分 = 2 Or int税区分 = 3 Then
                                gobjSITZ.TmdecTKKEI(int明細エラーキー) = dec期間計数
                                gobjSITZ.TmdecTKKEIS(int明細エラーキー) = dec仕入金額
                                gobjSITZ.TmdecTKKEIN(int明細エラーキー) = dec仕入金額期間
                                gobjSITZ.TmdecSZEI_TAISYO_K(int明細エラーキー) = dec課税対象金額 + dec課税対象金額_500
                                gobjSITZ.TmdecTPKEIN(int明細エラーキー) = 0
                                gobjSITZ.TmdecTAXKKIN(int明細エラーキー) = 0
                            Else
                                gobjSITZ.TmdecTKKEI(int明細エラーキー) = 0
                                gobjSITZ.TmdecTKKEIS(int明細エラーキー) = 0
                                gobjSITZ.TmdecTKKEIN(int明細エラーキー) = 0
                                gobjSITZ.TmdecSZEI_TAISYO_K(int明細エラーキー) = 0
                                gobjSITZ.TmdecTPKEIN(int明細エラーキー) = 0
                                gobjSITZ.TmdecTAXKKIN(int明細エラーキー) = 0
                            End If
                            With gobjSiire
                                .sub_Clear_All()
                                .mudtSIIRE(0).mintKAISYA = gintIni会社
                                .mudtSIIRE(0).mintCD = gdtbCSV.Rows(intCountd).Item("SIIRE")
                                If .fnc仕入先_get() = True Then
                                    gobjSITZ.TmintCYOUAI(int明細エラーキー) = .mudtSIIRE(0).mintCYOUAI
                                Else
                                    bool確定OK = False
                                    Exit For
                                End If
                            End With

                            gobjSITZ.TmintEXCODE(int明細エラーキー) = 0
                            gobjSITZ.TmintEXDATE(int明細エラーキー) = 0
                            gobjSITZ.TmdecEXRATE(int明細エラーキー) = 0
                            gobjSITZ.TmintNDATE(int明細エラーキー) = 0
                            gobjSITZ.TmintODATE(int明細エラーキー) = 0
                            gobjSITZ.TmintSENDFLAG(int明細エラーキー) = 0
                            gobjSITZ.TmstrMEMO(int明細エラーキー) = "JX仕入データ取込 伝票番号: " & CInt(gdtbCSV.Rows(intCountd).Item("DENP"))

                            strMessage = "処理日:" & Format(gobjSITZ.TmintSDATE(int明細エラーキー), "0000/00/00") & ","
                            strMessage = strMessage & "店舗:" & Format(gobjSITZ.TmintTENPO(int明細エラーキー), "#0") & ","
                            strMessage = strMessage & "区分:" & Format(gobjSITZ.TmintKUBN(int明細エラーキー), "#0") & ","
                            strMessage = strMessage & "仕入先:" & Format(gobjSITZ.TmintSIIRE(int明細エラーキー), "#0") & ","
                            strMessage = strMessage & "伝票番号:" & Format(gobjSITZ.TmintDENP(int明細エラーキー), "#0")

                            gobjCommDB.psbログ出力(strMessage)

                        End If


                    End With

                Next


            End If

            '仕入データ登録
            gobjSITZ.gintMax = intCounts
            ' gintMax is set to the detail count before the detail inserts and to the slip count
            ' before the total inserts. The first insert runs only when every lookup and sequence
            ' fetch succeeded, and each later one only when the one before it returned True.
            If bool確定OK = True AndAlso gobjSITZ.FncSITZM_InSert配列() = True Then
                gobjSITZ.gintMax = int伝票数
                If gobjSITZ.FncSITZT_InSert配列() = True Then
                Else
                    bool確定OK = False
                End If
            Else
                bool確定OK = False
            End If


            '仕入データプリメモ 仕入データメモ
            If bool確定OK = True Then
                ' The memo arrays are inserted with the same two counts in the same order, and
                ' only after both main inserts succeeded.
                gobjSITZ.gintMax = intCounts
                If gobjSITZ.FncSIPRM_Insert配列() = True Then
                    gobjSITZ.gintMax = int伝票数
                    If gobjSITZ.FncSIPRT_Insert配列() = True Then
                    Else
                        bool確定OK = False
                    End If
                Else
                    bool確定OK = False
                End If
            End If

        End If

        gobjCommDB.psbログ出力("仕入データ作成終了 <-- ")

        ' The logged counts are the slips and lines actually built. intCounts has already been
        ' reduced for skipped products, so 5 lines with one missing product log 4.
        strMessage = "登録件数　伝票合計: " & int伝票数.ToString("#,0") & " 件 伝票明細数:" & intCounts.ToString("#,0") & " 件"
        gobjCommDB.psbログ出力(strMessage)

        ' The backup runs before the transaction is settled and on either outcome. Any exception
        ' inside it is logged and swallowed, so the Commit or Rollback below still runs.
        gobjCommDB.psbログ出力("仕入データバックアップ開始 --> ")
        Try
            ' Makes sure the folder path ends in a backslash before names are appended to it.
            If Not gstr保存先(gstr保存先.Length - 1) = "\" Then
                gstr保存先 = gstr保存先 + "\"
            End If
            ' strFileName here is the ByVal copy, so cutting it down to the bare name does not
            ' change the form's field.
            strFilePath = strFileName
            strFileName = System.IO.Path.GetFileName(strFileName)
            If Not System.IO.Directory.Exists(gstr保存先 & "backup") Then
                System.IO.Directory.CreateDirectory(gstr保存先 & "backup")
            End If
            ' The copy is named with a yyyyMMdd_HHmmss_ prefix, which the clean-up below parses.
            System.IO.File.Copy(strFilePath, gstr保存先 & "backup\" & Format(Now, "yyyyMMdd_HHmmss_") & strFileName)
            System.IO.File.Delete(strFilePath)


            ' Only backup copies whose original name starts with JR match the pattern, including
            ' copies in subfolders. The first eight characters are read as a yyyyMMdd integer and
            ' compared with today minus three months in the same form. Because integer order
            ' matches date order in that form, a copy stamped one day before the cut-off is
            ' deleted.
            Dim backupFiles As String() = System.IO.Directory.GetFiles(gstr保存先 & "backup", "????????_??????_JR*", System.IO.SearchOption.AllDirectories)
            Dim int3month As Integer = Format(Now.AddMonths(-3), "yyyyMMdd")
            For intFile = 0 To backupFiles.Length - 1
                If CInt(System.IO.Path.GetFileName(backupFiles(intFile)).Substring(0, 8)) < int3month Then
                    System.IO.File.Delete(backupFiles(intFile))
                End If
            Next
        Catch ex As Exception
            gobjCommDB.psbログ出力("仕入データのバックアップが異常終了しました。 ")
        End Try
        gobjCommDB.psbログ出力("仕入データバックアップ終了 <-- ")
        ' On success the table is cleared, so a second F12 finds no rows and stops at the no-data
        ' check at the top. After a rollback, gdtbCSV keeps its rows.
        If bool確定OK = True Then
            gobjSITZ.mtrnOracle.Commit()
            ' intErrorFlag, set when a product is missing, turns the success message into a
            ' warning. The transaction still commits the lines that were found.
            If intErrorFlag = 1 Then
                MsgBox(" 商品マスタが未登録のものがあります。ログを確認してください。")
                gobjCommDB.psbログ出力("JX仕入取込処理が正常に終了しました。 商品マスタが未登録のものがあります。ログを確認してください。")
            Else
                gobjCommDB.psbログ出力("JX仕入取込処理が正常に終了しました。 ")
            End If
            CntFP.mcntFPstrMsg = "JX仕入取込処理が正常に終了しました。"
            CntFP.cntsubFP_Disp(5)
            With CntFP
                .mcntFPintPbar(1) = .mcntFPintPbar(0)
                .cntsubFP_Disp(6)
                ' 画面'再表示
                .Refresh()
            End With
            gdtbCSV.Rows.Clear()

        Else
            gobjSITZ.mtrnOracle.Rollback()
            MsgBox("JX仕入取込処理が異常終了しました。")
            gobjCommDB.psbログ出力("JX仕入取込処理が異常終了しました。 ")
            CntFP.mcntFPstrMsg = "JX仕入取込処理が異常終了終了しました。"
            CntFP.cntsubFP_Disp(5)

            With CntFP
                .mcntFPintPbar(1) = 0
                .cntsubFP_Disp(6)
                ' 画面'再表示
                .Refresh()
            End With

        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick a file, sizes the progress bar from the file's first line, and fills
    ''' gdtbCSV through CsvToTable2, showing the slip header records in txtヘッダ. Returns -1 when the
    ''' dialog is cancelled or the file is gone, and 0 both on success and when the format check
    ''' fails. The caller ignores this value, and F12 relies on gdtbCSV instead.
    ''' </summary>
    Private Function subCSV読込処理(ByRef strFileName As String) As Integer

        Dim intIF As Integer = 0
        Dim strLine() As String = Nothing                   '配列作成  変更   20170109

        Dim strHead As String = ""                          'フォーマットチェック用ヘッダ取得

        ' 読み込んだ時に使用するエンコード
        Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        Dim intCount As Integer = 0
        Dim intCountd As Integer = 0

        With CntFP
            .mcntFPstrMsg = "リストの読込中・・・"
            .cntsubFP_Disp(5)
            .mcntFPintPbar(1) = 0
            .cntsubFP_Disp(6)
            ' 画面'再表示
            .Refresh()
            .Cursor = Cursors.WaitCursor
        End With

        '読込ファイル選択
        Dim ofdFile As New OpenFileDialog()
        ' Starts the dialog in the folder read from the other-name master in Load.
        ofdFile.InitialDirectory = gstr保存先 & "\"

        If ofdFile.ShowDialog() = DialogResult.OK Then
            strFileName = ofdFile.FileName

            If System.IO.File.Exists(strFileName) Then


                ' ReadAllLines is used only to size the progress bar. The records themselves are
                ' parsed from raw bytes by CsvToTable2.
                strLine = System.IO.File.ReadAllLines(strFileName, encoding)
                If strLine.Length > 0 Then
                    ' Records are 128 bytes, so the first line's Shift_JIS byte count divided by
                    ' 128 estimates the record count; a 2560-byte line gives 20. The \ operator is
                    ' integer division, so a partial record is dropped.
                    intCount = encoding.GetByteCount(strLine(0)) \ (64 * 2)
                End If

            Else
                MsgBox("取込ファイルが存在しません")
                Return -1
            End If
        Else
            With CntFP
                .mcntFPstrMsg = ""
                .cntsubFP_Disp(5)
                .Refresh()
                .Cursor = Cursors.Default
            End With
            Return -1
        End If
        ' '時間のかかる処理をする
        With CntFP
            .mcntFPintPbar(0) = intCount '2017.12.21
            .cntsubFP_Disp(6)
            ' 画面'再表示
            .Refresh()

            .Cursor = Cursors.WaitCursor

        End With

        'DataTableオブジェクトを作成

        '読込CVU共通化
        gdtbCSV = CsvToTable2(strFileName, strHead)
        ' Nothing from CsvToTable2 means a record began with something other than B or D. The load
        ' is logged as a format error and gdtbCSV stays Nothing, so F12 stops at its no-data
        ' check.
        If gdtbCSV Is Nothing Then
            With CntFP
                intCount = 0
                .mcntFPstrMsg = "リストの読込がに失敗しました。"
                .cntsubFP_Disp(5)
                .mcntFPintPbar(1) = 0
                .cntsubFP_Disp(6)
                ' 画面'再表示
                .Refresh()
                .Cursor = Cursors.Default
            End With
            intCount = 0

            gobjCommDB.psbログ出力("JX仕入データのフォーマットではありません。")
            Return 0
        Else
            ' txtヘッダ shows every B record, one per line, collected by CsvToTable2 through its
            ' ByRef strHead.
            txtヘッダ.Text = strHead
        End If


        intCount = strLine.Length                               ' 追加　20170912

        With CntFP
            .mcntFPstrMsg = "リストの読込が終了しました。"
            .cntsubFP_Disp(5)
            .mcntFPintPbar(1) = .mcntFPintPbar(0)
            .cntsubFP_Disp(6)
            ' 画面'再表示
            .Refresh()

            .Cursor = Cursors.Default
        End With

        Return intIF

    End Function
    'CSVデータを扱いやすいようにDataTable型のデータにする


    Public Function CsvToTable2(ByVal d_FilePath As String, ByRef strHead As String) As DataTable
        ' Parses the file as 128-byte fixed records decoded with code page 932 (Shift_JIS). A B
        ' record sets the slip header values (slip number, store, class, two dates, supplier), and
        ' these are copied onto every following D record, each D record becoming one row. Any
        ' other leading character aborts the parse with Nothing. Every column is a string except
        ' FLAG, so callers convert values as they use them.
        Dim dataTable As New DataTable()    'データテーブルオブジェクト

        ' The Using block disposes the stream on every exit, including the early Return Nothing.
        Using fs As System.IO.FileStream = New System.IO.FileStream(
            d_FilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)    '読込ファイル(バイト)

            'DATATableのヘッダを作成 
            dataTable.Columns.Add("DENP", GetType(String))            '伝票番号
            dataTable.Columns.Add("TENPO", GetType(String))           '店舗
            dataTable.Columns.Add("DENKUBN", GetType(String))         '伝票区分
            dataTable.Columns.Add("HDATE", GetType(String))           '日付
            dataTable.Columns.Add("NDATE", GetType(String))           '納品日
            dataTable.Columns.Add("SIIRE", GetType(String))           '仕入先
            dataTable.Columns.Add("GYO", GetType(String))             '行
            dataTable.Columns.Add("JAN", GetType(String))             'JANコード
            dataTable.Columns.Add("IRISU", GetType(String))           '入数
            dataTable.Columns.Add("KOSU", GetType(String))            '個数
            dataTable.Columns.Add("TANI", GetType(String))            '単位
            dataTable.Columns.Add("KOSU2", GetType(String))           '個数2
            dataTable.Columns.Add("DKIN", GetType(String))            '原単価
            dataTable.Columns.Add("UKIN", GetType(String))            '売単価
            dataTable.Columns.Add("DKEI", GetType(String))            '原価格
            dataTable.Columns.Add("UKEI", GetType(String))            '売価格
            ' FLAG is an Integer because sub実行処理 compares it with 1 when counting slips.
            dataTable.Columns.Add("FLAG", GetType(Integer))         'フラグ

            ' Each loop pass reads up to 128 bytes, which is one record. A read of 0 bytes ends
            ' the loop at the end of the file.
            Dim byteData(127) As Byte      'バイトデータを格納する配列
            'ファイル終端まで128バイトずつ読み込む

            Dim strLine As String                       '全体行データ
            Dim rowData As System.Data.DataRow
            'データテーブル取込用変数作成
            Dim strDENP As String = ""                '伝票番号
            Dim strTenpo As String = ""               '店舗
            Dim strDenKubun As String = ""            '伝票区分
            Dim strHdate As String = ""               '日付
            Dim strNdate As String = ""               '納品日
            Dim strSire As String = ""                '仕入先
            Dim intFlag As Integer = 0            'チェック用フラグ
            Do While (True)
                Dim intLength As Integer = fs.Read(byteData, 0, byteData.Length)
                If intLength = 0 Then Exit Do
                'ShiftJISへ変換
                strLine = System.Text.Encoding.GetEncoding(932).GetString(byteData)
                rowData = dataTable.NewRow

                ' Header layout by character position: slip number 3-11, store 16-20, class 25-26,
                ' the two six-digit dates 27-32 and 33-38, and supplier 39-44.
                If strLine.Substring(0, 1) = "B" Then
                    strDENP = strLine.Substring(3, 9)
                    strTenpo = strLine.Substring(16, 5)
                    strDenKubun = strLine.Substring(25, 2)

                    ' The six date digits get "20" in front, forming the eight-digit value that
                    ' sub実行処理 stores and formats as 0000/00/00.
                    strHdate = "20" & strLine.Substring(27, 6)

                    strNdate = "20" & strLine.Substring(33, 6)
                    strSire = strLine.Substring(39, 6)
                    ' intFlag is set to 1 by the first header and never reset, so the first lines
                    ' of later slips are flagged too.
                    intFlag = 1
                    ' Each header record is appended to strHead with a line break, for display in
                    ' txtヘッダ.
                    strHead = strHead & strLine & vbCrLf

                ElseIf strLine.Substring(0, 1) = "D" Then
                    ' A detail row copies the header values held since the last B record. Its own
                    ' fields are the line at 3-4, the JAN at 5-17, then quantity fields at 18-33,
                    ' unit prices at 34-49 and amounts at 50-69.
                    rowData("DENP") = strDENP                              '伝票番号
                    rowData("TENPO") = strTenpo                            '店舗
                    rowData("DENKUBN") = strDenKubun                       '伝票区分
                    rowData("HDATE") = strHdate                            '日付
                    rowData("NDATE") = strNdate                            '納品日
                    rowData("SIIRE") = strSire                             '仕入先
                    rowData("GYO") = strLine.Substring(3, 2)               '行
                    rowData("JAN") = strLine.Substring(5, 13)              'JANコード
                    rowData("IRISU") = strLine.Substring(18, 4)            '入数
                    rowData("KOSU") = strLine.Substring(22, 4)             '個数
                    rowData("TANI") = strLine.Substring(26, 2)             '単位
                    rowData("KOSU2") = strLine.Substring(28, 6)            '個数2
                    rowData("DKIN") = strLine.Substring(34, 9)             '原単価
                    rowData("UKIN") = strLine.Substring(43, 7)             '売単価
                    rowData("DKEI") = strLine.Substring(50, 10)            '原金額
                    rowData("UKEI") = strLine.Substring(60, 10)            '売金額

                    ' FLAG is 1 only on line "01" of a slip that follows a header. sub実行処理 counts
                    ' these flags to get the number of slips and size the total arrays. Detail
                    ' rows before the first header get 0 because intFlag starts at 0.
                    If strLine.Substring(3, 2) = "01" Then
                        rowData("FLAG") = intFlag
                    Else
                        rowData("FLAG") = 0
                    End If

                    dataTable.Rows.Add(rowData)

                Else
                    ' 読込んだデータがBもしくはDで始まらない場合にnullを返す
                    Return Nothing
                End If
            Loop
            fs.Close()
        End Using

        ' An empty file yields an empty table, which sub実行処理 rejects with its no-data message.
        Return dataTable

    End Function
    '仕入明細配列
    Public Sub SubSITZM_配列_ReDim(ByVal intMAX As Integer)
        ' Resizes every Mm detail array of gobjSITZ to upper bound intMAX with ReDim Preserve,
        ' keeping the values in slots up to intMAX and dropping any above. sub実行処理 calls it to
        ' shrink the arrays by one when a product is missing. With three rows and the second
        ' skipped, intCounts drops from 3 to 2, the arrays are cut to upper bound 2, the key steps
        ' back to 0 and the third row fills slot 1. Any new Mm array must be added here too, or it
        ' keeps its old length.
        With gobjSITZ
            ReDim Preserve .MmintPRSEQ(intMAX)          'プレメモシーケンス
            ReDim Preserve .MmintPRMODE(intMAX)         'プレメモモード
            ReDim Preserve .MmintPRTYPE(intMAX)
            ReDim Preserve .MmintKAISYA(intMAX)        '会社
            ReDim Preserve .MmintSDATE(intMAX)
            ReDim Preserve .MmintTENPO(intMAX)
            ReDim Preserve .MmintKUBN(intMAX)
            ReDim Preserve .MmintMKUBN(intMAX)
            ReDim Preserve .MmintSIIRE(intMAX)
            ReDim Preserve .MmintSEQ(intMAX)
            ReDim Preserve .MmintDDATE(intMAX)
            ReDim Preserve .MmintDENP(intMAX)
            ReDim Preserve .MmintGYO(intMAX)
            ReDim Preserve .MmintBGYO(intMAX)
            ReDim Preserve .MmlngTANTO(intMAX)
            ReDim Preserve .MmintMAKER(intMAX)
            ReDim Preserve .MmintBUMON(intMAX)
            ReDim Preserve .MmlngJAN(intMAX)
            ReDim Preserve .MmintTOKUBAI(intMAX)
            ReDim Preserve .MmintHAHOU(intMAX)
            ReDim Preserve .MmintITAK(intMAX)
            ReDim Preserve .MmintTAXKUBN(intMAX)
            ReDim Preserve .MmdecKOSU(intMAX)
            ReDim Preserve .MmdecDKIN(intMAX)
            ReDim Preserve .MmdecDKINS(intMAX)
            ReDim Preserve .MmdecDKINN(intMAX)
            ReDim Preserve .MmdecUKIN(intMAX)
            ReDim Preserve .MmdecUKINS(intMAX)

            ReDim Preserve .MmdecUKINN(intMAX)
            ReDim Preserve .MmdecDKEI(intMAX)
            ReDim Preserve .MmdecDKEIS(intMAX)
            ReDim Preserve .MmdecDKEIN(intMAX)
            ReDim Preserve .MmdecUKEI(intMAX)
            ReDim Preserve .MmdecUKEIS(intMAX)
            ReDim Preserve .MmdecUKEIN(intMAX)
            ReDim Preserve .MmintZKOSIN(intMAX)
            ReDim Preserve .MmintSETDATE(intMAX)
            ReDim Preserve .MmintHENDATE(intMAX)
            ReDim Preserve .MmintDELDATE(intMAX)
            ReDim Preserve .MmintKOSDATE(intMAX)
            ReDim Preserve .MmintKOSTIME(intMAX)
            ReDim Preserve .MmintTNMTNO(intMAX)
            ReDim Preserve .MmstrPGMID(intMAX)
            ReDim Preserve .MmstrHINBAN(intMAX)
            ReDim Preserve .MmintCOLONO(intMAX)
            ReDim Preserve .MmintSIZENO(intMAX)
            ReDim Preserve .MmintKISETU(intMAX)
            ReDim Preserve .MmdecKKEI(intMAX)
            ReDim Preserve .MmdecKKEIS(intMAX)
            ReDim Preserve .MmdecKKEIN(intMAX)
            ReDim Preserve .MmdecPKEIN(intMAX)
            ReDim Preserve .MmintNDATE(intMAX)
            ReDim Preserve .MmintHSDATE(intMAX)
            ReDim Preserve .MmintHDENP(intMAX)
            ReDim Preserve .MmintHGYO(intMAX)
            ReDim Preserve .MmintMGYO(intMAX)
            ReDim Preserve .MmintCYOUAI(intMAX)
            ReDim Preserve .MmstrCOLOR(intMAX)
            ReDim Preserve .MmstrSSIZE(intMAX)
            ReDim Preserve .MmintSIZEPAT(intMAX)
            ReDim Preserve .MmintMPOS(intMAX)
            ReDim Preserve .MmintNFLAG(intMAX)
            ReDim Preserve .MmdecNKOSU(intMAX)
            ReDim Preserve .MmdecNODKIN(intMAX)
            ReDim Preserve .MmdecNODKINS(intMAX)
            ReDim Preserve .MmdecNNDKIN(intMAX)
            ReDim Preserve .MmdecNNDKINS(intMAX)
            ReDim Preserve .MmdecNRITU(intMAX)
            ReDim Preserve .MmdecNOUKIN(intMAX)
            ReDim Preserve .MmdecNOUKINS(intMAX)
            ReDim Preserve .MmdecNNUKIN(intMAX)
            ReDim Preserve .MmdecNNUKINS(intMAX)
            ReDim Preserve .MmdecNRITUU(intMAX)
            ReDim Preserve .MmintWDKIN(intMAX)
            ReDim Preserve .MmintSENDFLAG(intMAX)
            ReDim Preserve .MmintCLASS(intMAX)
            ReDim Preserve .MmintHINBAN_N(intMAX)
            ReDim Preserve .MmintCOLOR_N(intMAX)
            ReDim Preserve .MmintTEIKA(intMAX)
            ReDim Preserve .MmintTAXNO(intMAX)
            ReDim Preserve .MmdecTAXRATE(intMAX)
            ReDim Preserve .MmintTAXNO_D(intMAX)
            ReDim Preserve .MmdecTAXRATE_D(intMAX)
        End With

    End Sub


End Class

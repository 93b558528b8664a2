' Runs the receivables carry-forward for a range of customers and stores, using a print-range form
' for input and a second form as a review grid. Load opens or adopts the database connection,
' hands it and the common object to the helper objects, and turns the screen-definition XML
' (written with defaults when absent) into shared item, checkbox, radio, header and command
' arrays. Shown shares those arrays with the range form and opens it modally. Its F12 selects
' customers by closing day and fills gdtbMain from three hidden queries per customer. Executing
' from the grid writes all carry-forward records in one transaction.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization
Imports MT0907.ModMT0907_Main
Imports Frmプリント範囲


''' <summary>
''' This form is the Application.Run target. Its Shown handler blocks in the range form's ShowDialog
''' and closes this form when that dialog returns, which ends the message loop. All user interaction
''' goes through the event handlers wired in Shown.
''' </summary>
Public Class mFrmMT0907

    Inherits System.Windows.Forms.Form

    'DBチェック
    Private mblnDBOpen As Boolean
    '画面定義ファイル
    Private mstr画面定義_File As String = "\INI\MT0907_売掛繰越.xml"
    ''' <summary>
    ''' Full path built in subXml_画面定義_Read from Application.StartupPath followed by the relative
    ''' part in mstr画面定義_File. The same relative part is handed to the range form in Shown.
    ''' </summary>
    Private mstrXml画面定義_File As String
    '****************************************************************************************
    '*　プリント範囲画面用            2005/07/10
    '****************************************************************************************
    '画面定義用
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds the raw comma-separated definition lines. It is filled either by deserialization or by
    ''' subXML_NoFile, then split by subXml_to_項目Data; Shown reads Xmlプリンター from it again for the
    ''' header.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData
    ''' <summary>
    ''' XmlSerializer maps each public field of XmlData to an element with the same name, so
    ''' renaming a field means a value in an existing file is no longer loaded into it.
    ''' </summary>
    Private serializer As XmlSerializer = New XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Result flag of the extraction. sub対象得意先条件取得 sets it to the last selected customer index,
    ''' each successful query pass sets it to 1, and subErr_Syori sets it to 0; gFrmプリント範囲_Out opens
    ''' the review grid only when it is above zero.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0                      '処理レコード数
    Private mdecRec_Cnt_M As Decimal = 0                      '処理レコード数_月別
    Private mdecRec_Cnt_T As Decimal = 0                      '処理レコード数_当日
    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    '****************************************************************************************
    '*　コマンド入力用
    '****************************************************************************************
    Private mstrCommand As String
    Private mintStepCo As Integer


    Private mintZan_S As Integer

    Private mintKYAKU As Integer
    Private mintHenpin As Integer
    Private mintTax As Integer
    Private mintSonota As Integer
    Private mintHarai As Integer
    Private mintZan_E As Integer

#Region "Constants"

    '-- 共通ファンクション                                          '---------------
    Private Const C_F終了 As Integer = 1                          'F01終了
    ''' <summary>
    ''' These function-key numbers serve three purposes: indexes into the footer arrays (mcntFP*),
    ''' indexes into Fkey, and the code that gFrmプリント範囲_Out receives in e.
    ''' </summary>
    Private Const C_F中止 As Integer = 3                          'F03中止
    Private Const C_F印刷 As Integer = 5                          'F05印刷
    Private Const C_F即印刷 As Integer = 6                          'F06即印刷
    Private Const C_FＰＤＦ As Integer = 7                          'F07PDF出力
    Private Const C_FＣＳＶ As Integer = 8                          'F08CSV書出し
    Private Const C_F実行 As Integer = 12                         'F12
    Private Const C_F担当 As Integer = 13                         'F13担当者
    Private Const C_F設定 As Integer = 17                         'F17設定

    '-- コントロール配列                                            '---------------
    Private Const C_RBN1_1 As Integer = 31                       '対象項目
    Private Const C_RBN1_2 As Integer = 32                       '対象項目
    Private Const C_RBN1_3 As Integer = 33                       '対象項目
    Private Const C_RBN1_4 As Integer = 34                       '対象項目
    Private Const C_RBN1_5 As Integer = 35                       '対象項目
    Private Const C_RBN1_6 As Integer = 36                       '対象項目
    Private Const C_RBN2_1 As Integer = 41                       '対象項目
    Private Const C_RBN2_2 As Integer = 42                       '対象項目
    Private Const C_RBN2_3 As Integer = 43                       '対象項目
    Private Const C_RBN2_4 As Integer = 44                       '対象項目
    Private Const C_RBN2_5 As Integer = 45                       '対象項目
    Private Const C_RBN2_6 As Integer = 46                       '対象項目
    Private Const C_RBN3_1 As Integer = 51                       '対象項目
    Private Const C_RBN3_2 As Integer = 52                       '対象項目
    Private Const C_RBN3_3 As Integer = 53                       '対象項目
    Private Const C_RBN3_4 As Integer = 54                       '対象項目
    Private Const C_RBN3_5 As Integer = 55                       '対象項目
    Private Const C_RBN3_6 As Integer = 56                       '対象項目
    '-- 項目位置                                                    '---------------
    Private Const C_店舗 As Integer = 1                          '店舗
    ''' <summary>
    ''' Indexes into gudt項目Data, one for each row that subXml_to_項目Data fills from a line of the
    ''' definition XML; row 0 holds the title.
    ''' </summary>
    Private Const C_年月 As Integer = 2                          '年月
    Private Const C_日付 As Integer = 3                          '日付
    Private Const C_大分 As Integer = 4                          '大分類
    Private Const C_分類 As Integer = 5                          '中分類
    Private Const C_部門 As Integer = 6                          '小分類
    Private Const C_仕入先 As Integer = 7                          '仕入先
    Private Const C_メーカー As Integer = 8                          'メーカー
    Private Const C_商品 As Integer = 9                          '商品
    Private Const C_得意先 As Integer = 10                         '得意先
    Private Const C_担当者 As Integer = 11                         '担当者
    Private Const C_担当者変更 As Integer = 91                         '担当者仮
    Private Const C_クラス As Integer = 12                         'クラス
    Private Const C_委託 As Integer = 13                         '委託
    Private Const C_レポート As Integer = 14                         '対象締日
    Private Const C_レジ As Integer = 15                         'レジ番号
    Private Const C_締日 As Integer = 16                         '締日

    '-- 項目位置                                                    '---------------
    Private Const C_店舗F As Integer = 1                          '店舗
    ''' <summary>
    ''' Codes for the From text boxes are odd, and each matching To code in the next block is one
    ''' higher. gFrmプリント範囲_TxtChg compares the code it receives with C_レポートF.
    ''' </summary>
    Private Const C_年月F As Integer = 3                          '年月
    Private Const C_日付F As Integer = 5                          '日付
    Private Const C_大分F As Integer = 7                          '大分類
    Private Const C_分類F As Integer = 9                          '中分類
    Private Const C_部門F As Integer = 11                         '小分類
    Private Const C_仕入先F As Integer = 13                         '仕入先
    Private Const C_メーカーF As Integer = 15                         'メーカー
    Private Const C_商品F As Integer = 17                         '商品
    Private Const C_得意先F As Integer = 19                         '得意先
    Private Const C_担当者F As Integer = 21                         '担当者
    Private Const C_クラスF As Integer = 23                         'クラス
    Private Const C_委託F As Integer = 25                         '委託
    Private Const C_レポートF As Integer = 27                         '対象締日
    Private Const C_レジF As Integer = 29                         'レジ番号

    '-- 項目位置                                                    '---------------
    Private Const C_店舗T As Integer = 2                          '店舗
    Private Const C_年月T As Integer = 4                          '年月
    Private Const C_日付T As Integer = 6                          '日付
    Private Const C_大分T As Integer = 8                          '大分類
    Private Const C_分類T As Integer = 10                         '中分類
    Private Const C_部門T As Integer = 12                         '小分類
    Private Const C_仕入先T As Integer = 14                         '仕入先
    Private Const C_メーカーT As Integer = 16                         'メーカー
    Private Const C_商品T As Integer = 18                         '商品
    Private Const C_得意先T As Integer = 20                         '得意先
    Private Const C_担当者T As Integer = 22                         '担当者
    Private Const C_クラスT As Integer = 24                         'クラス
    Private Const C_委託T As Integer = 26                         '委託
    Private Const C_レポートT As Integer = 28                         '対象締日
    Private Const C_レジT As Integer = 30                         'レジ番号

    '-- チェックボックス用                              '-----------------
    Private Const C_チェック1 As Integer = 1                          'チェック1
    ''' <summary>
    ''' Indexes into the checkbox and radio definition arrays, filled from Xmlチェック1/2 and Xmlラジオ1–3.
    ''' They are also the codes that the Chk/Rbn change handlers compare.
    ''' </summary>
    Private Const C_チェック2 As Integer = 2                          'チェック2
    '-- ラジオボックス用                                '----------------
    Private Const C_ラジオ1 As Integer = 1                          'ラジオ1
    Private Const C_ラジオ2 As Integer = 2                          'ラジオ2
    Private Const C_ラジオ3 As Integer = 3                          'ラジオ3

    '帳票ヘッダー用
    Private Const C_ヘッダー1 As Integer = 1                        'ヘッダー1
    ''' <summary>
    ''' The header constants have two roles: indexes into gudt帳票ヘッダー項目Data, and the first four field
    ''' positions read from each header line.
    ''' </summary>
    Private Const C_ヘッダー2 As Integer = 2                        'ヘッダー2
    Private Const C_ヘッダー3 As Integer = 3                        'ヘッダー3
    Private Const C_ヘッダー4 As Integer = 4                        'ヘッダー4

    '表印刷区分
    Private Const C_基本 As Integer = 0
    Private Const C_バラ As Integer = 1
    Private Const C_P部門売上 As Integer = 1
    Private Const C_P商品売上 As Integer = 1
    Private Const C_Pメーカー売上 As Integer = 1

#End Region

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' Runs the message loop on this form. The program ends when Shown closes it after the
        ' range form's dialog returns.
        System.Windows.Forms.Application.Run(New mFrmMT0907())
    End Sub
#Region "Frm処理"
    '******************************************************************************
    '*　フォームクローズ処理                                            2005/07/10
    '*
    '******************************************************************************
    Private Sub mFrmMT0907_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '''-- 初期情報書込み  ------------------------
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")       '担当者
        ' Together with the operator number above, the level is stored back as text: operator 42
        ' becomes "00042" and level 3 becomes "3". Both values are assigned before psb共通終了 is
        ' called.
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")  '担当者Level

        ' A fully successful CSV write updates gstrIniCSV_WRITE_PATHLast. Copying it here carries
        ' the last folder into the initial settings.
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast 'CSV書込保存場所


        'DBクローズ
        gobjCommDB.psb共通終了()
        ' mblnDBOpen is True only when Load opened the connection itself. A connection that was
        ' already open and was adopted from mcnnMate is left open.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If

        '//////////////////////////////////////////////////////////////////////////////
        '共通クラス破棄'
        '//////////////////////////////////////////////////////////////////////////////
        gobjCommDB = Nothing
        ' gobjCommDB has just been released. After this point any handler that still ran would
        ' find these references set to Nothing.
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjKMF = Nothing
        gobjSystm = Nothing
        gobjSname = Nothing
        gobjTaxMF = Nothing
        gFrmMs_Get = Nothing
        gFrm買掛売掛明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub
    '******************************************************************************
    '*　フォームロード処理                                              2005/07/10
    '*
    '******************************************************************************
    Private Sub mFrmMT0907_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Version text for slot 2 of the range form's header.
        gstrVER = "Ver " & Me.ProductVersion
        ' The startup folder is the base for both the INI path given to gobjCommDB and the
        ' definition XML path.
        gstrAPL_PATH = Application.StartupPath

        '基底クラスに値をセット
        gobjCommDB.mstrPATH = gstrAPL_PATH                                   'ＩＮＩパス

        '共通処理開始
        If gobjCommDB.pfc共通開始 = True Then
        Else
            ' End stops the process at once without raising FormClosed, so on this path nothing is
            ' written back to the initial settings.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        'DB接続
        If mcnnMate.State = System.Data.ConnectionState.Closed Then
            ' A connection is opened here only when the shared one is closed; mblnDBOpen then
            ' records that this form owns it.
            If gobjCommDB.pfcDBOpen() = True Then
            Else
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            ' Stored back into mcnnMate so that code using it directly, such as BeginTransaction
            ' in Fnc売掛繰越_実行, works on the same object the helpers receive below.
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            ' An already open connection is adopted instead, and FormClosed will not close it.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        '****************************************************************************************
        '*
        '*　子供クラスへＤＢ接続コピーすること
        '*
        '****************************************************************************************
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate        'コネクション

        ' Every helper gets this one connection. Fnc売掛繰越_実行 begins its transaction on mcnnMate and
        ' hands it to gobjURTZ, so commands sent over a different connection would fall outside
        ' that transaction.
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate        'コネクション

        gobjKMF.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjTaxMF.mcnnMate = gobjCommDB.mcnnMate
        gobjURTZ.mcnnMate = gobjCommDB.mcnnMate        'コネクション

        gobjSystm.mcnnMate = gobjCommDB.mcnnMate        'コネクション

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        ' The detail query form, used by the three extraction passes as a hidden query runner,
        ' receives the connection under the name gcnnMate.
        gFrm買掛売掛明細.gcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        '****************************************************************************************
        '*
        '*　子供クラスへ共通クラスコピーすること
        '*
        '****************************************************************************************
        gobjTenpo.mobjcommDB = gobjCommDB               '共通クラス

        ' Each helper receives the same gobjCommDB instance; the range form receives it under the
        ' field name gobjCommDB.
        gobjBumon.mobjcommDB = gobjCommDB               '共通クラス

        gobjKMF.mobjcommDB = gobjCommDB                 '共通クラス

        gobjSystm.mobjcommDB = gobjCommDB               '共通クラス

        gobjSyohn.mobjcommDB = gobjCommDB               '共通クラス

        gobjSname.mobjcommDB = gobjCommDB               '共通クラス

        gobjTaxMF.mobjcommDB = gobjCommDB               '共通クラス

        gobjURTZ.mobjcommDB = gobjCommDB               '共通クラス

        gFrmプリント範囲.gobjCommDB = gobjCommDB
        '---- システム日付取得 -----
        gobjCommDB.pfcGetSysdate()

        ' pfcGetSysdate must run first, because these two lines read the date and time it stores.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Initial settings are copied into module-level globals, and the code in this form reads
        ' the globals from here on. FormClosed writes the operator, level and last CSV folder
        ' back.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社         'システム会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗         'システム店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称         '店舗名称
        gstrName = gstrIni名称                              'ヘッダー店舗名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末         'システム端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者              'システム担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル          'システムオラクル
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
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level  '端末レベル
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level  '担当者Level

        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode

        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo

        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日

        ' Command() returns the command-line arguments. It must be captured before
        ' subXml_画面定義_Read, whose conversion step splits mstrCommand into gudtCommandData.
        mstrCommand = Command()
        ' Fills gudt項目Data and the checkbox, radio, header and command arrays that Shown then
        ' hands to the range form.
        Call subXml_画面定義_Read()     '初期ファイル定義読込み

        '期首、締日の取得
        gobjSystm.subシステム_Clear_All()                                           'システムクラス用初期化
        ' The company key must be set before fncシステム_get runs. The fiscal start month and closing
        ' day read back from element 0 are later used by subDate_get.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' Builds the gdtbMain schema once at start-up. A second call would try to add column names
        ' that already exist in the table.
        subMainDataTable_Set()

    End Sub
    ''' <summary>
    ''' Configures the review form and the range form, wires their events, and then blocks in the
    ''' range form's ShowDialog. When that dialog closes, this form closes and the program ends.
    ''' </summary>
    Private Sub FrmMT0907_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim IntI As Integer
        Dim intDD As Integer

        ' Default target closing day: today's day of the month. Days 29–31 are replaced by 99
        ' (month end) because the field accepts only 1–28 and 99. Example: on the 30th intDD
        ' becomes 99; on the 12th it stays 12.
        intDD = CInt(Format(Now, "dd"))    '本日
        If intDD > 28 Then
            intDD = 99
        End If

        ' The review form gets its own header and footer, with only F1 (back) and F12 (execute)
        ' enabled. Its Frm売掛繰越_Out event is what runs the carry-forward.
        With gFrm売掛繰越
            .CntHP.mcntHP_Init()

            .CntHP.mcntHP_NAME(0) = "売 掛 繰 越 実 行"

            .CntHP.mcntHP_Disp() 'View

            .CntFP.mcntFP_Init()
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "戻る"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black

            '-- 実行
            .CntFP.mcntFPintF_FUNC(C_F実行) = True
            .CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
            .CntFP.mcntFPstrB_NAME(C_F実行) = "実行"
            .CntFP.mcntFPcolBColor(C_F実行) = Color.White
            .CntFP.mcntFPcolFColor(C_F実行) = Color.Black

            '-- View
            .CntFP.cntsubFP_Disp(1)

            AddHandler .Frm売掛繰越_Out, AddressOf Frm売掛繰越_out
        End With

        '印刷中ーーーー排他制御
        mblnFrmChg_Cancel = True
        ' All change handlers return at once while mblnFrmChg_Cancel is True. As a result, the
        ' text and check changes made during this setup trigger no validation, field switching or
        ' focus moves.
        With gFrmプリント範囲
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
            '１番目登録でこのパラメータをセットする
            .mstr画面定義_File = mstr画面定義_File

            ' ReDim allocates a new array, and the next line replaces it. Array assignment copies
            ' the reference, so the range form and this module then share one array, and a write
            ' through either name is seen by both.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ' Runs after the radio array has been shared, so the option it presets from the
            ' command line reaches the range form.
            Call subCommand_処理()

            ' Shared the same way. gudt項目Data(C_レポート) is changed further down, before the dialog
            ' opens, and the form sees that change.
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' The title comes from field 17 (Memo1) of the title line. The window text removes
            ' every full-width and half-width space, so a spaced-out title reads as one word after
            ' gstrPGMID.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            ' Header slots: 0 is the title, 1 the store name, 2 the version, and 3–8 the store,
            ' terminal and operator labels and values. Slot 8 is later read back as the operator
            ' number.
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            ' Header slot 11 shows the printer only when the definition names a non-blank one;
            ' with the default empty name it stays unset.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp() 'View

            .CntFP.mcntFP_Init()
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red
            '-- 印刷
            .CntFP.mcntFPintF_FUNC(C_F印刷) = False
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示

            '-- 即印刷
            .CntFP.mcntFPintF_FUNC(C_F即印刷) = False
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字

            '-- ＰＤＦ
            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = False
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ
            '-- CSV
            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = False
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            '-- 実行
            .CntFP.mcntFPintF_FUNC(C_F実行) = True
            .CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
            .CntFP.mcntFPstrB_NAME(C_F実行) = "抽出"
            .CntFP.mcntFPcolBColor(C_F実行) = Color.White
            .CntFP.mcntFPcolFColor(C_F実行) = Color.Black

            '-- 担当
            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black

            '-- 設定
            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            ' Copies the enabled state of keys 1–24 into Fkey. For the keys they name, the
            ' explicit Fkey assignments further down take precedence over these copied values.
            For IntI = 1 To 24
                .Fkey(IntI) = .CntFP.mcntFPintF_FUNC(IntI)
            Next

            '-- View
            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            ' Set again as a zero-padded number because the carry-forward code reads this header
            ' slot back with CInt to get the operator. Example: "00042" gives 42.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            '-- Key

            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = False
            .Fkey(C_F即印刷) = False
            .Fkey(C_FＰＤＦ) = False
            .Fkey(C_FＣＳＶ) = False
            .Fkey(C_F実行) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True
            .subFkey_Function()

            ' Puts the default closing day computed above into the shared item array before the
            ' dialog opens. With 99 the field starts at month end.
            gudt項目Data(C_レポート).mlngInitFrom = intDD

            ' The customer range fields stay disabled until chk1_1 is checked. gFrmプリント範囲_Chk1Chg
            ' switches them on, or resets them to the full range when the box is cleared.
            .txt得意先From.Enabled = False
            .txt得意先To.Enabled = False

            ' Change handlers are enabled only now, just before the modal dialog takes over.
            mblnFrmChg_Cancel = False
            .ShowDialog()
            ' Closing this form ends Application.Run, so returning from the range dialog ends the
            ' program.
            Me.Close()
        End With
    End Sub
#End Region


#Region "コマンド処理"
    '******************************************************************************
    '*　コマンド処理                                                    2005/07/10
    '*
    '******************************************************************************
    Private Sub subCommand_処理()
        ' Presets radio group 2 from the first command-line field, and only when that group's flag
        ' in the definition is 1 (the default definition has 0). An empty field, a non-numeric
        ' value, 0, or a value outside 1–6 selects option 6; "3" selects option 3. An empty
        ' command line splits into one empty field, which compares equal to Nothing and so selects
        ' option 6.
        Dim iRbn2 As Integer

        With gFrmプリント範囲
            iRbn2 = C_ラジオ2

            If .gudtラジオボックス項目Data(iRbn2).mintFlag = 1 Then
                If gudtCommandData(1).mstrConnand = Nothing Then
                    .gudtラジオボックス項目Data(iRbn2).mblnchkNm6_Chk = True
                ElseIf IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                    .gudtラジオボックス項目Data(iRbn2).mblnchkNm6_Chk = True
                ElseIf CInt(gudtCommandData(1).mstrConnand) = 0 Then
                    .gudtラジオボックス項目Data(iRbn2).mblnchkNm6_Chk = True
                Else
                    Select Case CInt(gudtCommandData(1).mstrConnand)
                        Case 1
                            .gudtラジオボックス項目Data(iRbn2).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(iRbn2).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(iRbn2).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(iRbn2).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(iRbn2).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(iRbn2).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(iRbn2).mblnchkNm6_Chk = True
                    End Select
                End If
            End If

        End With

    End Sub
#End Region

#Region "項目定義Xml"
    '******************************************************************************
    '*　ＸＭＬの項目定義を取得し、項目定義に初期化
    '*
    '******************************************************************************
    Private Sub subXml_画面定義_Read()
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        Dim srXml_Read As StreamReader
        '画面定義の読込みStream
        If File.Exists(mstrXml画面定義_File) Then                          'ファイルの有無
            ' The reader is opened only when the file exists. Otherwise the defaults are built and
            ' written first, so the next start reads them from disk.
            srXml_Read = New StreamReader(mstrXml画面定義_File, Shift_JIS)           '画面定義ＸＭＬを読込む
            Try


                '項目定義取得Xmlの読込み
                mXml画面定義 = serializer.Deserialize(srXml_Read)
                ' With Option Strict Off, the Object returned by Deserialize on the line above is
                ' converted to XmlData implicitly.
                srXml_Read.Close()
                ' Conversion runs only after a successful read. An exception in either step shows
                ' message 90 and ends the program, so a line with a bad number or too few fields
                ' stops start-up.
                Call subXml_to_項目Data()
            Catch A As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                srXml_Read.Close()
                End
            End Try
        Else
            ' The defaults are written to the same path that a later start checks with
            ' File.Exists.
            Call subXML_NoFile()
            Call subXml_to_項目Data()       'Xml内容を項目定義に変換

        End If
    End Sub
    '******************************************************************************
    '*　項目定義ＸＭＬファイル定義                                      2005/09/22
    '*
    '******************************************************************************
    Private Sub subXML_NoFile()
        ' Builds a complete default definition in mXml画面定義 and saves it. Each item line is
        ' comma-separated in the column order given by the Xml名称 line, which only documents the
        ' columns and is not split. Field 0 is the use marker, and fields 1–18 are read by
        ' sub各項目定義変換処理: name, flag, key, X, Y, index, tab stop, home, order, note flag, note text,
        ' to-text flag, initial from, initial to, max bytes, copy flag and two memos.
        Dim sw項目定義_Write As StreamWriter

        '****************************************************************************************
        '*
        '*　項目定義書込み
        '*　項目定義は作成する画面に順じて作成する
        '*　項目定義と書込み内容を連動して変更する
        '*　作成後は、順をチェックする
        '*
        '****************************************************************************************
        '--- 項目定義書込み
        mXml画面定義.Xml名称 = "Dummy,Name              ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' Memo1 (field 17) of this line becomes the title that Shown reads from
        ' gudt項目Data(0).mstrMemo1.
        mXml画面定義.Xmlタイトル = "Use   ,             ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,売 掛 繰 越 (締日処理)     　                               ,                  ,"
        ' Reading the numeric fields of the store line as an example: flag 0001 is 1, X 0220 is
        ' 220, initial from 0000000000000 is 0, initial to 0000000099999 is 99999, and max bytes
        ' is 5.
        mXml画面定義.Xml店舗 = "Use   　　,店舗コード*: ,0001,001,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Use       ,基準年月*:   ,0000,002,0220,0176,0002,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Use       ,締め日付*:   ,0001,003,0220,0236,0004,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000008,00000000,日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Notuse  ,大分類*:     ,0000,004,0220,0232,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Notuse    ,分類*:       ,0000,005,0220,0232,0000,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Notuse    ,部門*:       ,0000,006,0220,0282,0000,0001,0005,00001,0000,部門                  ,000000000,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml得意先 = "NotUse  ,得意先*:     ,0000,007,0220,0365,0000,0001,0008,00001,0000,得意先                ,000000001,0000000000000,0000000999999,0000000006,00000001,得意先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Notuse,メーカー*:   ,0000,008,0220,0382,0000,0001,0009,00001,0000,メーカー              ,000000000,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Notuse    ,商品*:       ,0000,009,0220,0332,0000,0001,0101,00001,0000,商品　　              ,000000000,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Use     ,得意先*:     ,0001,010,0220,0365,0005,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Notuse  ,担当者*:   　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Notuse  ,クラス*:   　,0000,012,0220,0432,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Notuse    ,委託   :     ,0000,013,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        ' The closing-day line: two bytes, initial to 9999. Shown later replaces its initial from
        ' value with today's day or 99.
        mXml画面定義.Xmlレポート = "Use　 ,対象締日 :   ,0001,015,0220,0201,0003,0001,0999,00001,0000,00-基準日付 ??-締日基準 ,000000000,0000000000000,0000000009999,0000000002,00000001,締日を設定してください。　１～２８＝締日　９９＝月末,                  ,"
        mXml画面定義.Xmlレジ = "NotUse    ,レジ番号 :   ,0000,015,0220,0480,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Checkbox lines: field 0 is the use marker, 1 the flag, 2 the group caption, 3–6 the
        ' location and size, and then six groups of flag, X, Y and caption in fields 7–30, as read
        ' by subチェックボックス定義変換処理. Box 1 is the customer-range switch handled in gFrmプリント範囲_Chk1Chg.
        mXml画面定義.Xmlチェック1 = "Use     ,1,得意先指定　  ,220,300,590,062,1,152,024,指定する  ,0,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
        mXml画面定義.Xmlチェック2 = "NotUse  ,0,明細プリント  ,220,500,590,062,1,152,024,明細行プリントする,0,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
        ' Radio lines use the same 31-field layout as the checkbox lines, and all three default to
        ' flag 0.
        mXml画面定義.Xmlラジオ1 = "　使用禁止,0,対象項目  　  ,020,114,190,180,1,040,040,部門別    ,1,040,080,商品別    ,1,040,120,メーカー別,0,040,150,クラス別  ,0,588,024,NotUse    ,0,588,024,NotUse  ,,,"
        mXml画面定義.Xmlラジオ2 = "　使用禁止,0,対象カレンダー,020,114,190,220,1,040,040,部　門    ,1,040,080,商　品    ,1,040,120,メーカー  ,0,040,160,４半期    ,0,040,200,年　次    ,1,040,240,期間指定,,,"
        mXml画面定義.Xmlラジオ3 = "　使用禁止,0,月範囲は      ,220,480,590,062,1,152,024,カレンダー,1,338,024,締日単位  ,0,040,110,NotUse    ,0,040,150,NotUse    ,0,040,190,NotUse    ,0,060,240,NotUse  ,,,"

        ' Trailing empty fields pad every header line out to the positions that sub帳票ヘッダー項目定義変換処理
        ' reads.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,    ,        ,         ,        ,        ,      ,日売上,        ,        ,      ,週売上,        ,        ,      ,月売上,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,商品,商品名称,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' An empty printer name leaves gstrPrinterNm empty and keeps header slot 11 unset.
        mXml画面定義.Xmlプリンター = ""

        'StreamWriterクラスのインスタンスを作成する
        sw項目定義_Write = New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        ' The writer was created with append False, so any existing file is replaced. Close
        ' flushes the Shift_JIS text to disk.
        serializer.Serialize(sw項目定義_Write, mXml画面定義)
        sw項目定義_Write.Close()
    End Sub
    '******************************************************************************
    '*　ＸＭＬ変換処理 --> 項目定義へ  Xml --> gudt項目                   2005/07/24
    '*
    '******************************************************************************
#Region "項目定義"
    ''' <summary>
    ''' Converts each definition line by splitting it on commas and copying the fields into the
    ''' array slot given by the constants. It then records the printer name and parses the command
    ''' line into gudtCommandData.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        gudt項目Data(0).mintHome = 14

        'タイトル　項目定義へ
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        ' Index 0 takes the title line, so the title's name, flags and memo land in gudt項目Data(0).
        Call sub各項目定義変換処理(strData, 0)
        '店舗　項目定義へ
        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, C_店舗)
        '年月　項目定義へ
        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, C_年月)
        '日付　項目定義へ
        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, C_日付)
        '大分類
        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, C_大分)
        '分類　項目定義へ
        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, C_分類)
        '部門　項目定義へ
        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, C_部門)
        '得意先　項目定義へ
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, C_得意先)
        'メーカー　項目定義へ
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, C_メーカー)

        '商品　項目定義へ
        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, C_商品)
        '得意先　項目定義へ
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, C_得意先)
        '担当　項目定義へ
        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, C_担当者)
        'クラス　項目定義へ
        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, C_クラス)
        '委託　項目定義へ
        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, C_委託)
        '対象締日　項目定義へ
        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, C_レポート)
        'レジ　項目定義へ
        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, C_レジ)

        'チェック　項目定義へ
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, C_チェック1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, C_チェック2)
        'ラジオ　項目定義へ
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ3)


        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)

        ' Printer name as read from the definition; empty with the defaults.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'コマンドデータの取得
        strData = Split(mstrCommand, ",")
        ' mstrCommand was filled in Load just before this conversion ran.
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub
    ''' <summary>
    ''' Copies up to the first five comma fields of the command line into gudtCommandData(1)–(5).
    ''' Further fields are ignored, and slots with no field are left untouched. Example: "0,2" sets
    ''' slot 1 to "0" and slot 2 to "2".
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim aryInt As Integer

        For aryInt = 0 To strData.GetUpperBound(0)
            With Me
                Select Case aryInt

                    Case 0
                        '実行日付
                        gudtCommandData(1).mstrConnand = strData(0)
                    Case 1

                        'ﾌﾟﾘﾝﾀｰ番号
                        gudtCommandData(2).mstrConnand = strData(1)

                    Case 2
                        '処理選択
                        gudtCommandData(3).mstrConnand = strData(2)
                    Case 3
                        gudtCommandData(4).mstrConnand = strData(3)
                    Case 4
                        '開始、終了
                        gudtCommandData(5).mstrConnand = strData(4)

                End Select
            End With
        Next

    End Sub

    ''' <summary>
    ''' Reads fields 1 to 30, so a header line with fewer than 31 fields raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        Dim aryInt As Integer

        ' intI selects which header row, 1–4, is filled.
        aryInt = intI

        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm1 = strData(C_ヘッダー1)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm2 = strData(C_ヘッダー2)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm3 = strData(C_ヘッダー3)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm4 = strData(C_ヘッダー4)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(aryInt).mstrHeaderNm30 = strData(30)

    End Sub
    ''' <summary>
    ''' Copies one 31-field checkbox line into gudtチェックボックス項目Data(intI). Numbers go through CInt and
    ''' flags through CBool, so "0" gives False and "1" True. A non-numeric value in one of those
    ''' positions raises an exception, which subXml_画面定義_Read turns into message 90 and program end
    ''' when the line came from the file.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        Dim aryInt As Integer

        aryInt = intI
        gudtチェックボックス項目Data(aryInt).mintFlag = CInt(strData(1))
        gudtチェックボックス項目Data(aryInt).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(aryInt).mintLocationX = CInt(strData(3))
        gudtチェックボックス項目Data(aryInt).mintLocationY = CInt(strData(4))
        gudtチェックボックス項目Data(aryInt).mintSizeWidth = CInt(strData(5))
        gudtチェックボックス項目Data(aryInt).mintSizeHeight = CInt(strData(6))
        gudtチェックボックス項目Data(aryInt).mblnchkNm1Flag = CBool(strData(7))
        gudtチェックボックス項目Data(aryInt).mintchkNm1_X = CInt(strData(8))
        gudtチェックボックス項目Data(aryInt).mintchkNm1_Y = CInt(strData(9))
        gudtチェックボックス項目Data(aryInt).mstrchkNm1 = strData(10)
        gudtチェックボックス項目Data(aryInt).mblnchkNm2Flag = CBool(strData(11))
        gudtチェックボックス項目Data(aryInt).mintchkNm2_X = CInt(strData(12))
        gudtチェックボックス項目Data(aryInt).mintchkNm2_Y = CInt(strData(13))
        gudtチェックボックス項目Data(aryInt).mstrchkNm2 = strData(14)
        gudtチェックボックス項目Data(aryInt).mblnchkNm3Flag = CBool(strData(15))
        gudtチェックボックス項目Data(aryInt).mintchkNm3_X = CInt(strData(16))
        gudtチェックボックス項目Data(aryInt).mintchkNm3_Y = CInt(strData(17))
        gudtチェックボックス項目Data(aryInt).mstrchkNm3 = strData(18)
        gudtチェックボックス項目Data(aryInt).mblnchkNm4Flag = CBool(strData(19))
        gudtチェックボックス項目Data(aryInt).mintchkNm4_X = CInt(strData(20))
        gudtチェックボックス項目Data(aryInt).mintchkNm4_Y = CInt(strData(21))
        gudtチェックボックス項目Data(aryInt).mstrchkNm4 = strData(22)
        gudtチェックボックス項目Data(aryInt).mblnchkNm5Flag = CBool(strData(23))
        gudtチェックボックス項目Data(aryInt).mintchkNm5_X = CInt(strData(24))
        gudtチェックボックス項目Data(aryInt).mintchkNm5_Y = CInt(strData(25))
        gudtチェックボックス項目Data(aryInt).mstrchkNm5 = strData(26)
        gudtチェックボックス項目Data(aryInt).mblnchkNm6Flag = CBool(strData(27))
        gudtチェックボックス項目Data(aryInt).mintchkNm6_X = CInt(strData(28))
        gudtチェックボックス項目Data(aryInt).mintchkNm6_Y = CInt(strData(29))
        gudtチェックボックス項目Data(aryInt).mstrchkNm6 = strData(30)

    End Sub

    ''' <summary>
    ''' Same layout and conversions as the checkbox line, written into gudtラジオボックス項目Data.
    ''' subCommand_処理 later presets one of the six options.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        Dim aryInt As Integer

        aryInt = intI

        gudtラジオボックス項目Data(aryInt).mintFlag = CInt(strData(1))
        gudtラジオボックス項目Data(aryInt).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(aryInt).mintLocationX = CInt(strData(3))
        gudtラジオボックス項目Data(aryInt).mintLocationY = CInt(strData(4))
        gudtラジオボックス項目Data(aryInt).mintSizeWidth = CInt(strData(5))
        gudtラジオボックス項目Data(aryInt).mintSizeHeight = CInt(strData(6))
        gudtラジオボックス項目Data(aryInt).mblnchkNm1Flag = CBool(strData(7))
        gudtラジオボックス項目Data(aryInt).mintchkNm1_X = CInt(strData(8))
        gudtラジオボックス項目Data(aryInt).mintchkNm1_Y = CInt(strData(9))
        gudtラジオボックス項目Data(aryInt).mstrchkNm1 = strData(10)
        gudtラジオボックス項目Data(aryInt).mblnchkNm2Flag = CBool(strData(11))
        gudtラジオボックス項目Data(aryInt).mintchkNm2_X = CInt(strData(12))
        gudtラジオボックス項目Data(aryInt).mintchkNm2_Y = CInt(strData(13))
        gudtラジオボックス項目Data(aryInt).mstrchkNm2 = strData(14)
        gudtラジオボックス項目Data(aryInt).mblnchkNm3Flag = CBool(strData(15))
        gudtラジオボックス項目Data(aryInt).mintchkNm3_X = CInt(strData(16))
        gudtラジオボックス項目Data(aryInt).mintchkNm3_Y = CInt(strData(17))
        gudtラジオボックス項目Data(aryInt).mstrchkNm3 = strData(18)
        gudtラジオボックス項目Data(aryInt).mblnchkNm4Flag = CBool(strData(19))
        gudtラジオボックス項目Data(aryInt).mintchkNm4_X = CInt(strData(20))
        gudtラジオボックス項目Data(aryInt).mintchkNm4_Y = CInt(strData(21))
        gudtラジオボックス項目Data(aryInt).mstrchkNm4 = strData(22)
        gudtラジオボックス項目Data(aryInt).mblnchkNm5Flag = CBool(strData(23))
        gudtラジオボックス項目Data(aryInt).mintchkNm5_X = CInt(strData(24))
        gudtラジオボックス項目Data(aryInt).mintchkNm5_Y = CInt(strData(25))
        gudtラジオボックス項目Data(aryInt).mstrchkNm5 = strData(26)
        gudtラジオボックス項目Data(aryInt).mblnchkNm6Flag = CBool(strData(27))
        gudtラジオボックス項目Data(aryInt).mintchkNm6_X = CInt(strData(28))
        gudtラジオボックス項目Data(aryInt).mintchkNm6_Y = CInt(strData(29))
        gudtラジオボックス項目Data(aryInt).mstrchkNm6 = strData(30)
    End Sub

    ''' <summary>
    ''' Copies fields 1–18 of an item line into gudt項目Data(intI); field 0, the use marker, is
    ''' skipped. CInt accepts zero-padded digits, so "0220" gives 220.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        Dim aryInt As Integer

        aryInt = intI

        gudt項目Data(aryInt).mstrName = strData(1)
        gudt項目Data(aryInt).mintFlag = CInt(strData(2))
        gudt項目Data(aryInt).mintKey = CInt(strData(3))
        gudt項目Data(aryInt).mintPosX = CInt(strData(4))
        gudt項目Data(aryInt).mintPosY = CInt(strData(5))
        gudt項目Data(aryInt).mintIndex = CInt(strData(6))
        gudt項目Data(aryInt).mintTabStop = CInt(strData(7))
        gudt項目Data(aryInt).mintHome = CInt(strData(8))
        gudt項目Data(aryInt).mintOrder = CInt(strData(9))

        gudt項目Data(aryInt).mintNoteFlag = CInt(strData(10))
        gudt項目Data(aryInt).mstrNoteContents = strData(11)
        gudt項目Data(aryInt).mintToTxtFlag = CInt(strData(12))
        ' CLng is needed because initial values reach 13 digits, such as 9999999999999, which is
        ' beyond the Integer range.
        gudt項目Data(aryInt).mlngInitFrom = CLng(strData(13))
        gudt項目Data(aryInt).mlngInitTo = CLng(strData(14))
        gudt項目Data(aryInt).mintNnsMaxByte = CInt(strData(15))
        gudt項目Data(aryInt).mintCopyFlag = CInt(strData(16))
        gudt項目Data(aryInt).mstrMemo1 = strData(17)
        ' Field 18 is the Meno2 column.
        gudt項目Data(aryInt).mstrMemo2 = strData(18)

    End Sub

#End Region
#End Region

    ''' <summary>
    ''' Write status from pfcCSV_Write_Main: 0 writes, 1 means no operator, 2 means the path is
    ''' missing, anything else is a failure. Messages: 26 before writing, 27 after success, and 21,
    ''' 22 and 20 for the error cases.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim strRTN As String
        Dim intRTN As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If

        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display

        ' The dialog title and default file name drop full-width spaces from the header title; the
        ' name ends in "_" plus gstrPGMID plus ".csv".
        gobjCommDB.mstrCSV_Write_Title = Replace(gHeaderTitle, "　", "") & "ＣＳＶ書出し"

        ' Setting 1 starts the dialog in the folder used last; any other value uses the configured
        ' folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        gobjCommDB.mstrCSV_Write_Name = Replace(gHeaderTitle, "　", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        ' Shows the file dialog and sets mstrCSV_Write_File_Name and mintCSV_Write_Status, which
        ' are read just below.
        gobjCommDB.pfcCSV_Write_Main()

        strRTN = gobjCommDB.mstrCSV_Write_File_Name
        intRTN = gobjCommDB.mintCSV_Write_Status
        '------------------------------------------------------
        '   Main処理
        '------------------------------------------------------
        If intRTN = 0 Then
            ' The title and column-header lines are written first. If either write fails, message
            ' 20 has already been shown in a message box and nothing more is written.
            If fncCSV_Write_Head() = False Then
            Else
                '■■■ ＣＳＶ書込み中■■■

                If fncCSV_Write_Item() Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If

                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display

                    ' The folder is remembered only after a complete write; FormClosed then stores
                    ' it in the initial settings.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
            '------------------------------------------------------
            '   End処理
            '------------------------------------------------------
        ElseIf intRTN = 1 Then

            '■■■ 担当者が設定されていません。■■■
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1

                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display
            End With

        ElseIf intRTN = 2 Then

            '■■■ パス名が存在しません■■■
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display
            End With
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display
            End With
        End If

    End Sub

    '******************************************************************************
    '*　ＣＳＶ書出処理                                                  2005/08/18
    '*　データー抽出と表示
    '******************************************************************************
    Private Function fncCSV_Write_Head() As Boolean
        ' Writes the report title line and then the column header through fncCSV_Write_Title. It
        ' returns True only when both writes succeed.
        Dim strBUMON_Write As String

        With gobjCommDB
            '■■■ ＣＳＶ項目書込み ■■■
            strBUMON_Write = Replace(gHeaderTitle, "　", "") & "(" & gstrPGMID & ")" & vbNewLine

            ' The first line is the title, with gstrPGMID in parentheses and a trailing newline.
            If .pfcCSV_Write_Item(gstrPGMID, False, strBUMON_Write) = True Then
                If fncCSV_Write_Title() = True Then
                    fncCSV_Write_Head = True
                Else
                    fncCSV_Write_Head = False
                    Exit Function
                End If
            Else
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
                fncCSV_Write_Head = False
                Exit Function
            End If
        End With
    End Function
    Private Function fncCSV_Write_Title() As Boolean
        Dim strBUMON_Write As String

        With gobjCommDB
            '■■■ ＣＳＶ項目書込み ■■■
            strBUMON_Write = "店舗,店舗名称,伝票日付,時刻,Reg,伝票番号,区分,"
            strBUMON_Write = strBUMON_Write & "行,商品コード,得意先,部門,名　称,"
            strBUMON_Write = strBUMON_Write & "数量,原単価,売単価,値引,売上合計,税抜売上,原価合計"
            ' The header row built above names 19 columns.
            If .pfcCSV_Write_Item(gstrPGMID, True, strBUMON_Write) = True Then
                fncCSV_Write_Title = True
            Else
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
                fncCSV_Write_Title = False
                Exit Function
            End If
        End With
    End Function
    Private Function fncCSV_Write_Item() As Boolean

    End Function


    '***************************************************************************************
    '*　データテーブル項目設定
    '*
    '***************************************************************************************
    Private Sub subMainDataTable_Set()
        ' Defines the per-customer summary table. KYAKUCD is the primary key, so Rows.Find locates
        ' a customer's row and a second row with the same code is rejected. The balance columns
        ' are Decimal with default 0. Clear removes rows only and the columns are added after it,
        ' so this method runs once per table.
        gdtbMain.Clear()

        Dim KEYData(0) As DataColumn
        '***************************************************************************************
        '* 項目
        '*
        '***************************************************************************************
        KEYData(0) = gdtbMain.Columns.Add("KYAKUCD", GetType(Long))
        gdtbMain.Columns("KYAKUCD").DefaultValue = 0
        gdtbMain.PrimaryKey = KEYData
        gdtbMain.Columns.Add("KYAKUNM", GetType(String))
        gdtbMain.Columns("KYAKUNM").DefaultValue = ""
        gdtbMain.Columns.Add("ZENZAN", GetType(Decimal))
        gdtbMain.Columns("ZENZAN").DefaultValue = 0
        gdtbMain.Columns.Add("URI", GetType(Decimal))
        gdtbMain.Columns("URI").DefaultValue = 0
        gdtbMain.Columns.Add("HENPIN", GetType(Decimal))
        gdtbMain.Columns("HENPIN").DefaultValue = 0
        gdtbMain.Columns.Add("NYUKIN", GetType(Decimal))
        gdtbMain.Columns("NYUKIN").DefaultValue = 0
        gdtbMain.Columns.Add("ZAN", GetType(Decimal))
        gdtbMain.Columns("ZAN").DefaultValue = 0

    End Sub
    ''' <summary>
    ''' Adds an all-zero row for the customer, with the name taken from the customer master (blank
    ''' when the lookup fails). sub問合せ実行処理 calls this once per selected customer before the three
    ''' query passes, so those passes find the row and update it.
    ''' </summary>
    Private Sub subMain_Insert_New(ByVal lngKYAKU As Long)
        Dim DRow As DataRow

        DRow = gdtbMain.NewRow   'データ行作成()
        DRow.Item("KYAKUCD") = lngKYAKU
        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngKYAKU
            If .fncKmf_Check() = True Then
                DRow.Item("KYAKUNM") = .mstrKmf_Name
            Else
                DRow.Item("KYAKUNM") = ""
            End If
        End With

        DRow.Item("ZENZAN") = 0
        DRow.Item("URI") = 0
        DRow.Item("HENPIN") = 0
        DRow.Item("NYUKIN") = 0
        DRow.Item("ZAN") = 0

        gdtbMain.Rows.Add(DRow) 'データ行追加
    End Sub
    '***************************************************************************************
    '*　Sub前残データ_Set()
    '*
    '***************************************************************************************
    Private Sub Sub前残データ_Set(ByVal dROW As DataRow, ByVal lngKyaku As Long)
        ' Find takes the key as an object array that matches the one-column primary key. A missing
        ' row is created and updated before it is added; an existing row is updated in place.
        Dim strKey(0) As Object
        Dim rowFind As DataRow

        strKey(0) = lngKyaku

        rowFind = gdtbMain.Rows.Find(strKey)
        If rowFind Is Nothing Then '集計項目が見つからないとき
            subMain_Insert_前残(dROW, lngKyaku)

        Else '該当コードがすでに存在するとき
            subMain_Update_前残(rowFind, dROW)
        End If

    End Sub
    '******************************************************************************
    '*　メインテーブルへの追加処理() 前残                                             　2005/08/07
    '*　
    '*
    '******************************************************************************
    Private Sub subMain_Insert_前残(ByVal Row As DataRow, ByVal lngkyaku As Long)
        ' Built the same way as in subMain_Insert_New. The opening-balance row is applied before
        ' Rows.Add, so the new row never appears without it.
        Dim DRow As DataRow

        DRow = gdtbMain.NewRow   'データ行作成()
        DRow.Item("KYAKUCD") = lngkyaku
        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngkyaku
            If .fncKmf_Check() = True Then
                DRow.Item("KYAKUNM") = .mstrKmf_Name
            Else
                DRow.Item("KYAKUNM") = ""
            End If
        End With

        DRow.Item("ZENZAN") = 0
        DRow.Item("URI") = 0
        DRow.Item("HENPIN") = 0
        DRow.Item("NYUKIN") = 0
        DRow.Item("ZAN") = 0

        Call subMain_Update_前残(DRow, Row)

        gdtbMain.Rows.Add(DRow) 'データ行追加

    End Sub
    Private Sub subMain_Update_前残(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        ' Adds U_KURI_KURI from every returned row, then sets ZAN to the opening balance alone,
        ' replacing any balance computed before. Example: rows of 300 and 200 on a zero row give
        ' ZENZAN 500 and ZAN 500.
        rowFind.Item("ZENZAN") = CDec(rowFind.Item("ZENZAN")) + CDec(ROW.Item("U_KURI_KURI"))
        rowFind.Item("ZAN") = CDec(rowFind.Item("ZENZAN"))

    End Sub
    '***************************************************************************************
    '*　Sub伝票前日までデータ_Set()
    '*
    '***************************************************************************************
    Private Sub Sub伝票前日までデータ_Set(ByVal dROW As DataRow, ByVal lngKyaku As Long)
        Dim strKey(0) As Object
        Dim rowFind As DataRow

        strKey(0) = lngKyaku

        rowFind = gdtbMain.Rows.Find(strKey)
        If rowFind Is Nothing Then '集計項目が見つからないとき
            subMain_Insert_伝票前日(dROW, lngKyaku)

        Else '該当コードがすでに存在するとき
            subMain_Update_伝票前日(rowFind, dROW)
        End If

    End Sub
    '******************************************************************************
    '*　メインテーブルへの追加処理() 伝票前日まで                                             　2005/08/07
    '*　
    '*
    '******************************************************************************
    Private Sub subMain_Insert_伝票前日(ByVal Row As DataRow, ByVal lngKyaku As Long)
        ' Same construction, with the slips-before-date update applied before the row is added.
        Dim DRow As DataRow

        DRow = gdtbMain.NewRow   'データ行作成()
        DRow.Item("KYAKUCD") = lngKyaku
        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngKyaku
            If .fncKmf_Check() = True Then
                DRow.Item("KYAKUNM") = .mstrKmf_Name
            Else
                DRow.Item("KYAKUNM") = ""
            End If
        End With

        DRow.Item("ZENZAN") = 0
        DRow.Item("URI") = 0
        DRow.Item("HENPIN") = 0
        DRow.Item("NYUKIN") = 0
        DRow.Item("ZAN") = 0

        Call subMain_Update_伝票前日(DRow, Row)

        gdtbMain.Rows.Add(DRow) 'データ行追加

    End Sub
    Private Sub subMain_Update_伝票前日(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        ' Adds this row's sales, returns and payments, then recomputes the balance from all four
        ' columns: ZAN = ZENZAN + URI + HENPIN − NYUKIN. Example: ZENZAN 1000, URI 500, HENPIN 0
        ' and NYUKIN 300 give ZAN 1200.
        rowFind.Item("URI") = CDec(rowFind.Item("URI")) + CDec(ROW.Item("U_ZZAN_URI"))
        rowFind.Item("HENPIN") = CDec(rowFind.Item("HENPIN")) + CDec(ROW.Item("U_ZZAN_HENPIN"))
        rowFind.Item("NYUKIN") = CDec(rowFind.Item("NYUKIN")) + CDec(ROW.Item("U_ZZAN_NYUKIN"))
        rowFind.Item("ZAN") = CDec(rowFind.Item("ZENZAN")) + CDec(rowFind.Item("URI")) + CDec(rowFind.Item("HENPIN")) - CDec(rowFind.Item("NYUKIN"))

    End Sub
    '***************************************************************************************
    '*　Sub伝票当日データ_Set()
    '*
    '***************************************************************************************
    Private Sub Sub伝票当日データ_Set(ByVal dROW As DataRow, ByVal lngkyaku As Long)
        ' Same find-or-insert pattern as the two passes above, for the same-day slips.
        Dim strKey(0) As Object
        Dim rowFind As DataRow

        strKey(0) = lngkyaku

        rowFind = gdtbMain.Rows.Find(strKey)
        If rowFind Is Nothing Then '集計項目が見つからないとき
            subMain_Insert_伝票当日(dROW, lngkyaku)

        Else '該当コードがすでに存在するとき
            subMain_Update_伝票当日(rowFind, dROW)
        End If

    End Sub
    '******************************************************************************
    '*　メインテーブルへの追加処理() 伝票当日                                             　2005/07/27
    '*　
    '*
    '******************************************************************************
    Private Sub subMain_Insert_伝票当日(ByVal Row As DataRow, ByVal lngKyaku As Long)
        ' Same construction, with the same-day update applied before the row is added.
        Dim DRow As DataRow

        DRow = gdtbMain.NewRow   'データ行作成()
        DRow.Item("KYAKUCD") = lngKyaku
        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngKyaku
            If .fncKmf_Check() = True Then
                DRow.Item("KYAKUNM") = .mstrKmf_Name
            Else
                DRow.Item("KYAKUNM") = ""
            End If
        End With

        DRow.Item("ZENZAN") = 0
        DRow.Item("URI") = 0
        DRow.Item("HENPIN") = 0
        DRow.Item("NYUKIN") = 0
        DRow.Item("ZAN") = 0

        Call subMain_Update_伝票当日(DRow, Row)

        gdtbMain.Rows.Add(DRow) 'データ行追加

    End Sub
    Private Sub subMain_Update_伝票当日(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        ' Uses the same balance formula with the U_MEISAI_* columns. Both slip passes add into
        ' URI, HENPIN and NYUKIN, so ZAN after this pass covers the opening balance plus both slip
        ' sets. Example: with ZENZAN 1000, URI 500 and NYUKIN 300 already summed, a same-day URI
        ' of 100 makes ZAN 1300.
        rowFind.Item("URI") = CDec(rowFind.Item("URI")) + CDec(ROW.Item("U_MEISAI_URI"))
        rowFind.Item("HENPIN") = CDec(rowFind.Item("HENPIN")) + CDec(ROW.Item("U_MEISAI_HENPIN"))
        rowFind.Item("NYUKIN") = CDec(rowFind.Item("NYUKIN")) + CDec(ROW.Item("U_MEISAI_NYUKIN"))
        rowFind.Item("ZAN") = CDec(rowFind.Item("ZENZAN")) + CDec(rowFind.Item("URI")) + CDec(rowFind.Item("HENPIN")) - CDec(rowFind.Item("NYUKIN"))

    End Sub

    '******************************************************************************
    '*　印刷中ーーーーーーーーーーーーー
    '*
    '******************************************************************************
    Public Sub gFrmプリント範囲_Out(ByVal e As Integer)

        ' Handles function keys from the range form; e is the key number. Each call first clears
        ' the progress bar and message and sets mblnFrmChg_Cancel, so the change handlers stay
        ' idle until it finishes; at the end the form's mblnChk_Cancel is reset.
        Dim mFrmRptPrint As mFrmRptPrint
        Dim intPCNT As Integer

        mFrmRptPrint = New mFrmRptPrint
        With mFrmRptPrint

            intPCNT = 0

            '印刷中ーーーー排他制御
            mblnFrmChg_Cancel = True

            With gFrmプリント範囲
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6) 'PRG BAR
                .CntFP.mcntFPstrMsg = ""
                .CntFP.cntsubFP_Disp(5) 'MSG Display

                Select Case e
                    ' F17 opens the settings dialog modally and redraws the footer after it
                    ' closes.
                    Case C_F設定         '設定
                        Dim gFrmMT0907_設定 As FrmMT0907_設定
                        gFrmMT0907_設定 = New FrmMT0907_設定
                        gFrmMT0907_設定.ShowDialog()
                        gFrmMT0907_設定 = Nothing
                        .CntFP.cntsubFP_Disp(1) 'View
                        '--------------------------------------------

                    Case C_F終了        '終　了
                        ' The operator number held by the range form is copied back so that
                        ' FormClosed stores it in the initial settings.
                        glngIni担当者 = .glngIni担当者
                        .Close()
                        ' Closing this form as well ends the program.
                        Me.Close()

                    Case C_F実行         '抽　出

                        ' Extraction runs only when the input checks pass; they have also filled
                        ' gKYAKU_Item with the selected customers.
                        If Fnc実行条件チェック() = True Then
                            'データー抽出
                            sub問合せ実行処理()

                            ' Above zero only if every query run succeeded; otherwise message
                            ' 15 is shown instead of the grid.
                            If mdecRec_Cnt > 0 Then
                                '売掛繰越実行 
                                gFrm売掛繰越.dgv1.DataSource = gdtbMain
                                ' The grid is bound after extraction because sub問合せ実行処理 replaces
                                ' gdtbMain with a sorted copy. Executing from this modal grid
                                ' raises Frm売掛繰越_Out, and Frm売掛繰越_out closes the grid.
                                gFrm売掛繰越.ShowDialog()
                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(15, 15) = True Then
                                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                    End If

                                End With
                                gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display
                            End If
                        End If

                End Select

                .mblnChk_Cancel = False

            End With

            mblnFrmChg_Cancel = False

        End With


    End Sub

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e

            End Select

        End With
    End Sub
    ''' <summary>
    ''' Only the closing-day From field (code C_レポートF) is validated here. A valid value writes the
    ''' closing date into the date field; an invalid one shows the message and returns focus.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        Dim intRTN As Integer
        With gFrmプリント範囲

            If mblnFrmChg_Cancel = True Then
                Exit Sub
            End If

            With gFrmプリント範囲
                Select Case e

                    Case C_レポートF     '基準締日

                        intRTN = CInt(.txtレポートFrom.Text)

                        ' And binds tighter than Or, so the test reads (1 to 28) or 99. Example:
                        ' 15 and 99 pass; 0 and 30 fail.
                        If intRTN > 0 And intRTN < 29 Or intRTN = 99 Then
                            Call subTxT日付From_Set(intRTN)

                        Else

                            MsgBox("締日は、１－２８＆９９(月末)で指定してください。", MsgBoxStyle.OkOnly)
                            .txtレポートFrom.Focus()
                        End If
                End Select

            End With
        End With

    End Sub
    '******************************************************************************
    '*　締め日付の設定処理                                              2005/07/15
    '*　
    '******************************************************************************
    Private Sub subTxT日付From_Set(ByVal intDD As Integer)
        ' Builds a closing date in the current month as text. yyyyMM times 100 leaves two zero
        ' digits for the day, so adding the day gives yyyyMMdd, which the format "0000/00/00"
        ' splits with slashes. For 99, DaysInMonth supplies the month's last day instead, such as
        ' 30 for a 30-day month.
        Dim intNowKeep As Integer '現在起動保持日
        Dim intKeep As Integer
        Dim dtmNow As DateTime

        dtmNow = Now
        intKeep = System.DateTime.DaysInMonth(dtmNow.Year, dtmNow.Month)  '月末日
        intNowKeep = CInt(Format(Now, "yyyyMM")) * 100        '本月

        With gFrmプリント範囲

            If intDD = 99 Then
                .txt日付From.Text = Format((intNowKeep + intKeep), "0000/00/00") '本月月末
            Else
                .txt日付From.Text = Format((intNowKeep + intDD), "0000/00/00") '本月
            End If

        End With
    End Sub

    '******************************************************************************
    '*　ラジオボタンチェンジ処理                                        2005/07/15
    '*　
    '******************************************************************************

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        ' Returns early during setup and processing, like the other change handlers.
        If mblnFrmChg_Cancel = True Then
            Exit Sub
        End If

        With gFrmプリント範囲
            With gFrmプリント範囲
                Select Case e
                    Case 4
                    Case 5
                    Case 1

                    Case 2

                    Case 3


                End Select
            End With
        End With
    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        If mblnFrmChg_Cancel = True Then
            Exit Sub
        End If

        With gFrmプリント範囲
            With gFrmプリント範囲
                Select Case e
                    Case 4
                    Case 5
                    Case 1

                    Case 2

                    Case 3


                End Select
            End With
        End With

    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        If mblnFrmChg_Cancel = True Then
            Exit Sub
        End If
        With gFrmプリント範囲

            Select Case e
                Case 4
                Case 5
                Case 1

                Case 2

                Case 3

            End Select
        End With
    End Sub

    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        If mblnFrmChg_Cancel = True Then
            Exit Sub
        End If
        With gFrmプリント範囲

            Select Case e
                Case 4
                Case 5
                Case C_チェック1
                    With gFrmプリント範囲
                        ' Unchecked, the fields get 0 and 9999999999999 and are disabled, so the
                        ' customer query covers every code. Checked, they become editable and
                        ' focus moves to the From field.
                        If .chk1_1.Checked = False Then
                            .txt得意先From.Text = "0"
                            .txt得意先From.Enabled = False
                            .txt得意先To.Text = "9999999999999"
                            .txt得意先To.Enabled = False
                        Else
                            .txt得意先From.Enabled = True
                            .txt得意先To.Enabled = True
                            .txt得意先From.Focus()

                        End If
                    End With

                Case C_チェック2

                Case 3

            End Select
        End With

    End Sub


    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        If mblnFrmChg_Cancel = True Then
            Exit Sub
        End If

        With gFrmプリント範囲

            Select Case e
                Case 4
                Case 5
                Case C_チェック1
                Case C_チェック2
                Case 3
            End Select
        End With

    End Sub

    '******************************************************************************
    '*　実行条件チェック 　　                                            2005/07/15
    '*　
    '******************************************************************************
    Private Function Fnc実行条件チェック() As Boolean
        ' Validates the range form and selects customers. It returns False when the form reports
        ' an input error, when the store range excludes this terminal's store, or when the
        ' customer query fails or finds nobody. Otherwise it fills gKYAKU_Item through
        ' sub対象得意先条件取得 and returns True, even when no customer matches the closing day.
        Dim lngKYAKU_S As Long
        Dim lngKYAKU_E As Long

        Dim lngCOUNT_User As Long '抽出数
        Dim intTENPO_S As Integer
        Dim intTENPO_E As Integer

        Dim strMsg As String
        Fnc実行条件チェック = True

        ' The customer range is read before the error check; with checkbox 1 cleared these values
        ' are 0 and 9999999999999.
        lngKYAKU_S = CLng(gFrmプリント範囲.txt得意先From.Text)
        lngKYAKU_E = CLng(gFrmプリント範囲.txt得意先To.Text)

        Dim strTitle As String            '抽出名称

        strTitle = Replace(gFrmプリント範囲.lbl得意先.Text, "*", "")

        '条件項目チェック
        If gFrmプリント範囲.mblnERR_On = True Then
            Fnc実行条件チェック = False
            Exit Function
        Else
            With gFrmプリント範囲
                intTENPO_S = CInt(.txt店舗From.Text)

                ' A hidden To field means a single store, so the From value serves as both ends.
                ' The same rule recurs in every method below that reads the store range.
                If .txt店舗To.Visible = True Then
                    intTENPO_E = CInt(.txt店舗To.Text)
                Else
                    intTENPO_E = CInt(.txt店舗From.Text)
                End If
            End With

            ' The executing store must lie inside the range. Example: range 1 to 5 with this store
            ' 7 fails because 5 < 7; range 1 to 9 passes.
            If intTENPO_S > gintIni店舗 Or intTENPO_E < gintIni店舗 Then
                strMsg = ""
                strMsg = strMsg & "繰越店舗範囲は、" & Format(intTENPO_S, "0") & " から " & Format(intTENPO_E, "0") & " です。" & vbNewLine
                strMsg = strMsg & "繰越実行店舗(実行PC設定店舗)は、" & Format(gintIni店舗, "0") & " です。" & vbNewLine & vbNewLine
                strMsg = strMsg & "繰越実行店舗は、繰越店舗範囲の中に含まれてなければいけません。"
                MsgBox(strMsg, MsgBoxStyle.OkOnly, "警告")
                Fnc実行条件チェック = False
                Exit Function
            End If

            With gobjKMF
                .mintKaisya = gintIni会社
                ' Fills dtbKYAKU with the customers in the entered code range. A False return ends
                ' the check with no message from this method.
                If .Fnc顧客売掛範囲取得_CCD(dtbKYAKU, _
                                    lngKYAKU_S, lngKYAKU_E _
                                    , 0, 99 _
                                    ) = True Then
                    lngCOUNT_User = dtbKYAKU.Rows.Count

                    ' With no customers, mdecRec_Cnt is set to 0 and message 15 appears in the
                    ' footer.
                    If lngCOUNT_User = 0 Then
                        mdecRec_Cnt = 0
                        Fnc実行条件チェック = False

                        With gobjCommDB
                            If .FncGET_MSG(15, 15) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If

                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display
                    Else
                        '対象得意先の抽出
                        Call sub対象得意先条件取得(lngCOUNT_User)

                    End If
                Else
                    Fnc実行条件チェック = False
                End If

            End With
        End If

    End Function
    ''' <summary>
    ''' Keeps only the customers to which the target closing day applies: for each row of dtbKYAKU,
    ''' a nonzero result from Fnc締日のチェック selects it. Selected customers are appended to gKYAKU_Item
    ''' with ReDim Preserve, each with its date range and its own slip number from
    ''' pfcGetUriitzSEQ_999. One number drawn before the loop goes to gintMyDENP, which the
    ''' own-store records use.
    ''' </summary>
    Private Sub sub対象得意先条件取得(ByVal intMax As Integer)
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim intSime_Date As Integer
        Dim rowJRow As DataRow

        intSime_Date = CInt(gFrmプリント範囲.txtレポートFrom.Text)

        '***----- PRG BAR
        With gFrmプリント範囲
            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If

            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            .CntFP.mcntFPintPbar(0) = intMax
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            gFrmプリント範囲.CntFP.Refresh()
        End With

        With gobjCommDB
            .pfcGetUriitzSEQ_999()
            gintMyDENP = .mintUritzSEQ_999
        End With

        ' J is the last used index and starts at -1. Example: 10 customers with 3 matches leave J
        ' = 2, so gKYAKU_Max = 2. With no match it stays -1, the extraction loop never runs, and
        ' mdecRec_Cnt stays below 1, so the grid is not opened.
        J = -1

        For I = 0 To intMax - 1

            With gFrmプリント範囲
                .CntFP.mcntFPintPbar(1) = I
                .CntFP.cntsubFP_Disp(6)
            End With

            rowJRow = dtbKYAKU.Rows(I)

            With gobjKMF
                .sub顧客_Clear_All()                                      '顧客クラス用初期化
                .mudtKMF(0).mintKAISYA = gintIni会社
                .mudtKMF(0).mlngCD = CLng(rowJRow.Item("TOKUI"))
                ' K is passed on to sub範囲日付を取得する; here only its being nonzero decides selection.
                K = .Fnc締日のチェック(intSime_Date)
                If K <> 0 Then
                    J = J + 1
                    ReDim Preserve gKYAKU_Item(J)
                    gKYAKU_Item(J).lngKYAKU = CLng(rowJRow.Item("TOKUI"))
                    Call sub範囲日付を取得する(K, J)

                    gobjCommDB.pfcGetUriitzSEQ_999()
                    gKYAKU_Item(J).intDENP = gobjCommDB.mintUritzSEQ_999
                End If

            End With
        Next
        gKYAKU_Max = J
        ' A provisional value: each query pass in sub問合せ実行処理 overwrites it with 1 or 0, so a
        ' single matching customer (index 0) can still reach the grid.
        mdecRec_Cnt = gKYAKU_Max

        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display
        gFrmプリント範囲.CntFP.Refresh()
    End Sub
    '******************************************************************************
    '*　範囲日付を取得する処理                                          2005/10/01
    '*　
    '******************************************************************************
    Private Sub sub範囲日付を取得する(ByVal intNo As Integer, ByVal intJ As Integer)

        ' Sets both ends of the customer's date range to the closing date entered on the form.
        ' Removing the slashes turns the "yyyy/MM/dd" text into an integer yyyyMMdd.
        Dim lngKYAKU As Long

        Dim intSHIME_D_E As Integer

        lngKYAKU = gKYAKU_Item(intJ).lngKYAKU

        '締日まで
        intSHIME_D_E = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))

        gKYAKU_Item(intJ).intSime_DateE = intSHIME_D_E
        gKYAKU_Item(intJ).intSime_DateS = intSHIME_D_E

    End Sub


    Public Sub Frm売掛繰越_out(ByVal e As Integer)
        ' Runs the carry-forward when it is executed from the review grid. On success it logs the
        ' store range, target day, closing date, customer range and operator; in either case it
        ' shows the outcome and closes the grid. The store range here feeds only the log line.
        Dim intTENPO_S As Integer
        Dim intTENPO_E As Integer

        intTENPO_S = CInt(gFrmプリント範囲.txt店舗From.Text)
        If gFrmプリント範囲.txt店舗To.Visible = False Then
            intTENPO_E = CInt(gFrmプリント範囲.txt店舗From.Text)
        Else
            intTENPO_E = CInt(gFrmプリント範囲.txt店舗To.Text)
        End If


        '売掛繰越実行
        If Fnc売掛繰越_実行() = True Then
            With gFrmプリント範囲
                MsgBox("売掛繰越は正常終了しました。", MsgBoxStyle.OkOnly)

                gobjCommDB.psbログ出力(ModMT0907_Main.gstrPGMID & ", 売掛繰越実行 ,店舗範囲 : " & _
                Format(intTENPO_S, "####0") & " ～ " & _
                Format(intTENPO_E, "####0") & _
                " ,対象締日 : " & .txtレポートFrom.Text & _
                " ,締日 : " & .txt日付From.Text & _
                " ,得意先範囲 : " & Format(CLng(.txt得意先From.Text), "######0") & " ～ " & _
                Format(CLng(.txt得意先To.Text), "######0") & " ,担当者 : " & Format(CInt(gFrmプリント範囲.CntHP.mcntHP_NAME(8)), "############0"))
            End With
        Else
            MsgBox("売掛繰越は失敗しました。", MsgBoxStyle.OkOnly)
        End If
        gFrm売掛繰越.Close()

    End Sub
#Region "売掛繰越"

    Public Function Fnc売掛繰越_実行() As Boolean
        ' Steps per customer, in this order: delete data after the closing date, write records for
        ' every other store in range, then write the balance for this store. The first failing
        ' step ends the loop. The transaction on mcnnMate, held by gobjURTZ, is committed only
        ' when every customer succeeded, so the run is all or nothing.
        Dim intI As Integer
        Dim lngKYAKU As Long

        Fnc売掛繰越_実行 = True

        ' Builds gTenpo_Item before the loop, because Fnc店舗０繰越 iterates over it for every
        ' customer.
        Call sub店舗範囲の取得()

        gobjURTZ.mtrnOracle = mcnnMate.BeginTransaction

        With gFrm売掛繰越

            If gobjCommDB.FncGET_MSG(38, 38) = True Then
                .CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If

            .CntFP.cntsubFP_Disp(5)

            ' The progress maximum is the customer count, gKYAKU_Max + 1, and each iteration
            ' advances the bar by one.
            .CntFP.mcntFPintPbar(0) = gKYAKU_Max + 1                '最大数を設定する
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            ' Line counter for the own-store records, incremented by Fnc自店繰越_明細.
            gintMyGyo = 0

            ' A step that fails or throws leaves the transaction uncommitted; disposing it rolls it back.
            Try
                For intI = 0 To gKYAKU_Max

                    .CntFP.mcntFPintPbar(1) = intI + 1                   'プログレスバーの位置をずらす
                    .CntFP.cntsubFP_Disp(6)

                    lngKYAKU = gKYAKU_Item(intI).lngKYAKU

                    '売掛更新以後データ削除
                    If Fnc売掛更新以後データ削除(lngKYAKU) = True Then
                        If Fnc店舗０繰越(intI, lngKYAKU) = True Then
                            If Fnc自店繰越(lngKYAKU) = True Then
                            Else

                                Fnc売掛繰越_実行 = False
                                Exit For
                            End If
                        Else
                            Fnc売掛繰越_実行 = False
                            Exit For
                        End If
                    Else
                        Fnc売掛繰越_実行 = False
                        Exit For
                    End If

                Next

                If Fnc売掛繰越_実行 = True Then
                    gobjURTZ.mtrnOracle.Commit()
                End If
            Catch ex As Exception
                Fnc売掛繰越_実行 = False
            Finally
                gobjURTZ.mtrnOracle.Dispose()
            End Try
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            .CntFP.mcntFPintPbar(0) = 0
            .CntFP.cntsubFP_Disp(6)

        End With
    End Function
    '******************************************************************************
    '*　店舗範囲の取得                                                  2005/08/12
    '*
    '******************************************************************************
    Private Sub sub店舗範囲の取得()
        ' Lists this company's stores within the entered range, excluding this terminal's store,
        ' into gTenpo_Item; gTenpo_Max is the last index. Example: range 1 to 3 with own store 2
        ' gives stores 1 and 3 and gTenpo_Max 1. A range holding only the own store gives -1, and
        ' Fnc店舗０繰越 then writes nothing.
        Dim row処理行 As DataRow
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim intTENPO_S As Integer
        Dim intTENPO_E As Integer
        Dim strSQL As String

        intTENPO_S = CInt(gFrmプリント範囲.txt店舗From.Text)
        If gFrmプリント範囲.txt店舗To.Visible = False Then
            intTENPO_E = CInt(gFrmプリント範囲.txt店舗From.Text)
        Else
            intTENPO_E = CInt(gFrmプリント範囲.txt店舗To.Text)
        End If

        gdtbTenpo.Clear()

        strSQL = ""
        strSQL = strSQL & " SELECT  A.CD AS TENPOCD FROM TENPO A "
        strSQL = strSQL & "  WHERE  A.KAISYA = " & gintIni会社
        strSQL = strSQL & "    AND  A.CD BETWEEN " & intTENPO_S & " AND " & intTENPO_E

        gobjTenpo.pfcSQL_DataTable_EXEC(strSQL, gdtbTenpo)
        '--------------------------------------------------------------
        J = -1
        ' Stores come back in whatever order the query returns them, and that order is the order
        ' in which their records are written.
        For I = 0 To gdtbTenpo.Rows.Count - 1
            row処理行 = gdtbTenpo.Rows(I)
            K = CInt(row処理行.Item("TENPOCD"))
            If K <> gintIni店舗 Then
                J += 1
                ReDim Preserve gTenpo_Item(J)
                gTenpo_Item(J).intTenpo = K
            End If
        Next
        gTenpo_Max = J

    End Sub

    '******************************************************************************
    '*　売掛更新以後データ削除                                          2005/08/13
    '*
    '******************************************************************************
    Private Function Fnc売掛更新以後データ削除(ByVal lngKYAKU As Long) As Boolean
        ' Sends the store range, the customer and the closing date (yyyyMMdd, read from the form)
        ' to gobjURTZ, inside the transaction opened by Fnc売掛繰越_実行.
        Dim intS_Date As Integer
        Dim intTENPO_S As Integer
        Dim intTENPO_E As Integer

        Fnc売掛更新以後データ削除 = True

        intS_Date = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))

        intTENPO_S = CInt(gFrmプリント範囲.txt店舗From.Text)

        If gFrmプリント範囲.txt店舗To.Visible = False Then
            intTENPO_E = CInt(gFrmプリント範囲.txt店舗From.Text)
        Else
            intTENPO_E = CInt(gFrmプリント範囲.txt店舗To.Text)
        End If

        With gobjURTZ
            .mintKaisya = gintIni会社

            ' The deletion's result becomes this function's result, and False stops the
            ' carry-forward loop.
            If .Fnc売掛更新以後データ削除(intTENPO_S, intTENPO_E, lngKYAKU, intS_Date) = True Then
            Else
                Fnc売掛更新以後データ削除 = False
            End If
        End With

    End Function

    '******************************************************************************
    '*　店舗０繰越 売掛金を残高を店舗０へ                              2005/08/13
    '*　
    '******************************************************************************
    Private Function Fnc店舗０繰越(ByVal intI As Integer, ByVal lngKYAKU As Long) As Boolean
        ' Writes one carry-forward record per other store for the customer. Store J uses work slot
        ' J + 1 in gobjURTZ, keyed by closing date, store, customer and the customer's own slip
        ' number intDENP, with data kind 100. A failed store sets the result False, but the loop
        ' goes on with the remaining stores; the caller stops afterwards.
        Dim intS_Date As Integer
        Dim J As Integer

        Fnc店舗０繰越 = True
        intS_Date = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))

        For J = 0 To gTenpo_Max
            With gobjURTZ
                .subURTZT_Work_clear(J + 1)

                .mintKaisya = gintIni会社

                .mudtKey.intS_DATE = intS_Date

                .mudtKey.intTENPO = gTenpo_Item(J).intTenpo
                .mudtKey.intKUBN = 0                             '区分
                .mudtKey.lngKYAKU = lngKYAKU                       'コード

                .mudtKey.lngCCD = lngKYAKU                      '得意先
                .mudtKey.intDDATE = intS_Date                   '伝票日付
                .mudtKey.intDENP = gKYAKU_Item(intI).intDENP                     '伝票NO

                .mudtT(J + 1).intDKUBN = 100                     'データー区分
                ' CInt of the zero-padded header text set in Shown; "00042" gives 42.
                .mlngTANTO = CInt(gFrmプリント範囲.CntHP.mcntHP_NAME(8))
                .mintTNMTNO = gintIni端末
                .mstrPGMID = gstrPGMID

                If .Fnc売掛繰越(J + 1) = True Then
                Else
                    Fnc店舗０繰越 = False
                End If

            End With
        Next
    End Function

    '******************************************************************************
    '*　自店繰越 売掛金を残高を自店へ                                   2005/08/13
    '*　
    '******************************************************************************
    Private Function Fnc自店繰越(ByVal lngKYAKU As Long) As Boolean
        ' Looks up the customer's row in gdtbMain, which the extraction built. When there is no
        ' row nothing is written and the result stays True.
        Dim rowFind As DataRow
        Dim strKey(0) As Object

        Fnc自店繰越 = True
        strKey(0) = lngKYAKU

        rowFind = gdtbMain.Rows.Find(strKey)
        If rowFind Is Nothing Then

        Else
            '明細データ
            If Fnc自店繰越_明細(rowFind, lngKYAKU) = True Then
            Else
                Fnc自店繰越 = False
            End If

        End If

    End Function

    '******************************************************************************
    '*　明細データー作成                                                  2005/09/28
    '*
    '******************************************************************************

    Private Function Fnc自店繰越_明細(ByVal rowFind As DataRow, ByVal lngKYAKU As Long) As Boolean
        ' Writes this store's carry-forward for the customer into slot 1: the closing-date key,
        ' own store, the slip number gintMyDENP drawn before selection, data kind 100, and the
        ' computed balance ZAN.
        Dim intS_Date As Integer

        Fnc自店繰越_明細 = True
        '残高を次期へ繰越
        intS_Date = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))

        With gobjURTZ

            'クリア
            .subURTZT_Work_clear(1)

            .mintKaisya = gintIni会社

            .mudtKey.intS_DATE = intS_Date
            .mudtKey.intTENPO = gintIni店舗
            .mudtKey.intKUBN = 0                            '区分
            .mudtKey.lngKYAKU = lngKYAKU                    'コード

            .mudtKey.lngCCD = lngKYAKU                          '得意先
            .mudtKey.intDDATE = intS_Date                       '伝票日付
            .mudtKey.intDENP = gintMyDENP                       '伝票NO

            .mlngTANTO = CInt(gFrmプリント範囲.CntHP.mcntHP_NAME(8))
            .mintTNMTNO = gintIni端末
            .mstrPGMID = gstrPGMID

            .mudtT(1).intDKUBN = 100                            'データー区分
            ' CLng rounds the Decimal balance to a whole number, sending halves to the even value:
            ' 1200.5 becomes 1200 and 1201.5 becomes 1202.
            .mudtT(1).DecDATA1 = CLng(rowFind.Item("ZAN"))      '残高 

            .mlngTANTO = CInt(gFrmプリント範囲.CntHP.mcntHP_NAME(8))
            .mintTNMTNO = gintIni端末
            .mstrPGMID = gstrPGMID

            gintMyGyo += 1

            If .Fnc売掛繰越(1) = True Then
            Else
                Fnc自店繰越_明細 = False
            End If

        End With
    End Function
#End Region


    ''' <summary>
    ''' Sets the store filter of the detail query that all three passes share, and only when the
    ''' store item is in use (flag 1).
    ''' </summary>
    Private Sub sub買掛売掛明細_共通項目作成()
        With gFrm買掛売掛明細
            'ORACLEヒント句
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            '----------------------------------------------------
            '出力店舗範囲の取得**************************************************************
            '----------------------------------------------------
            If gudt項目Data(C_店舗).mintFlag = 1 Then
                ' With processing store 99999 the entered range is used, except that 0 to 99999 or
                ' more turns the filter off. Any other processing store fixes the range to that
                ' one store; processing store 3 gives 3 to 3 whatever was typed.
                If gintIni処理店舗 = 99999 Then
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And _
                        CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(2).blnWhereFlag = False
                    Else
                        .gPara基本(2).blnWhereFlag = True
                        .gPara基本(2).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)      '店舗範囲
                        .gPara基本(2).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)        '店舗範囲
                    End If
                Else
                    .gPara基本(2).blnWhereFlag = True
                    .gPara基本(2).lngFrom = gintIni処理店舗      '店舗範囲
                    .gPara基本(2).lngTo = gintIni処理店舗        '店舗範囲
                End If
            End If

        End With

    End Sub


    '******************************************************************************
    '*　PDFFILE出力                                            　2005//
    Private Function subPDFFile_Out() As Integer
        ' Status from pfcCSV_Write_Main: 0 saved, 1 no operator, 2 cancelled, anything else
        ' failed; the status is returned to the caller, with message 29, 21, 23 or 20.
        Dim intRet As Integer
        Dim strRET As String

        '-------------------------------------------------------------------------------------
        '   PDF書込み処理
        '-------------------------------------------------------------------------------------
        'TITLE となるキャプション変更
        gobjCommDB.mstrCSV_Write_Title = Replace(gHeaderTitle, "　", "") & "ＰＤＦ書出し"
        ' A PDF always starts in the configured PDF folder: unlike the CSV path there is no
        ' last-folder setting, and the folder is not remembered.
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(gHeaderTitle, "　", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()

        strRET = gobjCommDB.mstrCSV_Write_File_Name

        intRet = gobjCommDB.mintCSV_Write_Status
        If intRet = 0 Then
            '■■■保存できました。■■■
            With gobjCommDB
                If .FncGET_MSG(29, 29) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If

            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display

        ElseIf intRet = 1 Then
            '■■■ 担当者が設定されていません。 ■■■
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1

                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display
            End With

        ElseIf intRet = 2 Then
            '■■■ファイル指定を中止されました■■■
            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1

                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display
            End With
        Else
            '■■■'保存できませんでした。■■
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1

                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5) 'MSG Display
            End With
        End If
        Return intRet


    End Function
    '******************************************************************************
    '*　問合せ処理                                                      2005/07/10
    '*　データー抽出と表示
    '******************************************************************************
    Private Sub sub問合せ実行処理()
        ' For each selected customer, adds a zero row and runs the three hidden queries in
        ' sequence, accumulating into gdtbMain. It then sorts by KYAKUCD and replaces gdtbMain
        ' with the sorted copy.
        Dim I As Integer
        Dim lngKYAKU As Long

        Dim strSORT As String
        Dim dtbTOKUINM As DataTable
        Dim dtvMain As DataView
        Dim drvALL As DataRowView

        strSORT = " KYAKUCD  "

        mintStepCo = 1

        With gFrmプリント範囲
            '-----------------------------------------------------------------------------------------
            '   【START】データ抽出
            '-----------------------------------------------------------------------------------------

            If gobjCommDB.FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            .CntFP.mcntFPintPbar(0) = gKYAKU_Max + 1
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)


            ' Clears rows from any earlier extraction so balances are not added twice.
            gdtbMain.Clear()

            For I = 0 To gKYAKU_Max
                '------------------------------------------------------
                '   Main処理
                '------------------------------------------------------
                lngKYAKU = gKYAKU_Item(I).lngKYAKU

                Call subMain_Insert_New(lngKYAKU)

                .CntFP.mcntFPintPbar(1) = I + 1
                .CntFP.cntsubFP_Disp(6)

                ' Order matters. The opening-balance pass resets ZAN, so it has to come before the
                ' two slip passes. A failed pass sets mdecRec_Cnt 0 and ends the extraction, so no
                ' later pass sets it back to 1.
                Call sub前残高取得(I)
                If mdecRec_Cnt = 0 Then Exit For
                Call sub伝票前日まで取得(I)
                If mdecRec_Cnt = 0 Then Exit For
                Call sub伝票当日取得(I)
                If mdecRec_Cnt = 0 Then Exit For
            Next

            '並び替え-------------------
            dtvMain = gdtbMain.DefaultView
            ' Clone copies the schema, primary key included, so Find keeps working on the
            ' replacement table.
            dtbTOKUINM = gdtbMain.Clone       ' 空のDataTableを作成する
            dtvMain.Sort = strSORT

            ' ImportRow through the sorted view copies the rows in KYAKUCD order; codes 30, 10, 20
            ' end up as 10, 20, 30.
            For Each drvALL In dtvMain
                dtbTOKUINM.ImportRow(drvALL.Row) ' 並び替え後のデータのみを移し替える
            Next

            ' 元のDataTableを空にして、上書きする
            gdtbMain.Clear()
            ' gdtbMain now refers to the new table, which gFrmプリント範囲_Out binds to the grid after
            ' this method returns.
            gdtbMain = dtbTOKUINM


            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            '------------------------------------------------
            If mdecRec_Cnt = 0 Then '
                ' Reached only when a query run failed; focus then returns to the store or
                ' date field.
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                    End If
                End With

                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If

                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
            End If
            '-----------------------------------------------------------------------------------------
            '   【END】データ抽出
            '-----------------------------------------------------------------------------------------

        End With

    End Sub
#Region "前残"


    ''' <summary>
    ''' Asks the date helper for the first and last day of one business month, using the fiscal
    ''' start and closing day read in Load. The helper's yyyyMMdd integers are formatted with
    ''' slashes so CDate can parse them into Date values.
    ''' </summary>
    Private Sub subDate_get(ByVal intSouYyyyMm As Integer)
        With gobj日付管理
            .mint期首 = gint期首
            .mint締日 = gint締日

            .mintStart年月度 = intSouYyyyMm
            .mintEnd年月度 = intSouYyyyMm
            .Fnc年月範囲取得()
            gdtmS_Date = CDate(Format(.mintStart月日付, "0000/00/00"))
            gdtmE_Date = CDate(Format(.mintEnd月日付, "0000/00/00"))
        End With

    End Sub


    ''' <summary>
    ''' Passes gdtbMain and the entered store From and To values to gobjTenpo.Fnc店舗をDataTableへ for
    ''' this company.
    ''' </summary>
    Private Sub subMain_Table_Date_set()

        With gobjTenpo
            gobjTenpo.mintKAISYA = gintIni会社
            gobjTenpo.Fnc店舗をDataTableへ(gdtbMain, CInt(gFrmプリント範囲.txt店舗From.Text), CInt(gFrmプリント範囲.txt店舗To.Text))
        End With

    End Sub
    '******************************************************************************
    '*　前残高取得                                                      2005/08/05
    '*
    '******************************************************************************
    Private Sub sub前残高取得(ByVal intI As Integer)
        ' Uses gFrm買掛売掛明細 as a query runner: subPara_new resets its parameters, then the date
        ' range, the customer and selection 取得 11 are set, and ShowDialog runs the query. This
        ' pass sets gblnFrmDisp False and minimizes the form. When gblnCancel comes back False,
        ' mdecRec_Cnt becomes 1 and the rows are added into gdtbMain; otherwise subErr_Syori ends
        ' the extraction.
        Dim lngKyaku As Long

        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        With gFrm買掛売掛明細
            .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = False
            .WindowState = FormWindowState.Minimized

            .gParaヒント(5).strHinto = " /* +INDEX(URTZT_idx_1) */ "

            '買掛売掛明細共通項目------------------------------------------------
            Call sub買掛売掛明細_共通項目作成()
            '-----------------------------------------------------------

            .gPara基本(1).blnWhereFlag = True
            ' Both ends come from sub範囲日付を取得する, which sets them to the same closing date.
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateS    '伝票日付　　　締日まで
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE        '伝票日付　　　締日まで

            ' From and To are equal, so only this customer is queried.
            .gPara基本(4).blnWhereFlag = True                '得意先
            .gPara基本(4).lngFrom = lngKyaku                 '得意先範囲
            .gPara基本(4).lngTo = lngKyaku                  '得意先範囲
            .gPara基本(4).intGroup = 0

            .gPara取得(11).blnGetFlag = True                   '前残区分 = 1
            .gPara明細(1).blnGetFlag = True                    '数量２

            .ShowDialog()
            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub前残取得処理_1(lngKyaku)
            Else
                Call subErr_Syori()
                Exit Sub
            End If
        End With

    End Sub
    '******************************************************************************
    '*　前残データー取得処理                                            2005/08/05
    '*　部門３	100			月計部								 
    '*　部門５	200			売上部								 
    '******************************************************************************
    Private Sub sub前残取得処理_1(ByVal lngKyaku As Long)
        ' Reads gudtOutTable_1, left by the query, and passes each row to Sub前残データ_Set. An empty
        ' result leaves the customer's row at zero.
        Dim rowArow As DataRow
        Dim I As Integer
        Dim intARC_CNT As Integer                               '登録数
        intARC_CNT = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count                 '登録数
        If intARC_CNT = 0 Then
        Else
            With gFrm買掛売掛明細

                For I = 0 To intARC_CNT - 1

                    rowArow = .gudtOutTable_1.Rows(I)       'Row取得

                    Call Sub前残データ_Set(rowArow, lngKyaku)

                Next

            End With
        End If

    End Sub
#End Region


    '******************************************************************************
    '*　伝票前日まで捜査処理                                            2005/07/15
    '*
    '******************************************************************************
    Private Sub sub伝票前日まで取得(ByVal intI As Integer)
        ' Same query-runner pattern as the opening-balance pass, with selection 取得 12 and detail
        ' columns 3, 7 and 8; this pass sets gblnFrmDisp True.
        Dim lngKyaku As Long

        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        With gFrm買掛売掛明細
            .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gParaヒント(5).strHinto = " /* +INDEX(URTZT_idx_1) */ "

            '買掛売掛明細共通項目------------------------------------------------
            Call sub買掛売掛明細_共通項目作成()
            '-----------------------------------------------------------

            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateS      '伝票日付　　　締日まで
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE        '伝票日付　　　締日まで

            .gPara基本(4).blnWhereFlag = True                   '得意先
            .gPara基本(4).lngFrom = lngKyaku                    '得意先範囲
            .gPara基本(4).lngTo = lngKyaku                     '得意先範囲
            .gPara基本(4).intGroup = 0

            .gPara取得(12).blnGetFlag = True                   '伝票前日までデータ 
            .gPara明細(3).blnGetFlag = True                   '数量
            .gPara明細(7).blnGetFlag = True                   '数量
            .gPara明細(8).blnGetFlag = True                   '数量

            .ShowDialog()

            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票前日まで取得_1(lngKyaku)
            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With
    End Sub
    '******************************************************************************
    '*　伝票前日まで表示処理                                            2005/07/15
    '*　処理区分をキー　000	商品部
    '*　部門３	100			月計部              月単位(470)
    '*　部門５	200			売上部	            日単位
    '*　値データー印字位置に併せデータ設定
    '******************************************************************************
    Private Sub sub伝票前日まで取得_1(ByVal lngkyaku As Long)
        ' The rows carry U_ZZAN_URI, U_ZZAN_HENPIN and U_ZZAN_NYUKIN, which Sub伝票前日までデータ_Set adds
        ' to the customer's row.
        Dim rowArow As DataRow
        Dim I As Integer
        Dim intARC_CNT As Integer                               '登録数
        intARC_CNT = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count                 '登録数

        If intARC_CNT = 0 Then
        Else

            With gFrm買掛売掛明細

                For I = 0 To intARC_CNT - 1
                    rowArow = .gudtOutTable_1.Rows(I)       'Row取得

                    Sub伝票前日までデータ_Set(rowArow, lngkyaku)
                Next
            End With

        End If

    End Sub

    ''' <summary>
    ''' Same pattern with selection 取得 13. The date range runs from the closing date to itself,
    ''' taking intSime_DateE for both ends.
    ''' </summary>
    Private Sub sub伝票当日取得(ByVal intI As Integer)
        Dim lngKyaku As Long


        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        With gFrm買掛売掛明細
            .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gParaヒント(5).strHinto = " /* +INDEX(URTZT_idx_1) */ "

            '買掛売掛明細共通項目------------------------------------------------
            Call sub買掛売掛明細_共通項目作成()
            '-----------------------------------------------------------

            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateE        '伝票日付　　　締日まで
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE        '伝票日付　　　締日まで

            .gPara基本(4).blnWhereFlag = True                   '得意先
            .gPara基本(4).lngFrom = lngKyaku                    '得意先範囲
            .gPara基本(4).lngTo = lngKyaku                     '得意先範囲
            .gPara基本(4).intGroup = 0

            .gPara取得(13).blnGetFlag = True                   '伝票当日
            .gPara明細(3).blnGetFlag = True                   '数量
            .gPara明細(7).blnGetFlag = True                   '数量
            .gPara明細(8).blnGetFlag = True                   '数量

            .ShowDialog()
            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票当日取得_1(lngKyaku)
            Else
                Call subErr_Syori()
                Exit Sub
            End If
        End With
    End Sub

    Private Sub sub伝票当日取得_1(ByVal lngkyaku As Long)
        '******************************************************************************
        '*　伝票当日処理１                                                  2005/07/15
        '*　処理区分をキー　000	商品部
        '*　部門３	100			月計部              月単位(470)
        '*　部門５	200			売上部	            日単位
        '*　値データー印字位置に併せデータ設定
        '******************************************************************************
        Dim rowArow As DataRow
        ' The rows carry the U_MEISAI_* columns, which Sub伝票当日データ_Set adds to the customer's row.
        Dim I As Integer
        Dim intARC_CNT As Integer                               '登録数
        intARC_CNT = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count                  '登録数

        If intARC_CNT = 0 Then
        Else

            With gFrm買掛売掛明細

                For I = 0 To intARC_CNT - 1
                    rowArow = .gudtOutTable_1.Rows(I)       'Row取得

                    Sub伝票当日データ_Set(rowArow, lngkyaku)
                Next
            End With
        End If

    End Sub

    '******************************************************************************
    '*　エラー時の処理　　                                　2005/07/21
    '*　
    '******************************************************************************
    Private Sub subErr_Syori()
        MsgBox("エラーが発生しましたので、処理を中止してください。", MsgBoxStyle.OkOnly)
        ' Zero ends the extraction and keeps the review grid closed.
        mdecRec_Cnt = 0
        ' Clears the progress bar and footer message on the range form so the next attempt starts
        ' from a clean display.
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6) 'PRG BAR
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5) 'MSG Display

        End With

    End Sub

#Region " XmlData structure "

    ''' <summary>
    ''' Each field holds one comma-separated definition line. XmlSerializer writes public fields as
    ''' elements named after them, so these field names fix the element names in the file.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml得意先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml仕入先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure


#End Region

End Class

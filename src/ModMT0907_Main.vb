Option Strict Off
Option Explicit On

Imports Frmプリント範囲

''' <summary>
''' Globals of the closing-day carry: the settings copies read in the main form's Load, the shared
''' connection, the master classes and forms, and the work tables of the extraction and the carry.
''' </summary>
Public Module ModMT0907_Main

    '****************************************************************************************
    '*　プログラム情報
    '****************************************************************************************
    Public gstrPGMID As String = "MT0907"
    Public gstrVER As String
    ''' <summary>
    ''' File names are joined straight onto this path, so it has to end with a separator.
    ''' </summary>
    Public gstrAPL_PATH As String
    'ヘッダー店舗名称
    Public gstrName As String
    Public gHeaderTitle As String
    Public gstrPrinterNm As String

    '****************************************************************************************
    '*　初期設定の写し
    '****************************************************************************************
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    ''' <summary>
    ''' Inside the range form, its own field of the same name hides this one.
    ''' </summary>
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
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
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer

    '****************************************************************************************
    '*　日付
    '****************************************************************************************
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gdtmS_Date As Date
    Public gdtmE_Date As Date

    '****************************************************************************************
    '*　接続、共通クラス、マスタクラス、フォーム
    '****************************************************************************************
    Public mcnnMate As New NpgsqlConnection
    ''' <summary>
    ''' As New makes each object when the module is first used, so none of these fields starts as
    ''' Nothing.
    ''' </summary>
    Public gobjCommDB As New clsCommDB
    Public gobjBumon As New clsCommDB
    Public gobjSname As New clsCommDB
    Public gobjTaxMF As New clsCommDB
    Public gobjSyohn As New clsCommDB
    Public gobjKMF As New clsKMF
    Public gobjSystm As New clsSystm
    Public gobjTenpo As New clsTenpo
    Public gobjURTZ As New clsURTZ
    Public gobj日付管理 As New cls日付管理
    ''' <summary>
    ''' Each form is a single instance made with the module and reached by all code through these
    ''' fields; closing the range form ends the program.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲.Frmプリント範囲
    Public gFrm売掛繰越 As New Frm売掛繰越
    ''' <summary>
    ''' To use the query form, set its parameter arrays and show it, then read gudtOutTable_1 and
    ''' gblnCancel.
    ''' </summary>
    Public gFrm買掛売掛明細 As New Frm買掛売掛明細
    Public gFrmMs_Get As New FrmMs_Get

    '****************************************************************************************
    '*　ワークテーブル
    '****************************************************************************************
    Public gdtbMain As New DataTable
    Public gdtbTenpo As New DataTable
    Public dtbKYAKU As New DataTable

    Public Structure udtKYAKU_Item
        Public lngKYAKU As Long
        Public intSime_DateS As Integer
        Public intSime_DateE As Integer
        Public intDENP As Integer
    End Structure
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until ReDim sizes it.
    ''' </summary>
    Public gKYAKU_Item() As udtKYAKU_Item
    Public gKYAKU_Max As Integer

    Public Structure udtTenpo_Item
        Public intTenpo As Integer
    End Structure
    Public gTenpo_Item() As udtTenpo_Item
    Public gTenpo_Max As Integer

    '自店繰越の伝票番号、行
    Public gintMyDENP As Integer
    Public gintMyGyo As Integer

    '****************************************************************************************
    '*　画面定義
    '****************************************************************************************
    Public gudt項目Data(16) As udt項目Data
    Public gudtCommandData(5) As udtCommandData
    ''' <summary>
    ''' The range form reads check groups at 1-2 and radio groups at 1-3; index 0 isn't read there.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data

    '画面変更の排他制御
    Public mblnFrmChg_Cancel As Boolean

    '****************************************************************************************
    '*　ファンクションキー色
    '****************************************************************************************
    Public gcolB表示 As Color = Color.LightSkyBlue
    ''' <summary>
    ''' Each key colour is a back and fore pair of the Color type that CntFP's per-key colour arrays
    ''' hold.
    ''' </summary>
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightSkyBlue
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.LightGreen
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.LightGreen
    Public gcolFＣＳＶ As Color = Color.Black

End Module

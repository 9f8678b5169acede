''' <summary>
''' 共通処理: the globals that every program of the back office shares (settings, masters, connection,
''' the range-screen layout records and the key colours).
''' </summary>
Public Module mCls共通処理

    ''' <summary>
    ''' One shared instance of each master for the whole program. Each reads through its own
    ''' mcnnMate field, which nothing in this module assigns.
    ''' </summary>
    Public gobjCommDB As New clsCommDB          '共通クラス
    Public gobjTenpo As New clsTenpo            '店舗マスタクラス
    Public gobjTanto As New clsTanto            '担当者マスタクラス
    Public gobjKmf As New clsKmf                '顧客マスタクラス
    Public gobjSname As New clsSname            'その他名称マスタクラス
    Public gobjKikaMf As New clsKikaMf          '企画マスタクラス
    Public gobjSystm As New clsSystm            'システムマスタクラス
    ''' <summary>
    ''' A field separate from clsMaster.mcnnMate. Creating it neither opens it nor gives it a
    ''' connection string.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection     'DB接続

    ''' <summary>
    ''' These tables start with no columns. Passed to a master's fncSQL_DataTable_Index_Get, they
    ''' receive CD and NM (tenpo, tanto) or MAIN, SUB and NM (sname), created by the fill itself.
    ''' </summary>
    Public gdtbTenpo As New DataTable           '店舗INDEX
    Public gdtbTanto As New DataTable           '担当者INDEX
    Public gdtbsname As New DataTable           'その他名称INDEX

    ''' <summary>
    ''' FrmMT2901_設定 joins a file name straight onto this with no separator, so when it is not empty
    ''' it must end in one.
    ''' </summary>
    Public gstrAPL_PATH As String = ""

    '初期設定(XML)の値
    Public gintIni会社 As Integer, gintIni店舗 As Integer, gstrIni名称 As String, gintIni端末 As Integer
    Public gstrIni端末名称 As String, glngIni担当者 As Long, gintInt複数起動 As Integer, gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String, gstrIniCSV_READ_PATHLast As String, gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String, gstrIniCSV_WRITE_PATHLast As String, gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String, gstrIniPDF_PATH As String, gstrIniLOG_PATH As String, gstrIniLOG As String
    Public gintIni端末Level As Integer, gintIni担当Level As Integer, gintIniメンテMode As Integer, gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer, gintIniPrintNo As Integer, gintIni検索 As Integer, gintIni処理店舗 As Integer
    Public gstrIniプリンター As String, gintIni週開始曜日 As Integer, gintIni下代表示 As Integer, gintIniTotalPage As Integer

    Public gint期首 As Integer                  'システムマスタ 期首
    Public gint締日 As Integer                  'システムマスタ 締日
    ''' <summary>
    ''' Packed into integers as yyyyMMdd and HHmmss, so plain numeric comparison orders them:
    ''' 20240301 &gt; 20240229.
    ''' </summary>
    Public gintSTART_Date As Integer            '起動日付(yyyyMMdd)
    Public gintSTART_Time As Integer            '起動時刻(HHmmss)
    Public gHeaderTitle As String = ""          'ヘッダー見出し
    ''' <summary>
    ''' FrmMT2901_設定 stores "" here when "(なし)" is chosen; mFrmRptPrint passes the value straight to
    ''' Document.Print.
    ''' </summary>
    Public gstrPrinterNm As String = ""         '印字するプリンター名(空白は既定のプリンター)

    'ファンクションキーの色
    Public gcolB表示 As Color = Color.LightSkyBlue, gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen, gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki, gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum, gcolFＣＳＶ As Color = Color.Black

    ''' <summary>プリント範囲の項目(0 タイトル、1 店舗 … 23 年月日４)</summary>
    Public Structure udt項目Data
        Public mstrName As String, mintFlag As Integer, mintKey As Integer, mintPosX As Integer, mintPosY As Integer
        Public mintIndex As Integer, mintTabStop As Integer, mintHome As Integer, mintOrder As Integer
        Public mintNoteFlag As Integer, mstrNoteContents As String, mintToTxtFlag As Integer
        Public mstrInitFrom As String, mstrInitTo As String, mlngInitFrom As Long, mlngInitTo As Long
        Public mintNnsMaxByte As Integer, mintCopyFlag As Integer, mstrMemo1 As String, mstrMemo2 As String
    End Structure

    ''' <summary>起動時のコマンド引数</summary>
    Public Structure udtCommandData
        Public mstrCommand As String
    End Structure

    ''' <summary>チェックボックス・ラジオボックスのグループ(選択肢 1～8)</summary>
    Public Structure udtボックス項目Data
        ''' <summary>
        ''' Each of the eight choices is a fixed set of five fields numbered 1 to 8, so a group
        ''' cannot hold more than eight; code must address each choice by its field names.
        ''' </summary>
        Public mintFlag As Integer, mstrGbxNm As String, mintLocationX As Integer, mintLocationY As Integer
        Public mintSizeWidth As Integer, mintSizeHeight As Integer
        Public mblnchkNm1Flag As Boolean, mintchkNm1_X As Integer, mintchkNm1_Y As Integer, mstrchkNm1 As String, mblnchkNm1_Chk As Boolean
        Public mblnchkNm2Flag As Boolean, mintchkNm2_X As Integer, mintchkNm2_Y As Integer, mstrchkNm2 As String, mblnchkNm2_Chk As Boolean
        Public mblnchkNm3Flag As Boolean, mintchkNm3_X As Integer, mintchkNm3_Y As Integer, mstrchkNm3 As String, mblnchkNm3_Chk As Boolean
        Public mblnchkNm4Flag As Boolean, mintchkNm4_X As Integer, mintchkNm4_Y As Integer, mstrchkNm4 As String, mblnchkNm4_Chk As Boolean
        Public mblnchkNm5Flag As Boolean, mintchkNm5_X As Integer, mintchkNm5_Y As Integer, mstrchkNm5 As String, mblnchkNm5_Chk As Boolean
        Public mblnchkNm6Flag As Boolean, mintchkNm6_X As Integer, mintchkNm6_Y As Integer, mstrchkNm6 As String, mblnchkNm6_Chk As Boolean
        Public mblnchkNm7Flag As Boolean, mintchkNm7_X As Integer, mintchkNm7_Y As Integer, mstrchkNm7 As String, mblnchkNm7_Chk As Boolean
        Public mblnchkNm8Flag As Boolean, mintchkNm8_X As Integer, mintchkNm8_Y As Integer, mstrchkNm8 As String, mblnchkNm8_Chk As Boolean
    End Structure

    ''' <summary>帳票ヘッダーの見出し 1～30</summary>
    Public Structure udt帳票ヘッダー項目Data
        ''' <summary>
        ''' Thirty captions as separate fields rather than an array, so no loop can index them; each
        ''' must be named.
        ''' </summary>
        Public mstrHeaderNm1 As String, mstrHeaderNm2 As String, mstrHeaderNm3 As String, mstrHeaderNm4 As String, mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String, mstrHeaderNm7 As String, mstrHeaderNm8 As String, mstrHeaderNm9 As String, mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String, mstrHeaderNm12 As String, mstrHeaderNm13 As String, mstrHeaderNm14 As String, mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String, mstrHeaderNm17 As String, mstrHeaderNm18 As String, mstrHeaderNm19 As String, mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String, mstrHeaderNm22 As String, mstrHeaderNm23 As String, mstrHeaderNm24 As String, mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String, mstrHeaderNm27 As String, mstrHeaderNm28 As String, mstrHeaderNm29 As String, mstrHeaderNm30 As String
    End Structure

    ''' <summary>
    ''' A VB array declared (n) holds n+1 elements, 0 to n. Here that gives 24 range items (0 title
    ''' … 23), 6 command arguments, 3 check groups, 4 radio groups and 5 header sets. These are
    ''' structures held by value: gudt項目Data(i).mintPosX = 5 changes the element itself, but
    ''' changing a copy held in a local does not.
    ''' </summary>
    Public gudt項目Data(23) As udt項目Data
    Public gudtCommandData(5) As udtCommandData
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data

End Module

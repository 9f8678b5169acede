' Runs the 顧客企画実績表 screen. Load starts the common object, opens or reuses the database connection,
' hands that connection and the common object to the master objects, copies the XML start-up
' settings into globals and parses the screen-definition XML into the global item arrays. Shown
' configures the shared print-range form, subscribes to its events, opens it modally and then
' closes this form. Function key 12 there checks the input, loads campaigns for the entered store,
' date and campaign ranges into gdtbMain and shows them in the extract form. FormClosed saves the
' operator and CSV path and releases the globals.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Frmプリント範囲.mFrmプリント範囲
Imports cls共通処理.mCls共通処理

Public Class mFrmMT2901

    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed closes the connection only in
    ''' that case, so a connection that was already open when Load ran stays open for its other
    ''' holders.
    ''' </summary>
    Dim mblnDBOpen As Boolean       'DBのｵｰﾌﾟﾝ・ｸﾛｰｽﾞのID
    ''' <summary>
    ''' Relative path that subXml_画面定義_Read appends to Application.StartupPath. The Shown handler
    ''' passes the same value to the print-range form.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT2901_顧客企画実績表.xml"
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' Used both to read and to write the screen-definition file. A file edited by hand must keep
    ''' this encoding for the Japanese labels to load.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' XmlSerializer writes and reads this structure as a whole. Each field holds one
    ''' comma-separated record whose element 0 is a placeholder that the parsers skip, because they
    ''' start at index 1. The order of values inside a record, not their labels, decides where each
    ''' value goes.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String, Xmlタイトル As String, Xml店舗 As String, Xml年月 As String, Xml日付 As String
        Public Xml大分類 As String, Xml分類 As String, Xml部門 As String, Xml仕入先 As String, Xmlメーカー As String
        Public Xml商品 As String, Xml得意先 As String, Xml担当者 As String, Xmlクラス As String, Xml委託 As String
        Public Xmlレポート As String, Xmlレジ As String, Xml品番 As String, Xmlカラー As String, Xmlサイズ As String
        Public Xml季節 As String, Xml年月日 As String, Xml年月日２ As String, Xml年月日３ As String, Xml年月日４ As String
        Public Xmlチェック1 As String, Xmlチェック2 As String, Xmlラジオ1 As String, Xmlラジオ2 As String, Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String, Xml帳票ヘッダーB As String, Xml帳票ヘッダーC As String, Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure
    ''' <summary>
    ''' Holds either the deserialized file or the built-in defaults. The Shown handler reads its
    ''' printer name from here.
    ''' </summary>
    Public mXml画面定義 As New XmlData
    ''' <summary>
    ''' Built once per form for XmlData and shared by the read path and the default-write path.
    ''' </summary>
    Dim serializer As New XmlSerializer(GetType(XmlData))
    Dim mdecRec_Cnt As Decimal = 0
    Dim mdecRec_Cnt_M As Decimal = 0
    Dim mdecRec_Cnt_T As Decimal = 0
    Private mTxtBox As NnsTextBox.NnsTextBox 'メッセージ表示テキストボックス
    Dim mintTag As Integer  '0/1ｶｰｿﾙの利用ｺﾝﾄﾛｰﾙをそれぞれ書き換え/ｷｬｯｼｭの内容を書き戻し
    Dim mstrCommand As String
    ''' <summary>
    ''' Code of the last control reported by the Got event. gFrmプリント範囲_Got ignores a repeat of the
    ''' same code, so focus returning to one field does not rerun its handling.
    ''' </summary>
    Dim mintBakGot_e As Integer

    ''' <summary>
    ''' Each flag is set once its free-select loader has run, so each loader runs at most once while
    ''' this form lives.
    ''' </summary>
    Dim mblnBumonFree_Get As Boolean = False
    Dim mblnMakerFree_Get As Boolean = False
    Dim mblnkisetFree_Get As Boolean = False

    ''' <summary>
    ''' Writes the operator number as five digits (12 becomes "00012"), the level as one digit and
    ''' the last CSV write path into the shared XML settings before psb共通終了 runs. The connection is
    ''' then closed only if mblnDBOpen says Load opened it. The objects below are set to Nothing
    ''' last, so no code may use them after this form closes.
    ''' </summary>
    Private Sub mFrmMT2901_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'Xmlへの書き込み
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        Call gobjCommDB.psb共通終了()
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        gobjCommDB = Nothing                '共通クラス
        gobjTenpo = Nothing                 '店舗マスタクラス
        gobjSystm = Nothing                 'システムマスタクラス
        gobjSname = Nothing
        gobjKikaMf = Nothing                '企画マスタークラス
        gobjTanto = Nothing                 '担当者マスタークラス
        gFrmMs_Get = Nothing
        gFrmプリント範囲 = Nothing

    End Sub

    ''' <summary>
    ''' The order of steps matters. The common start must come first, and the connection must exist
    ''' before the master objects receive it. The command line must be captured before the XML is
    ''' parsed, because subXml_to_項目Data splits mstrCommand. The system master needs the company
    ''' code taken from the settings.
    ''' </summary>
    Private Sub mFrmMT2901_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        '共通クラスのメソッドを呼び出す(主にINIファイル読込み)
        If Not gobjCommDB.pfc共通開始(Nothing) Then
            ' End stops the process at once, so a failed start raises no FormClosed cleanup.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DB接続
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If mcnnMate.State = ConnectionState.Closed Then
            'データベースへ接続する(先頭の現在時刻取得時にOpen)
            If Not gobjCommDB.pfcDBOpen Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                ' The connection opened by the common object becomes the shared one, and
                ' mblnDBOpen marks it as owned by this form.
                mcnnMate = gobjCommDB.mcnnMate
                mblnDBOpen = True
            End If
        Else
            ' A connection that is already open is reused. It is handed to the common object, and
            ' this form does not close it on exit.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If
        ' The six master objects and the two helper forms get the same connection, so all their
        ' queries go through the one session chosen above.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjKikaMf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate


        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        '共通クラスmobjcommDBへのセット
        gobjTenpo.mobjcommDB = gobjCommDB
        ' The master objects and the range form share the one gobjCommDB instance, the same object
        ' this form later asks for messages.
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB
        gobjKikaMf.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        ' The date and time are fetched through the common object. gintSTART_Date and
        ' gintSTART_Time copy the values it stored.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE               ' CLSCOMMDB内で取得したものをセット
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time          ' CLSCOMMDB内で取得したものをセット
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'XML初期設定
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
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
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage
        ' gint有効年 stays 0 unless the name-master row for this company with MAIN 999 and SUB 1 is
        ' found. In that case it takes that row's VALUE1.
        gint有効年 = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 1
            If .fncその他名_get Then
                gint有効年 = .mudtSNAME(0).mdecVALUE1
            End If
        End With
        ' Command() returns the raw command-line argument text. subXml_to_項目Data splits it on
        ' commas, so it must be set before the XML read below.
        mstrCommand = Command()

        ' Fills the global item, check, radio and header arrays, the printer name and the command
        ' data.
        Call subXml_画面定義_Read() 'XMLの読込

        ' The system master is cleared, keyed by company and read. Its HAJIME and SIME values
        ' become gint期首 and gint締日.
        gobjSystm.subシステム_Clear_All() 'システムマスターの読込
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社 'システムマスターの読込
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME


        ' Only the column layouts of the three tables are built here. Rows are added when function
        ' key 12 runs.
        Call subMainDataTable_Set()
        Call subMain_Disp_DataTable_Set()
        Call subMain_DispPR_DataTable_Set()

    End Sub

    Private Sub mFrmMT2901_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus

    End Sub


    ''' <summary>
    ''' Handlers are attached and the definition arrays are handed over before ShowDialog, because
    ''' the range form raises its Shown and key events while it is modal. When that dialog returns,
    ''' this form closes itself, which triggers the FormClosed cleanup.
    ''' </summary>
    Private Sub FrmMT2901_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        With gFrmプリント範囲 'Frmの定義
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File
            .glngIni担当者 = glngIni担当者
            ' After each assignment the range form holds the same array instance as the global,
            ' not a copy, so later changes made through either form are seen by both.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' The title is Memo1 of item 0, the title record of the XML. TrimEnd drops its
            ' padding, so with the default file it becomes 顧客企画実績表.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd() 'ﾍｯﾀﾞｰ見出しをMEMO1項目に：仮
            ' The caption is the program ID followed by the title with full-width and half-width
            ' spaces removed. For example, "顧客 企画" becomes "顧客企画".
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            ' Store and terminal use "####0", so 5 shows as "5" with no leading zeros.
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            ' The XML printer name goes to header slot 11 only when it has non-blank text.
            ' Otherwise the slot keeps whatever mcntHP_Init left there.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()            'タイトル部の表示

            .CntFP.mcntFP_Init()                '区切り(.Max - 2)まで初期化する

            ' Each key slot gets a flag, a label, a caption and colours. Slots 13 and 17 carry the
            ' labels "F1 " and "F5 " with a trailing space, and gFrmプリント範囲_Out treats 17 as the
            ' settings dialog.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = System.Drawing.Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = System.Drawing.Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = System.Drawing.Color.LightPink
            .CntFP.mcntFPcolFColor(3) = System.Drawing.Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(9) = True
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再表示"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(12) = True
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = System.Drawing.Color.White
            .CntFP.mcntFPcolFColor(12) = System.Drawing.Color.Black

            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(13) = System.Drawing.Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(17) = System.Drawing.Color.Black

            ' Copies the panel flags for slots 1 to 24 into Fkey and draws the panel in mode 1.
            ' The single assignments after the header redraw then override some keys, so
            ' subFkey_Function applies F1, F3, F12 and slots 13 and 17 as on, and F5 to F9 as off.
            For I = 1 To 24
                .Fkey(I) = .CntFP.mcntFPintF_FUNC(I)
            Next
            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False
            ' The header is redrawn with the operator padded to five digits, so 12 now shows as
            ' "00012" instead of "12".
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()            'タイトル部の表示

            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = False
            .Fkey(6) = False
            .Fkey(7) = False
            .Fkey(8) = False
            .Fkey(9) = False
            .Fkey(12) = True
            .Fkey(13) = True
            .Fkey(17) = True


            Call .subFkey_Function()        'F-Key情報のセット

            ' Sets the default selections: the third choice of radio group 1 and the first choice
            ' of group 3. With the default XML these are 選択なし and 売上順.
            .gudtラジオボックス項目Data(1).mblnchkNm3_Chk = True
            .gudtラジオボックス項目Data(3).mblnchkNm1_Chk = True

            ' The process type is taken from the command data before the lookup tables are built
            ' and the dialog opens.
            Call subCommand_処理()

            ' Builds the keyed store, operator and name tables before the dialog opens.
            Call subMF_Index_Get() '検索項目INDEX用データテーブル作成

            ' ShowDialog blocks here until the range form closes, and only then does Me.Close run.
            .ShowDialog()                   'フォームの表示
            Me.Close()                      '自身の画面終了
        End With
    End Sub
    ''' <summary>
    ''' An empty first command element gives type 0. Otherwise Val reads its leading number, so "2"
    ''' and "2x" both give 2 and "x" gives 0.
    ''' </summary>
    Private Sub subCommand_処理()
        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = Val(gudtCommandData(1).mstrCommand)
        End If
    End Sub
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

#Region "Xml処理"                      '---------------------------------------------------------------------

    ''' <summary>
    ''' Reads the definition file from the INI folder under the start-up path. If the file exists,
    ''' it is deserialized with Shift_JIS and parsed, and any exception during reading or parsing
    ''' shows message 90 and closes the form. If the file is missing, the defaults are first written
    ''' to that path and then parsed, so the next start reads the file.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        If IO.File.Exists(mstrXml画面定義_File) Then
            Dim sr As New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData) '逆シリアル化し結果を代入
                sr.Close()
                Call subXml_to_項目Data()
            Catch ex As Exception                                         'Xml内容取得失敗
                With gobjCommDB
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                sr.Close()
                Me.Close()
            End Try
        Else
            Call subXML_NoFile()
            Call subXml_to_項目Data()

        End If
    End Sub

    ''' <summary>
    ''' Fills every XmlData field with the built-in layout and serializes it to mstrXml画面定義_File. It
    ''' runs only when that file is absent. StreamWriter does not create folders, so the INI folder
    ''' must already exist.
    ''' </summary>
    Private Sub subXML_NoFile()
        'ファイルが無い時に作成する内容

        ''---------------------------------------------------------------------
        ''プリント範囲項目の初期値
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,顧客企画実績表                                             ,                  ,"
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0110,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,開始年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,開始日付*:     ,0001,001,0220,0160,0002,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000099999999,0000000010,00000000,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0265,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0000,006,0220,0215,0000,0000,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0265,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0315,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0365,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0415,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000001,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0000,00001,0001,　　累積構成比(Ａランク)　　　　　累積構成比(Ｂランク)    ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,企画番号 : ,0001,000,0220,0215,0003,0001,0069,00001,0000,レポート　            ,000000001,0000000000000,0000000999999,0000000006,00000001,企画番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' This 品番 record becomes item 16. It is the one item whose InitFrom and InitTo stay
        ' strings, since its range runs from blank to "zzzzzzzzzzzzzzz" and cannot be read as
        ' numbers.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0340,0000,0000,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0308,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,年月日２*: ,0000,001,0220,0436,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"


        '---------------------------------------------------------------------
        'チェックボックス項目の初期値
        mXml画面定義.Xmlチェック1 = "Dummy,0,表示タイプ　,220,520,590,055,1,152,020,商品毎に表示,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        'ラジオボックス項目の初期値
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,選択タイプ　,220,465,590,062,1,150,024,顧客選択,1,300,024,商品選択,1,450,024,選択なし,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,010,100,200,300,1,040,040,日 次   ,1,040,080,週      ,1,040,120,月　次  ,1,040,160,４半期  ,1,040,200,年　次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,表示順　　　,220,520,590,055,1,152,024,売上順  ,1,300,024,店舗・売上順  ,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"

        'EXCEL帳票ヘッダー項目の初期値
        mXml画面定義.Xml帳票ヘッダーA = "Dummy, , 2)実施日(開始), 3)　　　(終了), 4)発送数, 5)発送率(4÷26), , , 8)ＤＭ経費, ,10)全体の売上,11)全体の客数,12)全体の客単価,13)全体の点単価,14)全体の人点数,15)企画の売上,16)企画の客数,17)企画の客単価,18)企画の点単価,19)企画の人点数, ,21)来店率(16÷4),22)企画販売構成比(15÷10),23)一人企画経費(8÷16), ,25)トータル会員数,26)有効会員数,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,企画名,企画店舗,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' With an empty printer name, the Shown handler leaves header slot 11 unchanged.
        mXml画面定義.Xmlプリンター = ""

        ''---------------------------------------------------------------------

        Dim sw As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Parses each record into a fixed slot. Item records go to gudt項目Data 0 to 23 in the order
    ''' listed, checks to slots 1 and 2, radios to slots 1 to 3 and headers to slots 1 to 4. The
    ''' printer name is copied and the command line is then split. A record with too few elements
    ''' raises an index error, which the file-read path catches.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        gudt項目Data(0).mintHome = 14
        Dim strData() As String
        ' Split example: the default 店舗 record gives strData(1) "店舗コード*:   ", strData(2) "0001"
        ' and strData(14) "0000000099999".
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strData, 0)
        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, 4)
        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, 5)
        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, 6)
        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, 7)
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, 8)
        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, 9)
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, 10)
        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, 11)
        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, 12)
        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, 13)
        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, 14)
        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, 15)
        strData = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strData, 16)
        strData = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strData, 17)
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strData, 18)
        strData = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strData, 19)
        strData = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strData, 20)
        strData = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strData, 21)
        strData = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strData, 22)
        strData = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strData, 23)

        strData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)
        gstrPrinterNm = mXml画面定義.Xmlプリンター 'プリンター名の書き込み
        '---------------------------------------------------------------------
        'Commandが在れば
        strData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim
        End With
    End Sub
    ''' <summary>
    ''' Uses the same element layout as the check records, written into gudtラジオボックス項目Data. The
    ''' default radio records begin with a full-width space before Dummy, which has no effect
    ''' because element 0 is never read.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim
        End With
    End Sub
    ''' <summary>
    ''' Maps one item record by position. Example with the default 店舗 record: Flag 1, Key 3, PosX
    ''' 220, PosY 110, Index 1, Home 3, Order 1, InitFrom 0, InitTo 99999, NnsMaxByte 5.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = strData(2)
            .mintKey = strData(3)
            .mintPosX = strData(4)
            .mintPosY = strData(5)
            .mintIndex = strData(6)
            .mintTabStop = strData(7)
            .mintHome = strData(8)
            .mintOrder = strData(9)
            .mintNoteFlag = strData(10)
            .mstrNoteContents = strData(11)
            '#263
            If .mintFlag = 1 Then
                .mintToTxtFlag = strData(12)
            Else
                .mintToTxtFlag = 0
            End If
            ' Index 16 is the 品番 item, whose range is text. Every other item's range is converted
            ' to a number, so a non-numeric range in any other record throws.
            If intI = 16 Then
                .mstrInitFrom = strData(13)
                .mstrInitTo = strData(14).Trim
            Else
                .mlngInitFrom = strData(13)
                .mlngInitTo = strData(14)
            End If
            .mintNnsMaxByte = strData(15)
            .mintCopyFlag = strData(16)
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With
    End Sub
    ''' <summary>
    ''' Copies up to five comma-separated command-line elements into gudtCommandData slots 1 to 5.
    ''' Elements after the fifth are ignored, and slots beyond the count given keep their earlier
    ''' values. Example: "3,10" sets slot 1 to "3" and slot 2 to "10".
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        For i As Integer = 0 To strData.GetUpperBound(0)
            Select Case i
                Case Is = 0 '(なし)
                    gudtCommandData(1).mstrCommand = strData(0)
                Case Is = 1 'Ｋｅｙ
                    gudtCommandData(2).mstrCommand = strData(1)
                Case Is = 2 'プリント処理Ｎｏ　　[0:なし、1:休看データ作成、2:休看データ作成（２Ｆ)]
                    gudtCommandData(3).mstrCommand = strData(2)
                Case Is = 3 '日付１[20090831]
                    gudtCommandData(4).mstrCommand = strData(3)
                Case Is = 4 '(予備)
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next i
    End Sub
    ''' <summary>
    ''' Copies header elements 1 to 30 into the named fields and elements 1 to 32 into row intI of
    ''' mstrName, so the split array must hold at least 33 elements.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
            mstrName(intI, 1) = strData(1)
            mstrName(intI, 2) = strData(2)
            mstrName(intI, 3) = strData(3)
            mstrName(intI, 4) = strData(4)
            mstrName(intI, 5) = strData(5)
            mstrName(intI, 6) = strData(6)
            mstrName(intI, 7) = strData(7)
            mstrName(intI, 8) = strData(8)
            mstrName(intI, 9) = strData(9)
            mstrName(intI, 10) = strData(10)
            mstrName(intI, 11) = strData(11)
            mstrName(intI, 12) = strData(12)
            mstrName(intI, 13) = strData(13)
            mstrName(intI, 14) = strData(14)
            mstrName(intI, 15) = strData(15)
            mstrName(intI, 16) = strData(16)
            mstrName(intI, 17) = strData(17)
            mstrName(intI, 18) = strData(18)
            mstrName(intI, 19) = strData(19)
            mstrName(intI, 20) = strData(20)
            mstrName(intI, 21) = strData(21)
            mstrName(intI, 22) = strData(22)
            mstrName(intI, 23) = strData(23)
            mstrName(intI, 24) = strData(24)
            mstrName(intI, 25) = strData(25)
            mstrName(intI, 26) = strData(26)
            mstrName(intI, 27) = strData(27)
            mstrName(intI, 28) = strData(28)
            mstrName(intI, 29) = strData(29)
            mstrName(intI, 30) = strData(30)
            mstrName(intI, 31) = strData(31)
            mstrName(intI, 32) = strData(32)

        End With
    End Sub

#End Region

#Region "各マスタIndex処理"

    ''' <summary>
    ''' Builds the store, operator and name lookup tables. Each step adds its key columns and an NM
    ''' column, so it must run only on tables that lack those columns, because
    ''' DataColumnCollection.Add throws on a duplicate name.
    ''' </summary>
    Private Sub subMF_Index_Get()
        subMF_Index_Get_Tenpo() '店舗マスタ読込
        subMF_Index_Get_Tanto() '担当者マスタ読込
        subMF_Index_Get_SName()
    End Sub

    ''' <summary>
    ''' 店舗マスタ読込
    ''' </summary>
    Private Sub subMF_Index_Get_Tenpo()
        ' The store table is keyed on an Integer CD column, so a duplicate code in the fill would
        ' raise a constraint error. The company code is set on the master object before the fill.
        Dim parrymykeys(0) As DataColumn
        parrymykeys(0) = gdtbTenpo.Columns.Add("CD", GetType(Integer))
        gdtbTenpo.PrimaryKey = parrymykeys
        gdtbTenpo.Columns.Add("NM", GetType(String))

        With gobjTenpo
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbTenpo)
        End With
    End Sub

    ''' <summary>
    ''' 担当者マスタ読込
    ''' </summary>
    Private Sub subMF_Index_Get_Tanto()
        Dim parrymykeys(0) As DataColumn
        ' Operator codes are Long here, unlike the Integer store codes, the same type as
        ' glngIni担当者.
        parrymykeys(0) = gdtbTanto.Columns.Add("CD", GetType(Long))
        gdtbTanto.PrimaryKey = parrymykeys
        gdtbTanto.Columns.Add("NM", GetType(String))

        With gobjTanto
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbTanto)
        End With
    End Sub

    ''' <summary>
    ''' SNAMEマスタ読込
    ''' </summary>
    Private Sub subMF_Index_Get_SName()
        ' Name rows are keyed on the MAIN and SUB pair, the same pair used for the 999/1 lookup in
        ' Load.
        Dim parrymykeys(1) As DataColumn
        parrymykeys(0) = gdtbsname.Columns.Add("MAIN", GetType(Integer))
        parrymykeys(1) = gdtbsname.Columns.Add("SUB", GetType(Long))
        gdtbsname.PrimaryKey = parrymykeys
        gdtbsname.Columns.Add("NM", GetType(String))

        With gobjSname
            .mintKaisya = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbsname)
        End With
    End Sub




#End Region


#Region "Frmプリント範囲関係Handlerイベント処理"
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

    End Sub
    ''' <summary>
    ''' Runs when the range form reports that it has been shown. The title is redrawn and focus
    ''' starts in the store From box.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()
        'ﾀｲﾄﾙ設定
        With gFrmプリント範囲
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()            'タイトル部の表示

            .txt店舗From.Focus()
        End With
    End Sub
    Public Sub gFrmプリント範囲_Disp_New_Go()
        With gFrmプリント範囲
            'もし「処理店舗」が月末閉局直後の特殊店を示せば無条件で特殊店モードになる
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                    .Sub店舗自由選択()
                End If
            Else
                .txt日付From.Focus()
            End If
        End With
    End Sub
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
                Case 1
                Case 2
                Case 3
                Case 4
                Case 5
            End Select
        End With
    End Sub
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        ' Returns at once when the range form reference is Nothing, as it is after FormClosed
        ' clears it.
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmプリント範囲
            If .mblnChk_Cancel = True Then
            Else
                Select Case e
                    Case 1
                    Case 2
                    Case 3
                    Case 4
                    Case 5
                End Select
            End If
            ' The cancel flag is cleared after every lost-focus report, so a set flag covers only
            ' the next report.
            .mblnChk_Cancel = False
        End With
    End Sub
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4
            Case 5
        End Select

    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4
            Case 5
        End Select

    End Sub
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        ' e is a control code from the range form, and a code equal to the previous one is
        ' ignored. Codes 102, 104 and 105 each load their free-select list on first focus only.
        ' Example: focusing 102, then 104, then 102 loads the 部門 list once and the メーカー list once.
        If mintBakGot_e <> e Then
            mintBakGot_e = e
            With gFrmプリント範囲
                Select Case e

                    Case 102 ' txt部門From
                        If mblnBumonFree_Get = False Then
                            .Sub部門自由選択()
                            mblnBumonFree_Get = True
                        End If
                    Case 104 ' txtメーカーFrom
                        If mblnMakerFree_Get = False Then
                            .Subメーカー自由選択()
                            mblnMakerFree_Get = True
                        End If
                    Case 105    ' txt期FromTo
                        If mblnkisetFree_Get = False Then
                            .Sub季節自由選択()
                            mblnkisetFree_Get = True
                        End If
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' Fills the extract form's captions, ranges and grid from gdtbMain and opens it modally.
    ''' Captions drop the asterisk, so "店舗コード*:" shows as "店舗コード:". Dates use "0000/00/00", so
    ''' 20090831 shows as 2009/08/31.
    ''' </summary>
    Private Sub sub表示実行()

        With gFrm抽出表示
            .lblTenpo.Text = Replace(gFrmプリント範囲.lbl店舗.Text, "*", "")
            .lblTenpo_S.Text = Format(gintTenpo_S, "#0")
            .lblTenpo_E.Text = Format(gintTenpo_E, "#0")
            .lblDATE.Text = Replace(gFrmプリント範囲.lbl日付.Text, "*", "")
            .lblDATE_S.Text = Format(gintDate_S, "0000/00/00")
            .lblDATE_E.Text = Format(gintDate_E, "0000/00/00")
            .lblKIKAKU.Text = Replace(gFrmプリント範囲.lblレポート.Text, "*", "")
            .lblKIKAKU_S.Text = Format(gintKikaku_S, "#0")
            .lblKIKAKU_E.Text = Format(gintKikaku_E, "#0")

            ' With AutoGenerateColumns off, only the grid's predefined columns show, bound by
            ' their DataPropertyName to gdtbMain's column names.
            .dgvMT2901.AutoGenerateColumns = False
            ' The grid is 1010 wide when gdtbMain has more than 21 rows and 992 otherwise, so 22
            ' rows gives 1010 and 21 rows gives 992.
            If gdtbMain.Rows.Count > 21 Then
                .dgvMT2901.Width = 1010
            Else
                .dgvMT2901.Width = 992
            End If

            .dgvMT2901.DataSource = gdtbMain

            .ShowDialog()                   'フォームの表示

        End With

    End Sub

    ''' <summary>
    ''' Defines gdtbMain, which gets one row for each campaign whose count is above 0. TENPO and CD
    ''' form the primary key, so adding a second row with the same pair throws a
    ''' ConstraintException. FLAG refuses DBNull and defaults to False; the other columns default to
    ''' 0 or an empty string.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        gdtbMain.Clear()

        Dim parrymykeys(1) As DataColumn
        parrymykeys(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        gdtbMain.Columns("TENPO").DefaultValue = 0                       'デフォルト値 = 0
        parrymykeys(1) = gdtbMain.Columns.Add("CD", GetType(Integer))
        gdtbMain.Columns("CD").DefaultValue = 0
        gdtbMain.PrimaryKey = parrymykeys

        gdtbMain.Columns.Add("FLAG", GetType(Boolean))
        gdtbMain.Columns("FLAG").DefaultValue = False
        gdtbMain.Columns("FLAG").AllowDBNull = False

        gdtbMain.Columns.Add("TENPONM", GetType(String))
        gdtbMain.Columns("TENPONM").DefaultValue = ""
        gdtbMain.Columns.Add("NM", GetType(String))
        gdtbMain.Columns("NM").DefaultValue = ""

        gdtbMain.Columns.Add("STRDATE", GetType(Integer))
        gdtbMain.Columns("STRDATE").DefaultValue = 0
        gdtbMain.Columns.Add("ENDDATE", GetType(Integer))
        gdtbMain.Columns("ENDDATE").DefaultValue = 0
        gdtbMain.Columns.Add("KEIHI", GetType(Integer))
        gdtbMain.Columns("KEIHI").DefaultValue = 0

        gdtbMain.Columns.Add("MEMO", GetType(String))
        gdtbMain.Columns("MEMO").DefaultValue = ""

        gdtbMain.Columns.Add("COUNT", GetType(Integer))
        gdtbMain.Columns("COUNT").DefaultValue = 0


    End Sub

    ''' <summary>
    ''' Defines gdtbMain_Disp with an Integer CODE key and eight Decimal columns, DEC1 to DEC8, each
    ''' defaulting to 0, so a new row needs only its code set.
    ''' </summary>
    Private Sub subMain_Disp_DataTable_Set()

        gdtbMain_Disp.Clear()

        Dim parrymykeys(0) As DataColumn
        parrymykeys(0) = gdtbMain_Disp.Columns.Add("CODE", GetType(Integer))
        gdtbMain_Disp.Columns("CODE").DefaultValue = 0
        gdtbMain_Disp.PrimaryKey = parrymykeys

        gdtbMain_Disp.Columns.Add("DEC1", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_Disp.Columns("DEC1").DefaultValue = 0
        gdtbMain_Disp.Columns.Add("DEC2", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_Disp.Columns("DEC2").DefaultValue = 0
        gdtbMain_Disp.Columns.Add("DEC3", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_Disp.Columns("DEC3").DefaultValue = 0
        gdtbMain_Disp.Columns.Add("DEC4", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_Disp.Columns("DEC4").DefaultValue = 0
        gdtbMain_Disp.Columns.Add("DEC5", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_Disp.Columns("DEC5").DefaultValue = 0
        gdtbMain_Disp.Columns.Add("DEC6", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_Disp.Columns("DEC6").DefaultValue = 0
        gdtbMain_Disp.Columns.Add("DEC7", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_Disp.Columns("DEC7").DefaultValue = 0
        gdtbMain_Disp.Columns.Add("DEC8", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_Disp.Columns("DEC8").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Builds the same layout as gdtbMain_Disp for gdtbMain_DispPR.
    ''' </summary>
    Private Sub subMain_DispPR_DataTable_Set()

        gdtbMain_DispPR.Clear()

        Dim parrymykeys(0) As DataColumn
        parrymykeys(0) = gdtbMain_DispPR.Columns.Add("CODE", GetType(Integer))
        gdtbMain_DispPR.Columns("CODE").DefaultValue = 0
        gdtbMain_DispPR.PrimaryKey = parrymykeys

        gdtbMain_DispPR.Columns.Add("DEC1", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_DispPR.Columns("DEC1").DefaultValue = 0
        gdtbMain_DispPR.Columns.Add("DEC2", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_DispPR.Columns("DEC2").DefaultValue = 0
        gdtbMain_DispPR.Columns.Add("DEC3", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_DispPR.Columns("DEC3").DefaultValue = 0
        gdtbMain_DispPR.Columns.Add("DEC4", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_DispPR.Columns("DEC4").DefaultValue = 0
        gdtbMain_DispPR.Columns.Add("DEC5", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_DispPR.Columns("DEC5").DefaultValue = 0
        gdtbMain_DispPR.Columns.Add("DEC6", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_DispPR.Columns("DEC6").DefaultValue = 0
        gdtbMain_DispPR.Columns.Add("DEC7", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_DispPR.Columns("DEC7").DefaultValue = 0
        gdtbMain_DispPR.Columns.Add("DEC8", GetType(Decimal))                       'デフォルト値 = 0
        gdtbMain_DispPR.Columns("DEC8").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Handles function keys from the range form, passed as e. First the message is cleared and the
    ''' keys are redrawn in mode 5. Key 17 opens the settings form modally and redraws the keys in
    ''' mode 1. Key 1 copies the operator back so that FormClosed saves it, then closes both forms.
    ''' Key 12 checks the conditions, reads the campaigns and shows them, or shows message 15 when
    ''' no row was read.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim Frm As FrmMT2901_設定

        With gFrmプリント範囲
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)                            'Ｆキーのファンクションの表示

            Select Case e
                Case 17
                    Frm = New FrmMT2901_設定
                    Frm.ShowDialog()
                    Frm.Dispose()
                    .CntFP.cntsubFP_Disp(1)
                Case 1
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()
                Case 12

                    If fnc実行条件チェック() Then
                        If Fnc企画データ取得() Then
                            If gdtbMain.Rows.Count > 0 Then

                                sub表示実行()

                            Else
                                'プリントデータ０件エラー
                                With gobjCommDB
                                    If .FncGET_MSG(15, 15) Then
                                        MsgBox(.mstrMsg_1)                           'プリントデータ０件
                                        ' Focus returns to the store box when it is enabled and to
                                        ' the date box otherwise. The progress value is reset to 0
                                        ' before the keys are redrawn in mode 6.
                                        If gFrmプリント範囲.txt店舗From.Enabled Then
                                            gFrmプリント範囲.txt店舗From.Focus()
                                        Else
                                            gFrmプリント範囲.txt日付From.Focus()
                                        End If
                                        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0            'パーセント情報の初期化
                                        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)                'Ｆキーのファンクションの表示
                                    End If
                                End With
                            End If
                        End If
                    End If

            End Select
        End With
        e = 0

    End Sub

    ''' <summary>
    ''' Returns True unless the range form's mblnERR_On is set. In that case message 17 goes into
    ''' the key panel's message line, the panel redraws in mode 5 and the run stops.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True
        With gFrmプリント範囲
            If .mblnERR_On Then
                With gobjCommDB                                     '資料データ取得条件相違
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)             'Ｆキーのファンクションの表示
                fnc実行条件チェック = False
                Exit Function
            End If

        End With
    End Function

#End Region

#Region "処理"
    '-----------------------------------------------------------------------
    Private Function Fnc企画データ取得() As Boolean                    '
        '-----------------------------------------------------------------------

        Fnc企画データ取得 = True
        ' Reads campaign master rows for the entered ranges and adds to gdtbMain those whose
        ' detail count is above 0. The range text boxes must hold numbers, since CInt throws on
        ' empty or non-numeric text.
        Dim dtbKikatrMF_Get As New DataTable

        Dim strSQLOrder As String
        Dim i As Integer

        ' Sorts by ordinal: the fifth selected column descending, then the first and third columns
        ' of the select list that FncKIKAMF_DataTable_Get builds.
        strSQLOrder = " ORDER BY 5 desc ,1,3 "

        With gFrmプリント範囲

            ' With 99999 the store range runs from the From box to the To box; otherwise only the
            ' From store is used. Example: From 3 and To 8 gives 3 to 8 in the first case and 3 to
            ' 3 in the second.
            If gintIni処理店舗 = 99999 Then
                gintTenpo_S = CInt(.txt店舗From.Text)
                gintTenpo_E = CInt(.txt店舗To.Text)
            Else
                gintTenpo_S = CInt(.txt店舗From.Text)
                gintTenpo_E = CInt(.txt店舗From.Text)
            End If

            ' Slashes are removed before conversion, so "2009/08/31" becomes 20090831.
            gintDate_S = CInt(Replace(.txt日付From.Text, "/", ""))
            gintDate_E = CInt(Replace(.txt日付To.Text, "/", ""))

            gintKikaku_S = CInt(.txtレポートFrom.Text)
            gintKikaku_E = CInt(.txtレポートTo.Text)


        End With


        i = 0
        ' Clears rows from an earlier run; the columns set up at load stay.
        gdtbMain.Clear()

        Dim dtrMain_Get As DataRow

        With gobjKikaMf
            .mintKaisya = gintIni会社

            If .FncKIKAMF_DataTable_Get(dtbKikatrMF_Get, _
                                        gintTenpo_S, _
                                        gintTenpo_E, _
                                        gintDate_S, _
                                        gintDate_E, _
                                        gintKikaku_S, _
                                        gintKikaku_E, _
                                        strSQLOrder) Then


                For I = 0 To dtbKikatrMF_Get.Rows.Count - 1
                    Dim dtrKikatrMF_Get As DataRow

                    dtrKikatrMF_Get = dtbKikatrMF_Get.Rows(I)

                    ' The store and code of each master row are set on the object before
                    ' fncKIKATR_KMF_Count, which leaves its count in mintKIKATR_MAX. A failed
                    ' count or a count of 0 skips the row.
                    .mintTenpo = dtrKikatrMF_Get.Item("TENPO")
                    .mintCd = dtrKikatrMF_Get.Item("CD")

                    If .fncKIKATR_KMF_Count() Then
                        If .mintKIKATR_MAX > 0 Then
                            dtrMain_Get = gdtbMain.NewRow()

                            dtrMain_Get.Item("COUNT") = .mintKIKATR_MAX ''Count

                            dtrMain_Get.Item("TENPO") = dtrKikatrMF_Get.Item("TENPO") '企画店舗
                            dtrMain_Get.Item("TENPONM") = dtrKikatrMF_Get.Item("TENPONM")
                            dtrMain_Get.Item("CD") = dtrKikatrMF_Get.Item("CD")
                            dtrMain_Get.Item("NM") = dtrKikatrMF_Get.Item("NM") '企画名

                            dtrMain_Get.Item("STRDATE") = dtrKikatrMF_Get.Item("STRDATE")
                            dtrMain_Get.Item("ENDDATE") = dtrKikatrMF_Get.Item("ENDDATE")
                            dtrMain_Get.Item("KEIHI") = dtrKikatrMF_Get.Item("KEIHI")
                            ' gdtbMain's MEMO column takes the master row's MEMO1 column.
                            dtrMain_Get.Item("MEMO") = dtrKikatrMF_Get.Item("MEMO1")

                            gdtbMain.Rows.Add(dtrMain_Get)

                        End If
                    End If

                Next
            End If
        End With


    End Function

#End Region


End Class

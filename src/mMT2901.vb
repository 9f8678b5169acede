''' <summary>The program's globals and its start.</summary>
Public Module mMT2901

    Public gstrPGMID As String = "MT2901"
    Public gstrVER As String = "Ver.1.00"
    Public gstrName As String = "顧客企画実績表"

    Public gFrm抽出表示 As FrmMT2901_抽出表示           '企画一覧
    Public gfrm集計明細 As Frm集計明細                  '売上集計
    Public gdtbMain As DataTable                        '企画一覧(TENPO, CD …)
    Public gdtbMain_Disp As DataTable                   'コード 1～30 × 企画 DEC1～DEC8
    Public gdtbMain_DispPR As DataTable                 '印字用

    Public Structure udtKIKAKU
        Public intTenpo As Integer, intKIKAKU As Integer, strNM As String
        Public intstrDate As Integer, intENDDate As Integer, strTenpoNM As String
    End Structure
    Public mudtKIKAKU(8) As udtKIKAKU                   '選択された企画 1～8
    Public mintKIKAKU_Max As Integer                    '選択された企画の数
    Public mintKIKAKU_CO As Integer                     '処理中の企画
    Public mstrName(4, 32) As String                    '帳票ヘッダー A～D の見出し

    Public gintPrintType As Integer                     '1 表示、2 即印字、3 ＰＤＦ
    Public gcntFP As cntFkeyPanel.cntFkeyPanel          '帳票の進捗を出すキーパネル
    Public gintRbn3_Type As Integer
    Public gint有効年 As Integer                        '有効顧客の年数
    Public gint処理タイプ As Integer
    Public gintTenpo_S As Integer, gintTenpo_E As Integer
    Public gintDate_S As Integer, gintDate_E As Integer
    Public gintKikaku_S As Integer, gintKikaku_E As Integer

    Public Sub Main()
        gFrm抽出表示 = New FrmMT2901_抽出表示
        gfrm集計明細 = New Frm集計明細
        gdtbMain = New DataTable
        gdtbMain_Disp = New DataTable
        gdtbMain_DispPR = New DataTable
        ' Mono ignores Close on a disabled form (the designer disables this hidden host), so the host is
        ' enabled here; and it runs modal, as a host closed inside the range screen's own modal loop
        ' would leave Application.Run waiting for ever.
        Dim frm As New mFrmMT2901
        frm.Enabled = True
        frm.ShowDialog()
    End Sub

End Module

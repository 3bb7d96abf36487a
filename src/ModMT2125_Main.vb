' Holds the shared state for program MT2125: INI settings, extraction ranges, function-key and
' item-code constants, report structures, DataTables, master-class objects and form instances, all
' visible to every caller. Three helpers work on that state. gFncDtbテーブル集計 sums numeric columns
' into a new row. The two name lookups search the master tables held on gFrmプリント範囲. Those form
' tables must be loaded, with a primary key, before either lookup is called.
Imports System.Data

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Export.Pdf
Imports DataDynamics.ActiveReports.Document

Module ModMT2125_Main

    Public gstrName As String = "NNS_MATE"
    Public gstrVER As String = ""
    Public gstrPGMID As String = "MT2125"

    'INIファイル値
    Public gintIni会社 As Integer                           '会社コード
    Public gintIni店舗 As Integer                           '自店舗コード
    Public gstrIni名称 As String                            '自店舗名称
    Public gintIni端末 As Integer                           '端末コード
    Public gstrIni端末名称 As String                        '自端末名称
    Public glngIni担当者 As Long                            '担当者コード
    Public gintInt複数起動 As Integer                       '多重起動の状態(0:禁止、1許可)
    Public gstrIniオラクル As String                        'オラクルアカウント
    Public gstrIniCSV_READ_PATH As String                   'CSVファイル
    Public gstrIniCSV_READ_PATHLast As String               'CSVファイル前回値
    Public gintIniCSV_READ_Last As Integer                  'CSVファイル位置保存フラグ
    Public gstrIniCSV_WRITE_PATH As String                  'CSVファイル
    Public gstrIniCSV_WRITE_PATHLast As String              'CSVファイル前回値
    Public gintIniCSV_WRITE_Last As Integer                 'CSVファイル位置保存フラグ
    Public gstrIniEXCEL_PATH As String                      'EXCELファイル
    Public gstrIniPDF_PATH As String                        'PDFファイル
    Public gstrIniLOG_PATH As String                        'LOGファイル
    Public gstrIniLOG As String                             'LOG
    Public gintIni端末Level As Integer                      '端末LEVEL
    Public gintIni担当Level As Integer                      '担当者LEVEL
    Public gintIniメンテMode As Integer                     'CSV外部リンク許可フラグ
    Public gblnIni実行chk As Boolean                        '実行チェック
    Public gintIniSuperPassWord As Integer                  '解除パスワード
    Public gintIniPrintNo As Integer                        'プリント
    Public gintIni検索 As Integer                           '検索
    Public gintIni処理店舗 As Integer                       '処理店舗
    Public gstrIniプリンター As String                      'カスタマイズしているプリンタ名
    Public gintIni週開始曜日 As Integer                     '週開始
    Public gintIniTotalPage As Integer


    Public gstrAPL_PATH As String
    '基本情報
    Public gintSTART_Date As Integer                    'システム日付（開始日付）
    Public gintSTART_Time As Integer                    'システム時刻（開始時刻）
    Public gint期首 As Integer                          '会社期首月
    Public gint締日 As Integer

    '抽出情報
    Public gintPrintType As Integer

    Public gdtmDate_From As Date                '処理月From
    Public gdtmDate_To As Date                  '処理月To
    Public gintTENPO_From As Integer            '店舗コードFrom
    Public gintTENPO_To As Integer              '店舗コードTo
    Public glngTANTO_From As Long               '担当者コードFrom
    Public glngTANTO_To As Long                 '担当者コードTo
    Public gblnItemTenpo As Boolean             '単店フラグ
    Public gblnAllTenpo As Boolean              '全店フラグ
    Public gblnZeroOff As Boolean               'ゼロ非表示

    Public Const C_全店合計キー As Integer = 99999            '全店合計キー用定数

    '------Fｷｰ
    Public Const C_F終了 As Integer = 1             'F1ｷｰの定数
    Public Const C_F中止 As Integer = 3             'F3ｷｰの定数
    Public Const C_F印刷 As Integer = 5             'F5ｷｰの定数
    Public Const C_F即印刷 As Integer = 6
    Public Const C_FＰＤＦ As Integer = 7             'F7ｷｰの定数
    Public Const C_FＣＳＶ As Integer = 8             'F8ｷｰの定数
    Public Const C_F実行 As Integer = 12            'F12ｷｰの定数
    Public Const C_F担当 As Integer = 13            'F13ｷｰの定数
    Public Const C_F設定 As Integer = 17            'F17ｷｰの定数

    '個別処理定数
    Public Const C_店舗 As Integer = 1      '抽出項目（店舗）
    Public Const C_年月 As Integer = 2      '抽出項目（年月）
    Public Const C_日付 As Integer = 3      '抽出項目（日付）
    Public Const C_大分 As Integer = 4      '抽出項目（大分類）
    Public Const C_分類 As Integer = 5      '抽出項目（分類）
    Public Const C_部門 As Integer = 6      '抽出項目（部門）
    Public Const C_仕入先 As Integer = 7      '抽出項目（仕入先）
    Public Const C_メーカー As Integer = 8      '抽出項目（メーカー）
    Public Const C_商品 As Integer = 9      '抽出項目（商品）
    Public Const C_得意先 As Integer = 10     '抽出項目（得意先）
    Public Const C_担当者 As Integer = 11     '抽出項目（担当者）
    Public Const C_担当者変更 As Integer = 91     '抽出項目（担当者）
    Public Const C_クラス As Integer = 12     '抽出項目（クラス）
    Public Const C_委託 As Integer = 13     '抽出項目（委託区分）
    Public Const C_レポート As Integer = 14     '抽出項目（レポート）
    Public Const C_レジ As Integer = 15     '抽出項目（レジ）
    Public Const C_品番 As Integer = 16     '抽出項目（品番）
    Public Const C_カラー As Integer = 17     '抽出項目（カラー）
    Public Const C_サイズ As Integer = 18     '抽出項目（サイズ）
    Public Const C_季節 As Integer = 19     '抽出項目（季節）
    Public Const C_年月日 As Integer = 20     '抽出項目（年月日）
    Public Const C_年月日２ As Integer = 21     '抽出項目（年月日）
    Public Const C_年月日３ As Integer = 22     '抽出項目（年月日）
    Public Const C_年月日４ As Integer = 23     '抽出項目（年月日）

    ''' <summary>
    ''' Each From position is 2×code−1. For example, 商品 is item 9, so its From slot is 17, and 年月日４
    ''' at 23 gives 45.
    ''' </summary>
    Public Const C_店舗F As Integer = 1      '抽出項目（店舗）
    Public Const C_年月F As Integer = 3      '抽出項目（年月）
    Public Const C_日付F As Integer = 5      '抽出項目（日付）
    Public Const C_大分F As Integer = 7      '抽出項目（大分類）
    Public Const C_分類F As Integer = 9      '抽出項目（分類）
    Public Const C_部門F As Integer = 11     '抽出項目（部門）
    Public Const C_仕入先F As Integer = 13     '抽出項目（仕入先）
    Public Const C_メーカーF As Integer = 15     '抽出項目（メーカー）
    Public Const C_商品F As Integer = 17     '抽出項目（商品）
    Public Const C_得意先F As Integer = 19     '抽出項目（得意先）
    Public Const C_担当者F As Integer = 21     '抽出項目（担当者）
    Public Const C_クラスF As Integer = 23     '抽出項目（クラス）
    Public Const C_委託F As Integer = 25     '抽出項目（委託区分）
    Public Const C_レポートF As Integer = 27     '抽出項目（レポート）
    Public Const C_レジF As Integer = 29     '抽出項目（レジ）
    Public Const C_品番F As Integer = 31     '抽出項目（品番）
    Public Const C_カラーF As Integer = 33     '抽出項目（カラー）
    Public Const C_サイズF As Integer = 35     '抽出項目（サイズ）
    Public Const C_季節F As Integer = 37     '抽出項目（季節）
    Public Const C_年月日F As Integer = 39     '抽出項目（年月日）
    Public Const C_年月日２F As Integer = 41     '抽出項目（年月日）
    Public Const C_年月日３F As Integer = 43     '抽出項目（年月日）
    Public Const C_年月日４F As Integer = 45     '抽出項目（年月日）

    ''' <summary>
    ''' Each To position is its From position plus one, that is 2×code. Every item therefore takes
    ''' an adjacent pair of slots, such as 17 and 18 for 商品.
    ''' </summary>
    Public Const C_店舗T As Integer = 2      '抽出項目（店舗）
    Public Const C_年月T As Integer = 4      '抽出項目（年月）
    Public Const C_日付T As Integer = 6      '抽出項目（日付）
    Public Const C_大分T As Integer = 8      '抽出項目（大分類）
    Public Const C_分類T As Integer = 10     '抽出項目（分類）
    Public Const C_部門T As Integer = 12     '抽出項目（部門）
    Public Const C_仕入先T As Integer = 14     '抽出項目（仕入先）
    Public Const C_メーカーT As Integer = 16     '抽出項目（メーカー）
    Public Const C_商品T As Integer = 18     '抽出項目（商品）
    Public Const C_得意先T As Integer = 20     '抽出項目（得意先）
    Public Const C_担当者T As Integer = 22     '抽出項目（担当者）
    Public Const C_クラスT As Integer = 24     '抽出項目（クラス）
    Public Const C_委託T As Integer = 26     '抽出項目（委託区分）
    Public Const C_レポートT As Integer = 28     '抽出項目（レポート）
    Public Const C_レジT As Integer = 30     '抽出項目（レジ）
    Public Const C_品番T As Integer = 32     '抽出項目（品番）
    Public Const C_カラーT As Integer = 34     '抽出項目（カラー）
    Public Const C_サイズT As Integer = 36     '抽出項目（サイズ）
    Public Const C_季節T As Integer = 38     '抽出項目（季節）
    Public Const C_年月日T As Integer = 40     '抽出項目（年月日）
    Public Const C_年月日２T As Integer = 42     '抽出項目（年月日）
    Public Const C_年月日３T As Integer = 44     '抽出項目（年月日）
    Public Const C_年月日４T As Integer = 46     '抽出項目（年月日）

    '抽出画面チェック定数
    Public Const C_チェック1 As Integer = 1      '抽出１
    Public Const C_チェック2 As Integer = 2      '抽出２

    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer

    Public Const C_ラジオ1 As Integer = 1      'ラジオ１
    Public Const C_ラジオ2 As Integer = 2      'ラジオ２
    Public Const C_ラジオ3 As Integer = 3      'ラジオ３

    Public Const C_ヘッダー1 As Integer = 1      '部分見出
    Public Const C_ヘッダー2 As Integer = 2      '部分見出
    Public Const C_ヘッダー3 As Integer = 3      '部分見出
    Public Const C_ヘッダー4 As Integer = 4      '部分見出

    Public gItemData As UriData

    'データーを入れるテーブル
    Public gdtb作表メイン As New DataTable
    Public gdtb集計_月間 As New DataTable
    Public gdtb集計_担当_累計 As New DataTable
    Public gdtb集計_担当_前年 As New DataTable
    Public gdtb集計_担当_月間 As New DataTable
    Public gdtb集計_日付 As New DataTable

    Public gcntFP As New cntFkeyPanel.cntFkeyPanel

    ''' <summary>
    ''' These master tables are separate from the tables of the same names on gFrmプリント範囲. The name
    ''' lookups at the end of this module read the form's tables, not these.
    ''' </summary>
    Public gdtbTenpo As New DataTable
    Public gdtbDbnri As New DataTable
    Public gdtbBunri As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSyohn As New DataTable
    Public gdtbKmf As New DataTable
    Public gdtbClass As New DataTable

    '明細追加用

    Public gPara基本明細(20) As Frm集計明細.mFrm集計明細.基本項目
    Public gpara明細明細(12) As Frm集計明細.mFrm集計明細.明細項目
    Public gpara取得明細(50) As Frm集計明細.mFrm集計明細.取得項目
    Public gparaソート明細(5) As Frm集計明細.mFrm集計明細.ソート項目

    ''' <summary>
    ''' gudtCommandData has 6 slots, and gudt帳票ヘッダー項目Data has 5 (indexes 0 to 4).
    ''' </summary>
    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.Command項目
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目

    Public gHeaderTitle As String

    ''' <summary>
    ''' The checkbox and radio arrays share one element structure. With bounds 2 and 3 they hold 3
    ''' and 4 entries, which leaves room for indexes matching C_チェック1–2 and C_ラジオ1–3.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudt項目Data(25) As Frmプリント範囲.mFrmプリント範囲.項目

    Public gintRbnFlag As Integer
    Public gstrPrinterNm As String

    Public Const C_基本 As Integer = 0
    Public Const C_バラ As Integer = 1

    ''' <summary>
    ''' Each output mode has a saturated foreground colour and a paler background colour of the same
    ''' hue. For example, PDF is (255,0,130) on (255,190,255), and CSV is (0,130,255) on
    ''' (190,255,255).
    ''' </summary>
    Public gcolF表示 As Color = Color.FromArgb(&H28, &HFF, &H28)
    Public gcolF即印字 As Color = Color.FromArgb(&HFF, &H82, &H0)
    Public gcolFＰＤＦ As Color = Color.FromArgb(&HFF, &H0, &H82)
    Public gcolFＣＳＶ As Color = Color.FromArgb(&H0, &H82, &HFF)

    Public gcolB表示 As Color = Color.FromArgb(&HBE, &HFF, &HBE)
    Public gcolB即印字 As Color = Color.FromArgb(&HFF, &HFF, &HBE)
    Public gcolBＰＤＦ As Color = Color.FromArgb(&HFF, &HBE, &HFF)
    Public gcolBＣＳＶ As Color = Color.FromArgb(&HBE, &HFF, &HFF)


    Public gHandle As IntPtr

    Public gintRbnFlag2 As Integer

    Public mblnFromTo As Boolean

    ''' <summary>
    ''' These form-module instances are created once, when the module is first used, and every
    ''' caller shares them, so state set on one persists between calls.
    ''' </summary>
    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET

    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細

    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲

    ''' <summary>
    ''' g日付管理 and gobj日付管理 are two separate instances of the same class, so settings made through
    ''' one are not seen through the other.
    ''' </summary>
    Public g日付管理 As New cls共通.mCls日付管理

    'ｺﾝﾄﾛｰﾙパラメータ
    Public gobjCommDB As New clsCommDB.mclsCommDB
    'マスタークラスを使えるようにするためのDB接続変数  
    Public mcnnMate As New System.Data.OracleClient.OracleConnection

    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjDbnri As New clsDBNRI.mclsDBNRI
    Public gobjBunri As New clsBUNRI.mclsBUNRI
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjRegmf As New clsREGMF.mclsREGMF
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjKmf As New clsKMF.mclsKMF
    Public gobjClass As New clsCLASS.mclsCLASS
    Public gobjEigyo As New clsEIGYO.mclsEIGYO
    Public gobjPassWord As New cls共通.mFrmPassWord
    Public gobj日付管理 As New cls共通.mCls日付管理

    'Class4Out5in用        
    Public gobj共通4Out5in As New cls共通.mcls4Out5in

    '帳票ヘッダー項目
    Public Structure 帳票ヘッダー項目
        Public mstrHeaderNm1 As String          '出荷店　個口内訳　ヘッダー項目 
        Public mstrHeaderNm2 As String          '出荷日　各店別エラーリスト　ヘッダー項目
        Public mstrHeaderNm3 As String          '仕入先　各店_修正必要仕入先リスト　ヘッダー項目
        Public mstrHeaderNm4 As String          '出荷数量　納品計画表　ヘッダー項目
        Public mstrHeaderNm5 As String          '発注数　発注確認書　ヘッダー項目
        Public mstrHeaderNm6 As String          '定価　標示物ラベル用シート　ヘッダー項目
        Public mstrHeaderNm7 As String          '除売価　標示物ラベル用シート　ヘッダー項目
        Public mstrHeaderNm8 As String          '仲介使用数　納品依頼書　ヘッダー項目
        Public mstrHeaderNm9 As String          '瓦　仲介使用数　納品依頼書　ヘッダー項目
        Public mstrHeaderNm10 As String          '中仲介　納品依頼書　ヘッダー項目
        Public mstrHeaderNm11 As String          '小仲介　納品依頼書　ヘッダー項目
        Public mstrHeaderNm12 As String          '指定納品数　納品依頼書　ヘッダー項目
        Public mstrHeaderNm13 As String          '発注数　納品依頼書　ヘッダー項目
        Public mstrHeaderNm14 As String          '110×150　標示物ラベル用シート　ヘッダー項目
        Public mstrHeaderNm15 As String          '76×60　標示物ラベル用シート　ヘッダー項目
        Public mstrHeaderNm16 As String          '55×70　標示物ラベル用シート　ヘッダー項目
        Public mstrHeaderNm17 As String          '35×32　標示物ラベル用シート　ヘッダー項目
        Public mstrHeaderNm18 As String          'Ｓ小　標示物ラベル用シート　ヘッダー項目 
        Public mstrHeaderNm19 As String          '台払 発注数(仮発注除く)台払 発注数(仮発注含む)　発注状況表　ヘッダー項目 
        Public mstrHeaderNm20 As String          '発注数　発注伝票　ヘッダー項目
        Public mstrHeaderNm21 As String          '台払　発注状況表　ヘッダー項目
        Public mstrHeaderNm22 As String          '半期　定点観測表　ヘッダー項目
        Public mstrHeaderNm23 As String          '間口　定点観測表　ヘッダー項目
        Public mstrHeaderNm24 As String          '部品コード　発注エラーリスト　ヘッダー項目
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String          'バーコードをプリント項目
        Public mstrHeaderNm27 As String          '店舗 ヒアリング結果表　ヘッダー項目
        Public mstrHeaderNm28 As String          '商品 ヒアリング結果表　ヘッダー項目
        Public mstrHeaderNm29 As String          'SS 通常発注公租金　ヘッダー項目 
        Public mstrHeaderNm30 As String          'SS ドブマー 発注数　発注状況表　ヘッダー項目
    End Structure


    ''' <summary>
    ''' Groups one record: store, staff and date keys, three classification codes, then seven
    ''' Decimal figures.
    ''' </summary>
    Public Structure UriData
        Public intTENPO As Integer
        Public lngTanto As Long
        Public intDate As Integer

        Public intDbnri As Integer
        Public intbunri As Integer
        Public intBumon As Integer

        Public decKosu As Decimal
        Public decUrkei As Decimal
        Public decNebiki As Decimal
        Public decKyaku As Decimal
        Public decArari As Decimal
        Public decYosan_Urkei As Decimal
        Public decYosan_Sori As Decimal
    End Structure

    ''' <summary>
    ''' Builds a totals row from the table's own schema: NewRow gives a detached row with each
    ''' column at its DefaultValue. The loop then adds every row's value for the nine listed
    ''' columns. Each of those columns needs a numeric default, because CDec of a DBNull throws. The
    ''' caller must add the returned row to a table if it wants it stored. An empty table returns
    ''' the defaults unchanged.
    ''' </summary>
    Public Function gFncDtbテーブル集計(ByVal dtbData As DataTable) As DataRow
        Dim drwNew As DataRow

        drwNew = dtbData.NewRow

        ' Example: with a default of 0, rows with URIAGE 100 and 250 give a total row with URIAGE
        ' 350. Columns outside these nine keep their default values.
        For i As Integer = 0 To dtbData.Rows.Count - 1
            drwNew("KOSU") = CDec(drwNew("KOSU")) + CDec(dtbData.Rows(i)("KOSU"))
            drwNew("KYAKU") = CDec(drwNew("KYAKU")) + CDec(dtbData.Rows(i)("KYAKU"))
            drwNew("KAIIN") = CDec(drwNew("KAIIN")) + CDec(dtbData.Rows(i)("KAIIN"))
            drwNew("URIAGE") = CDec(drwNew("URIAGE")) + CDec(dtbData.Rows(i)("URIAGE"))
            drwNew("HENPIN") = CDec(drwNew("HENPIN")) + CDec(dtbData.Rows(i)("HENPIN"))
            drwNew("NEBIKI") = CDec(drwNew("NEBIKI")) + CDec(dtbData.Rows(i)("NEBIKI"))
            drwNew("GENKA") = CDec(drwNew("GENKA")) + CDec(dtbData.Rows(i)("GENKA"))
            drwNew("URI_YOSAN") = CDec(drwNew("URI_YOSAN")) + CDec(dtbData.Rows(i)("URI_YOSAN"))
            drwNew("ARARI_YOSAN") = CDec(drwNew("ARARI_YOSAN")) + CDec(dtbData.Rows(i)("ARARI_YOSAN"))
        Next

        Return drwNew
    End Function

    ''' <summary>
    ''' Returns the NM value of the store row whose key equals intCd. An unknown code returns an
    ''' empty string rather than Nothing, so callers can print the result directly.
    ''' </summary>
    Public Function gFnc店舗名称取得(ByVal intCd As Integer) As String
        Dim drwTemp As DataRow
        Dim sKey(0) As Object

        gFnc店舗名称取得 = ""

        sKey(0) = intCd
        ' Rows.Find needs the table to have a primary key. The single key value is matched against
        ' that key, and Find returns Nothing when nothing matches.
        drwTemp = gFrmプリント範囲.gdtbTenpo.Rows.Find(sKey)

        If drwTemp Is Nothing Then
            Exit Function
        End If

        ' CStr on a DBNull NM would throw, so the NM column must hold a value for every row that
        ' Find returns.
        gFnc店舗名称取得 = CStr(drwTemp.Item("NM"))
    End Function

    ''' <summary>
    ''' Follows the same pattern as the store lookup, but keyed by a Long staff code against
    ''' gFrmプリント範囲.gdtbTanto. An unknown code gives an empty string.
    ''' </summary>
    Public Function gFnc担当者名称取得(ByVal lngCd As Long) As String
        Dim drwTemp As DataRow
        Dim sKey(0) As Object

        gFnc担当者名称取得 = ""
        sKey(0) = lngCd
        drwTemp = gFrmプリント範囲.gdtbTanto.Rows.Find(sKey)
        If drwTemp Is Nothing Then
            Exit Function
        End If

        gFnc担当者名称取得 = CStr(drwTemp.Item("NM"))
    End Function

End Module

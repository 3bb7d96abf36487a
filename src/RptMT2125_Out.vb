' Produces a daily sales listing per store and person through an unbound ActiveReports report.
' FetchData walks gdtb作表メイン, drops rows the option flags exclude, and for each kept row emits one
' detail record per day from gdtmDate_From to gdtmDate_To, filled from gdtb集計_日付 and gdtb集計_月間. A
' new store or person resets the day cursor and the group fields. The group footer reads its
' summary boxes back and adds remainder, total, prior-year and cumulative blocks from person-level
' tables. Ratios pass through gobj共通4Out5in and are hidden on a zero divisor, and DataInitialize
' first prints the search conditions in the page header.
Option Strict Off
Option Explicit On

Imports DataDynamics.ActiveReports

''' <summary>
''' Reads global tables, form settings and flags both when constructed and in every event, so the
''' globals must be filled before New is called and left unchanged until the report has finished.
''' mintI and the previous store/person pair are set only by their initializers and advanced by
''' FetchData, so one instance walks the main table once.
''' </summary>
Public Class RptMT2125_Out

    Inherits ActiveReport

    ''' <summary>
    ''' Index of the next gdtb作表メイン row to read. It moves forward when FetchData skips a row and
    ''' after the last day of a kept row has been emitted, so one row stays current across several
    ''' detail records.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Starts at 1, but DataInitialize sets it to 0 before the first detail is formatted, so this
    ''' initial value does not decide any row colour.
    ''' </summary>
    Private mintShadeCnt As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' Taken from gdtb作表メイン when the instance is created, not when the report runs, so the table
    ''' must already hold its rows before New; rows added afterwards are not walked. DataInitialize
    ''' also uses it as the progress bar maximum.
    ''' </summary>
    Private mintDetailMax As Integer = gdtb作表メイン.Rows.Count
    Private mintMaxPage As Integer
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean

    '前の店舗ID・担当者を記録
    Private mintTENPO As Integer = 0
    ''' <summary>
    ''' Both start at 0, so the first kept row opens a new group only when its store or its person
    ''' differs from 0. FetchData compares each kept row with this pair to decide whether to reset
    ''' the day cursor and the group fields.
    ''' </summary>
    Private mlngTANTO As Long = 0
    ''' <summary>
    ''' Day cursor for the current row: set to gdtmDate_From on each store/person change and
    ''' advanced one day per detail record; mdtmDate_To holds the end day it is compared with.
    ''' </summary>
    Private mdtmDate_Now As Date
    Private mdtmDate_To As Date

    ''' <summary>
    ''' Current main row, assigned in FetchData and read there for TENPO, TANTO and TUKI_ARI.
    ''' </summary>
    Private mRow_Main As DataRow

    ''' <summary>
    ''' Builds the section and control references at once, so the WithEvents sections are attached,
    ''' and their Handles clauses active, before any report event can fire.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    ''' <summary>
    ''' Declared WithEvents because the Detail, GrpHTENPO and GrpFTENPO sections have Format
    ''' handlers; they stay Nothing until InitializeReport assigns them from the loaded layout, and
    ''' that assignment is what attaches those handlers.
    ''' </summary>
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    ''' <summary>
    ''' Control references filled by position in InitializeReport; the names here matter only to
    ''' this code, while the layout decides which control each position holds.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private Line As DataDynamics.ActiveReports.Line
    Private Line3 As DataDynamics.ActiveReports.Line
    Private Line4 As DataDynamics.ActiveReports.Line
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private txtTANTO_NM As DataDynamics.ActiveReports.TextBox
    Private txtTANTO_CD As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_CD As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_NM As DataDynamics.ActiveReports.TextBox
    Private Line5 As DataDynamics.ActiveReports.Line
    Private Line7 As DataDynamics.ActiveReports.Line
    Private Line8 As DataDynamics.ActiveReports.Line
    Private Line9 As DataDynamics.ActiveReports.Line
    Private Line6 As DataDynamics.ActiveReports.Line
    Private txt_S_DATE As DataDynamics.ActiveReports.TextBox
    Private txtTENKI As DataDynamics.ActiveReports.TextBox
    Private txtKOSU As DataDynamics.ActiveReports.TextBox
    Private txtKYAKU As DataDynamics.ActiveReports.TextBox
    Private txtKAIIN As DataDynamics.ActiveReports.TextBox
    Private txtURIAGE As DataDynamics.ActiveReports.TextBox
    Private txtHENPIN As DataDynamics.ActiveReports.TextBox
    Private txtNEBIKI As DataDynamics.ActiveReports.TextBox
    Private txtJUN_URI As DataDynamics.ActiveReports.TextBox
    Private txtURIAGE_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtARARI_RITSU As DataDynamics.ActiveReports.TextBox
    Private txtARARI_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtARARIEKI As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    Private Line10 As DataDynamics.ActiveReports.Line
    Private txtTATEN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTATEN_KYAKU As DataDynamics.ActiveReports.TextBox
    Private txtTATEN_KAIIN As DataDynamics.ActiveReports.TextBox
    Private txtTATEN_URIAGE As DataDynamics.ActiveReports.TextBox
    Private txtTATEN_HENPIN As DataDynamics.ActiveReports.TextBox
    Private txtTATEN_NEBIKI As DataDynamics.ActiveReports.TextBox
    Private txtTATEN_JUN_URI As DataDynamics.ActiveReports.TextBox
    Private txtTATEN_URIAGE_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtTATEN_ARARI_RITSU As DataDynamics.ActiveReports.TextBox
    Private txtTATEN_ARARI_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtTATEN_ARARIEKI As DataDynamics.ActiveReports.TextBox
    Private Line11 As DataDynamics.ActiveReports.Line
    Private txtGOKEI_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtGOKEI_KYAKU As DataDynamics.ActiveReports.TextBox
    Private txtGOKEI_KAIIN As DataDynamics.ActiveReports.TextBox
    Private txtGOKEI_URIAGE As DataDynamics.ActiveReports.TextBox
    Private txtGOKEI_HENPIN As DataDynamics.ActiveReports.TextBox
    Private txtGOKEI_NEBIKI As DataDynamics.ActiveReports.TextBox
    Private txtGOKEI_JUN_URI As DataDynamics.ActiveReports.TextBox
    Private txtGOKEI_URIAGE_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtGOKEI_ARARI_RITSU As DataDynamics.ActiveReports.TextBox
    Private txtGOKEI_ARARI_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtGOKEI_ARARIEKI As DataDynamics.ActiveReports.TextBox
    Private txtKYAKU_TANKA As DataDynamics.ActiveReports.TextBox
    Private lblF2 As DataDynamics.ActiveReports.Label
    Private lblF3 As DataDynamics.ActiveReports.Label
    Private lblF4 As DataDynamics.ActiveReports.Label
    Private lblF5 As DataDynamics.ActiveReports.Label
    Private lblF6 As DataDynamics.ActiveReports.Label
    Private txtZENNEN_HI As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_KYAKU As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_KAIIN As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_URIAGE As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_HENPIN As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_NEBIKI As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_JUN_URI As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_URIAGE_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_ARARI_RITSU As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_ARARI_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_ARARIEKI As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_KYAKU As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_KAIIN As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_URIAGE As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_HENPIN As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_NEBIKI As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_JUN_URI As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_URIAGE_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_ARARI_RITSU As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_ARARI_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtRUIKEI_ARARIEKI As DataDynamics.ActiveReports.TextBox
    Private Line12 As DataDynamics.ActiveReports.Line
    Private Line13 As DataDynamics.ActiveReports.Line
    Private Line14 As DataDynamics.ActiveReports.Line
    Private Line15 As DataDynamics.ActiveReports.Line
    Private Line16 As DataDynamics.ActiveReports.Line
    Private Line17 As DataDynamics.ActiveReports.Line
    Private txtSUM_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtSUM_KYAKU As DataDynamics.ActiveReports.TextBox
    Private txtSUM_KAIIN As DataDynamics.ActiveReports.TextBox
    Private txtSUM_URIAGE As DataDynamics.ActiveReports.TextBox
    Private txtSUM_HENPIN As DataDynamics.ActiveReports.TextBox
    Private txtSUM_NEBIKI As DataDynamics.ActiveReports.TextBox
    Private txtSUM_JUN_URI As DataDynamics.ActiveReports.TextBox
    Private txtSUM_ARARIEKI As DataDynamics.ActiveReports.TextBox
    Private txtSUM_URI_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtSUM_ARARI_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtSUM_GENKA As DataDynamics.ActiveReports.TextBox
    Private txtSUM_URIAGE_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private txtSUM_ARARI_RITSU As DataDynamics.ActiveReports.TextBox
    Private txtSUM_ARARI_YOSANHI As DataDynamics.ActiveReports.TextBox
    Private lblF1 As DataDynamics.ActiveReports.Label

    ''' <summary>
    ''' Loads the layout and then binds every section and control field by section name and control
    ''' index. The index lists mirror the control order stored in the layout, so inserting, deleting
    ''' or reordering controls in the designer shifts these positions: a type mismatch makes CType
    ''' throw, and a same-type shift silently binds the wrong control.
    ''' </summary>
    Public Sub InitializeReport()
        ' Loads the layout from a resource located relative to this class's type under this exact
        ' name, so renaming the layout file or its namespace prefix requires this string to change
        ' too.
        Me.LoadLayout(Me.GetType, "MT2125.RptMT2125_Out.rpx")
        ' Sections are taken by name, so each name here must match a section name saved in the
        ' layout, and CType throws if the name lands on a section of another kind.
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHTENPO = CType(Me.Sections("GrpHTENPO"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFTENPO = CType(Me.Sections("GrpFTENPO"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Page header controls 0 to 57 hold the heading boxes, the page numbering, the ten
        ' condition slots that Sub検索条件設定 fills, and lbl11 to lbl13 that sub検索条件設定処理 sets.
        Me.txtHead = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.Label1 = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.Label)
        Me.txtPage = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.PageHeader.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.PageHeader.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.PageHeader.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.PageHeader.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.PageHeader.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.PageHeader.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.PageHeader.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.PageHeader.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.PageHeader.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.PageHeader.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.PageHeader.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.PageHeader.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.PageHeader.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.PageHeader.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.PageHeader.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.PageHeader.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.PageHeader.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.PageHeader.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.PageHeader.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.PageHeader.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.PageHeader.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.PageHeader.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.PageHeader.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.PageHeader.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.PageHeader.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.PageHeader.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.PageHeader.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.PageHeader.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.PageHeader.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.PageHeader.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.PageHeader.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.PageHeader.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.PageHeader.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.PageHeader.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.PageHeader.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.PageHeader.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.PageHeader.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.PageHeader.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.PageHeader.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.PageHeader.Controls(51), DataDynamics.ActiveReports.Label)
        Me.Line = CType(Me.PageHeader.Controls(52), DataDynamics.ActiveReports.Line)
        Me.Line3 = CType(Me.PageHeader.Controls(53), DataDynamics.ActiveReports.Line)
        Me.Line4 = CType(Me.PageHeader.Controls(54), DataDynamics.ActiveReports.Line)
        Me.lbl11 = CType(Me.PageHeader.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl12 = CType(Me.PageHeader.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lbl13 = CType(Me.PageHeader.Controls(57), DataDynamics.ActiveReports.Label)
        ' Group header controls 0 to 24: lblH1 to lblH15, whose text comes from gudt帳票ヘッダー項目Data,
        ' and the store and person code and name boxes that Detail_Format and GrpFTENPO_Format
        ' read back.
        Me.lblH5 = CType(Me.GrpHTENPO.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblH1 = CType(Me.GrpHTENPO.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblH2 = CType(Me.GrpHTENPO.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblH3 = CType(Me.GrpHTENPO.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(Me.GrpHTENPO.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(Me.GrpHTENPO.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.GrpHTENPO.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.GrpHTENPO.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(Me.GrpHTENPO.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblH9 = CType(Me.GrpHTENPO.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblH8 = CType(Me.GrpHTENPO.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblH7 = CType(Me.GrpHTENPO.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(Me.GrpHTENPO.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(Me.GrpHTENPO.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(Me.GrpHTENPO.Controls(14), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.GrpHTENPO.Controls(15), DataDynamics.ActiveReports.Line)
        Me.txtTANTO_NM = CType(Me.GrpHTENPO.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.txtTANTO_CD = CType(Me.GrpHTENPO.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_CD = CType(Me.GrpHTENPO.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_NM = CType(Me.GrpHTENPO.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.Line5 = CType(Me.GrpHTENPO.Controls(20), DataDynamics.ActiveReports.Line)
        Me.Line7 = CType(Me.GrpHTENPO.Controls(21), DataDynamics.ActiveReports.Line)
        Me.Line8 = CType(Me.GrpHTENPO.Controls(22), DataDynamics.ActiveReports.Line)
        Me.Line9 = CType(Me.GrpHTENPO.Controls(23), DataDynamics.ActiveReports.Line)
        Me.Line6 = CType(Me.GrpHTENPO.Controls(24), DataDynamics.ActiveReports.Line)
        ' Detail controls 0 to 14; the three ratio boxes among them are the ones subデータ項目セット shows
        ' or hides for each record.
        Me.txt_S_DATE = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTENKI = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtKYAKU = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtKAIIN = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtURIAGE = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtHENPIN = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtNEBIKI = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtJUN_URI = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtURIAGE_YOSANHI = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtARARI_RITSU = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtARARI_YOSANHI = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtARARIEKI = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.Line2 = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.Line)
        Me.Line10 = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Line)
        ' Footer controls 0 to 72: the TATEN, GOKEI, ZENNEN and RUIKEI rows written by
        ' GrpFTENPO_Format, the captions lblF1 to lblF6, and the txtSUM boxes it reads as the
        ' group's own figures.
        Me.txtTATEN_KOSU = CType(Me.GrpFTENPO.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTATEN_KYAKU = CType(Me.GrpFTENPO.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTATEN_KAIIN = CType(Me.GrpFTENPO.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTATEN_URIAGE = CType(Me.GrpFTENPO.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTATEN_HENPIN = CType(Me.GrpFTENPO.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTATEN_NEBIKI = CType(Me.GrpFTENPO.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTATEN_JUN_URI = CType(Me.GrpFTENPO.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTATEN_URIAGE_YOSANHI = CType(Me.GrpFTENPO.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTATEN_ARARI_RITSU = CType(Me.GrpFTENPO.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTATEN_ARARI_YOSANHI = CType(Me.GrpFTENPO.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtTATEN_ARARIEKI = CType(Me.GrpFTENPO.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.Line11 = CType(Me.GrpFTENPO.Controls(11), DataDynamics.ActiveReports.Line)
        Me.txtGOKEI_KOSU = CType(Me.GrpFTENPO.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtGOKEI_KYAKU = CType(Me.GrpFTENPO.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtGOKEI_KAIIN = CType(Me.GrpFTENPO.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.txtGOKEI_URIAGE = CType(Me.GrpFTENPO.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.txtGOKEI_HENPIN = CType(Me.GrpFTENPO.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.txtGOKEI_NEBIKI = CType(Me.GrpFTENPO.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.txtGOKEI_JUN_URI = CType(Me.GrpFTENPO.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.txtGOKEI_URIAGE_YOSANHI = CType(Me.GrpFTENPO.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.txtGOKEI_ARARI_RITSU = CType(Me.GrpFTENPO.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.txtGOKEI_ARARI_YOSANHI = CType(Me.GrpFTENPO.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.txtGOKEI_ARARIEKI = CType(Me.GrpFTENPO.Controls(22), DataDynamics.ActiveReports.TextBox)
        Me.txtKYAKU_TANKA = CType(Me.GrpFTENPO.Controls(23), DataDynamics.ActiveReports.TextBox)
        Me.lblF2 = CType(Me.GrpFTENPO.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lblF3 = CType(Me.GrpFTENPO.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lblF4 = CType(Me.GrpFTENPO.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lblF5 = CType(Me.GrpFTENPO.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lblF6 = CType(Me.GrpFTENPO.Controls(28), DataDynamics.ActiveReports.Label)
        Me.txtZENNEN_HI = CType(Me.GrpFTENPO.Controls(29), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_KOSU = CType(Me.GrpFTENPO.Controls(30), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_KYAKU = CType(Me.GrpFTENPO.Controls(31), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_KAIIN = CType(Me.GrpFTENPO.Controls(32), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_URIAGE = CType(Me.GrpFTENPO.Controls(33), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_HENPIN = CType(Me.GrpFTENPO.Controls(34), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_NEBIKI = CType(Me.GrpFTENPO.Controls(35), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_JUN_URI = CType(Me.GrpFTENPO.Controls(36), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_URIAGE_YOSANHI = CType(Me.GrpFTENPO.Controls(37), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_ARARI_RITSU = CType(Me.GrpFTENPO.Controls(38), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_ARARI_YOSANHI = CType(Me.GrpFTENPO.Controls(39), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_ARARIEKI = CType(Me.GrpFTENPO.Controls(40), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_KOSU = CType(Me.GrpFTENPO.Controls(41), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_KYAKU = CType(Me.GrpFTENPO.Controls(42), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_KAIIN = CType(Me.GrpFTENPO.Controls(43), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_URIAGE = CType(Me.GrpFTENPO.Controls(44), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_HENPIN = CType(Me.GrpFTENPO.Controls(45), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_NEBIKI = CType(Me.GrpFTENPO.Controls(46), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_JUN_URI = CType(Me.GrpFTENPO.Controls(47), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_URIAGE_YOSANHI = CType(Me.GrpFTENPO.Controls(48), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_ARARI_RITSU = CType(Me.GrpFTENPO.Controls(49), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_ARARI_YOSANHI = CType(Me.GrpFTENPO.Controls(50), DataDynamics.ActiveReports.TextBox)
        Me.txtRUIKEI_ARARIEKI = CType(Me.GrpFTENPO.Controls(51), DataDynamics.ActiveReports.TextBox)
        Me.Line12 = CType(Me.GrpFTENPO.Controls(52), DataDynamics.ActiveReports.Line)
        Me.Line13 = CType(Me.GrpFTENPO.Controls(53), DataDynamics.ActiveReports.Line)
        Me.Line14 = CType(Me.GrpFTENPO.Controls(54), DataDynamics.ActiveReports.Line)
        Me.Line15 = CType(Me.GrpFTENPO.Controls(55), DataDynamics.ActiveReports.Line)
        Me.Line16 = CType(Me.GrpFTENPO.Controls(56), DataDynamics.ActiveReports.Line)
        Me.Line17 = CType(Me.GrpFTENPO.Controls(57), DataDynamics.ActiveReports.Line)
        Me.txtSUM_KOSU = CType(Me.GrpFTENPO.Controls(58), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_KYAKU = CType(Me.GrpFTENPO.Controls(59), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_KAIIN = CType(Me.GrpFTENPO.Controls(60), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_URIAGE = CType(Me.GrpFTENPO.Controls(61), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_HENPIN = CType(Me.GrpFTENPO.Controls(62), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_NEBIKI = CType(Me.GrpFTENPO.Controls(63), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_JUN_URI = CType(Me.GrpFTENPO.Controls(64), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_ARARIEKI = CType(Me.GrpFTENPO.Controls(65), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_URI_YOSAN = CType(Me.GrpFTENPO.Controls(66), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_ARARI_YOSAN = CType(Me.GrpFTENPO.Controls(67), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_GENKA = CType(Me.GrpFTENPO.Controls(68), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_URIAGE_YOSANHI = CType(Me.GrpFTENPO.Controls(69), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_ARARI_RITSU = CType(Me.GrpFTENPO.Controls(70), DataDynamics.ActiveReports.TextBox)
        Me.txtSUM_ARARI_YOSANHI = CType(Me.GrpFTENPO.Controls(71), DataDynamics.ActiveReports.TextBox)
        Me.lblF1 = CType(Me.GrpFTENPO.Controls(72), DataDynamics.ActiveReports.Label)
    End Sub

    ''' <summary>
    ''' Runs before the first FetchData: adjusts page numbering, fills the condition labels,
    ''' declares the unbound fields and sets the values that stay the same on every record.
    ''' </summary>
    Private Sub RptMT2125_Out_DataInitialize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.DataInitialize

        ' With gintIniTotalPage 1 the separate page number and its label are hidden, Label6 is
        ' moved, and txtTotalPage is switched to a running summary over the whole report.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66F
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If
        ' Condition and header labels are set here, before any section is formatted, so every page
        ' header prints the same text.
        Call sub検索条件設定処理()
        ' Forces the footer visible at the start of each run, whatever the layout sets.
        GrpFTENPO.Visible = True

        ' Declares every field the report writes; FetchData and subデータ項目セット address them by these
        ' exact names, so adding a printed value means adding its name here as well.
        With Me.Fields
            .Add("PGMID")
            .Add("VER")
            .Add("SEQ")
            .Add("DATE")
            .Add("TITLE")
            .Add("TENPO_TANTO_KEY")
            .Add("TENPO_CD")
            .Add("TENPO_NM")
            .Add("TANTO_CD")
            .Add("TANTO_NM")
            .Add("S_DATE")
            .Add("TENKI")
            .Add("KOSU")
            .Add("KYAKU")
            .Add("KAIIN")
            .Add("URIAGE")
            .Add("HENPIN")
            .Add("NEBIKI")
            .Add("JUN_URI")
            .Add("URI_YOSAN")
            .Add("URIAGE_YOSANHI")
            .Add("GENKA")
            .Add("ARARIEKI")
            .Add("ARARI_RITSU")
            .Add("ARARI_YOSAN")
            .Add("ARARI_YOSANHI")
        End With

        ' Resets the shading counter so the first detail row of the report is shaded, matching the
        ' reset at each group footer.
        mintShadeCnt = 0

        mintPage = 0
        mintGyo = 0

        mbln1LinePrint = True

        '印字項目の設定
        Me.Fields("PGMID").Value = gstrPGMID
        ' These header fields are set once here and FetchData does not write them, so every record
        ' shares one program id, version, sequence, print time and title.
        Me.Fields("VER").Value = gstrVER
        ' Formats mintPrintSEQ_999 with no grouping and at least one digit, so 42 prints as 42 and
        ' 0 as 0.
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now is read once, so every page shows the moment the report started rather than when
        ' that page was formatted; the Japanese prefix is literal text inside the format string.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        ' Removes every half-width space from the title; full-width spaces stay, because Space(1)
        ' yields a single half-width space.
        Me.Fields("TITLE").Value = Replace(gHeaderTitle, Space(1), "") 'CRバグ対応

        ' Element 0 is the progress maximum, the total number of main rows; FetchData writes the
        ' count of rows passed so far into element 1.
        gcntFP.mcntFPintPbar(0) = mintDetailMax
    End Sub

    ''' <summary>
    ''' Returns one detail record per call. It first skips main rows excluded by the flags, then, on
    ''' a new store/person, resets the day cursor and sets the group fields, and finally fills the
    ''' figures for the cursor's day and moves the cursor on. A row is consumed only after its last
    ''' day, so a range of N days produces N calls for the same row.
    ''' </summary>
    Private Sub RptMT2125_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData

        Dim intTENPO As Integer
        Dim lngTANTO As Long
        Dim rowFind集計_日付 As DataRow
        Dim rowFind集計_月間 As DataRow
        ' Two-element key for the date table lookup; it is resized to three elements for the
        ' monthly lookup further down.
        Dim objKEY(1) As Object

        ' An empty table gives mintDetailMax 0 and ends the data on the first call, so no detail
        ' records are printed.
        If mintI > mintDetailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        ' Skips rows until one should print. Each skip advances mintI and the progress display, so
        ' a long run of excluded rows is passed inside a single call.
        Do

            ' Needed inside the loop as well: skipping can carry mintI past the last row, and then
            ' the report ends without a record from this call.
            If mintI > mintDetailMax - 1 Then
                eArgs.EOF = True
                Exit Sub
            End If

            ' Both keys are read before any test, so every row, kept or skipped, needs TENPO and
            ' TANTO values.
            mRow_Main = gdtb作表メイン.Rows(mintI)
            ' Option Strict Off lets the column values convert to Integer and Long implicitly; a
            ' value that cannot convert throws here.
            intTENPO = mRow_Main.Item("TENPO")
            lngTANTO = mRow_Main.Item("TANTO")

            '店舗品種計.チェック有りの明細
            If Not gblnItemTenpo And (intTENPO <> C_全店合計キー _
                                Or lngTANTO <> 0) Then
                ' First skip case: with gblnItemTenpo off, every row except the all-store total
                ' row (store C_全店合計キー with person 0) is dropped; with it on, those rows fall
                ' through to the next tests.
                mintI = mintI + 1
                gcntFP.mcntFPintPbar(1) = mintI
                gcntFP.cntsubFP_Disp(6)
            ElseIf gblnZeroOff And (intTENPO <> C_全店合計キー _
                                Or lngTANTO <> 0) _
                                And Not CBool(mRow_Main.Item("TUKI_ARI")) Then
                ' Second skip case: with gblnZeroOff on, a non-total row whose TUKI_ARI is false
                ' is dropped. VB's And does not short-circuit, so TUKI_ARI goes through CBool for
                ' every row reaching this test, even when gblnZeroOff is off.
                mintI = mintI + 1
                gcntFP.mcntFPintPbar(1) = mintI
                gcntFP.cntsubFP_Disp(6)
            ElseIf Not gblnAllTenpo And intTENPO = C_全店合計キー _
                                And lngTANTO = 0 Then
                ' Third skip case: with gblnAllTenpo off, the all-store total row itself is
                ' dropped. Example: gblnItemTenpo on, gblnZeroOff off and gblnAllTenpo off prints
                ' every store/person row and no total row.
                mintI = mintI + 1
                gcntFP.mcntFPintPbar(1) = mintI
                gcntFP.cntsubFP_Disp(6)
            Else

                ' Reaching Else means none of the three cases applies, so the row is kept and
                ' mintI still points at it.
                Exit Do

            End If

        Loop

        ' A change in either key starts a new group, so two consecutive rows with the same store
        ' and person share the group fields set for the first of them.
        If intTENPO <> mintTENPO _
            Or lngTANTO <> mlngTANTO Then

            'テンポ・担当
            Fields("TENPO_TANTO_KEY").Value = Format(intTENPO, "00000") & Format(lngTANTO, "00000")
            ' TENPO_TANTO_KEY above pads both codes to five digits, so store 12 with person 345
            ' gives 0001200345, and codes of up to five digits give each pair a distinct
            ' fixed-width value. The pair is stored here so the next call can tell whether the
            ' group changed.
            mintTENPO = intTENPO
            mlngTANTO = lngTANTO
            ' The all-store total row gets a blank code and a fixed name; GrpFTENPO_Format treats
            ' a blank TENPO_CD as the total row, so this blank is what links the two.
            If intTENPO <> C_全店合計キー Then
                ' Format "####0" prints the code without separators, so GrpFTENPO_Format can
                ' convert the text back to a number.
                Fields("TENPO_CD").Value = Format(intTENPO, "####0")
                Fields("TENPO_NM").Value = gFnc店舗名称取得(intTENPO)
            Else
                Fields("TENPO_CD").Value = ""
                Fields("TENPO_NM").Value = "店舗合計"
            End If
            ' The person code and name are blanked for the total row whatever its person value;
            ' otherwise the name comes from gFnc担当者名称取得 with surrounding spaces trimmed.
            If intTENPO = C_全店合計キー Then
                Fields("TANTO_CD").Value = ""
                Fields("TANTO_NM").Value = ""
            Else
                Fields("TANTO_CD").Value = Format(lngTANTO, "####0")
                Fields("TANTO_NM").Value = gFnc担当者名称取得(lngTANTO).Trim
            End If

            ' Restarts the day range for the new group, so each store/person prints every day from
            ' gdtmDate_From through gdtmDate_To.
            mdtmDate_Now = gdtmDate_From
            mdtmDate_To = gdtmDate_To
        End If

        ' Weekday and weather are looked up by store and day only, so every person of a store
        ' shows the same values; Rows.Find matches the key values against the table's primary key
        ' columns in order.
        objKEY(0) = intTENPO
        objKEY(1) = mdtmDate_Now
        rowFind集計_日付 = gdtb集計_日付.Rows.Find(objKEY)
        ' A missing day row leaves the date and weather blank, but the record is still emitted
        ' with its figures.
        If rowFind集計_日付 Is Nothing Then
            Fields("S_DATE").Value = ""
            Fields("TENKI").Value = ""
        Else
            ' Prints month/day followed by the YOUBI value in parentheses, for example 04/05 and
            ' then the weekday text from the row.
            Fields("S_DATE").Value = Format(mdtmDate_Now, "MM/dd") & " (" & rowFind集計_日付("YOUBI") & ")"
            Fields("TENKI").Value = rowFind集計_日付("TENKOU")
        End If

        ' ReDim without Preserve discards the two old values and gives three slots for the store,
        ' person and day key of the monthly table.
        ReDim objKEY(2)
        objKEY(0) = intTENPO
        objKEY(1) = lngTANTO
        objKEY(2) = mdtmDate_Now
        ' Figures for this store, person and day.
        rowFind集計_月間 = gdtb集計_月間.Rows.Find(objKEY)
        If rowFind集計_月間 Is Nothing Then
            ' With no matching row a detached new row is used; it is not added to the table, and
            ' its columns hold the table's default values, which subデータ項目セット converts with CDec.
            rowFind集計_月間 = gdtb集計_月間.NewRow
        End If

        Call subデータ項目セット(rowFind集計_月間)

        ' Moves to the next day after the record is filled, so the comparison below sees the day
        ' the next call would print.
        mdtmDate_Now = mdtmDate_Now.AddDays(1)

        ' Once past the end day the row is finished and mintI moves on. Example: From the 1st and
        ' To the 3rd gives records for the 1st, 2nd and 3rd; after the 3rd the cursor is the 4th,
        ' so the next call reads the next row.
        If mdtmDate_Now > mdtmDate_To Then
            mintI = mintI + 1
            gcntFP.mcntFPintPbar(1) = mintI
            gcntFP.cntsubFP_Disp(6)
        End If

        ' Each call that gets here yields exactly one detail record.
        eArgs.EOF = False

    End Sub

    ''' <summary>
    ''' Copies one monthly row into the detail fields and derives net sales, gross profit and three
    ''' ratios. Each ratio box's visibility is set on both branches because the same box is reused
    ''' for every detail record; setting it on one side only would carry a hidden or shown state
    ''' into later days.
    ''' </summary>
    Private Sub subデータ項目セット(ByVal rowFind As System.Data.DataRow)

        Dim decURIAGENET As Decimal = 0        '売上計
        Dim decARARIEKI As Decimal = 0         '粗利益
        Dim decDATA As Decimal = 0           'データ一時格納

        Fields("KOSU").Value = rowFind("KOSU")        '項目.個数
        Fields("KYAKU").Value = rowFind("KYAKU")        '項目.客数
        Fields("KAIIN").Value = rowFind("KAIIN")        '項目.会員数
        Fields("URIAGE").Value = rowFind("URIAGE")       '項目.売上
        Fields("HENPIN").Value = rowFind("HENPIN")       '項目.返品
        Fields("NEBIKI").Value = rowFind("NEBIKI")       '項目.値引
        ' Net sales subtract returns only; NEBIKI is printed but not deducted. Example: URIAGE
        ' 10000 and HENPIN 500 give 9500.
        decURIAGENET = CDec(rowFind("URIAGE")) - CDec(rowFind("HENPIN"))
        Fields("JUN_URI").Value = decURIAGENET

        Fields("URI_YOSAN").Value = CDec(rowFind("URI_YOSAN")) '項目.売上予算

        ' A zero budget would divide by zero, so the ratio is stored as 0 and its box hidden.
        If CDec(rowFind("URI_YOSAN")) = 0 Then
            Fields("URIAGE_YOSANHI").Value = 0
            txtURIAGE_YOSANHI.Visible = False
        Else
            ' Example: net 9500 against a budget of 8000 gives 9500*100/8000 = 118.75, which is
            ' handed to gobj共通4Out5in with the type and digit settings below, and its mdecOutData
            ' becomes the printed value.
            decDATA = decURIAGENET * 100 / CDec(rowFind("URI_YOSAN"))
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                Fields("URIAGE_YOSANHI").Value = .mdecOutData       '項目.売上予算比
            End With
            txtURIAGE_YOSANHI.Visible = True
        End If

        Fields("GENKA").Value = CDec(rowFind("GENKA"))        '項目.原価
        ' Gross profit is net sales minus cost. Example: 9500 minus GENKA 7000 gives 2500.
        decARARIEKI = decURIAGENET - CDec(rowFind("GENKA"))
        Fields("ARARIEKI").Value = decARARIEKI    '項目.粗利益

        ' Margin is taken on net sales, so zero net sales hides the margin box.
        If decURIAGENET = 0 Then
            Fields("ARARI_RITSU").Value = 0
            txtARARI_RITSU.Visible = False
        Else
            ' Example: 2500*100/9500 is about 26.3158 before gobj共通4Out5in processes it with one
            ' decimal digit requested.
            decDATA = decARARIEKI * 100 / decURIAGENET
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                Fields("ARARI_RITSU").Value = .mdecOutData       '項目.粗利率
            End With
            txtARARI_RITSU.Visible = True
        End If

        ' The profit budget ratio below divides the same gross profit by this budget.
        Fields("ARARI_YOSAN").Value = CDec(rowFind("ARARI_YOSAN")) '項目.粗利予算

        ' Example: profit 2500 against ARARI_YOSAN 2000 gives 125; a zero budget stores 0 and
        ' hides the box.
        If CDec(rowFind("ARARI_YOSAN")) = 0 Then
            Fields("ARARI_YOSANHI").Value = 0
            txtARARI_YOSANHI.Visible = False
        Else
            decDATA = decARARIEKI * 100 / CDec(rowFind("ARARI_YOSAN"))
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                Fields("ARARI_YOSANHI").Value = .mdecOutData       '項目.粗利予算比
            End With
            txtARARI_YOSANHI.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Runs for each detail record: adds a navigation bookmark and alternates the background
    ''' colour.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As EventArgs) Handles Detail.Format
        ' The bookmark text is built from the group header's code and name boxes, which hold the
        ' current group's values at this point; the backslash splits it into a store level and a
        ' person level beneath it.
        Detail.AddBookmark("(店舗：" & txtTENPO_CD.Text & ")" & txtTENPO_NM.Text _
                            & "\" & "(担当者：" & txtTANTO_CD.Text & ")" & txtTANTO_NM.Text)

        ' Even counts are shaded. mintShadeCnt is set to 0 in DataInitialize and after each group
        ' footer, so every group starts with a shaded row.
        If mintShadeCnt Mod 2 = 0 Then
            ' Example: counts 0, 1, 2 give shaded, plain, shaded; Color.Empty clears the fill that
            ' the previous row may have set.
            Detail.BackColor = Color.Gainsboro
        Else
            Detail.BackColor = Color.Empty
        End If
        mintShadeCnt = mintShadeCnt + 1

    End Sub

    ''' <summary>
    ''' Runs for each store/person footer. It first computes the group's three ratios from its
    ''' txtSUM boxes, then prints four blocks from person-level tables: the person's monthly figures
    ''' minus this group's figures (TATEN), the monthly figures themselves with a customer unit
    ''' price (GOKEI), the prior year with a year-on-year ratio (ZENNEN), and the cumulative figures
    ''' (RUIKEI). It ends by resetting the shade counter for the next group.
    ''' </summary>
    Private Sub GrpFTENPO_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTENPO.Format

        Dim intTENPO As Integer = 0
        Dim lngTANTO As Long = 0
        Dim decKOSU As Decimal = 0
        Dim decKYAKU As Decimal = 0
        Dim decKAIIN As Decimal = 0
        Dim decURIAGE As Decimal = 0
        Dim decHENPIN As Decimal = 0
        Dim decNEBIKI As Decimal = 0
        Dim decURIAGE_NET As Decimal = 0
        Dim decGENKA As Decimal = 0
        Dim decARARIEKI As Decimal = 0
        Dim decURI_YOSAN As Decimal = 0
        Dim decARARI_YOSAN As Decimal = 0
        Dim decZENNEN As Decimal
        Dim decDATA As Decimal
        Dim rowFind As DataRow
        Dim objKEY() As Object

        ' A blank store code is how FetchData marks the total row, so the footer maps it back to
        ' C_全店合計キー with person 0 and uses table-wide rows below.
        If Trim(txtTENPO_CD.Text) = "" _
            Then
            intTENPO = C_全店合計キー
            lngTANTO = 0
        Else
            ' Option Strict Off converts the code text to numbers implicitly; FetchData fills the
            ' person code box for every non-total group, so it is not blank here.
            intTENPO = txtTENPO_CD.Text
            lngTANTO = txtTANTO_CD.Text
        End If

        ' The footer's own ratios are rebuilt from the text already in the txtSUM boxes, parsed
        ' with CDec, so those boxes must hold numeric text when the footer formats.
        decURI_YOSAN = CDec(txtSUM_URI_YOSAN.Text)      '３行目・売上予算
        decURIAGE_NET = CDec(txtSUM_JUN_URI.Text)        '2行目・売上計（純売上）

        ' Unlike the detail fields, only the text of a visible ratio is set; a hidden box keeps
        ' its previous text but is not shown.
        If decURI_YOSAN = 0 Then
            txtSUM_URIAGE_YOSANHI.Visible = False
        Else
            decDATA = decURIAGE_NET * 100 / decURI_YOSAN
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                ' The format keeps one decimal and adds a literal percent sign, so 118.8 prints as
                ' 118.8%.
                txtSUM_URIAGE_YOSANHI.Text = Format(.mdecOutData, "########0.0\%")       '項目.売上予算比
            End With
            txtSUM_URIAGE_YOSANHI.Visible = True
        End If

        ' Gross profit for the group is read from its txtSUM box rather than recomputed from net
        ' sales and cost.
        decARARIEKI = CDec(txtSUM_ARARIEKI.Text)        '粗利益

        If decURIAGE_NET = 0 Then
            txtSUM_ARARI_RITSU.Visible = False
        Else
            decDATA = decARARIEKI * 100 / decURIAGE_NET
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtSUM_ARARI_RITSU.Text = Format(.mdecOutData, "########0.0\%")        '粗利率
            End With
            txtSUM_ARARI_RITSU.Visible = True
        End If

        ' The group's profit budget ratio divides that profit by the txtSUM profit budget; a zero
        ' budget hides it.
        decARARI_YOSAN = CDec(txtSUM_ARARI_YOSAN.Text)      '４行目・粗利予算

        If decARARI_YOSAN = 0 Then
            txtSUM_ARARI_YOSANHI.Visible = False
        Else
            decDATA = decARARIEKI * 100 / decARARI_YOSAN
            With gobj共通4Out5in
                .mdecInData = decDATA
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtSUM_ARARI_YOSANHI.Text = Format(.mdecOutData, "########0.0\%")       '粗利予算比
            End With
            txtSUM_ARARI_YOSANHI.Visible = True
        End If
        '------------------------------------------------------------------------------------------------------
        If intTENPO <> C_全店合計キー Then
            ' For a store group the monthly person table is searched by person alone, so the row
            ' is not tied to the store; a person with no row gets a detached row holding column
            ' defaults.
            ReDim objKEY(0)
            objKEY(0) = lngTANTO
            rowFind = gdtb集計_担当_月間.Rows.Find(objKEY)
            If rowFind Is Nothing Then
                rowFind = gdtb集計_担当_月間.NewRow
            End If
        Else
            'テンポtotalは当年はdtb集計を参照する
            rowFind = gFncDtbテーブル集計(gdtb集計_担当_月間)
        End If

        ' Each remainder is the person-level value minus this group's value. Example: a person row
        ' with URIAGE 50000 and a group txtSUM_URIAGE of 30000 prints 20000.
        decKOSU = CDec(rowFind("KOSU")) - CDec(txtSUM_KOSU.Text)      '個数
        txtTATEN_KOSU.Text = Format(decKOSU, "###,###,##0")     '個数

        decKYAKU = CDec(rowFind("KYAKU")) - CDec(txtSUM_KYAKU.Text)   '客数
        txtTATEN_KYAKU.Text = Format(decKYAKU, "###,###,##0")   '客数

        decKAIIN = CDec(rowFind("KAIIN")) - CDec(txtSUM_KAIIN.Text)   '会員数
        txtTATEN_KAIIN.Text = Format(decKAIIN, "###,###,##0")   '会員数

        decURIAGE = CDec(rowFind("URIAGE")) - CDec(txtSUM_URIAGE.Text)    '売上
        txtTATEN_URIAGE.Text = Format(decURIAGE, "###,###,##0") '売上

        decHENPIN = CDec(rowFind("HENPIN")) - CDec(txtSUM_HENPIN.Text)    '返品
        txtTATEN_HENPIN.Text = Format(decHENPIN, "###,###,##0") '返品

        decNEBIKI = CDec(rowFind("NEBIKI")) - CDec(txtSUM_NEBIKI.Text)    '値引
        txtTATEN_NEBIKI.Text = Format(decNEBIKI, "###,###,##0") '値引

        ' Net sales in this block are rebuilt from the sales and returns remainders; the ratios
        ' and profit below are then derived from these remainders in the same way as in the
        ' detail.
        decURIAGE_NET = decURIAGE - decHENPIN       '純売上
        txtTATEN_JUN_URI.Text = Format(decURIAGE_NET, "###,###,##0")    '純売上

        ' The budget remainder is the person budget minus the group budget; a zero remainder hides
        ' the ratio.
        decURI_YOSAN = CDec(rowFind("URI_YOSAN")) - CDec(txtSUM_URI_YOSAN.Text)   '売上予算
        If decURI_YOSAN = 0 Then
            txtTATEN_URIAGE_YOSANHI.Visible = False
        Else
            decDATA = decURIAGE_NET * 100 / decURI_YOSAN
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtTATEN_URIAGE_YOSANHI.Text = Format(.mdecOutData, "########0.0\%")       '項目.売上予算比
            End With
            txtTATEN_URIAGE_YOSANHI.Visible = True
        End If


        ' The cost remainder feeds the remainder profit. Example: a net remainder of 19000 and a
        ' cost remainder of 14000 give 5000.
        decGENKA = CDec(rowFind("GENKA")) - CDec(txtSUM_GENKA.Text)       '原価
        decARARIEKI = decURIAGE_NET - decGENKA      '粗利益
        txtTATEN_ARARIEKI.Text = Format(decARARIEKI, "###,###,##0") '粗利益

        If decURIAGE_NET = 0 Then
            txtTATEN_ARARI_RITSU.Visible = False
        Else
            decDATA = decARARIEKI * 100 / decURIAGE_NET
            With gobj共通4Out5in
                .mdecInData = decDATA
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtTATEN_ARARI_RITSU.Text = Format(.mdecOutData, "########0.0\%")   '粗利率
            End With
            txtTATEN_ARARI_RITSU.Visible = True
        End If


        ' The profit budget remainder is found the same way, and its ratio uses the remainder
        ' profit just computed.
        decARARI_YOSAN = CDec(rowFind("ARARI_YOSAN")) - CDec(txtSUM_ARARI_YOSAN.Text) '粗利予算
        If decARARI_YOSAN = 0 Then
            txtTATEN_ARARI_YOSANHI.Visible = False
        Else
            decDATA = decARARIEKI * 100 / decARARI_YOSAN
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtTATEN_ARARI_YOSANHI.Text = Format(.mdecOutData, "########0.0\%")  '粗利予算比
            End With
            txtTATEN_ARARI_YOSANHI.Visible = True
        End If
        '----------------------------------------------------------------------------------------------------
        If intTENPO <> C_全店合計キー Then
            ' Looks up the same person-level monthly row again; this block prints its values as
            ' they are, without subtracting the group.
            ReDim objKEY(0)
            objKEY(0) = lngTANTO
            rowFind = gdtb集計_担当_月間.Rows.Find(objKEY)
            If rowFind Is Nothing Then
                rowFind = gdtb集計_担当_月間.NewRow
            End If
        Else
            'テンポtotalは当年はdtb集計を参照する
            rowFind = gFncDtbテーブル集計(gdtb集計_担当_月間)
        End If

        ' The Decimal locals take the row values by implicit conversion under Option Strict Off.
        decKOSU = rowFind("KOSU")           '個数
        decKYAKU = rowFind("KYAKU")         '客数
        decKAIIN = rowFind("KAIIN")         '会員数
        decURIAGE = rowFind("URIAGE")       '売上
        decHENPIN = rowFind("HENPIN")       '返品
        decNEBIKI = rowFind("NEBIKI")       '値引
        decURIAGE_NET = decURIAGE - decHENPIN   '純売上
        decGENKA = rowFind("GENKA")             '原価
        decARARIEKI = decURIAGE_NET - decGENKA  '粗利益
        decURI_YOSAN = rowFind("URI_YOSAN")     '売上予算
        decARARI_YOSAN = rowFind("ARARI_YOSAN") '粗利予算

        txtGOKEI_KOSU.Text = Format(decKOSU, "###,###,##0") '個数
        txtGOKEI_KYAKU.Text = Format(decKYAKU, "###,###,##0") '客数
        txtGOKEI_KAIIN.Text = Format(decKAIIN, "###,###,##0")   '会員数
        txtGOKEI_URIAGE.Text = Format(decURIAGE, "###,###,##0") '売上
        txtGOKEI_HENPIN.Text = Format(decHENPIN, "###,###,##0") '返品
        txtGOKEI_NEBIKI.Text = Format(decNEBIKI, "###,###,##0") '値引
        txtGOKEI_JUN_URI.Text = Format(decURIAGE_NET, "###,###,##0") '純売上
        ' The ratios here follow the same zero rules as the detail: budget, net sales and profit
        ' budget divisors of zero hide their boxes.
        If decURI_YOSAN = 0 Then
            txtGOKEI_URIAGE_YOSANHI.Visible = False
        Else
            decDATA = decURIAGE_NET * 100 / decURI_YOSAN
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtGOKEI_URIAGE_YOSANHI.Text = Format(.mdecOutData, "########0.0\%")       '項目.売上予算比
            End With
            txtGOKEI_URIAGE_YOSANHI.Visible = True
        End If

        txtGOKEI_ARARIEKI.Text = Format(decARARIEKI, "###,###,##0")     '粗利益

        ''粗利率
        If decURIAGE_NET = 0 Then
            txtGOKEI_ARARI_RITSU.Visible = False
        Else
            decDATA = decARARIEKI * 100 / decURIAGE_NET
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtGOKEI_ARARI_RITSU.Text = Format(.mdecOutData, "########0.0\%")       '項目.粗利率
            End With
            txtGOKEI_ARARI_RITSU.Visible = True
        End If

        '粗利予算比
        If decARARI_YOSAN = 0 Then
            txtGOKEI_ARARI_YOSANHI.Visible = False
        Else
            decDATA = decARARIEKI * 100 / decARARI_YOSAN
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtGOKEI_ARARI_YOSANHI.Text = Format(.mdecOutData, "########0.0\%")     '項目.粗利予算比
            End With
            txtGOKEI_ARARI_YOSANHI.Visible = True
        End If

        ' Customer unit price divides gross sales, not net sales, by customers and is hidden when
        ' there are none.
        If decKYAKU = 0 Then
            txtKYAKU_TANKA.Visible = False
        Else
            ' Example: 50000 over 40 customers is 1250; mintInKETA 0 requests no decimal digits,
            ' and the result prints with thousands separators.
            decDATA = decURIAGE / decKYAKU
            With gobj共通4Out5in
                .mdecInData = decDATA
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 0         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtKYAKU_TANKA.Text = Format(.mdecOutData, "###,###,##0")     '客単価
            End With
            txtKYAKU_TANKA.Visible = True
        End If

        '----------------------------------------------------------------------------------------------------

        decZENNEN = decURIAGE

        ' decZENNEN took the monthly URIAGE just above, before this lookup's values overwrite
        ' decURIAGE; moving that assignment below would compare the prior year with itself.
        If intTENPO <> C_全店合計キー Then
            ReDim objKEY(0)
            objKEY(0) = lngTANTO
            ' Prior-year figures per person from gdtb集計_担当_前年, with the same detached-row fallback
            ' as the monthly table.
            rowFind = gdtb集計_担当_前年.Rows.Find(objKEY)
            If rowFind Is Nothing Then
                rowFind = gdtb集計_担当_前年.NewRow
            End If
        Else
            'テンポtotalは当年はdtb集計を参照する
            rowFind = gFncDtbテーブル集計(gdtb集計_担当_前年)
        End If

        decKOSU = rowFind("KOSU")           '個数
        decKYAKU = rowFind("KYAKU")         '客数
        decKAIIN = rowFind("KAIIN")         '会員数
        decURIAGE = rowFind("URIAGE")       '売上
        decHENPIN = rowFind("HENPIN")       '返品
        decNEBIKI = rowFind("NEBIKI")       '値引
        decURIAGE_NET = decURIAGE - decHENPIN   '純売上
        decGENKA = rowFind("GENKA")             '原価
        decARARIEKI = decURIAGE_NET - decGENKA  '粗利益
        decURI_YOSAN = rowFind("URI_YOSAN")     '売上予算
        decARARI_YOSAN = rowFind("ARARI_YOSAN") '粗利予算

        '対前年度比
        If decURIAGE = 0 Then
            ' The year-on-year ratio is this period's sales over the prior year's, hidden when the
            ' prior year is zero.
            txtZENNEN_HI.Visible = False
        Else
            ' Example: 50000 this period against 40000 last year gives 125.
            decDATA = decZENNEN * 100 / decURIAGE
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtZENNEN_HI.Text = Format(.mdecOutData, "########0.0\%")     '対前年度比
            End With
            txtZENNEN_HI.Visible = True
        End If

        ' The prior-year block prints its own figures, net, profit and ratios, computed the same
        ' way as the monthly total block.
        txtZENNEN_KOSU.Text = Format(decKOSU, "###,###,##0")        '個数
        txtZENNEN_KYAKU.Text = Format(decKYAKU, "###,###,##0")        '客数
        txtZENNEN_KAIIN.Text = Format(decKAIIN, "###,###,##0")      '会員数
        txtZENNEN_URIAGE.Text = Format(decURIAGE, "###,###,##0")    '売上
        txtZENNEN_HENPIN.Text = Format(decHENPIN, "###,###,##0")    '返品
        txtZENNEN_NEBIKI.Text = Format(decNEBIKI, "###,###,##0")    '値引
        txtZENNEN_JUN_URI.Text = Format(decURIAGE_NET, "###,###,##0")  '純売上

        If decURI_YOSAN = 0 Then
            txtZENNEN_URIAGE_YOSANHI.Visible = False
        Else
            decDATA = decURIAGE_NET * 100 / decURI_YOSAN
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtZENNEN_URIAGE_YOSANHI.Text = Format(.mdecOutData, "########0.0\%")       '項目.売上予算比
            End With
            txtZENNEN_URIAGE_YOSANHI.Visible = True
        End If

        txtZENNEN_ARARIEKI.Text = Format(decARARIEKI, "###,###,##0")        '粗利益

        ''粗利率
        If decURIAGE_NET = 0 Then
            txtZENNEN_ARARI_RITSU.Visible = False
        Else
            decDATA = decARARIEKI * 100 / decURIAGE_NET
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtZENNEN_ARARI_RITSU.Text = Format(.mdecOutData, "########0.0\%")       '項目.粗利率
            End With
            txtZENNEN_ARARI_RITSU.Visible = True
        End If

        '粗利予算比
        If decARARI_YOSAN = 0 Then
            txtZENNEN_ARARI_YOSANHI.Visible = False
        Else
            decDATA = decARARIEKI * 100 / decARARI_YOSAN
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtZENNEN_ARARI_YOSANHI.Text = Format(.mdecOutData, "########0.0\%")     '項目.粗利予算比
            End With
            txtZENNEN_ARARI_YOSANHI.Visible = True
        End If

        '----------------------------------------------------------------------------------------------------
        If intTENPO <> C_全店合計キー Then
            ' Cumulative figures per person from gdtb集計_担当_累計, again with the detached-row
            ' fallback, and for the total row the row returned by gFncDtbテーブル集計.
            ReDim objKEY(0)
            objKEY(0) = lngTANTO
            rowFind = gdtb集計_担当_累計.Rows.Find(objKEY)
            If rowFind Is Nothing Then
                rowFind = gdtb集計_担当_累計.NewRow
            End If
        Else
            'テンポtotalは当年はdtb集計を参照する
            rowFind = gFncDtbテーブル集計(gdtb集計_担当_累計)
        End If

        ' Cumulative net sales and profit are derived from the row the same way as in the monthly
        ' total block.
        decKOSU = rowFind("KOSU")           '個数
        decKYAKU = rowFind("KYAKU")         '客数
        decKAIIN = rowFind("KAIIN")         '会員数
        decURIAGE = rowFind("URIAGE")       '売上
        decHENPIN = rowFind("HENPIN")       '返品
        decNEBIKI = rowFind("NEBIKI")       '値引
        decURIAGE_NET = decURIAGE - decHENPIN   '純売上
        decGENKA = rowFind("GENKA")             '原価
        decARARIEKI = decURIAGE_NET - decGENKA  '粗利益
        decURI_YOSAN = rowFind("URI_YOSAN")     '売上予算
        decARARI_YOSAN = rowFind("ARARI_YOSAN") '粗利予算

        txtRUIKEI_KOSU.Text = Format(decKOSU, "###,###,##0")        '個数
        txtRUIKEI_KYAKU.Text = Format(decKYAKU, "###,###,##0")        '客数
        txtRUIKEI_KAIIN.Text = Format(decKAIIN, "###,###,##0")      '会員数
        txtRUIKEI_URIAGE.Text = Format(decURIAGE, "###,###,##0")    '売上
        txtRUIKEI_HENPIN.Text = Format(decHENPIN, "###,###,##0")    '返品
        txtRUIKEI_NEBIKI.Text = Format(decNEBIKI, "###,###,##0")    '値引
        txtRUIKEI_JUN_URI.Text = Format(decURIAGE_NET, "###,###,##0")  '純売上

        ' Budget, margin and profit budget ratios for the cumulative block, each hidden on a zero
        ' divisor.
        If decURI_YOSAN = 0 Then
            txtRUIKEI_URIAGE_YOSANHI.Visible = False
        Else
            decDATA = decURIAGE_NET * 100 / decURI_YOSAN
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtRUIKEI_URIAGE_YOSANHI.Text = Format(.mdecOutData, "########0.0\%")       '項目.売上予算比
            End With
            txtRUIKEI_URIAGE_YOSANHI.Visible = True
        End If

        txtRUIKEI_ARARIEKI.Text = Format(decARARIEKI, "###,###,##0")        '粗利益

        ''粗利率
        If decURIAGE_NET = 0 Then
            txtRUIKEI_ARARI_RITSU.Visible = False
        Else
            decDATA = decARARIEKI * 100 / decURIAGE_NET
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtRUIKEI_ARARI_RITSU.Text = Format(.mdecOutData, "########0.0\%")       '項目.粗利率
            End With
            txtRUIKEI_ARARI_RITSU.Visible = True
        End If

        '粗利予算比
        If decARARI_YOSAN = 0 Then
            txtRUIKEI_ARARI_YOSANHI.Visible = False
        Else
            decDATA = decARARIEKI * 100 / decARARI_YOSAN
            With gobj共通4Out5in
                .mdecInData = decDATA      'データセット
                .mintInType = 1        '演算区分　1:少数点から 2:整数点から
                .mintInKETA = 1         '小数点桁指定（演算区分1の場合）................（整数）
                .sub4Out5In()
                txtRUIKEI_ARARI_YOSANHI.Text = Format(.mdecOutData, "########0.0\%")     '項目.粗利予算比
            End With
            txtRUIKEI_ARARI_YOSANHI.Visible = True
        End If

        ' Resets shading so the first detail of the next group is shaded; this relies on the
        ' footer being formatted before that group's details.
        mintShadeCnt = 0

    End Sub

    Private Sub GrpHTenpo_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpHTENPO.Format

    End Sub

    ''' <summary>
    ''' Fills the page header: builds a table of active search conditions, sorts it by POSY, writes
    ''' the rows into the ten condition slots, then sets the option labels lbl11 to lbl13 and the
    ''' group header and footer captions.
    ''' </summary>
    Private Sub sub検索条件設定処理()
        Dim dtbTitle As System.Data.DataTable = New System.Data.DataTable()
        Dim i As Integer
        Dim dtvTitle As System.Data.DataView
        Dim strSetSort As String = " POSY "
        Dim dtbTitle_Sort As System.Data.DataTable

        Call subdtbTitle_New_Set(dtbTitle)
        ' i starts at -1 and Sub検索条件格納 adds one per row it appends, so afterwards it is the index
        ' of the last row; with no conditions it stays -1 and no slot is filled.
        i = -1
        Call Sub検索条件格納(dtbTitle, i)
        ' Sorting goes through the default view; ImportRow then copies the rows into a clone in
        ' view order, because the view's sort does not change the order of dtbTitle.Rows.
        dtvTitle = dtbTitle.DefaultView
        dtbTitle_Sort = dtbTitle.Clone
        dtvTitle.Sort = strSetSort
        Dim rowvTitle As DataRowView
        For Each rowvTitle In dtvTitle
            dtbTitle_Sort.ImportRow(rowvTitle.Row)
        Next
        ' The sorted copy replaces the original, and sorting keeps the row count, so i is still
        ' the last index. Example: rows with POSY 3, 1, 2 give i = 2 and fill lbl1 to lbl3 in POSY
        ' order 1, 2, 3.
        dtbTitle.Clear()
        dtbTitle = dtbTitle_Sort
        Call Sub検索条件設定(dtbTitle, i)

        dtbTitle = Nothing

        ' With gblnZeroOff on, lbl13 shows the check box group name and its first choice name
        ' separated by two spaces; the radio block further down may replace this text.
        If gblnZeroOff Then
            Dim intIndex As Integer = C_チェック2
            With Me
                lbl13.Text = gudtチェックボックス項目Data(intIndex).mstrGbxNm & Space(2) & gudtチェックボックス項目Data(intIndex).mstrchkNm1
                lbl13.Visible = True
            End With
        Else
            Me.lbl13.Visible = False
        End If
        'ラジオボックス（数量／金額）
        Dim intIdx As Integer = C_ラジオ2
        ' The quantity/amount radio label is shown only when its flag is 1, and gintRbn2_Type
        ' picks which of the eight choice names follows the group name.
        If gudtラジオボックス項目Data(intIdx).mintFlag = 1 Then

            With Me
                .lbl11.Visible = True
                ' A type outside 1 to 8 leaves lbl11 visible with whatever text the layout gave
                ' it.
                If gintRbn2_Type = 1 Then
                    lbl11.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm1
                ElseIf gintRbn2_Type = 2 Then
                    lbl11.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm2
                ElseIf gintRbn2_Type = 3 Then
                    lbl11.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm3
                ElseIf gintRbn2_Type = 4 Then
                    lbl11.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm4
                ElseIf gintRbn2_Type = 5 Then
                    lbl11.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm5
                ElseIf gintRbn2_Type = 6 Then
                    lbl11.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm6
                ElseIf gintRbn2_Type = 7 Then
                    lbl11.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm7
                ElseIf gintRbn2_Type = 8 Then
                    lbl11.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm8
                End If
            End With
        End If

        'ラジオボックス（分析期間）
        intIdx = C_ラジオ1
        ' Same pattern for the analysis period radio, written into lbl12 and chosen by
        ' gintRbn1_Type.
        If gudtラジオボックス項目Data(intIdx).mintFlag = 1 Then

            With Me
                .lbl12.Visible = True
                If gintRbn1_Type = 1 Then
                    .lbl12.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm1
                ElseIf gintRbn1_Type = 2 Then
                    .lbl12.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm2
                ElseIf gintRbn1_Type = 3 Then
                    .lbl12.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm3
                ElseIf gintRbn1_Type = 4 Then
                    .lbl12.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm4
                ElseIf gintRbn1_Type = 5 Then
                    .lbl12.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm5
                ElseIf gintRbn1_Type = 6 Then
                    .lbl12.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm6
                ElseIf gintRbn1_Type = 7 Then
                    .lbl12.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm7
                ElseIf gintRbn1_Type = 8 Then
                    .lbl12.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm8
                End If
            End With
        End If
        'ラジオボックス
        intIdx = C_ラジオ3
        ' Runs after the gblnZeroOff block and writes the same lbl13, so when this flag is 1 its
        ' text and visibility replace the check box label.
        If gudtラジオボックス項目Data(intIdx).mintFlag = 1 Then

            With Me
                .lbl13.Visible = True
                If gintRbn3_Type = 1 Then
                    .lbl13.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm1
                ElseIf gintRbn3_Type = 2 Then
                    .lbl13.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm2
                ElseIf gintRbn3_Type = 3 Then
                    .lbl13.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm3
                ElseIf gintRbn3_Type = 4 Then
                    .lbl13.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm4
                ElseIf gintRbn3_Type = 5 Then
                    .lbl13.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm5
                ElseIf gintRbn3_Type = 6 Then
                    .lbl13.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm6
                ElseIf gintRbn3_Type = 7 Then
                    .lbl13.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm7
                ElseIf gintRbn3_Type = 8 Then
                    .lbl13.Text = gudtラジオボックス項目Data(intIdx).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intIdx).mstrchkNm8
                End If
            End With
        End If

        '-----------------------------------------

        Dim j As Int32 = C_ヘッダー1
        ' Captions come from the entry at C_ヘッダー1; only the first two get a trailing colon.
        lblH1.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm1 & ":"
        lblH2.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm2 & ":"
        lblH3.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm3
        lblH4.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm4
        lblH5.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm5
        lblH6.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm6
        lblH7.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm7
        lblH8.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm8
        lblH9.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm9
        lblH10.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm10
        lblH11.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm11
        lblH12.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm12
        lblH13.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm13
        lblH14.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm14
        lblH15.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm15

        ' The footer captions lblF1 to lblF6 continue the same entry with names 16 to 21.
        lblF1.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm16
        lblF2.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm17
        lblF3.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm18
        lblF4.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm19
        lblF5.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm20
        lblF6.Text = gudt帳票ヘッダー項目Data(j).mstrHeaderNm21

    End Sub

    ''' <summary>
    ''' Adds the five condition columns with defaults, so a row whose To part is not set keeps an
    ''' empty To and TOFLAG 0 and prints only its From value. Clear empties rows only, so the table
    ''' passed in must not already have these columns, or Add fails on the duplicate names.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As System.Data.DataTable)
        dtbtitle.Clear()                                                 'データテーブルを初期化
        dtbtitle.Columns.Add("NAME", GetType(System.String))            'データテーブルにカラム項目追加
        dtbtitle.Columns.Add("POSY", GetType(System.Int32))
        dtbtitle.Columns.Add("FROM", GetType(System.String))
        ' The column is named To while rows write TO; a column lookup by name ignores case when no
        ' exact match exists, so both refer to this column.
        dtbtitle.Columns.Add("To", GetType(System.String))
        dtbtitle.Columns.Add("TOFLAG", GetType(System.Int32))

        '追加カラムに初期値をセット
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0
    End Sub

    '-------------------------------------------------------------------------------
    '   印刷条件を格納
    '   引数：なし
    '   戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub Sub検索条件格納(ByRef dtbTitle As System.Data.DataTable, ByRef intJ As Integer)
        ' Appends one row per active condition to dtbTitle and advances intJ for each, so intJ
        ' ends as the last row index. Indexes 1 to 23 are matched against the C_ constants, so a
        ' condition whose constant lies outside that range is never checked.
        Dim i As Integer
        Dim rowTitle As DataRow

        For i = 1 To 23
            ' gudt項目Data(i) holds each condition's flag, position and caption; mintFlag 1 adds a
            ' From/To row, and for some conditions 10 or 11 adds a fixed 自由選択 row.
            With gFrmプリント範囲         ''検索条件を取得する為読込む
                Select Case i
                    Case C_店舗               ''テンポ
                        ' The store row is added when its flag is 1 or when gintIni処理店舗 is not
                        ' 99999; the To value is filled only when gintIni処理店舗 is 99999, so
                        ' otherwise only From prints.
                        If .gudt項目Data(i).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            ' Asterisks are stripped from the caption before it is stored.
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                rowTitle("TO") = gFrmプリント範囲.txt店舗To.Text
                                rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                        ' Independent of the If above, so with gintIni処理店舗 not 99999 and flag 10
                        ' both a store row and a 自由選択 row are added at the same POSY.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = "自由選択"
                            rowTitle("TO") = ""
                            rowTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_年月               ''年月
                        ' Year and month depend on whether the form shows its label, not on the
                        ' flag.
                        If gFrmプリント範囲.lbl年月.Visible Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt年月From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt年月To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_日付               ''日付
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' The date To is taken only when the form shows the To box; otherwise
                            ' TO and TOFLAG keep their defaults.
                            If gFrmプリント範囲.txt日付To.Visible Then
                                rowTitle("TO") = gFrmプリント範囲.txt日付To.Text
                                rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_大分               ''大分類
                        ' From here most conditions follow one pattern: flag 1 copies the form's
                        ' From and To boxes together with the item's TOFLAG.
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt大分類From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt大分類To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_分類               ''分類
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt分類From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt分類To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_部門               ''部門
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt部門From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt部門To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                        ' Department, supplier, maker and season also accept flags 10 and 11 for a
                        ' 自由選択 row; the other conditions after the store have no such branch.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = "自由選択"
                            rowTitle("TO") = ""
                            rowTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_仕入先              ''仕入先
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt仕入先To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = "自由選択"
                            rowTitle("TO") = ""
                            rowTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_メーカー             ''メーカー
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            rowTitle("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = "自由選択"
                            rowTitle("TO") = ""
                            rowTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_商品               ''商品
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt商品From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt商品To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_得意先               ''得意先
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt得意先From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt得意先To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_担当者               ''担当者
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt担当者From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt担当者To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_クラス
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            rowTitle("TO") = gFrmプリント範囲.txtクラスTo.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_委託
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt委託From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt委託To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_レポート
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            rowTitle("TO") = gFrmプリント範囲.txtレポートTo.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_レジ
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            rowTitle("TO") = gFrmプリント範囲.txtレジTo.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_品番
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt品番From.Text
                            ' VB identifiers ignore case, so txt品番to names the same form member as
                            ' txt品番To.
                            rowTitle("TO") = gFrmプリント範囲.txt品番to.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_カラー
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            rowTitle("TO") = gFrmプリント範囲.txtカラーTo.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_サイズ
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            rowTitle("TO") = gFrmプリント範囲.txtサイズTo.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_季節
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt季節From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt季節To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If

                        ' The season's 自由選択 row is added the same way as the department's,
                        ' independently of the flag-1 row above.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = "自由選択"
                            rowTitle("TO") = ""
                            rowTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(rowTitle)
                        End If

                    ' The four day-range conditions each copy their own pair of form boxes under
                    ' flag 1.
                    Case C_年月日
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt年月日From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt年月日To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If

                    Case C_年月日２
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt年月日２To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_年月日３
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt年月日３To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                    Case C_年月日４
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            rowTitle = dtbTitle.NewRow()
                            rowTitle("POSY") = .gudt項目Data(i).mintPosY
                            rowTitle("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            rowTitle("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            rowTitle("TO") = gFrmプリント範囲.txt年月日４To.Text
                            rowTitle("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(rowTitle)
                        End If
                End Select
            End With
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   検索条件を帳票に設定
    '   引数：ｄｔｂＴＩＴＬＥデータテーブル
    '   　　：Ｉｎｔｍａx
    '   戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub Sub検索条件設定(ByVal dtbTitle As System.Data.DataTable, ByVal intmax As Integer)
        ' Writes up to ten sorted conditions into the label slots: row index 0 goes to lbl1, 1 to
        ' lbl2, and so on up to 9 and lbl10. Labels are only made visible here, never hidden.
        Dim i As Integer
        Dim rowTitle As DataRow

        ' intmax is the last row index; -1 skips the loop, and rows past index 9 are read but
        ' match no Case.
        For i = 0 To intmax
            rowTitle = dtbTitle.Rows(i)
            Select Case i
                Case 0
                    ' TOFLAG 1 shows the Kara separator and the To label; any other value leaves
                    ' them as the layout set them.
                    If CInt(rowTitle("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        lbl1To.Text = rowTitle("TO")
                    End If
                    ' The name and From value are shown for every filled slot, whatever the
                    ' TOFLAG.
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    lbl1.Text = rowTitle("NAME")
                    lbl1From.Text = rowTitle("FROM")

                Case 1
                    If CInt(rowTitle("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = rowTitle("TO")
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = rowTitle("NAME")
                    lbl2From.Text = rowTitle("FROM")

                Case 2
                    If CInt(rowTitle("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = rowTitle("TO")
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = rowTitle("NAME")
                    lbl3From.Text = rowTitle("FROM")
                ' Slots 3 to 9 repeat the same pattern with their own labels.
                Case 3
                    If CInt(rowTitle("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = rowTitle("TO")
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = rowTitle("NAME")
                    lbl4From.Text = rowTitle("FROM")
                Case 4
                    If CInt(rowTitle("TOFLAG")) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = rowTitle("TO")
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = rowTitle("NAME")
                    lbl5From.Text = rowTitle("FROM")
                Case 5
                    If CInt(rowTitle("TOFLAG")) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = rowTitle("TO")
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = rowTitle("NAME")
                    lbl6From.Text = rowTitle("FROM")

                Case 6
                    If CInt(rowTitle("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = rowTitle("TO")
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = rowTitle("NAME")
                    lbl7From.Text = rowTitle("FROM")
                Case 7
                    If CInt(rowTitle("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = rowTitle("TO")
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = rowTitle("NAME")
                    lbl8From.Text = rowTitle("FROM")

                Case 8
                    If CInt(rowTitle("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = rowTitle("TO")
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = rowTitle("NAME")
                    lbl9From.Text = rowTitle("FROM")
                ' The last slot; an eleventh condition has no label to go to.
                Case 9
                    If CInt(rowTitle("TOFLAG")) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = rowTitle("TO")
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = rowTitle("NAME")
                    lbl10From.Text = rowTitle("FROM")
            End Select
        Next
    End Sub

End Class

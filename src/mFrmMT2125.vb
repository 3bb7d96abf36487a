' Builds a daily sales report per store and staff member, shows it through a modal print-range
' form, and sends it to display, immediate print, PDF or CSV. Load opens or reuses the database
' connection and copies initial settings into globals. It then reads a Shift_JIS screen-definition
' XML, writing defaults if the file is missing, and splits its comma records into shared
' definition arrays before creating the aggregation DataTables. Shown passes those arrays to
' gFrmプリント範囲 and opens it, and function-key events come back to gFrmプリント範囲_Out. subプリント実行処理 runs
' the aggregation form six times and must fill the cumulative staff table first, because the
' monthly and prior-year steps keep only staff found there. The CSV writer then walks the sorted
' key table against the day, month and staff tables.
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports NnsTextBox
Imports Frmプリント範囲
Imports cntFkeyPanel86
Imports cntHaedPanel86
Imports Frm集計明細
Imports System.Data.OracleClient

Public Class mFrmMT2125
    ''' <summary>
    ''' Set True only when Load opened the connection itself; FormClosed closes gobjCommDB.mcnnMate
    ''' only in that case and leaves a connection it merely reused open.
    ''' </summary>
    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative path, appended to gstrAPL_PATH when the definition is read, so Load must set
    ''' gstrAPL_PATH before subXml_画面定義_Read runs.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT2125_日別担当者別売上表.xml"
    ''' <summary>
    ''' Full path built in subXml_画面定義_Read; subXML_NoFile writes the default definition back to
    ''' this same path.
    ''' </summary>
    Private mstrXml画面定義_File As String                          '画面定義_File(フルパス)
    ''' <summary>
    ''' The same encoding is used for reading and for writing the definition, so a file created by
    ''' subXML_NoFile is read back with matching characters.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds one comma-separated record per screen item, header and printer; subXml_to_項目Data
    ''' splits it, and Shown reads Xmlプリンター directly from it.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData

#Region "サブルーチン"
#Region "XML　Setting"
    ''' <summary>
    ''' Deserializes the definition when the file exists, otherwise writes defaults first. In both
    ''' cases the records are parsed into the global arrays. Any exception in the read or parse path
    ''' shows message 90 and closes the form.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        Dim st As StreamReader
        Dim objExcept As Exception

        ' Example: a startup folder plus the relative name above gives the full path, which is
        ' then checked with File.Exists.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        If File.Exists(mstrXml画面定義_File) = True Then
            st = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
            ' Uses the class-level serializer field, which is created when the form object is
            ' constructed and so exists before Load calls this method.
            mXml画面定義 = CType(serializer.Deserialize(st), XmlData)
            st.Close()
            ' The parse runs inside the Try, so an index or conversion error in any record also
            ' ends in the Catch branch with message 90, not only a malformed XML document.
            Call subXml_to_項目Data()

            Catch objExcept
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                st.Close()
                ' Closing the form from inside Load raises FormClosed, which sets gFrmプリント範囲 to
                ' Nothing; Load and Shown both test that reference to stop further work.
                Me.Close()
            End Try
        Else
            '設定なし
            Call subXML_NoFile()
            ' When the file was missing, subXML_NoFile has just filled mXml画面定義 in memory, so the
            ' records are parsed from memory without reading the new file back.
            Call subXml_to_項目Data()
        End If
    End Sub

    ''' <summary>
    ''' Fills every XmlData field with a default comma record and serializes the whole structure to
    ''' the definition path, overwriting any file (append is False). Field position in each record
    ''' is what the parsers index, and field 0 ("Dummy") is always skipped.
    ''' </summary>
    Private Sub subXML_NoFile()
        Dim st As StreamWriter

        ' Column legend for the item records below: after Dummy come Name, Flag, Key, PosX, PosY,
        ' Index, TabStop, Home, Order, NoteFlag, NoteContents, ToTxtFlag, InitFrom, InitTo,
        ' NnsMaxByte, CopyFlag, Memo1 and Memo2, which are indices 1 to 18 in sub各項目定義変換処理.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' The title record goes to item index 0, and its Memo1 field (index 17) becomes
        ' gHeaderTitle in Shown after TrimEnd; spaces are later removed for the CSV and PDF titles
        ' and file names.
        mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,日 別 担 当 者 別 売 上 表                                 ,                  ,"
        ' Worked parse: field 2 "0001" becomes mintFlag 1, field 13 "0000000000000" becomes
        ' mlngInitFrom 0, and field 14 "0000000099999" becomes mlngInitTo 99999, by implicit
        ' conversion on assignment.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0220,0202,0002,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0000,001,0220,0202,0000,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000010,00000000,日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0234,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0286,0000,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:         ,0000,006,0220,0336,0000,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0442,0000,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0498,0000,0001,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0234,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        ' The 担当者 record has Flag 1, which enables the staff range filter in sub集計明細_担当者検索条件; its
        ' default upper bound is 99999.
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0001,011,0220,0234,0003,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,委託   :     　,0000,019,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0220,0582,0000,0001,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0480,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' Check and radio records use another layout: flag, group-box name, X, Y, width, height,
        ' then six groups of flag, X, Y and caption at indices 7 to 30. Here the first two
        ' captions are individual store and store total.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,410,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlチェック2 = "Dummy,1,プリント条件,220,500,590,062,1,152,024,売上げ０は対象外,0,388,024,,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' The radio records begin with a full-width space before Dummy. That affects only field 0,
        ' which the parsers never read.
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,            ,220,480,590,062,1,152,024,box1    ,1,388,024,box2    ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,            ,220,480,590,062,1,152,024,box1    ,1,388,024,box2    ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' Header A supplies every CSV label: fields 1 to 15 are column titles, and fields 16 to 21
        ' label the footer rows for subtotal, other stores, total, per-customer average, prior
        ' year and running total. The trailing commas give at least the 31 fields that
        ' sub帳票ヘッダー項目定義変換処理 indexes.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,店舗,担当者,日付,天候,数量,客数,会員数,売上金額,返品金額,(値引金額),純売上金額,予算比,粗利益,粗利率,予算比,小　計,他店分,合　計,客単価,前年同月,累計売上,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,      ,          ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,      ,          ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' An empty printer name is copied to gstrPrinterNm, and Shown shows the header printer
        ' slot only when the trimmed value is not empty.
        mXml画面定義.Xmlプリンター = ""

        ' False selects overwrite, so the file always ends up holding exactly the defaults just
        ' assigned.
        st = New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(st, mXml画面定義)
        st.Close()
    End Sub

    ''' <summary>
    ''' Splits each definition record on commas and hands the array to the converter for its layout.
    ''' The index constants choose the slot in the global arrays that the print-range form receives
    ''' in Shown.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strDATA() As String

        '名称->項目名称
        gudt項目Data(0).mintHome = 14

        ' The title record uses the item layout and is stored at index 0, which Shown reads for
        ' the report title.
        strDATA = Split(mXml画面定義.Xmlタイトル, ",")          '帳票ヘッダー１
        Call sub各項目定義変換処理(strDATA, 0)
        strDATA = Split(mXml画面定義.Xml店舗, ",")          '店舗
        Call sub各項目定義変換処理(strDATA, C_店舗)
        strDATA = Split(mXml画面定義.Xml年月, ",")          '基準年月
        Call sub各項目定義変換処理(strDATA, C_年月)
        strDATA = Split(mXml画面定義.Xml日付, ",")          '基準日付
        Call sub各項目定義変換処理(strDATA, C_日付)
        strDATA = Split(mXml画面定義.Xml大分類, ",")          '大分類
        Call sub各項目定義変換処理(strDATA, C_大分)
        strDATA = Split(mXml画面定義.Xml分類, ",")            '分類
        Call sub各項目定義変換処理(strDATA, C_分類)
        strDATA = Split(mXml画面定義.Xml部門, ",")            '部門
        Call sub各項目定義変換処理(strDATA, C_部門)
        strDATA = Split(mXml画面定義.Xml仕入先, ",")          '仕入先
        Call sub各項目定義変換処理(strDATA, C_仕入先)
        strDATA = Split(mXml画面定義.Xmlメーカー, ",")      'メーカー
        Call sub各項目定義変換処理(strDATA, C_メーカー)
        strDATA = Split(mXml画面定義.Xml商品, ",")            '商品
        Call sub各項目定義変換処理(strDATA, C_商品)
        strDATA = Split(mXml画面定義.Xml得意先, ",")          '得意先
        Call sub各項目定義変換処理(strDATA, C_得意先)
        strDATA = Split(mXml画面定義.Xml担当者, ",")          '担当者
        Call sub各項目定義変換処理(strDATA, C_担当者)
        strDATA = Split(mXml画面定義.Xmlクラス, ",")        'クラス
        Call sub各項目定義変換処理(strDATA, C_クラス)
        strDATA = Split(mXml画面定義.Xml委託, ",")            '委託
        Call sub各項目定義変換処理(strDATA, C_委託)
        strDATA = Split(mXml画面定義.Xmlレポート, ",")        'レポート
        Call sub各項目定義変換処理(strDATA, C_レポート)
        strDATA = Split(mXml画面定義.Xmlレジ, ",")            'レジ
        Call sub各項目定義変換処理(strDATA, C_レジ)
        ' Check and radio records go through their own converters because their 31-field layout
        ' differs from the 19-field item layout.
        strDATA = Split(mXml画面定義.Xmlチェック1, ",")        'チェック項目
        Call subチェックボックス定義変換処理(strDATA, C_チェック1)
        strDATA = Split(mXml画面定義.Xmlチェック2, ",")        'チェック項目
        Call subチェックボックス定義変換処理(strDATA, C_チェック2)
        strDATA = Split(mXml画面定義.Xmlラジオ1, ",")        'ラジオ項目
        Call subラジオボックス定義変換処理(strDATA, C_ラジオ1)
        strDATA = Split(mXml画面定義.Xmlラジオ2, ",")        'ラジオ項目
        Call subラジオボックス定義変換処理(strDATA, C_ラジオ2)

        ' The four header records fill gudt帳票ヘッダー項目Data; only C_ヘッダー1 is read by the CSV code.
        strDATA = Split(mXml画面定義.Xml帳票ヘッダーA, ",")    '帳票ヘッダー１
        Call sub帳票ヘッダー項目定義変換処理(strDATA, C_ヘッダー1)
        strDATA = Split(mXml画面定義.Xml帳票ヘッダーB, ",")    '帳票ヘッダー２
        Call sub帳票ヘッダー項目定義変換処理(strDATA, C_ヘッダー2)
        strDATA = Split(mXml画面定義.Xml帳票ヘッダーC, ",")    '帳票ヘッダー３
        Call sub帳票ヘッダー項目定義変換処理(strDATA, C_ヘッダー3)
        strDATA = Split(mXml画面定義.Xml帳票ヘッダーD, ",")    '帳票ヘッダー４
        Call sub帳票ヘッダー項目定義変換処理(strDATA, C_ヘッダー4)
        ''
        gstrPrinterNm = mXml画面定義.Xmlプリンター                              'プリンタ中名称

        ' mstrCommand comes from Command() in Load and must be set before the definition is read.
        ' An empty command line splits into one empty element, which leaves gudtCommandData(1) as
        ' an empty string.
        strDATA = Split(mstrCommand, ",")                       'Command
        Call subＣｏｍｍａｎｄ項目定義変換処理(strDATA)
    End Sub

    ''' <summary>
    ''' Copies at most the first five comma fields of the command line into gudtCommandData slots 1
    ''' to 5. Slot 0 is never written, and fields after the fifth are ignored because the Select has
    ''' no case for them.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer                                              'サブレコードカウンタ

        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Copies header fields 1 to 30 into HeaderNm1 to HeaderNm30. Each header record must split
    ''' into at least 31 fields, or the indexing throws.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String _
                                        , ByVal intI As Integer)
        '帳票ヘッダー項目定義
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)
        ' Values are copied untrimmed; the CSV code trims column titles but uses footer labels as
        ' stored.
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)
    End Sub

    ''' <summary>
    ''' Copies one check-box group record into gudtチェックボックス項目Data(intI). Each text field is
    ''' converted to the member's type on assignment, so a flag "1" or "0" and coordinates such as
    ''' "152" must be numeric text.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String _
                                        , ByVal intI As Integer)
        'チェックボックス項目定義
        gudtチェックボックス項目Data(intI).mintFlag = strData(1)
        ' Field 2 is the group-box caption, for example プリント店舗 for the first check group.
        gudtチェックボックス項目Data(intI).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(intI).mintLocationX = strData(3)
        gudtチェックボックス項目Data(intI).mintLocationY = strData(4)
        gudtチェックボックス項目Data(intI).mintSizeWidth = strData(5)
        gudtチェックボックス項目Data(intI).mintSizeHeight = strData(6)
        gudtチェックボックス項目Data(intI).mblnchkNm1Flag = strData(7)
        gudtチェックボックス項目Data(intI).mintchkNm1_X = strData(8)
        gudtチェックボックス項目Data(intI).mintchkNm1_Y = strData(9)
        gudtチェックボックス項目Data(intI).mstrchkNm1 = strData(10)
        gudtチェックボックス項目Data(intI).mblnchkNm2Flag = strData(11)
        gudtチェックボックス項目Data(intI).mintchkNm2_X = strData(12)
        gudtチェックボックス項目Data(intI).mintchkNm2_Y = strData(13)
        gudtチェックボックス項目Data(intI).mstrchkNm2 = strData(14)
        gudtチェックボックス項目Data(intI).mblnchkNm3Flag = strData(15)
        gudtチェックボックス項目Data(intI).mintchkNm3_X = strData(16)
        gudtチェックボックス項目Data(intI).mintchkNm3_Y = strData(17)
        gudtチェックボックス項目Data(intI).mstrchkNm3 = strData(18)
        gudtチェックボックス項目Data(intI).mblnchkNm4Flag = strData(19)
        gudtチェックボックス項目Data(intI).mintchkNm4_X = strData(20)
        gudtチェックボックス項目Data(intI).mintchkNm4_Y = strData(21)
        gudtチェックボックス項目Data(intI).mstrchkNm4 = strData(22)
        gudtチェックボックス項目Data(intI).mblnchkNm5Flag = strData(23)
        gudtチェックボックス項目Data(intI).mintchkNm5_X = strData(24)
        gudtチェックボックス項目Data(intI).mintchkNm5_Y = strData(25)
        gudtチェックボックス項目Data(intI).mstrchkNm5 = strData(26)
        gudtチェックボックス項目Data(intI).mblnchkNm6Flag = strData(27)
        gudtチェックボックス項目Data(intI).mintchkNm6_X = strData(28)
        gudtチェックボックス項目Data(intI).mintchkNm6_Y = strData(29)
        gudtチェックボックス項目Data(intI).mstrchkNm6 = strData(30)
    End Sub

    ''' <summary>
    ''' Same 31-field layout and conversions as the check-box parser, but it writes to the separate
    ''' radio array used by subCommand_処理.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String _
                                        , ByVal intI As Integer)
        'ラジオボックス項目定義
        gudtラジオボックス項目Data(intI).mintFlag = strData(1)
        ' The default radio records leave the caption as spaces and name the buttons box1 to box6.
        gudtラジオボックス項目Data(intI).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(intI).mintLocationX = strData(3)
        gudtラジオボックス項目Data(intI).mintLocationY = strData(4)
        gudtラジオボックス項目Data(intI).mintSizeWidth = strData(5)
        gudtラジオボックス項目Data(intI).mintSizeHeight = strData(6)
        gudtラジオボックス項目Data(intI).mblnchkNm1Flag = strData(7)
        gudtラジオボックス項目Data(intI).mintchkNm1_X = strData(8)
        gudtラジオボックス項目Data(intI).mintchkNm1_Y = strData(9)
        gudtラジオボックス項目Data(intI).mstrchkNm1 = strData(10)
        gudtラジオボックス項目Data(intI).mblnchkNm2Flag = strData(11)
        gudtラジオボックス項目Data(intI).mintchkNm2_X = strData(12)
        gudtラジオボックス項目Data(intI).mintchkNm2_Y = strData(13)
        gudtラジオボックス項目Data(intI).mstrchkNm2 = strData(14)
        gudtラジオボックス項目Data(intI).mblnchkNm3Flag = strData(15)
        gudtラジオボックス項目Data(intI).mintchkNm3_X = strData(16)
        gudtラジオボックス項目Data(intI).mintchkNm3_Y = strData(17)
        gudtラジオボックス項目Data(intI).mstrchkNm3 = strData(18)
        gudtラジオボックス項目Data(intI).mblnchkNm4Flag = strData(19)
        gudtラジオボックス項目Data(intI).mintchkNm4_X = strData(20)
        gudtラジオボックス項目Data(intI).mintchkNm4_Y = strData(21)
        gudtラジオボックス項目Data(intI).mstrchkNm4 = strData(22)
        gudtラジオボックス項目Data(intI).mblnchkNm5Flag = strData(23)
        gudtラジオボックス項目Data(intI).mintchkNm5_X = strData(24)
        gudtラジオボックス項目Data(intI).mintchkNm5_Y = strData(25)
        gudtラジオボックス項目Data(intI).mstrchkNm5 = strData(26)
        gudtラジオボックス項目Data(intI).mblnchkNm6Flag = strData(27)
        gudtラジオボックス項目Data(intI).mintchkNm6_X = strData(28)
        gudtラジオボックス項目Data(intI).mintchkNm6_Y = strData(29)
        gudtラジオボックス項目Data(intI).mstrchkNm6 = strData(30)
    End Sub

    ''' <summary>
    ''' Converts an item record into gudt項目Data(intI) using fields 1 to 18, so every item record
    ''' needs at least 19 fields. The default records have 20 because of the trailing comma.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String _
                                        , ByVal intI As Integer)
        '項目定義
        gudt項目Data(intI).mstrName = strData(1)
        ' mintFlag is what the search-condition builders test; a value of 1 turns on range
        ' filtering for that item.
        gudt項目Data(intI).mintFlag = strData(2)
        gudt項目Data(intI).mintKey = strData(3)
        gudt項目Data(intI).mintPosX = strData(4)
        gudt項目Data(intI).mintPosY = strData(5)
        gudt項目Data(intI).mintIndex = strData(6)
        gudt項目Data(intI).mintTabStop = strData(7)
        gudt項目Data(intI).mintHome = strData(8)
        gudt項目Data(intI).mintOrder = strData(9)
        gudt項目Data(intI).mintNoteFlag = strData(10)
        gudt項目Data(intI).mstrNoteContents = strData(11)
        gudt項目Data(intI).mintToTxtFlag = strData(12)
        ' Thirteen-digit text such as "0999999999999" converts to a whole number, which is why
        ' these members take numeric text rather than formatted values.
        gudt項目Data(intI).mlngInitFrom = strData(13)
        gudt項目Data(intI).mlngInitTo = strData(14)
        gudt項目Data(intI).mintNnsMaxByte = strData(15)
        gudt項目Data(intI).mintCopyFlag = strData(16)
        gudt項目Data(intI).mstrMemo1 = strData(17)
        gudt項目Data(intI).mstrMemo2 = strData(18)
    End Sub
#End Region

    ''' <summary>
    ''' Runs the CSV export. It shows message 26, prepares the file dialog through gobjCommDB and
    ''' branches on mintCSV_Write_Status. Status 0 writes the heading and then the body, 1 shows
    ''' message 21, 2 shows message 22, and any other status shows message 20.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intR As Integer

        'ファイル選択
        With gobjCommDB
            ' Messages are fetched by number into mstrMsg_1 and pushed to the footer panel through
            ' cntsubFP_Disp(5).
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ' Full-width and half-width spaces are both removed, so a title written with spaces
        ' between characters becomes one solid word before the suffix is added.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' A setting of 1 starts the dialog in the folder of the last successful CSV write; any
        ' other value uses the configured default folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        ' File name pattern: compacted title, underscore, program ID, then ".csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()
        intR = gobjCommDB.mintCSV_Write_Status
        If intR = 0 Then
            'ファイル書き込み
            If fncCSV_Write_Head() = True Then
                ' The body is written only after the heading succeeded; either function shows its
                ' own error message before returning False.
                If fncCSV_Write_Item() = True Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    ' The remembered folder changes only when both heading and body succeeded;
                    ' FormClosed stores it back into the initial settings.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path               '201112 追加
                End If
            End If
        ElseIf intR = 1 Then
            'キャンセルされました。
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intR = 2 Then
            'ファイル名が指定されていません。
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else
            'エラーが発生しました。
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If
    End Sub

    ''' <summary>
    ''' Writes the first CSV line, the compacted title followed by the program ID in parentheses,
    ''' then calls fncCSV_Write_Title for the column line. It returns True only when both writes
    ''' succeed.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strBuffer As String

        strBuffer = ""
        strBuffer = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbNewLine
        ' This is the only write that passes False as the second argument; every later line passes
        ' True.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strBuffer) = True Then
            If fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If
    End Function

    ''' <summary>
    ''' Builds the column-title line from header fields 1 to 15 of C_ヘッダー1, trimming each one.
    ''' Fields 1 and 2 each get an extra column with 名称 appended. With the defaults that gives 17
    ''' titles, matching 4 code/name columns, date, weather and the 11 columns of fncCSV_行編集.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strBuffer As String
        Dim intI As Integer

        intI = C_ヘッダー1
        strBuffer = ""
                ' With the defaults this begins with 店舗,店舗名称,担当者,担当者名称, matching the code and name
                ' pairs written for each data row.
                strBuffer = strBuffer _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1.Trim             'mstrHeaderNm1
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1.Trim _
                & "名称"                                                        'mstrHeaderNm1
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2.Trim             'mstrHeaderNm2
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2.Trim _
                & "名称"                                                        'mstrHeaderNm2
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3.Trim             'mstrHeaderNm3
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4.Trim             'mstrHeaderNm4
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5.Trim             'mstrHeaderNm5
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6.Trim             'mstrHeaderNm6
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7.Trim             'mstrHeaderNm7
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8.Trim             'mstrHeaderNm8
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9.Trim             'mstrHeaderNm9
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10.Trim            'mstrHeaderNm10
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11.Trim            'mstrHeaderNm11
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12.Trim            'mstrHeaderNm12
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13.Trim            'mstrHeaderNm13
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14.Trim            'mstrHeaderNm14
                strBuffer = strBuffer _
                & "," _
                & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15.Trim            'mstrHeaderNm15

        ' The whole title line is written in one call; a failure shows message 20 and returns
        ' False so the body is not written.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strBuffer) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If
    End Function

    ''' <summary>
    ''' Writes the body by walking gdtb作表メイン in its sorted store and staff order. For each key that
    ''' passes the print options it writes one line per day of the report range, then one six-line
    ''' footer block. The first failed write shows message 20 and returns False at once.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim intRec As Integer = 0
        Dim dtmDate As Date
        Dim dtmDateWork_To As Date
        Dim row作表メイン As DataRow
        Dim strTENPO_To As String
        Dim strTENPO_Nm As String
        Dim strTanto_To As String
        Dim strTanto_Nm As String

        fncCSV_Write_Item = True

        ' The progress bar maximum is the key count, so skipped keys still advance the bar.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtb作表メイン.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRec
        For Each row作表メイン In gdtb作表メイン.Rows
            intRec = intRec + 1
            '停止
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRec
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            ' Keys come from sub作表キーセット, so the store-total key always pairs C_全店合計キー with staff
            ' 0.
            Dim intTENPO As Integer = row作表メイン("TENPO")
            Dim lngTANTO As Long = row作表メイン("TANTO")
            ' The empty Then branch skips every key except the store total when individual stores
            ' are not selected; the Else branch holds all writing.
            If gblnItemTenpo = False And (intTENPO <> C_全店合計キー Or lngTANTO <> 0) Then
            Else
                ' With zero-suppression on, an individual key is skipped unless subDtbData_To_月間
                ' marked TUKI_ARI because the key had sales in the period. The store-total key is
                ' never dropped by this test.
                If gblnZeroOff = True And (intTENPO <> C_全店合計キー Or lngTANTO <> 0) And CBool(row作表メイン("TUKI_ARI")) = False Then
                    Continue For
                End If
                ' The store-total key is dropped when store totals are not selected, even though
                ' it may have been aggregated.
                If gblnAllTenpo = False And intTENPO = C_全店合計キー And lngTANTO = 0 Then
                    Continue For
                End If
                ' For the total key both code columns are blank and the store name is the fixed
                ' text 店舗合計. Example: store 12 prints "12" through "####0", while the total key
                ' prints an empty code.
                If intTENPO = C_全店合計キー Then
                    strTENPO_To = ""
                    strTENPO_Nm = "店舗合計"
                Else
                    strTENPO_To = Format(intTENPO, "####0")
                    strTENPO_Nm = gFnc店舗名称取得(intTENPO)
                End If
                ' Staff code and name are also decided by the store test, so total rows carry
                ' blank staff columns.
                If intTENPO = C_全店合計キー Then
                    strTanto_To = ""
                    strTanto_Nm = ""
                Else
                    strTanto_To = Format(lngTANTO, "####0")
                    strTanto_Nm = gFnc担当者名称取得(lngTANTO).Trim
                End If
                dtmDate = gdtmDate_From
                dtmDateWork_To = gdtmDate_To
                ' The structure is recreated for each key, so the footer subtotal covers only the
                ' days of the current key.
                Dim strBuffer As String
                Dim udtCSV_データ As New mudtCSV_データ_Def

                ' The body runs before the date test, so each printed key gets at least one day
                ' line, and lines run day by day through gdtmDate_To inclusive.
                Do
                    strBuffer = ""
                    strBuffer = strBuffer & strTENPO_To
                    strBuffer = strBuffer _
                        & "," _
                        & strTENPO_Nm

                    strBuffer = strBuffer _
                        & "," _
                        & strTanto_To

                    strBuffer = strBuffer _
                        & "," _
                        & strTanto_Nm

                    ' Looks up the weekday and weather row for this store and day, using the same
                    ' total key as the date table. A missing row still writes two empty fields so
                    ' the later columns stay aligned.
                    Dim rowFind As DataRow = gdtb集計_日付.Rows.Find(New Object() {intTENPO, dtmDate})
                    If rowFind Is Nothing Then
                        strBuffer = strBuffer & ","
                        strBuffer = strBuffer & ","
                    Else
                        ' The date prints as two-digit month and day followed by the weekday text
                        ' in parentheses.
                        strBuffer = strBuffer _
                            & "," _
                            & Format(dtmDate, "MM/dd") & " (" & CStr(rowFind("YOUBI")) & ")"
                        strBuffer = strBuffer _
                            & "," _
                            & CStr(rowFind("TENKOU"))
                    End If

                    '行編集
                    rowFind = gdtb集計_月間.Rows.Find(New Object() {intTENPO, lngTANTO, dtmDate})
                    ' A day with no aggregated row uses a detached NewRow, whose amount columns
                    ' all default to 0, so the line shows zeros rather than blanks. The row is
                    ' never added to the table.
                    If rowFind Is Nothing Then
                        rowFind = gdtb集計_月間.NewRow
                    End If
                    ' fncCSV_明細行編集 also adds this day's values into udtCSV_データ by reference,
                    ' building the subtotal for the footer.
                    strBuffer = strBuffer _
                        & "," _
                        & fncCSV_明細行編集(rowFind, udtCSV_データ)

                    'ファイル書き込み
                    If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strBuffer) = True Then
                    Else
                        With gobjCommDB
                            If .FncGET_MSG(20, 20) = True Then
                                MsgBox(.mstrMsg_1)
                            End If
                        End With
                        fncCSV_Write_Item = False
                        Exit Function
                    End If
                    ' Days advance by one calendar day, which crosses month ends correctly.
                    dtmDate = dtmDate.AddDays(1)
                Loop While dtmDate <= dtmDateWork_To

                'ファイル書き込み
                strBuffer = fncCSV_フッター行編集(intTENPO, lngTANTO, udtCSV_データ)
                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strBuffer) = True Then
                Else
                    With gobjCommDB
                        If .FncGET_MSG(20, 20) = True Then
                            MsgBox(.mstrMsg_1)
                        End If
                    End With
                    fncCSV_Write_Item = False
                    Exit Function
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Loads one aggregated row into a fresh structure and derives net sales as sales minus returns
    ''' and gross profit as net minus cost. It formats the 11 columns and adds every field into the
    ''' caller's running total. Example: sales 10000, returns 500 and cost 6000 give net 9500 and
    ''' gross profit 3500; the discount is printed but not subtracted.
    ''' </summary>
    Private Function fncCSV_明細行編集(ByVal rowFind As DataRow _
                                    , ByRef udtCSV_小計 As mudtCSV_データ_Def) As String
        Dim udtCSV_データ As New mudtCSV_データ_Def

        'レコードセット
        udtCSV_データ.dec数量 = rowFind("KOSU")                                         '数量
        udtCSV_データ.dec客数 = rowFind("KYAKU")                                        '客数
        udtCSV_データ.dec会員 = rowFind("KAIIN")                                        '会員数
        udtCSV_データ.dec売上 = rowFind("URIAGE")                                       '売上金額
        udtCSV_データ.dec返品 = rowFind("HENPIN")                                       '返品金額
        udtCSV_データ.dec値引 = rowFind("NEBIKI")                                       '値引金額
        udtCSV_データ.dec純売 = udtCSV_データ.dec売上 - udtCSV_データ.dec返品          '純売上金額
        udtCSV_データ.dec原価 = rowFind("GENKA")                                        '原価金額
        udtCSV_データ.dec粗利 = udtCSV_データ.dec純売 - udtCSV_データ.dec原価         '粗利益
        udtCSV_データ.dec売上予算 = rowFind("URI_YOSAN")                                '売上予算
        udtCSV_データ.dec粗利予算 = rowFind("ARARI_YOSAN")                              '粗利予算

        ' The line is formatted before the values are added to the subtotal; the order does not
        ' change the output because the local structure is separate.
        fncCSV_明細行編集 = fncCSV_行編集(udtCSV_データ)

        ' udtCSV_小計 is ByRef, so these additions persist in fncCSV_Write_Item across the day loop
        ' for one key.
        udtCSV_小計.dec数量 = udtCSV_小計.dec数量 + udtCSV_データ.dec数量
        udtCSV_小計.dec客数 = udtCSV_小計.dec客数 + udtCSV_データ.dec客数
        udtCSV_小計.dec会員 = udtCSV_小計.dec会員 + udtCSV_データ.dec会員
        udtCSV_小計.dec売上 = udtCSV_小計.dec売上 + udtCSV_データ.dec売上
        udtCSV_小計.dec返品 = udtCSV_小計.dec返品 + udtCSV_データ.dec返品
        udtCSV_小計.dec値引 = udtCSV_小計.dec値引 + udtCSV_データ.dec値引
        udtCSV_小計.dec純売 = udtCSV_小計.dec純売 + udtCSV_データ.dec純売
        udtCSV_小計.dec原価 = udtCSV_小計.dec原価 + udtCSV_データ.dec原価
        udtCSV_小計.dec粗利 = udtCSV_小計.dec粗利 + udtCSV_データ.dec粗利
        udtCSV_小計.dec売上予算 = udtCSV_小計.dec売上予算 + udtCSV_データ.dec売上予算
        udtCSV_小計.dec粗利予算 = udtCSV_小計.dec粗利予算 + udtCSV_データ.dec粗利予算
    End Function

    ''' <summary>
    ''' Formats one set of amounts as 11 columns: quantity, customers, members, sales, returns,
    ''' discount, net sales, net-to-sales-budget ratio, gross profit, gross margin and
    ''' gross-to-gross-budget ratio. Each ratio is value × 100 / base, rounded by gobj共通4Out5in and
    ''' printed as "0.0" plus %. A zero base gives an empty column instead.
    ''' </summary>
    Private Function fncCSV_行編集(ByVal udtCSV_データ As mudtCSV_データ_Def) As String
        Dim strCSV行 As String
        Dim dec条件 As Decimal

        ' The first column is assigned from a Decimal, and each later column is appended with a
        ' leading comma, so the result has no leading or trailing separator.
        strCSV行 = udtCSV_データ.dec数量
        strCSV行 = strCSV行 _
                & "," _
                & udtCSV_データ.dec客数
        strCSV行 = strCSV行 _
                & "," _
                & udtCSV_データ.dec会員
        strCSV行 = strCSV行 _
                & "," _
                & udtCSV_データ.dec売上
        strCSV行 = strCSV行 _
                & "," _
                & udtCSV_データ.dec返品
        strCSV行 = strCSV行 _
                & "," _
                & udtCSV_データ.dec値引
        strCSV行 = strCSV行 _
                & "," _
                & udtCSV_データ.dec純売

        '当月予算比
        If udtCSV_データ.dec売上予算 = 0 Then
            ' A zero budget leaves just the separator, which keeps the column count at 11 and
            ' avoids dividing by zero.
            strCSV行 = strCSV行 _
                    & ","
        Else
            '4捨5入四則演算関数をコール
            dec条件 = (udtCSV_データ.dec純売 * 100) / udtCSV_データ.dec売上予算         '純売上金額
            ' gobj共通4Out5in is shared state: the input, type and digit count must be set before
            ' sub4Out5In, and mdecOutData must be read right after, before another call reuses the
            ' object.
            With gobj共通4Out5in
                .mdecInData = dec条件                                                   'データセット
                .mintInType = 1                                                         'タイプセット
                .mintInKETA = 1                                                         '小数点以下桁数セット
                '４捨５入で四則演算実行
                .sub4Out5In()
                strCSV行 = strCSV行 _
                        & "," _
                        & Format(.mdecOutData, "0.0") & "%"                             '当月予算比
            End With
        End If

        strCSV行 = strCSV行 _
                & "," _
                & udtCSV_データ.dec粗利

        ' Gross margin uses net sales as its base, so a day with zero net prints an empty margin
        ' even if cost is not zero.
        If udtCSV_データ.dec純売 = 0 Then
            strCSV行 = strCSV行 _
                    & ","
        Else
            '4捨5入四則演算関数をコール
            dec条件 = (udtCSV_データ.dec粗利 * 100) / udtCSV_データ.dec純売
            With gobj共通4Out5in
                .mdecInData = dec条件                                                   'データセット
                .mintInType = 1                                                         'タイプセット
                .mintInKETA = 1                                                         '小数点以下桁数セット
                '４捨５入で四則演算実行
                .sub4Out5In()
                strCSV行 = strCSV行 _
                        & "," _
                        & Format(.mdecOutData, "0.0") & "%"                             '粗利率
            End With
        End If
        If udtCSV_データ.dec粗利予算 = 0 Then
            strCSV行 = strCSV行 _
                    & ","
        Else
            '4捨5入四則演算関数をコール
            dec条件 = (udtCSV_データ.dec粗利 * 100) / udtCSV_データ.dec粗利予算
            With gobj共通4Out5in
                .mdecInData = dec条件                                                   'データセット
                .mintInType = 1                                                         'タイプセット
                .mintInKETA = 1                                                         '小数点以下桁数セット
                '４捨５入で四則演算実行
                .sub4Out5In()
                strCSV行 = strCSV行 _
                        & "," _
                        & Format(.mdecOutData, "0.0") & "%"                             '粗利予算比
            End With
        End If

        fncCSV_行編集 = strCSV行
    End Function

    ''' <summary>
    ''' Builds the six footer lines for one key, joined by line breaks with none after the last. The
    ''' lines are subtotal, other stores, total, per-customer average, prior year and running total.
    ''' Each starts with the same store and staff columns and a label from header fields 16 to 21,
    ''' and the staff tables hold one row per staff member across all stores.
    ''' </summary>
    Private Function fncCSV_フッター行編集(ByVal intTENPO As Integer _
                                        , ByVal lngTANTO As Long _
                                        , ByVal udtCSV_小計 As mudtCSV_データ_Def) As String
        Dim strBuffer As String
        Dim strTENPO_To As String
        Dim strTENPO_Nm As String
        Dim strTANTO_To As String
        Dim strTANTO_Nm As String
        Dim strTEXT As String
        Dim decZenUri As Decimal
        Dim dec条件 As Decimal
        Dim rowData As DataRow
        Dim udtCSV_データ As New mudtCSV_データ_Def

        decZenUri = 0
        dec条件 = 0

        strBuffer = ""
        ' Same labelling rule as the body: the total key prints a blank code, 店舗合計, and blank
        ' staff columns.
        If intTENPO = C_全店合計キー Then
            strTENPO_To = ""
            strTENPO_Nm = "店舗合計"
        Else
            strTENPO_To = Format(intTENPO, "####0")
            strTENPO_Nm = gFnc店舗名称取得(intTENPO)
        End If
        If intTENPO = C_全店合計キー Then
            strTANTO_To = ""
            strTANTO_Nm = ""
        Else
            strTANTO_To = Format(lngTANTO, "####0")
            strTANTO_Nm = gFnc担当者名称取得(lngTANTO).Trim
        End If
        '小計
        strTEXT = gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm16
        ' Subtotal line: the label sits in the column after the staff name, an empty date column
        ' follows, then the summed day values.
        strBuffer = strBuffer & strTENPO_To
        strBuffer = strBuffer & "," & strTENPO_Nm
        strBuffer = strBuffer & "," & strTANTO_To
        strBuffer = strBuffer & "," & strTANTO_Nm
        strBuffer = strBuffer & "," & strTEXT
        strBuffer = strBuffer & ","     '日付
        strBuffer = strBuffer & "," & fncCSV_行編集(udtCSV_小計)
        strBuffer = strBuffer & vbNewLine

        '他店分
        If intTENPO <> C_全店合計キー Then
            ' For a store key the staff member's month total across all stores is looked up by
            ' staff only; a missing staff member falls back to an all-zero detached row. For the
            ' total key, gFncDtbテーブル集計 supplies one row built from the whole table.
            rowData = gdtb集計_担当_月間.Rows.Find(New Object() {lngTANTO})
            If rowData Is Nothing Then
                rowData = gdtb集計_担当_月間.NewRow
            End If
        Else
            rowData = gFncDtbテーブル集計(gdtb集計_担当_月間)
        End If

        strTEXT = gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm17
        strBuffer = strBuffer & strTENPO_To
        strBuffer = strBuffer & "," & strTENPO_Nm
        strBuffer = strBuffer & "," & strTANTO_To
        strBuffer = strBuffer & "," & strTANTO_Nm
        strBuffer = strBuffer & "," & strTEXT
        strBuffer = strBuffer & ","     '日付
        ' Other-stores values are the all-store month total minus this key's subtotal. Example: a
        ' staff month total of 30000 in sales and 10000 at this store prints 20000. Net and gross
        ' profit are recomputed from the differences.
        udtCSV_データ.dec数量 = CDec(rowData("KOSU")) - udtCSV_小計.dec数量
        udtCSV_データ.dec客数 = CDec(rowData("KYAKU")) - udtCSV_小計.dec客数
        udtCSV_データ.dec会員 = CDec(rowData("KAIIN")) - udtCSV_小計.dec会員
        udtCSV_データ.dec売上 = CDec(rowData("URIAGE")) - udtCSV_小計.dec売上
        udtCSV_データ.dec返品 = CDec(rowData("HENPIN")) - udtCSV_小計.dec返品
        udtCSV_データ.dec値引 = CDec(rowData("NEBIKI")) - udtCSV_小計.dec値引
        udtCSV_データ.dec純売 = udtCSV_データ.dec売上 - udtCSV_データ.dec返品
        udtCSV_データ.dec原価 = CDec(rowData("GENKA")) - udtCSV_小計.dec原価
        udtCSV_データ.dec粗利 = udtCSV_データ.dec純売 - udtCSV_データ.dec原価
        udtCSV_データ.dec売上予算 = CDec(rowData("URI_YOSAN")) - udtCSV_小計.dec売上予算
        udtCSV_データ.dec粗利予算 = CDec(rowData("ARARI_YOSAN")) - udtCSV_小計.dec粗利予算
        strBuffer = strBuffer & "," & fncCSV_行編集(udtCSV_データ)
        strBuffer = strBuffer & vbNewLine
        '合計
        If intTENPO <> C_全店合計キー Then
            ' The same month total is fetched again and printed unchanged as the total line.
            rowData = gdtb集計_担当_月間.Rows.Find(New Object() {lngTANTO})
            If rowData Is Nothing Then
                rowData = gdtb集計_担当_月間.NewRow
            End If
        Else
            rowData = gFncDtbテーブル集計(gdtb集計_担当_月間)
        End If
        strTEXT = gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm18
        strBuffer = strBuffer & strTENPO_To
        strBuffer = strBuffer & "," & strTENPO_Nm
        strBuffer = strBuffer & "," & strTANTO_To
        strBuffer = strBuffer & "," & strTANTO_Nm
        strBuffer = strBuffer & "," & strTEXT
        strBuffer = strBuffer & ","     '日付
        udtCSV_データ.dec数量 = rowData("KOSU")
        udtCSV_データ.dec客数 = rowData("KYAKU")
        udtCSV_データ.dec会員 = rowData("KAIIN")
        udtCSV_データ.dec売上 = rowData("URIAGE")
        udtCSV_データ.dec返品 = rowData("HENPIN")
        udtCSV_データ.dec値引 = rowData("NEBIKI")
        udtCSV_データ.dec純売 = udtCSV_データ.dec売上 - udtCSV_データ.dec返品
        udtCSV_データ.dec原価 = rowData("GENKA")
        udtCSV_データ.dec粗利 = udtCSV_データ.dec純売 - udtCSV_データ.dec原価
        udtCSV_データ.dec売上予算 = rowData("URI_YOSAN")
        udtCSV_データ.dec粗利予算 = rowData("ARARI_YOSAN")
        strBuffer = strBuffer & "," & fncCSV_行編集(udtCSV_データ)
        strBuffer = strBuffer & vbNewLine

        '月間客単価
        strBuffer = strBuffer & strTENPO_To
        ' Per-customer line: it has no empty date column, so the single value lands in the column
        ' after the label.
        strBuffer = strBuffer & "," & strTENPO_Nm
        strBuffer = strBuffer & "," & strTANTO_To
        strBuffer = strBuffer & "," & strTANTO_Nm
        strBuffer = strBuffer & "," & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm19
        '現年の計算 
        If udtCSV_データ.dec客数 = 0 Then
            ' With zero customers only a separator is written, which avoids division by zero.
            strBuffer = strBuffer & ","     '日付
        Else
            '4捨5入四則演算関数をコール
            dec条件 = udtCSV_データ.dec売上 / udtCSV_データ.dec客数                    '客単価
            With gobj共通4Out5in
                .mdecInData = dec条件                                                   'データセット
                .mintInType = 1                                                         'タイプセット
                .mintInKETA = 0                                                         '小数点以下桁数セット
                '４捨５入で四則演算実行
                .sub4Out5In()
                strBuffer = strBuffer _
                            & "," _
                            & Format(.mdecOutData, "0")
            End With
        End If
        strBuffer = strBuffer & vbNewLine

        '前年同月
        decZenUri = udtCSV_データ.dec売上                                               '当月売上

        ' decZenUri keeps the current month's total sales before the structure is overwritten with
        ' prior-year values.
        If intTENPO <> C_全店合計キー Then
            rowData = gdtb集計_担当_前年.Rows.Find(New Object() {lngTANTO})
            If rowData Is Nothing Then
                rowData = gdtb集計_担当_前年.NewRow
            End If
        Else
            rowData = gFncDtbテーブル集計(gdtb集計_担当_前年)
        End If

        strBuffer = strBuffer & strTENPO_To
        strBuffer = strBuffer & "," & strTENPO_Nm
        strBuffer = strBuffer & "," & strTANTO_To
        strBuffer = strBuffer & "," & strTANTO_Nm
        strBuffer = strBuffer & "," & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm20
        udtCSV_データ.dec数量 = rowData("KOSU")
        udtCSV_データ.dec客数 = rowData("KYAKU")
        udtCSV_データ.dec会員 = rowData("KAIIN")
        udtCSV_データ.dec売上 = rowData("URIAGE")
        udtCSV_データ.dec返品 = rowData("HENPIN")
        udtCSV_データ.dec値引 = rowData("NEBIKI")
        udtCSV_データ.dec純売 = udtCSV_データ.dec売上 - udtCSV_データ.dec返品
        udtCSV_データ.dec原価 = rowData("GENKA")
        udtCSV_データ.dec粗利 = udtCSV_データ.dec純売 - udtCSV_データ.dec原価
        udtCSV_データ.dec売上予算 = rowData("URI_YOSAN")
        udtCSV_データ.dec粗利予算 = rowData("ARARI_YOSAN")

        ' The comparison is placed where other rows have the date column, followed by the full 11
        ' prior-year columns. A zero prior-year sales figure leaves it empty.
        If udtCSV_データ.dec売上 = 0 Then
            strBuffer = strBuffer & ","     '前年売上
        Else
            '4捨5入四則演算関数をコール
            dec条件 = (decZenUri * 100) / udtCSV_データ.dec売上                     '前年度売上-昨対
            With gobj共通4Out5in
                .mdecInData = dec条件                                               'データセット
                .mintInType = 1                                                     'タイプセット
                .mintInKETA = 1                                                     '小数点以下桁数セット
                '４捨５入で四則演算実行
                .sub4Out5In()
                strBuffer = strBuffer _
                            & "," _
                            & Format(.mdecOutData, "0.0") & "%"                     '前年度売上-昨対
            End With
        End If

        strBuffer = strBuffer & "," & fncCSV_行編集(udtCSV_データ)
        strBuffer = strBuffer & vbNewLine

        '累計　
        If intTENPO <> C_全店合計キー Then
            ' Running totals come from gdtb集計_担当_累計, which subプリント実行処理 fills from the
            ' start-of-year to end-of-month runs.
            rowData = gdtb集計_担当_累計.Rows.Find(New Object() {lngTANTO})
            If rowData Is Nothing Then
                rowData = gdtb集計_担当_累計.NewRow
            End If
        Else
            rowData = gFncDtbテーブル集計(gdtb集計_担当_累計)
        End If

        strBuffer = strBuffer & strTENPO_To
        strBuffer = strBuffer & "," & strTENPO_Nm
        strBuffer = strBuffer & "," & strTANTO_To
        strBuffer = strBuffer & "," & strTANTO_Nm
        strBuffer = strBuffer & "," & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm21
        strBuffer = strBuffer & ","     '日付
        udtCSV_データ.dec数量 = rowData("KOSU")
        udtCSV_データ.dec客数 = rowData("KYAKU")
        udtCSV_データ.dec会員 = rowData("KAIIN")
        udtCSV_データ.dec売上 = rowData("URIAGE")
        udtCSV_データ.dec返品 = rowData("HENPIN")
        udtCSV_データ.dec値引 = rowData("NEBIKI")
        udtCSV_データ.dec純売 = udtCSV_データ.dec売上 - udtCSV_データ.dec返品
        udtCSV_データ.dec原価 = rowData("GENKA")
        udtCSV_データ.dec粗利 = udtCSV_データ.dec純売 - udtCSV_データ.dec原価
        udtCSV_データ.dec売上予算 = rowData("URI_YOSAN")
        udtCSV_データ.dec粗利予算 = rowData("ARARI_YOSAN")

        strBuffer = strBuffer & "," & fncCSV_行編集(udtCSV_データ)

        ' The last line has no trailing line break.
        fncCSV_フッター行編集 = strBuffer
    End Function

    ''' <summary>
    ''' Defines the columns and primary keys of the six shared aggregation tables; Load calls it
    ''' once. Clear removes rows but not columns, so calling it again on the same tables would add
    ''' duplicate columns and throw.
    ''' </summary>
    Private Sub sub集計テーブル初期化()
        Dim columns(1) As DataColumn

        ' The report-key table: one row per store and staff pair, plus the (C_全店合計キー, 0) pair.
        ' TUKI_ARI starts False and is set only when the key had sales.
        With gdtb作表メイン
            .Clear()
            columns(0) = .Columns.Add("TENPO", GetType(Integer))
            .Columns("TENPO").DefaultValue = 0
            columns(1) = .Columns.Add("TANTO", GetType(Long))
            .Columns("TANTO").DefaultValue = 0
            .PrimaryKey = columns
            .Columns.Add("TUKI_ARI", GetType(Boolean))
            .Columns("TUKI_ARI").DefaultValue = False
        End With
        ' Day-level amounts keyed by store, staff and date, so Rows.Find can fetch one cell of the
        ' daily grid.
        With gdtb集計_月間
            .Clear()
            ReDim columns(2)
            columns(0) = .Columns.Add("TENPO", GetType(Integer))
            .Columns("TENPO").DefaultValue = 0
            columns(1) = .Columns.Add("TANTO", GetType(Long))
            .Columns("TANTO").DefaultValue = 0
            columns(2) = .Columns.Add("DATE", GetType(Date))
            .PrimaryKey = columns
            Call sub集計テーブル初期化_Sub(gdtb集計_月間)
        End With
        ' The three staff tables are keyed by staff alone, so they sum a staff member's figures
        ' across every store.
        With gdtb集計_担当_累計
            .Clear()
            ReDim columns(0)
            columns(0) = .Columns.Add("TANTO", GetType(Long))
            .Columns("TANTO").DefaultValue = 0
            .PrimaryKey = columns
            Call sub集計テーブル初期化_Sub(gdtb集計_担当_累計)
        End With
        With gdtb集計_担当_前年
            .Clear()
            ReDim columns(0)
            columns(0) = .Columns.Add("TANTO", GetType(Long))
            .Columns("TANTO").DefaultValue = 0
            .PrimaryKey = columns
            Call sub集計テーブル初期化_Sub(gdtb集計_担当_前年)
        End With
        With gdtb集計_担当_月間
            .Clear()
            ReDim columns(0)
            columns(0) = .Columns.Add("TANTO", GetType(Long))
            .Columns("TANTO").DefaultValue = 0
            .PrimaryKey = columns
            Call sub集計テーブル初期化_Sub(gdtb集計_担当_月間)
        End With

        ' The date table holds only the weekday and weather text per store and day, not amounts.
        With gdtb集計_日付
            .Clear()
            ReDim columns(1)
            columns(0) = .Columns.Add("TENPO", GetType(Integer))
            .Columns("TENPO").DefaultValue = 0
            columns(1) = .Columns.Add("DATE", GetType(Date))
            .PrimaryKey = columns
            .Columns.Add("YOUBI", GetType(String))
            .Columns("YOUBI").DefaultValue = ""
            .Columns.Add("TENKOU", GetType(String))
            .Columns("TENKOU").DefaultValue = ""
        End With
    End Sub

    ''' <summary>
    ''' Adds the nine Decimal amount columns with default 0. A NewRow row therefore starts at zero
    ''' and the running additions in subデータ項目セット need no null checks.
    ''' </summary>
    Private Sub sub集計テーブル初期化_Sub(ByVal dtbTable As DataTable)
        With dtbTable
            .Columns.Add("KOSU", GetType(Decimal))
            .Columns("KOSU").DefaultValue = 0
            .Columns.Add("KYAKU", GetType(Decimal))
            .Columns("KYAKU").DefaultValue = 0
            .Columns.Add("KAIIN", GetType(Decimal))
            .Columns("KAIIN").DefaultValue = 0
            .Columns.Add("URIAGE", GetType(Decimal))                        '純売上
            .Columns("URIAGE").DefaultValue = 0
            .Columns.Add("HENPIN", GetType(Decimal))                        '返品
            .Columns("HENPIN").DefaultValue = 0
            .Columns.Add("NEBIKI", GetType(Decimal))                        '値引
            .Columns("NEBIKI").DefaultValue = 0
            .Columns.Add("GENKA", GetType(Decimal))                         '原価
            .Columns("GENKA").DefaultValue = 0
            .Columns.Add("URI_YOSAN", GetType(Decimal))                     '売上予算
            .Columns("URI_YOSAN").DefaultValue = 0
            .Columns.Add("ARARI_YOSAN", GetType(Decimal))                   '粗利予算
            .Columns("ARARI_YOSAN").DefaultValue = 0
        End With
    End Sub

    ''' <summary>
    ''' Fills gdtb集計_日付 with one row per store per day of the current month range, then one row per
    ''' day for C_全店合計キー. It then reads the weather name for each store and day from the database
    ''' and stores it in TENKOU. Month bounds are yyyymmdd integers formatted with "0000/00/00",
    ''' which adds the slashes before CDate.
    ''' </summary>
    Private Sub sub月間日付テーブルセット()
        Dim dtm日付 As Date
        Dim dtmSTART As Date
        Dim dtmEND As Date
        Dim dtbTENPO As DataTable
        Dim Pkey(1) As Object
        Dim rowDataWork As DataRow
        Dim strSQL As String = ""
        Dim cmdMain As New System.Data.OracleClient.OracleCommand
        Dim objReader As OracleDataReader = Nothing
        Dim intI As Integer

        dtmSTART = CDate(Format(gobj日付管理.mintStart月日付, "0000/00/00"))
        dtmEND = CDate(Format(gobj日付管理.mintEnd月日付, "0000/00/00"))

        dtbTENPO = New DataTable

        With gobjTenpo
            .mintKAISYA = gintIni会社
            ' If the store list cannot be loaded, the error is logged and the table stays empty,
            ' so CSV date and weather columns come out blank.
            If .FncTENPO_DataTable_Get(dtbTENPO, True) = False Then
                gobjCommDB.psbログ出力ERR(gstrPGMID, "FncTENPO_DataTable_Get エラーリターン")
                Exit Sub
            End If
        End With
        For intI = 0 To dtbTENPO.Rows.Count - 1
            dtm日付 = dtmSTART
            Do                              '日付 LOOP
                rowDataWork = gdtb集計_日付.NewRow
                rowDataWork("TENPO") = dtbTENPO.Rows(intI)("TENPO")
                rowDataWork("DATE") = dtm日付
                ' "ddd" gives the abbreviated weekday name in the current culture.
                rowDataWork("YOUBI") = Format(dtm日付, "ddd")
                gdtb集計_日付.Rows.Add(rowDataWork)

                dtm日付 = dtm日付.AddDays(1)
            Loop While dtm日付 <= dtmEND
        Next
        ' Total-key rows let the store-total lines find a weekday even though no real store has
        ' that key.
        dtm日付 = dtmSTART
        Do                              '日付 LOOP
            rowDataWork = gdtb集計_日付.NewRow
            rowDataWork("TENPO") = C_全店合計キー
            rowDataWork("DATE") = dtm日付
            rowDataWork("YOUBI") = Format(dtm日付, "ddd")
            gdtb集計_日付.Rows.Add(rowDataWork)

            dtm日付 = dtm日付.AddDays(1)
        Loop While dtm日付 <= dtmEND

        'SQL組立
        strSQL = strSQL & "SELECT     A.TENPO                 AS TENPO    " & vbNewLine
        ' Stores 0 to 99999 of the configured company are read for dates between the month bounds
        ' written as yyyyMMdd. The (+) marks make SNAME an outer join, and NVL turns a missing
        ' name into a single space.
        strSQL = strSQL & "         , A.YMD                   AS YMD      " & vbNewLine
        strSQL = strSQL & "         , NVL(B.NM,' ')           AS TENKI    " & vbNewLine

        strSQL = strSQL & "  FROM     EIGYO  A                            " & vbNewLine
        strSQL = strSQL & "         , SNAME  B                            " & vbNewLine

        strSQL = strSQL & "  WHERE    A.KAISYA = " & gintIni会社 & vbNewLine
        strSQL = strSQL & "    AND    A.TENPO BETWEEN 0 AND 99999          " & vbNewLine

        strSQL = strSQL & "    AND    A.YMD   BETWEEN " _
                & Format(dtmSTART, "yyyyMMdd") _
                & " AND " _
                & Format(dtmEND, "yyyyMMdd") & vbNewLine

        strSQL = strSQL & "    AND    B.KAISYA(+)  = A.KAISYA             " & vbNewLine
        strSQL = strSQL & "    AND    B.MAIN(+)    = 15                   " & vbNewLine
        strSQL = strSQL & "    AND    B.SUB(+)     = A.TENKICD1           " & vbNewLine

        ' A failed query logs the SQL and returns; the rows built above remain with an empty
        ' TENKOU.
        Try
            With cmdMain
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
                objReader = cmdMain.ExecuteReader()

            End With
        Catch objExcept As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, "DB検索エラー:" & strSQL)
            Exit Sub
        End Try

        With objReader
            Do Until .Read = False
                Pkey(0) = .Item("TENPO")
                ' The yyyymmdd value is converted the same way as the month bounds, so the key
                ' matches the DATE values stored above; rows with no match are ignored.
                Pkey(1) = CDate(Format(.Item("YMD"), "0000/00/00"))

                rowDataWork = gdtb集計_日付.Rows.Find(Pkey)
                If rowDataWork Is Nothing Then
                Else
                    rowDataWork("TENKOU") = .Item("TENKI")
                End If
            Loop

            If objReader.IsClosed = False Then objReader.Close()
        End With


    End Sub

    ''' <summary>
    ''' Builds the cumulative staff table from the results of the two cumulative runs. Pass 1
    ''' creates an empty row for each staff member with any sales in the store range, and pass 2
    ''' adds every sales-result row of a staff member that has a row. Pass 3 adds the member counts
    ''' from the second table. The resulting key set decides which staff the monthly and prior-year
    ''' steps include.
    ''' </summary>
    Private Sub subDtbData_To_累計()
        Dim rowData As DataRow
        Dim rowDataWork As DataRow
        Dim Pkey(0) As Object
        Dim intI As Integer
        With gFrm集計明細
            For intI = 0 To .gudtOutTable_1.Rows.Count - 1
                rowData = .gudtOutTable_1.Rows(intI)
                '売上チェック
                If fnc売上有無チェック(rowData) = True Then
                    ' Creating the rows first and adding amounts afterwards means a staff member's
                    ' rows from any store count, once one in-range row with sales made the staff
                    ' member eligible.
                    Pkey(0) = CLng(rowData("GTANTO"))
                    rowDataWork = gdtb集計_担当_累計.Rows.Find(Pkey)
                    If rowDataWork Is Nothing Then
                        '新規作成
                        rowDataWork = gdtb集計_担当_累計.NewRow
                        rowDataWork("TANTO") = CLng(rowData("GTANTO"))
                        gdtb集計_担当_累計.Rows.Add(rowDataWork)
                    End If
                End If
            Next
            For intI = 0 To .gudtOutTable_1.Rows.Count - 1
                Pkey(0) = CLng(.gudtOutTable_1.Rows(intI)("GTANTO"))
                rowDataWork = gdtb集計_担当_累計.Rows.Find(Pkey)
                ' Staff without a row were never eligible in pass 1 and are skipped.
                If rowDataWork Is Nothing Then Continue For '集計対象の担当者以外は加算しない

                Call subデータ項目セット(rowDataWork, intI)
            Next
            For intI = 0 To .gudtOutTable_2.Rows.Count - 1
                Pkey(0) = CLng(.gudtOutTable_2.Rows(intI)("GTANTO"))
                rowDataWork = gdtb集計_担当_累計.Rows.Find(Pkey)
                If rowDataWork Is Nothing Then Continue For '集計対象の担当者以外は加算しない
                ' The second result's customer count goes into KAIIN, while the first result's
                ' customer count goes into KYAKU through subデータ項目セット.
                rowDataWork("KAIIN") = CDec(rowDataWork("KAIIN")) + CDec(.gudtOutTable_2.Rows(intI)("KYAKU_KSUU"))
            Next

        End With
    End Sub

    ''' <summary>
    ''' True when the row's store is in the entered range and any of quantity, customers, sales,
    ''' returns, discounts or cost is nonzero. Example: an in-range store whose only figure is a
    ''' return of −200 still counts.
    ''' </summary>
    Private Function fnc売上有無チェック(ByVal rowData As DataRow) As Boolean
        Dim blnReturn As Boolean = False
                If CInt(rowData("GTENPO")) >= gintTENPO_From And CInt(rowData("GTENPO")) <= gintTENPO_To Then
                    If CDec(rowData("URIALL_KOSU")) <> 0 Or CDec(rowData("KYAKU_KSUU")) <> 0 Or CDec(rowData("URI_URKEI")) <> 0 _
                            Or CDec(rowData("URI_H_URKEI")) <> 0 Or CDec(rowData("URI_N_UNEBIK")) <> 0 Or CDec(rowData("URIALL_DKEI")) <> 0 Then
                        blnReturn = True
                    End If
                End If
        Return blnReturn
    End Function

    ''' <summary>
    ''' Adds row i of the first aggregation result into the target row, field by field. Returns and
    ''' discounts are multiplied by −1, so a source return of −500 adds 500 to HENPIN. Index i must
    ''' refer to gudtOutTable_1, and KAIIN is left unchanged.
    ''' </summary>
    Private Sub subデータ項目セット(ByVal rowData As DataRow _
                                , ByVal i As Integer)
        With gFrm集計明細
            rowData("KOSU") = CDec(rowData("KOSU")) + _
                    CDec(.gudtOutTable_1.Rows(i)("URIALL_KOSU"))                        '加算　数量
            rowData("KYAKU") = CDec(rowData("KYAKU")) + _
                    CDec(.gudtOutTable_1.Rows(i)("KYAKU_KSUU"))                         '加算　客数
            rowData("URIAGE") = CDec(rowData("URIAGE")) + _
                    CDec(.gudtOutTable_1.Rows(i)("URI_URKEI"))                          '加算　売上計
            ' Storing returns as positive values makes net sales a plain subtraction, sales minus
            ' returns, in the CSV code.
            rowData("HENPIN") = CDec(rowData("HENPIN")) + _
                    CDec(.gudtOutTable_1.Rows(i)("URI_H_URKEI")) * -1                   '加算　返品
            rowData("NEBIKI") = CDec(rowData("NEBIKI")) + _
                    CDec(.gudtOutTable_1.Rows(i)("URI_N_UNEBIK")) * -1                  '加算　値引
            rowData("GENKA") = CDec(rowData("GENKA")) + _
                    CDec(.gudtOutTable_1.Rows(i)("URIALL_DKEI"))                        '加算　原価
            rowData("URI_YOSAN") = CDec(rowData("URI_YOSAN")) + _
                    CDec(.gudtOutTable_1.Rows(i)("YOS_T_URKEI"))                        '加算　売上予算
            rowData("ARARI_YOSAN") = CDec(rowData("ARARI_YOSAN")) + _
                    CDec(.gudtOutTable_1.Rows(i)("YOS_T_SORI"))                         '加算　粗利予算
        End With
    End Sub

    Private Sub subDtbData_To_前年()
        Dim rowData As DataRow
        Dim rowDataWork As DataRow
        Dim Pkey(0) As Object
        Dim intI As Integer
        With gFrm集計明細
            For intI = 0 To .gudtOutTable_1.Rows.Count - 1
                ' Only staff present in the cumulative table are taken, so prior-year lines exist
                ' only for staff who qualified this year.
                If fnc集計対象チェック(CLng(.gudtOutTable_1.Rows(intI)("GTANTO"))) = True Then
                    Pkey(0) = CLng(.gudtOutTable_1.Rows(intI)("GTANTO"))
                    rowDataWork = gdtb集計_担当_前年.Rows.Find(Pkey)
                    ' Unlike the cumulative step, rows are created on first sight and filled from
                    ' the same source row.
                    If rowDataWork Is Nothing Then
                        rowData = gdtb集計_担当_前年.NewRow
                        rowData("TANTO") = CLng(.gudtOutTable_1.Rows(intI)("GTANTO"))
                        Call subデータ項目セット(rowData, intI)
                        gdtb集計_担当_前年.Rows.Add(rowData)
                    Else
                        '更新
                        Call subデータ項目セット(rowDataWork, intI)
                    End If
                End If
            Next
            For intI = 0 To .gudtOutTable_2.Rows.Count - 1
                If fnc集計対象チェック(CLng(.gudtOutTable_2.Rows(intI)("GTANTO"))) = True Then
                    Pkey(0) = CLng(.gudtOutTable_2.Rows(intI)("GTANTO"))
                    rowDataWork = gdtb集計_担当_前年.Rows.Find(Pkey)
                    If rowDataWork Is Nothing Then
                        rowData = gdtb集計_担当_前年.NewRow
                        rowData("TANTO") = CLng(.gudtOutTable_2.Rows(intI)("GTANTO"))
                        ' A staff member found only in the member-count result gets a row with
                        ' KAIIN set and every other amount left at its default of 0.
                        rowData("KAIIN") = CDec(.gudtOutTable_2.Rows(intI)("KYAKU_KSUU"))
                        gdtb集計_担当_前年.Rows.Add(rowData)
                    Else
                        rowDataWork("KAIIN") = CDec(rowDataWork("KAIIN")) + CDec(.gudtOutTable_2.Rows(intI)("KYAKU_KSUU"))
                    End If
                End If
            Next

        End With
    End Sub

    ''' <summary>
    ''' Membership test against the cumulative staff table, which must be filled before the monthly
    ''' and prior-year steps call this.
    ''' </summary>
    Private Function fnc集計対象チェック(ByVal lngTANTO As Long) As Boolean
        Dim blnReturn As Boolean = False
        '対象担当者があるかチェック
        Dim rowDataWork As DataRow
        Dim Pkey(0) As Object

        Pkey(0) = lngTANTO
        rowDataWork = gdtb集計_担当_累計.Rows.Find(Pkey)
        If rowDataWork Is Nothing Then
        Else
            blnReturn = True
        End If
        Return blnReturn
    End Function

    ''' <summary>
    ''' Distributes the monthly per-day results into three places: the store, staff and date grid,
    ''' the store-total row for each date, and the per-staff month totals. Report keys are
    ''' registered along the way. Staff outside the cumulative table are skipped, while the staff
    ''' totals also take rows from stores outside the entered range.
    ''' </summary>
    Private Sub subDtbData_To_月間()
        Dim rowData As DataRow
        Dim rowDataWork As DataRow
        Dim Pkey() As Object
        Dim intI As Integer
        With gFrm集計明細
            For intI = 0 To .gudtOutTable_1.Rows.Count - 1
                If fnc集計対象チェック(CLng(.gudtOutTable_1.Rows(intI)("GTANTO"))) = False Then Continue For

                ' The store range check guards only the grid and key updates; the staff-total
                ' section further down runs for every eligible row.
                If fnc対象店舗チェック(CInt(.gudtOutTable_1.Rows(intI)("GTENPO"))) = True Then
                    If gblnItemTenpo = True Then
                        '作成
                        rowData = gdtb集計_月間.NewRow
                        ' Rows are added without a prior Find, so the sales result must hold at
                        ' most one row per store, staff and date, or Rows.Add would violate the
                        ' primary key.
                        rowData("TENPO") = CInt(.gudtOutTable_1.Rows(intI)("GTENPO"))
                        rowData("TANTO") = CLng(.gudtOutTable_1.Rows(intI)("GTANTO"))
                        rowData("DATE") = CDate(Format(CInt(.gudtOutTable_1.Rows(intI)("GDATE")), "0000/00/00"))
                        Call subデータ項目セット(rowData, intI)
                        gdtb集計_月間.Rows.Add(rowData)

                        ' Registering the key here means any in-range sales row, even one with all
                        ' zeros, creates a report key.
                        Call sub作表キーセット(CInt(.gudtOutTable_1.Rows(intI)("GTENPO")) _
                                            , CLng(.gudtOutTable_1.Rows(intI)("GTANTO")))
                    End If
                    ' The store-total row for each date accumulates every in-range store and
                    ' staff, keyed as (C_全店合計キー, 0, date).
                    If gblnAllTenpo = True Then
                        '店舗合計
                        ReDim Pkey(2)
                        Pkey(0) = C_全店合計キー
                        Pkey(1) = 0
                        Pkey(2) = CDate(Format(CInt(.gudtOutTable_1.Rows(intI)("GDATE")), "0000/00/00"))
                        rowDataWork = gdtb集計_月間.Rows.Find(Pkey)
                        If rowDataWork Is Nothing Then
                            '新規作成
                            rowData = gdtb集計_月間.NewRow
                            rowData("TENPO") = C_全店合計キー
                            rowData("TANTO") = 0
                            rowData("DATE") = CDate(Format(CInt(.gudtOutTable_1.Rows(intI)("GDATE")), "0000/00/00"))
                            Call subデータ項目セット(rowData, intI)
                            gdtb集計_月間.Rows.Add(rowData)
                        Else
                            Call subデータ項目セット(rowDataWork, intI)
                        End If
                        Call sub作表キーセット(C_全店合計キー, 0) '作表キーセット
                    End If
                    '当期店舗に売上有なら作表キーセット
                    rowData = .gudtOutTable_1.Rows(intI)
                    ' TUKI_ARI is set only for individual keys created above. When only store
                    ' totals are selected, Find returns Nothing and nothing is marked.
                    If fnc売上有無チェック(rowData) = True Then
                        ReDim Pkey(1)
                        Pkey(0) = CInt(.gudtOutTable_1.Rows(intI)("GTENPO"))
                        Pkey(1) = CLng(.gudtOutTable_1.Rows(intI)("GTANTO"))
                        rowDataWork = gdtb作表メイン.Rows.Find(Pkey)
                        If rowDataWork Is Nothing Then
                        Else
                            rowDataWork("TUKI_ARI") = True
                        End If
                    End If
                End If


                'ここから担当者の合計作成
                ReDim Pkey(0)
                ' The per-staff month total used for the other-stores and total footer lines.
                Pkey(0) = CLng(.gudtOutTable_1.Rows(intI)("GTANTO"))
                rowDataWork = gdtb集計_担当_月間.Rows.Find(Pkey)
                If rowDataWork Is Nothing Then
                    rowData = gdtb集計_担当_月間.NewRow
                    rowData("TANTO") = CLng(.gudtOutTable_1.Rows(intI)("GTANTO"))
                    Call subデータ項目セット(rowData, intI)
                    gdtb集計_担当_月間.Rows.Add(rowData)
                Else
                    '更新
                    Call subデータ項目セット(rowDataWork, intI)
                End If

            Next
            ' The member-count loop only adds KAIIN and never registers report keys, so a staff
            ' member with member counts but no sales row gets no report lines.
            For intI = 0 To .gudtOutTable_2.Rows.Count - 1
                If fnc集計対象チェック(CLng(.gudtOutTable_2.Rows(intI)("GTANTO"))) = False Then Continue For
                ' When the grid row is missing it is created with only KAIIN set, and the other
                ' amounts default to zero.
                If fnc対象店舗チェック(CInt(.gudtOutTable_2.Rows(intI)("GTENPO"))) = True Then
                    If gblnItemTenpo = True Then
                        ReDim Pkey(2)
                        Pkey(0) = CInt(.gudtOutTable_2.Rows(intI)("GTENPO"))
                        Pkey(1) = CLng(.gudtOutTable_2.Rows(intI)("GTANTO"))
                        Pkey(2) = CDate(Format(CInt(.gudtOutTable_2.Rows(intI)("GDATE")), "0000/00/00"))
                        rowDataWork = gdtb集計_月間.Rows.Find(Pkey)
                        If rowDataWork Is Nothing Then
                            '作成
                            rowData = gdtb集計_月間.NewRow
                            rowData("TENPO") = CInt(.gudtOutTable_2.Rows(intI)("GTENPO"))
                            rowData("TANTO") = CLng(.gudtOutTable_2.Rows(intI)("GTANTO"))
                            rowData("DATE") = CDate(Format(CInt(.gudtOutTable_2.Rows(intI)("GDATE")), "0000/00/00"))
                            rowData("KAIIN") = CDec(.gudtOutTable_2.Rows(intI)("KYAKU_KSUU"))
                            gdtb集計_月間.Rows.Add(rowData)
                        Else
                            '更新
                            rowDataWork("KAIIN") = CDec(rowDataWork("KAIIN")) + CDec(.gudtOutTable_2.Rows(intI)("KYAKU_KSUU"))
                        End If
                    End If
                    If gblnAllTenpo = True Then
                        '店舗合計
                        ReDim Pkey(2)
                        Pkey(0) = C_全店合計キー
                        Pkey(1) = 0
                        Pkey(2) = CDate(Format(CInt(.gudtOutTable_2.Rows(intI)("GDATE")), "0000/00/00"))
                        rowDataWork = gdtb集計_月間.Rows.Find(Pkey)
                        If rowDataWork Is Nothing Then
                            '新規作成
                            rowData = gdtb集計_月間.NewRow
                            rowData("TENPO") = C_全店合計キー
                            rowData("TANTO") = 0
                            rowData("DATE") = CDate(Format(CInt(.gudtOutTable_2.Rows(intI)("GDATE")), "0000/00/00"))
                            rowData("KAIIN") = CDec(.gudtOutTable_2.Rows(intI)("KYAKU_KSUU"))
                            gdtb集計_月間.Rows.Add(rowData)
                        Else
                            rowDataWork("KAIIN") = CDec(rowDataWork("KAIIN")) + CDec(.gudtOutTable_2.Rows(intI)("KYAKU_KSUU"))
                        End If
                    End If
                End If

                'ここから担当者の合計作成
                ReDim Pkey(0)
                Pkey(0) = CLng(.gudtOutTable_2.Rows(intI)("GTANTO"))
                rowDataWork = gdtb集計_担当_月間.Rows.Find(Pkey)
                If rowDataWork Is Nothing Then
                    rowData = gdtb集計_担当_月間.NewRow
                    rowData("TANTO") = CLng(.gudtOutTable_2.Rows(intI)("GTANTO"))
                    rowData("KAIIN") = CDec(.gudtOutTable_2.Rows(intI)("KYAKU_KSUU"))
                    gdtb集計_担当_月間.Rows.Add(rowData)
                Else
                    rowDataWork("KAIIN") = CDec(rowDataWork("KAIIN")) + CDec(.gudtOutTable_2.Rows(intI)("KYAKU_KSUU"))
                End If
            Next

        End With
    End Sub

    ''' <summary>
    ''' Inclusive test against the store range copied from the print-range form in subプリント実行処理.
    ''' </summary>
    Private Function fnc対象店舗チェック(ByVal intTENPO As Integer) As Boolean
        Dim blnReturn As Boolean = False
        If intTENPO >= gintTENPO_From And intTENPO <= gintTENPO_To Then blnReturn = True
        Return blnReturn
    End Function

    ''' <summary>
    ''' Adds the store and staff pair to the report-key table only if missing, so repeated calls for
    ''' the same pair are harmless.
    ''' </summary>
    Private Sub sub作表キーセット(ByVal intTENPO As Integer, ByVal lngTANTO As Long)
        Dim rowData As DataRow
        Dim rowDataWork As DataRow
        Dim Pkey(1) As Object
        Pkey(0) = intTENPO
        Pkey(1) = lngTANTO
        rowDataWork = gdtb作表メイン.Rows.Find(Pkey)
        If rowDataWork Is Nothing Then
            '新規作成
            rowData = gdtb作表メイン.NewRow
            rowData("TENPO") = intTENPO
            rowData("TANTO") = lngTANTO
            gdtb作表メイン.Rows.Add(rowData)
        End If
    End Sub

    ''' <summary>
    ''' Handles the function-key event raised by the print-range form. It clears the progress bar
    ''' and message, then branches on the key. Print, immediate print, PDF and CSV all validate
    ''' first and run the aggregation, and they continue only when report keys exist. gintPrintType
    ''' 1, 2 or 3 tells mFrmRptPrint whether to display, print or write PDF.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim FrmRptPrint As New mFrmRptPrint
        Dim intAns As Integer
        'メッセージ表示部 初期化
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            Select Case e
                Case C_F設定                    'Shift+F5 処理設定
                    ' The settings dialog is modal and disposed at once; cntsubFP_Disp(1) then
                    ' redraws the function-key panel.
                    Dim mFrmMT2125_設定 As New FrmMT2125_設定
                    mFrmMT2125_設定.ShowDialog()
                    mFrmMT2125_設定.Dispose()
                    mFrmMT2125_設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case C_F終了                    'F1
                    ' The staff number entered on the range form is copied back so FormClosed can
                    ' save it. Closing the range form first lets Shown's ShowDialog return.
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()
                Case C_F印刷                    'F5
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()                               'プリント処理
                        ' mdecRec_Cnt is the number of report keys counted at the end of
                        ' subプリント実行処理; zero means that method already showed message 15.
                        If mdecRec_Cnt > 0 Then 'プリンタ対象データあり
                            gintPrintType = 1       '印刷
                            FrmRptPrint.ShowDialog()
                            FrmRptPrint.Dispose()
                            FrmRptPrint = Nothing
                        End If
                    End If
                Case C_F即印刷                  'F6
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()                               'プリント処理
                        If mdecRec_Cnt > 0 Then 'プリンタ対象データあり
                            With gobjCommDB
                                ' Messages 24 and 25 bracket the immediate print, and Refresh
                                ' forces the panel to repaint before and after the modal dialog.
                                If .FncGET_MSG(24, 24) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()
                            gintPrintType = 2
                            FrmRptPrint.ShowDialog()
                            FrmRptPrint.Dispose()
                            FrmRptPrint = Nothing
                            With gobjCommDB
                                If .FncGET_MSG(25, 25) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()
                        End If
                    End If
                Case C_FＰＤＦ                    'F7
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()                               'プリント処理
                        If mdecRec_Cnt > 0 Then 'プリンタ対象データあり

                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The report dialog opens only when the file dialog returned status 0;
                            ' fncPDFFile_Out has already shown the message for other statuses.
                            intAns = fncPDFFile_Out()
                            If intAns = 0 Then
                                gintPrintType = 3
                                FrmRptPrint.ShowDialog()
                                FrmRptPrint.Dispose()
                                FrmRptPrint = Nothing
                            End If
                        Else
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                Case C_FＣＳＶ                    'F8
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()                               'プリント処理
                        If mdecRec_Cnt > 0 Then 'プリンタ対象データあり
                            ' The CSV path reuses the freshly aggregated global tables; no report
                            ' dialog is involved.
                            Call subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
            End Select
        End With
        e = 0
    End Sub

    ''' <summary>
    ''' Returns False and shows message 17 when the range form reports an input error, or when
    ''' neither the individual-store nor the store-total box is checked. With both unchecked, the
    ''' CSV writer would skip every key.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        Dim blnReturn As Boolean = True
        With gFrmプリント範囲
            If .mblnERR_On = True Then                                                  '全角/半角混在入力
                '条件未確定エラー
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                blnReturn = False
                Return blnReturn
            End If
            ' chk1_1 and chk1_2 are the same boxes copied to gblnItemTenpo and gblnAllTenpo in
            ' subプリント実行処理.
            If .chk1_1.Checked = False And .chk1_2.Checked = False Then
                '条件未確定エラー
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                blnReturn = False
                Return blnReturn
            End If
        End With
        Return blnReturn
    End Function

    ''' <summary>
    ''' Resets the aggregation form's parameters and requests per-store, per-staff sales results in
    ''' output table 1, with the date condition switched on. The caller must set the date bounds,
    ''' and for monthly runs the date grouping, after this call because subPara_new clears them.
    ''' </summary>
    Private Sub sub集計明細設定_売上()
        With gFrm集計明細
            Call .subPara_new()

            ' Table 1 is the result that subDtbData_To_累計, _前年 and _月間 read for amounts.
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True
            '棚卸
            .gintTanaDate = 0
            '検索
            .gPara基本(1).blnWhereFlag = True                                       '発生日
            '集計
            .gPara基本(03).intGroup = 0                                             '店舗
            .gPara基本(11).intGroup = 1                                             '担当者
            '取得条件
            .gPara取得(23).blnGetFlag = True                                        '売上　数量
            .gPara取得(24).blnGetFlag = True                                        '売上　売上計
            .gPara取得(25).blnGetFlag = True                                        '売上　原価計
            .gPara取得(29).blnGetFlag = True                                        '返品　売上計
            .gPara取得(39).blnGetFlag = True                                        '売上　客数
            .gPara取得(51).blnGetFlag = True                                        '返品　原価計
            .gPara明細(1).blnGetFlag = True                                         '売上　数量
            .gPara明細(2).blnGetFlag = True                                         '売上　売上金額
            .gPara明細(4).blnGetFlag = True                                         '売上　原価金額
            .gPara明細(6).blnGetFlag = True                                         '返品　売上金額
            .gPara明細(7).blnGetFlag = True                                         '累積　客数
            .gPara明細(11).blnGetFlag = True                                        '売上　原価金額
            ' The index hint text is passed through unchanged to the aggregation form's query.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            ' The staff filter is applied last so it survives the reset done by subPara_new.
            Call sub集計明細_担当者検索条件()
        End With
    End Sub

    ''' <summary>
    ''' Same setup as the sales run, but the result goes to output table 2 and only member counts
    ''' are requested. The extra condition keeps rows whose count is from 1 to 9999999999999, so
    ''' zero-count rows are excluded.
    ''' </summary>
    Private Sub sub集計明細設定_会員数()
        With gFrm集計明細
            Call .subPara_new()

            .gintDataTableNo = 2
            .gintBaraType = 0
            .gblnFrmDisp = True
            '棚卸
            .gintTanaDate = 0
            '検索
            .gPara基本(1).blnWhereFlag = True                                       '発生日
            '集計
            .gPara基本(03).intGroup = 0
            .gPara基本(11).intGroup = 1
            '検索
            .gPara基本(12).blnWhereFlag = True                                      '客数
            .gPara基本(12).lngFrom = 1
            .gPara基本(12).lngTo = 9999999999999
            '取得条件
            .gPara取得(39).blnGetFlag = True                                        '会員数
            '明細
            .gPara明細(6).blnGetFlag = True                                         '客数
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            Call sub集計明細_担当者検索条件()
        End With
    End Sub

    Private Sub sub集計明細_店舗検索条件()
        With gFrm集計明細
            If gudt項目Data(C_店舗).mintFlag = 1 Then
                If gintIni処理店舗 = 99999 Then
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(03).blnWhereFlag = False
                    Else
                        .gPara基本(03).blnWhereFlag = True
                        .gPara基本(03).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                        .gPara基本(03).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                    End If
                Else
                    .gPara基本(03).blnWhereFlag = True
                    .gPara基本(03).lngFrom = gintIni処理店舗
                    .gPara基本(03).lngTo = gintIni処理店舗
                End If
            End If
        End With
    End Sub

    Private Sub sub集計明細_担当者検索条件()
        With gFrm集計明細
            ' Applies a staff filter only when the staff item is enabled and the range is not the
            ' full 0 to 9999999999999. Example: with the default bounds 0 and 99999 the filter is
            ' applied, because the upper bound is below the maximum.
            If gudt項目Data(C_担当者).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                    .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                End If
            End If
        End With
    End Sub

    Private Function fncPDFFile_Out() As Integer
        Dim intR As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        ' Same dialog routine as the CSV export, with the configured PDF folder, the compacted
        ' title plus "ＰＤＦ書出し", and a file name ending in ".PDF".
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()
        intR = gobjCommDB.mintCSV_Write_Status
        If intR = 0 Then
            'ﾌｧｲﾙ書込み中
            With gobjCommDB
                If .FncGET_MSG(29, 29) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ElseIf intR = 1 Then
            'キャンセルされました。
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intR = 2 Then
            'ファイルのパスが間違っているか、ディスクの空き容量が不足しています。
            With gobjCommDB
                ' Status 2 uses message 23 here, whereas the CSV export uses message 22 for the
                ' same status.
                If .FncGET_MSG(23, 23) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else
            'エラーが発生しました。
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If
        ' The caller goes ahead with PDF output only when this returns 0.
        fncPDFFile_Out = intR
    End Function

    ''' <summary>
    ''' Runs the whole aggregation in six progress steps. It copies the ranges and options into
    ''' globals, clears the tables, derives date ranges from the entered day and builds the weekday
    ''' and weather table. Next come the cumulative and monthly runs of the aggregation form, then
    ''' the prior-year runs for the same day one year back. Finally every table is sorted and the
    ''' report keys are counted.
    ''' </summary>
    Private Sub subプリント実行処理()
        Dim dtb As DataTable
        Dim dv As DataView
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 6
            .CntFP.mcntFPintPbar(1) = 1

            .CntFP.cntsubFP_Disp(6)

            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

            ' CInt and CLng on the text boxes assume numeric text; the range form's own input
            ' checks are expected to guarantee it.
            gintTENPO_From = CInt(.txt店舗From.Text)                    '検索条件セット（店舗From）
            gintTENPO_To = CInt(.txt店舗To.Text)                        '検索条件セット（店舗To)
            glngTANTO_From = CLng(.txt担当者From.Text)                  '検索条件セット（社員番号From）
            glngTANTO_To = CLng(.txt担当者To.Text)                      '検索条件セット（社員番号To)
            ' The three check boxes steer both the aggregation, through individual and total rows,
            ' and the CSV filters.
            gblnItemTenpo = .chk1_1.Checked
            gblnAllTenpo = .chk1_2.Checked
            gblnZeroOff = .chk2_1.Checked

            ' Clear keeps the schema and primary keys defined in sub集計テーブル初期化, so each run starts
            ' with empty tables of the same shape.
            gdtb作表メイン.Clear()
            gdtb集計_月間.Clear()
            gdtb集計_担当_累計.Clear()
            gdtb集計_担当_前年.Clear()
            gdtb集計_担当_月間.Clear()
            gdtb集計_日付.Clear()
            mdecRec_Cnt = 0

            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日
            ' The entered date with its slashes removed is assigned as a yyyymmdd number; start
            ' and end are the same day, and gobj日付管理 derives the month and year bounds read below.
            gobj日付管理.mintStartDate = Replace(.txt日付From.Text, "/", "")
            gobj日付管理.mintEndDate = gobj日付管理.mintStartDate
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()    '日付関数コール

            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)

            'テーブル作成処理

            Call sub月間日付テーブルセット()
            ' Sorts by copying rows in view order into a Clone and replacing the global reference.
            ' Clone keeps the columns and primary key, so Rows.Find still works on the sorted
            ' copy.
            dv = gdtb集計_日付.DefaultView
            dtb = gdtb集計_日付.Clone
            dv.Sort = "TENPO , DATE "
            For Each rowData As DataRowView In dv
                dtb.ImportRow(rowData.Row)
            Next
            gdtb集計_日付.Clear()
            gdtb集計_日付 = dtb

            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)
            '累計集計
            Call sub集計明細設定_売上()
            ' Cumulative runs span from the year-start bound to the month-end bound and are not
            ' grouped by date.
            With gFrm集計明細                                                           '集計明細（クラス）の変数をFrmVARに置き換え
                .gPara基本(1).lngFrom = gobj日付管理.mintStart年日付                               '売上
                .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
                ' ShowDialog performs the aggregation; its results are read from gudtOutTable_1
                ' and gudtOutTable_2 only after both the sales run (table 1) and the member run
                ' (table 2) have finished.
                .ShowDialog()
            End With
            Call sub集計明細設定_会員数()
            With gFrm集計明細                                                           '集計明細（クラス）の変数をFrmVARに置き換え
                .gPara基本(1).lngFrom = gobj日付管理.mintStart年日付                               '売上
                .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
                .ShowDialog()
            End With
            ' The cumulative table must be filled before the monthly and prior-year steps, because
            ' fnc集計対象チェック tests staff against it.
            Call subDtbData_To_累計()

            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)

            '月間集計
            Call sub集計明細設定_売上()
            With gFrm集計明細                                                           '集計明細（クラス）の変数をFrmVARに置き換え
                .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付                               '売上
                .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
                ' Monthly runs also group by date, and subDtbData_To_月間 reads the GDATE value of
                ' each result row.
                .gPara基本(1).intGroup = 2                                              '日付
                .ShowDialog()
            End With
            Call sub集計明細設定_会員数()
            With gFrm集計明細                                                           '集計明細（クラス）の変数をFrmVARに置き換え
                .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付                               '売上
                .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
                .gPara基本(1).intGroup = 2                                              '日付
                .ShowDialog()
            End With
            Call subDtbData_To_月間()

            ' The report's day range is taken from the current month bounds now, before the
            ' prior-year calculation overwrites gobj日付管理.
            gdtmDate_From = CDate(Format(gobj日付管理.mintStart月日付, "0000/00/00"))
            gdtmDate_To = CDate(Format(gobj日付管理.mintEnd月日付, "0000/00/00"))

            .CntFP.mcntFPintPbar(1) = 5
            .CntFP.cntsubFP_Disp(6)

            'ここから前年処理
            Dim dtm日付 As Date
            Dim dtmDate_Work As Date

            ' The prior year is the entered date minus one year, so a leap day maps to the 28th of
            ' the same month.
            dtm日付 = .txt日付From.Text
            dtmDate_Work = dtm日付.AddYears(-1)
            ' The Date is turned into text and its slashes are removed. This relies on the short
            ' date format being year, month and day separated by slashes, so the result is a
            ' yyyymmdd number.
            gobj日付管理.mintStartDate = Replace(dtmDate_Work, "/", "")
            gobj日付管理.mintEndDate = gobj日付管理.mintStartDate
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()    '日付関数コール

            Call sub集計明細設定_売上()
            With gFrm集計明細                                                           '集計明細（クラス）の変数をFrmVARに置き換え
                .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付                               '売上
                .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
                .ShowDialog()
            End With
            Call sub集計明細設定_会員数()
            With gFrm集計明細                                                           '集計明細（クラス）の変数をFrmVARに置き換え
                .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付                               '売上
                .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
                .ShowDialog()
            End With
            ' Prior-year staff are limited to the current cumulative staff, and the prior-year
            ' cumulative bound is not used because the prior-year runs keep the month range.
            Call subDtbData_To_前年()

            'ここから集計終了
            '作表　
            dv = gdtb作表メイン.DefaultView
            ' The key table sorts by store then staff, which sets the CSV order. The total key
            ' uses C_全店合計キー, so it sorts wherever that value falls among the store numbers.
            dtb = gdtb作表メイン.Clone
            dv.Sort = "TENPO , TANTO "
            For Each rowData As DataRowView In dv
                dtb.ImportRow(rowData.Row)
            Next
            gdtb作表メイン.Clear()
            gdtb作表メイン = dtb
            ' The key count decides whether printing or export goes ahead in gFrmプリント範囲_Out.
            mdecRec_Cnt = gdtb作表メイン.Rows.Count

            '店舗担当
            dv = gdtb集計_月間.DefaultView
            dtb = gdtb集計_月間.Clone
            dv.Sort = "TENPO , TANTO , DATE "
            For Each rowData As DataRowView In dv
                dtb.ImportRow(rowData.Row)
            Next
            gdtb集計_月間.Clear()
            gdtb集計_月間 = dtb

            '担当 累計
            dv = gdtb集計_担当_累計.DefaultView
            dtb = gdtb集計_担当_累計.Clone
            dv.Sort = "TANTO "
            For Each rowData As DataRowView In dv
                dtb.ImportRow(rowData.Row)
            Next
            gdtb集計_担当_累計.Clear()
            gdtb集計_担当_累計 = dtb

            '担当 前年
            dv = gdtb集計_担当_前年.DefaultView
            dtb = gdtb集計_担当_前年.Clone
            dv.Sort = "TANTO "
            For Each rowData As DataRowView In dv
                dtb.ImportRow(rowData.Row)
            Next
            gdtb集計_担当_前年.Clear()
            gdtb集計_担当_前年 = dtb

            '担当 月間
            dv = gdtb集計_担当_月間.DefaultView
            dtb = gdtb集計_担当_月間.Clone
            dv.Sort = "TANTO "
            For Each rowData As DataRowView In dv
                dtb.ImportRow(rowData.Row)
            Next
            gdtb集計_担当_月間.Clear()
            gdtb集計_担当_月間 = dtb

            .CntFP.mcntFPintPbar(1) = 6
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            ' With no keys, message 15 is shown, focus returns to the store field or the date
            ' field when stores are locked, and the progress bar is reset.
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                If gFrmプリント範囲.txt店舗From.Enabled = True Then
                    gFrmプリント範囲.txt店舗From.Focus()
                Else
                    gFrmプリント範囲.txt日付From.Focus()
                End If
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
            End If

        End With
    End Sub

#End Region

    ''' <summary>
    ''' Set in Load from the common library's file version and system type; when True, Shown
    ''' disables function key 17.
    ''' </summary>
    Private mblnModeASP As Boolean = False                              'ASPモード

#Region "フォーム関連イベント"
    ''' <summary>
    ''' Saves the staff number, staff level and last CSV folder into the shared initial settings
    ''' before the common shutdown call. It closes the connection only when this form opened it,
    ''' then releases the shared objects. Setting gFrmプリント範囲 to Nothing is what Load and Shown test
    ''' after an early close.
    ''' </summary>
    Private Sub mFrmMT2125_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'XML担当者の書き込み
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        ' Formats must match what Load reads back; for example, staff 123 is stored as "00123".
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast          '追加201112

        gobjCommDB.psb共通終了()

        ' A connection that already existed when Load ran belongs to other code and is left open.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing
        gobjEigyo = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing
    End Sub

    ''' <summary>
    ''' Prepares shared state in a fixed order: paths, common start-up, the database connection, the
    ''' mode check, and connection and common-object sharing. Settings, the command line, the screen
    ''' definition, the system master and the table schemas follow. End stops the process when
    ''' start-up or the connection fails.
    ''' </summary>
    Private Sub mFrmMT2125_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The version string is later shown in the header panel of the range form.
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath                                                  'パス設定
        gobjCommDB.mstrPATH = gstrAPL_PATH
        'データベースオープン
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        ' If the shared connection is closed, the common class opens one and this form records
        ' ownership; otherwise the existing connection is given to the common class.
        If mcnnMate.State = ConnectionState.Closed Then                                         '共通クラスDBオープン中かチェック
            If gobjCommDB.pfcDBOpen <> True Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True                                                                   'DBオープン実施判断
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False                                                                  'DBオープン実施ではない
        End If

        'バージョン判断
        mblnModeASP = False
        Dim myFVI As System.Diagnostics.FileVersionInfo
        myFVI = System.Diagnostics.FileVersionInfo.GetVersionInfo(gstrAPL_PATH & "\clsCommDB.dll")
        ' Dots are removed before Val, so dotted parts 2, 0, 5 and 0 read as 2050, the threshold.
        ' Only then does system type 1 switch the mode on.
        If Val(myFVI.ProductVersion.Replace(".", "")) >= 2050 Then
            If gobjCommDB.gintSYS_TYPE = 1 Then
                mblnModeASP = True
            End If
        End If

        ' Every helper object and both sub-forms get the same connection and common object, so all
        ' their queries run on the connection chosen above.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate                                                '店舗クラス用
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate                                                '店舗管理クラス用
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate                                                '分類クラス用
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate                                                '部門クラス用
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate                                                '担当者クラス用
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate                                                '仕入先クラス用
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate                                                'メーカークラス用
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate                                                '商品クラス用
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate                                                  'KMF
        gobjClass.mcnnMate = gobjCommDB.mcnnMate                                                'CLASS
        gobjEigyo.mcnnMate = gobjCommDB.mcnnMate                                                'ei
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate                                                'ei
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate                                                'ei


        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate                                               '商品マスタ検索用

        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate                                             '集計
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate                                         'プリント範囲

        gobjTenpo.mobjcommDB = gobjCommDB                                                       '店舗クラス用
        gobjDbnri.mobjcommDB = gobjCommDB                                                       '店舗管理クラス用
        gobjBunri.mobjcommDB = gobjCommDB                                                       '分類クラス用
        gobjBumon.mobjcommDB = gobjCommDB                                                       '部門クラス用
        gobjTanto.mobjcommDB = gobjCommDB                                                       '担当者クラス用
        gobjSiire.mobjcommDB = gobjCommDB                                                       '仕入先クラス用
        gobjMaker.mobjcommDB = gobjCommDB                                                       'メーカークラス用
        gobjRegmf.mobjcommDB = gobjCommDB                                                       'メーカークラス用
        gobjSystm.mobjcommDB = gobjCommDB                                                       'メーカークラス用
        gobjSyohn.mobjcommDB = gobjCommDB                                                       '商品クラス用
        gobjKmf.mobjcommDB = gobjCommDB                                                         'KMF
        gobjClass.mobjcommDB = gobjCommDB                                                       'CLASS
        gobjEigyo.mobjcommDB = gobjCommDB                                                       'その他
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        '管理日付マスター取得
        gobjCommDB.pfcGetSysdate()
        '管理日付
        gintSTART_Date = gobjCommDB.mintSYSDATE                                                 '開始日付
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time                                            '開始時刻

        ' Settings are copied once into globals; the CSV and PDF folders and the store-processing
        ' value read here drive the export dialogs and the default check states.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH                 '20111201追加
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast          '20111201追加
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last                 '20111201追加

        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH                 '20111201追加
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast          '20111201追加
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last                 '20111201追加

        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH                       '20111201追加
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH                           '20111201追加
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH                           '20111201追加
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG                                     '20111201追加

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター              'プリンタ名称
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage
        'コマンド取得
        mstrCommand = Command()

        '画面定義XMLファイルの読み込み
        Call subXml_画面定義_Read()
        ' An unreadable definition has closed the form, and FormClosed has released the shared objects.
        If gFrmプリント範囲 Is Nothing Then Exit Sub
        '対象期間を集計クラスにセット                                       
        Call gobjSystm.subシステム_Clear_All()
        ' The company's system record supplies the period start and closing day, which subプリント実行処理
        ' passes to gobj日付管理 before deriving date ranges.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        Call gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' Table schemas are created last and only once per run of the program, matching the
        ' single-call rule of sub集計テーブル初期化.
        Call sub集計テーブル初期化()

    End Sub

    'プリント範囲 初期設定
    Private Sub gFrmプリント範囲_ShownGo()
        ' When a specific processing store is configured, the store item's mintToTxtFlag is
        ' cleared and the year-month From text is selected when the range form is shown.
        If gintIni処理店舗 <> 99999 Then
            gFrmプリント範囲.gudt項目Data(C_店舗).mintToTxtFlag = 0
            gFrmプリント範囲.txt年月From.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Wires the range form's events to this form, gives it the definition arrays, fills the header
    ''' and function-key panels, sets default check and radio states, and opens it modally. When it
    ''' returns, this form closes, so all user interaction happens in the range form.
    ''' </summary>
    Private Sub FrmMT2125_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Mono raises Shown even after Load has closed the form (message 90).
        If gFrmプリント範囲 Is Nothing Then Exit Sub
        With gFrmプリント範囲                                                            'プリント範囲初期設定
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            .mstr画面定義_File = mstr画面定義_File
            ' The array assignment after each ReDim makes the range form refer to the same array
            ' objects as the globals, so both see one set of definition data.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' The title comes from Memo1 of item 0, the title record; trailing spaces are trimmed
            ' here, and internal spaces are removed only for the caption and file names.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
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
            ' The printer slot in the header is filled only when the definition names a printer.
            If Len(mXml画面定義.Xmlプリンター.Trim()) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            .CntFP.mcntFP_Init()

            ' Each key gets an enabled flag, a key label, a caption and colours; index 13 is the
            ' shifted F1 and index 17 the shifted F5 handled as C_F設定.
            .CntFP.mcntFPintF_FUNC(00) = True
            .CntFP.mcntFPintF_FUNC(01) = True                                                       'F1
            .CntFP.mcntFPstrL_NAME(01) = "F1"
            .CntFP.mcntFPstrB_NAME(01) = "終了"
            .CntFP.mcntFPcolBColor(01) = Color.LightCoral
            .CntFP.mcntFPcolFColor(01) = Color.Black

            .CntFP.mcntFPintF_FUNC(03) = False                                                       'F3
            .CntFP.mcntFPstrL_NAME(03) = "F3"
            .CntFP.mcntFPstrB_NAME(03) = "中止"
            .CntFP.mcntFPcolBColor(03) = Color.LightPink
            .CntFP.mcntFPcolFColor(03) = Color.Red

            .CntFP.mcntFPintF_FUNC(05) = True                                                       'F5
            .CntFP.mcntFPstrL_NAME(05) = "F5"
            .CntFP.mcntFPstrB_NAME(05) = "表示"
            .CntFP.mcntFPcolBColor(05) = gcolB表示
            .CntFP.mcntFPcolFColor(05) = gcolF表示

            .CntFP.mcntFPintF_FUNC(06) = True                                                       'F6
            .CntFP.mcntFPstrL_NAME(06) = "F6"
            .CntFP.mcntFPstrB_NAME(06) = "即印字"
            .CntFP.mcntFPcolBColor(06) = gcolB即印字
            .CntFP.mcntFPcolFColor(06) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(07) = True                                                       'F7
            .CntFP.mcntFPstrL_NAME(07) = "F7"
            .CntFP.mcntFPstrB_NAME(07) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(07) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(07) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(08) = True                                                       'F8
            .CntFP.mcntFPstrL_NAME(08) = "F8"
            .CntFP.mcntFPstrB_NAME(08) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(08) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(08) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(13) = False                                                      'F1 担当者
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False                                                      'F5 設定
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            Dim intI As Integer
            ' Fkey first mirrors the panel's flags for all 24 keys, and the specific keys below
            ' then override it.
            For intI = 1 To 24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next
            .CntFP.cntsubFP_Disp(1)


            .mblnChk_Cancel = False
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' After this block keys 1, 3, 5, 6, 7, 8 and 13 are enabled in Fkey, and key 17 is
            ' enabled only outside the mode set in Load.
            .Fkey(01) = True
            .Fkey(03) = True
            .Fkey(05) = True
            .Fkey(06) = True
            .Fkey(07) = True
            .Fkey(08) = True
            .Fkey(13) = True                                         'F1
            .Fkey(17) = Not mblnModeASP                                         'F5
            .subFkey_Function()

            ' With processing store 99999 both individual stores and the store total are
            ' pre-checked; with a specific store only individual stores are.
            If gintIni処理店舗 = 99999 Then
                .gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True                          '店舗が99999なら、プリント店舗は個別店舗と店舗合計
                .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True
            Else
                .gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True                          '店舗指定なら、プリント店舗は個別店舗
                .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = False
            End If
            ' subCommand_処理 runs after these defaults, so a command-line choice adds its radio
            ' selection on top of them.
            .gudtラジオボックス項目Data(C_ラジオ1).mblnchkNm1_Chk = True
            Call subCommand_処理()
            ' ShowDialog blocks until the range form closes, for example through F1; Me.Close then
            ' raises FormClosed.
            .ShowDialog()
            Me.Close()
        End With
    End Sub

    ''' <summary>
    ''' When the second radio group is enabled, the first command-line field picks which of its six
    ''' buttons is checked. An empty, non-numeric, zero or out-of-range value checks button 6.
    ''' Example: a first field of "3" checks button 3.
    ''' </summary>
    Private Sub subCommand_処理()
        'Commnad(2) 伝票印字 1:表示 2:即印字 3:ＰＤＦ 4:ＣＳＶ
        With gFrmプリント範囲
            Dim intI As Integer = C_ラジオ2
            ' The default record for this group has Flag "0", so with the defaults the command
            ' line does not change any radio button.
            If .gudtラジオボックス項目Data(intI).mintFlag = 1 Then
                ' An empty string compares equal to Nothing in this string comparison, so an empty
                ' command line takes this branch.
                If gudtCommandData(1).mstrConnand = Nothing Then
                    .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                ElseIf IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                    .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                ElseIf CInt(gudtCommandData(1).mstrConnand) = 0 Then
                    .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                Else
                    Select Case CInt(gudtCommandData(1).mstrConnand)
                        Case 1
                            .gudtラジオボックス項目Data(intI).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(intI).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(intI).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(intI).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(intI).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                    End Select
                End If
            End If
        End With
    End Sub
#End Region

#Region "変数エリア"


    ''' <summary>
    ''' Serialized by XmlSerializer with one element per field; each field holds one comma record
    ''' whose positions are fixed by the parsers above. A new field must be added to the defaults
    ''' and the parse routine, or it stays empty.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String                                                               '名称
        Dim Xmlタイトル As String                                                           'タイトル
        Dim Xml店舗 As String                                                               '店舗
        Dim Xml年月 As String                                                               '基準日付（年月）
        Dim Xml日付 As String                                                               '基準日付（日付）
        Dim Xml大分類 As String                                                             '大分類
        Dim Xml分類 As String                                                               '分類
        Dim Xml部門 As String                                                               '部門
        Dim Xml仕入先 As String                                                             '仕入先
        Dim Xmlメーカー As String                                                           'メーカー
        Dim Xml商品 As String                                                               '商品
        Dim Xml得意先 As String                                                             '得意先
        Dim Xml担当者 As String                                                             '担当者
        Dim Xmlクラス As String                                                             'クラス
        Dim Xml委託 As String                                                               '委託
        Dim Xmlレポート As String                                                           'レポート
        Dim Xmlレジ As String                                                               'レジ
        Dim Xmlチェック1 As String                                                          'チェック項目
        Dim Xmlチェック2 As String                                                          'チェック項目
        Dim Xmlラジオ1 As String                                                            'ラジオボックス
        Dim Xmlラジオ2 As String                                                            'ラジオボックス
        Dim Xml帳票ヘッダーA As String                                                       '帳票ヘッダー１
        Dim Xml帳票ヘッダーB As String                                                       '帳票ヘッダー２
        Dim Xml帳票ヘッダーC As String                                                       '帳票ヘッダー３
        Dim Xml帳票ヘッダーD As String                                                       '帳票ヘッダー４
        Dim Xmlプリンター As String                                                          'プリンタ
    End Structure

    ''' <summary>
    ''' Created with the form object, so it is ready when Load reads the definition and when
    ''' subXML_NoFile writes it.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Number of report keys from the last aggregation; zero blocks every output path.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer

    ''' <summary>
    ''' Raw command line; only its first five comma fields are used, and only the first field
    ''' affects the screen.
    ''' </summary>
    Private mstrCommand As String

    ''' <summary>
    ''' Eleven Decimal amounts for one CSV line or a running total. It is a value type, so
    ''' fncCSV_行編集 gets a copy while fncCSV_明細行編集 takes the total ByRef to add into it.
    ''' </summary>
    Private Structure mudtCSV_データ_Def
        Dim dec数量 As Decimal
        Dim dec客数 As Decimal
        Dim dec会員 As Decimal
        Dim dec売上 As Decimal
        Dim dec返品 As Decimal
        Dim dec値引 As Decimal
        Dim dec純売 As Decimal
        Dim dec粗利 As Decimal
        Dim dec原価 As Decimal
        Dim dec売上予算 As Decimal
        Dim dec粗利予算 As Decimal
    End Structure

#End Region

End Class

' Stand-in for the suite's print-range screen Frmプリント範囲: rows of From/To boxes, check and
' radio groups built from the program's screen definition, a header panel and the function-key
' panel. Function keys are checked, then handed to the program through Frmプリント範囲_Out.
Imports System.Data.OracleClient
Imports System.Text.RegularExpressions

Namespace Frmプリント範囲

    Public Class mFrmプリント範囲
        Inherits Form

#Region "定義"
        Public Structure Command項目
            Dim mstrConnand As String
        End Structure

        ''' <summary>One check or radio group: caption, place and size, then up to six boxes.</summary>
        Public Structure チェックボックス項目
            Dim mintFlag As Integer
            Dim mstrGbxNm As String
            Dim mintLocationX As Integer
            Dim mintLocationY As Integer
            Dim mintSizeWidth As Integer
            Dim mintSizeHeight As Integer
            Dim mblnchkNm1Flag As Boolean
            Dim mblnchkNm2Flag As Boolean
            Dim mblnchkNm3Flag As Boolean
            Dim mblnchkNm4Flag As Boolean
            Dim mblnchkNm5Flag As Boolean
            Dim mblnchkNm6Flag As Boolean
            Dim mintchkNm1_X As Integer
            Dim mintchkNm1_Y As Integer
            Dim mintchkNm2_X As Integer
            Dim mintchkNm2_Y As Integer
            Dim mintchkNm3_X As Integer
            Dim mintchkNm3_Y As Integer
            Dim mintchkNm4_X As Integer
            Dim mintchkNm4_Y As Integer
            Dim mintchkNm5_X As Integer
            Dim mintchkNm5_Y As Integer
            Dim mintchkNm6_X As Integer
            Dim mintchkNm6_Y As Integer
            Dim mstrchkNm1 As String
            Dim mstrchkNm2 As String
            Dim mstrchkNm3 As String
            Dim mstrchkNm4 As String
            Dim mstrchkNm5 As String
            Dim mstrchkNm6 As String
            Dim mstrchkNm7 As String
            Dim mstrchkNm8 As String
            Dim mblnchkNm1_Chk As Boolean
            Dim mblnchkNm2_Chk As Boolean
            Dim mblnchkNm3_Chk As Boolean
            Dim mblnchkNm4_Chk As Boolean
            Dim mblnchkNm5_Chk As Boolean
            Dim mblnchkNm6_Chk As Boolean
        End Structure

        ''' <summary>One row of the screen definition.</summary>
        Public Structure 項目
            Dim mstrName As String
            Dim mintFlag As Integer
            Dim mintKey As Integer
            Dim mintPosX As Integer
            Dim mintPosY As Integer
            Dim mintIndex As Integer
            Dim mintTabStop As Integer
            Dim mintHome As Integer
            Dim mintOrder As Integer
            Dim mintNoteFlag As Integer
            Dim mstrNoteContents As String
            Dim mintToTxtFlag As Integer
            Dim mlngInitFrom As Long
            Dim mlngInitTo As Long
            Dim mintNnsMaxByte As Integer
            Dim mintCopyFlag As Integer
            Dim mstrMemo1 As String
            Dim mstrMemo2 As String
        End Structure
#End Region

#Region "公開メンバー"
        Public gudtCommandData() As Command項目
        Public gudtチェックボックス項目Data() As チェックボックス項目
        Public gudtラジオボックス項目Data() As チェックボックス項目
        Public gudt項目Data() As 項目
        Public mstr画面定義_File As String
        Public glngIni担当者 As Long
        Public mcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        ''' <summary>Store and staff masters (code, NM; primary key on the code), loaded in Load.</summary>
        Public gdtbTenpo As New DataTable("TENPO")
        Public gdtbTanto As New DataTable("TANTO")
        ''' <summary>True when the last key found an entry error.</summary>
        Public mblnERR_On As Boolean
        ''' <summary>Set by F3 (中止).</summary>
        Public mblnChk_Cancel As Boolean
        ''' <summary>Keys 1..24 that act.</summary>
        Public Fkey(24) As Boolean
        Public CntFP As New cntFkeyPanel.cntFkeyPanel
        Public CntHP As New cntHaedPanel86.cntHaedPanel86

        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_ShownGo()

        Public lbl年月 As New Label
        Public txt店舗From As New NnsTextBox.NnsTextBox, txt店舗To As New NnsTextBox.NnsTextBox
        Public txt年月From As New NnsTextBox.NnsTextBox, txt年月To As New NnsTextBox.NnsTextBox
        Public txt日付From As New NnsTextBox.NnsTextBox, txt日付To As New NnsTextBox.NnsTextBox
        Public txt大分類From As New NnsTextBox.NnsTextBox, txt大分類To As New NnsTextBox.NnsTextBox
        Public txt分類From As New NnsTextBox.NnsTextBox, txt分類To As New NnsTextBox.NnsTextBox
        Public txt部門From As New NnsTextBox.NnsTextBox, txt部門To As New NnsTextBox.NnsTextBox
        Public txt仕入先From As New NnsTextBox.NnsTextBox, txt仕入先To As New NnsTextBox.NnsTextBox
        Public txtメーカーFrom As New NnsTextBox.NnsTextBox, txtメーカーTo As New NnsTextBox.NnsTextBox
        Public txt商品From As New NnsTextBox.NnsTextBox, txt商品To As New NnsTextBox.NnsTextBox
        Public txt得意先From As New NnsTextBox.NnsTextBox, txt得意先To As New NnsTextBox.NnsTextBox
        Public txt担当者From As New NnsTextBox.NnsTextBox, txt担当者To As New NnsTextBox.NnsTextBox
        Public txtクラスFrom As New NnsTextBox.NnsTextBox, txtクラスTo As New NnsTextBox.NnsTextBox
        Public txt委託From As New NnsTextBox.NnsTextBox, txt委託To As New NnsTextBox.NnsTextBox
        Public txtレポートFrom As New NnsTextBox.NnsTextBox, txtレポートTo As New NnsTextBox.NnsTextBox
        Public txtレジFrom As New NnsTextBox.NnsTextBox, txtレジTo As New NnsTextBox.NnsTextBox
        Public txt品番From As New NnsTextBox.NnsTextBox, txt品番to As New NnsTextBox.NnsTextBox
        Public txtカラーFrom As New NnsTextBox.NnsTextBox, txtカラーTo As New NnsTextBox.NnsTextBox
        Public txtサイズFrom As New NnsTextBox.NnsTextBox, txtサイズTo As New NnsTextBox.NnsTextBox
        Public txt季節From As New NnsTextBox.NnsTextBox, txt季節To As New NnsTextBox.NnsTextBox
        Public txt年月日From As New NnsTextBox.NnsTextBox, txt年月日To As New NnsTextBox.NnsTextBox
        Public txt年月日２From As New NnsTextBox.NnsTextBox, txt年月日２To As New NnsTextBox.NnsTextBox
        Public txt年月日３From As New NnsTextBox.NnsTextBox, txt年月日３To As New NnsTextBox.NnsTextBox
        Public txt年月日４From As New NnsTextBox.NnsTextBox, txt年月日４To As New NnsTextBox.NnsTextBox

        Public chk1_1 As New CheckBox, chk1_2 As New CheckBox, chk1_3 As New CheckBox
        Public chk1_4 As New CheckBox, chk1_5 As New CheckBox, chk1_6 As New CheckBox
        Public chk2_1 As New CheckBox, chk2_2 As New CheckBox, chk2_3 As New CheckBox
        Public chk2_4 As New CheckBox, chk2_5 As New CheckBox, chk2_6 As New CheckBox
        Public rbn1_1 As New RadioButton, rbn1_2 As New RadioButton, rbn1_3 As New RadioButton
        Public rbn1_4 As New RadioButton, rbn1_5 As New RadioButton, rbn1_6 As New RadioButton
        Public rbn2_1 As New RadioButton, rbn2_2 As New RadioButton, rbn2_3 As New RadioButton
        Public rbn2_4 As New RadioButton, rbn2_5 As New RadioButton, rbn2_6 As New RadioButton
#End Region

#Region "内部"
        Private Shared ReadOnly mstrItemNm() As String = {"", "店舗", "年月", "日付", "大分類", "分類", "部門", "仕入先",
            "メーカー", "商品", "得意先", "担当者", "クラス", "委託", "レポート", "レジ", "品番", "カラー", "サイズ", "季節",
            "年月日", "年月日２", "年月日３", "年月日４"}
        Private Const C_年月 As Integer = 2
        Private Const C_日付 As Integer = 3

        Private ReadOnly mtxtFrom(23) As NnsTextBox.NnsTextBox
        Private ReadOnly mtxtTo(23) As NnsTextBox.NnsTextBox
        Private ReadOnly mlblItem(23) As Label
        Private ReadOnly mlblKara(23) As Label
        Private ReadOnly mlblName(23) As Label            ' store / staff names
        Private ReadOnly mgbx(4) As GroupBox              ' 1, 2 check groups; 3, 4 radio groups
        Private ReadOnly mchk(4, 6) As ButtonBase
        Private mblnBusy As Boolean
#End Region

        Public Sub New()
            Me.KeyPreview = True
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(1024, 700)
            Me.Font = New Font("IPAGothic", 10)
            Me.Name = "mFrmプリント範囲"
            CntHP.Dock = DockStyle.Top
            CntFP.Dock = DockStyle.Bottom
            Controls.Add(CntHP)
            Controls.Add(CntFP)
            AddHandler CntFP.FkeyClick, AddressOf subFkey

            mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From,
                txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From,
                txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From,
                txt年月日２From, txt年月日３From, txt年月日４From}
            mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To,
                txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To,
                txtレポートTo, txtレジTo, txt品番to, txtカラーTo, txtサイズTo, txt季節To, txt年月日To,
                txt年月日２To, txt年月日３To, txt年月日４To}
            For intI As Integer = 1 To 23
                mlblItem(intI) = If(intI = C_年月, lbl年月, New Label)
                mlblItem(intI).Name = "lbl" & mstrItemNm(intI)
                mlblItem(intI).AutoSize = True
                mlblKara(intI) = New Label With {.Text = "～", .AutoSize = True}
                mtxtFrom(intI).Name = "txt" & mstrItemNm(intI) & "From"
                mtxtTo(intI).Name = "txt" & mstrItemNm(intI) & If(intI = 16, "to", "To")
                Controls.AddRange(New Control() {mlblItem(intI), mtxtFrom(intI), mlblKara(intI), mtxtTo(intI)})
                For Each ctl As Control In New Control() {mlblItem(intI), mtxtFrom(intI), mlblKara(intI), mtxtTo(intI)}
                    ctl.Visible = False
                Next
            Next
            For Each intI As Integer In New Integer() {1, 11}
                mlblName(intI) = New Label With {.Name = "lbl" & mstrItemNm(intI) & "名称", .AutoSize = True, .Visible = False}
                Controls.Add(mlblName(intI))
                AddHandler mtxtFrom(intI).TextChanged, AddressOf sub名称_Disp
                AddHandler mtxtTo(intI).TextChanged, AddressOf sub名称_Disp
            Next
            AddHandler txt年月From.TextChanged, AddressOf sub基準日付_Set
            AddHandler txt年月From.Leave, AddressOf sub年月_Leave
            AddHandler txt年月To.Leave, AddressOf sub年月_Leave

            Dim chk() As CheckBox = {chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6}
            Dim rbn() As RadioButton = {rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6}
            For intG As Integer = 1 To 4
                mgbx(intG) = New GroupBox With {.Name = If(intG <= 2, "gbxChk" & intG, "gbxRbn" & (intG - 2)), .Visible = False}
                Controls.Add(mgbx(intG))
                For intN As Integer = 1 To 6
                    If intG <= 2 Then
                        mchk(intG, intN) = chk((intG - 1) * 6 + intN - 1)
                        mchk(intG, intN).Name = "chk" & intG & "_" & intN
                    Else
                        mchk(intG, intN) = rbn((intG - 3) * 6 + intN - 1)
                        mchk(intG, intN).Name = "rbn" & (intG - 2) & "_" & intN
                    End If
                    mchk(intG, intN).AutoSize = True
                    mchk(intG, intN).Visible = False
                    mgbx(intG).Controls.Add(mchk(intG, intN))
                Next
            Next

            gdtbTenpo.Columns.Add("TENPO", GetType(Integer))
            gdtbTenpo.Columns.Add("NM", GetType(String))
            gdtbTenpo.PrimaryKey = New DataColumn() {gdtbTenpo.Columns("TENPO")}
            gdtbTanto.Columns.Add("TANTO", GetType(Long))
            gdtbTanto.Columns.Add("NM", GetType(String))
            gdtbTanto.PrimaryKey = New DataColumn() {gdtbTanto.Columns("TANTO")}
        End Sub

#Region "画面作成"
        Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            subMaster_Read()
            ' The staff of the settings, handed back to the program on F1 unless Shift+F1 changes it.
            If glngIni担当者 = 0 AndAlso gobjCommDB IsNot Nothing Then glngIni担当者 = CLng(Val(If(gobjCommDB.Xml初期設定.Xml担当者, "")))
            Dim dtmSys As Date = Today
            If gobjCommDB IsNot Nothing AndAlso gobjCommDB.mintSYSDATE > 0 Then
                Dim intD As Integer = gobjCommDB.mintSYSDATE
                dtmSys = DateSerial(intD \ 10000, (intD \ 100) Mod 100, intD Mod 100)
            End If

            For intI As Integer = 1 To 23
                Dim udt As 項目 = fnc項目(intI)
                Select Case intI
                    Case C_年月
                        txt年月To.Text = Format(dtmSys, "yyyy/MM")
                        txt日付To.Text = Format(dtmSys, "yyyy/MM/dd")
                        txt年月From.Text = Format(dtmSys, "yyyy/MM")      ' also sets txt日付From
                    Case C_日付
                    Case 20 To 23
                        mtxtFrom(intI).Text = Format(dtmSys, "yyyy/MM/dd")
                        mtxtTo(intI).Text = Format(dtmSys, "yyyy/MM/dd")
                    Case Else
                        mtxtFrom(intI).Text = CStr(udt.mlngInitFrom)
                        mtxtTo(intI).Text = CStr(udt.mlngInitTo)
                End Select
                mtxtFrom(intI).MaxByte = udt.mintNnsMaxByte
                mtxtTo(intI).MaxByte = udt.mintNnsMaxByte
                If udt.mintFlag <> 1 Then Continue For

                Dim intW As Integer = Math.Max(60, udt.mintNnsMaxByte * 10 + 14)
                Dim intX As Integer = udt.mintPosX + 150
                mlblItem(intI).Text = If(udt.mstrName, "").Trim
                mlblItem(intI).Location = New Point(udt.mintPosX, udt.mintPosY + 4)
                mtxtFrom(intI).SetBounds(intX, udt.mintPosY, intW, 24)
                mlblKara(intI).Location = New Point(intX + intW + 8, udt.mintPosY + 4)
                mtxtTo(intI).SetBounds(intX + intW + 36, udt.mintPosY, intW, 24)
                mtxtFrom(intI).TabIndex = udt.mintIndex * 2
                mtxtTo(intI).TabIndex = udt.mintIndex * 2 + 1
                mtxtFrom(intI).TabStop = udt.mintTabStop <> 0
                mtxtTo(intI).TabStop = udt.mintTabStop <> 0
                mlblItem(intI).Visible = True
                mtxtFrom(intI).Visible = True
                If mlblName(intI) IsNot Nothing Then
                    mlblName(intI).Location = New Point(intX + intW * 2 + 48, udt.mintPosY + 4)
                    mlblName(intI).Visible = True
                    sub名称_Disp(Nothing, EventArgs.Empty)
                End If
            Next
            subTo_Visible()

            For intG As Integer = 1 To 4
                Dim udt As チェックボックス項目 = fncGroup(intG)
                For intN As Integer = 1 To 6
                    Dim ctl As ButtonBase = mchk(intG, intN)
                    Dim blnChk As Boolean = CBool(CallByName(udt, "mblnchkNm" & intN & "_Chk", CallType.Get))
                    If TypeOf ctl Is CheckBox Then CType(ctl, CheckBox).Checked = blnChk Else CType(ctl, RadioButton).Checked = blnChk
                    If udt.mintFlag <> 1 Then Continue For
                    ctl.Text = If(CStr(CallByName(udt, "mstrchkNm" & intN, CallType.Get)), "").Trim
                    ctl.Location = New Point(Math.Max(8, Math.Min(CInt(CallByName(udt, "mintchkNm" & intN & "_X", CallType.Get)), udt.mintSizeWidth - 120)),
                                             Math.Max(16, Math.Min(CInt(CallByName(udt, "mintchkNm" & intN & "_Y", CallType.Get)), udt.mintSizeHeight - 24)))
                    ctl.Visible = CBool(CallByName(udt, "mblnchkNm" & intN & "Flag", CallType.Get))
                Next
                If udt.mintFlag = 1 Then
                    mgbx(intG).Text = If(udt.mstrGbxNm, "").Trim
                    mgbx(intG).SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
                    mgbx(intG).TabIndex = 100 + intG
                    mgbx(intG).Visible = True
                End If
            Next
        End Sub

        Private Sub mFrmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
            RaiseEvent Frmプリント範囲_ShownGo()
            subTo_Visible()
            Dim txtFirst As Control = Nothing
            For intI As Integer = 1 To 23
                For Each txt As Control In New Control() {mtxtFrom(intI), mtxtTo(intI)}
                    If txt.Visible AndAlso txt.Enabled AndAlso (txtFirst Is Nothing OrElse txt.TabIndex < txtFirst.TabIndex) Then txtFirst = txt
                Next
            Next
            If txtFirst IsNot Nothing Then txtFirst.Focus()
        End Sub

        ''' <summary>The To box and "～" of each shown row follow the item's ToTxtFlag.</summary>
        Private Sub subTo_Visible()
            For intI As Integer = 1 To 23
                Dim udt As 項目 = fnc項目(intI)
                Dim blnTo As Boolean = udt.mintFlag = 1 AndAlso udt.mintToTxtFlag = 1
                mlblKara(intI).Visible = blnTo
                mtxtTo(intI).Visible = blnTo
            Next
        End Sub

        Private Function fnc項目(ByVal intI As Integer) As 項目
            If gudt項目Data Is Nothing OrElse intI > gudt項目Data.GetUpperBound(0) Then Return New 項目
            Return gudt項目Data(intI)
        End Function

        ''' <summary>Groups 1, 2 are the check groups; 3, 4 the radio groups 1, 2.</summary>
        Private Function fncGroup(ByVal intG As Integer) As チェックボックス項目
            Dim udt() As チェックボックス項目 = If(intG <= 2, gudtチェックボックス項目Data, gudtラジオボックス項目Data)
            Dim intIdx As Integer = If(intG <= 2, intG, intG - 2)
            If udt Is Nothing OrElse intIdx > udt.GetUpperBound(0) Then Return New チェックボックス項目
            Return udt(intIdx)
        End Function

        ''' <summary>Loads the store and staff masters of the company.</summary>
        Private Sub subMaster_Read()
            gdtbTenpo.Clear()
            gdtbTanto.Clear()
            If gobjCommDB Is Nothing Then Exit Sub
            Dim cnn As OracleConnection = mcnnMate
            If cnn Is Nothing OrElse cnn.State <> ConnectionState.Open Then cnn = gobjCommDB.mcnnMate
            If cnn Is Nothing OrElse cnn.State <> ConnectionState.Open Then Exit Sub
            Dim intKaisya As Integer = CInt(Val(gobjCommDB.Xml初期設定.Xml会社))
            Dim objTenpo As New clsTENPO.mclsTENPO With {.mcnnMate = cnn, .mobjcommDB = gobjCommDB, .mintKAISYA = intKaisya}
            objTenpo.FncTENPO_DataTable_Get(gdtbTenpo, False)
            Try
                Dim cmd As New OracleCommand("SELECT TANTO, NM FROM TANTO WHERE KAISYA = :KAISYA ORDER BY TANTO", cnn)
                cmd.Parameters.AddWithValue(":KAISYA", intKaisya)
                Using rdr As OracleDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        gdtbTanto.Rows.Add(CLng(rdr("TANTO")), rdr("NM"))
                    End While
                End Using
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR("Frmプリント範囲", "マスター読込エラー:" & ex.Message)
            End Try
        End Sub

        ''' <summary>Shows the store and staff names of the entered codes.</summary>
        Private Sub sub名称_Disp(ByVal sender As Object, ByVal e As EventArgs)
            For Each intI As Integer In New Integer() {1, 11}
                Dim dtb As DataTable = If(intI = 1, gdtbTenpo, gdtbTanto)
                Dim lst As New List(Of String)
                For Each txt As TextBox In New TextBox() {mtxtFrom(intI), mtxtTo(intI)}
                    Dim strCd As String = txt.Text.Trim
                    If Regex.IsMatch(strCd, "^\d{1,9}$") Then
                        Dim row As DataRow = If(intI = 1, dtb.Rows.Find(CInt(strCd)), dtb.Rows.Find(CLng(strCd)))
                        If row IsNot Nothing AndAlso Not IsDBNull(row("NM")) Then lst.Add(CStr(row("NM")).Trim)
                    End If
                Next
                mlblName(intI).Text = String.Join(" ～ ", lst.ToArray)
            Next
        End Sub

        ''' <summary>基準日付 (hidden txt日付From) is always the first day of the month in 基準年月.</summary>
        Private Sub sub基準日付_Set(ByVal sender As Object, ByVal e As EventArgs)
            Dim dtm As Date
            If fnc年月(txt年月From.Text, dtm) Then txt日付From.Text = Format(dtm, "yyyy/MM/dd")
        End Sub

        Private Sub sub年月_Leave(ByVal sender As Object, ByVal e As EventArgs)
            Dim dtm As Date
            Dim txt As TextBox = CType(sender, TextBox)
            If fnc年月(txt.Text, dtm) Then txt.Text = Format(dtm, "yyyy/MM")
        End Sub

        ''' <summary>yyyy/MM (or yyyyMM) to the first day of that month.</summary>
        Private Shared Function fnc年月(ByVal strText As String, ByRef dtm As Date) As Boolean
            Dim m As Match = Regex.Match(strText.Trim, "^(\d{4})/?(\d{1,2})$")
            If Not m.Success Then Return False
            Dim intY As Integer = CInt(m.Groups(1).Value), intM As Integer = CInt(m.Groups(2).Value)
            If intY < 1900 OrElse intM < 1 OrElse intM > 12 Then Return False
            dtm = DateSerial(intY, intM, 1)
            Return True
        End Function

        ''' <summary>yyyy/MM/dd (or yyyyMMdd) to a date.</summary>
        Private Shared Function fnc日付(ByVal strText As String, ByRef dtm As Date) As Boolean
            Dim m As Match = Regex.Match(strText.Trim, "^(\d{4})/?(\d{1,2})/?(\d{1,2})$")
            If Not m.Success Then Return False
            Return Date.TryParseExact(m.Groups(1).Value & m.Groups(2).Value.PadLeft(2, "0"c) & m.Groups(3).Value.PadLeft(2, "0"c),
                                      "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtm)
        End Function
#End Region

#Region "ファンクションキー"
        ''' <summary>Applies Fkey(1..24) to the key panel.</summary>
        Public Sub subFkey_Function()
            For intI As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 AndAlso Not e.Control AndAlso Not e.Alt Then
                e.Handled = True
                subFkey(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            ElseIf e.KeyCode = Keys.Enter AndAlso Not e.Control AndAlso Not e.Alt Then
                e.Handled = True
                e.SuppressKeyPress = True
                SelectNextControl(ActiveControl, Not e.Shift, True, True, True)
            End If
        End Sub

        ''' <summary>An enabled key (keyboard or panel): check the entries, then act.</summary>
        Private Sub subFkey(ByVal intKey As Integer)
            If intKey < 1 OrElse intKey > 24 OrElse Not Fkey(intKey) Then Exit Sub
            If intKey = 3 Then
                mblnChk_Cancel = True
                Exit Sub
            End If
            If mblnBusy Then Exit Sub
            Dim strErr As String = fnc入力チェック()
            If intKey = 13 Then
                sub担当者入力()
                Exit Sub
            End If
            mblnBusy = True
            Try
                RaiseEvent Frmプリント範囲_Out(intKey)
            Finally
                mblnBusy = False
            End Try
            ' The program clears the message line first; keep the reason when it left none.
            If mblnERR_On AndAlso Not IsDisposed AndAlso Visible AndAlso If(CntFP.mcntFPstrMsg, "") = "" Then
                CntFP.mcntFPstrMsg = strErr
                CntFP.cntsubFP_Disp(5)
            End If
        End Sub

        ''' <summary>
        ''' Checks every shown box: numbers, year-months and dates well formed and From not above To.
        ''' Sets mblnERR_On; on an error shows the reason, focuses the box and returns the reason.
        ''' </summary>
        Private Function fnc入力チェック() As String
            If mblnERR_On Then
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
            End If
            mblnERR_On = False
            For intI As Integer = 1 To 23
                Dim udt As 項目 = fnc項目(intI)
                If udt.mintFlag <> 1 Then Continue For
                Dim strNm As String = Replace(If(udt.mstrName, ""), "*", "").Trim.TrimEnd(":"c, " "c, "　"c)
                Dim blnTo As Boolean = udt.mintToTxtFlag = 1
                Dim decVal(1) As Decimal
                For intJ As Integer = 0 To If(blnTo, 1, 0)
                    Dim txt As NnsTextBox.NnsTextBox = If(intJ = 0, mtxtFrom(intI), mtxtTo(intI))
                    Dim strText As String = txt.Text.Trim
                    Dim dtm As Date
                    Dim strErr As String = ""
                    Select Case intI
                        Case C_年月
                            If fnc年月(strText, dtm) Then decVal(intJ) = CDec(Format(dtm, "yyyyMM")) Else strErr = strNm & "は年月（yyyy/MM）で入力してください。"
                        Case C_日付, 20 To 23
                            If fnc日付(strText, dtm) Then decVal(intJ) = CDec(Format(dtm, "yyyyMMdd")) Else strErr = strNm & "は日付（yyyy/MM/dd）で入力してください。"
                        Case Else
                            If Regex.IsMatch(strText, "^\d{1,18}$") Then decVal(intJ) = CDec(strText) Else strErr = strNm & "は数字で入力してください。"
                    End Select
                    If strErr = "" AndAlso intJ = 1 AndAlso decVal(0) > decVal(1) Then
                        strErr = strNm & "の範囲が正しくありません。"
                        txt = mtxtFrom(intI)
                    End If
                    If strErr <> "" Then
                        mblnERR_On = True
                        CntFP.mcntFPstrMsg = strErr
                        CntFP.cntsubFP_Disp(5)
                        txt.Focus()
                        txt.SelectAll()
                        Return strErr
                    End If
                Next
            Next
            Return ""
        End Function

        ''' <summary>Shift+F1: asks for the staff number and shows it in the header.</summary>
        Private Sub sub担当者入力()
            Dim strAns As String = InputBox("担当者番号を入力してください。", "担当者", Format(glngIni担当者, "00000")).Trim
            If strAns = "" Then Exit Sub
            If Not Regex.IsMatch(strAns, "^\d{1,13}$") Then
                CntFP.mcntFPstrMsg = "担当者番号は数字で入力してください。"
                CntFP.cntsubFP_Disp(5)
                Exit Sub
            End If
            glngIni担当者 = CLng(strAns)
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            CntHP.mcntHP_Disp()
        End Sub
#End Region

    End Class

End Namespace

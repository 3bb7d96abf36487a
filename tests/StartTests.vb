Imports System.IO
Imports Xunit

''' <summary>The start, F1 終了, Shift+F1 担当者 and Shift+F5 設定.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_OpensRangeScreen_AndF1SavesStaffNumber()
        subPrepare(C_標準データ)
        Dim strTitle As String = "", strYM As String = "", strBase As String = "", strHeader As String = ""
        Dim blnChk As Boolean, blnZero As Boolean = True
        ' Shift+F1 asks for the staff number: the prompt gets 123.
        subRun(Sub(frm As Form)
                   fncControls(frm).OfType(Of TextBox).First.Text = "123"
                   frm.AcceptButton.PerformClick()
               End Sub,
               Sub(frm As Frmプリント範囲.mFrmプリント範囲)
                   strTitle = frm.Text
                   strYM = frm.txt年月From.Text
                   strBase = frm.txt日付From.Text
                   blnChk = frm.chk1_1.Checked And frm.chk1_2.Checked
                   blnZero = frm.chk2_1.Checked
                   strHeader = frm.CntHP.mcntHP_NAME(8)
                   subKey(frm, 13)
               End Sub)

        Assert.Equal("MT2125日別担当者別売上表", strTitle)
        Assert.Equal("2026/11", strYM)
        Assert.Equal("2026/11/01", strBase)
        Assert.True(blnChk)
        Assert.False(blnZero)
        Assert.Equal("00101", strHeader)
        Assert.Contains("<Xml担当者>00123</Xml担当者>", File.ReadAllText(gstr初期設定, Text.Encoding.GetEncoding("Shift_JIS")))
        Assert.Contains("日 別 担 当 者 別 売 上 表", File.ReadAllText(gstr画面定義, Text.Encoding.GetEncoding("Shift_JIS")))

        ' The next start reads the definition written by the first (here a store To of 50).
        Dim enc As Text.Encoding = Text.Encoding.GetEncoding(28591)
        File.WriteAllText(gstr画面定義, File.ReadAllText(gstr画面定義, enc).Replace("0000000099999,0000000005", "0000000000050,0000000005"), enc)
        subPrepare(C_標準データ, True)
        Dim strTo As String = ""
        subRun(Sub(frm As Frmプリント範囲.mFrmプリント範囲) strTo = frm.txt店舗To.Text)
        Assert.Equal("50", strTo)
    End Sub

    <Fact>
    Public Sub Start_UnreadableDefinition_ShowsMessage90AndCloses()
        subPrepare(C_標準データ)
        File.WriteAllText(gstr画面定義, "<XmlData><Xml名称>")
        subPrepare(C_標準データ, True)
        subRun()
        Assert.Contains(glstMsgBox, Function(s) s.Contains("画面定義ファイルが読み込めません"))
    End Sub

    <Fact>
    Public Sub ShiftF5_SavesThePrinterOfF6_CancelKeepsIt()
        Dim strSpool As String = Path.Combine(gstrDir, "SPOOL", "PRN1.prn")
        File.Delete(strSpool)
        Dim strHeader As String = "", strAfterCancel As String = ""
        subPrepare(C_標準データ)
        subRun(Sub(frm As Form)
                   frm.Controls.Find("cmbプリンター", True)(0).Text = "PRN1"
                   CType(frm.Controls.Find("btnOK", True)(0), Button).PerformClick()
               End Sub,
               Sub(frm As Frmプリント範囲.mFrmプリント範囲)
                   subKey(frm, 17)
                   strHeader = frm.CntHP.mcntHP_NAME(11)
               End Sub,
               Sub(frm As Frmプリント範囲.mFrmプリント範囲) subKey(frm, 6))
        Assert.Equal("PRN1", strHeader)
        Assert.Contains("<Xmlプリンター>PRN1</Xmlプリンター>", File.ReadAllText(gstr画面定義, Text.Encoding.GetEncoding("Shift_JIS")))
        Assert.Contains("70,000", File.ReadAllText(strSpool))

        ' After a restart the header still shows it; Cancel changes neither header nor file.
        Dim strFile As String = File.ReadAllText(gstr画面定義)
        subPrepare(C_標準データ, True)
        subRun(Sub(frm As Form)
                   frm.Controls.Find("cmbプリンター", True)(0).Text = "PRN2"
                   CType(frm.Controls.Find("btnCancel", True)(0), Button).PerformClick()
               End Sub,
               Sub(frm As Frmプリント範囲.mFrmプリント範囲)
                   strHeader = frm.CntHP.mcntHP_NAME(11)
                   subKey(frm, 17)
                   strAfterCancel = frm.CntHP.mcntHP_NAME(11)
               End Sub)
        Assert.Equal("PRN1", strHeader)
        Assert.Equal("PRN1", strAfterCancel)
        Assert.Equal(strFile, File.ReadAllText(gstr画面定義))
    End Sub

End Class

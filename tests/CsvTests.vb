Imports System.IO
Imports Xunit

''' <summary>F8 ＣＳＶ and the rules of the month's figures it rests on.</summary>
Public Class CsvTests

    Private ReadOnly mstrCsv As String = Path.Combine(gstrDir, "test.csv")

    ''' <summary>Presses F8 with the options given and returns the CSV's lines and the message line.</summary>
    Private Function fncF8(ByVal strYM As String, ByVal blnItem As Boolean, ByVal blnAll As Boolean, ByVal blnZeroOff As Boolean,
                           ByRef strMsg As String) As List(Of String)
        Dim strMsgLine As String = ""
        subPrepare(C_標準データ)
        File.Delete(mstrCsv)
        subDialogAnswer(mstrCsv)
        subRun(Sub(frm)
                   frm.txt年月From.Text = strYM
                   frm.chk1_1.Checked = blnItem
                   frm.chk1_2.Checked = blnAll
                   frm.chk2_1.Checked = blnZeroOff
                   subKey(frm, 8)
                   strMsgLine = frm.CntFP.mcntFPstrMsg
               End Sub)
        strMsg = strMsgLine
        Return If(File.Exists(mstrCsv), fncLines(mstrCsv), Nothing)
    End Function

    <Fact>
    Public Sub F8_WritesDaysAndFooterLinesPerStoreAndStaff()
        Dim strMsg As String = ""
        Dim lst As List(Of String) = fncF8("2026/11", True, True, False, strMsg)

        Assert.Equal("ファイルの書出しが終了しました。", strMsg)
        Assert.Equal("日別担当者別売上表(MT2125)", lst(0))
        Assert.Equal("店舗,店舗名称,担当者,担当者名称,日付,天候,数量,客数,会員数,売上金額,返品金額,(値引金額),純売上金額,予算比,粗利益,粗利率,予算比", lst(1))
        ' Four store and staff blocks and the store total, each 30 days and six footer lines.
        Assert.Equal(2 + 5 * 36, lst.Count)
        Assert.Equal("1,本店,101,山田,11/01 (日),晴,14,7,2,70000,2000,1500,68000,170.0%,26000,38.2%,173.3%", lst(2))
        Assert.Equal("1,本店,101,山田,11/02 (月),,0,0,0,0,0,0,0,,0,,", lst(3))
        Assert.Equal("1,本店,101,山田,11/30 (月),,0,0,0,0,0,0,0,,0,,", lst(31))
        Assert.Equal({"1,本店,101,山田,小　計,,14,7,2,70000,2000,1500,68000,170.0%,26000,38.2%,173.3%",
                      "1,本店,101,山田,他店分,,0,0,0,0,0,0,0,,0,,",
                      "1,本店,101,山田,合　計,,14,7,2,70000,2000,1500,68000,170.0%,26000,38.2%,173.3%",
                      "1,本店,101,山田,客単価,10000",
                      "1,本店,101,山田,前年同月,175.0%,9,4,0,40000,1000,0,39000,,14000,35.9%,",
                      "1,本店,101,山田,累計売上,,34,17,2,170000,7000,3500,163000,125.4%,61000,37.4%,122.0%"},
                     lst.GetRange(32, 6))
        Assert.Equal(",店舗合計,,,小　計,,25,12,2,103000,3000,1500,100000,142.9%,38000,38.0%,158.3%", lst(2 + 4 * 36 + 30))
    End Sub

    <Fact>
    Public Sub F8_OtherStoresAreTheStaffTotalLessTheBlock()
        Dim strMsg As String = ""
        Dim lst As List(Of String) = fncF8("2026/11", True, False, False, strMsg)

        ' 佐藤 sold 18000 in 本店 and 15000 in 駅前店: each block's 他店分 is the other store.
        Assert.Contains("1,本店,103,佐藤,小　計,,6,3,0,18000,1000,0,17000,85.0%,6000,35.3%,100.0%", lst)
        Assert.Contains("1,本店,103,佐藤,他店分,,5,2,0,15000,0,0,15000,,6000,40.0%,", lst)
        Assert.Contains("1,本店,103,佐藤,合　計,,11,5,0,33000,1000,0,32000,160.0%,12000,37.5%,200.0%", lst)
        Assert.Contains("2,駅前店,103,佐藤,他店分,,6,3,0,18000,1000,0,17000,85.0%,6000,35.3%,100.0%", lst)
        ' No prior-year sales: the ratio cell is empty.
        Assert.Contains("1,本店,103,佐藤,前年同月,,0,0,0,0,0,0,0,,0,,", lst)
        Assert.DoesNotContain(lst, Function(s) s.Contains("店舗合計"))
    End Sub

    <Fact>
    Public Sub F8_PrintStoreAndZeroSalesOptionsChooseTheBlocks()
        Dim strMsg As String = ""
        Dim lst As List(Of String) = fncF8("2026/11", False, True, True, strMsg)
        Assert.Equal(2 + 36, lst.Count)
        Assert.True(lst.Skip(2).All(Function(s) s.StartsWith(",店舗合計,")))

        lst = fncF8("2026/11", True, True, True, strMsg)
        Assert.Equal(2 + 4 * 36, lst.Count)
        Assert.DoesNotContain(lst, Function(s) s.Contains("田中"))
    End Sub

    <Fact>
    Public Sub F8_ErrorPaths()
        Dim strMsg As String = ""
        Assert.Null(fncF8("2026/11", False, False, False, strMsg))
        Assert.Equal("条件が確定していません。入力内容を確認してください。", strMsg)

        subPrepare(C_標準データ)
        subDialogAnswer(Nothing)
        subRun(Sub(frm)
                   subKey(frm, 8)
                   strMsg = frm.CntFP.mcntFPstrMsg
               End Sub)
        Assert.Equal("キャンセルされました。", strMsg)

        Assert.Null(fncF8("2026/10", True, True, False, strMsg))
        Assert.Contains(glstMsgBox, Function(s) s.Contains("対象データがありません。"))
    End Sub

End Class

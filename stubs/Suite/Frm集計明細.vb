' Stand-in for the suite's extraction screen Frm集計明細: each ShowDialog shows a small progress
' window while it runs one grouped query over the sales summary URTZM from the parameters set
' before it, leaves the result in gudtOutTable_1 or gudtOutTable_2 and closes itself.
Imports System.Data.OracleClient

Namespace Frm集計明細

    Public Class mFrm集計明細
        Inherits Form

        Public Structure 基本項目
            Dim blnWhereFlag As Boolean         '検索する
            Dim lngFrom As Long
            Dim lngTo As Long
            Dim intGroup As Integer             '集計順（-1:集計しない）
        End Structure

        Public Structure 明細項目
            Dim blnGetFlag As Boolean
        End Structure

        Public Structure 取得項目
            Dim blnGetFlag As Boolean
        End Structure

        Public Structure ソート項目
            Dim blnSortFlag As Boolean
        End Structure

        Public Structure ヒント項目
            Dim strHinto As String
        End Structure

        ''' <summary>The URTZM column and the output name of each 基本 item this program uses.</summary>
        Private Shared ReadOnly mdic基本 As New Dictionary(Of Integer, String()) From {
            {1, {"YMD", "GDATE"}}, {3, {"TENPO", "GTENPO"}}, {11, {"TANTO", "GTANTO"}}, {12, {"KAIIN", "GKAIIN"}}}

        ''' <summary>The sums every extraction returns.</summary>
        Private Shared ReadOnly mstr集計項目() As String = {"URIALL_KOSU", "KYAKU_KSUU", "URI_URKEI", "URI_H_URKEI",
                                                        "URI_N_UNEBIK", "URIALL_DKEI", "YOS_T_URKEI", "YOS_T_SORI"}

        Public gcnnMate As OracleConnection
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gintTanaDate As Integer
        Public gPara基本(20) As 基本項目
        Public gPara明細(12) As 明細項目
        Public gPara取得(60) As 取得項目
        Public gParaソート(5) As ソート項目
        Public gParaヒント(5) As ヒント項目
        Public gudtOutTable_1 As New DataTable
        Public gudtOutTable_2 As New DataTable

        Private mlblMsg As New Label With {.Text = "集計中です。", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

        Public Sub New()
            Text = "集計明細"
            ClientSize = New Size(260, 60)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            ControlBox = False
            ShowInTaskbar = False
            Enabled = False                     'never takes the keyboard from the range screen
            Controls.Add(mlblMsg)
            subPara_new()
        End Sub

        ''' <summary>Clears every parameter of the previous extraction.</summary>
        Public Sub subPara_new()
            ReDim gPara基本(20)
            ReDim gPara明細(12)
            ReDim gPara取得(60)
            ReDim gParaソート(5)
            ReDim gParaヒント(5)
            For intI As Integer = 0 To gPara基本.GetUpperBound(0)
                gPara基本(intI).intGroup = -1
            Next
        End Sub

        ''' <summary>
        ''' Shows the progress window while the extraction runs, then closes it. Its window is destroyed,
        ''' not only hidden: a window manager that has not yet mapped it would otherwise map it after.
        ''' </summary>
        Public Shadows Function ShowDialog() As DialogResult
            Show()
            Refresh()
            Try
                Dim dtb As DataTable = fnc集計()
                If gintDataTableNo = 2 Then gudtOutTable_2 = dtb Else gudtOutTable_1 = dtb
            Finally
                Hide()
                DestroyHandle()
            End Try
            Return DialogResult.OK
        End Function

        ''' <summary>
        ''' SELECT the grouped items (in intGroup order) and the eight sums of the company's rows,
        ''' with each blnWhereFlag item between its lngFrom and lngTo, as parameters.
        ''' </summary>
        Private Function fnc集計() As DataTable
            Dim lstGroup As New List(Of KeyValuePair(Of Integer, String()))
            Dim cmd As New OracleCommand With {.Connection = gcnnMate}
            Dim strWhere As String = " WHERE KAISYA = :KAISYA"
            cmd.Parameters.AddWithValue(":KAISYA", clsCommDB.mclsCommDB.gintKAISYA)
            For Each kv In mdic基本
                If gPara基本(kv.Key).intGroup >= 0 Then lstGroup.Add(kv)
                If gPara基本(kv.Key).blnWhereFlag Then
                    strWhere &= " AND " & kv.Value(0) & " BETWEEN :F" & kv.Key & " AND :T" & kv.Key
                    cmd.Parameters.AddWithValue(":F" & kv.Key, gPara基本(kv.Key).lngFrom)
                    cmd.Parameters.AddWithValue(":T" & kv.Key, gPara基本(kv.Key).lngTo)
                End If
            Next
            lstGroup.Sort(Function(a, b) gPara基本(a.Key).intGroup.CompareTo(gPara基本(b.Key).intGroup))

            Dim lstSelect As New List(Of String)
            Dim lstBy As New List(Of String)
            For Each kv In lstGroup
                lstSelect.Add(kv.Value(0) & " AS " & kv.Value(1))
                lstBy.Add(kv.Value(0))
            Next
            For Each strItem As String In mstr集計項目
                lstSelect.Add("SUM(" & strItem & ") AS " & strItem)
            Next
            cmd.CommandText = "SELECT" & gParaヒント(4).strHinto & " " & String.Join(", ", lstSelect) & " FROM URTZM" & strWhere
            If lstBy.Count > 0 Then
                cmd.CommandText &= " GROUP BY " & String.Join(", ", lstBy) & " ORDER BY " & String.Join(", ", lstBy)
            End If

            Dim dtb As New DataTable
            Using rdr = cmd.ExecuteReader()
                For intI As Integer = 0 To rdr.FieldCount - 1
                    dtb.Columns.Add(rdr.GetName(intI), GetType(Decimal))
                Next
                Do While rdr.Read()
                    Dim row As DataRow = dtb.NewRow
                    For intI As Integer = 0 To rdr.FieldCount - 1
                        row(intI) = If(IsDBNull(rdr(intI)), 0D, rdr(intI))
                    Next
                    dtb.Rows.Add(row)
                Loop
            End Using
            Return dtb
        End Function

    End Class

End Namespace

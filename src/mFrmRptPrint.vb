''' <summary>
''' 帳票出力画面。表示されると RptMT2125_Out を作って実行し、gintPrintType に従って
''' 1:プレビュー（閉じられるまで表示）、2:プリンタへ印刷、3:PDF 出力 を行う。2・3 は終われば閉じる。
''' 実行中は gcntFP（ファンクションキーパネル）を画面下に置き、帳票がその進捗バーを動かす。
''' </summary>
Public Class mFrmRptPrint

    ''' <summary>
    ''' Passed on as the printer name when neither setting holds one; Document.Print falls back to
    ''' the same text for an empty name, so both cases write to one spool file.
    ''' </summary>
    Private Const C_既定プリンタ As String = "既定のプリンタ"

    ''' <summary>
    ''' Kept in a field so the report and its Document outlive Shown while the preview viewer
    ''' displays them.
    ''' </summary>
    Private mRpt As RptMT2125_Out

    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '進捗表示用のファンクションキーパネルを画面下に置く
        gcntFP.Dock = DockStyle.Bottom
        Me.Controls.Add(gcntFP)
        'プレビュー以外ではビューアは使わない
        Viewer1.Visible = (gintPrintType = 1)
    End Sub

    ''' <summary>
    ''' 帳票は画面が出てから作る。RptMT2125_Out は作成時に gdtb作表メイン の件数を読むので、
    ''' 集計が終わった後（ShowDialog の後）でなければならない。
    ''' 閉じるときは DialogResult を入れる。Mono の Close() は、別のモーダル画面（範囲画面）が
    ''' まだアクティブな間（ウィンドウマネージャがあるとき）は無視されるため。
    ''' </summary>
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Paints the form and the progress panel before Run blocks the UI thread.
        Me.Refresh()
        Try
            mRpt = New RptMT2125_Out
            mRpt.Run()

            Select Case gintPrintType
                Case 1                          'プレビュー
                    ' No DialogResult is set here, so the form stays open until the user closes
                    ' the preview.
                    Viewer1.Document = mRpt.Document
                Case 2                          '印刷
                    mRpt.Document.Printer.PrinterName = fncプリンタ名取得()
                    ' Both False: prints with no print dialog and no status dialog.
                    mRpt.Document.Print(False, False)
                    Me.DialogResult = DialogResult.OK
                Case 3                          'PDF
                    Dim objPdf As New DataDynamics.ActiveReports.Export.Pdf.PdfExport
                    objPdf.Export(mRpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                    Me.DialogResult = DialogResult.OK
                Case Else
                    Me.DialogResult = DialogResult.Cancel
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
            ' Any failure in building, running or output ends as Abort, which also closes a
            ' preview that had been assigned.
            Me.DialogResult = DialogResult.Abort
        End Try
    End Sub

    ''' <summary>
    ''' 印刷先：画面定義のプリンタ名 → INI のプリンタ名 → 既定のプリンタ の順。
    ''' </summary>
    Private Function fncプリンタ名取得() As String
        ' Names of only blanks count as unset: gstrPrinterNm of spaces and gstrIniプリンター of P1
        ' gives P1.
        Dim strName As String = Trim(gstrPrinterNm)
        If strName = "" Then strName = Trim(gstrIniプリンター)
        If strName = "" Then strName = C_既定プリンタ
        Return strName
    End Function

    Private Sub mFrmRptPrint_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'gcntFP は共用なので、この画面と一緒に破棄されないよう外しておく
        Me.Controls.Remove(gcntFP)
    End Sub

    ''' <summary>
    ''' 閉じた後、キー入力の行き先を範囲画面へ戻す。Mono は入力の行き先を持つ画面を破棄すると
    ''' 行き先をなくし、範囲画面が活性化し直されるまで戻さない（2・3 では活性化し直されない）。
    ''' </summary>
    Private Sub mFrmRptPrint_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        gFrmプリント範囲.Focus()
    End Sub

End Class

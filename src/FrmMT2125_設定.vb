Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' 処理設定: the printer of 即印字. OK stores the name in the screen definition (Xmlプリンター), writes
''' the definition file in its Shift_JIS XML format and applies it at once to gstrPrinterNm and the
''' header; an empty name clears both. Cancel changes nothing.
''' </summary>
Public Class FrmMT2125_設定
    Private mfrmMain As mFrmMT2125 = Application.OpenForms.OfType(Of mFrmMT2125)().First()

    Private Sub FrmMT2125_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbプリンター.Items.Add(strPrinter)
        Next
        cmbプリンター.Text = mfrmMain.mXml画面定義.Xmlプリンター
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim st As StreamWriter

        mfrmMain.mXml画面定義.Xmlプリンター = cmbプリンター.Text.Trim
        st = New StreamWriter(gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
        Call New XmlSerializer(GetType(mFrmMT2125.XmlData)).Serialize(st, mfrmMain.mXml画面定義)
        st.Close()

        gstrPrinterNm = mfrmMain.mXml画面定義.Xmlプリンター                          'プリンタ名称
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class

' Stand-in for the report engine's document, pages and printer (DataDynamics.ActiveReports). The
' printer is a stand-in too: Print writes no device output but appends each page as text lines
' ("PAGE n", then every text item in reading order) to <folder of the program>/SPOOL/<printer name>.prn.
Imports System.IO
Imports System.Linq

Namespace DataDynamics.ActiveReports

    Public Enum PageItemKind
        Text
        Rect
        Line
    End Enum

    ''' <summary>頁に描く 1 項目。位置はインチ（用紙の左上から）。Line は (X, Y)-(X + W, Y + H)。</summary>
    Public Class PageItem
        Public Kind As PageItemKind
        Public X As Single
        Public Y As Single
        Public W As Single
        Public H As Single
        Public Text As String = ""
        Public FontSize As Single = 9
        Public Alignment As TextAlignment
        ''' <summary>Rect の塗り色</summary>
        Public Color As Color
        ''' <summary>True: 総頁数（配置が終わってから Text を入れる）</summary>
        Friend IsTotalPages As Boolean
    End Class

    Public Class Page
        Public ReadOnly Property Items As New List(Of PageItem)
    End Class

    Public Class Printer
        Public Property PrinterName As String = ""
    End Class

    Public Class Document
        Public Property PageWidth As Single = 11.69F
        Public Property PageHeight As Single = 8.27F
        Public ReadOnly Property Pages As New List(Of Page)
        Public ReadOnly Property Printer As New Printer

        ''' <summary>
        ''' プリンタの代わり：ダイアログは出さず、SPOOL\&lt;プリンタ名&gt;.prn に頁の文字を追記する。
        ''' プリンタ名が空なら「既定のプリンタ」。
        ''' </summary>
        Public Function Print(showPrintDialog As Boolean, showStatusDialog As Boolean) As Boolean
            Dim strName As String = If(String.IsNullOrEmpty(Printer.PrinterName), "既定のプリンタ", Printer.PrinterName)
            For Each c As Char In Path.GetInvalidFileNameChars()
                strName = strName.Replace(c, "_"c)
            Next
            Dim strDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SPOOL")
            Directory.CreateDirectory(strDir)
            Using w As New StreamWriter(Path.Combine(strDir, strName & ".prn"), True, New System.Text.UTF8Encoding(False))
                For n As Integer = 0 To Pages.Count - 1
                    w.WriteLine("PAGE " & (n + 1).ToString())
                    Dim items = Pages(n).Items.Where(Function(it) it.Kind = PageItemKind.Text) _
                                    .OrderBy(Function(it) Math.Round(it.Y * 50)).ThenBy(Function(it) it.X)
                    For Each it In items
                        w.WriteLine(it.Text)
                    Next
                Next
            End Using
            Return True
        End Function
    End Class

End Namespace

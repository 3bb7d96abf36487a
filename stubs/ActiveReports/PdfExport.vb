' Stand-in for the report engine's PDF export (DataDynamics.ActiveReports.Export.Pdf.PdfExport): writes
' the pages of a Document with PDFsharp 6, text in IPA Gothic (embedded, Unicode) loaded from the font file.
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace DataDynamics.ActiveReports.Export.Pdf

    Public Class PdfExport

        Public Sub Export(document As Document, fileName As String)
            IpaFontResolver.Install()
            Dim fonts As New Dictionary(Of Single, XFont)
            Using pdf As New PdfDocument
                For Each pg In document.Pages
                    Dim p As PdfPage = pdf.AddPage()
                    p.Width = XUnit.FromInch(document.PageWidth)
                    p.Height = XUnit.FromInch(document.PageHeight)
                    Using g As XGraphics = XGraphics.FromPdfPage(p)
                        For Each it In pg.Items
                            Dim r As New XRect(it.X * 72, it.Y * 72, it.W * 72, it.H * 72)
                            Select Case it.Kind
                                Case PageItemKind.Rect
                                    g.DrawRectangle(New XSolidBrush(XColor.FromArgb(it.Color.R, it.Color.G, it.Color.B)), r)
                                Case PageItemKind.Line
                                    ' Every line is black and 0.5 point wide in this stub;
                                    ' ActiveReports lines carry their own LineColor and
                                    ' LineWeight.
                                    g.DrawLine(New XPen(XColors.Black, 0.5), r.X, r.Y, r.X + r.Width, r.Y + r.Height)
                                Case PageItemKind.Text
                                    If Not fonts.ContainsKey(it.FontSize) Then
                                        ' Text always uses IPA Gothic, regular, at the item's
                                        ' size; the ActiveReports PDF export uses each control's
                                        ' own font.
                                        fonts(it.FontSize) = New XFont(IpaFontResolver.C_FAMILY, it.FontSize, XFontStyleEx.Regular,
                                                                       New XPdfFontOptions(PdfFontEncoding.Unicode))
                                    End If
                                    Dim fmt As XStringFormat = If(it.Alignment = TextAlignment.Right, XStringFormats.CenterRight,
                                                               If(it.Alignment = TextAlignment.Center, XStringFormats.Center, XStringFormats.CenterLeft))
                                    g.DrawString(it.Text, fonts(it.FontSize), XBrushes.Black, r, fmt)
                            End Select
                        Next
                    End Using
                Next
                pdf.Save(fileName)
            End Using
        End Sub
    End Class

    ''' <summary>どのフォント名でも IPA ゴシックのファイルを返す（Linux/Mono 用）</summary>
    Friend Class IpaFontResolver
        Implements IFontResolver

        Friend Const C_FAMILY As String = "IPAGothic"
        Private Shared ReadOnly mPaths As String() = {
            "/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf",
            "/usr/share/fonts/truetype/fonts-japanese-gothic.ttf",
            "C:\Windows\Fonts\ipag.ttf"}

        Friend Shared Sub Install()
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New IpaFontResolver
        End Sub

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo(C_FAMILY)
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            For Each strPath In mPaths
                If File.Exists(strPath) Then Return File.ReadAllBytes(strPath)
            Next
            Throw New FileNotFoundException("IPA Gothic font file not found", mPaths(0))
        End Function
    End Class

End Namespace

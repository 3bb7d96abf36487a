' Stand-in for the report engine's viewer control (DataDynamics.ActiveReports.Viewer.Viewer): shows the
' pages of a Document one at a time, drawn with GDI+ in a scrollable panel, with previous/next buttons.
Namespace DataDynamics.ActiveReports.Viewer

    Public Class Viewer
        Inherits UserControl

        ''' <summary>
        ''' This stub offers only previous and next page buttons; the ActiveReports viewer toolbar
        ''' also has printing, zoom and find.
        ''' </summary>
        Private ReadOnly mBar As New Panel With {.Dock = DockStyle.Top, .Height = 32}
        Private ReadOnly mPrev As New Button With {.Text = "< 前頁", .Left = 4, .Top = 4, .Width = 80, .Height = 24}
        Private ReadOnly mNext As New Button With {.Text = "次頁 >", .Left = 88, .Top = 4, .Width = 80, .Height = 24}
        Private ReadOnly mInfo As New System.Windows.Forms.Label With {.Left = 176, .Top = 8, .Width = 200, .Height = 20}
        Private ReadOnly mScroll As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.DimGray}
        Private ReadOnly mCanvas As New PageCanvas With {.Left = 10, .Top = 10}
        Private mDocument As Document
        Private mPageIndex As Integer

        Public Sub New()
            mBar.Controls.AddRange(New Control() {mPrev, mNext, mInfo})
            mScroll.Controls.Add(mCanvas)
            Me.Controls.Add(mScroll)
            Me.Controls.Add(mBar)
            mScroll.BringToFront()
            AddHandler mPrev.Click, Sub() ShowPage(mPageIndex - 1)
            AddHandler mNext.Click, Sub() ShowPage(mPageIndex + 1)
        End Sub

        ''' <summary>表示する文書。設定すると 1 頁目を出す。</summary>
        Public Property Document As Document
            Get
                Return mDocument
            End Get
            Set(value As Document)
                mDocument = value
                ShowPage(0)
            End Set
        End Property

        Private Sub ShowPage(index As Integer)
            Dim intCount As Integer = If(mDocument Is Nothing, 0, mDocument.Pages.Count)
            mPageIndex = Math.Max(0, Math.Min(index, intCount - 1))
            mCanvas.Document = mDocument
            mCanvas.Page = If(intCount = 0, Nothing, mDocument.Pages(mPageIndex))
            mPrev.Enabled = mPageIndex > 0
            mNext.Enabled = mPageIndex < intCount - 1
            mInfo.Text = If(intCount = 0, "0 / 0", (mPageIndex + 1).ToString() & " / " & intCount.ToString())
            mScroll.AutoScrollPosition = New Point(0, 0)
            mCanvas.Invalidate()
        End Sub
    End Class

    ''' <summary>1 頁を 96 dpi で描く</summary>
    Friend Class PageCanvas
        Inherits Control

        ''' <summary>
        ''' Pages are drawn at a fixed 96 dpi with no zoom and text always in IPAGothic, whereas the
        ''' ActiveReports viewer zooms and renders each control's own font.
        ''' </summary>
        Private Const C_DPI As Single = 96
        Private mDocument As Document
        Public Page As Page

        Public Sub New()
            Me.DoubleBuffered = True
            Me.BackColor = Color.White
        End Sub

        Public Property Document As Document
            Get
                Return mDocument
            End Get
            Set(value As Document)
                mDocument = value
                If value IsNot Nothing Then Me.Size = New Size(CInt(value.PageWidth * C_DPI), CInt(value.PageHeight * C_DPI))
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Page Is Nothing Then Return
            Dim g = e.Graphics
            g.PageUnit = GraphicsUnit.Pixel
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            For Each it In Page.Items
                Dim r As New RectangleF(it.X * C_DPI, it.Y * C_DPI, it.W * C_DPI, it.H * C_DPI)
                Select Case it.Kind
                    Case PageItemKind.Rect
                        Using b As New SolidBrush(it.Color)
                            g.FillRectangle(b, r)
                        End Using
                    Case PageItemKind.Line
                        g.DrawLine(Pens.Black, r.Left, r.Top, r.Left + r.Width, r.Top + r.Height)
                    Case PageItemKind.Text
                        Using f As New Font("IPAGothic", it.FontSize * C_DPI / 72, GraphicsUnit.Pixel),
                              sf As New StringFormat(StringFormatFlags.NoWrap)
                            sf.LineAlignment = StringAlignment.Center
                            sf.Alignment = If(it.Alignment = TextAlignment.Right, StringAlignment.Far,
                                              If(it.Alignment = TextAlignment.Center, StringAlignment.Center, StringAlignment.Near))
                            g.DrawString(it.Text, f, Brushes.Black, r, sf)
                        End Using
                End Select
            Next
        End Sub
    End Class

End Namespace

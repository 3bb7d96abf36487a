' Stand-in for the report engine's report base class (DataDynamics.ActiveReports.ActiveReport): reads
' the .rpx layout (own plain XML), runs DataInitialize / FetchData / section Format events and lays
' the sections out on the pages of Document (one group level, landscape A4 unless the layout says else).
Imports System.Globalization
Imports System.Linq
Imports System.Xml

Namespace DataDynamics.ActiveReports

    Public Class Field
        Public Property Name As String = ""
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly mFields As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(name As String)
            If Not mFields.ContainsKey(name) Then mFields.Add(name, New Field With {.Name = name})
        End Sub

        Default Public ReadOnly Property Item(name As String) As Field
            Get
                Return mFields(name)
            End Get
        End Property

        ''' <summary>Field の値（無い Field は Nothing）</summary>
        Friend Function ValueOf(name As String) As Object
            Dim f As Field = Nothing
            If mFields.TryGetValue(name, f) Then Return f.Value
            Return Nothing
        End Function
    End Class

    Public Class SectionCollection
        Friend ReadOnly List As New List(Of Section)

        Default Public ReadOnly Property Item(name As String) As Section
            Get
                Return List.Find(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class ActiveReport

        Public Class FetchEventArgs
            Inherits EventArgs
            ''' <summary>True のまま返るとデータ終わり</summary>
            Public Property EOF As Boolean = True
        End Class

        Public Event DataInitialize As EventHandler
        Public Event FetchData(sender As Object, eArgs As FetchEventArgs)

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection
        Public ReadOnly Property Document As New Document

        Private mLeftMargin As Single = 0.5F
        Private mTopMargin As Single = 0.4F
        Private mBottomMargin As Single = 0.4F
        Private mPrintWidth As Single = 10.69F

        ' 配置中の状態
        Private mY As Single
        Private mInGroup As Boolean
        Private ReadOnly mSums As New Dictionary(Of TextBox, Decimal)

#Region "レイアウト読込"
        ''' <summary>reportType のアセンブリに埋め込まれた .rpx（XML）を読んで Sections を作る。</summary>
        Public Sub LoadLayout(reportType As Type, resourceName As String)
            Dim xml As New XmlDocument
            Using s = reportType.Assembly.GetManifestResourceStream(resourceName)
                If s Is Nothing Then Throw New ArgumentException("Layout resource not found: " & resourceName)
                xml.Load(s)
            End Using
            Dim root As XmlElement = xml.DocumentElement
            Document.PageWidth = Num(root, "PaperWidth", Document.PageWidth)
            Document.PageHeight = Num(root, "PaperHeight", Document.PageHeight)
            mLeftMargin = Num(root, "LeftMargin", mLeftMargin)
            mTopMargin = Num(root, "TopMargin", mTopMargin)
            mBottomMargin = Num(root, "BottomMargin", mBottomMargin)
            mPrintWidth = Num(root, "PrintWidth", Document.PageWidth - 2 * mLeftMargin)

            Sections.List.Clear()
            For Each xs As XmlElement In root.SelectNodes("Sections/Section")
                Dim sec As Section
                Select Case xs.GetAttribute("Type")
                    Case "PageHeader" : sec = New PageHeader
                    Case "GroupHeader"
                        sec = New GroupHeader With {.DataField = xs.GetAttribute("DataField"),
                                                    .RepeatOnPage = Bool(xs, "RepeatOnPage", False)}
                    Case "Detail" : sec = New Detail
                    Case "GroupFooter" : sec = New GroupFooter
                    Case "PageFooter" : sec = New PageFooter
                    ' Only the five section types below are read here; ActiveReports also has
                    ' ReportHeader and ReportFooter sections, which this stub rejects with a
                    ' FormatException.
                    Case Else : Throw New FormatException("Unknown section type: " & xs.GetAttribute("Type"))
                End Select
                sec.Name = xs.GetAttribute("Name")
                sec.Height = Num(xs, "Height", 0)
                sec.Visible = Bool(xs, "Visible", True)
                For Each xc As XmlElement In xs.SelectNodes("Controls/*")
                    sec.Controls.Add(ReadControl(xc))
                Next
                Sections.List.Add(sec)
            Next
        End Sub

        Private Shared Function ReadControl(xc As XmlElement) As ARControl
            Dim c As ARControl
            Select Case xc.Name
                Case "TextBox"
                    Dim tb As New TextBox
                    tb.OutputFormat = xc.GetAttribute("OutputFormat")
                    If xc.HasAttribute("SummaryType") Then tb.SummaryType = CType([Enum].Parse(GetType(SummaryType), xc.GetAttribute("SummaryType")), SummaryType)
                    If xc.HasAttribute("SummaryRunning") Then tb.SummaryRunning = CType([Enum].Parse(GetType(SummaryRunning), xc.GetAttribute("SummaryRunning")), SummaryRunning)
                    If xc.HasAttribute("SummaryFunc") Then tb.SummaryFunc = CType([Enum].Parse(GetType(SummaryFunc), xc.GetAttribute("SummaryFunc")), SummaryFunc)
                    tb.SummaryGroup = xc.GetAttribute("SummaryGroup")
                    c = tb
                Case "Label" : c = New Label
                Case "Line" : c = New Line
                ' Only TextBox, Label and Line are built here; ActiveReports layouts may also hold
                ' controls such as Picture, Shape or SubReport, which make this stub throw.
                Case Else : Throw New FormatException("Unknown control: " & xc.Name)
            End Select
            c.Name = xc.GetAttribute("Name")
            c.Left = Num(xc, "Left", 0)
            c.Top = Num(xc, "Top", 0)
            c.Width = Num(xc, "Width", 0)
            c.Height = Num(xc, "Height", 0)
            c.Visible = Bool(xc, "Visible", True)
            If xc.HasAttribute("BackColor") Then c.BackColor = Color.FromName(xc.GetAttribute("BackColor"))
            If TypeOf c Is TextControl Then
                Dim t = DirectCast(c, TextControl)
                t.Text = xc.GetAttribute("Text")
                t.DataField = xc.GetAttribute("DataField")
                t.FontSize = Num(xc, "FontSize", t.FontSize)
                If xc.HasAttribute("Alignment") Then t.Alignment = CType([Enum].Parse(GetType(TextAlignment), xc.GetAttribute("Alignment")), TextAlignment)
            End If
            Return c
        End Function

        Private Shared Function Num(x As XmlElement, name As String, def As Single) As Single
            If Not x.HasAttribute(name) Then Return def
            Return Single.Parse(x.GetAttribute(name), CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Bool(x As XmlElement, name As String, def As Boolean) As Boolean
            If Not x.HasAttribute(name) Then Return def
            Return Boolean.Parse(x.GetAttribute(name))
        End Function
#End Region

#Region "実行・配置"
        ''' <summary>データを最後まで読み、各セクションを頁に配置して Document に入れる。</summary>
        Public Sub Run()
            Document.Pages.Clear()
            mInGroup = False
            RaiseEvent DataInitialize(Me, EventArgs.Empty)

            ' Only the first GroupHeader and GroupFooter take part, so this stub runs one group
            ' level, while ActiveReports can nest several groups.
            Dim gh = SectionOf(Of GroupHeader)()
            Dim gf = SectionOf(Of GroupFooter)()
            Dim dt = SectionOf(Of Detail)()
            Dim strKey As String = ""

            NewPage()
            Do
                Dim e As New FetchEventArgs
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do

                If gh IsNot Nothing Then
                    Dim strNewKey As String = Convert.ToString(Fields.ValueOf(gh.DataField))
                    If Not mInGroup OrElse strNewKey <> strKey Then
                        ' 前のグループを閉じてから新しいグループを始める
                        If mInGroup Then
                            EmitSection(gf)
                            mInGroup = False
                        End If
                        ResetSums(gh.Name)
                        EmitSection(gh)
                        mInGroup = True
                        strKey = strNewKey
                    End If
                End If
                AddSums()
                EmitSection(dt)
            Loop
            If mInGroup Then
                EmitSection(gf)
                mInGroup = False
            End If
            EndPage()

            ' 総頁数は配置が終わってから入れる
            For Each pg In Document.Pages
                For Each it In pg.Items
                    If it.IsTotalPages Then it.Text = Document.Pages.Count.ToString()
                Next
            Next
        End Sub

        Private Function SectionOf(Of T As Section)() As T
            Return Sections.List.OfType(Of T)().FirstOrDefault()
        End Function

        Private ReadOnly Property ContentBottom As Single
            Get
                Dim pf = SectionOf(Of PageFooter)()
                Dim sngFooter As Single = If(pf IsNot Nothing AndAlso pf.Visible, pf.Height, 0)
                Return Document.PageHeight - mBottomMargin - sngFooter
            End Get
        End Property

        Private Sub NewPage()
            Document.Pages.Add(New Page)
            mY = mTopMargin
            Dim ph = SectionOf(Of PageHeader)()
            If ph IsNot Nothing Then
                Bind(ph)
                ph.RaiseFormat()
                If ph.Visible Then
                    Render(ph, mY)
                    mY += ph.Height
                End If
            End If
            ' グループの途中で頁が変わったら、グループヘッダーを（前の内容のまま）もう一度出す
            Dim gh = SectionOf(Of GroupHeader)()
            If mInGroup AndAlso gh IsNot Nothing AndAlso gh.RepeatOnPage AndAlso gh.Visible Then
                Render(gh, mY)
                mY += gh.Height
            End If
        End Sub

        Private Sub EndPage()
            Dim pf = SectionOf(Of PageFooter)()
            If pf Is Nothing Then Return
            Bind(pf)
            pf.RaiseFormat()
            If pf.Visible Then Render(pf, Document.PageHeight - mBottomMargin - pf.Height)
        End Sub

        ''' <summary>値を入れ、Format を起こし、入らなければ改頁してから配置する。</summary>
        Private Sub EmitSection(sec As Section)
            If sec Is Nothing Then Return
            Bind(sec)
            sec.RaiseFormat()
            If Not sec.Visible Then Return
            ' Section heights stay fixed in this stub, so a section is placed whole or moved whole
            ' to a new page; ActiveReports can first grow or shrink sections (CanGrow, CanShrink)
            ' to fit their content.
            If mY + sec.Height > ContentBottom Then
                EndPage()
                NewPage()
            End If
            Render(sec, mY)
            mY += sec.Height
        End Sub

        Private Sub ResetSums(groupName As String)
            For Each sec In Sections.List
                For Each tb In sec.Controls.OfType(Of TextBox)()
                    If tb.SummaryType = SummaryType.SubTotal AndAlso
                       (tb.SummaryGroup = "" OrElse String.Equals(tb.SummaryGroup, groupName, StringComparison.OrdinalIgnoreCase)) Then
                        mSums(tb) = 0D
                    End If
                Next
            Next
        End Sub

        Private Sub AddSums()
            For Each tb In mSums.Keys.ToList()
                Dim v = Fields.ValueOf(tb.DataField)
                ' SummaryFunc is parsed but not used here: every SubTotal box adds up its values,
                ' while ActiveReports also computes Count, Avg, Min and Max.
                If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso IsNumeric(v) Then mSums(tb) += CDec(v)
            Next
        End Sub

        ''' <summary>DataField の値（SubTotal は集計値）を書式を付けて Text に入れる。</summary>
        Private Sub Bind(sec As Section)
            For Each t In sec.Controls.OfType(Of TextControl)()
                Dim tb = TryCast(t, TextBox)
                If tb IsNot Nothing AndAlso tb.SummaryType = SummaryType.SubTotal Then
                    Dim dec As Decimal = 0D
                    mSums.TryGetValue(tb, dec)
                    tb.Text = FormatValue(dec, tb.OutputFormat)
                ElseIf tb IsNot Nothing AndAlso tb.SummaryType = SummaryType.PageCount Then
                    ' Render で頁番号を入れる
                ElseIf t.DataField <> "" Then
                    t.Text = FormatValue(Fields.ValueOf(t.DataField), If(tb Is Nothing, "", tb.OutputFormat))
                End If
            Next
        End Sub

        Private Shared Function FormatValue(v As Object, fmt As String) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If fmt = "" Then Return Convert.ToString(v)
            If TypeOf v Is String Then
                If Not IsNumeric(v) Then Return CStr(v)
                v = CDec(v)
            End If
            Return Format(v, fmt)
        End Function

        ''' <summary>セクションを y（用紙の上端からのインチ）に描く。非表示の部品は描かない。</summary>
        Private Sub Render(sec As Section, y As Single)
            Dim items = Document.Pages(Document.Pages.Count - 1).Items
            If Not sec.BackColor.IsEmpty AndAlso sec.BackColor.A > 0 Then
                items.Add(New PageItem With {.Kind = PageItemKind.Rect, .X = mLeftMargin, .Y = y, .W = mPrintWidth, .H = sec.Height, .Color = sec.BackColor})
            End If
            For Each c In sec.Controls
                If Not c.Visible Then Continue For
                Dim x As Single = mLeftMargin + c.Left
                Dim top As Single = y + c.Top
                If TypeOf c Is Line Then
                    items.Add(New PageItem With {.Kind = PageItemKind.Line, .X = x, .Y = top, .W = c.Width, .H = c.Height})
                    Continue For
                End If
                If Not c.BackColor.IsEmpty AndAlso c.BackColor.A > 0 Then
                    items.Add(New PageItem With {.Kind = PageItemKind.Rect, .X = x, .Y = top, .W = c.Width, .H = c.Height, .Color = c.BackColor})
                End If
                Dim t = DirectCast(c, TextControl)
                Dim it As New PageItem With {.Kind = PageItemKind.Text, .X = x, .Y = top, .W = c.Width, .H = c.Height,
                                             .Text = t.Text, .FontSize = t.FontSize, .Alignment = t.Alignment}
                Dim tb = TryCast(c, TextBox)
                If tb IsNot Nothing AndAlso tb.SummaryType = SummaryType.PageCount Then
                    If tb.SummaryRunning = SummaryRunning.All Then
                        it.IsTotalPages = True
                    Else
                        it.Text = Document.Pages.Count.ToString()
                    End If
                ElseIf String.IsNullOrEmpty(it.Text) Then
                    Continue For
                End If
                items.Add(it)
            Next
        End Sub
#End Region

    End Class

End Namespace

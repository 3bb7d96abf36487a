' Stand-in for the report engine's sections and controls (DataDynamics.ActiveReports): plain objects
' read from the .rpx layout. Positions and sizes are in inches from the section's top-left corner.
Namespace DataDynamics.ActiveReports

    Public Enum SummaryType
        None
        SubTotal
        PageCount
    End Enum

    ''' <summary>SubTotal: Group sums over the group. PageCount: All is the total page count, else the page number.</summary>
    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public Enum SummaryFunc
        Sum
    End Enum

    Public Enum TextAlignment
        Left
        Center
        Right
    End Enum

    ''' <summary>帳票の部品の共通部分</summary>
    Public MustInherit Class ARControl
        Public Property Name As String = ""
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Visible As Boolean = True
        Public Property BackColor As Color = Color.Empty
    End Class

    ''' <summary>文字を出す部品（Label・TextBox）。DataField があればその Field の値を Text にする。</summary>
    Public MustInherit Class TextControl
        Inherits ARControl
        Public Property Text As String = ""
        Public Property DataField As String = ""
        Public Property Alignment As TextAlignment = TextAlignment.Left
        Public Property FontSize As Single = 9
    End Class

    Public Class Label
        Inherits TextControl
    End Class

    Public Class TextBox
        Inherits TextControl
        ''' <summary>VB の Format 書式（数値・日付の値に使う）</summary>
        Public Property OutputFormat As String = ""
        Public Property SummaryType As SummaryType = SummaryType.None
        Public Property SummaryFunc As SummaryFunc = SummaryFunc.Sum
        Public Property SummaryRunning As SummaryRunning = SummaryRunning.None
        ''' <summary>SubTotal の対象となるグループヘッダーの名前</summary>
        Public Property SummaryGroup As String = ""
    End Class

    ''' <summary>(Left, Top) から (Left + Width, Top + Height) への線</summary>
    Public Class Line
        Inherits ARControl
    End Class

    Public MustInherit Class Section
        Public Property Name As String = ""
        Public Property Height As Single
        Public Property Visible As Boolean = True
        Public Property BackColor As Color = Color.Empty
        Public ReadOnly Property Controls As New List(Of ARControl)

        ''' <summary>各セクションを配置する直前に発生する</summary>
        Public Event Format As EventHandler

        Friend Sub RaiseFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
        ''' <summary>この Field の値が変わると新しいグループになる</summary>
        Public Property DataField As String = ""
        ''' <summary>True: グループが頁をまたぐと、新しい頁の先頭にもう一度出す</summary>
        Public Property RepeatOnPage As Boolean
    End Class

    Public Class Detail
        Inherits Section
        Public ReadOnly Property Bookmarks As New List(Of String)

        Public Sub AddBookmark(text As String)
            Bookmarks.Add(text)
        End Sub
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

End Namespace

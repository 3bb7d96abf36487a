' Stand-in for System.Data.OracleClient (the Oracle server): the members the program and the
' other stand-ins call, handed on to SQLite through Mono.Data.Sqlite. "Data Source" in the
' connection string names a database file on this machine. The Oracle forms that the given SQL
' uses are turned into SQLite's: NVL becomes IFNULL and the (+) outer join a LEFT JOIN. Numbers
' come back as Decimal, as Oracle's NUMBER does.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.OracleClient

    Public Class OracleConnection
        Implements IDisposable

        Public Property ConnectionString As String = ""
        Friend mcnnSqlite As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnnSqlite Is Nothing Then Return ConnectionState.Closed
                Return mcnnSqlite.State
            End Get
        End Property

        ''' <summary>Opens the SQLite file named by Data Source; User Id and Password are ignored.</summary>
        Public Sub Open()
            Dim strFile As String = ""
            For Each strPart As String In ConnectionString.Split(";"c)
                Dim intEq As Integer = strPart.IndexOf("="c)
                If intEq > 0 AndAlso strPart.Substring(0, intEq).Trim.ToUpper = "DATA SOURCE" Then
                    strFile = strPart.Substring(intEq + 1).Trim
                End If
            Next
            ' A missing file throws InvalidOperationException carrying the ORA-12154 text, whereas
            ' the real OracleConnection reports a failed connect as an OracleException, so
            ' handlers that catch only OracleException will not see this one.
            If Not IO.File.Exists(strFile) Then
                Throw New InvalidOperationException("ORA-12154: database file not found: " & strFile)
            End If
            mcnnSqlite = New SqliteConnection("Data Source=" & strFile & ";Version=3;")
            mcnnSqlite.Open()
        End Sub

        Public Sub Close()
            If mcnnSqlite IsNot Nothing Then mcnnSqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OracleParameterCollection
        Friend mlst As New List(Of KeyValuePair(Of String, Object))

        Public Sub AddWithValue(ByVal strName As String, ByVal objValue As Object)
            mlst.Add(New KeyValuePair(Of String, Object)(strName, objValue))
        End Sub
    End Class

    Public Class OracleCommand
        Implements IDisposable

        Public Property CommandText As String = ""
        Public Property Connection As OracleConnection
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL
            Connection = cnn
        End Sub

        Private Function fncCommand() As SqliteCommand
            ' Unlike the real OracleCommand, which sends CommandText to the server as written,
            ' this stub rewrites the text through fncToSqlite and builds a fresh SqliteCommand on
            ' every execute.
            Dim cmd As New SqliteCommand(fncToSqlite(CommandText), Connection.mcnnSqlite)
            For Each kv In Parameters.mlst
                cmd.Parameters.AddWithValue(kv.Key, kv.Value)
            Next
            Return cmd
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Return New OracleDataReader(fncCommand().ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return fncCommand().ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>Turns the Oracle forms of the given SQL into SQLite's.</summary>
        Public Shared Function fncToSqlite(ByVal strSQL As String) As String
            strSQL = Regex.Replace(strSQL, "\bNVL\s*\(", "IFNULL(", RegexOptions.IgnoreCase)
            If strSQL.Contains("(+)") Then strSQL = fncOuterJoin(strSQL)
            Return strSQL
        End Function

        ''' <summary>
        ''' FROM A, B WHERE x AND B.c(+) = A.c ... becomes FROM A LEFT JOIN B ON B.c = A.c WHERE x ...:
        ''' every condition that marks a table with (+) moves into that table's ON clause.
        ''' </summary>
        Private Shared Function fncOuterJoin(ByVal strSQL As String) As String
            Dim m As Match = Regex.Match(strSQL, "^(?<head>.*?\bFROM\b)(?<from>.*?)\bWHERE\b(?<where>.*?)(?<tail>\b(GROUP|ORDER)\s+BY\b.*)?$",
                                         RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Return strSQL
            Dim lstConds As New List(Of String)
            Dim dicJoin As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
            For Each strCond As String In Regex.Split(m.Groups("where").Value, "\bAND\b", RegexOptions.IgnoreCase)
                Dim mo As Match = Regex.Match(strCond, "(\w+)\.\w+\s*\(\+\)")
                If mo.Success Then
                    If Not dicJoin.ContainsKey(mo.Groups(1).Value) Then dicJoin(mo.Groups(1).Value) = New List(Of String)
                    dicJoin(mo.Groups(1).Value).Add(strCond.Replace("(+)", "").Trim)
                ElseIf strCond.Trim <> "" Then
                    lstConds.Add(strCond.Trim)
                End If
            Next
            Dim lstInner As New List(Of String)
            Dim strOuter As String = ""
            For Each strTable As String In m.Groups("from").Value.Split(","c)
                Dim strParts() As String = strTable.Trim.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim strAlias As String = strParts(strParts.Length - 1)
                If dicJoin.ContainsKey(strAlias) Then
                    strOuter &= " LEFT JOIN " & strTable.Trim & " ON " & String.Join(" AND ", dicJoin(strAlias))
                Else
                    lstInner.Add(strTable.Trim)
                End If
            Next
            Return m.Groups("head").Value & " " & String.Join(", ", lstInner) & strOuter & vbNewLine &
                   " WHERE " & String.Join(vbNewLine & " AND ", lstConds) & vbNewLine & m.Groups("tail").Value
        End Function
    End Class

    Public Class OracleDataReader
        Implements IDisposable

        Private mrdr As SqliteDataReader

        Friend Sub New(ByVal rdr As SqliteDataReader)
            mrdr = rdr
        End Sub

        Public Function Read() As Boolean
            Return mrdr.Read()
        End Function

        ''' <summary>A column's value; numbers as Decimal, NULL as DBNull.</summary>
        Default Public ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Return fncValue(mrdr.GetOrdinal(strName))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal intI As Integer) As Object
            Get
                Return fncValue(intI)
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return mrdr.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal intI As Integer) As String
            Return mrdr.GetName(intI)
        End Function

        Private Function fncValue(ByVal intI As Integer) As Object
            Dim obj As Object = mrdr.GetValue(intI)
            ' The real reader gives NUMBER columns as Decimal straight from the server; here an
            ' SQLite REAL passes through Double first, and Convert.ToDecimal keeps at most 15
            ' significant digits of a Double, so long fractions can come back rounded.
            If TypeOf obj Is Long OrElse TypeOf obj Is Integer OrElse TypeOf obj Is Double Then Return Convert.ToDecimal(obj)
            Return obj
        End Function

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return mrdr.IsClosed
            End Get
        End Property

        Public Sub Close()
            mrdr.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace

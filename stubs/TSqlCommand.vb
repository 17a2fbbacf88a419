' Part of the stand-in for BELNOVIK.Core.Data: a command that takes the project's T-SQL and runs it
' on SQLite, rewriting first only the forms that SQLite lacks.
Imports System.Data
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Data

    ''' <summary>
    ''' Wraps a SqliteCommand. CommandText keeps the T-SQL as set; it is rewritten each time the
    ''' command runs, so callers may set or change it after GetDbCommand.
    ''' </summary>
    Friend Class TSqlCommand
        Implements IDbCommand

        Private ReadOnly m_command As SqliteCommand

        Public Sub New(ByVal command As SqliteCommand)
            m_command = command
            CommandText = command.CommandText
        End Sub

        Public Property CommandText As String Implements IDbCommand.CommandText

        Public Property Connection As IDbConnection Implements IDbCommand.Connection
            Get
                Return m_command.Connection
            End Get
            Set(ByVal value As IDbConnection)
                m_command.Connection = CType(value, SqliteConnection)
            End Set
        End Property

        Public ReadOnly Property Parameters As IDataParameterCollection Implements IDbCommand.Parameters
            Get
                Return m_command.Parameters
            End Get
        End Property

        Public Property Transaction As IDbTransaction Implements IDbCommand.Transaction
            Get
                Return m_command.Transaction
            End Get
            Set(ByVal value As IDbTransaction)
                m_command.Transaction = CType(value, SqliteTransaction)
            End Set
        End Property

        Public Property CommandTimeout As Integer Implements IDbCommand.CommandTimeout
            Get
                Return m_command.CommandTimeout
            End Get
            Set(ByVal value As Integer)
                m_command.CommandTimeout = value
            End Set
        End Property

        Public Property CommandType As CommandType Implements IDbCommand.CommandType
            Get
                Return m_command.CommandType
            End Get
            Set(ByVal value As CommandType)
                m_command.CommandType = value
            End Set
        End Property

        Public Property UpdatedRowSource As UpdateRowSource Implements IDbCommand.UpdatedRowSource
            Get
                Return m_command.UpdatedRowSource
            End Get
            Set(ByVal value As UpdateRowSource)
                m_command.UpdatedRowSource = value
            End Set
        End Property

        Public Function CreateParameter() As IDbDataParameter Implements IDbCommand.CreateParameter
            Return m_command.CreateParameter()
        End Function

        Public Function ExecuteNonQuery() As Integer Implements IDbCommand.ExecuteNonQuery
            Return Rewritten().ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As IDataReader Implements IDbCommand.ExecuteReader
            Return Rewritten().ExecuteReader()
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As IDataReader Implements IDbCommand.ExecuteReader
            Return Rewritten().ExecuteReader(behavior)
        End Function

        Public Function ExecuteScalar() As Object Implements IDbCommand.ExecuteScalar
            Return Rewritten().ExecuteScalar()
        End Function

        Public Sub Prepare() Implements IDbCommand.Prepare
            Rewritten().Prepare()
        End Sub

        Public Sub Cancel() Implements IDbCommand.Cancel
            m_command.Cancel()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_command.Dispose()
        End Sub

        Private Function Rewritten() As SqliteCommand
            Dim tables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using query As New SqliteCommand("SELECT name FROM sqlite_master WHERE type IN ('table', 'view');", m_command.Connection)
                Using reader As IDataReader = query.ExecuteReader()
                    While reader.Read()
                        tables.Add(reader.GetString(0))
                    End While
                End Using
            End Using
            ' Unlike a SqlCommand, which sends its text as set, every run, Prepare included, first
            ' runs one more query on the same connection to list the tables and views, and then
            ' rewrites the T-SQL again.
            m_command.CommandText = TSql.ToSqlite(CommandText, tables)
            Return m_command
        End Function

    End Class

    ''' <summary>
    ''' Rewrites T-SQL that SQLite 3.40 lacks: schema-qualified names (the database names each
    ''' object "Schema.Object"), SCOPE_IDENTITY(), SYSUTCDATETIME(), a VALUES table with a column
    ''' list on its alias, and MERGE.
    ''' </summary>
    Friend Module TSql

        Private Const Options As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

        Public Function ToSqlite(ByVal sql As String, ByVal tables As ISet(Of String)) As String
            sql = Regex.Replace(sql, "(?<![\w.\]])\[?(\w+)\]?\.\[?(\w+)\]?",
                Function(m As Match)
                    Dim name As String = m.Groups(1).Value & "." & m.Groups(2).Value
                    Return If(tables.Contains(name), "[" & name & "]", m.Value)
                End Function)
            ' SQL Server's SCOPE_IDENTITY() returns numeric(38,0), but last_insert_rowid() returns
            ' an SQLite integer, so ExecuteScalar gives a 64-bit integer here where SQL Server
            ' gives a Decimal.
            sql = Regex.Replace(sql, "SCOPE_IDENTITY\(\)", "last_insert_rowid()", Options)
            ' SYSUTCDATETIME() returns a datetime2 with 100-nanosecond precision, but this gives
            ' text such as '2000-01-02 03:04:05.678', with only milliseconds.
            sql = Regex.Replace(sql, "SYSUTCDATETIME\(\)", "strftime('%Y-%m-%d %H:%M:%f', 'now')", Options)
            sql = NameValuesColumns(sql)
            If Regex.IsMatch(sql, "^\s*MERGE\s", Options) Then sql = Merge(sql)
            Return sql
        End Function

        ''' <summary>
        ''' (VALUES ...) AS name(a, b) becomes (SELECT column1 AS a, column2 AS b FROM (VALUES ...)) AS name.
        ''' </summary>
        Private Function NameValuesColumns(ByVal sql As String) As String
            Dim values As New Regex("\(\s*VALUES\b", Options)
            Dim found As Match = values.Match(sql)
            While found.Success
                Dim close As Integer = ClosingParen(sql, found.Index)
                Dim nextStart As Integer = close + 1
                Dim aliasMatch As Match = Regex.Match(sql.Substring(close + 1), "^\s*AS\s+(\w+)\s*\(([^)]*)\)", Options)
                If aliasMatch.Success Then
                    Dim columns As IEnumerable(Of String) = aliasMatch.Groups(2).Value.Split(","c).Select(Function(column, i) String.Format("column{0} AS {1}", i + 1, column.Trim()))
                    Dim replacement As String = "(SELECT " & String.Join(", ", columns) & " FROM " & sql.Substring(found.Index, close + 1 - found.Index) & ") AS " & aliasMatch.Groups(1).Value
                    sql = sql.Substring(0, found.Index) & replacement & sql.Substring(close + 1 + aliasMatch.Length)
                    nextStart = found.Index + replacement.Length
                End If
                found = values.Match(sql, nextStart)
            End While
            Return sql
        End Function

        ''' <summary>
        ''' MERGE target AS t USING (source) AS s ON ... WHEN ... becomes statements with the same
        ''' meaning: the rows to insert and to delete are chosen on the target as it stood before any
        ''' change, then the deletes, updates and inserts run, all in one transaction.
        ''' </summary>
        Private Function Merge(ByVal sql As String) As String
            Dim head As Match = Regex.Match(sql, "^\s*MERGE\s+(?:INTO\s+)?(?<target>\S+)\s+(?:AS\s+)?(?<t>\S+)\s+USING\s*\(", Options)
            Dim close As Integer = ClosingParen(sql, head.Index + head.Length - 1)
            Dim source As String = sql.Substring(head.Index + head.Length, close - head.Index - head.Length)
            Dim body As Match = Regex.Match(sql.Substring(close + 1), "^\s*(?:AS\s+)?(?<s>\S+)\s+ON\s+(?<on>.*?)\s+(?<whens>WHEN\s.*?);?\s*$", Options)
            Dim target As String = head.Groups("target").Value
            Dim t As String = head.Groups("t").Value
            Dim s As String = body.Groups("s").Value
            Dim onCondition As String = body.Groups("on").Value

            Dim prepare As New List(Of String) From {"BEGIN", "CREATE TEMP TABLE merge_source AS SELECT * FROM (" & source & ")"}
            Dim actions As New List(Of String)
            Dim cleanup As New List(Of String) From {"DROP TABLE merge_source"}
            For Each clause As Match In Regex.Matches(body.Groups("whens").Value, "WHEN\s+(?<not>NOT\s+)?MATCHED(?:\s+BY\s+(?<by>TARGET|SOURCE))?(?:\s+AND\s+(?<cond>.*?))?\s+THEN\s+(?<action>.*?)(?=\s+WHEN\s+(?:NOT\s+)?MATCHED|$)", Options)
                Dim condition As String = If(clause.Groups("cond").Success, " AND (" & clause.Groups("cond").Value & ")", "")
                Dim action As String = clause.Groups("action").Value.Trim()
                If Not clause.Groups("not").Success Then
                    ' WHEN MATCHED THEN UPDATE SET t.a = ..., b = ...: SQLite names the set columns unqualified.
                    Dim assignments As String = Regex.Replace(Regex.Replace(action, "^UPDATE\s+SET\s+", "", Options), "(^|,)\s*" & Regex.Escape(t) & "\.", "$1 ", Options)
                    actions.Add(String.Format("UPDATE {0} AS {1} SET {2} FROM merge_source AS {3} WHERE ({4}){5}", target, t, assignments, s, onCondition, condition))
                ElseIf clause.Groups("by").Value.Equals("SOURCE", StringComparison.OrdinalIgnoreCase) Then
                    actions.Insert(0, String.Format("DELETE FROM {0} AS {1} WHERE NOT EXISTS (SELECT 1 FROM merge_source AS {2} WHERE {3}){4}", target, t, s, onCondition, condition))
                Else
                    Dim insert As Match = Regex.Match(action, "^INSERT\s*\((?<columns>[^)]*)\)\s*VALUES\s*\((?<values>.*)\)$", Options)
                    prepare.Add(String.Format("CREATE TEMP TABLE merge_insert AS SELECT * FROM merge_source AS {0} WHERE NOT EXISTS (SELECT 1 FROM {1} AS {2} WHERE {3}){4}", s, target, t, onCondition, condition))
                    actions.Add(String.Format("INSERT INTO {0} ({1}) SELECT {2} FROM merge_insert AS {3}", target, insert.Groups("columns").Value, insert.Groups("values").Value, s))
                    cleanup.Add("DROP TABLE merge_insert")
                End If
            Next
            cleanup.Add("COMMIT")
            Return String.Join(";" & vbLf, prepare.Concat(actions).Concat(cleanup)) & ";"
        End Function

        ''' <summary>
        ''' The index of the parenthesis that closes the one at openIndex; quoted text is skipped.
        ''' </summary>
        Private Function ClosingParen(ByVal sql As String, ByVal openIndex As Integer) As Integer
            Dim depth As Integer = 0
            Dim quoted As Boolean = False
            For i As Integer = openIndex To sql.Length - 1
                Select Case sql(i)
                    Case "'"c : quoted = Not quoted
                    Case "("c : If Not quoted Then depth += 1
                    Case ")"c
                        If Not quoted Then depth -= 1
                        If depth = 0 Then Return i
                End Select
            Next
            Throw New ArgumentException("Unbalanced parentheses in: " & sql)
        End Function

    End Module

End Namespace

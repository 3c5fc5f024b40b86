' Stand-in for SQL Server Compact (System.Data.SqlServerCe) on SQLite, through Mono.Data.Sqlite.
' The .sdf file is an SQLite database (the password is not checked). Each statement is turned
' from SQL CE's dialect into SQLite's before it runs (SqlCeCommand.Translate). Datetimes are
' stored as 'yyyy-MM-dd HH:mm:ss' text and decimals as numbers; engine errors are SqlCeException.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

''' <summary>
''' Carries only a message and an inner exception, whereas SQL CE's SqlCeException also holds an
''' Errors collection and a NativeError number.
''' </summary>
Public Class SqlCeException
    Inherits Common.DbException
    Public Sub New(message As String, Optional inner As Exception = Nothing)
        MyBase.New(message, inner)
    End Sub
    Friend Shared Function Run(Of T)(f As Func(Of T)) As T
        Try
            Return f()
        Catch ex As Exception When Not TypeOf ex Is SqlCeException
            ' Any engine or conversion failure is rethrown as a SqlCeException with SQLite's or
            ' .NET's message, so the error text differs from the messages SQL CE would give.
            Throw New SqlCeException(ex.Message, ex)
        End Try
    End Function
    Friend Shared Sub Exec(a As Action)
        Run(Function()
                a()
                Return 0
            End Function)
    End Sub
End Class

Public Class SqlCeConnection
    Implements IDisposable
    Friend Cn As SqliteConnection
    Public Property ConnectionString As String

    Public Sub New(Optional connectionString As String = Nothing)
        Me.ConnectionString = connectionString
    End Sub

    ' "Data Source =\program files\x.sdf; Password =pw" gives "/program files/x.sdf".
    Friend Shared Function PathOf(cs As String) As String
        For Each part In If(cs, "").Split(";"c)
            Dim kv = part.Split(New Char() {"="c}, 2)
            If kv.Length = 2 AndAlso kv(0).Replace(" ", "").ToLowerInvariant() = "datasource" Then Return kv(1).Trim().Replace("\"c, "/"c)
        Next
        Throw New ArgumentException("The connection string has no Data Source.")
    End Function

    Public ReadOnly Property State As ConnectionState
        Get
            Return If(Cn Is Nothing, ConnectionState.Closed, ConnectionState.Open)
        End Get
    End Property

    ' Like SQL CE, Open never makes the file: SqlCeEngine.CreateDatabase does.
    Public Sub Open()
        If Cn IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
        Dim path = PathOf(ConnectionString)
        If Not File.Exists(path) Then Throw New SqlCeException("The database file cannot be found. Check the path to the database. [ Data Source = " & path & " ]")
        Dim c As New SqliteConnection("Data Source=" & path)
        SqlCeException.Exec(Sub() c.Open())
        Cn = c
    End Sub

    Public Sub Close()
        If Cn IsNot Nothing Then Cn.Dispose()
        Cn = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub
End Class

''' <summary>
''' Only CreateDatabase is offered, without SQL CE's Compact, Shrink, Repair and Verify.
''' </summary>
Public Class SqlCeEngine
    Implements IDisposable
    Public Property LocalConnectionString As String

    Public Sub New(Optional connectionString As String = Nothing)
        LocalConnectionString = connectionString
    End Sub

    ' Makes an empty file; throws if it is there or its folder is missing.
    Public Sub CreateDatabase()
        Dim path = SqlCeConnection.PathOf(LocalConnectionString)
        If File.Exists(path) Then Throw New SqlCeException("File already exists. Try using a different database name. [ File name = " & path & " ]")
        SqlCeException.Exec(Sub() SqliteConnection.CreateFile(path))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class SqlCeParameter
    Public Property ParameterName As String
    ''' <summary>
    ''' AddWithValue leaves this at NVarChar whatever the value, and Bound converts only string
    ''' values by this type, whereas SQL CE infers the parameter's type from the value it is given.
    ''' </summary>
    Public Property SqlDbType As SqlDbType = SqlDbType.NVarChar
    Public Property Value As Object

    Public Sub New(Optional name As String = Nothing, Optional value As Object = Nothing)
        ParameterName = name
        Me.Value = value
    End Sub
    Public Sub New(name As String, dbType As SqlDbType)
        ParameterName = name
        SqlDbType = dbType
    End Sub

    ' As stored: dates as text, decimals and numeric text as Doubles.
    Friend Function Bound() As Object
        Dim v = Value
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is String Then
            Select Case SqlDbType
                Case SqlDbType.DateTime
                    v = Date.Parse(CStr(v))
                Case SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Int
                    v = Double.Parse(CStr(v), NumberStyles.Float)
            End Select
        End If
        If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        Return If(TypeOf v Is Decimal, CDbl(v), v)
    End Function
End Class

Public Class SqlCeParameterCollection
    Inherits Global.System.Collections.ObjectModel.Collection(Of SqlCeParameter)

    Public Shadows Function Add(p As SqlCeParameter) As SqlCeParameter
        MyBase.Add(p)
        Return p
    End Function
    Public Shadows Function Add(name As String, dbType As SqlDbType) As SqlCeParameter
        Return Add(New SqlCeParameter(name, dbType))
    End Function
    Public Function AddWithValue(name As String, value As Object) As SqlCeParameter
        Return Add(New SqlCeParameter(name, value))
    End Function
End Class

Public Class SqlCeCommand
    Public Property CommandText As String
    Public Property Connection As SqlCeConnection
    Public ReadOnly Property Parameters As New SqlCeParameterCollection

    Public Sub New(Optional sql As String = Nothing, Optional conn As SqlCeConnection = Nothing)
        CommandText = sql
        Connection = conn
    End Sub

    Public Function ExecuteNonQuery() As Integer
        Using c = Prepare(Nothing)
            Return SqlCeException.Run(Function() c.ExecuteNonQuery())
        End Using
    End Function

    Public Function ExecuteReader() As SqlCeDataReader
        Dim scales As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Dim c = Prepare(scales)
        Return SqlCeException.Run(Function() New SqlCeDataReader(c, c.ExecuteReader(), scales))
    End Function

    Public Function ExecuteScalar() As Object
        Using r = ExecuteReader()
            Return If(r.Read(), r.GetValue(0), Nothing)
        End Using
    End Function

    ' Binds only the parameters the statement names, so unused ones are ignored.
    Private Function Prepare(scales As Dictionary(Of String, Integer)) As SqliteCommand
        If Connection Is Nothing OrElse Connection.Cn Is Nothing Then Throw New InvalidOperationException("The command needs an open connection.")
        Dim names As New List(Of String)
        Dim sql = Translate(CommandText, scales, names)
        Dim ps As New List(Of SqliteParameter)
        For Each n In names
            Dim p = Parameters.FirstOrDefault(Function(x) String.Equals(If(x.ParameterName, "").TrimStart("@"c), n.Substring(1), StringComparison.OrdinalIgnoreCase))
            If p Is Nothing Then Throw New SqlCeException("The parameter " & n & " has no value.")
            ps.Add(New SqliteParameter(n, SqlCeException.Run(AddressOf p.Bound)))
        Next
        Dim c As New SqliteCommand(sql, Connection.Cn)
        c.Parameters.AddRange(ps.ToArray())
        Return c
    End Function

    Private Const Arg = "(?:[^(),]|\((?:[^()]|\([^()]*\))*\))+"
    Private Const Txt = "strftime\((?:[^()]|\([^()]*\))*\)"

    ' SQL CE's dialect to SQLite's, outside literals: insert/delete without INTO/FROM, getdate(),
    ' INFORMATION_SCHEMA.TABLES, convert(nvarchar,E[,111|108]), + next to those or to literals,
    ' convert(dec(p,s),E) (its column name and s go to scales). The @names used go to names.
    Friend Shared Function Translate(sql As String, scales As Dictionary(Of String, Integer), names As List(Of String)) As String
        Dim lits As New List(Of String)
        Dim mask As MatchEvaluator = Function(m)
            lits.Add(m.Groups(1).Value)
            Return ChrW(1) & (lits.Count - 1) & ChrW(2)
        End Function
        Dim unmask As Func(Of String, String) = Function(t) Regex.Replace(t, "\x01(\d+)\x02", Function(m) lits(CInt(m.Groups(1).Value)))
        Dim s = Regex.Replace(If(sql, ""), "(?:(?<!\w)N)?('(?:[^']|'')*')", mask)
        Dim rules() As String = {"^\s*insert\s+(?!into\b)", "insert into ", "^\s*delete\s+(?!from\b)", "delete from ",
            "\bgetdate\s*\(\s*\)", "datetime('now','localtime')",
            "\bINFORMATION_SCHEMA\.TABLES\b", "(select name as TABLE_NAME from sqlite_master where type='table')"}
        For i = 0 To rules.Length - 1 Step 2
            s = Regex.Replace(s, "(?i)" & rules(i), rules(i + 1))
        Next
        s = Regex.Replace(s, "(?i)\bconvert\s*\(\s*n?(?:var)?char\s*(?:\(\s*(?:\d+|max)\s*\))?\s*,(" & Arg & ")(?:,\s*(\d+)\s*)?\)",
            Function(m)
                Dim e = m.Groups(1).Value.Trim(), st = m.Groups(2).Value
                If st = "111" Then Return "strftime('%Y/%m/%d'," & e & ")"
                If st = "108" Then Return "strftime('%H:%M:%S'," & e & ")"
                Return "cast(" & e & " as text)"
            End Function)
        s = Regex.Replace(s, "(?i)(?<=(?:\x02|" & Txt & ")\s*)\+|\+(?=\s*(?:\x01|" & Txt & "))", "||")
        s = Regex.Replace(s, "(?i)\bconvert\s*\(\s*(?:dec|decimal|numeric)\s*\(\s*\d+\s*(?:,\s*(\d+)\s*)?\)\s*,(" & Arg & ")\)((?:\s+as)?\s+(?!(?:from|where|group|order|having|union|end|then|else|when|and|or|as|asc|desc)\b)(\w+))?",
            Function(m)
                Dim sc = If(m.Groups(1).Success, m.Groups(1).Value, "0")
                Dim e = "round(" & m.Groups(2).Value.Trim() & "," & sc & ")"
                If scales IsNot Nothing Then scales(If(m.Groups(4).Success, m.Groups(4).Value, unmask(e))) = CInt(sc)
                Return e & m.Groups(3).Value
            End Function)
        For Each m As Match In Regex.Matches(s, "@\w+")
            If Not names.Contains(m.Value) Then names.Add(m.Value)
        Next
        Return unmask(s)
    End Function
End Class

' Reads as ADO.NET does (DBNull for NULL; Mono.Data.Sqlite gives DateTime for columns declared
' datetime). Columns declared dec(p,s) and convert(dec(p,s),E) results are Decimals of scale s.
Public Class SqlCeDataReader
    Implements IDisposable
    Private ReadOnly m_cmd As SqliteCommand
    Friend ReadOnly R As SqliteDataReader
    Private ReadOnly m_scale() As Integer ' -2 as stored, -1 Decimal, else Decimal of that scale

    Friend Sub New(cmd As SqliteCommand, r As SqliteDataReader, scales As Dictionary(Of String, Integer))
        m_cmd = cmd
        Me.R = r
        ReDim m_scale(r.FieldCount - 1)
        For i = 0 To r.FieldCount - 1
            Dim m = Regex.Match(If(r.GetDataTypeName(i), ""), "(?i)^\s*(?:dec|decimal|numeric)\b(\s*\(\s*\d+\s*(?:,\s*(\d+))?)?")
            If scales.TryGetValue(r.GetName(i), m_scale(i)) Then
            ElseIf m.Success Then
                m_scale(i) = If(m.Groups(2).Success, CInt(m.Groups(2).Value), If(m.Groups(1).Success, 0, -1))
            Else
                m_scale(i) = -2
            End If
        Next
    End Sub

    ''' <summary>
    ''' The reader offers only Read, GetValue, the by-name indexer and Close, without SQL CE's typed
    ''' getters such as GetString or GetInt32.
    ''' </summary>
    Public Function Read() As Boolean
        Return SqlCeException.Run(Function() R.Read())
    End Function

    Public Function GetValue(i As Integer) As Object
        Dim v = SqlCeException.Run(Function() R.GetValue(i))
        Dim k = m_scale(i)
        If v Is DBNull.Value OrElse k = -2 Then Return v
        Dim d = SqlCeException.Run(Function() Convert.ToDecimal(v, CultureInfo.InvariantCulture))
        If k = -1 Then Return d
        Return Decimal.Parse(Math.Round(d, k, MidpointRounding.AwayFromZero).ToString("F" & k, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
    End Function

    Default Public ReadOnly Property Item(name As String) As Object
        Get
            Dim i = R.GetOrdinal(name)
            If i < 0 Then Throw New IndexOutOfRangeException(name)
            Return GetValue(i)
        End Get
    End Property

    ' A DataTable column's type: Decimal, else by the values (Double if mixed with Int64).
    Friend Function ColumnType(i As Integer, rows As List(Of Object())) As Type
        If m_scale(i) > -2 Then Return GetType(Decimal)
        Dim t As Type = Nothing
        For Each row In rows
            If row(i) IsNot DBNull.Value AndAlso (t Is Nothing OrElse TypeOf row(i) Is Double) Then t = row(i).GetType()
        Next
        Try
            If t Is Nothing Then t = R.GetFieldType(i)
        Catch
        End Try
        Return If(t Is Nothing OrElse t Is GetType(Object), GetType(String), t)
    End Function

    Public Sub Close()
        R.Close()
        m_cmd.Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub
End Class

''' <summary>
''' Only Fill(DataSet, String) is offered, whereas SQL CE's adapter also fills a DataTable and
''' writes changes back through Update with insert, update and delete commands.
''' </summary>
Public Class SqlCeDataAdapter
    Public Property SelectCommand As SqlCeCommand

    Public Sub New(Optional sql As String = Nothing, Optional conn As SqlCeConnection = Nothing)
        SelectCommand = New SqlCeCommand(sql, conn)
    End Sub

    ' Adds the rows to the table, made if absent; opens and closes a closed connection.
    Public Function Fill(ds As DataSet, tableName As String) As Integer
        Dim cn = SelectCommand.Connection
        Dim opened = cn IsNot Nothing AndAlso cn.State = ConnectionState.Closed
        If opened Then cn.Open()
        Try
            Dim rows As New List(Of Object())
            Dim cols As New List(Of DataColumn)
            Using r = SelectCommand.ExecuteReader()
                Dim n = r.R.FieldCount
                While r.Read()
                    Dim a(n - 1) As Object
                    For i = 0 To n - 1
                        a(i) = r.GetValue(i)
                    Next
                    rows.Add(a)
                End While
                Dim table = If(ds.Tables(tableName), ds.Tables.Add(tableName))
                For i = 0 To n - 1
                    Dim name = r.R.GetName(i)
                    cols.Add(If(table.Columns(name), table.Columns.Add(name, r.ColumnType(i, rows))))
                Next
                For Each a In rows
                    Dim row = table.NewRow()
                    For i = 0 To a.Length - 1
                        row(cols(i)) = a(i)
                    Next
                    table.Rows.Add(row)
                Next
            End Using
            Return rows.Count
        Finally
            If opened Then cn.Close()
        End Try
    End Function
End Class

End Namespace

' Stand-in for System.Data.OleDb with the Microsoft ACE OLE DB provider (Access), which can't be
' had here (Mono's own System.Data.OleDb throws NotImplementedException): the members this
' library calls, over Mono.Data.Sqlite, with the SQL translated by AccessStandIn.AccessSql.
' Parameters bind by position, as OLE DB binds them.
Imports System.Collections
Imports System.Data.Common
Imports AccessStandIn
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public Enum OleDbType
        [Integer] = 3
        [Double] = 5
        [Date] = 7
        VarChar = 200
    End Enum

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Columns As Guid = New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Inherits DbConnection

        Private conStr As String = ""
        Friend Inner As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            conStr = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return conStr
            End Get
            Set(ByVal value As String)
                conStr = value
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return AccessSql.DataSourcePath(conStr)
            End Get
        End Property

        ''' <summary>
        ''' A fixed text is returned here whether the connection is open or closed. OleDbConnection
        ''' gives the provider's own version and throws InvalidOperationException while the
        ''' connection is closed.
        ''' </summary>
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "12.0"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(Inner Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Overrides Sub Open()
            If Inner IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Inner = AccessSql.OpenDatabase(conStr)
        End Sub

        Public Overrides Sub Close()
            If Inner IsNot Nothing Then Inner.Dispose()
            Inner = Nothing
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Me)
        End Function

        ''' <summary>
        ''' The level is ignored here, and IsolationLevel always reports ReadCommitted, while
        ''' OleDbConnection starts the transaction at the requested level. On a closed connection
        ''' OleDbConnection throws InvalidOperationException, where this stub fails on its null
        ''' inner connection.
        ''' </summary>
        Public Shadows Function BeginTransaction(ByVal isolationLevel As IsolationLevel) As OleDbTransaction
            Return New OleDbTransaction(Me)
        End Function

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Return New OleDbTransaction(Me)
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        ''' <summary>The Columns schema: TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION, DATA_TYPE of a table.</summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            ' The schema argument is ignored and only the table restriction at index 2 is read, so
            ' a null or short array fails here. OleDbConnection serves every schema and fills many
            ' more columns. It also gives DATA_TYPE as a numeric OLE DB type code, not the
            ' declared SQLite type text used here.
            Dim dt As New DataTable("Columns")
            For Each c As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
            dt.Columns.Add("DATA_TYPE", GetType(String))
            Dim table As String = CStr(restrictions(2))
            Using cmd As New SqliteCommand("PRAGMA table_info([" & table & "])", Inner)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        dt.Rows.Add(Nothing, Nothing, table, r("name"), CLng(r("cid")) + 1, r("type"))
                    End While
                End Using
            End Using
            Return dt
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class OleDbTransaction
        Inherits DbTransaction

        Private ReadOnly con As OleDbConnection
        Friend Inner As SqliteTransaction

        Friend Sub New(ByVal connection As OleDbConnection)
            con = connection
            Inner = connection.Inner.BeginTransaction()
        End Sub

        Public Shadows ReadOnly Property Connection As OleDbConnection
            Get
                Return If(Inner Is Nothing, Nothing, con)
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return Connection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return IsolationLevel.ReadCommitted
            End Get
        End Property

        ' A finished transaction can't be committed or rolled back again, as with OLE DB.
        Public Overrides Sub Commit()
            If Inner Is Nothing Then Throw New InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.")
            Inner.Commit()
            Inner = Nothing
        End Sub

        Public Overrides Sub Rollback()
            If Inner Is Nothing Then Throw New InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.")
            Inner.Rollback()
            Inner = Nothing
        End Sub
    End Class

    Public Class OleDbParameter
        Inherits DbParameter

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Sub New(ByVal name As String, ByVal type As OleDbType)
            ParameterName = name
            OleDbType = type
        End Sub

        ''' <summary>
        ''' OleDbType and DbType are independent here, and ResetDbType does nothing. In
        ''' OleDbParameter, setting either one sets the other, and a type left unset is inferred
        ''' from the value.
        ''' </summary>
        Public Property OleDbType As OleDbType
        Public Overrides Property DbType As DbType
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
        End Sub

        ' The value as the column type of the parameter wants it: text for a date parameter is read
        ' in the regional order, as OLE DB converts it.
        Friend Function DbValue() As Object
            If OleDbType = OleDbType.Date AndAlso TypeOf Value Is String Then
                Dim d As Date
                If AccessSql.TextToDate(CStr(Value), d) Then Return AccessSql.ToDb(d)
            End If
            Return AccessSql.ToDb(Value)
        End Function
    End Class

    Public Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly items As New List(Of OleDbParameter)

        Public Overloads Function Add(ByVal p As OleDbParameter) As OleDbParameter
            items.Add(p)
            Return p
        End Function

        Public Overrides Function Add(ByVal value As Object) As Integer
            items.Add(CType(value, OleDbParameter))
            Return items.Count - 1
        End Function

        Public Overloads Function Add(ByVal name As String, ByVal type As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter(name, type))
        End Function

        Public Overloads Function Add(ByVal name As String, ByVal type As OleDbType, ByVal size As Integer) As OleDbParameter
            Return Add(New OleDbParameter(name, type) With {.Size = size})
        End Function

        Public Function AddWithValue(ByVal name As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter(name, value))
        End Function

        Default Public Shadows Property Item(ByVal index As Integer) As OleDbParameter
            Get
                Return items(index)
            End Get
            Set(ByVal value As OleDbParameter)
                items(index) = value
            End Set
        End Property

        Default Public Shadows Property Item(ByVal name As String) As OleDbParameter
            Get
                ' A missing name fails here with the list's ArgumentOutOfRangeException, where
                ' OleDbParameterCollection throws IndexOutOfRangeException naming the parameter.
                Return items(IndexOf(name))
            End Get
            Set(ByVal value As OleDbParameter)
                items(IndexOf(name)) = value
            End Set
        End Property

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return items
            End Get
        End Property

        Public Overrides Sub AddRange(ByVal values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            items.Clear()
        End Sub

        Public Overrides Function Contains(ByVal value As Object) As Boolean
            Return items.Contains(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            CType(items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return items.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return items(index)
        End Function

        Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Return items(IndexOf(parameterName))
        End Function

        Public Overrides Function IndexOf(ByVal value As Object) As Integer
            Return items.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Return items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            items.Insert(index, CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            items.Remove(CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(ByVal parameterName As String)
            items.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            items(index) = CType(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            items(IndexOf(parameterName)) = CType(value, OleDbParameter)
        End Sub
    End Class

    Public Class OleDbCommand
        Inherits DbCommand

        Private ReadOnly params As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection, ByVal transaction As OleDbTransaction)
            Me.New(cmdText, connection)
            Me.Transaction = transaction
        End Sub

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Public Shadows Property Connection As OleDbConnection
        Public Shadows Property Transaction As OleDbTransaction

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return params
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return params
            End Get
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return Connection
            End Get
            Set(ByVal value As DbConnection)
                Connection = CType(value, OleDbConnection)
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return Transaction
            End Get
            Set(ByVal value As DbTransaction)
                Transaction = CType(value, OleDbTransaction)
            End Set
        End Property

        ' The SQLite command for this command's Access SQL and parameters.
        Private Function Build() As SqliteCommand
            ' CommandType, CommandTimeout and the parameters' Direction play no part here. A
            ' command also runs without its Transaction set even while its connection has one
            ' pending, which OleDbCommand refuses with InvalidOperationException.
            If Connection Is Nothing OrElse Connection.Inner Is Nothing Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection.")
            Dim markers As Integer
            Dim values As List(Of KeyValuePair(Of Boolean, String)) = DateColumnValues(CommandText)
            Dim cmd As New SqliteCommand(AccessSql.Translate(DateLiterals(CommandText, values), markers), Connection.Inner)
            If Transaction IsNot Nothing AndAlso Transaction.Inner IsNot Nothing Then cmd.Transaction = Transaction.Inner
            Dim dateParams As HashSet(Of Integer) = DateColumnMarkers(values)
            ' Markers and parameters pair by position up to the smaller count, so a marker beyond
            ' the last parameter gets no parameter added here. Access instead stops with the error
            ' that no value was given for one or more required parameters.
            For i As Integer = 1 To Math.Min(markers, params.Count)
                Dim v As Object = params(i - 1).DbValue()
                Dim d As Date
                If dateParams.Contains(i) AndAlso TypeOf v Is String AndAlso AccessSql.TextToDate(CStr(v), d) Then v = AccessSql.ToDb(d)
                cmd.Parameters.Add(New SqliteParameter("@p" & i, v))
            Next
            Return cmd
        End Function

        ' The markers (1-based) of "INSERT INTO t (cols) VALUES (...)" or "UPDATE t SET c = ?"
        ' that stand for a date column: Access converts text written there to a date.
        Private Function DateColumnMarkers(ByVal values As List(Of KeyValuePair(Of Boolean, String))) As HashSet(Of Integer)
            Dim result As New HashSet(Of Integer)
            Dim marker As Integer = 0
            For Each p In values
                If p.Key Then marker += 1
                If p.Key AndAlso p.Value IsNot Nothing Then result.Add(marker)
            Next
            Return result
        End Function

        ' Text literals written to a date column, as in "VALUES (..., '20-03-2026')", become
        ' #date# literals, read in the regional order as Access reads them.
        Private Function DateLiterals(ByVal sql As String, ByVal values As List(Of KeyValuePair(Of Boolean, String))) As String
            For Each p In values
                Dim d As Date
                If Not p.Key AndAlso p.Value IsNot Nothing AndAlso p.Value.StartsWith("'") AndAlso p.Value.EndsWith("'") AndAlso p.Value.Length > 2 AndAlso AccessSql.TextToDate(p.Value.Trim("'"c), d) Then
                    sql = sql.Replace(p.Value, "#" & d.ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#")
                End If
            Next
            Return sql
        End Function

        ' For each value of an INSERT or UPDATE: whether it is a parameter marker, and its text
        ' when its column is a date column (else Nothing).
        Private Function DateColumnValues(ByVal sql As String) As List(Of KeyValuePair(Of Boolean, String))
            Dim result As New List(Of KeyValuePair(Of Boolean, String))
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(sql, "^\s*INSERT\s+INTO\s+\[?(\w+)\]?\s*\(([^)]*)\)\s*VALUES\s*\((.*)\)\s*;?\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
            Dim pairs As New List(Of KeyValuePair(Of String, String))
            If m.Success Then
                Dim cols() As String = m.Groups(2).Value.Split(","c)
                Dim vals() As String = m.Groups(3).Value.Split(","c)
                If cols.Length = vals.Length Then
                    For k As Integer = 0 To cols.Length - 1
                        pairs.Add(New KeyValuePair(Of String, String)(cols(k), vals(k)))
                    Next
                End If
            Else
                m = Text.RegularExpressions.Regex.Match(sql, "^\s*UPDATE\s+\[?(\w+)\]?\s+SET\s+(.*?)(\bWHERE\b.*)?$", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
                If Not m.Success Then Return result
                For Each part As String In m.Groups(2).Value.Split(","c)
                    Dim eq As Integer = part.IndexOf("="c)
                    If eq > 0 Then pairs.Add(New KeyValuePair(Of String, String)(part.Substring(0, eq), part.Substring(eq + 1)))
                Next
            End If
            Dim types As Dictionary(Of String, String) = ColumnTypes(m.Groups(1).Value)
            For Each p In pairs
                Dim v As String = p.Value.Trim()
                Dim t As String = Nothing
                Dim isDate As Boolean = types.TryGetValue(p.Key.Trim().Trim("["c, "]"c), t) AndAlso t.ToUpperInvariant().Contains("DATE")
                result.Add(New KeyValuePair(Of Boolean, String)(v = "?" OrElse v.StartsWith("@") OrElse v.StartsWith("[@"), If(isDate, v, Nothing)))
            Next
            Return result
        End Function

        Private Function ColumnTypes(ByVal table As String) As Dictionary(Of String, String)
            Dim types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Using c As New SqliteCommand("PRAGMA table_info([" & table & "])", Connection.Inner), r As SqliteDataReader = c.ExecuteReader()
                While r.Read()
                    types(CStr(r("name"))) = Convert.ToString(r("type"))
                End While
            End Using
            Return types
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = Build()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using r As OleDbDataReader = ExecuteReader()
                If r.Read() AndAlso r.FieldCount > 0 Then Return r.GetValue(0)
                Return Nothing
            End Using
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Build(), CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Return New OleDbDataReader(Build(), behavior)
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        ''' <summary>
        ''' Cancel and Prepare do nothing here, while OleDbCommand tries to stop a running command
        ''' and prepares the statement on the provider.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function
    End Class

    ''' <summary>
    ''' The rows of a statement, read at once so that no SQLite statement outlives its command (a
    ''' reader the code leaves open holds no lock). Date columns holding text are read as Access
    ''' reads them; a column without a declared type takes the type of its values.
    ''' </summary>
    Public Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly names As String()
        Private ReadOnly types As Type()
        Private ReadOnly typeNames As String()
        Private ReadOnly rows As New List(Of Object())
        Private ReadOnly affected As Integer
        Private pos As Integer = -1
        Private closed As Boolean

        Friend Sub New(ByVal cmd As SqliteCommand, ByVal behavior As CommandBehavior)
            ' The CloseConnection flag is dropped, and Close below only marks the reader closed.
            ' With that flag, OleDbDataReader closes its connection when the reader is closed,
            ' which never happens here.
            Using c As SqliteCommand = cmd, r As SqliteDataReader = c.ExecuteReader(behavior And Not CommandBehavior.CloseConnection)
                Dim n As Integer = r.FieldCount
                ReDim names(n - 1), types(n - 1), typeNames(n - 1)
                For i As Integer = 0 To n - 1
                    names(i) = r.GetName(i)
                    ' GetDataTypeName gives the SQLite declared type name here, where
                    ' OleDbDataReader gives OLE DB type names such as DBTYPE_I4.
                    typeNames(i) = r.GetDataTypeName(i)
                Next
                While r.Read()
                    Dim values(n - 1) As Object
                    For i As Integer = 0 To n - 1
                        Try
                            values(i) = r.GetValue(i)
                        Catch ex As FormatException
                            Dim d As Date
                            values(i) = If(AccessSql.TextToDate(Convert.ToString(r.GetString(i)), d), CObj(d), DBNull.Value)
                        End Try
                    Next
                    rows.Add(values)
                End While
                For i As Integer = 0 To n - 1
                    Dim col As Integer = i
                    ' Each column's type comes from the values read, whatever its declared type. A
                    ' single type is kept, mixed numbers become Double and other mixes become
                    ' String, while OleDbDataReader reports each column's type from the provider's
                    ' metadata.
                    Dim seen = rows.Select(Function(v) v(col)).Where(Function(v) Not Convert.IsDBNull(v)).Select(Function(v) v.GetType()).Distinct().ToList()
                    If seen.Count = 1 Then
                        types(i) = seen(0)
                    ElseIf seen.Count > 1 AndAlso seen.All(Function(t) t Is GetType(Long) OrElse t Is GetType(Double) OrElse t Is GetType(Integer)) Then
                        types(i) = GetType(Double)
                    ElseIf seen.Count > 1 Then
                        types(i) = GetType(String)
                    Else
                        types(i) = r.GetFieldType(i)
                    End If
                Next
                For Each v In rows
                    For i As Integer = 0 To n - 1
                        If Not Convert.IsDBNull(v(i)) AndAlso v(i).GetType() IsNot types(i) Then v(i) = Convert.ChangeType(v(i), types(i), Globalization.CultureInfo.InvariantCulture)
                    Next
                Next
                affected = r.RecordsAffected
            End Using
        End Sub

        Private Function Current() As Object()
            If closed OrElse pos < 0 OrElse pos >= rows.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
            Return rows(pos)
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return Current()(ordinal)
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            Array.Copy(Current(), values, n)
            Return n
        End Function

        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return names.Length
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return rows.Count > 0
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return closed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return affected
            End Get
        End Property

        Public Overrides Sub Close()
            closed = True
        End Sub

        ''' <summary>
        ''' These typed getters convert whatever value is held, so GetInt32 on a Double or on
        ''' numeric text succeeds here. OleDbDataReader does no such conversion and throws
        ''' InvalidCastException when the value is not of the requested type.
        ''' </summary>
        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Dim b() As Byte = CType(GetValue(ordinal), Byte())
            If buffer Is Nothing Then Return b.Length
            Dim n As Integer = CInt(Math.Min(length, b.Length - dataOffset))
            Array.Copy(b, dataOffset, buffer, bufferOffset, n)
            Return n
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Dim s As String = GetString(ordinal)
            If buffer Is Nothing Then Return s.Length
            Dim n As Integer = CInt(Math.Min(length, s.Length - dataOffset))
            s.CopyTo(CInt(dataOffset), buffer, bufferOffset, n)
            Return n
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return typeNames(ordinal)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return types(ordinal)
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return CType(GetValue(ordinal), Guid)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return names(ordinal)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            For i As Integer = 0 To names.Length - 1
                If String.Equals(names(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Dim t As New DataTable("SchemaTable")
            t.Columns.Add("ColumnName", GetType(String))
            t.Columns.Add("ColumnOrdinal", GetType(Integer))
            t.Columns.Add("DataType", GetType(Type))
            ' The other columns a schema table has (DataTable.Load reads them): nullable, no keys.
            For Each c In {"ColumnSize", "NumericPrecision", "NumericScale", "ProviderType", "IsLong", "AllowDBNull", "IsReadOnly", "IsRowVersion", "IsUnique", "IsKey", "IsAutoIncrement", "IsHidden", "IsExpression", "BaseSchemaName", "BaseCatalogName", "BaseTableName", "BaseColumnName", "BaseServerName"}
                If c.StartsWith("Is") OrElse c = "AllowDBNull" Then
                    t.Columns.Add(c, GetType(Boolean)).DefaultValue = (c = "AllowDBNull")
                Else
                    t.Columns.Add(c, If(c.StartsWith("Base"), GetType(String), GetType(Integer))).DefaultValue = If(c.StartsWith("Base"), CObj(DBNull.Value), -1)
                End If
            Next
            For i As Integer = 0 To names.Length - 1
                Dim r As DataRow = t.NewRow()
                r("ColumnName") = names(i) : r("ColumnOrdinal") = i : r("DataType") = types(i)
                t.Rows.Add(r)
            Next
            Return t
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal))
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return Convert.IsDBNull(GetValue(ordinal))
        End Function

        Public Overrides Function NextResult() As Boolean
            pos = rows.Count
            Return False
        End Function

        ''' <summary>
        ''' Read on a closed reader returns False here, where OleDbDataReader throws
        ''' InvalidOperationException.
        ''' </summary>
        Public Overrides Function Read() As Boolean
            If closed Then Return False
            pos += 1
            Return pos < rows.Count
        End Function
    End Class

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnectionString As String)
            SelectCommand = New OleDbCommand(selectCommandText, New OleDbConnection(selectConnectionString))
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return CType(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(ByVal value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property
    End Class

End Namespace

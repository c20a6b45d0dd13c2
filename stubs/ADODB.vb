' Stand-in for ADODB (Microsoft ActiveX Data Objects over the ACE OLE DB provider, Access),
' which can't be had here: Connection, Recordset, Fields, CursorTypeEnum and LockTypeEnum with
' the members this library calls, over the System.Data.OleDb stand-in (Mono.Data.Sqlite).
' A Recordset holds the rows of its query; AddNew, Update and Delete write them back to the
' query's table. RecordCount is -1 on a forward-only cursor, as with ADO.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports AccessStandIn

Namespace ADODB

    ''' <summary>
    ''' Mirrors ADO's connection and recordset model over OleDb. Open reads every row of its query
    ''' into a DataTable, and the recordset moves a position over a list of those rows, which Filter
    ''' can narrow. AddNew, Update and Delete become INSERT, UPDATE and DELETE statements on the
    ''' table named after FROM. Update and Delete find the table row through a rowid subquery that
    ''' matches all of the record's original column values.
    ''' </summary>
    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
        adLockBatchOptimistic = 4
    End Enum

    Public Class Connection
        Public Property ConnectionString As String = ""
        Friend Ole As OleDbConnection

        ''' <summary>
        ''' UserID, Password and Options are ignored, and only the connection string reaches OleDb,
        ''' whereas ADO passes the credentials on to the provider.
        ''' </summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            If Ole IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            Dim c As New OleDbConnection(Me.ConnectionString)
            c.Open()
            Ole = c
        End Sub

        Public Sub Close()
            If Ole Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Ole.Close()
            Ole = Nothing
        End Sub

        ''' <summary>1 (adStateOpen) or 0 (adStateClosed).</summary>
        Public ReadOnly Property State As Integer
            Get
                Return If(Ole Is Nothing, 0, 1)
            End Get
        End Property

        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            If Regex.IsMatch(CommandText, "^\s*SELECT\b", RegexOptions.IgnoreCase) Then
                Dim rs As New Recordset()
                rs.Open(CommandText, Me, CursorTypeEnum.adOpenForwardOnly)
                Return rs
            End If
            RecordsAffected = New OleDbCommand(CommandText, Ole).ExecuteNonQuery()
            Return New Recordset()
        End Function

        ''' <summary>
        ''' Always returns 1, whereas ADO returns the nesting level of the transaction just begun.
        ''' </summary>
        Public Function BeginTrans() As Integer
            Execute("BEGIN")
            Return 1
        End Function

        Public Sub CommitTrans()
            Execute("COMMIT")
        End Sub

        Public Sub RollbackTrans()
            Execute("ROLLBACK")
        End Sub
    End Class

    Public Class Field
        Private ReadOnly rs As Recordset
        Private ReadOnly col As DataColumn

        Friend Sub New(ByVal owner As Recordset, ByVal column As DataColumn)
            rs = owner
            col = column
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return col.ColumnName
            End Get
        End Property

        Public Property Value As Object
            Get
                Return rs.CurrentRow()(col)
            End Get
            Set(ByVal v As Object)
                Dim d As Date
                If col.DataType Is GetType(Date) AndAlso TypeOf v Is String Then
                    v = If(AccessSql.TextToDate(CStr(v), d), CObj(d), DBNull.Value)
                End If
                rs.CurrentRow()(col) = If(v Is Nothing, DBNull.Value, v)
            End Set
        End Property
    End Class

    Public Class Fields
        Implements IEnumerable

        Private ReadOnly rs As Recordset

        Friend Sub New(ByVal owner As Recordset)
            rs = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim t As DataTable = rs.Table
                Dim c As DataColumn
                If TypeOf Index Is String Then c = t.Columns(CStr(Index)) Else c = t.Columns(CInt(Index))
                If c Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Field(rs, c)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return rs.Table.Columns.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return (From c As DataColumn In rs.Table.Columns Select New Field(rs, c)).GetEnumerator()
        End Function
    End Class

    Public Class Recordset
        Friend Table As DataTable
        Private rows As New List(Of DataRow)
        Private pos As Integer
        Private newRow As DataRow
        Private con As Connection
        Private tableName As String = ""
        Private cursor As CursorTypeEnum
        Private filterText As Object = ""

        ''' <summary>1 (adStateOpen) or 0 (adStateClosed).</summary>
        Public ReadOnly Property State As Integer
            Get
                Return If(Table Is Nothing, 0, 1)
            End Get
        End Property

        ''' <summary>
        ''' LockType and Options are ignored, so a read-only recordset still accepts AddNew, Update
        ''' and Delete, which ADO refuses with an error.
        ''' </summary>
        Public Sub Open(ByVal Source As Object, ByVal ActiveConnection As Object, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly, Optional ByVal Options As Integer = -1)
            If Table IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            If TypeOf ActiveConnection Is String Then
                con = New Connection()
                con.Open(CStr(ActiveConnection))
            Else
                con = CType(ActiveConnection, Connection)
            End If
            Dim sql As String = CStr(Source)
            Dim m As Match = Regex.Match(sql, "\bFROM\s+(\[[^\]]+\]|\w+)", RegexOptions.IgnoreCase)
            tableName = If(m.Success, m.Groups(1).Value, "")
            Dim t As New DataTable()
            Using da As New OleDbDataAdapter(New OleDbCommand(sql, con.Ole))
                da.Fill(t)
            End Using
            ' A statement that returns no rows leaves the recordset closed, as with ADO.
            If t.Columns.Count = 0 Then Return
            Table = t
            cursor = CursorType
            filterText = ""
            rows = t.Rows.Cast(Of DataRow).ToList()
            pos = 0
        End Sub

        Public Sub Close()
            If Table Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Table = Nothing
            rows.Clear()
            newRow = Nothing
        End Sub

        Public ReadOnly Property RecordCount As Integer
            Get
                If cursor = CursorTypeEnum.adOpenForwardOnly Then Return -1
                Return rows.Count
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return newRow Is Nothing AndAlso pos >= rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return newRow Is Nothing AndAlso (pos < 0 OrElse rows.Count = 0)
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                If Table Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
                Return New Fields(Me)
            End Get
        End Property

        Friend Function CurrentRow() As DataRow
            If newRow IsNot Nothing Then Return newRow
            If pos < 0 OrElse pos >= rows.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Return rows(pos)
        End Function

        Public Sub MoveFirst()
            pos = 0
        End Sub

        Public Sub MoveLast()
            pos = rows.Count - 1
        End Sub

        ''' <summary>
        ''' At EOF this silently does nothing, where ADO raises an error; MovePrevious likewise does
        ''' nothing at BOF instead of failing.
        ''' </summary>
        Public Sub MoveNext()
            If pos < rows.Count Then pos += 1
        End Sub

        ''' <summary>
        ''' This also moves back on a forward-only cursor, which ADO rejects because that cursor
        ''' cannot fetch backwards.
        ''' </summary>
        Public Sub MovePrevious()
            If pos >= 0 Then pos -= 1
        End Sub

        Public Sub AddNew()
            newRow = Table.NewRow()
        End Sub

        Public Sub CancelUpdate()
            newRow = Nothing
            If pos >= 0 AndAlso pos < rows.Count Then rows(pos).RejectChanges()
        End Sub

        ''' <summary>Writes the new or changed record to the query's table.</summary>
        Public Sub Update()
            If newRow IsNot Nothing Then
                Dim cols = (From c As DataColumn In Table.Columns Where Not IsDBNull(newRow(c)) Select c).ToList()
                Dim cmd As New OleDbCommand("INSERT INTO " & tableName & " (" & String.Join(", ", cols.Select(Function(c) "[" & c.ColumnName & "]")) & ") VALUES (" & String.Join(", ", cols.Select(Function(c) "?")) & ")", con.Ole)
                For Each c As DataColumn In cols
                    cmd.Parameters.AddWithValue("?", newRow(c))
                Next
                cmd.ExecuteNonQuery()
                Table.Rows.Add(newRow)
                newRow.AcceptChanges()
                rows.Add(newRow)
                pos = rows.Count - 1
                newRow = Nothing
                Return
            End If
            Dim r As DataRow = CurrentRow()
            If r.RowState <> DataRowState.Modified Then Return
            Dim changed = (From c As DataColumn In Table.Columns Where Not Equals(r(c, DataRowVersion.Original), r(c, DataRowVersion.Current)) Select c).ToList()
            Dim cmd2 As New OleDbCommand("UPDATE " & tableName & " SET " & String.Join(", ", changed.Select(Function(c) "[" & c.ColumnName & "] = ?")) & Locate(r), con.Ole)
            For Each c As DataColumn In changed
                cmd2.Parameters.AddWithValue("?", r(c))
            Next
            AddOriginals(cmd2, r)
            cmd2.ExecuteNonQuery()
            r.AcceptChanges()
        End Sub

        Public Sub Delete()
            Dim r As DataRow = CurrentRow()
            Dim cmd As New OleDbCommand("DELETE FROM " & tableName & Locate(r), con.Ole)
            AddOriginals(cmd, r)
            cmd.ExecuteNonQuery()
            ' Removing the row makes the following record current at once, at the same position.
            ' ADO instead keeps the deleted record current until the cursor moves.
            rows.RemoveAt(pos)
        End Sub

        ' The row of the table whose values are the record's original ones.
        Private Function Locate(ByVal r As DataRow) As String
            Return " WHERE rowid = (SELECT rowid FROM " & tableName & " WHERE " & String.Join(" AND ", (From c As DataColumn In Table.Columns Select "[" & c.ColumnName & "] IS ?")) & " LIMIT 1)"
        End Function

        Private Sub AddOriginals(ByVal cmd As OleDbCommand, ByVal r As DataRow)
            Dim v As DataRowVersion = If(r.HasVersion(DataRowVersion.Original), DataRowVersion.Original, DataRowVersion.Current)
            For Each c As DataColumn In Table.Columns
                cmd.Parameters.AddWithValue("?", r(c, v))
            Next
        End Sub

        ''' <summary>A copy over the same rows.</summary>
        Public Function Clone(Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified) As Recordset
            Dim c As New Recordset()
            c.Table = Table
            c.rows = Table.Rows.Cast(Of DataRow).ToList()
            c.con = con
            c.tableName = tableName
            c.cursor = CursorTypeEnum.adOpenStatic
            Return c
        End Function

        ''' <summary>A criteria string (as DataView reads it) keeps the matching rows; "" or 0 shows all.</summary>
        Public Property Filter As Object
            Get
                Return filterText
            End Get
            Set(ByVal value As Object)
                filterText = value
                Dim f As String = Convert.ToString(value)
                If f = "" OrElse f = "0" Then
                    rows = Table.Rows.Cast(Of DataRow).ToList()
                Else
                    rows = Table.Select(f).ToList()
                End If
                pos = 0
            End Set
        End Property
    End Class

End Namespace

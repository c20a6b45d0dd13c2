Imports System.IO
Imports Mono.Data.Sqlite
Imports AccessStandIn

''' <summary>A fresh set of databases in a temp folder, made from the shipped schema, and SQL helpers for the tests' own rows.</summary>
Public Class TestDb
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "erptest" & Guid.NewGuid().ToString("N"))
    Public ReadOnly ConStr As String

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ConStr = Host.CreateDatabases(Path.Combine(Folder, "pmsTest.accdb"))
    End Sub

    ' Access SQL with positional parameters, run on the database file (the library's OleDb
    ' stand-in can't be named from here: System.Data holds types of the same names).
    Private Function Command(ByVal con As SqliteConnection, ByVal sql As String, ByVal values As Object()) As SqliteCommand
        Dim cmd As New SqliteCommand(AccessSql.Translate(sql), con)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.Add(New SqliteParameter("@p" & (i + 1), AccessSql.ToDb(values(i))))
        Next
        Return cmd
    End Function

    Public Sub Exec(ByVal sql As String, ParamArray values As Object())
        Using con As SqliteConnection = AccessSql.OpenDatabase(ConStr), cmd As SqliteCommand = Command(con, sql, values)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Table(ByVal sql As String, ParamArray values As Object()) As DataTable
        Dim dt As New DataTable
        Using con As SqliteConnection = AccessSql.OpenDatabase(ConStr), cmd As SqliteCommand = Command(con, sql, values), r As SqliteDataReader = cmd.ExecuteReader()
            dt.Load(r)
        End Using
        Return dt
    End Function

    ' The library keeps its pool connections for the life of the host process; each test is a
    ' new host, so they are closed here.
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each con In {pmsCommonNet4.Common.G_OleCon, pmsCommonNet4.Common.G_OleCon2}
            If con IsNot Nothing Then con.Close()
        Next
        pmsCommonNet4.Common.G_OleCon = Nothing
        pmsCommonNet4.Common.G_OleCon2 = Nothing
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

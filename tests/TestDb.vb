Imports System.IO

''' <summary>A fresh set of databases in a temp folder, made from the shipped schema, and SQL helpers for the tests' own rows.</summary>
Public Class TestDb
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "erptest" & Guid.NewGuid().ToString("N"))
    Public ReadOnly ConStr As String

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ConStr = Host.CreateDatabases(Path.Combine(Folder, "pmsTest.accdb"))
    End Sub

    ' Access SQL with positional parameters, run through the library's OleDb stand-in (it can't
    ' be named from here: System.Data holds types of the same names).
    Private Function Command(ByVal con As Object, ByVal sql As String, ByVal values As Object()) As Object
        Dim cmd As Object = Activator.CreateInstance(OleDbType("OleDbCommand"), sql, con)
        For Each v In values
            cmd.Parameters.AddWithValue("?", v)
        Next
        Return cmd
    End Function

    Private Shared Function OleDbType(ByVal name As String) As Type
        Return GetType(pmsCommonNet4.xmlUtility).Assembly.GetType("System.Data.OleDb." & name)
    End Function

    ' A closed connection of the library's OleDb stand-in to the main database, as a host hands one in.
    Public Function Connection() As Object
        Return ConnectionTo(ConStr)
    End Function

    Private Shared Function ConnectionTo(ByVal conStr As String) As Object
        Return Activator.CreateInstance(OleDbType("OleDbConnection"), conStr)
    End Function

    ' The tax database beside the main one (PmsTax*).
    Private ReadOnly Property TaxConStr As String
        Get
            Return ConStr.Replace("pmsTest", "PmsTaxTest")
        End Get
    End Property

    Public Sub Exec(ByVal sql As String, ParamArray values As Object())
        ExecIn(ConStr, sql, values)
    End Sub

    Public Sub TaxExec(ByVal sql As String)
        ExecIn(TaxConStr, sql, {})
    End Sub

    Public Function Table(ByVal sql As String, ParamArray values As Object()) As DataTable
        Return TableIn(ConStr, sql, values)
    End Function

    Public Function TaxTable(ByVal sql As String) As DataTable
        Return TableIn(TaxConStr, sql, {})
    End Function

    ' A table's rows, each as its values joined by spaces.
    Public Shared Function Lines(ByVal dt As DataTable) As String()
        Return dt.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()
    End Function

    Private Sub ExecIn(ByVal conStr As String, ByVal sql As String, ByVal values As Object())
        Using con As IDisposable = CType(ConnectionTo(conStr), IDisposable)
            CObj(con).Open()
            Command(con, sql, values).ExecuteNonQuery()
        End Using
    End Sub

    Private Function TableIn(ByVal conStr As String, ByVal sql As String, ByVal values As Object()) As DataTable
        Dim dt As New DataTable
        Using con As IDisposable = CType(ConnectionTo(conStr), IDisposable)
            Dim da As Object = Activator.CreateInstance(OleDbType("OleDbDataAdapter"), Command(con, sql, values))
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ' Opens PmsLoanV4Global.G_con on this database, as the loan openers leave the host's
    ' connection; disposing it closes it and puts the earlier one back.
    Public Function HostConnection() As IDisposable
        Dim earlier As ADODB.Connection = pmsCommonNet4.PmsLoanV4Global.G_con
        pmsCommonNet4.PmsLoanV4Global.G_con = New ADODB.Connection()
        pmsCommonNet4.PmsLoanV4Global.G_con.Open(ConStr)
        Return New Undo(Sub()
                            pmsCommonNet4.PmsLoanV4Global.G_con.Close()
                            pmsCommonNet4.PmsLoanV4Global.G_con = earlier
                        End Sub)
    End Function

    Private Class Undo
        Implements IDisposable
        Private ReadOnly action As Action
        Public Sub New(ByVal action As Action)
            Me.action = action
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            action()
        End Sub
    End Class

    ' Rows that another thread writes (the user log): the query's rows once there are count of
    ' them, or after ten seconds. A test waits for the log's last row: a log thread still writing
    ' when Dispose deletes the database shows a message box from its thread, which leaves the next
    ' test's form disabled (its PerformClick then does nothing).
    Public Function WaitForRows(ByVal count As Integer, ByVal sql As String, ParamArray values As Object()) As DataTable
        Dim deadline As Date = Now.AddSeconds(10)
        Dim dt As DataTable = Table(sql, values)
        While dt.Rows.Count < count AndAlso Now < deadline
            Threading.Thread.Sleep(100)
            dt = Table(sql, values)
        End While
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
        ' So are the tax table's columns and the party, tax plan and tax detail caches.
        pmsCommonNet4.mdlTaxDetails.TaxAcClm = ""
        pmsCommonNet4.mdlTaxDetails.TaxAcParameter = ""
        pmsCommonNet4.mdlTaxDetails.tblTaxDetails = Nothing
        pmsCommonNet4.Common.tblTaxDetails = Nothing
        pmsCommonNet4.Common.PartyTableAll = New DataTable
        pmsCommonNet4.Common.pmsfrmtax = New pmsCommonNet4.pmsFrmTaxDetails
        pmsCommonNet4.Common.G_Con5_TaxDB.Close()
        ' The loan forms leave the shared G_con open on this database.
        If pmsCommonNet4.PmsLoanV4Global.G_con.State = 1 Then pmsCommonNet4.PmsLoanV4Global.G_con.Close()
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

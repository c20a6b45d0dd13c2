' Fills the EMI form with its starting values. One helper runs upper-cased action queries on an
' OleDb connection, and another fills a DataTable from an upper-cased query while swallowing
' errors. rKEmiSerialNo opens a connection from the string held in lblConStr and sets today's date
' and the serial number. It then binds three account combo boxes to party lists and closes the
' connection.
Imports System.Data.OleDb
Imports System.Windows.Forms


Namespace pmsCommonNet4
Partial Public Class asMakeEMI
    Inherits System.Windows.Forms.Form

    Public WithEvents TxtEmiSno As System.Windows.Forms.TextBox
    Public WithEvents txtEmiDate As System.Windows.Forms.MaskedTextBox
    Public WithEvents lblConStr As System.Windows.Forms.Label
    Friend WithEvents cmbProcFeeAc As System.Windows.Forms.ComboBox
    Friend WithEvents cmbInterestAc As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Query text is upper-cased before it runs, so any quoted values in it reach the database in
    ''' capitals. A failing statement raises its error to the caller.
    ''' </summary>
    Private Function KE_ExecuteNonQuery(query As String, G_con1 As OleDbConnection) As Object
        Dim lSuccess As String = ""
        Dim cmd As New OleDbCommand(UCase(query), G_con1)
        cmd.ExecuteNonQuery()
        ' The text is fixed and is set only after ExecuteNonQuery returns without raising.
        lSuccess = "Record Added Successfully"
        KE_ExecuteNonQuery = lSuccess
        Exit Function
        lSuccess = vbNullString
        cmd = Nothing
    End Function


    Private Function KE_as_TableDataListInDataTable(Query As String, G_con1 As OleDbConnection) As DataTable
        ' Errors are skipped here, so a bad query or closed connection gives back an empty or
        ' partly filled table instead of an exception.
        On Error Resume Next
        Dim adapter As New OleDbDataAdapter
        Dim dt As New DataTable

        adapter = New OleDbDataAdapter(UCase(Query), G_con1)
        adapter.Fill(dt)
        adapter.Dispose()
        Return dt
        adapter = Nothing
        dt = Nothing
    End Function

    Private Sub rKEmiSerialNo(Optional ByVal InvNo As String = "")
        On Error Resume Next
        Dim st0 As String = ""
        Dim rsChkSerial As Integer = 0

        Dim G_con1 As New OleDbConnection
        G_con1.ConnectionString = lblConStr.Text

        If G_con1.State = ConnectionState.Closed Then
            G_con1.Open()
        End If


        txtEmiDate.Text = Format(Now.Date, "dd/MM/yyyy")


        Dim dtCurr As New DataTable

        Dim j As Integer = 1

        ' An empty InvNo asks asNewNumberEMI for the number; otherwise InvNo is converted. Under
        ' Resume Next a non-numeric InvNo such as "abc" leaves j at its starting 1, so the box
        ' shows 1.
        If InvNo = "" Then

            j = CInt(asNewNumberEMI(G_con1))

        Else
            j = CInt(InvNo)

        End If

        st0 = "select pname,pcode from party where accounttype=13 and pcode>10"
        dtCurr = KE_as_TableDataListInDataTable(st0, G_con1)

        Dim dt1 As New DataTable
        Dim dt2 As New DataTable

        ' dt1 and dt2 repeat the accounttype 13 query, and dt1 keeps those rows for cmbInterestAc.
        dt1 = KE_as_TableDataListInDataTable(st0, G_con1)

        dt2 = KE_as_TableDataListInDataTable(st0, G_con1)

        ' The binding is dropped first because Items.Clear raises on a combo that still has a
        ' DataSource.
        cmbProcFeeAc.DataSource = Nothing
        cmbInterestAc.DataSource = Nothing

        cmbProcFeeAc.Items.Clear()
        cmbInterestAc.Items.Clear()

        cmbProcFeeAc.DataSource = dtCurr
        cmbProcFeeAc.DisplayMember = "pname"
        cmbProcFeeAc.ValueMember = "pcode"

        dt2 = New DataTable
        dt2.Clear()

        ' This accounttype 15 list reaches only cmbAc, through dt2.
        st0 = "select pname,pcode from party where accounttype=15 and pcode>10"

        dt2 = KE_as_TableDataListInDataTable(st0, G_con1)

        cmbInterestAc.DataSource = dt1
        cmbInterestAc.DisplayMember = "pname"
        cmbInterestAc.ValueMember = "pcode"

        cmbAc.DataSource = dt2
        cmbAc.DisplayMember = "pname"
        cmbAc.ValueMember = "pcode"

        TxtEmiSno.Text = j.ToString

        ' The tables are already filled, so the combos keep their rows after the connection
        ' closes.
        If G_con1.State = ConnectionState.Open Then
            G_con1.Close()
        End If

        st0 = vbNullString
        rsChkSerial = 0
        G_con1 = Nothing


        dtCurr = Nothing
        j = 0
        dt1 = Nothing
        dt2 = Nothing

    End Sub


End Class
End Namespace

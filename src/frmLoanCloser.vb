' Closes a loan in two steps. Find loads one LoanAllotment row, with its customer, salesman and
' district, into labels. Close Loan then inserts a LoanCloser row and flags the allotment as
' closed. Every query uses the connection string held in lblConStr's text. Editing the loan ID
' clears everything loaded, so the loan must be found again before closing, because the close
' handler refuses to run while lbldate is empty.
Namespace pmsCommonNet4
Public Class frmLoanCloser
    Private Sub frmLoanCloser_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click
        Try
            Dim xmlUtilityObj As New xmlUtility
            xmlUtilityObj.pmsOpenCreateLoanAllotment(lblConStr.Text, Nothing)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the display labels for the typed loan ID. If no row matches, the labels stay as
    ''' txtloanidcloser_TextChanged left them (empty), which later blocks closing.
    ''' </summary>
    Private Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click
        Dim dtab As New DataTable
        Dim sqlstr As String = String.Empty
        Dim Findsqlstr As String = String.Empty
        If txtloanidcloser.Text = "" Then
            MsgBox("Please Enter Loan ID ???", MsgBoxStyle.Information)
            txtloanidcloser.Focus()
            Exit Sub
        End If
        ' The party table is joined twice: once for the customer through pcode, and once under the
        ' alias S for the salesman through SalesManNo. The district comes from the customer's
        ' partydistrict. All joins are left joins, so a loan with no matching party or district
        ' still returns a row with NULL in those columns.
        Findsqlstr = "Select a.*, p.pname,p.address1,p.phone1,s.pname as Salesman,district.districtname from ((LoanAllotment a left join party p on a.pcode=p.pcode) " &
            " left join party as S on a.SalesManNo=s.pcode) LEFT JOIN DISTRICT ON p.partydistrict=district.districtno where LoanID = ?"
        Using daptr As New OleDb.OleDbDataAdapter(Findsqlstr, lblConStr.Text.Trim)
            ' OleDb ignores parameter names and binds by position to the single ?. Val keeps only
            ' the leading number, so "12abc" gives 12 and "abc" gives 0.
            daptr.SelectCommand.Parameters.AddWithValue("@LoanID", Val(txtloanidcloser.Text))
            daptr.Fill(dtab)
        End Using
        If dtab.Rows.Count > 0 Then
            lbldate.Text = Format(dtab.Rows(0).Item("LoanDate"), "dd/MM/yyyy")
            LblPartyName.Text = dtab.Rows(0).Item("pname")
            ' Val then this pattern gives two decimals with no grouping, e.g. 1500 becomes
            ' "1500.00".
            lblloanamout.Text = Format(Val(dtab.Rows(0).Item("LoanAmount")), "########0.00")
            Lblinterest.Text = dtab.Rows(0).Item("InterestType")
            Lbltype.Text = dtab.Rows(0).Item("LoanType")
            ' ToString turns a NULL salesman from the left join into an empty string instead of
            ' failing the assignment.
            Lblsalesperson.Text = dtab.Rows(0).Item("Salesman").ToString
            lbldocument.Text = dtab.Rows(0).Item("Documents")
            ' Address, phone and district come from left-joined tables and may be NULL, so they
            ' are checked before being assigned.
            If Not IsDBNull(dtab.Rows(0).Item("address1")) Then
                lbladdress.Text = dtab.Rows(0).Item("address1")
            Else : lbladdress.Text = ""
            End If
            If Not IsDBNull(dtab.Rows(0).Item("phone1")) Then
                lblmobileno.Text = dtab.Rows(0).Item("phone1")
            Else : lblmobileno.Text = ""
            End If
            If Not IsDBNull(dtab.Rows(0).Item("districtname")) Then
                LblHeadqtr.Text = dtab.Rows(0).Item("districtname")
            Else : LblHeadqtr.Text = ""
            End If

            lblloanstyle.Text = dtab.Rows(0).Item("LoanStyle")
            lblloanstyle.Text = dtab.Rows(0).Item("LoanStyle")
        End If
    End Sub

    Private Sub btnclose_Click(sender As Object, e As EventArgs) Handles btnclose.Click
        On Error Resume Next
        Dim result As MsgBoxResult = MsgBox("Close ???" + vbCr + "Are You Sure ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Loan Closer")
        If result = MsgBoxResult.Yes Then
            ' Turning off AutoValidate stops validation on the focused control from cancelling the
            ' close.
            Me.AutoValidate = Windows.Forms.AutoValidate.Disable
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Writes the closing record for the current loan ID and marks the allotment closed. It is
    ''' called only from btncloseLoan_Click, which then reads Err to decide whether to continue.
    ''' </summary>
    Sub Sk_DocumentRelatedRemarks()
        On Error Resume Next
        Dim dtab As New DataTable
        Dim cmdtext As String = String.Empty
        Dim daptr As OleDb.OleDbDataAdapter
        If txtdocumentRelatedRemarks.Text = "" Then
            MsgBox("Please Enter Document Related Remarks ???", MsgBoxStyle.Information)
            txtdocumentRelatedRemarks.Focus()
            Exit Sub
        End If
        Dim strloanno As String = txtloanidcloser.Text.Trim

        cmdtext = "INSERT INTO LoanCloser (CloseID,DocumentRemarks,Remarks,CloseDate) Values(?,?,?,?)"
        ' From here errors are no longer skipped. A failing insert or update leaves this sub at
        ' once and surfaces in the caller's Err, so the UPDATE runs only after the INSERT
        ' succeeded.
        On Error GoTo 0
        daptr = New OleDb.OleDbDataAdapter(cmdtext, lblConStr.Text.ToString.Trim)
        ' The four parameters must be added in the same order as the four ? placeholders, because
        ' OleDb binds them by position. CloseID receives the loan ID.
        daptr.SelectCommand.Parameters.AddWithValue("@CloseID", Val(txtloanidcloser.Text))
        daptr.SelectCommand.Parameters.AddWithValue("@DocumentRemarks", txtdocumentRelatedRemarks.Text.Trim)
        daptr.SelectCommand.Parameters.AddWithValue("@Remarks", txtClosingRemarks.Text.Trim)
        ' The close date is sent as the picker's displayed text, not as a Date value.
        daptr.SelectCommand.Parameters.AddWithValue("@CloseDate", DateTimePicker1.Text.Trim)
        ' Fill is used only to execute the statement; an INSERT returns no rows, so dtab stays
        ' empty.
        daptr.Fill(dtab)
        daptr.Dispose()
        daptr = New OleDb.OleDbDataAdapter("UPDATE LoanAllotment SET LoanClosed = 1 WHERE LoanID = ?", lblConStr.Text.ToString.Trim)
        daptr.SelectCommand.Parameters.AddWithValue("@LoanID", Val(txtloanidcloser.Text))
        daptr.Fill(dtab)
        daptr.Dispose()
        ' An error from the insert above is passed to the caller, so this log call runs only
        ' after a successful insert.
        Common.WriteUserlog("Loan Closer Entry", strloanno, "ACCOUNTS", "", "", "", "", "", Nothing, 1, 0, lblConStr.Text.Trim)

    End Sub

    Private Sub btncloseLoan_LostFocus(sender As Object, e As EventArgs) Handles btncloseLoan.LostFocus

    End Sub

    Private Sub btncloseLoan_Click(sender As Object, e As EventArgs) Handles btncloseLoan.Click
        On Error Resume Next
        ' lbldate is filled only by a successful Find and cleared on every ID edit, so this check
        ' means the ID shown was actually found.
        If txtloanidcloser.Text = "" Or lbldate.Text = "" Then
            MsgBox("Please Find The Loan ID ???", MsgBoxStyle.Information)
            txtloanidcloser.Focus()
            Exit Sub
        End If
        Dim result As MsgBoxResult = MsgBox("Are You Sure To Close Loan" + vbCr + "Loan Closing..", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Close Loan")
        If result = MsgBoxResult.Yes Then
            ' The print prompt is skipped if the insert raised an error.
            Call Sk_DocumentRelatedRemarks()
            ' Under Resume Next, an error raised inside Sk_DocumentRelatedRemarks lands here as a
            ' nonzero Err.Number.
            If Err.Number <> 0 Then MsgBox(Err.Description) : Exit Sub
            result = MsgBox("Print ???" + vbCr + "Are You Sure ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Close Loan")
            If result = MsgBoxResult.Yes Then
                WindowsPrintingCustomDLL("LOANCLOSER", Val(txtloanidcloser.Text), "", 0, 0, 0, "", "", lblConStr.Text.Trim)

            End If
            ' The form stays open after closing a loan; only validation is disabled.
            Me.AutoValidate = Windows.Forms.AutoValidate.Disable
        End If
    End Sub

    ''' <summary>
    ''' Clears every loaded value and both remark boxes whenever the ID changes, so data from one
    ''' loan can never be closed under another ID.
    ''' </summary>
    Private Sub txtloanidcloser_TextChanged(sender As Object, e As EventArgs) Handles txtloanidcloser.TextChanged
        On Error Resume Next
        lbldate.Text = ""
        LblPartyName.Text = ""
        lblloanamout.Text = ""
        Lblinterest.Text = ""
        Lbltype.Text = ""
        Lblsalesperson.Text = ""
        lbldocument.Text = ""
        lbladdress.Text = ""
        lblmobileno.Text = ""
        LblHeadqtr.Text = ""
        txtdocumentRelatedRemarks.Text = ""
        txtClosingRemarks.Text = ""
        lblloanstyle.Text = ""
    End Sub

    Private Sub txtdocumentRelatedRemarks_TextChanged(sender As Object, e As EventArgs) Handles txtdocumentRelatedRemarks.TextChanged

    End Sub

    Private Sub txtdocumentRelatedRemarks_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtdocumentRelatedRemarks.KeyPress
        ' Codes 97 to 122 are the lowercase letters a to z. For example, 'a' (97) is replaced by
        ' 'A' before the box receives it; other characters pass unchanged.
        If Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Then
            e.KeyChar = e.KeyChar.ToString.ToUpper
        End If
    End Sub

    Private Sub txtClosingRemarks_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtClosingRemarks.KeyPress
        If Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Then
            e.KeyChar = e.KeyChar.ToString.ToUpper
        End If
    End Sub
End Class
End Namespace

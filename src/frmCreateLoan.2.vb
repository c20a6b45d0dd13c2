Imports System.Data.OleDb

Namespace pmsCommonNet4
''' <summary>
''' Saving, reading and clearing a loan of frmCreateLoan. A loan is one LoanAllotment row and two
''' journals, whose numbers stand in LoanAllotment.JRLNo and in lblJrNo as "first,second": the
''' first books the loan to the party against the loan principal account (Dr party, Cr principal
''' account), the second pays it out of that account (Dr principal account, Cr cash, party 1, or
''' the bank picked), so the party owes the loan amount. Journal numbers come from
''' the journal pool of pmsEssGbNetAll, which the opener started.
''' </summary>
Partial Public Class frmCreateLoan

    Private pmsessgballJournal As New pmsEssGbNetAll

    ''' <summary>Saves the loan on the form, replacing the saved one of the same id with its journals.</summary>
    Public Sub AcceptGenerateLoan(ByVal frm As frmCreateLoan)
        ' Each check stops the save at the first bad field and focuses it, before anything is read
        ' or written. TextBox1 holds the party code, and Val gives 0 for empty or non-numeric
        ' text, so a party that was typed but not picked fails here.
        If Val(frm.TextBox1.Text) = 0 Then
            MsgBox("Please Select The Party Name ???", MsgBoxStyle.Information)
            frm.TxtPartyName.Focus()
            Exit Sub
        End If
        ' TextBox2 holds the salesman's party code, checked the same way as the party code.
        If Val(frm.TextBox2.Text) = 0 Then
            MsgBox("Please Select The Sales Man ???", MsgBoxStyle.Information)
            frm.TxtSalesMan.Focus()
            Exit Sub
        End If
        ' Val is at most 0 for zero, negative or non-numeric text, so all of these are refused.
        If Val(frm.TxtLoanAmt.Text) <= 0 Then
            MsgBox("Please Enter The Loan Amount ???", MsgBoxStyle.Information)
            frm.TxtLoanAmt.Focus()
            Exit Sub
        End If
        ' This check must stay ahead of the CDate below, which would throw on text that is not a
        ' date.
        If Not IsDate(frm.TxtLoanDate.Text) Then
            MsgBox("Please Enter A Valid Loan Date ???", MsgBoxStyle.Information)
            frm.TxtLoanDate.Focus()
            Exit Sub
        End If
        ' Val reads the leading digits, so "12abc" gives 12 and empty text gives 0.
        Dim loanId As Integer = CInt(Val(frm.TxtLoanId.Text))
        ' This runs before any delete, so a loan with interest rows in LoanInterestDetail keeps
        ' its saved row and journals untouched.
        If dmCheckInterestGenerated(frm.lblConStr.Text.Trim, loanId) Then
            MessageBox.Show("Loan Can Not Be Modified Because Interest Raised For This Loan Id.")
            Exit Sub
        End If
        ' .Date drops the time part, so both journals and the loan row carry a plain date.
        Dim loanDate As Date = CDate(frm.TxtLoanDate.Text).Date
        Dim amount As Double = Val(frm.TxtLoanAmt.Text)
        Dim pcode As Long = CLng(Val(frm.TextBox1.Text))
        ' For a cash loan the credit account of the second journal is account 1. For a bank loan
        ' it is the account picked in cmbBankName. The same value is stored as BankAc.
        Dim payAc As Long = If(frm.rbBank.Checked, CLng(Val(frm.cmbBankName.SelectedValue)), 1)
        Dim principalAc As Long = CLng(Val(frm.cmbPrincipal.SelectedValue))
        ' Stays True unless a saved row is found. It picks the log text and the mode, 1 for a new
        ' loan and 2 for an edit.
        Dim isNew As Boolean = True

        ' The delete, both journals and the new loan row all go through this one connection, in
        ' that order.
        Using con As New OleDbConnection(frm.lblConStr.Text.Trim)
            con.Open()
            Dim old As New DataTable
            ' Only JRLNo is read, to know which journals belong to the saved loan.
            Using da As New OleDbDataAdapter("SELECT JRLNo FROM LoanAllotment WHERE LoanID = ?", con)
                da.SelectCommand.Parameters.AddWithValue("@LoanID", loanId)
                da.Fill(old)
            End Using
            ' Edit path: the saved row and its journals are removed, then everything is written
            ' again with fresh journal numbers. Only the first row's JRLNo is used.
            If old.Rows.Count > 0 Then
                isNew = False
                DeleteLoanRows(con, loanId, Convert.ToString(old.Rows(0)("JRLNo")))
            End If

            ' Example: loan 12 for party "RAM" gives the narration "LOAN 12 RAM", shared by both
            ' journals.
            Dim narration As String = "LOAN " & loanId & " " & frm.TxtPartyName.Text.Trim
            Dim jr1 As String = WriteLoanJournal(con, loanDate, narration, pcode, principalAc, amount)
            Dim jr2 As String = WriteLoanJournal(con, loanDate, narration, principalAc, payAc, amount)
            ' This label is read back as the JRLNo parameter below, and DeleteLoanRows later
            ' splits it on the comma. The order jr1 then jr2 must be kept.
            frm.lblJrNo.Text = jr1 & "," & jr2

            ' OleDb binds the ? marks by position, not by name. The parameters must be added in
            ' exactly the column order: 23 markers, with LoanClosed fixed at 0 in the SQL.
            Using cmd As New OleDbCommand("INSERT INTO LoanAllotment (LoanID, LoanDate, pcode, LoanType, LoanStyle, LoanAmount, LoanTenure, InterestType, InterestRate, SalesManNo, Documents, Narration, PaymentMode, BankAc, PrincipalAc, InterestAc, PenaltyAc, FineCalcType, FinePerAmt, FineCalcOn, PenaltyDay, InterestDuesDate, LoanClosed, JRLNo) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, 0, ?)", con)
                With cmd.Parameters
                    .AddWithValue("@LoanID", loanId)
                    .AddWithValue("@LoanDate", loanDate)
                    .AddWithValue("@pcode", pcode)
                    .AddWithValue("@LoanType", frm.CmdLoanType.Text)
                    ' ReadGenerateLoan maps 1 back to daily and any other value to monthly.
                    .AddWithValue("@LoanStyle", If(frm.BtnDaily.Checked, 1, 2))
                    .AddWithValue("@LoanAmount", amount)
                    .AddWithValue("@LoanTenure", CInt(Val(frm.TxtLoanTenure.Text)))
                    .AddWithValue("@InterestType", frm.CmdInterest.Text)
                    .AddWithValue("@InterestRate", Val(frm.TxtPercentPerYrOrAmt.Text))
                    .AddWithValue("@SalesManNo", CLng(Val(frm.TextBox2.Text)))
                    .AddWithValue("@Documents", frm.TxtDocument.Text.Trim)
                    .AddWithValue("@Narration", frm.TxtRemarks.Text.Trim)
                    .AddWithValue("@PaymentMode", If(frm.rbBank.Checked, "BANK", "CASH"))
                    .AddWithValue("@BankAc", payAc)
                    .AddWithValue("@PrincipalAc", principalAc)
                    .AddWithValue("@InterestAc", CLng(Val(frm.cmbInterestAC.SelectedValue)))
                    .AddWithValue("@PenaltyAc", CLng(Val(frm.cmdpenalty.SelectedValue)))
                    ' FineCalcType is 2 for an amount and 1 for a percentage. FineCalcOn is 2 for
                    ' principal and interest and 1 for principal. ReadGenerateLoan reverses both
                    ' the same way.
                    .AddWithValue("@FineCalcType", If(frm.rdamount.Checked, 2, 1))
                    .AddWithValue("@FinePerAmt", Val(frm.txtfineperamt.Text))
                    .AddWithValue("@FineCalcOn", If(frm.rbPrincipalAndInt.Checked, 2, 1))
                    .AddWithValue("@PenaltyDay", CInt(Val(frm.txtNoofdayspanalty.Text)))
                    ' The interest due date starts at the loan date.
                    .AddWithValue("@InterestDuesDate", loanDate)
                    .AddWithValue("@JRLNo", frm.lblJrNo.Text)
                End With
                cmd.ExecuteNonQuery()
            End Using
        End Using

        SK_SavemultiIntSno(frm.TxtLoanId, "LoanID", "LoanAllotment", G_con)
        ' The log entry carries the loan id and mode 1 or 2, matching isNew.
        Common.WriteUserlog(If(isNew, "Generate Loan Entry", "Generate Loan Edit"), loanId, "ACCOUNTS", "", "", "", "", "", Nothing, If(isNew, 1, 2), 0, frm.lblConStr.Text.Trim)
        MessageBox.Show("Loan Saved Successfully.")
        ' The form is cleared and a fresh loan id is put in TxtLoanId, ready for the next entry.
        Call clearLoanForm(frm)
    End Sub

    ' One two-line journal, Dr drAc and Cr crAc, numbered from the journal pool; its number.
    Private Function WriteLoanJournal(ByVal con As OleDbConnection, ByVal mdate As Date, ByVal narration As String, ByVal drAc As Long, ByVal crAc As Long, ByVal amount As Double) As String
        ' A throwaway, never-shown TextBox passed to the pool methods. The journal number is read
        ' back from its Text.
        Dim txtno As New TextBox
        ' The journal date is handed over as dd/MM/yyyy text, not as a Date.
        pmsessgballJournal.JK_NewMultiSeriesNo_All(txtno, "", Format(mdate, "dd/MM/yyyy"), CType(0, String), "journal", "mno", "mdate", False, 0, "1111111", 1)
        pmsessgballJournal.JK_AcceptAll(txtno.Text, "journal", "1111111")
        Dim jno As String = txtno.Text
        ' NOOFITEM is fixed at 2, matching the two detail lines written below. CSNO is the numeric
        ' value of the number, e.g. "57" gives 57.
        Using cmd As New OleDbCommand("INSERT INTO JOURNAL (MNO, MDATE, MOP, NARRATION, NOOFITEM, CSNO) VALUES (?, ?, 'C', ?, 2, ?)", con)
            cmd.Parameters.AddWithValue("@MNO", jno)
            cmd.Parameters.AddWithValue("@MDATE", mdate)
            cmd.Parameters.AddWithValue("@NARRATION", narration)
            cmd.Parameters.AddWithValue("@CSNO", CLng(Val(jno)))
            cmd.ExecuteNonQuery()
        End Using
        For line As Integer = 1 To 2
            Using cmd As New OleDbCommand("INSERT INTO JOURNALDETAIL (MNO, MDATE, ACCTYPE, PCODE, DRAMOUNT, CRAMOUNT, MNO2) VALUES (?, ?, ?, ?, ?, ?, ?)", con)
                cmd.Parameters.AddWithValue("@MNO", jno)
                cmd.Parameters.AddWithValue("@MDATE", mdate)
                cmd.Parameters.AddWithValue("@ACCTYPE", If(line = 1, "Dr", "Cr"))
                cmd.Parameters.AddWithValue("@PCODE", If(line = 1, drAc, crAc))
                cmd.Parameters.AddWithValue("@DRAMOUNT", If(line = 1, amount, 0))
                cmd.Parameters.AddWithValue("@CRAMOUNT", If(line = 1, 0, amount))
                cmd.Parameters.AddWithValue("@MNO2", line)
                cmd.ExecuteNonQuery()
            End Using
        Next
        Return jno
    End Function

    ' The loan row and its journals.
    Private Sub DeleteLoanRows(ByVal con As OleDbConnection, ByVal loanId As Integer, ByVal jrlNo As String)
        ' Splits the "first,second" text. Blank pieces are skipped, so an empty JRLNo removes no
        ' journal rows, yet the loan row is still deleted below.
        For Each jno As String In Split(jrlNo, ",")
            If jno.Trim = "" Then Continue For
            ' For each number, its JOURNALDETAIL lines are deleted before its JOURNAL header.
            For Each tbl As String In {"JOURNALDETAIL", "JOURNAL"}
                Using cmd As New OleDbCommand("DELETE FROM " & tbl & " WHERE MNO = ?", con)
                    cmd.Parameters.AddWithValue("@MNO", jno.Trim)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        Next
        ' Removes every LoanAllotment row with this id, not only the first one.
        Using cmd As New OleDbCommand("DELETE FROM LoanAllotment WHERE LoanID = ?", con)
            cmd.Parameters.AddWithValue("@LoanID", loanId)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Shows the saved loan of TxtLoanId, or an empty form for a new id.</summary>
    Public Sub ReadGenerateLoan(ByVal frm As frmCreateLoan)
        Dim dt As New DataTable
        ' Left joins keep the loan even when the party or salesman row is gone. The names then
        ' come back as DBNull, and Convert.ToString turns them into "".
        Using da As New OleDbDataAdapter("SELECT a.*, p.pname, s.pname AS Salesman FROM (LoanAllotment a LEFT JOIN party p ON a.pcode = p.pcode) LEFT JOIN party s ON a.SalesManNo = s.pcode WHERE a.LoanID = ?", frm.lblConStr.Text.Trim)
            da.SelectCommand.Parameters.AddWithValue("@LoanID", CInt(Val(frm.TxtLoanId.Text)))
            da.Fill(dt)
        End Using
        ' The form is cleared after the query and before filling. An id with no saved row leaves
        ' an empty form, with the typed id untouched.
        ClearLoanFields(frm)
        If dt.Rows.Count = 0 Then Exit Sub
        Dim r As DataRow = dt.Rows(0)
        frm.TxtPartyName.Text = Convert.ToString(r("pname"))
        frm.TextBox1.Text = Convert.ToString(r("pcode"))
        ' Shown as dd/MM/yyyy, the same form that ClearLoanFields uses for today's date.
        frm.TxtLoanDate.Text = Format(r("LoanDate"), "dd/MM/yyyy")
        frm.CmdLoanType.Text = Convert.ToString(r("LoanType"))
        frm.BtnDaily.Checked = Val(r("LoanStyle").ToString) = 1
        frm.BtnMonthly.Checked = Not frm.BtnDaily.Checked
        frm.TxtLoanAmt.Text = Convert.ToString(r("LoanAmount"))
        frm.TxtLoanTenure.Text = Convert.ToString(r("LoanTenure"))
        frm.CmdInterest.Text = Convert.ToString(r("InterestType"))
        frm.TxtPercentPerYrOrAmt.Text = Convert.ToString(r("InterestRate"))
        frm.TxtSalesMan.Text = Convert.ToString(r("Salesman"))
        frm.TextBox2.Text = Convert.ToString(r("SalesManNo"))
        frm.TxtDocument.Text = Convert.ToString(r("Documents"))
        frm.TxtRemarks.Text = Convert.ToString(r("Narration"))
        ' Only the exact text "BANK" selects the bank option. Any other value shows cash.
        frm.rbBank.Checked = Convert.ToString(r("PaymentMode")) = "BANK"
        frm.rbCash.Checked = Not frm.rbBank.Checked
        ' The bank combo is set only for bank loans. For a cash loan it keeps whatever it already
        ' showed.
        If frm.rbBank.Checked Then frm.cmbBankName.SelectedValue = CLng(Val(r("BankAc").ToString))
        frm.cmbPrincipal.SelectedValue = CLng(Val(r("PrincipalAc").ToString))
        frm.cmbInterestAC.SelectedValue = CLng(Val(r("InterestAc").ToString))
        frm.cmdpenalty.SelectedValue = CLng(Val(r("PenaltyAc").ToString))
        frm.rdamount.Checked = Val(r("FineCalcType").ToString) = 2
        frm.rdpercentage.Checked = Not frm.rdamount.Checked
        frm.txtfineperamt.Text = Convert.ToString(r("FinePerAmt"))
        frm.rbPrincipalAndInt.Checked = Val(r("FineCalcOn").ToString) = 2
        frm.rbPrincipal.Checked = Not frm.rbPrincipalAndInt.Checked
        frm.txtNoofdayspanalty.Text = Convert.ToString(r("PenaltyDay"))
        ' A null due date shows as empty text instead of being formatted.
        frm.lblInterestDueDate.Text = If(IsDBNull(r("InterestDuesDate")), "", Format(r("InterestDuesDate"), "dd/MM/yyyy"))
        ' A LoanClosed value of 1 shows CLOSED. Any other value leaves the label empty.
        frm.lblstatus.Text = If(Val(r("LoanClosed").ToString) = 1, "CLOSED", "")
        frm.lblJrNo.Text = Convert.ToString(r("JRLNo"))
        ' When interest has been raised, Accept and Delete are disabled and Label26 is shown.
        ' ClearLoanFields turns these back on before the next load.
        Dim raised As Boolean = dmCheckInterestGenerated(frm.lblConStr.Text.Trim, CInt(Val(frm.TxtLoanId.Text)))
        frm.BtnAccept.Enabled = Not raised
        frm.btnDetele.Enabled = Not raised
        frm.Label26.Visible = raised
    End Sub

    ''' <summary>Address, mobile and district of the party picked (its code in TextBox1).</summary>
    Public Sub Sk_ReadGenerateLoan(ByVal frm As frmCreateLoan)
        Dim dt As New DataTable
        ' The district name comes through party.partydistrict. An unknown code leaves the three
        ' boxes as they were.
        Using da As New OleDbDataAdapter("SELECT p.address1, p.phone1, d.districtname FROM party p LEFT JOIN district d ON p.partydistrict = d.districtno WHERE p.pcode = ?", frm.lblConStr.Text.Trim)
            da.SelectCommand.Parameters.AddWithValue("@pcode", CLng(Val(frm.TextBox1.Text)))
            da.Fill(dt)
        End Using
        If dt.Rows.Count = 0 Then Exit Sub
        frm.TxtAddress.Text = Convert.ToString(dt.Rows(0)("address1"))
        frm.TxtMobile.Text = Convert.ToString(dt.Rows(0)("phone1"))
        frm.TxtHeadQtr.Text = Convert.ToString(dt.Rows(0)("districtname"))
    End Sub

    ' Every entry box back to its start, the loan id left as it is.
    Private Sub ClearLoanFields(ByVal frm As frmCreateLoan)
        ' The labels for the journal numbers, due date and status are cleared along with the text
        ' boxes. TxtLoanId is not in this list.
        For Each t As Control In New Control() {frm.TxtPartyName, frm.TextBox1, frm.TxtAddress, frm.TxtMobile, frm.TxtHeadQtr, frm.TxtLoanAmt, frm.TxtLoanTenure, frm.TxtPercentPerYrOrAmt, frm.TxtSalesMan, frm.TextBox2, frm.TxtDocument, frm.TxtRemarks, frm.txtfineperamt, frm.txtNoofdayspanalty, frm.lblJrNo, frm.lblInterestDueDate, frm.lblstatus}
            t.Text = ""
        Next
        frm.TxtLoanDate.Text = Format(Now, "dd/MM/yyyy")
        ' Setting SelectedIndex to 0 needs at least one item in each of the two combos.
        frm.CmdLoanType.SelectedIndex = 0
        frm.CmdInterest.SelectedIndex = 0
        frm.BtnMonthly.Checked = True
        frm.rbCash.Checked = True
        frm.rdpercentage.Checked = True
        frm.rbPrincipal.Checked = True
        ' These re-enable the buttons and hide the label that ReadGenerateLoan may have changed
        ' for a loan with raised interest.
        frm.BtnAccept.Enabled = True
        frm.btnDetele.Enabled = True
        frm.Label26.Visible = False
    End Sub

    ''' <summary>An empty form with the next free loan id.</summary>
    Public Sub clearLoanForm(ByVal frm As frmCreateLoan)
        ClearLoanFields(frm)
        ' The next id comes from the LoanAllotment.LoanID series over G_con, not over lblConStr.
        frm.TxtLoanId.Text = SK_NewMultiIntSNo("LoanID", "LoanAllotment", G_con, "", "")
        frm.TxtPartyName.Focus()
    End Sub

    ''' <summary>True once interest has been raised for the loan.</summary>
    Public Function dmCheckInterestGenerated(ByVal conStr As String, ByVal loanId As Object) As Boolean
        Dim dt As New DataTable
        ' COUNT(*) always returns one row, so Rows(0) exists even for an unknown id. loanId goes
        ' through Val, so either text or a number can be passed.
        Using da As New OleDbDataAdapter("SELECT COUNT(*) AS n FROM LoanInterestDetail WHERE LoanID = ?", conStr)
            da.SelectCommand.Parameters.AddWithValue("@LoanID", CInt(Val(loanId)))
            da.Fill(dt)
        End Using
        Return Val(dt.Rows(0)("n").ToString) > 0
    End Function
End Class
End Namespace

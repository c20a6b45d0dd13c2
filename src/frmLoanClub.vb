' Lets the user pick a party with an open loan, list that party's partly unpaid journal debits
' tied to the loan's interest or penalty account, and post the ticked balances as one new journal
' that moves their total onto the party. btnfind_Click fills dg from loanallotment and
' journaldetail, and btnClunLoan_Click marks those journals paid, writes the new two-line journal
' and records the batch in LoanInterestClub and LoanInterestClubDetail under txtSrNo. Changing
' txtSrNo reloads a saved batch through ReadInterestToPrincipal. G_con and asCon are opened from
' lblConStr on Load and closed on close, so every write in btnClunLoan_Click needs Load to have
' run first.
Imports System.Data.OleDb
Namespace pmsCommonNet4
Partial Public Class frmLoanClub
    ''' <summary>
    ''' Opened in frmLoanClub_Load and used for every insert and update in btnClunLoan_Click and for
    ''' the first serial number; those ExecuteNonQuery calls fail if it is not open.
    ''' </summary>
    Private asCon As New OleDbConnection
    ''' <summary>
    ''' Supplies the new journal number in btnClunLoan_Click through JK_NewMultiSeriesNo_All and is
    ''' then called with JK_AcceptAll for that same number.
    ''' </summary>
    Dim pmsessgballJournal As New pmsEssGbNetAll

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Btnclose.Click
        ' Errors raised by the check or the Close calls are skipped, so a failure there does not
        ' stop the form from closing.
        On Error Resume Next
        Dim ans As MsgBoxResult
        ans = MsgBox("Close ???" & Chr(13) & "Are You Sure ?", vbQuestion + MsgBoxStyle.YesNo, "Loan Club")
        If ans = vbYes Then
            ' Runs before G_con.Close because it is given G_con; it is the same check that
            ' txtSrNo_TextChanged runs.
            SK_CheckMultiIntSno(txtSrNo, txtSrPrev, "srno", "LoanInterestClub", "LoanInterestClub", G_con)
            ' With validation disabled, a control that fails its Validating event cannot cancel
            ' the Me.Close below.
            Me.AutoValidate = Windows.Forms.AutoValidate.Disable
            G_con.Close()
            asCon.Close()
            Me.Close()
        End If
    End Sub
    Private Sub LblCreateNewLoan_Click(sender As Object, e As EventArgs) Handles LblCreateNewLoan.Click
        Dim xmlLoan As xmlUtility
        Try
            xmlLoan = New xmlUtility
            ' Only the connection string is passed; any exception is shown as a message and the
            ' form stays open.
            xmlLoan.pmsOpenCreateLoanAllotment(lblConStr.Text, Nothing)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub btnfind_Click(sender As Object, e As EventArgs) Handles btnfind.Click
        ' Any failing step, including the queries, clears the grid and shows the error message.
        On Error GoTo FindFailed
        dg.DataSource = Nothing
        dg.Rows.Clear()
        Dim dtFind As New DataTable
        Dim stFind As String = String.Empty
        Dim strsql As String = String.Empty
        Dim opacode As Integer = 0
        ' opacode is 1 for interest, 2 for penalty and 0 if neither is ticked; with 0, strsql
        ' still holds the loanallotment query, so row("mno") raises and control jumps to
        ' FindFailed.
        If rbinterest.Checked Then
            opacode = 1
        ElseIf rbpenalty.Checked Then
            opacode = 2
        End If
        lblInterestAc.Text = ""
        If txtPcode.Text = "" Then
            MsgBox("Please Select Party.")
            TxtPartyName.Focus()
            Exit Sub
        End If
        Dim dtLoan As New DataTable
        Dim pcode As String = String.Empty
        Dim da As New OleDb.OleDbDataAdapter
        ' Val turns a non-numeric txtPcode into 0; only open loans (loanclosed=0) count, and only
        ' the first returned row is used below.
        strsql = "select pcode,PrincipalAc,InterestAc,PenaltyAc from loanallotment where pcode = " & Val(txtPcode.Text) & " and loanclosed=0"
        da = New OleDb.OleDbDataAdapter(strsql, lblConStr.Text.Trim)
        da.Fill(dtLoan)
        If dtLoan.Rows.Count = 0 Then
            MessageBox.Show("No Pending Loan Amount For Selected Party.")
            Exit Sub
        Else
            pcode = Val(dtLoan.Rows(0)("pcode").ToString())
            lblInterestAc.Text = Val(dtLoan.Rows(0)("InterestAc").ToString())
        End If
        If opacode = 1 Then
            ' The self-join on mno keeps the party's debit lines that are not fully paid and whose
            ' journal also has a credit line on the loan's InterestAc; a journal with two such
            ' credit lines yields the debit twice. Example: Dr party 500 paid 200 and Cr
            ' InterestAc 500 in one journal gives one row.
            strsql = "select a.mno, a.pcode,a.drAmount,a.cramount,a.paid from journaldetail  as a left join journaldetail as b  on a.mno = b.mno where a.pcode =" & pcode & " and a.dramount >0 and a.paid < a.dramount and b.pcode= " & Val(dtLoan.Rows(0)("InterestAc").ToString()) & " and b.cramount > 0 "
        ElseIf opacode = 2 Then
            ' Same query as the interest case, matched on the loan's PenaltyAc instead.
            strsql = "select a.mno, a.pcode,a.drAmount,a.cramount,a.paid from journaldetail  as a left join journaldetail as b  on a.mno = b.mno where a.pcode =" & pcode & " and a.dramount >0 and a.paid < a.dramount and b.pcode= " & Val(dtLoan.Rows(0)("PenaltyAc").ToString()) & " and b.cramount > 0 "
        End If

        dtFind = New DataTable
        Using daFind As New OleDbDataAdapter(strsql, lblConStr.Text.Trim)
            daFind.Fill(dtFind)
        End Using
        ' Cells 1 to 4 get journal number, debit, paid and the remaining balance; cell 0 is left
        ' for the tick that cbAll sets. Example: dramount 500, paid 200 gives "500.00", "200.00",
        ' "300.00".
        If dtFind.Rows.Count > 0 Then
            For Each row As DataRow In dtFind.Rows()
                dg.Rows.Add()
                ' Int16 caps the row index at 32767.
                Dim RowIndex As Int16 = 0
                RowIndex = dg.Rows.Count - 1
                dg.Rows(RowIndex).Cells(1).Value = row("mno")
                dg.Rows(RowIndex).Cells(2).Value = Format(Val(row("dramount")), "#######0.00")
                dg.Rows(RowIndex).Cells(3).Value = Format(Val(row("paid").ToString()), "#######0.00")
                dg.Rows(RowIndex).Cells(4).Value = Format(Val(row("dramount")) - Val(row("paid").ToString()), "#######0.00")
            Next
        End If
        Exit Sub
FindFailed:
        dg.Rows.Clear()
        MsgBox(Err.Description)
    End Sub
    Private Sub TxtRemarks_TextChanged(sender As Object, e As EventArgs) Handles TxtRemarks.TextChanged

    End Sub
    Private Sub TxtRemarks_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TxtRemarks.LostFocus


    End Sub
    Private Sub cbAll_CheckedChanged(sender As Object, e As EventArgs) Handles cbAll.CheckedChanged
        ' Sets the first cell of every row in dg to the state of cbAll.
        For Each row As DataGridViewRow In dg.Rows
            row.Cells(0).Value = cbAll.Checked
        Next
    End Sub
    Private Sub txtloanid_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtloanid.TextChanged
        ' Any change to the loan id blanks the loan and party labels and empties dg, so stale rows
        ' cannot be posted against another loan.
        On Error Resume Next

        TxtLoanDate.Text = ""
        LblPartyName.Text = ""
        lblLoanamout.Text = ""
        LblFlat.Text = ""
        Lbladdress.Text = ""
        LblMobileNo.Text = ""
        TxtRemarks.Text = ""
        LblHqtr.Text = ""
        dg.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Steps run in a fixed order: total the ticked rows, take a journal number, mark old journals
    ''' paid, accept, insert the new journal, then the batch rows, then the log and print. None of
    ''' it is in a transaction, so a failure part-way leaves the earlier writes in place.
    ''' </summary>
    Private Sub btnClunLoan_Click(sender As Object, e As EventArgs) Handles btnClunLoan.Click
        Dim cmd As OleDbCommand
        Dim sqlStr As String = String.Empty
        Dim cnt As Integer
        Dim totInterestAmt As Double
        ' Sums Column1 over ticked rows; two ticked rows of 300 and 150 give 450.
        For i = 0 To dg.Rows.Count - 1
            ' With late binding, an unset cell (Nothing) compares equal to False, so rows never
            ' ticked are skipped too.
            If dg.Rows(i).Cells("Column7").Value = False Then Continue For
            totInterestAmt += Val(dg.Rows(i).Cells("Column1").Value)
        Next
        ' Stops before any journal number is taken or any row written.
        If totInterestAmt = 0 Then
            MessageBox.Show("Please Select Interest Journal List To Add In Principal Amount.")
            Exit Sub
        End If
        ' Never shown; the numbering call writes the new journal number into its Text, which every
        ' later statement reads.
        Dim dummyJno As New TextBox
        Try
            ' An exception here exits before anything has been written.
            Call pmsessgballJournal.JK_NewMultiSeriesNo_All(dummyJno,
                            "",
                            Format(Now, "dd/MM/yyyy"),
                            0,
                            "journal",
                            "mno",
                            "mdate",
                            False,
                            0,
                            "1111111",
                            1)
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        For i = 0 To dg.Rows.Count - 1
            If dg.Rows(i).Cells("Column7").Value = False Then Continue For
            ' The amount is joined into the text while mno and pcode are bound positionally, so
            ' the two AddWithValue calls must stay in this order. Example: paid 200 plus 300
            ' becomes 500, equal to dramount, so the next Find no longer lists that journal.
            sqlStr = "update journaldetail set paid =paid+" & Val(dg.Rows(i).Cells("Column1").Value) & " where mno=? and pcode=? and dramount>0"
            cmd = New OleDbCommand(sqlStr, asCon)
            cmd.Parameters.AddWithValue("?", CStr(dg.Rows(i).Cells("Column8").Value))
            cmd.Parameters.AddWithValue("?", Val(txtPcode.Text))
            cmd.ExecuteNonQuery()
            ' Rewrites the whole narration of each cleared journal to point at the new journal
            ' number.
            sqlStr = "update JOURNAL set NARRATION='THIS INTEREST JOURNAL HAS BEEN ADDED TO PRINCIPAL JOURNAL NO" & dummyJno.Text & "' where mno=?"
            cmd = New OleDbCommand(sqlStr, asCon)
            cmd.Parameters.AddWithValue("?", CStr(dg.Rows(i).Cells("Column8").Value))
            cmd.ExecuteNonQuery()
        Next
        ' Runs after the per-row updates and before the new journal header and lines are inserted,
        ' using the same number and the same "1111111" as the numbering call.
        Call pmsessgballJournal.JK_AcceptAll(dummyJno.Text, "journal", "1111111")
        'Prepare Narration Accordingly.
        Dim msCrNarration As String = ""
        ' With neither option ticked the narration stays empty.
        If rbinterest.Checked = True Then
            msCrNarration = "JRN AGAINST INTEREST ADD TO PRINCIPAL: TOTAL ADDED INTEREST AMOUNT " & totInterestAmt & " ISSUED TO"
        ElseIf rbpenalty.Checked = True Then
            msCrNarration = "JRN AGAINST PENALTY ADD TO PRINCIPAL: TOTAL ADDED PENALTY AMOUNT " & totInterestAmt & " ISSUED TO"
        End If
        ' Escaping the slashes keeps "/" whatever the culture's date separator, as the #...# date
        ' literals need; the header carries two items and reuses the journal number as CSNO.
        sqlStr = "INSERT INTO JOURNAL(MNO,MDATE,MOP,NARRATION,NOOFITEM,CLEARDATE,CSNO)VALUES" & _
                     "('" & dummyJno.Text & "',#" & Format(Now, "MM\/dd\/yyyy") & "#,'C','" & msCrNarration & "',2,#" & Format(Now, "MM\/dd\/yyyy") & "#," & dummyJno.Text.ToString & ")"
        cmd = New OleDbCommand(sqlStr, asCon)
        cmd.ExecuteNonQuery()
        ' Credit line on pcode 1 with MNO2 1 for the full total.
        sqlStr = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)VALUES" & _
                     "('" & dummyJno.Text.ToString & "',#" & Format(Now, "MM\/dd\/yyyy") & "#,'Cr',1,0," & totInterestAmt & ",1)"
        cmd = New OleDbCommand(sqlStr, asCon)
        cmd.ExecuteNonQuery()
        ' Debit line on the party with MNO2 2 for the same total, so the journal balances: with
        ' 450 ticked, Cr 450 and Dr 450.
        sqlStr = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)VALUES" & _
                     "('" & dummyJno.Text.ToString & "',#" & Format(Now, "MM\/dd\/yyyy") & "#,'Dr'," & Val(txtPcode.Text) & "," & totInterestAmt & ",0,2)"
        cmd = New OleDbCommand(sqlStr, asCon)
        cmd.ExecuteNonQuery()
        For i = 0 To dg.Rows.Count - 1
            If dg.Rows(i).Cells("Column7").Value = False Then Continue For
            ' Saves each ticked row under txtSrNo as interest (Column3), paid (Column6), dues
            ' (Column1) and journal number (Column8); cnt counts them for the header.
            sqlStr = "Insert into  LoanInterestClubDetail(srno,InterestAmt,PaidAmt,DuesAmt,JRLNo) values (" & Val(txtSrNo.Text) & "," & Val(dg.Rows(i).Cells("Column3").Value) & "," & Val(dg.Rows(i).Cells("Column6").Value) & "," & Val(dg.Rows(i).Cells("Column1").Value) & "," & Val(dg.Rows(i).Cells("Column8").Value) & ")"

            cmd = New OleDbCommand(sqlStr, asCon)
            cmd.ExecuteNonQuery()
            cnt = cnt + 1
        Next
        ' Stored as ClubFrom, which ReadInterestToPrincipal reads back to re-tick the matching
        ' option.
        Dim clubfromopac As Integer = 0
        If rbinterest.Checked = True Then
            clubfromopac = 1
        ElseIf rbpenalty.Checked = True Then
            clubfromopac = 2
        End If
        If cnt > 0 Then
            ' The header is written after its detail rows, with NoOfItems set to cnt.
            sqlStr = "insert into LoanInterestClub (srno,clubDate,NoOfItems,ClubFrom) values (" & Val(txtSrNo.Text) & ",#" & Format(Now.Date, "MM\/dd\/yyyy") & "#," & cnt & "," & clubfromopac & ")"
            cmd = New OleDbCommand(sqlStr, asCon)
            cmd.ExecuteNonQuery()
            Common.WriteUserlog("Club Interest Principal Entry", txtSrNo.Text.Trim(), "ACCOUNTS", "", "", "", "", "", Nothing, 1, 0, lblConStr.Text.Trim())

        End If
        MessageBox.Show("Interest Added To Pricipal Amount Successfully.")
        dg.Rows.Clear()
        Dim postedSrNo As Double = Val(txtSrNo.Text)
        ' The button caption decides whether to move to a fresh number now or keep focus on the
        ' serial box.
        If btnClunLoan.Text = "&Add Interest To Principal Amount" Then
            txtSrNo.Text = SK_NewMultiIntSNo("srno", "LoanInterestClub", G_con, "", "")
            TxtPartyName.Focus()
        Else
            txtSrNo.Focus()
        End If
        MsgBox("Interest To Principal Amount Generate Succussfully .")
        Dim ans As MsgBoxResult
        ans = MsgBox("Print ???" & Chr(13) & "Are You Sure ?", vbQuestion + MsgBoxStyle.YesNo, "Loan Club")
        If ans = vbYes Then
            ' Printing uses the number saved before txtSrNo was replaced with a fresh number.
            WindowsPrintingCustomDLL("LOANINTERESTCLUB", postedSrNo, "", 0, 0, 0, "", "", lblConStr.Text.Trim())
        End If
        ' Assigning txtSrNo fires txtSrNo_TextChanged, which checks and saves the number and
        ' reloads dg for it.
        txtSrNo.Text = SK_NewMultiIntSNo("srno", "LoanInterestClub", G_con, "", "")
    End Sub

    ''' <summary>
    ''' Writes detail and header rows like btnClunLoan_Click but posts no journal and stores no
    ''' ClubFrom; it has no Handles clause, so it runs only if attached or called.
    ''' </summary>
    Private Sub btnClunLoan_Click_17112021(sender As Object, e As EventArgs)
        Dim cmd As OleDbCommand
        Dim sqlStr As String = String.Empty
        Dim cnt As Integer
        For i = 0 To dg.Rows.Count - 1
            If dg.Rows(i).Cells("Column7").Value = False Then Continue For
            sqlStr = "Insert into  LoanInterestClubDetail (srno,LoanId,CreateDate,Interest,FromPeriod,ToPeriod,FinalInterest,InterestSrNo) values (" & Val(txtSrNo.Text) & "," & Val(dg.Rows(i).Cells("Column8").Value) & ",#" & Format(Now.Date, "MM\/dd\/yyyy") & "#," & Val(dg.Rows(i).Cells("Column1").Value) & ",#" & Format(CDate(dg.Rows(i).Cells("Column2").Value), "MM\/dd\/yyyy") & "#,#" & Format(CDate(dg.Rows(i).Cells("Column9").Value), "MM\/dd\/yyyy") & "#," & Val(dg.Rows(i).Cells("Column1").Value) & "," & Val(dg.Rows(i).Cells("Column10").Value) & ")"
            sqlStr = "Insert into  LoanInterestClubDetail(srno,InterestAmt,PaidAmt,DuesAmt,JRLNo) values (" & Val(txtSrNo.Text) & "," & Val(dg.Rows(i).Cells("Column3").Value) & "," & Val(dg.Rows(i).Cells("Column6").Value) & "," & Val(dg.Rows(i).Cells("Column1").Value) & "," & Val(dg.Rows(i).Cells("Column8").Value) & ")"
            cmd = New OleDbCommand(sqlStr, asCon)
            cmd.ExecuteNonQuery()
            cnt = cnt + 1
            cmd = New OleDbCommand(sqlStr, asCon)
            cmd.ExecuteNonQuery()
            cnt = cnt + 1
        Next
        If cnt > 0 Then
            sqlStr = "insert into LoanInterestClub (srno,clubDate,NoOfItems) values (" & Val(txtSrNo.Text) & ",#" & Format(Now.Date, "MM\/dd\/yyyy") & "#," & cnt & ")"
            cmd = New OleDbCommand(sqlStr, asCon)
            cmd.ExecuteNonQuery()
        End If
        MessageBox.Show("Interest Added To Pricipal Amount Successfully.")
        dg.Rows.Clear()
        Dim par As MsgBoxResult
        par = MsgBox("Print ???" & Chr(13) & "Are You Sure ?", vbQuestion + MsgBoxStyle.YesNo, "Loan Club")
        If par = vbYes Then
            ' Prints the number still in txtSrNo, since this method never replaces it.
            WindowsPrintingCustomDLL("LOANINTERESTCLUB", Val(txtSrNo.Text), "", 0, 0, 0, "", "", lblConStr.Text.Trim())
        End If

    End Sub

    Private Sub frmLoanClub_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each connection is opened only when closed, so a G_con already opened elsewhere is
        ' reused as it stands.
        If G_con.State = ConnectionState.Closed Then
            G_con.ConnectionString = lblConStr.Text
            G_con.Open()
        End If
        If asCon.State = ConnectionState.Closed Then
            asCon.ConnectionString = lblConStr.Text.Trim
            asCon.Open()
        End If
        ' Setting txtSrNo fires txtSrNo_TextChanged, so the first number is checked and its batch,
        ' if any, is loaded at start-up.
        txtSrNo.Text = Val(asNewNumber("LoanInterestClub", "srno", "LoanInterestClub", asCon))

    End Sub
    ''' <summary>
    ''' frm is untyped, so its members are late-bound; it clears this form's own fields, then fills
    ''' frm.dg with one row per saved detail row of frm.txtSrNo (cells 1 to 4: journal, interest,
    ''' paid, dues). With On Error Resume Next a failing step is skipped rather than stopping the
    ''' load.
    ''' </summary>
    Public Sub ReadInterestToPrincipal(ByVal frm)
        On Error Resume Next
        TxtLoanDate.Text = ""
        LblPartyName.Text = ""
        lblLoanamout.Text = ""
        LblFlat.Text = ""
        Lbladdress.Text = ""
        LblMobileNo.Text = ""
        TxtRemarks.Text = ""
        LblHqtr.Text = ""
        TxtPartyName.Text = ""
        dg.Rows.Clear()

        frm.dg.DataSource = Nothing
        frm.dg.rows.clear()
        Dim strsql1 As String
        strsql1 = String.Empty
        ' Filtering on the detail table's srno means a header with no detail rows returns nothing,
        ' as if the join were inner.
        strsql1 = "select LoanInterestClubDetail.srno,LoanInterestClubDetail.InterestAmt,LoanInterestClubDetail.PaidAmt,LoanInterestClubDetail.DuesAmt,LoanInterestClubDetail.JRLNo,LoanInterestClub.ClubFrom From(LoanInterestClub left join LoanInterestClubDetail on LoanInterestClub.srno=LoanInterestClubDetail.srno) where LoanInterestClubDetail.srno = " & Val(frm.txtSrNo.Text) & " "

        Dim dtsrno As New DataTable()
        Using da1 As New OleDbDataAdapter(strsql1, frm.lblConStr.Text.ToString.Trim)
            da1.Fill(dtsrno)
        End Using
        If dtsrno.Rows.Count > 0 Then
            frm.txtSrNo.Text = dtsrno.Rows(0)("srno")
            For Each trRow As DataRow In dtsrno.Rows()
                frm.dg.Rows.Add()
                Dim rowIdx As Integer
                rowIdx = frm.dg.RowCount - 1
                frm.dg(1, rowIdx).Value = trRow("JRLNo")
                frm.dg(2, rowIdx).Value = trRow("InterestAmt")
                frm.dg(3, rowIdx).Value = trRow("PaidAmt")
                frm.dg(4, rowIdx).Value = trRow("DuesAmt")
                ' ClubFrom is read from the first row; 1 ticks interest, 2 ticks penalty and any
                ' other value leaves both options unchanged.
                If dtsrno.Rows(0)("ClubFrom") = 1 Then

                    frm.rbinterest.Checked = True
                ElseIf dtsrno.Rows(0)("ClubFrom") = 2 Then
                    frm.rbpenalty.Checked = True
                End If
            Next
        End If
    End Sub
    Private Sub txtSrNo_TextChanged(sender As Object, e As EventArgs) Handles txtSrNo.TextChanged
        On Error Resume Next
        ' Checking and saving the number come before the reload, so the batch is read for the
        ' number as it stands after those calls.
        SK_CheckMultiIntSno(txtSrNo, txtSrPrev, "srno", "LoanInterestClub", "LoanInterestClub", G_con)
        SK_SavemultiIntSno(txtSrNo, "srno", "LoanInterestClub", G_con)
        ReadInterestToPrincipal(Me)
    End Sub
    Private Sub txtSrNo_KeyUp(sender As Object, e As KeyEventArgs) Handles txtSrNo.KeyUp
        On Error Resume Next
        Dim value As Int16 = e.KeyCode
        ' The key code is narrowed to Int16 before being passed on.
        JK_PrevMultiIntSno(value, txtSrNo, "srno", "srno", "LoanInterestClub", G_con, Date.MinValue, "", 0)

    End Sub
    Private Sub txtSrNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSrNo.KeyPress
        KeyValidate(e)
    End Sub
    Private Sub txtloanid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtloanid.KeyPress
        KeyValidate(e)
    End Sub
    Private Sub TxtPartyName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPartyName.KeyPress
        On Error Resume Next
        Dim stName As String = String.Empty
        ' On Enter, an empty or unmatched name opens a list of parties with accounttype=1, then
        ' validates again to fill txtPcode; a name that already matches just goes to KeyF.
        If Asc(e.KeyChar) = 13 Then
            Sk_FrmSelection = New Sk_FrmSelectionJK
            If TxtPartyName.Text.Trim = "" Or SK_Strvalidate(TxtPartyName, txtPcode, "pcode", "pname", "Party", G_con, "") = False Then
                stName = "Select pname As B From party where accounttype=1 Order By pname"
                Call Sk_Selectionwindow(TxtPartyName, stName, "Party Name", G_con, btnfind, Nothing, "")
                SK_Strvalidate(TxtPartyName, txtPcode, "pcode", "pname", "Party", G_con, "")
            Else
                KeyF(e)
            End If
        End If
    End Sub
    Private Sub TxtPartyName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtPartyName.DoubleClick
        On Error Resume Next
        Dim stName As String = String.Empty
        Sk_FrmSelection = New Sk_FrmSelectionJK
        ' Same lookup as pressing Enter, but a name that already matches does nothing.
        If TxtPartyName.Text.Trim = "" Or SK_Strvalidate(TxtPartyName, txtPcode, "pcode", "pname", "Party", G_con, "") = False Then
            stName = "Select pname As B From party where accounttype=1 Order By pname"
            Call Sk_Selectionwindow(TxtPartyName, stName, "Party Name", G_con, btnfind, Nothing, "")
            SK_Strvalidate(TxtPartyName, txtPcode, "pcode", "pname", "Party", G_con, "")
        End If
    End Sub
    Private Sub txtPcode_TextChanged(sender As Object, e As EventArgs) Handles txtPcode.TextChanged
        On Error Resume Next
        Dim nmeQry As String = String.Empty
        Dim dtLoanDet As New DataTable
        ' Takes the first open loan of the party; nulls in address, phone and district become
        ' empty text, and pname is not null-checked.
        nmeQry = "Select  LoanAllotment.LoanDate,LoanAllotment.LoanAmount,LoanAllotment.LoanType,Party.pname,Party.address1,Party.phone1,district.districtname from ((loanallotment left join party On loanallotment.pcode=party.pcode) left join district On party.partydistrict=district.districtno) where party.pcode = " & Val(txtPcode.Text) & " And loanallotment.LoanClosed = 0"
        Using da = New OleDbDataAdapter(nmeQry, lblConStr.Text.Trim)
            da.Fill(dtLoanDet)
        End Using
        If dtLoanDet.Rows.Count > 0 Then
            LblPartyName.Text = dtLoanDet.Rows(0)("pname")
            If IsDBNull(dtLoanDet.Rows(0)("address1")) = False Then
                Lbladdress.Text = dtLoanDet.Rows(0)("address1")
            Else
                Lbladdress.Text = ""
            End If
            If IsDBNull(dtLoanDet.Rows(0)("phone1")) = False Then
                LblMobileNo.Text = dtLoanDet.Rows(0)("phone1")
            Else
                LblMobileNo.Text = ""
            End If
            If IsDBNull(dtLoanDet.Rows(0)("districtname")) = False Then
                LblHqtr.Text = dtLoanDet.Rows(0)("districtname")
            Else
                LblHqtr.Text = ""
            End If
            ' 2500 is shown as "2500.00".
            lblLoanamout.Text = Format(Val(dtLoanDet.Rows(0)("LoanAmount")), "########0.00")
            LblFlat.Text = dtLoanDet.Rows(0)("LoanType")
            TxtLoanDate.Text = Format(dtLoanDet.Rows(0)("LoanDate"), "dd/MM/yyyy")
        End If
    End Sub
    Private Sub frmLoanClub_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ' Runs on every close path, including the close button, so both connections are closed;
        ' errors from closing them are ignored.
        G_con.Close()
        asCon.Close()
    End Sub
    Private Sub txtSrNo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSrNo.KeyDown
        On Error Resume Next
        ' F2 lists every saved batch by srno with its date and item count; wdt holds the column
        ' widths.
        If e.KeyCode = Keys.F2 Then
            Dim stName As String = String.Empty
            Sk_FrmSelection = New Sk_FrmSelectionJK
            Dim wdt As String = String.Empty
            wdt = "1200,1200,2000,1200,1000,1000,1000,1000,1000"
            stName = "Select LoanInterestClub.srno,LoanInterestClub.clubDate As [Club Date],LoanInterestClub.NoofItems As [No Of Items] from LoanInterestClub Order by LoanInterestClub.srno"
            Call Sk_Selectionwindow(txtSrNo, stName, "SrNo", G_con, TxtPartyName, Nothing, wdt)
        End If
    End Sub

End Class
End Namespace

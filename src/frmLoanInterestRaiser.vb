Imports System.Data.OleDb
Imports pmsEssGbNet4
Imports pmspmsLoanV4Net4

Namespace pmsCommonNet4
Partial Public Class frmLoanInterestRaiser
    ''' <summary>
    ''' asCon is a shared connection. The Load handler opens it from lblConStr, and Close or
    ''' FormClosing closes it. ReadLoanInterest reads through it, and btnRaiseInterest_Click hands
    ''' it to CreateJournal and ModfyJournal, which run all their write commands on it. The search
    ''' queries open their own adapters from the connection string instead.
    ''' </summary>
    Dim asCon As New OleDbConnection
    ''' <summary>
    ''' Used only inside CreateJournal, to draw and accept the next journal number.
    ''' </summary>
    Dim pmsessgballJournal As New pmsEssGbNetAll
    ''' <summary>
    ''' Returns True when this loan already has interest detail rows whose latest due date lies
    ''' after the From date; the search methods then skip the loan. Because of the inner join on
    ''' loaninterestdetail, a loan never raised before yields a NULL maximum and so False. Example:
    ''' a stored dues date of 01/05 with a From date of 01/04 gives True and the loan is left out; a
    ''' From date of 01/06 gives False.
    ''' </summary>
    Public Function dmValidateInterestGenerated(LoanStyle As Integer, loanType As String, loanId As Integer) As Boolean
        Dim ISSQL As String = String.Empty
        Dim dtv As New DataTable
        Dim daDues As New OleDbDataAdapter
        ISSQL = "select max(a.InterestDuesDate) as duesdate from loanallotment as a " & _
                    "inner join loaninterestdetail as b on a.loanid=b.loanid " & _
                    "where  a.LoanStyle=" & LoanStyle & " and a.LoanType=? and a.loanid=" & loanId

        ' The loan type travels as the single positional ? parameter, while style and id are
        ' numbers placed in the text.
        daDues = New OleDbDataAdapter(ISSQL, lblConStr.Text)
        daDues.SelectCommand.Parameters.AddWithValue("@LoanType", If(loanType, String.Empty))
        daDues.Fill(dtv)
        ' max() is an aggregate, so one row comes back even when no loan matches; the NULL check
        ' below covers that case.
        If dtv.Rows.Count > 0 Then
            If IsDBNull(dtv.Rows(0).Item("duesdate")) Then
                Return False
            Else
                ' The comparison uses txtFromDate's full value, including any time part.
                If CDate(dtv.Rows(0).Item("duesdate")) > txtFromDate.Value Then
                    Return True
                Else
                    Return False
                End If

            End If
        Else

        End If


    End Function

    ''' <summary>
    ''' Builds the preview grid: checks the inputs, gathers monthly-style and daily-style rows for
    ''' the chosen loan type, merges them and copies them into dg, where the raise step later reads
    ''' them by cell position.
    ''' </summary>
    Private Sub btnFind_Click(sender As System.Object, e As System.EventArgs) Handles btnFind.Click

        ' With On Error Resume Next, a failing statement is skipped and the handler carries on
        ' with the next one.
        On Error Resume Next

        If CmbLoanType.Text.Trim = "" Then
            MessageBox.Show("Please Select Loan Type.")
            CmbLoanType.Focus()
            Exit Sub
        End If
        If txtToDate.Value < txtFromDate.Value Then
            MessageBox.Show("To Date Must Be Greater Than From Date.")
            Exit Sub
        End If
        lblBanner.Visible = False
        dg.Rows.Clear()
        dg.Refresh()
        tssLbl.Text = ""
        pBar.Value = 0
        tssLbl.Visible = True
        pBar.Visible = True
        tssLbl.Text = "Calculating... Please Wait..."
        Application.DoEvents()
        Dim dt As New DataTable
        ' Both loan types follow the same path. MonthlyInterest returns Nothing when From equals
        ' To, and then the daily rows alone are used. Otherwise the two tables share one schema
        ' and Merge appends the daily rows.
        If CmbLoanType.Text = "Flat Loan" Then
            dt = MonthlyInterest(CmbLoanType.Text)
            If Not (dt Is Nothing) Then
                dt.Merge(DailyInterest(CmbLoanType.Text))
            Else
                dt = DailyInterest(CmbLoanType.Text)
            End If

        ElseIf CmbLoanType.Text = "CC Loan" Then
            dt = MonthlyInterest(CmbLoanType.Text)
            If Not (dt Is Nothing) Then
                dt.Merge(DailyInterest(CmbLoanType.Text))
            Else
                dt = DailyInterest(CmbLoanType.Text)
            End If
        End If
        pBar.Value = 0
        pBar.Maximum = dt.Rows.Count
        For Each r As DataRow In dt.Rows
            pBar.Value += 1
            dg.Rows.Add()
            Dim index As Int16 = 0
            index = CShort(dg.Rows.Count - 1)
            ' Grid layout that CreateJournal and ModfyJournal rely on: cell 0 is the tick box, 1
            ' the loan id, 2 the party name with the party code in its Tag (the debit account), 3
            ' the interest, 4 and 5 the period strings, 6 the final interest, Column5 the interest
            ' account (credit side) and Column9 the new dues date.
            dg.Rows.Item(index).Cells(1).Value = r.Item("LoanID")
            dg.Rows.Item(index).Cells(2).Value = r.Item("PartyName")
            dg.Rows.Item(index).Cells(2).Tag = r.Item("pcode").ToString
            dg.Rows.Item(index).Cells(3).Value = Format(Val(r.Item("Interest")), "########0.00")
            dg.Rows.Item(index).Cells(4).Value = r.Item("From")
            dg.Rows.Item(index).Cells(5).Value = r.Item("To")
            dg.Rows.Item(index).Cells(6).Value = Format(Val(r.Item("FinalInterest")), "########0.00")
            dg.Rows.Item(index).Cells("Column5").Value = Format(Val(r.Item("InterestAc")), "########0.00")
            ' Written as MM/dd/yyyy because CreateJournal pastes this text straight between #
            ' signs in the LoanAllotment update.
            dg.Rows.Item(index).Cells("Column9").Value = Format(CDate(r.Item("DueDate")), "MM/dd/yyyy")
        Next
        lblMessage.Text = "Interest Search Between " & txtFromDate.Value.ToString("dd/MM/yyyy") & " And " & txtToDate.Value.ToString("dd/MM/yyyy") & "    |    Total " & _
                                                 dg.Rows.Count.ToString & " Records Found."
        ' The total is summed over the Interest column of the merged table, not over the formatted
        ' grid cells.
        If dt.Rows.Count > 0 Then
            lblMsg.Text = Format(dt.Compute("sum(Interest)", ""), "########0.00")
        Else
            lblBanner.Visible = True
            lblBanner.Text = "No Outstanding Found."
        End If
        tssLbl.Text = ""
        pBar.Value = 0
        tssLbl.Visible = False
        pBar.Visible = False
    End Sub
    ''' <summary>
    ''' Returns every journal number already recorded for the loan as a quoted, comma-separated list
    ''' such as 'J1','J2', with embedded single quotes doubled; a loan with no detail rows gives an
    ''' empty string. The interest calculators pass this list on to AgeOutPartyForWhole.
    ''' </summary>
    Public Function IgnoreJournalNo(loanId As Integer) As String
        Dim dtJournalsigaretto As New DataTable
        Dim str As String = String.Empty
        Dim pred As String = String.Empty
        str = "select JRLNo from LoanInterestDetail where LoanID=" & loanId
        dtJournalsigaretto = New DataTable
        Using daJournal As New OleDbDataAdapter(str, lblConStr.Text.Trim)
            daJournal.Fill(dtJournalsigaretto)
        End Using
        If dtJournalsigaretto.Rows.Count > 0 Then
            For Each r As DataRow In dtJournalsigaretto.Rows
                Dim jrlNo As String = Convert.ToString(r.Item("JRLNo")).Replace("'", "''")
                ' An empty pred marks the first item, which gets no leading comma.
                If pred.Trim <> "" Then
                    pred = pred & ",'" & jrlNo & "'"
                Else
                    pred = "'" & jrlNo & "'"
                End If

            Next
        End If
        Return pred
    End Function
    ''' <summary>
    ''' Returns one row per tenure-length period for each open monthly-style loan (LoanStyle 2)
    ''' whose dues date falls in the range. Loans that dmValidateInterestGenerated reports as
    ''' already raised are skipped. When From equals To the function exits before setting a result,
    ''' so the caller receives Nothing.
    ''' </summary>
    Public Function MonthlyInterest(loanType As String) As DataTable
        On Error Resume Next
        Dim fromDate As Date
        Dim toDate As Date
        fromDate = txtFromDate.Value
        toDate = txtToDate.Value
        If fromDate = toDate Then
            Exit Function
        End If
        Dim MonthlyISSQL As String = "Select a.*, p.pname from LoanAllotment a left join party p on a.pcode=p.pcode  where a.LoanClosed<>1 And a.LoanStyle=2  and " & _
                                    "LoanType=? and a.InterestDuesDate between #" & Format(fromDate, "MM\/dd\/yyyy") & "# and " & _
                                    " #" & Format(toDate, "MM\/dd\/yyyy") & "# order by a.loandate asc"
        Dim dtLoanAllotment As New DataTable
        Using daLoan As New OleDbDataAdapter(MonthlyISSQL, lblConStr.Text.Trim)
            daLoan.SelectCommand.Parameters.AddWithValue("@LoanType", If(loanType, String.Empty))
            daLoan.Fill(dtLoanAllotment)
        End Using
        ' DailyInterest builds the same column set, so btnFind_Click can Merge the two tables; the
        ' loop below writes positions 0 to 8 by index.
        Dim dtLoanInterest As New DataTable
        dtLoanInterest.Columns.Add("LoanID")
        dtLoanInterest.Columns.Add("PartyName")
        dtLoanInterest.Columns.Add(New System.Data.DataColumn("Interest", GetType(System.Double)))
        dtLoanInterest.Columns.Add("From")
        dtLoanInterest.Columns.Add("To")
        dtLoanInterest.Columns.Add(New System.Data.DataColumn("FinalInterest", GetType(System.Double)))
        dtLoanInterest.Columns.Add(New System.Data.DataColumn("pcode", GetType(System.Int32)))
        dtLoanInterest.Columns.Add(New System.Data.DataColumn("InterestAc", GetType(System.Int32)))
        dtLoanInterest.Columns.Add(New System.Data.DataColumn("DueDate"))

        dg.Rows.Clear()
        Dim Interestdt As New DataTable
        Dim fd As Date = fromDate
        ' The loop stops one month before the To date. Example: From 01/01, To 01/04 and tenure 1
        ' give a td of 01/03, and fd visits 01/01, 01/02 and 01/03. That makes three rows, with
        ' due dates 01/02, 01/03 and 01/04.
        Dim td As Date = toDate.AddMonths(-1)
        Dim frm As String = Format(fromDate, "dd/MM/yyyy")
        Dim toD As String = ""
        For Each r As DataRow In dtLoanAllotment.Rows
            If dmValidateInterestGenerated(2, loanType, r.Item("LoanId")) Then
                Continue For
            End If
            frm = Format(fromDate, "dd/MM/yyyy")
            fd = fromDate
            ' A tenure of zero is rewritten to 1 on the fetched row itself. This lets the
            ' AddMonths steps below advance fd and gives asCalculateInterestMonthly the same
            ' period; with zero, fd would never move and the loop would not end. In this case the
            ' first period's To becomes one month past the stored dues date.
            If r.Item("LoanTenure") = 0 Then
                r.Item("LoanTenure") = 1
                toD = Format(r.Item("InterestDuesDate"), "dd/MM/yyyy")
                toD = CDate(r.Item("InterestDuesDate")).AddMonths(1)
            Else
                toD = Format(r.Item("InterestDuesDate"), "dd/MM/yyyy")
            End If
            While fd <= td

                Dim interval As Double = 0

                ' Computed anew on each pass, but always from the same loan row, so the inputs
                ' taken from the row are identical for every period of the loan.
                interval = asCalculateInterestMonthly(r)

                Dim row As System.Data.DataRow = dtLoanInterest.NewRow
                dtLoanInterest.Rows.Add(row)
                Dim index As Int16 = 0
                index = CShort(dg.Rows.Count - 1)

                row.Item(0) = r.Item("LoanID")
                row.Item(1) = r.Item("pname")
                row.Item(2) = Val(Format(interval, "########0.00"))
                row.Item(3) = frm
                row.Item(4) = toD
                row.Item(5) = Val(Format(interval, "########0.00"))
                row.Item(6) = r.Item("pcode")

                row.Item(7) = r.Item("InterestAc")
                ' After the first period, From becomes the advanced fd and To lies one further
                ' tenure ahead. The DueDate column gets the advanced fd, which CreateJournal later
                ' stores as the loan's next dues date.
                fd = fd.AddMonths(r.Item("LoanTenure"))
                frm = Format(fd, "dd/MM/yyyy")
                toD = Format(fd.AddMonths(r.Item("LoanTenure")), "dd/MM/yyyy")
                row.Item(8) = fd
            End While

        Next
        Return dtLoanInterest


    End Function
    ''' <summary>
    ''' Daily-style counterpart for LoanStyle 1: the range filter runs to one day past the To date,
    ''' and each loan is stepped in days of its tenure.
    ''' </summary>
    Public Function DailyInterest(loanType As String) As DataTable
        On Error Resume Next
        Dim fromDate As Date
        Dim toDate As Date
        fromDate = txtFromDate.Value
        toDate = txtToDate.Value

        Dim DailyISSQL As String = "Select a.*, p.pname from LoanAllotment a left join party p on a.pcode=p.pcode  where a.LoanClosed<>1 And a.LoanStyle=1 and " & _
                                    "LoanType=? and a.InterestDuesDate between #" & Format(fromDate, "MM\/dd\/yyyy") & "# and " & _
                                    " #" & Format(toDate.AddDays(1), "MM\/dd\/yyyy") & "# order by a.loandate asc"
        Dim dtLoanAllotment As New DataTable
        Using daLoan As New OleDbDataAdapter(DailyISSQL, lblConStr.Text.Trim)
            daLoan.SelectCommand.Parameters.AddWithValue("@LoanType", If(loanType, String.Empty))
            daLoan.Fill(dtLoanAllotment)
        End Using
        Dim dtLoanInterest As New DataTable
        dtLoanInterest.Columns.Add("LoanID")
        dtLoanInterest.Columns.Add("PartyName")
        dtLoanInterest.Columns.Add(New System.Data.DataColumn("Interest", GetType(System.Double)))
        dtLoanInterest.Columns.Add("From")
        dtLoanInterest.Columns.Add("To")
        dtLoanInterest.Columns.Add(New System.Data.DataColumn("FinalInterest", GetType(System.Double)))
        dtLoanInterest.Columns.Add(New System.Data.DataColumn("pcode", GetType(System.Int32)))
        dtLoanInterest.Columns.Add(New System.Data.DataColumn("InterestAc", GetType(System.Int32)))
        dtLoanInterest.Columns.Add(New System.Data.DataColumn("DueDate"))


        dg.Rows.Clear()
        Dim Interestdt As New DataTable
        Dim fd As Date = fromDate
        For Each r As DataRow In dtLoanAllotment.Rows
            If dmValidateInterestGenerated(1, loanType, r.Item("LoanId")) Then
                Continue For
            End If
            ' A zero tenure is set to 1 on the row and stepping starts at the From date; otherwise
            ' stepping starts at the loan's own InterestDuesDate.
            If r.Item("LoanTenure") = 0 Then
                r.Item("LoanTenure") = 1
                fd = fromDate
            Else
                fd = r.Item("InterestDuesDate")
            End If
            ' The first row's From is the search From date, even when stepping began at the loan's
            ' dues date; later rows use the previous step's date.
            Dim frm As String = Format(fromDate, "dd/MM/yyyy")
            Dim toD As String
            ' The check comes before the step, so the last row can fall past To. Example: dues
            ' date 10/01, To 12/01 and tenure 1 move fd to 11/01, 12/01 and 13/01, giving three
            ' rows, the last one due 13/01.
            While fd <= toDate
                fd = fd.Date.AddDays(If(Convert.ToInt16(r.Item("LoanTenure")) = 0, 1, Convert.ToInt16(r.Item("LoanTenure"))))
                toD = Format(fd, "dd/MM/yyyy")
                Dim interval As Double = 0

                interval = asCalculateInterestDaily(r)

                Dim row As System.Data.DataRow = dtLoanInterest.NewRow
                dtLoanInterest.Rows.Add(row)
                Dim index As Int16 = 0
                index = CShort(dg.Rows.Count - 1)

                row.Item(0) = r.Item("LoanID")
                row.Item(1) = r.Item("pname")
                row.Item(2) = Val(Format(interval, "########0.00"))
                row.Item(3) = frm
                row.Item(4) = toD
                row.Item(5) = Val(Format(interval, "########0.00"))
                row.Item(6) = r.Item("pcode")

                row.Item("InterestAc") = r.Item("InterestAc")
                row.Item(8) = fd
                frm = Format(fd, "dd/MM/yyyy")
            End While

        Next
        Return dtLoanInterest


    End Function
    ''' <summary>
    ''' Works out the interest for one period of a monthly loan, rounded to a whole number. The
    ''' principal comes from AgeOutPartyForWhole for the party as of today, with the loan's own
    ''' interest journals passed in to be ignored. The LoanAmount read first is replaced whenever
    ''' the two differ, so the result always follows the AgeOutPartyForWhole figure. An InterestType
    ''' other than PERCENT or AMOUNT returns 0.
    ''' </summary>
    Public Function asCalculateInterestMonthly(r As DataRow) As Double

        Dim prinAmount As Double = 0, lnInt As Double = 0, lnIntAmount As Double = 0, lnIntType As String = "", lnIntPeriod As Integer = 0
        Dim ignoreJournal As String = IgnoreJournalNo(r.Item("LoanID"))
        Dim growInterestPartyAge As Decimal = New Decimal(AgeOutPartyForWhole(r.Item("pcode"), Format(Now.Date, "dd/MM/yyyy"), lblConStr.Text, ignoreJournal))
        prinAmount = Convert.ToDouble(r.Item("LoanAmount"))
        If Not CDec(growInterestPartyAge) = prinAmount Then prinAmount = growInterestPartyAge
        lnInt = Convert.ToDouble(r.Item("InterestRate"))
        lnIntType = Convert.ToString(r.Item("InterestType"))
        lnIntPeriod = Convert.ToInt16(r.Item("LoanTenure"))
        If lnIntPeriod = 0 Then lnIntPeriod = 1
        lnIntAmount = 0
        ' PERCENT treats InterestRate as a yearly rate and takes the tenure's share of it.
        ' Example: rate 12, tenure 3 and principal 10000 give 12 / (12/3) = 3, then 10000 × 3 /
        ' 100 = 300.
        If lnIntType.ToUpper = "PERCENT" Then
            lnIntAmount = lnInt / (12 / If(lnIntPeriod <> 0, lnIntPeriod, 1))
            ' The "########0" format rounds to a whole number, and Val turns it back into a
            ' Double.
            lnIntAmount = Format((prinAmount * lnIntAmount) / 100, "########0")
        ElseIf lnIntType.ToUpper = "AMOUNT" Then
            If lnIntPeriod <> 0 Then
                lnIntAmount = Format(lnInt, "########0")
            Else
                lnIntAmount = Format(lnInt / 12, "########0")
            End If
        End If

        asCalculateInterestMonthly = Val(lnIntAmount)
    End Function
    ''' <summary>
    ''' Daily counterpart with the same principal rule, but the yearly rate is split into 365 parts.
    ''' Example: rate 12, tenure 1 and principal 10000 give 12/365 ≈ 0.0329, and 10000 × 0.0329 /
    ''' 100 ≈ 3.29, which formats to 3.
    ''' </summary>
    Public Function asCalculateInterestDaily(r As DataRow) As Double
        On Error Resume Next
        Dim prinAmount As Double = 0, lnInt As Double = 0, lnIntAmount As Double = 0, lnIntType As String = "", lnIntPeriod As Integer = 0
        Dim ignoreJournal As String = IgnoreJournalNo(r.Item("LoanID"))
        Dim growInterestPartyAge As Decimal = New Decimal(AgeOutPartyForWhole(r.Item("pcode"), Format(Now.Date, "dd/MM/yyyy"), lblConStr.Text, ignoreJournal))
        prinAmount = Convert.ToDouble(r.Item("LoanAmount"))
        If Not CDec(growInterestPartyAge) = prinAmount Then
            prinAmount = growInterestPartyAge
        End If
        lnInt = Convert.ToDouble(r.Item("InterestRate"))
        lnIntType = Convert.ToString(r.Item("InterestType"))
        lnIntPeriod = Convert.ToInt16(r.Item("LoanTenure"))
        If lnIntPeriod = 0 Then
            lnIntPeriod = 1
        End If
        lnIntAmount = 0
        If lnIntType.ToUpper = "PERCENT" Then
            lnIntAmount = lnInt / (365 / If(lnIntPeriod <> 0, lnIntPeriod, 1))
            lnIntAmount = Format((prinAmount * lnIntAmount) / 100, "########0")
        ElseIf lnIntType.ToUpper = "AMOUNT" Then
            lnIntAmount = Format(lnInt, "########0")
        End If

        asCalculateInterestDaily = Val(lnIntAmount)
    End Function
    ''' <summary>
    ''' Returns True when the query brings back at least one row, using an adapter opened on the
    ''' given connection string.
    ''' </summary>
    Public Function Available_Data(ByVal Query As String, ByVal connection As String) As Boolean
        Dim dta As OleDbDataAdapter
        Dim dta_tbl As New DataTable
        dta = New OleDbDataAdapter(Query, connection)
        dta.Fill(dta_tbl)
        If dta_tbl.Rows.Count <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes the postings for every unticked row of a loaded raise. ReadLoanInterest ticks all
    ''' rows, so the user unticks the ones to drop. A row whose journal has any paid detail line is
    ''' not touched: the prompt lets the user move on to the next row (Yes) or stop the whole run
    ''' (No).
    ''' </summary>
    Public Sub ModfyJournal(ByVal asCon As OleDbConnection)
        On Error GoTo ModifyFailed
        Dim prevSR As Long = 0, i As Integer = 0
        prevSR = txtSrNo.Text

        Dim Query As String
        Dim prevJournalNo As String = ""
        For Each r As DataGridViewRow In dg.Rows
            If r.Cells(0).Value = True Then
                Continue For
            End If
            Dim journalNo As String = Convert.ToString(r.Cells("journal").Value)
            Query = "SELECT  mno FROM  journaldetail WHERE (mno = ?) AND (NOT (paid = 0))"
            Dim dtPaid As New DataTable
            Using daPaid As New OleDbDataAdapter(Query, asCon.ConnectionString)
                daPaid.SelectCommand.Parameters.AddWithValue("@mno", journalNo)
                daPaid.Fill(dtPaid)
            End Using
            If dtPaid.Rows.Count <> 0 Then
                Dim dia As MsgBoxResult
                dia = MessageBox.Show(" Journal " & r.Cells("journal").Value & " is Alrady Adjusted " & vbCrLf _
                                   & " Do you want to Modfy Next", "Failed", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                If dia = MsgBoxResult.Yes Then
                    Continue For
                Else
                    Exit Sub
                End If
            End If

            ' Unpaid detail lines are deleted first, then the journal header, then the
            ' LoanInterestDetail link for this loan, this srno and this journal.
            Using dgCmdDel As New OleDbCommand()

                dgCmdDel.Connection = asCon
                Query = "delete from journaldetail where mno = ? and paid = 0"
                dgCmdDel.CommandText = Query
                dgCmdDel.CommandType = CommandType.Text
                dgCmdDel.Parameters.Clear()
                dgCmdDel.Parameters.AddWithValue("@mno", journalNo)
                dgCmdDel.ExecuteNonQuery()

                Query = "delete from journal where mno = ? "
                dgCmdDel.CommandText = Query
                dgCmdDel.Parameters.Clear()
                dgCmdDel.Parameters.AddWithValue("@mno", journalNo)
                dgCmdDel.ExecuteNonQuery()

                Query = "delete from LoanInterestDetail where loanID = " & r.Cells(1).Value & " and srno =  " & Val(txtSrNo.Text) & " And JRLNo = ?"
                dgCmdDel.CommandText = Query
                dgCmdDel.Parameters.Clear()
                dgCmdDel.Parameters.AddWithValue("@JRLNo", journalNo)
                dgCmdDel.ExecuteNonQuery()

            End Using

        Next
        Exit Sub
' Any error in the loop lands here, and deletions already executed for earlier rows stay in place.
ModifyFailed:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Posts each ticked grid row as its own two-line journal, records it in LoanInterestDetail
    ''' under the current srno and moves the loan's dues date forward. When at least one row was
    ''' posted, it writes one LoanInterest header for the batch. Errors jump to RaiseFailed, which
    ''' shows the message; statements already run stay applied.
    ''' </summary>
    Public Sub CreateJournal(ByVal asCon As OleDbConnection)
        On Error GoTo RaiseFailed

        Dim prevSR As Long = 0, i As Integer = 0
        ' The srno is captured once so that every detail row and the header share it, even though
        ' txtSrNo is replaced near the end.
        prevSR = txtSrNo.Text

        Dim Query As String, MsgResult As MsgBoxResult
        For Each r As DataGridViewRow In dg.Rows
            If r.Cells(0).Value = False Then
                Continue For
            End If
            Dim asJournalNoNext As Integer
            Dim asJournalNo As TextBox
            asJournalNo = New System.Windows.Forms.TextBox
            ' The next journal number is produced into a throwaway TextBox and then accepted; its
            ' text becomes the number used in every insert below.
            pmsessgballJournal.JK_NewMultiSeriesNo_All(asJournalNo, "", Format(Now, "dd/MM/yyyy"), 0, "journal", "mno", "mdate", False, 0, "1111111", 1)
            pmsessgballJournal.JK_AcceptAll(asJournalNo.Text, "journal", "1111111")
            asJournalNoNext = asJournalNo.Text
            Dim narr As String = "LOAN ID: " & r.Cells(1).Value & ", INTEREST : " & r.Cells(3).Value & ", Final Interest: " & r.Cells(6).Value & ", PERIOD FROM: " _
                        & r.Cells(4).Value & " TO: " & r.Cells(5).Value

            ' CLEARDATE is the period's To date from cell 5, and the narration goes in as a
            ' parameter.
            Query = "INSERT INTO JOURNAL(MNO,MDATE,MOP,NARRATION,NOOFITEM,CLEARDATE,CSNO)VALUES('" & asJournalNoNext & "',#" & Format(Now.Date, "MM\/dd\/yyyy") & "#,'C',?,2,#" & Format(CDate(r.Cells(5).Value), "MM\/dd\/yyyy") & "#," & asJournalNoNext.ToString & ")"
            Using dgCmd As New OleDbCommand()
                dgCmd.Connection = asCon
                dgCmd.CommandText = Query
                dgCmd.CommandType = CommandType.Text
                dgCmd.Parameters.AddWithValue("@NARRATION", narr)
                dgCmd.ExecuteNonQuery()
            End Using

            ' Debit line: the party code kept in cell 2's Tag, for the final interest in cell 6.
            Query = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)VALUES('" & asJournalNoNext.ToString & "',#" & Format(Now.Date, "MM\/dd\/yyyy") & "#,'Dr'," & _
                    Val(r.Cells(2).Tag) & "," & Val(r.Cells(6).Value) & ",0,1)"
            Using dgCmd As New OleDbCommand()
                dgCmd.Connection = asCon
                dgCmd.CommandText = Query
                dgCmd.CommandType = CommandType.Text
                dgCmd.ExecuteNonQuery()
            End Using
            ' Credit line: the interest account in Column5, for the same amount, so the journal
            ' balances.
            Query = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)VALUES('" & asJournalNoNext.ToString & "',#" & Format(Now.Date, "MM\/dd\/yyyy") & "#,'Cr'," & _
                    Val(r.Cells("Column5").Value) & ",0," & Val(r.Cells(6).Value) & ",2)"
            Using dgCmd As New OleDbCommand()
                dgCmd.Connection = asCon
                dgCmd.CommandText = Query
                dgCmd.CommandType = CommandType.Text
                dgCmd.ExecuteNonQuery()
            End Using

            Query = "INSERT INTO LOANINTERESTDETAIL (SRNO,LOANID,CREATEDATE,INTERESTAMOUNT,FINALINTEREST,JRLNo) VALUES(" & prevSR & "," & r.Cells(1).Value.ToString & ",#" & Format(Now.Date, "MM\/dd\/yyyy") & "#," & Val(r.Cells(3).Value.ToString) & "," & Val(r.Cells(6).Value.ToString) & "," & asJournalNoNext.ToString & ")"
            Using dgCmd As New OleDbCommand()
                dgCmd.Connection = asCon
                dgCmd.CommandText = Query
                dgCmd.CommandType = CommandType.Text
                dgCmd.ExecuteNonQuery()
            End Using
            i += 1
            ' Column9 holds the due date as MM/dd/yyyy. When a loan has several period rows, each
            ' pass overwrites the value, so the later grid row sets the final dues date.
            ' dmValidateInterestGenerated later compares this newer date against a search's From
            ' date.
            Query = "update LoanAllotment set InterestDuesDate=#" & r.Cells("Column9").Value.ToString & "# where LoanId=" & r.Cells(1).Value.ToString
            Using dgCmd As New OleDbCommand()
                dgCmd.Connection = asCon
                dgCmd.CommandText = Query
                dgCmd.CommandType = CommandType.Text
                dgCmd.ExecuteNonQuery()
            End Using

        Next

        ' i counts the posted rows; with none, no header, log entry or success message is written.
        If i > 0 Then
            Query = "INSERT INTO LoanInterest(srno,IntDate,FromDate,ToDate,NoOfItems) VALUES (" & prevSR & ",#" & Format(dtpDate.Value, "MM\/dd\/yyyy") & "#,#" & Format(txtFromDate.Value, "MM\/dd\/yyyy") & "#,#" & Format(txtToDate.Value, "MM\/dd\/yyyy") & "#," & i & ")"
            Using dgCmd As New OleDbCommand()
                dgCmd.Connection = asCon
                dgCmd.CommandText = Query
                dgCmd.CommandType = CommandType.Text
                dgCmd.ExecuteNonQuery()
            End Using
            Common.WriteUserlog("Loan Interest Raise Entry", prevSR.ToString, "ACCOUNTS", "", "", "", "", "", Nothing, 1, 0, lblConStr.Text.Trim)
            MsgBox("Interest Created Successfully." & vbCr & "Please See Party's Account Ledger.")
        End If
        If btnRaiseInterest.Text = "&Add Interest To Principal Amount" Then

            txtSrNo.Text = SK_NewMultiIntSNo("srno", "LoanInterest", G_con, "", "")
            CmbLoanType.Focus()
        Else
            txtSrNo.Focus()
        End If
        MsgResult = MsgBox("Print ???" & vbCr & "Are You Sure ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Loan Club")
        If MsgResult = MsgBoxResult.Yes Then
            Common.WindowsPrintingCustomDLL("LOANINTERESTCLUB", Val(txtSrNo.Text), "", 0, 0, 0, "", "", lblConStr.Text.Trim)
        End If
        ' Setting a new srno fires txtSrNo_TextChanged, which runs ReadLoanInterest. With no
        ' LoanInterest row for the new number, the form returns to raise mode.
        txtSrNo.Text = SK_NewMultiIntSNo("srno", "LoanInterest", G_con, "", "")
        Exit Sub
RaiseFailed:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' The button's text, set by ReadLoanInterest, selects the action. "Raise Interest" posts the
    ''' ticked rows. Any other text deletes the unticked rows of the loaded raise and logs an edit
    ''' under the srno captured before ModfyJournal runs.
    ''' </summary>
    Private Sub btnRaiseInterest_Click(sender As System.Object, e As System.EventArgs) Handles btnRaiseInterest.Click
        On Error Resume Next
        If dg.Rows.Count > 0 Then
            If btnRaiseInterest.Text = "Raise Interest" Then
                CreateJournal(asCon)
                dg.Rows.Clear()
            Else
                Dim formNO As String = txtSrNo.Text.Trim

                ModfyJournal(asCon)
                Common.WriteUserlog("Loan Interest Raise Edit", formNO, "ACCOUNTS", "", "", "", "", "", Nothing, 2, 0, lblConStr.Text.Trim)
            End If
        Else
            MsgBox("Please Select Proper Date Range To Generate Interest.")
        End If

    End Sub

    ''' <summary>
    ''' On confirmation, runs the srno check and closes both connections before closing the form.
    ''' AutoValidate is switched off so that control validation does not hold up the close.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        On Error Resume Next
        Dim msg As MsgBoxResult
        msg = MsgBox("Close ???" & vbCr & "Are You Sure ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Loan Interest Raise")
        If msg = MsgBoxResult.Yes Then
            SK_CheckMultiIntSno(txtSrNo, txtSrPrev, "srno", "LoanInterest", "LoanInterest", G_con)
            G_con.Close()
            asCon.Close()
            Me.AutoValidate = Windows.Forms.AutoValidate.Disable
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Panel2 and both create-new labels open loan allotment creation through xmlUtility; any
    ''' exception from it is caught and dropped.
    ''' </summary>
    Private Sub Panel2_Click(sender As System.Object, e As System.EventArgs) Handles Panel2.Click, lblCreateNew.Click, lblCreateNew1.Click

        Try

            Dim xm As New xmlUtility
            xm.pmsOpenCreateLoanAllotment(lblConStr.Text, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ticks or unticks cell 0 in every row, which decides the rows CreateJournal posts and the
    ''' rows ModfyJournal keeps.
    ''' </summary>
    Private Sub cbAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbAll.CheckedChanged
        Dim cond As Boolean = cbAll.Checked


        For Each r As DataGridViewRow In dg.Rows
            r.Cells(0).Value = cond
        Next
    End Sub

    Private Sub lblConStr_Click(sender As System.Object, e As System.EventArgs) Handles lblConStr.Click

    End Sub

    ''' <summary>
    ''' Opens the shared G_con and the form's asCon from lblConStr when they are closed, sets all
    ''' dates to today and proposes the next srno. Setting txtSrNo fires TextChanged, which loads
    ''' that srno or resets the form. Because From equals To here, a search returns daily rows only
    ''' until the dates are changed.
    ''' </summary>
    Private Sub frmLoanInterestRaiser_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        If G_con.State = ConnectionState.Closed Then
            G_con.ConnectionString = lblConStr.Text
            G_con.Open()
        End If
        If asCon.State = ConnectionState.Closed Then
            asCon.ConnectionString = lblConStr.Text.Trim
            asCon.Open()
        End If
        dtpDate.Value = Now.Date
        txtFromDate.Value = Now.Date
        txtToDate.Value = Now.Date
        txtSrNo.Text = Val(asNewNumber("LoanInterest", "srno", "LoanInterest", asCon))
        CmbLoanType.SelectedIndex = 0
        CmbLoanType.SelectedIndex = 0


    End Sub

    Private Sub dg_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg.CellContentClick

    End Sub

    ''' <summary>
    ''' Every change of the srno reloads, and ReadLoanInterest decides between showing a saved raise
    ''' and preparing a new one.
    ''' </summary>
    Private Sub txtSrNo_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSrNo.TextChanged
        On Error Resume Next

        SK_CheckMultiIntSno(txtSrNo, txtSrPrev, "srno", "LoanInterest", "LoanInterest", G_con)
        SK_SavemultiIntSno(txtSrNo, "srno", "LoanInterest", G_con)
        ReadLoanInterest()
    End Sub

    Private Sub frmLoanInterestRaiser_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub

    Private Sub Label2_Click(sender As System.Object, e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub txtSrPrev_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSrPrev.TextChanged
    End Sub
    ''' <summary>
    ''' Loads a saved raise by srno. When a LoanInterest header exists, its dates go back into the
    ''' pickers and each detail row is shown ticked with its journal number. Find is then disabled
    ''' and the form switches to modify mode, showing the journal column and hiding the due-date
    ''' column. Otherwise the grid is emptied and the form returns to raise mode.
    ''' </summary>
    Sub ReadLoanInterest()
        On Error Resume Next
        Dim str As String = String.Empty
        Dim dtLoanInterest As New DataTable
        Dim dgSource As New DataTable
        dg.DataSource = Nothing
        dg.Rows.Clear()
        lblMsg.Text = ""
        Dim daLoanInterest As OleDbDataAdapter
        str = "select srno,FromDate,ToDate,NoofItems from LoanInterest where srno = " & Val(txtSrNo.Text)
        daLoanInterest = New OleDbDataAdapter(str, asCon)
        daLoanInterest.Fill(dtLoanInterest)
        If dtLoanInterest.Rows.Count > 0 Then
            txtFromDate.Value = dtLoanInterest.Rows(0).Item("FromDate")
            txtToDate.Value = dtLoanInterest.Rows(0).Item("ToDate")

            str = "select A.srno,A.LoanID,A.CreateDate,A.LoanAmount,A.PrincipalAmount,A.InterestAmount,A.FinalInterest,A.Remarks,A.JRLNo,C.pname,c.pcode from  ((LoanInterestDetail as A left join LoanAllotment as B on A.loanId = B.loanId) left join party as C on B.pcode = C.pcode) where A.srno = " & Val(txtSrNo.Text)
            daLoanInterest = New OleDbDataAdapter(str, asCon)
            daLoanInterest.Fill(dgSource)
            If dgSource.Rows.Count > 0 Then
                For Each r As DataRow In dgSource.Rows
                    dg.Rows.Add()
                    Dim index As Int16 = 0
                    index = CShort(dg.Rows.Count - 1)
                    dg.Rows.Item(index).Cells(0).Value = True
                    dg.Rows.Item(index).Cells(1).Value = r.Item("LoanID")
                    dg.Rows.Item(index).Cells(2).Value = r.Item("pname")
                    dg.Rows.Item(index).Cells(2).Tag = r.Item("pcode").ToString
                    ' Both interest cells show FinalInterest, and the period cells repeat the
                    ' header's dates on every row.
                    dg.Rows.Item(index).Cells(3).Value = Format(Val(r.Item("FinalInterest")), "########0.00")
                    dg.Rows.Item(index).Cells(4).Value = Format(dtLoanInterest.Rows(0).Item("FromDate"), "dd/MM/yyyy")
                    dg.Rows.Item(index).Cells(5).Value = Format(dtLoanInterest.Rows(0).Item("ToDate"), "dd/MM/yyyy")
                    dg.Rows.Item(index).Cells(6).Value = Format(Val(r.Item("FinalInterest")), "########0.00")
                    dg.Rows.Item(index).Cells("journal").Value = r.Item("JRLNo").ToString
                    ' Overwritten on each pass, so the label ends up showing the last row's
                    ' InterestAmount.
                    lblMsg.Text = Format(Val(r.Item("InterestAmount")), "#######0.00")
                Next
            End If
            btnFind.Enabled = False
            btnRaiseInterest.Text = "Modfy Interest"
            lblBanner.Visible = False
            dg.Columns("Column9").Visible = False
            dg.Columns("journal").Visible = True

        Else
            btnRaiseInterest.Enabled = True
            btnFind.Enabled = True
            dg.Rows.Clear()
            btnRaiseInterest.Text = "Raise Interest"
            lblBanner.Visible = True
            dg.Columns("Column9").Visible = True
            dg.Columns("journal").Visible = False
        End If

    End Sub
    Private Sub txtSrNo_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSrNo.KeyUp
        On Error Resume Next
        Dim keycode As Short = e.KeyCode
        JK_PrevMultiIntSno(keycode, txtSrNo, "srno", "srno", "LoanInterest", G_con, Date.MinValue, "", 0)

    End Sub

    Private Sub txtSrNo_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtSrNo.KeyPress
        On Error Resume Next
        KeyValidate(e)
    End Sub

    ''' <summary>
    ''' Closes both connections however the form is closed; Resume Next skips a close that fails.
    ''' </summary>
    Private Sub frmLoanInterestRaiser_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next
        G_con.Close()
        asCon.Close()

    End Sub

    ''' <summary>
    ''' F2 opens a selection list of all saved raises ordered by srno, with txtSrNo passed as the
    ''' target control.
    ''' </summary>
    Private Sub txtSrNo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSrNo.KeyDown
        If e.KeyCode = Keys.F2 Then
            Dim Query As String = String.Empty
            Dim selectionsize As String = String.Empty
            Sk_FrmSelection = New Sk_FrmSelectionJK
            selectionsize = "400,1200,1200,600"
            Query = "select srno,FromDate,ToDate,NoofItems from LoanInterest order by srno"
            Sk_Selectionwindow(txtSrNo, Query, "Generate Interest List", G_con, txtSrNo, Nothing, selectionsize)
        End If
    End Sub

    Private Sub txtSrNo_Layout(sender As Object, e As LayoutEventArgs) Handles txtSrNo.Layout

    End Sub
End Class
End Namespace

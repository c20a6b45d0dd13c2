Imports pmsCommonNet4

''' <summary>
''' Each test opens a form through the host entry points against its own TestDb. A Dialogs scope
''' answers the boxes and windows the form raises, and the test then checks the database rows.
''' </summary>
Public Class LoanTests
    ' L1: a loan whose party is picked in the selection window is refused without a salesman,
    ' then saved with its two journals; read back by id on a new form it keeps its accounts,
    ' accepted again it keeps them, and it is deleted with its journals.
    <Fact>
    Public Sub CreateLoanSavesLoanAndJournals()
        Using db As New TestDb()
            ' This test adds its own parties without a company row. Codes 41 and 42 are the bank
            ' choices, and 22 is the interest account picked in place of 21.
            db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (11, 'RAMESH', 1), (21, 'LOAN INTEREST', 15), (22, 'LATE FEES', 15), (31, 'AGENT', 30), (41, 'SBI', 17), (42, 'HDFC', 17)")
            Call New xmlUtility().pmsOpenCreateLoanAllotment(db.ConStr)
            ' The opener returns with the form still open, so it is found in OpenForms. Single
            ' throws if an earlier form was left open, which is why every test closes its form in
            ' Finally.
            Dim f As frmCreateLoan = Application.OpenForms.OfType(Of frmCreateLoan)().Single()
            Try
                ' With LoanAllotment empty, the new form offers id 1.
                Assert.Equal("1", f.TxtLoanId.Text)
                ' Picking the party by name also fills its code into TextBox1.
                PickIn(f.TxtPartyName, "RAMESH")
                Assert.Equal("11", f.TextBox1.Text)
                f.TxtLoanAmt.Text = "10000"
                f.TxtLoanTenure.Text = "1"
                f.TxtPercentPerYrOrAmt.Text = "12"
                f.rbBank.Checked = True
                f.cmbBankName.SelectedValue = 42L
                f.cmbInterestAC.SelectedValue = 22L
                Using d As New Dialogs(DialogResult.OK)
                    f.BtnAccept.PerformClick()
                    Assert.Contains(d.Seen, Function(s) s.EndsWith("Please Select The Sales Man ???"))
                End Using
                Assert.Equal(0, db.Table("SELECT * FROM LoanAllotment").Rows.Count)
                ' The salesman field opens its selection window on a double click, not on Enter.
                PickIn(f.TxtSalesMan, "AGENT", "OnDoubleClick")
                Using New Dialogs(DialogResult.OK)
                    f.BtnAccept.PerformClick()
                End Using
                Dim loan As DataTable = db.Table("SELECT * FROM LoanAllotment")
                Assert.Equal(1, loan.Rows.Count)
                Assert.Equal(10000.0, CDbl(loan.Rows(0)("LoanAmount")))
                Dim jrl() As String = Split(CStr(loan.Rows(0)("JRLNo")), ",")
                Assert.Equal(2, jrl.Length)
                Assert.True(Val(jrl(0)) > 0 AndAlso Val(jrl(1)) > Val(jrl(0)), "journal numbers " & String.Join(",", jrl))
                Assert.Equal(4, db.Table("SELECT * FROM JOURNALDETAIL WHERE MNO IN (?, ?)", jrl(0), jrl(1)).Rows.Count)
                ' After a save, the form moves on to the next free id.
                Assert.Equal("2", f.TxtLoanId.Text)
            Finally
                f.Close()
                f.Dispose()
            End Try
            ' A new form makes the read-back come from the database rather than from the first
            ' form's fields.
            Call New xmlUtility().pmsOpenCreateLoanAllotment(db.ConStr)
            f = Application.OpenForms.OfType(Of frmCreateLoan)().Single()
            Try
                ' Typing an id loads that loan into the form.
                f.TxtLoanId.Text = "1"
                Assert.Equal("RAMESH", f.TxtPartyName.Text)
                Assert.Equal({42L, 22L}, {CLng(f.cmbBankName.SelectedValue), CLng(f.cmbInterestAC.SelectedValue)})
                ' Accepting an existing loan rewrites it. The second journal must then credit bank
                ' 42 with the full 10000.
                Using New Dialogs(DialogResult.OK)
                    f.BtnAccept.PerformClick()
                End Using
                Dim loan As DataTable = db.Table("SELECT BankAc, InterestAc, JRLNo FROM LoanAllotment")
                Assert.Equal({42.0, 22.0}, {CDbl(loan.Rows(0)("BankAc")), CDbl(loan.Rows(0)("InterestAc"))})
                Dim jrl() As String = Split(CStr(loan.Rows(0)("JRLNo")), ",")
                Assert.Equal(10000.0, CDbl(db.Table("SELECT CRAMOUNT FROM JOURNALDETAIL WHERE MNO = ? AND PCODE = 42", jrl(1)).Rows(0)(0)))
                f.TxtLoanId.Text = "1"
                ' The delete confirmation is answered Yes. The loan row goes, along with the
                ' detail lines of both of its journals.
                Using New Dialogs(DialogResult.Yes)
                    f.btnDetele.PerformClick()
                End Using
                Assert.Equal(0, db.Table("SELECT * FROM LoanAllotment").Rows.Count)
                Assert.Equal(0, db.Table("SELECT * FROM JOURNALDETAIL WHERE MNO IN (?, ?)", jrl(0), jrl(1)).Rows.Count)
            Finally
                f.Close()
                f.Dispose()
            End Try
        End Using
    End Sub

    ' A field's selection window, opened by Enter (or the event given), answered by Enter on the
    ' row of that name.
    Private Shared Sub PickIn(ByVal field As TextBox, ByVal name As String, Optional ByVal onEvent As String = "OnKeyPress")
        ' The handler acts only on the selection window. It searches rows 1 to Rows-1 for the one
        ' whose first column equals the name and presses Enter on it. First throws if no row has
        ' that name.
        Using New Dialogs(DialogResult.OK, Function(d)
                                               Dim grid = TryCast(d, Sk_FrmSelectionJK)?.MSHFlexGrid1
                                               If grid Is Nothing Then Return False
                                               grid.Row = Enumerable.Range(1, grid.Rows - 1).First(Function(r) grid.get_TextMatrix(r, 0) = name)
                                               WebOrderTests.Raise(grid, "OnKeyPress", New KeyPressEventArgs(Chr(13)))
                                               Return True
                                           End Function)
            ' By default Enter is raised as a key press on the field. Any other event, such as
            ' OnDoubleClick, gets empty event arguments.
            WebOrderTests.Raise(field, onEvent, If(onEvent = "OnKeyPress", New KeyPressEventArgs(Chr(13)), EventArgs.Empty))
        End Using
    End Sub

    ' L2: interest generated for a range over two monthly loans and a daily one, raised as one
    ' journal per loan period with LoanInterest/LoanInterestDetail, dues dates moved, then
    ' reloaded by its number and modified (an unticked period loses its journal).
    <Fact>
    Public Sub GenerateAndRaiseInterest()
        Using db As New TestDb()
            AddCompanyAndParties(db)
            ' Loans 1 and 2 are the monthly ones with a one-month tenure. Loan 3 is the daily one
            ' with a 30-day tenure. All three are due on 1 January.
            AddLoan(db, 1, 11, 2, 1, "Percent", 12, 10000, #1/1/2026#)
            AddLoan(db, 2, 12, 2, 1, "Amount", 250, 20000, #1/1/2026#)
            AddLoan(db, 3, 13, 1, 30, "Percent", 12, 10000, #1/1/2026#)
            Dim f As frmLoanInterestRaiser = RaiserFinds(#1/1/2026#, #4/1/2026#, db)
            Try
                ' Column 1 holds the loan id and column 6 the interest of that period.
                Dim rows = f.dg.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value) & ":" & CStr(r.Cells(6).Value)).ToList()
                ' Loan 1 is 12% a year on 10000, giving 100 a month over three months. Loan 2 is a
                ' fixed 250 a period. Loan 3 gets four rows of 99.
                Assert.Equal({"1:100.00", "1:100.00", "1:100.00", "2:250.00", "2:250.00", "2:250.00", "3:99.00", "3:99.00", "3:99.00", "3:99.00"}, rows)
                For Each r As DataGridViewRow In f.dg.Rows
                    r.Cells(0).Value = True
                Next
                ' Yes/no questions asked while raising are answered No.
                Using New Dialogs(DialogResult.No)
                    f.btnRaiseInterest.PerformClick()
                End Using
                ' One LoanInterest header with ten items is written, and each detail row gets its
                ' own journal.
                Assert.Equal(10, db.Table("SELECT * FROM LoanInterestDetail WHERE srno = 1").Rows.Count)
                Assert.Equal(1, db.Table("SELECT * FROM LoanInterest WHERE srno = 1 AND NoOfItems = 10").Rows.Count)
                Assert.Equal(10, db.Table("SELECT DISTINCT JRLNo FROM LoanInterestDetail").Rows.Count)
                ' Worked total: 3 × 100 + 3 × 250 + 4 × 99 = 1446.
                Assert.Equal(1446.0, CDbl(db.Table("SELECT SUM(DRAMOUNT) AS s FROM JOURNALDETAIL WHERE ACCTYPE = 'Dr' AND MNO IN (SELECT JRLNo FROM LoanInterestDetail)").Rows(0)("s")))
                ' Loan 1's dues date moves from 1 January to 1 April, past its three monthly
                ' periods.
                Assert.Equal(#4/1/2026#, CDate(db.Table("SELECT InterestDuesDate FROM LoanAllotment WHERE LoanID = 1").Rows(0)(0)))
                ' Typing the batch number reloads its ten rows and puts the button in modify mode,
                ' with the caption exactly as the form shows it.
                f.txtSrNo.Text = "1"
                Assert.Equal(10, f.dg.Rows.Count)
                Assert.Equal("Modfy Interest", f.btnRaiseInterest.Text)
                Dim dropped As String = CStr(f.dg.Rows(0).Cells("journal").Value)
                f.dg.Rows(0).Cells(0).Value = False
                Using New Dialogs(DialogResult.No)
                    f.btnRaiseInterest.PerformClick()
                End Using
                Assert.Equal(9, db.Table("SELECT * FROM LoanInterestDetail WHERE srno = 1").Rows.Count)
                Assert.Equal(0, db.Table("SELECT * FROM JOURNALDETAIL WHERE MNO = ?", dropped).Rows.Count)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' A daily loan without a tenure gets a period a day from the start of the range, also after
    ' another daily loan.
    <Fact>
    Public Sub DailyLoanWithoutTenureAfterAnother()
        Using db As New TestDb()
            AddCompanyAndParties(db)
            ' Loan 1 is daily with a 30-day tenure from 1 January. Loan 2 is daily with tenure 0
            ' from 2 January.
            AddLoan(db, 1, 11, 1, 30, "Percent", 12, 10000, #1/1/2026#)
            AddLoan(db, 2, 12, 1, 0, "Amount", 10, 10000, #1/2/2026#)
            Dim f As frmLoanInterestRaiser = RaiserFinds(#1/1/2026#, #1/4/2026#, db)
            Try
                ' Over 1 to 4 January, loan 1 gives one row and loan 2 gives four.
                Assert.Equal({"1", "2", "2", "2", "2"}, f.dg.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' The interest raiser, opened as the host does, listing the CC loans' periods of a range.
    Private Shared Function RaiserFinds(ByVal fromDate As Date, ByVal toDate As Date, ByVal db As TestDb) As frmLoanInterestRaiser
        Call New xmlUtility().pmsOpenLoanInterestRaiser(db.ConStr)
        Dim f As frmLoanInterestRaiser = Application.OpenForms.OfType(Of frmLoanInterestRaiser)().Single()
        ' "CC Loan" matches the LoanType that AddLoan writes. Find fills dg for the range, and the
        ' caller must close the returned form.
        f.CmbLoanType.Text = "CC Loan"
        f.txtFromDate.Value = fromDate
        f.txtToDate.Value = toDate
        f.btnFind.PerformClick()
        Return f
    End Function

    ' L3: a party's unpaid interest journal is posted to principal as one journal and a
    ' LoanInterestClub batch, which reloads by its number; only the party's own line is paid.
    <Fact>
    Public Sub AddInterestToPrincipal()
        Using db As New TestDb()
            AddCompanyAndParties(db)
            AddLoan(db, 1, 11, 2, 1, "Percent", 12, 10000, #1/1/2026#)
            ' Journal 950 has party 11's debit of 100, the interest credit, and party 12's debit
            ' of 40, all unpaid.
            db.Exec("INSERT INTO JOURNALDETAIL (MNO, MDATE, ACCTYPE, PCODE, DRAMOUNT, CRAMOUNT, MNO2, PAID) VALUES ('950', ?, 'Dr', 11, 100, 0, 1, 0)", #2/1/2026#)
            db.Exec("INSERT INTO JOURNALDETAIL (MNO, MDATE, ACCTYPE, PCODE, DRAMOUNT, CRAMOUNT, MNO2, PAID) VALUES ('950', ?, 'Cr', 21, 0, 100, 2, 0)", #2/1/2026#)
            db.Exec("INSERT INTO JOURNALDETAIL (MNO, MDATE, ACCTYPE, PCODE, DRAMOUNT, CRAMOUNT, MNO2, PAID) VALUES ('950', ?, 'Dr', 12, 40, 0, 3, 0)", #2/1/2026#)
            db.Exec("INSERT INTO JOURNAL (MNO, MDATE, NARRATION) VALUES ('950', ?, 'INTEREST')", #2/1/2026#)
            Call New xmlUtility().pmsLoanClub(db.ConStr)
            Dim f As frmLoanClub = Application.OpenForms.OfType(Of frmLoanClub)().Single()
            Try
                PickIn(f.TxtPartyName, "RAMESH")
                Assert.Equal("11", f.txtPcode.Text)
                ' The interest search for party 11 finds only its own 100 line, not party 12's 40.
                f.rbinterest.Checked = True
                f.btnfind.PerformClick()
                Assert.Equal(1, f.dg.Rows.Count)
                Assert.Equal("100.00", CStr(f.dg.Rows(0).Cells("Column1").Value))
                ' Column7 is the tick that selects the row for posting.
                f.dg.Rows(0).Cells("Column7").Value = True
                Using New Dialogs(DialogResult.No)
                    f.btnClunLoan.PerformClick()
                End Using
                ' Only party 11's line becomes paid with 100. The interest line and party 12's
                ' line stay at 0.
                Assert.Equal({"11 100", "21 0", "12 0"}, TestDb.Lines(db.Table("SELECT PCODE, paid FROM JOURNALDETAIL WHERE MNO = '950' ORDER BY MNO2")))
                Assert.Equal(1, db.Table("SELECT * FROM LoanInterestClub WHERE srno = 1 AND NoOfItems = 1 AND ClubFrom = 1").Rows.Count)
                ' Leaving out the interest journal 950 and loan 1's journal 901 leaves only the
                ' new journal's two lines. In MNO2 order, the second is the 100 debit to party 11.
                Dim club As DataTable = db.Table("SELECT MNO, ACCTYPE, PCODE, DRAMOUNT, CRAMOUNT FROM JOURNALDETAIL WHERE MNO NOT IN ('950', '901') ORDER BY MNO2")
                Assert.Equal(2, club.Rows.Count)
                Assert.Equal(100.0, CDbl(club.Rows(1)("DRAMOUNT")))
                Assert.Equal(11L, CLng(club.Rows(1)("PCODE")))
                ' Typing the batch number reloads it, showing journal 950 in column 1.
                f.txtSrNo.Text = "1"
                Assert.Equal(1, f.dg.Rows.Count)
                Assert.Equal("950", CStr(f.dg(1, 0).Value))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' L4: overdue interest added to principal draws a penalty (Rs 2 a day after 5 grace days);
    ' Accept posts its journal and Penalty/PenaltyDetail (its dates as dates), which reload by
    ' number and Delete removes with the journal.
    <Fact>
    Public Sub PenaltyOnOverdueInterest()
        Using db As New TestDb()
            AddCompanyAndParties(db)
            AddLoan(db, 1, 11, 2, 1, "Percent", 12, 10000, #1/5/2026#)
            db.Exec("UPDATE LoanAllotment SET PenaltyDay = 5, FineCalcType = 2, FineCalcOn = 1, FinePerAmt = 2 WHERE LoanID = 1")
            ' The interest batch of 1 March, with its journal 950 and a dues row of 100 on 950, is
            ' the overdue interest the penalty is worked from.
            db.Exec("INSERT INTO LoanInterest (srno, IntDate, FromDate, ToDate, NoOfItems) VALUES (1, ?, ?, ?, 1)", #3/1/2026#, #2/1/2026#, #3/1/2026#)
            db.Exec("INSERT INTO LoanInterestDetail (srno, LoanID, CreateDate, InterestAmount, FinalInterest, JRLNo) VALUES (1, 1, ?, 100, 100, '950')", #3/1/2026#)
            db.Exec("INSERT INTO JOURNALDETAIL (MNO, MDATE, ACCTYPE, PCODE, DRAMOUNT, CRAMOUNT, MNO2) VALUES ('950', ?, 'Cr', 21, 0, 100, 2)", #3/1/2026#)
            db.Exec("INSERT INTO LoanInterestClubDetail (srno, JRLNo, DuesAmt) VALUES (1, '950', 100)")
            Call New xmlUtility().pmsOpenLoanPanaltity(db.ConStr)
            Dim f As frmLoanPenalty = Application.OpenForms.OfType(Of frmLoanPenalty)().Single()
            Try
                PickIn(f.TxtPartyName, "RAMESH")
                Assert.Equal("Amt/Day", f.lblamountday.Text)
                ' The penalty date is typed as dd/MM/yyyy.
                f.txtpenaltydate.Text = "20/03/2026"
                f.btnok.PerformClick()
                Assert.Equal(1, f.dg.Rows.Count)
                ' 1 March + 5 days = 6 March; to 20 March inclusive is 15 days at Rs 2.
                Assert.Equal(30.0, CDbl(f.dg.Rows(0).Cells("Column5").Value))
                f.dg.Rows(0).Cells(0).Value = True
                Using New Dialogs(DialogResult.Yes)
                    f.btnaccept.PerformClick()
                End Using
                Dim pen As DataTable = db.Table("SELECT * FROM Penalty")
                Assert.Equal(1, pen.Rows.Count)
                Assert.Equal(30.0, CDbl(pen.Rows(0)("TotalAmount")))
                ' The row's fields are joined by spaces. Both dates are loan 1's 5 January date,
                ' stored as dates.
                Assert.Equal({"30 05-01-2026 00:00:00 05-01-2026 00:00:00"}, TestDb.Lines(db.Table("SELECT PenaltyAmount, DueDate, LoanDate FROM PenaltyDetail WHERE Sno = 1")))
                ' The penalty journal debits party 11 with the 30.
                Assert.Equal(30.0, CDbl(db.Table("SELECT DRAMOUNT FROM JOURNALDETAIL WHERE MNO = ? AND PCODE = 11", CStr(pen.Rows(0)("JRLNo"))).Rows(0)(0)))
                ' Typing the penalty number reloads its party and total.
                f.TxtSno.Text = "1"
                Assert.Equal("RAMESH", f.TxtPartyName.Text)
                Assert.Equal(30.0, Val(f.txttotalpenaltyamt.Text))
                Using New Dialogs(DialogResult.Yes)
                    ' Delete, answered Yes, must also remove the detail rows and the penalty
                    ' journal.
                    f.btndelete.PerformClick()
                End Using
                Assert.Equal(0, db.Table("SELECT * FROM Penalty").Rows.Count)
                Assert.Equal(0, db.Table("SELECT * FROM PenaltyDetail").Rows.Count)
                Assert.Equal(0, db.Table("SELECT * FROM JOURNALDETAIL WHERE MNO = ?", CStr(pen.Rows(0)("JRLNo"))).Rows.Count)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' L5: a loan found by id is closed with its remarks (LoanCloser row) and printed; the interest
    ' raiser no longer lists it.
    <Fact>
    Public Sub CloseLoan()
        Using db As New TestDb()
            AddCompanyAndParties(db)
            AddLoan(db, 1, 11, 2, 1, "Percent", 12, 10000, #1/1/2026#)
            AddLoan(db, 2, 12, 2, 1, "Percent", 12, 20000, #1/1/2026#)
            Call New xmlUtility().pmsOpenLoanCloser(db.ConStr)
            Dim f As frmLoanCloser = Application.OpenForms.OfType(Of frmLoanCloser)().Single()
            Try
                f.txtloanidcloser.Text = "1"
                f.btnFind.PerformClick()
                Assert.Equal("RAMESH", f.LblPartyName.Text)
                Assert.Equal("10000.00", f.lblloanamout.Text)
                f.txtdocumentRelatedRemarks.Text = "PAPERS RETURNED"
                f.DateTimePicker1.Value = #6/30/2026#
                ' The print output is checked through this log. Deleting it first makes WaitForLog
                ' see only this closing's print line.
                Dim printLog As String = IO.Path.Combine(Application.StartupPath, "PmsPrtwnNet4v2.log")
                IO.File.Delete(printLog)
                Using New Dialogs(DialogResult.Yes)
                    f.btncloseLoan.PerformClick()
                End Using
                Dim closed As DataTable = db.Table("SELECT * FROM LoanCloser")
                Assert.Equal(1, closed.Rows.Count)
                Assert.Equal("PAPERS RETURNED", CStr(closed.Rows(0)("DocumentRemarks")))
                Assert.Equal(#6/30/2026#, CDate(closed.Rows(0)("CloseDate")))
                Assert.StartsWith("FORM_PREVIEW@LOANCLOSER@|PMS||PMS|1|PMS|", ProgramsTests.WaitForLog(printLog))
            Finally
                f.Close()
            End Try
            ' The range covers the loans' first month. Distinct folds the rows of one loan, so
            ' only the open loan 2 is left.
            Dim raiser As frmLoanInterestRaiser = RaiserFinds(#1/1/2026#, #2/1/2026#, db)
            Try
                Assert.Equal({"2"}, raiser.dg.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)).Distinct())
            Finally
                raiser.Close()
            End Try
        End Using
    End Sub

    ' L6: the ADODB opener, handed an open connection, runs the loan form as the string opener does.
    <Fact>
    Public Sub AdodbOpenerCreatesLoan()
        Using db As New TestDb()
            AddCompanyAndParties(db)
            ' This connection is opened by the test and handed to the opener in place of a
            ' connection string.
            Dim con As New ADODB.Connection()
            con.Open(db.ConStr)
            Call New xmlUtility().PmsGenerateLoan(con)
            Dim f As frmCreateLoan = Application.OpenForms.OfType(Of frmCreateLoan)().Single()
            Try
                PickIn(f.TxtPartyName, "SURESH")
                ' The salesman is picked because Accept refuses a loan without one, as in L1.
                PickIn(f.TxtSalesMan, "AGENT", "OnDoubleClick")
                f.TxtLoanAmt.Text = "5000"
                Using New Dialogs(DialogResult.OK)
                    f.BtnAccept.PerformClick()
                End Using
                Dim loan As DataTable = db.Table("SELECT LoanAmount, JRLNo FROM LoanAllotment WHERE LoanID = 1 AND pcode = 12")
                Assert.Equal(5000.0, CDbl(loan.Rows(0)("LoanAmount")))
                ' Both numbers in JRLNo are used, and the two journals must have four lines
                ' between them.
                Assert.Equal(4, db.Table("SELECT * FROM JOURNALDETAIL WHERE MNO IN (?, ?) AND MNO <> ''", Split(CStr(loan.Rows(0)("JRLNo")), ",")(0), Split(CStr(loan.Rows(0)("JRLNo")), ",")(1)).Rows.Count)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' L7: a register asks the date range and the parties, fills temp1 with the loans of the
    ' ticked parties in that range (a party without address, phone or salesman gets blanks) and
    ' returns the range; a cancelled date dialog returns Nothing.
    <Fact>
    Public Sub LoanRegisterFillsTemp1()
        Using db As New TestDb()
            AddCompanyAndParties(db)
            ' Only party 11 gets an address and a phone, so parties 12 and 13 have blanks.
            db.Exec("UPDATE party SET address1 = 'MG ROAD', phone1 = '98450' WHERE pcode = 11")
            AddLoan(db, 1, 11, 2, 1, "Percent", 12, 10000, #2/1/2026#)
            AddLoan(db, 2, 12, 2, 1, "Percent", 12, 20000, #2/1/2026#)
            ' Loan 3 is dated February 2025, outside the 2026 range. Loan 4 belongs to party 13,
            ' who is not ticked. Both are left out of temp1.
            AddLoan(db, 3, 11, 2, 1, "Percent", 12, 30000, #2/1/2025#)
            AddLoan(db, 4, 13, 2, 1, "Percent", 12, 40000, #2/1/2026#)
            ' Loan 2 has no salesman, so its salesman field is blank along with its address and
            ' phone.
            db.Exec("UPDATE LoanAllotment SET SalesManNo = 0 WHERE LoanID = 2")
            Dim result As Object
            ' The date dialog gets all of 2026, and parties 11 and 12 are ticked in the picker.
            Using New Dialogs(DialogResult.OK, Function(d) PickRange(d, "11", "12"))
                result = New PmsCommonNetReport().pmsLoanAllotmentRegister(db.ConStr)
            End Using
            Assert.Equal({"1 RAMESH MG ROAD 98450 AGENT 10000", "2 SURESH    20000"}, TestDb.Lines(db.Table("SELECT dinteger, dstring, dstring1, dstring2, dstring3, ddouble FROM temp1 ORDER BY dinteger")))
            Assert.Equal(#2/1/2026#, CDate(db.Table("SELECT ddate1 FROM temp1").Rows(0)(0)))
            ' The result is indexed by "1" to get the range start, 1 January 2026.
            Assert.Equal(#1/1/2026#, CDate(result("1")))
            ' Cancelling the date dialog makes the register return Nothing.
            Using New Dialogs(DialogResult.Cancel, Function(d) TypeOf d Is SK_FrmDateDialog AndAlso Click(CType(d, SK_FrmDateDialog).BtnCancel))
                Assert.Null(New PmsCommonNetReport().pmsLoanAllotmentRegister(db.ConStr))
            End Using
            ' The other five registers, each on its own rows of the year.
            db.Exec("INSERT INTO LoanInterest (srno, IntDate, FromDate, ToDate, NoOfItems) VALUES (1, ?, ?, ?, 1)", #3/1/2026#, #2/1/2026#, #3/1/2026#)
            ' One interest, club, penalty-source and closing row is seeded so that each of the
            ' five registers finds exactly one row for party 11.
            db.Exec("INSERT INTO LoanInterestDetail (srno, LoanID, InterestAmount, FinalInterest, JRLNo) VALUES (1, 1, 100, 100, '950')")
            db.Exec("INSERT INTO LoanInterestClub (srno, clubDate, NoOfItems, ClubFrom) VALUES (1, ?, 1, 1)", #3/5/2026#)
            db.Exec("INSERT INTO LoanInterestClubDetail (srno, LoanID, Interest, FinalInterest, JRLNo) VALUES (1, 1, 100, 100, 950)")
            db.Exec("INSERT INTO LoanCloser (CloseID, DocumentRemarks, Remarks, CloseDate) VALUES (1, 'RETURNED', '', ?)", #6/30/2026#)
            Dim report As New PmsCommonNetReport()
            For Each register As Func(Of String, Object) In New Func(Of String, Object)() {AddressOf report.pmsLoanInterestGenerateRegister, AddressOf report.pmsLoanaDDInterestToPrincipalRegister, AddressOf report.pmsLoanPenalty, AddressOf report.pmsLoanCloseRegister, AddressOf report.pmsLoanProfitReport}
                ' temp1 is emptied before each register so the count covers that register alone.
                db.Exec("DELETE FROM temp1")
                Using New Dialogs(DialogResult.OK, Function(d) PickRange(d, "11"))
                    Assert.NotNull(register(db.ConStr))
                End Using
                Assert.Equal(1L, CLng(db.Table("SELECT COUNT(*) FROM temp1").Rows(0)(0)))
            Next
            ' A closed loan without document remarks or loan type, after one with them.
            db.Exec("UPDATE LoanAllotment SET LoanType = NULL WHERE LoanID = 3")
            ' CloseID 3 has no remarks, and loan 3 now has no type. Their fields must come out as
            ' empty strings.
            db.Exec("INSERT INTO LoanCloser (CloseID, CloseDate) VALUES (3, ?)", #7/1/2026#)
            For Each register As Func(Of String, Object) In New Func(Of String, Object)() {AddressOf report.pmsLoanPenalty, AddressOf report.pmsLoanCloseRegister}
                Using New Dialogs(DialogResult.OK, Function(d) PickRange(d, "11"))
                    register(db.ConStr)
                End Using
                ' temp1 is not cleared in this loop, so two rows after each register means each
                ' register replaces the rows left before it.
                Assert.Equal({"1 CC Loan RETURNED", "3  "}, TestDb.Lines(db.Table("SELECT dinteger, dstring, dstring2 FROM temp1 ORDER BY dinteger")))
            Next
        End Using
    End Sub

    ' Answers the date dialog with 2026 and ticks the parties with these codes in the picker.
    Private Shared Function PickRange(ByVal d As Form, ByVal ParamArray codes As String()) As Boolean
        If TypeOf d Is SK_FrmDateDialog Then
            Dim dd As SK_FrmDateDialog = CType(d, SK_FrmDateDialog)
            ' The masked boxes take dd/MM/yyyy text.
            dd.MaskedTextBox1.Text = "01/01/2026"
            dd.MaskedTextBox2.Text = "31/12/2026"
            Return Click(dd.BtnOk)
        ElseIf TypeOf d Is pmsCommonNet4.Criteria.SK_FrmCusparty Then
            Dim p As pmsCommonNet4.Criteria.SK_FrmCusparty = CType(d, pmsCommonNet4.Criteria.SK_FrmCusparty)
            ' Row 0 is the header, and column 3 holds the party code.
            For r As Integer = 1 To p.MSHFlexGrid1.Rows - 1
                If codes.Contains(p.MSHFlexGrid1.get_TextMatrix(r, 3)) Then
                    p.MSHFlexGrid1.Row = r
                    ' Each matching row is made current and ticked through the picker's own
                    ' multi-selection routine.
                    Sk_ModCusparty.SK_CuspartyMultiSelection(p, 32, p.MSHFlexGrid1, 0)
                End If
            Next
            Return Click(p.BtnOk)
        End If
        ' Any other form gets False.
        Return False
    End Function

    Private Shared Function Click(ByVal b As Button) As Boolean
        b.PerformClick()
        Return True
    End Function

    ' The penalty rules: percent a year on the interest or on principal plus interest, an amount a
    ' day, a lump sum.
    <Fact>
    Public Sub PenaltyCalculationTypes()
        ' The form is built but never shown. Only its labels and CalculatePenalty are used, with
        ' 10000 as the interest, 50000 as the principal and 30 as the days.
        Using f As New frmLoanPenalty()
            f.lblvalue.Text = "18"
            f.lblPenaltyCriteria.Text = "1"
            f.PenaltyCalculateOn.Text = "1"
            ' 18% a year on the interest alone: 10000 × 0.18 × 30 / 365 = 147.95.
            Assert.Equal(147.95, Math.Round(f.CalculatePenalty(10000, 50000, 30), 2))
            f.PenaltyCalculateOn.Text = "2"
            ' On principal plus interest: 60000 × 0.18 × 30 / 365 = 887.67.
            Assert.Equal(887.67, Math.Round(f.CalculatePenalty(10000, 50000, 30), 2))
            f.lblPenaltyCriteria.Text = "2"
            ' An amount a day: 18 × 30 = 540.
            Assert.Equal(540.0, f.CalculatePenalty(10000, 50000, 30))
            f.lblPenaltyCriteria.Text = "3"
            ' A lump sum gives the value itself, whatever the amounts and days.
            Assert.Equal(18.0, f.CalculatePenalty(10000, 50000, 30))
        End Using
    End Sub
End Class

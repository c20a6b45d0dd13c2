Imports pmsCommonNet4

Public Class LoanTests
    ' L1: a loan entered on frmCreateLoan is saved with its two journals and reads back by id.
    <Fact>
    Public Sub CreateLoanSavesLoanAndJournals()
        Using db As New TestDb()
            db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (?, ?, 1)", 11, "RAMESH")
            db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (?, ?, 15)", 21, "LOAN INTEREST")
            Call New xmlUtility().pmsOpenCreateLoanAllotment(db.ConStr)
            Dim f As frmCreateLoan = Application.OpenForms.OfType(Of frmCreateLoan)().Single()
            Try
                Assert.Equal("1", f.TxtLoanId.Text)
                f.TxtPartyName.Text = "RAMESH"
                f.TextBox1.Text = "11"
                f.TxtLoanAmt.Text = "10000"
                f.TxtLoanTenure.Text = "1"
                f.TxtPercentPerYrOrAmt.Text = "12"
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
                Assert.Equal("2", f.TxtLoanId.Text)
                f.TxtLoanId.Text = "1"
                Assert.Equal("RAMESH", f.TxtPartyName.Text)
                Assert.Equal(CStr(loan.Rows(0)("JRLNo")), f.lblJrNo.Text)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' L2: interest generated for a range over two monthly loans and a daily one, raised as one
    ' journal per loan period with LoanInterest/LoanInterestDetail, dues dates moved, then
    ' reloaded by its number.
    <Fact>
    Public Sub GenerateAndRaiseInterest()
        Using db As New TestDb()
            AddCompanyAndParties(db)
            AddLoan(db, 1, 11, 2, 1, "Percent", 12, 10000, #1/1/2026#)
            AddLoan(db, 2, 12, 2, 1, "Amount", 250, 20000, #1/1/2026#)
            AddLoan(db, 3, 13, 1, 30, "Percent", 12, 10000, #1/1/2026#)
            Call New xmlUtility().pmsOpenLoanInterestRaiser(db.ConStr)
            Dim f As frmLoanInterestRaiser = Application.OpenForms.OfType(Of frmLoanInterestRaiser)().Single()
            Try
                f.CmbLoanType.Text = "CC Loan"
                f.txtFromDate.Value = #1/1/2026#
                f.txtToDate.Value = #4/1/2026#
                f.btnFind.PerformClick()
                Dim rows = f.dg.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value) & ":" & CStr(r.Cells(6).Value)).ToList()
                Assert.Equal({"1:100.00", "1:100.00", "1:100.00", "2:250.00", "2:250.00", "2:250.00", "3:99.00", "3:99.00", "3:99.00", "3:99.00"}, rows)
                For Each r As DataGridViewRow In f.dg.Rows
                    r.Cells(0).Value = True
                Next
                Using New Dialogs(DialogResult.No)
                    f.btnRaiseInterest.PerformClick()
                End Using
                Assert.Equal(10, db.Table("SELECT * FROM LoanInterestDetail WHERE srno = 1").Rows.Count)
                Assert.Equal(1, db.Table("SELECT * FROM LoanInterest WHERE srno = 1 AND NoOfItems = 10").Rows.Count)
                Assert.Equal(10, db.Table("SELECT DISTINCT JRLNo FROM LoanInterestDetail").Rows.Count)
                Assert.Equal(1446.0, CDbl(db.Table("SELECT SUM(DRAMOUNT) AS s FROM JOURNALDETAIL WHERE ACCTYPE = 'Dr' AND MNO IN (SELECT JRLNo FROM LoanInterestDetail)").Rows(0)("s")))
                Assert.Equal(#4/1/2026#, CDate(db.Table("SELECT InterestDuesDate FROM LoanAllotment WHERE LoanID = 1").Rows(0)(0)))
                f.txtSrNo.Text = "1"
                Assert.Equal(10, f.dg.Rows.Count)
                Assert.Equal("Modfy Interest", f.btnRaiseInterest.Text)
            Finally
                f.Close()
            End Try
        End Using
    End Sub
End Class

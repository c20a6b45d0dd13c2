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
End Class

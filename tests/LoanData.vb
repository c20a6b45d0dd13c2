''' <summary>Rows the loan tests start from: a company year, parties, and loans booked to their parties.</summary>
Public Module LoanData
    ''' <summary>
    ''' The company year runs from 1 April 2025 to 31 March 2027, so every loan, interest and
    ''' closing date the tests use falls inside it. Codes 11 to 13 are the borrowers the tests pick
    ''' by name. AddLoan books interest and penalty to code 21 and the salesman to code 31.
    ''' </summary>
    Public Sub AddCompanyAndParties(ByVal db As TestDb)
        db.Exec("INSERT INTO company (cname, yearfrom, yearto) VALUES ('TEST CO', ?, ?)", #4/1/2025#, #3/31/2027#)
        db.Exec("INSERT INTO parameter (decimalupto) VALUES (2)")
        db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (11, 'RAMESH', 1)")
        db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (12, 'SURESH', 1)")
        db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (13, 'MAHESH', 1)")
        db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (21, 'LOAN INTEREST', 15)")
        db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (31, 'AGENT', 30)")
    End Sub

    ''' <summary>A loan and the journal line that makes its party owe the amount.</summary>
    Public Sub AddLoan(ByVal db As TestDb, ByVal loanId As Integer, ByVal pcode As Integer, ByVal style As Integer, ByVal tenure As Integer, ByVal interestType As String, ByVal rate As Double, ByVal amount As Double, ByVal dues As Date)
        ' LoanDate and InterestDuesDate both take the dues date. JRLNo is 900 plus the id as text;
        ' for example, loan 1 gets "901", the MNO of the journal written next.
        db.Exec("INSERT INTO LoanAllotment (LoanID, LoanDate, pcode, LoanType, LoanStyle, LoanAmount, LoanTenure, InterestType, InterestRate, InterestAc, PenaltyAc, InterestDuesDate, LoanClosed, JRLNo, SalesManNo, Documents) VALUES (?, ?, ?, 'CC Loan', ?, ?, ?, ?, ?, 21, 21, ?, 0, ?, 31, 'PROMISSORY NOTE')",
                loanId, dues, pcode, style, amount, tenure, interestType, rate, dues, CStr(900 + loanId))
        db.Exec("INSERT INTO JOURNAL (MNO, MDATE, MOP, NARRATION, NOOFITEM, CSNO) VALUES (?, ?, 'C', 'LOAN', 2, ?)", CStr(900 + loanId), dues, 900 + loanId)
        ' Only the party's debit line for the full amount is written under that journal number.
        db.Exec("INSERT INTO JOURNALDETAIL (MNO, MDATE, ACCTYPE, PCODE, DRAMOUNT, CRAMOUNT, MNO2) VALUES (?, ?, 'Dr', ?, ?, 0, 1)", CStr(900 + loanId), dues, pcode, amount)
    End Sub
End Module

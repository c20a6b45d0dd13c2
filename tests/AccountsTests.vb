Imports pmsCommonNet4

Public Class AccountsTests
    ' A1: RAMESH's dues up to 15-01-2026 from each kind of document: opening 100, sale 500 (and
    ' one of 300 after the date), pack 40, transfer-out 60, credit note 50, receipt 200, journal
    ' debit 30 and credit 10; the journal debit can be ignored.
    <Fact>
    Public Sub PartyDuesFromEveryDocumentKind()
        Using db As New TestDb()
            db.Exec("INSERT INTO company (cname, yearfrom, yearto) VALUES ('TEST CO', ?, ?)", #4/1/2025#, #3/31/2027#)
            db.Exec("INSERT INTO parameter (decimalupto, salereportword, toutreportword) VALUES (2, '', 'TOUT')")
            db.Exec("INSERT INTO openingbalance (no1, [date], dramount, paid, type, pcode, narration) VALUES ('OB1', ?, 100, 0, 'Distribution', 11, '')", #4/1/2025#)
            db.Exec("INSERT INTO sale (invno, invdate, gross, paid, pcode) VALUES ('S1', ?, 500, 0, 11), ('S2', ?, 300, 0, 11)", #1/5/2026#, #1/20/2026#)
            db.Exec("INSERT INTO pack (invno, invdate, gross, paid, pcode, [convert]) VALUES ('P1', ?, 40, 0, 11, 0)", #1/6/2026#)
            db.Exec("INSERT INTO transferout (invno, invdate, gross, paid, pcode) VALUES ('T1', ?, 60, 0, 11)", #1/7/2026#)
            db.Exec("INSERT INTO credit (creditno, creditdate, gross, paid, pcode) VALUES ('C1', ?, 50, 0, 11)", #1/8/2026#)
            db.Exec("INSERT INTO moneydetail (mno, mdate, cramount, paid, pcode, acctype) VALUES ('M1', ?, 200, 0, 11, 'Cr')", #1/9/2026#)
            db.Exec("INSERT INTO journaldetail (mno, mdate, dramount, cramount, paid, pcode) VALUES ('J1', ?, 30, 0, 0, 11), ('J2', ?, 0, 10, 0, 11)", #1/10/2026#, #1/11/2026#)
            Assert.Equal({470.0, 440.0}, {"", "'J1'"}.Select(Function(ignore) Common.AgeOutPartyForWhole(11, "15/01/2026", db.ConStr, ignore)).ToArray())
        End Using
    End Sub

    ' A2: RAMESH's balance at the start of 15-01-2026: opening debit 100, a sale of 500, a receipt
    ' of 200; the sale of 20-01-2026 is not counted.
    <Fact>
    Public Sub AccountBalanceAtTheStartOfADate()
        Using db As New TestDb()
            db.Exec("INSERT INTO company (cname, yearfrom, yearto) VALUES ('TEST CO', ?, ?)", #4/1/2025#, #3/31/2027#)
            db.Exec("INSERT INTO parameter (decimalupto) VALUES (2)")
            db.Exec("INSERT INTO party (pcode, pname, accounttype, dropening) VALUES (11, 'RAMESH', 1, 100)")
            db.Exec("INSERT INTO sale (invno, invdate, gross, paid, pcode) VALUES ('S1', ?, 500, 0, 11), ('S2', ?, 300, 0, 11)", #1/5/2026#, #1/20/2026#)
            db.Exec("INSERT INTO moneydetail (mno, mdate, cramount, dramount, paid, pcode, acctype) VALUES ('M1', ?, 200, 0, 0, 11, 'Cr')", #1/9/2026#)
            db.Exec("INSERT INTO [money] (mno, mdate) VALUES ('M1', ?)", #1/9/2026#)
            ' The host's open connection, as the loan openers leave it.
            Using db.HostConnection()
                Assert.Equal(400.0, CDbl(Common.ReturnBalance(11, #1/15/2026#)))
            End Using
        End Using
    End Sub
End Class

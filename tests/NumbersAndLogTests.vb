Imports pmsCommonNet4

Public Class NumbersAndLogTests
    Private Shared Function NextJournalNo(ByVal pool As pmsEssGbNetAll, Optional ByVal table As String = "journal") As String
        Dim box As New TextBox()
        pool.JK_NewMultiSeriesNo_All(box, "", Format(Today, "dd/MM/yyyy"), "0", table, "mno", "mdate", False, 0, "1111111", 1)
        Return box.Text
    End Function

    ' N1: the journal pool hands out a number, takes a rejected one back for the next request, and
    ' moves on once a number is accepted.
    <Fact>
    Public Sub JournalPoolReservesRejectsAndAccepts()
        Using db As New TestDb()
            LoanData.AddCompanyAndParties(db)
            Dim pool As New pmsEssGbNetAll()
            pool.Main(db.ConStr, "", "Entry", Today, Now, False, 0)
            Dim first As String = NextJournalNo(pool)
            Assert.NotEqual("", first)
            pool.JK_RejectAll(first, "journal", "1111111")
            Assert.Equal(first, NextJournalNo(pool))
            pool.JK_AcceptAll(first, "journal", "1111111")
            Dim second As String = NextJournalNo(pool)
            Assert.Equal(Val(first) + 1, Val(second))
            ' Rejected from a window whose number box is empty, the number loses its lock too.
            pool.JK_RejectAll(second, "journal", "1111111", 1, New TextBox())
            Assert.Equal(0, db.Table("SELECT * FROM XXX").Rows.Count)
            ' A table name in brackets: the lock is found and released on accept.
            pool.JK_AcceptAll(NextJournalNo(pool, "[journal]"), "[journal]", "1111111")
            Assert.Equal(0, db.Table("SELECT * FROM XXX").Rows.Count)
        End Using
    End Sub

    ' A3: the user log gets a numbered USERLOG row and one UserLogProduct row per product line,
    ' directly and from its own thread.
    <Fact>
    Public Sub UserLogRecordsEntryAndProducts()
        Using db As New TestDb()
            Dim lines As New List(Of UserLogModel) From {New UserLogModel(7, "B1", 12.5, 2, "N", 1)}
            Common.WriteUserlog("Sale Entry", "A12", "SALE", "250", "", "", "", "", lines, 1, 0, db.ConStr)
            Common.WriteUserlog_Thread("Sale Edit", "A12", "SALE", "260", "", "", "", "", Nothing, 2, 0, db.ConStr)
            Dim log As DataTable = db.WaitForRows(2, "SELECT Rtype, Recno, UserLogNumber, EntryMode, ValueText FROM USERLOG ORDER BY UserLogNumber")
            Assert.Equal(2, log.Rows.Count)
            Assert.Equal("Sale Entry", CStr(log.Rows(0)("Rtype")))
            Assert.Equal("SALE:250::::", CStr(log.Rows(0)("ValueText")))
            Assert.Equal(2L, CLng(log.Rows(1)("UserLogNumber")))
            Dim products As DataTable = db.Table("SELECT PNo1, BatchNo, Rate, UserLogNumber FROM UserLogProduct")
            Assert.Equal(1, products.Rows.Count)
            Assert.Equal("B1", CStr(products.Rows(0)("BatchNo")))
            Assert.Equal(1L, CLng(products.Rows(0)("UserLogNumber")))
        End Using
    End Sub

    ' N2: a new serial number fills the first gap of the table, and a number another window holds
    ' in XXX is passed over.
    <Fact>
    Public Sub SerialNumbersFillGapsAndSkipLocks()
        Using db As New TestDb()
            db.Exec("INSERT INTO LoanAllotment (LoanID, pcode) VALUES (1, 11)")
            db.Exec("INSERT INTO LoanAllotment (LoanID, pcode) VALUES (4, 11)")
            Dim con As New ADODB.Connection()
            con.Open(db.ConStr)
            Try
                Assert.Equal("2", CStr(PmsLoanV4Global.SK_NewMultiIntSNo("LoanID", "LoanAllotment", con, "", "")))
                Assert.Equal(1, db.Table("SELECT * FROM XXX WHERE Sno = 'LoanAllotment2'").Rows.Count)
                Assert.Equal("3", CStr(PmsLoanV4Global.SK_NewMultiIntSNo("LoanID", "LoanAllotment", con, "", "")))
                db.Exec("DELETE FROM XXX")
                db.Exec("INSERT INTO LoanAllotment (LoanID, pcode) VALUES (2, 11)")
                db.Exec("INSERT INTO LoanAllotment (LoanID, pcode) VALUES (3, 11)")
                Assert.Equal("5", CStr(PmsLoanV4Global.SK_NewMultiIntSNo("LoanID", "LoanAllotment", con, "", "")))
            Finally
                con.Close()
            End Try
        End Using
    End Sub
End Class

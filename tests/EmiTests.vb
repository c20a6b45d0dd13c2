Imports pmsCommonNet4

''' <summary>
''' Tests the EMI (instalment plan) form through its two openers: the invoice opener that runs the
''' form modally for a sale, and the stand-alone opener that leaves it open for the test to drive.
''' AddEmiParties seeds a customer, the fee, interest and EMI accounts, and an invoice, and Grid
''' reads the schedule for comparison. The form reserves its number in the xxx table while open and
''' frees it on save or Reject. Each test closes and disposes the forms it opened, because later
''' lookups use Single over Application.OpenForms.
''' </summary>
Public Class EmiTests
    ' A customer with a sale invoice, the processing-fee and interest accounts (type 13) and the
    ' EMI account (type 15) the form lists.
    Private Shared Sub AddEmiParties(ByVal db As TestDb)
        ' The customer's phone1 matches the invoice's phone1 and the mobile number passed to the
        ' opener.
        db.Exec("INSERT INTO party (pcode, pname, accounttype, phone1) VALUES (11, 'RAMESH', 1, '9876543210')")
        db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (41, 'PROCESSING FEE', 13)")
        db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (42, 'EMI INTEREST', 13)")
        db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (51, 'EMI RECEIVABLE', 15)")
        ' The invoice the opener is given ("SALE", "S7") with its party 11.
        db.Exec("INSERT INTO sale (invno, pcode, phone1, csno, invdate) VALUES ('S7', 11, '9876543210', 7, ?)", #1/1/2026#)
    End Sub

    ''' <summary>
    ''' Reads the schedule as "date|instalment|interest|principal|balance" from cells 1 to 5,
    ''' leaving cell 0 out; an empty cell becomes "" through CStr.
    ''' </summary>
    Private Shared Function Grid(ByVal f As asMakeEMI) As List(Of String)
        Return f.Dg.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", Enumerable.Range(1, 5).Select(Function(c) CStr(r.Cells(c).Value)))).ToList()
    End Function

    ' E1: the invoice opener reserves EMI 1, the EMI % schedule is generated and accepted in
    ' journal mode: EMI/EMIDETAIL, the fee money and journal, one journal per instalment, the
    ' user log, and the opener returns "1:1".
    <Fact>
    Public Sub EmiForInvoiceSavesScheduleAndPostings()
        ' Generates a 9000 schedule for invoice S7 from inside the modal form, saves it in journal
        ' mode and checks every posting.
        Using db As New TestDb()
            AddEmiParties(db)
            Dim result As String = Nothing
            ' The handler drives only the asMakeEMI form; it returns False for any other window,
            ' so message boxes get the default No.
            Using New Dialogs(DialogResult.No, Function(f)
                                                   Dim emi = TryCast(f, asMakeEMI)
                                                   If emi Is Nothing Then Return False
                                                   Assert.Equal("1", emi.TxtEmiSno.Text)
                                                   Assert.Equal(1, db.Table("SELECT * FROM xxx WHERE sno = 'EMI1'").Rows.Count)
                                                   emi.DtpEmiDate.Value = #1/15/2026#
                                                   ' An interest-free plan: the loan divided by the instalments.
                                                   emi.txtInterest.Text = "0"
                                                   emi.TxtEmiNo.Text = "3"
                                                   ' With no interest, 9000 over 3 instalments gives
                                                   ' 3000 each.
                                                   emi.btnGenEmi.PerformClick()
                                                   ' 9000 / 3 = 3000.
                                                   Assert.Equal("3000", emi.TxtEmiAmtGen.Text)
                                                   emi.txtInterest.Text = "12"
                                                   emi.txtProcFee.Text = "500"
                                                   ' As the postings below show, fee index 0 is account
                                                   ' 41 and interest index 1 is account 42.
                                                   emi.cmbProcFeeAc.SelectedIndex = 0
                                                   emi.cmbInterestAc.SelectedIndex = 1
                                                   emi.btnGenEmi.PerformClick()
                                                   ' Each instalment is 3000 principal plus 60
                                                   ' interest.
                                                   Assert.Equal("3060", emi.TxtEmiAmtGen.Text)
                                                   ' The balance falls by the principal only: 9000 -
                                                   ' 3000 = 6000, then 3000, then 0.
                                                   Assert.Equal({"15-01-2026|3060|60|3000|6000.00", "15-02-2026|3060|60|3000|3000.00", "15-03-2026|3060|60|3000|0.00"}, Grid(emi))
                                                   ' After this tick, so that the timer answers the message boxes; a
                                                   ' refused save leaves the form open, and it is closed.
                                                   emi.BeginInvoke(New Action(Sub()
                                                                                  ' The handler runs outside the tick, so the timer is
                                                                                  ' free to answer the save's message boxes with No.
                                                                                  emi.BtnAccept.PerformClick()
                                                                                  If emi.Visible Then emi.Close()
                                                                              End Sub))
                                                   ' Returning True stops the timer from setting a
                                                   ' DialogResult on the EMI form itself.
                                                   Return True
                                               End Function)
                ' Returns once the form is hidden; the handler has done all the work by then.
                result = New xmlUtility().pmsOpenEMIEntry(db.ConStr, "SALE", "S7", "11", "9876543210", "9000", "REG1")
            End Using
            ' The opener leaves the form hidden, as the host reads it; the host's form is closed here.
            For Each hidden In Application.OpenForms.OfType(Of asMakeEMI)().ToList()
                hidden.Close()
                hidden.Dispose()
            Next
            ' The opener's return value after a successful save.
            Assert.Equal("1:1", result)
            Dim emiRow As DataRow = db.Table("SELECT * FROM EMI").Rows.Cast(Of DataRow)().Single()
            Assert.Equal("S7", CStr(emiRow("INVNO")))
            Assert.Equal("SALE", CStr(emiRow("INVTYPE")))
            ' 3 instalments of 3060 make 9180.
            Assert.Equal(9180.0, CDbl(emiRow("TOTALEMIAMOUNT")))
            Dim detail As DataTable = db.Table("SELECT MONTHNO, EMIMONTH, EMIAMOUNT, INTERESTAMOUNT, PRINCIPALEMIAMOUNT, JRLNO FROM EMIDETAIL ORDER BY MONTHNO")
            Assert.Equal(3, detail.Rows.Count)
            ' Monthly steps from 15-01-2026: the third falls on 15-03-2026.
            Assert.Equal(#3/15/2026#, CDate(detail.Rows(2)("EMIMONTH")))
            Assert.Equal(9180.0, detail.Rows.Cast(Of DataRow)().Sum(Function(r) CDbl(r("EMIAMOUNT"))))
            ' The fee is received from the customer as a money entry of 500 credited to party 11,
            ' and EMI.PROCFEEMNO links to it.
            Assert.Equal(1, db.Table("SELECT * FROM MONEYDETAIL WHERE MNO = ? AND ACCTYPE = 'Cr' AND PCODE = 11 AND CRAMOUNT = 500", CStr(emiRow("PROCFEEMNO"))).Rows.Count)
            ' The matching journal credits the fee account 41, and EMI.PROCFEEJRL links to it.
            Assert.Equal(1, db.Table("SELECT * FROM JOURNALDETAIL WHERE MNO = ? AND ACCTYPE = 'Cr' AND PCODE = 41 AND CRAMOUNT = 500", CStr(emiRow("PROCFEEJRL"))).Rows.Count)
            ' Journal mode: Dr party the instalment, Cr EMI account the principal, Cr interest account the interest.
            Dim first As DataTable = db.Table("SELECT ACCTYPE, PCODE, DRAMOUNT, CRAMOUNT FROM JOURNALDETAIL WHERE MNO = ? ORDER BY MNO2, PCODE", CStr(detail.Rows(0)("JRLNO")))
            ' One debit line and two credit lines per instalment journal.
            Assert.Equal({"DR 11", "CR 42", "CR 51"}, first.Rows.Cast(Of DataRow)().Select(Function(r) r("ACCTYPE") & " " & r("PCODE")).ToArray())
            ' The party's debit is the whole instalment, interest included.
            Assert.Equal(CDbl(detail.Rows(0)("EMIAMOUNT")), CDbl(first.Rows(0)("DRAMOUNT")))
            ' Each instalment's journal is cleared on its own due date.
            Assert.Equal({#1/15/2026#, #3/15/2026#}, {0, 2}.Select(Function(n) CDate(db.Table("SELECT CLEARDATE FROM JOURNAL WHERE MNO = ?", CStr(detail.Rows(n)("JRLNO"))).Rows(0)(0))))
            ' The narration starts with the invoice number and type.
            Assert.StartsWith("P-EMI- INVNO: S7, TYPE: SALE,", CStr(db.Table("SELECT NARRATION FROM JOURNAL WHERE MNO = ?", CStr(detail.Rows(0)("JRLNO"))).Rows(0)(0)))
            Assert.Equal(0, db.Table("SELECT * FROM xxx").Rows.Count)
            ' The log row is waited for instead of read once.
            Assert.Equal(1, db.WaitForRows(1, "SELECT * FROM USERLOG WHERE Rtype = 'EMI GENERATION'").Rows.Count)
        End Using
    End Sub

    ' E2: the stand-alone EMI: party from the name list, a MANUAL daily schedule saved with a fee
    ' in the other mode (interest journals only), reloaded by number with its start date, modified
    ' keeping its dates and without the fee, deleted with its postings; Reject releases the number
    ' the form holds.
    <Fact>
    Public Sub StandAloneEmiSavesReloadsModifiesDeletesAndRejects()
        ' Drives the form left open by the stand-alone opener through save, reload, modify, delete
        ' and reject.
        Using db As New TestDb()
            AddEmiParties(db)
            Call New xmlUtility().pmsOpenEMIEntryNormal(db.ConStr, "REG1")
            Dim f As asMakeEMI = Application.OpenForms.OfType(Of asMakeEMI)().Single()
            Try
                Assert.Equal("1", f.TxtEmiSno.Text)
                ' Single: the autocomplete list offers exactly one name, RAMESH; the three
                ' accounts are not listed.
                Dim picked As String = f.txtpartyName.AutoCompleteCustomSource.Cast(Of String)().Single()
                f.txtpartyName.Text = picked
                ' Validation fills the party number and mobile from the chosen name.
                f.ValidateChildren()
                Assert.Equal({"RAMESH", "11", "9876543210"}, {f.txtpartyName.Text, f.txtPartyNo.Text, f.txtMobile.Text})
                f.TxtLoanAmt.Text = "9000"
                f.cmbCalculationOn.SelectedIndex = 1
                f.rbDaily.Checked = True
                f.DtpEmiDate.Value = #1/15/2026#
                ' Under calculation choice 1 this is a flat interest amount of 1000, spread over
                ' the instalments.
                f.txtInterest.Text = "1000"
                f.TxtEmiNo.Text = "3"
                f.cmbInterestAc.SelectedIndex = 1
                f.btnGenEmi.PerformClick()
                ' (9000 + 1000) / 3 gives 3333, 3333 and 3334, with interest 333.33, 333.33 and
                ' 333.34. The last row takes the rounding remainder, so principal is 2999.67 +
                ' 2999.67 + 3000.66 = 9000 and the balance ends at 0.
                Assert.Equal({"15-01-2026|3333|333.33|2999.67|6000", "16-01-2026|3333|333.33|2999.67|3000", "17-01-2026|3334|333.34|3000.66|0"}, Grid(f))
                ' Journal mode needs the principal account.
                f.cmbAc.SelectedIndex = -1
                ' The refusal is read from Seen; OK just closes the box.
                Using d As New Dialogs(DialogResult.OK)
                    f.BtnAccept.PerformClick()
                    Assert.Contains(d.Seen, Function(m) m.EndsWith("You Must Select Account Name For Principal Amount!"))
                End Using
                ' The refused save wrote no plan.
                Assert.Equal(0, db.Table("SELECT * FROM EMI").Rows.Count)
                ' Unticking switches to the mode with interest journals only, so the principal
                ' account is no longer needed.
                f.CheckBox1.Checked = False
                f.txtProcFee.Text = "500"
                f.cmbProcFeeAc.SelectedIndex = 0
                Using New Dialogs(DialogResult.No)
                    f.BtnAccept.PerformClick()
                End Using
                ' After a save the form moves to the next free number and resets the start date to
                ' today.
                Assert.Equal("2", f.TxtEmiSno.Text)
                Assert.Equal(Today, f.DtpEmiDate.Value.Date)
                Dim detail As DataTable = db.Table("SELECT JRLNO FROM EMIDETAIL WHERE EMINO = 1")
                Assert.Equal(3, detail.Rows.Count)
                Dim interest As DataTable = db.Table("SELECT ACCTYPE, PCODE, DRAMOUNT, CRAMOUNT FROM JOURNALDETAIL WHERE MNO = ? ORDER BY MNO2", CStr(detail.Rows(0)("JRLNO")))
                ' In this mode each instalment's journal has just the interest: Dr party 11, Cr
                ' interest account 42, both 333.33.
                Assert.Equal({"DR 11 333.33", "CR 42 333.33"}, interest.Rows.Cast(Of DataRow)().Select(Function(r) r("ACCTYPE") & " " & r("PCODE") & " " & (CDbl(r("DRAMOUNT")) + CDbl(r("CRAMOUNT")))).ToArray())
                ' The one money row is the fee receipt.
                Assert.Equal(1, db.Table("SELECT * FROM MONEY").Rows.Count)

                ' Typing an existing number loads that plan and turns Accept into Modify.
                f.TxtEmiSno.Text = "1"
                Assert.Equal("&Modify", f.BtnAccept.Text)
                Assert.Equal({"RAMESH", "9000", "D"}, {f.txtpartyName.Text, f.TxtLoanAmt.Text, If(f.rbDaily.Checked, "D", "M")})
                Assert.Equal(3, f.Dg.Rows.Count)
                ' The loaded plan keeps its own start date, not today's.
                Assert.Equal(#1/15/2026#, f.DtpEmiDate.Value.Date)
                f.txtremarks.Text = "SECOND"
                ' The fee taken off: its entries go and the plan keeps no link to them.
                f.txtProcFee.Text = "0"
                Using New Dialogs(DialogResult.No)
                    f.BtnAccept.PerformClick()
                End Using
                Dim saved As DataRow = db.Table("SELECT REMARKS, EMISTARTDATE, PROCFEEMNO, PROCFEEJRL FROM EMI WHERE EMINO = 1").Rows(0)
                ' The fee links are emptied.
                Assert.Equal({"", ""}, {saved("PROCFEEMNO").ToString(), saved("PROCFEEJRL").ToString()})
                ' The fee's money entry is removed with them.
                Assert.Equal(0, db.Table("SELECT * FROM MONEY").Rows.Count)
                Assert.Equal("SECOND", CStr(saved("REMARKS")))
                Assert.Equal(#1/15/2026#, CDate(saved("EMISTARTDATE")).Date)
                ' The modified plan keeps its daily dates from 15-01-2026.
                Assert.Equal({#1/15/2026#, #1/16/2026#, #1/17/2026#}, db.Table("SELECT EMIMONTH FROM EMIDETAIL ORDER BY MONTHNO").Rows.Cast(Of DataRow)().Select(Function(r) CDate(r(0))))
                ' 3 instalment journals of 2 lines each; no fee journal is left.
                Assert.Equal(6, db.Table("SELECT * FROM JOURNALDETAIL").Rows.Count)

                ' The plan is loaded again before Delete.
                f.TxtEmiSno.Text = "1"
                Using New Dialogs(DialogResult.Yes)
                    f.BtnDelete.PerformClick()
                End Using
                ' The plan, its schedule and its journal lines all go.
                Assert.Equal(0, db.Table("SELECT * FROM EMI").Rows.Count + db.Table("SELECT * FROM EMIDETAIL").Rows.Count + db.Table("SELECT * FROM JOURNALDETAIL").Rows.Count)
                ' The user log holds four rows for record 1 over these steps.
                Assert.Equal(4, db.WaitForRows(4, "SELECT * FROM USERLOG WHERE Recno = '1'").Rows.Count)

            Finally
                ' Runs even when an assertion fails, so the next opener's Single finds one form.
                f.Close()
                f.Dispose()
            End Try
            ' With plan 1 deleted, a new form reserves number 1 again.
            Call New xmlUtility().pmsOpenEMIEntryNormal(db.ConStr, "REG1")
            f = Application.OpenForms.OfType(Of asMakeEMI)().Single()
            Assert.Equal(1, db.Table("SELECT * FROM xxx WHERE sno = 'EMI1'").Rows.Count)
            ' Reject frees the reservation and disposes the form.
            f.BtnReject.PerformClick()
            Assert.Equal(0, db.Table("SELECT * FROM xxx").Rows.Count)
            Assert.True(f.IsDisposed)
        End Using
    End Sub

    ' An EMI with an instalment paid is not deleted: the check on the database refuses it even
    ' from a form that loaded it unpaid, and a reload locks Modify and Delete.
    <Fact>
    Public Sub PaidEmiIsNotDeleted()
        Using db As New TestDb()
            AddEmiParties(db)
            ' An unpaid plan with one instalment, inserted directly.
            db.Exec("INSERT INTO EMI (EMINO, PCODE, PARTYNAME, LOANAMOUNT, ISJOURNAL, CALCULATIONON) VALUES (1, 11, 'RAMESH', 9000, 0, 'MANUAL')")
            db.Exec("INSERT INTO EMIDETAIL (EMINO, MONTHNO, EMIMONTH, EMIAMOUNT, PAID) VALUES (1, 1, ?, 3333, 0)", #1/15/2026#)
            ' Same stand-alone opener, with an empty second argument.
            Call New xmlUtility().pmsOpenEMIEntryNormal(db.ConStr, "")
            Dim f As asMakeEMI = Application.OpenForms.OfType(Of asMakeEMI)().Single()
            Try
                f.TxtEmiSno.Text = "1"
                ' Delete is enabled while nothing is paid.
                Assert.True(f.BtnDelete.Enabled)
                ' The instalment is marked paid after the form has loaded it, so only the database
                ' check can refuse the delete.
                db.Exec("UPDATE EMIDETAIL SET PAID = 3333")
                Using New Dialogs(DialogResult.Yes)
                    f.BtnDelete.PerformClick()
                End Using
                Assert.Equal(1, db.Table("SELECT * FROM EMI").Rows.Count)
                ' The refused attempt is still logged as EMI DELETE.
                Assert.Equal(1, db.WaitForRows(1, "SELECT * FROM USERLOG WHERE Rtype = 'EMI DELETE'").Rows.Count)
                f.TxtEmiSno.Text = ""
                ' Clearing first makes retyping "1" reload the plan with its paid instalment.
                f.TxtEmiSno.Text = "1"
                ' A paid plan allows neither Delete nor Modify.
                Assert.False(f.BtnDelete.Enabled OrElse f.BtnAccept.Enabled)
            Finally
                f.Close()
                f.Dispose()
            End Try
        End Using
    End Sub
End Class

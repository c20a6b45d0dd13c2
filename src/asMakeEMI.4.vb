' Saves an instalment loan plan from the form into an OleDb database, along with its schedule and
' the accounting vouchers that go with it. The single method validates the controls and first
' removes vouchers linked to any earlier save of the same EMI number. It then inserts or updates
' the EMI header and rewrites the EMIDETAIL rows from the grid. Next it posts the processing-fee
' money and journal vouchers and one journal per instalment, linking each back through PROCFEEMNO,
' PROCFEEJRL and JRLNO. The grid, the combo boxes and text boxes such as txtProcFeeMNO carry state
' between saves, and the schedule has to be generated before a save is accepted.
Namespace pmsCommonNet4
Partial Public Class asMakeEMI
    Inherits Form


    ''' <summary>
    ''' Returns 1 only after every statement and the SMS call have run. Each validation failure
    ''' focuses the control at fault and exits with the default 0, so callers can test the result to
    ''' know whether anything was saved.
    ''' </summary>
    Private Function rKEmiRecordAdd() As Integer
        ' A failing statement shows its error and ends the save before the SMS and the success
        ' message; the function then returns 0.
        On Error GoTo errVB6
        ' Checks run top to bottom and stop at the first failure, so the user sees one message at
        ' a time.
        If LTrim(RTrim(TxtEmiSno.Text)) = "" Then
            MsgBox("Please Enter EMI Serial No.", MsgBoxStyle.Information)
            TxtEmiSno.Focus()
            Exit Function
        End If
        ' Val returns 0 for text that does not start with a number, so a serial like "abc" is
        ' rejected here as well as a literal zero.
        If Val(TxtEmiSno.Text) = "0" Then
            MsgBox("EMI Serial No. Cannot Be Zero.", MsgBoxStyle.Information)
            TxtEmiSno.Focus()
            Exit Function
        End If
        If IsNullMskDate(txtEmiDate, 0) Then
            MsgBox("Please Enter EMI Serial Date.", MsgBoxStyle.Information)
            txtEmiDate.Focus()
            Exit Function
        End If
        If LTrim(RTrim(TxtLoanAmt.Text)) = "" Then
            MsgBox("Please Enter Total Loan Amount.", MsgBoxStyle.Information)
            TxtLoanAmt.Focus()
            Exit Function
        End If
        If LTrim(RTrim(txtpartyName.Text)) = "" Then
            MsgBox("Please select The Party Name.", MsgBoxStyle.Information)
            txtpartyName.Focus()
            Exit Function
        End If
        If LTrim(RTrim(txtMobile.Text)) = "" Then
            MsgBox("Mobile No of party is required.", MsgBoxStyle.Information)
            txtMobile.Focus()
            Exit Function
        End If
        ' The same Val rule applies here: a blank box or non-numeric text counts as zero, so these
        ' three checks also catch empty fields.
        If Val(TxtEmiNo.Text) = 0 Then
            MsgBox("No of EMI is required.", MsgBoxStyle.Information)
            TxtEmiNo.Focus()
            Exit Function
        End If
        If Val(txtInterest.Text) = 0 Then
            MsgBox("Interest is required.", MsgBoxStyle.Information)
            txtInterest.Focus()
            Exit Function
        End If
        If Val(TxtEmiAmtGen.Text) = 0 Then
            MsgBox("EMI amount is required.", MsgBoxStyle.Information)
            TxtEmiAmtGen.Focus()
            Exit Function
        End If
        ' The fee account is required only when a positive fee is entered. A zero or blank fee
        ' skips this check, and the fee section later removes any earlier fee vouchers.
        If Val(txtProcFee.Text) > 0 Then
            If cmbProcFeeAc.SelectedIndex < 0 Then
                MsgBox("You Must Select Account Name For Processing Fee!", MsgBoxStyle.Information)
                cmbProcFeeAc.Focus()
                Exit Function
            End If
        End If
        If cmbInterestAc.SelectedIndex < 0 Then
            MsgBox("You Must Select Account Name For Interest!", MsgBoxStyle.Information)
            cmbInterestAc.Focus()
            Exit Function
        End If
        ' Journal mode credits each instalment's principal to cmbAc.
        If CheckBox1.Checked = True And cmbAc.SelectedIndex < 0 Then
            MsgBox("You Must Select Account Name For Principal Amount!", MsgBoxStyle.Information)
            cmbAc.Focus()
            Exit Function
        End If
        ' Refuses the save when both combos report the same SelectedValue.
        If cmbInterestAc.SelectedValue = cmbProcFeeAc.SelectedValue Then
            MsgBox("Interest Account and Proccesing Fee Account are same/equal. Can not proceed.", MsgBoxStyle.Information)
            cmbProcFeeAc.Focus()
            Exit Function
        End If
        ' The saved schedule is copied from the grid, so an empty grid would leave the EMI with no
        ' detail rows and no instalment journals.
        If Dg.Rows.Count = 0 Then
            MsgBox("Please generate EMI structure by clicking on Generate EMI Button.", MsgBoxStyle.Information)
            btnGenEmi.Focus()
            Exit Function
        End If
        Dim SqlStr As String = ""
        Dim recCount As Integer = 0
        Dim newDT As New DataTable
        Dim cn2 As New Data.OleDb.OleDbConnection

        ' The connection string is read from a label on the form. This one connection serves every
        ' statement below and is closed either on success or in the handler.
        cn2.ConnectionString = lblConStr.Text
        If cn2.State = ConnectionState.Closed Then cn2.Open()

        '------variable declare : 
        Dim eminovar As Integer = 0
        Dim invnovar As String = ""
        Dim pcodevar As Integer = 0
        Dim partynamevar As String = ""
        Dim mobilenovar As String = ""
        Dim loanamountvar As Double = 0
        Dim cdatevar As Date
        Dim emistartdatevar As String = ""
        Dim interestvar As Double = 0
        Dim noofemivar As Integer = 0
        Dim emiamountvar As Double = 0
        Dim remarksvar As String = ""
        Dim rowNovar As Integer = 0
        Dim monthNovar As Integer = 0
        Dim emimonthvar As String = ""
        Dim emiamountvar1 As Double = 0
        Dim interestamountvar1 As Double = 0
        Dim princepalemi As Double = 0
        Dim ostprincipalvar As Double = 0

        '------ end of variable

        eminovar = Val(TxtEmiSno.Text)
        ' Quotes in text fields are doubled because the values are concatenated into SQL literals,
        ' so an entry like 12'A becomes 12''A. Numeric fields go through Val, which yields 0 for
        ' bad text.
        invnovar = Replace(Trim(txtInvNo.Text), "'", "''")
        pcodevar = Val(txtPartyNo.Text)
        partynamevar = Replace(Trim(txtpartyName.Text), "'", "''")
        mobilenovar = Replace(Trim(txtMobile.Text), "'", "''")
        loanamountvar = Val(TxtLoanAmt.Text)
        ' CDate raises an error on text it cannot read as a date. That jumps to the handler before
        ' any statement has been written.
        cdatevar = CDate(txtEmiDate.Text)
        ' The start date is kept as a string built from the picker's date part, so EMISTARTDATE is
        ' written as quoted text, unlike CREATEDATE, which uses a #MM/dd/yyyy# literal.
        emistartdatevar = DtpEmiDate.Value.Date
        interestvar = Val(txtInterest.Text)
        noofemivar = Val(TxtEmiNo.Text)
        emiamountvar = Val(TxtEmiAmtGen.Text)
        remarksvar = Replace(Trim(txtremarks.Text), "'", "''")
        Dim ProcFeeAc As Integer = 0
        Dim InterestAc As Integer = 0

        ' Account ids stay 0 when a combo has no items at all.
        If cmbProcFeeAc.Items.Count > 0 Then ProcFeeAc = cmbProcFeeAc.SelectedValue
        If cmbInterestAc.Items.Count > 0 Then InterestAc = cmbInterestAc.SelectedValue
        Dim EMIAccount As Integer = 0
        Dim isJournalValue As Integer = 0
        ' ISJOURNAL=1 and EMIACCOUNT record journal mode. When the box is unchecked, both stay 0
        ' and the instalment journals post interest only.
        If CheckBox1.Checked = True Then
            isJournalValue = 1
            EMIAccount = cmbAc.SelectedValue
        End If
        ' These deletes must run before EMIDETAIL and the EMI row are rewritten, because their
        ' subqueries find the old journal and money numbers through JRLNO, PROCFEEJRL and
        ' PROCFEEMNO. On a first save the subqueries match nothing.
        SqlStr = "delete from journal where mno in (select JRLNO from emidetail where emino=" & Val(TxtEmiSno.Text) & ")"
        KE_ExecuteNonQuery(SqlStr, cn2)
        SqlStr = "delete from journaldetail where mno in (select JRLNO from emidetail where emino=" & Val(TxtEmiSno.Text) & ")"
        KE_ExecuteNonQuery(SqlStr, cn2)
        SqlStr = "delete from journal where mno in (select PROCFEEJRL from emi where emino=" & Val(TxtEmiSno.Text) & ")"
        KE_ExecuteNonQuery(SqlStr, cn2)
        SqlStr = "delete from journaldetail where mno in (select PROCFEEJRL from emi where emino=" & Val(TxtEmiSno.Text) & ")"
        KE_ExecuteNonQuery(SqlStr, cn2)
        SqlStr = "delete from [money] where mno in (select PROCFEEMNO from emi where emino=" & Val(TxtEmiSno.Text) & ")"
        KE_ExecuteNonQuery(SqlStr, cn2)
        SqlStr = "delete from [moneydetail] where mno in (select PROCFEEMNO from emi where emino=" & Val(TxtEmiSno.Text) & ")"
        KE_ExecuteNonQuery(SqlStr, cn2)
        ' Blanking this box means any fee posting later in this call takes a new journal number
        ' rather than the old one, whose rows were just deleted.
        txtProcFeeJRL.Text = ""
        SqlStr = "select * from EMI where EMINO=" & eminovar & ""
        newDT = KE_as_TableDataListInDataTable(SqlStr, cn2)
        recCount = newDT.Rows.Count
        ' The type letter stored in EMIType is "M" unless the daily option is checked, in which
        ' case it is "D".
        Dim EMIType As String = "M"
        If rbDaily.Checked = True Then
            EMIType = "D"
        End If
        ' An existing header row is updated in place and keeps its INVTYPE; otherwise a new row is
        ' inserted with INVTYPE from txtInvoiceType. PROCFEEMNO written here comes from the box
        ' and may be overwritten or cleared by the fee section below.
        If recCount > 0 Then
            SqlStr = "Update EMI set INVNO='" & invnovar & "',PCODE=" & pcodevar & ",PARTYNAME='" & partynamevar & "', MOBILENO='" & mobilenovar & "',LOANAMOUNT=" & loanamountvar & ",CREATEDATE=#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,  EMISTARTDATE='" & emistartdatevar & "',RATEOFINTEREST=" & interestvar & ",NOIFEMI=" & noofemivar & ", EMIAMOUNTMONTHLY=" & (emiamountvar) & ",REMARKS='" & remarksvar & "',PROCESSINGFEE=" & Val(txtProcFee.Text) & ",EMIDUEDATEDAY=" & Val(txtDay.Text) & ", PROCFREEAC=" & ProcFeeAc.ToString & ", INTERESTAC=" & InterestAc.ToString & ",INTERESTAMOUNT=" & Val(lblInterest.Text) & ",TOTALEMIAMOUNT=" & Val(lblEMIAmount.Text) & ", EMIACCOUNT=" & EMIAccount & ",ISJOURNAL=" & isJournalValue & ", CALCULATIONON='" & Replace(cmbCalculationOn.Text, "'", "''") & "',PROCFEEMNO='" & Val(txtProcFeeMNO.Text).ToString & "', EMIType='" & EMIType & "' where EMINO=" & eminovar & ""
            KE_ExecuteNonQuery(SqlStr, cn2)
        Else
            SqlStr = "insert into EMI(EMINO,INVTYPE,INVNO,PCODE,PARTYNAME,MOBILENO,LOANAMOUNT,CREATEDATE,EMISTARTDATE,RATEOFINTEREST, NOIFEMI,EMIAMOUNTMONTHLY,REMARKS,PROCESSINGFEE,EMIDUEDATEDAY,PROCFREEAC,INTERESTAC,INTERESTAMOUNT,TOTALEMIAMOUNT,EMIACCOUNT,ISJOURNAL,CALCULATIONON,PROCFEEMNO,EMIType) values(" & eminovar & ",'" & Replace(txtInvoiceType.Text, "'", "''") & "','" & invnovar & "'," & pcodevar & ",'" & partynamevar & "', '" & mobilenovar & "'," & loanamountvar & ",#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'" & emistartdatevar & "'," & interestvar & ", " & noofemivar & "," & emiamountvar & ",'" & remarksvar & "'," & Val(txtProcFee.Text) & "," & Val(txtDay.Text) & "," & ProcFeeAc & "," & InterestAc & "," & Val(lblInterest.Text) & "," & Val(lblEMIAmount.Text) & "," & EMIAccount.ToString & "," & isJournalValue.ToString & ",'" & Replace(cmbCalculationOn.Text, "'", "''") & "','" & Val(txtProcFeeMNO.Text).ToString & "','" & EMIType & "')"
            KE_ExecuteNonQuery(SqlStr, cn2)
        End If
        newDT.Dispose()
        ' Detail rows are fully replaced rather than merged, so any row removed from the grid
        ' disappears from the table.
        SqlStr = "Delete * from EMIDETAIL where EMINO=" & eminovar & ""
        KE_ExecuteNonQuery(SqlStr, cn2)

        Dim i, iday, imonth, iyear As Integer
        Dim MyDate1 As Date
        Dim KCMD As Data.OleDb.OleDbCommand

        ' Grid columns used: 0 month number, 1 due date, 2 instalment amount, 3 interest, 4
        ' principal, 5 outstanding principal. Column 6 holds an existing journal number and is
        ' read in the second loop.
        For i = 0 To Dg.RowCount - 1
            rowNovar = Dg(0, i).Value
            If IsDBNull(Dg(1, i).Value) Then
                emimonthvar = "NULL"
            Else
                ' The due-date text is cut at fixed positions, so it must read as dd?MM?yyyy with
                ' one-character separators. Day, month and year are rebuilt into a Date and
                ' written as an Access #MM/dd/yyyy# literal, while a null or non-date cell becomes
                ' SQL NULL.
                If IsDate(Dg(1, i).Value) Then
                    emimonthvar = Dg(1, i).Value.ToString()
                    iday = emimonthvar.Substring(0, 2)
                    imonth = emimonthvar.Substring(3, 2)
                    iyear = emimonthvar.Substring(6, 4)
                    MyDate1 = New Date(iyear, imonth, iday)
                    emimonthvar = "#" & Format(MyDate1, "MM\/dd\/yyyy") & "#"
                Else
                    emimonthvar = "NULL"
                End If
            End If

            ' Val turns blank or non-numeric cells into 0 rather than raising an error.
            emiamountvar1 = Val(Dg(2, i).Value)
            interestamountvar1 = Val(Dg(3, i).Value)
            princepalemi = Val(Dg(4, i).Value)
            ostprincipalvar = Val(Dg(5, i).Value)

            SqlStr = "Insert into EMIDETAIL(EMINO,MONTHNO,EMIMONTH,EMIAMOUNT,INTERESTAMOUNT,PRINCIPALEMIAMOUNT, OSTPRINCIPAL) values(" & eminovar & "," & rowNovar & "," & emimonthvar & "," & emiamountvar1 & "," & interestamountvar1 & "," & princepalemi & "," & ostprincipalvar & ")"
            KE_ExecuteNonQuery(SqlStr, cn2)

        Next
        Dim MyJRL As String
        Dim MyMNO As String
        ' A positive fee posts two vouchers dated on the creation date: a money voucher and a
        ' journal, each numbered by asNewNumber unless a stored number is reused.
        If Val(txtProcFee.Text) > 0 Then
            MyJRL = ""
            MyMNO = ""
            ' With no stored money number, both numbers are new. Otherwise the stored money number
            ' is reused and its header is re-inserted after the earlier delete, while the journal
            ' number is always fresh because its box was blanked earlier.
            If Val(txtProcFeeMNO.Text) = 0 Then
                MyMNO = asNewNumber("[MONEY]", "mno", "MONEY", cn2)
                MyJRL = asNewNumber("JOURNAL", "MNO", "JOURNAL", cn2)
                txtProcFeeMNO.Text = MyMNO
                txtProcFeeJRL.Text = MyJRL
                SqlStr = "INSERT INTO [MONEY](MNO,MDATE,MOP,NARRATION,NOOFITEM,CSNO)VALUES('" & MyMNO & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'C','PROCESSIG FEE FOR EMI NO: " & Replace(TxtEmiSno.Text, "'", "''") & "', 2," & Val(MyMNO) & ")"
                KE_ExecuteNonQuery(SqlStr, cn2)

                SqlStr = "INSERT INTO JOURNAL(MNO,MDATE,MOP,NARRATION,NOOFITEM,CSNO)VALUES('" & MyJRL & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'C','PROCESSIG FEE FOR EMI NO: " & Replace(TxtEmiSno.Text, "'", "''") & "',2," & Val(MyJRL) & ")"
                KE_ExecuteNonQuery(SqlStr, cn2)
            Else
                If Val(txtProcFeeMNO.Text) = 0 Then
                    MyMNO = asNewNumber("[MONEY]", "mno", "MONEY", cn2)
                    txtProcFeeMNO.Text = MyMNO
                Else
                    MyMNO = Replace(txtProcFeeMNO.Text, "'", "''")
                End If
                SqlStr = "INSERT INTO [MONEY](MNO,MDATE,MOP,NARRATION,NOOFITEM,CSNO)VALUES('" & MyMNO & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'C','PROCESSIG FEE FOR EMI NO: " & Replace(TxtEmiSno.Text, "'", "''") & "', 2," & Val(MyMNO) & ")"
                KE_ExecuteNonQuery(SqlStr, cn2)

                If Val(txtProcFeeJRL.Text) = 0 Then
                    MyJRL = asNewNumber("JOURNAL", "MNO", "JOURNAL", cn2)
                    txtProcFeeJRL.Text = MyJRL
                Else
                    MyJRL = Replace(txtProcFeeJRL.Text, "'", "''")
                End If
                SqlStr = "INSERT INTO JOURNAL(MNO,MDATE,MOP,NARRATION,NOOFITEM,CSNO)VALUES('" & MyJRL & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'C','PROCESSIG FEE FOR EMI NO: " & Replace(TxtEmiSno.Text, "'", "''") & "',2," & Val(MyJRL) & ")"
                KE_ExecuteNonQuery(SqlStr, cn2)
            End If
            ' Existing detail lines are cleared so that the two inserts below are the only lines
            ' under each voucher number.
            SqlStr = "DELETE FROM [MONEYDETAIL] WHERE MNO='" & MyMNO & "'"
            KE_ExecuteNonQuery(SqlStr, cn2)
            SqlStr = "DELETE FROM [JOURNALDETAIL] WHERE MNO='" & MyJRL & "'"
            KE_ExecuteNonQuery(SqlStr, cn2)

            ' The money voucher debits PCODE 1 and credits the party, both for the fee. For
            ' example, a fee of 500 gives Dr 500 on account 1 and Cr 500 on the party.
            SqlStr = "INSERT INTO MONEYDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT)VALUES('" & MyMNO & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'Dr',1," & Val(txtProcFee.Text) & ",0)"
            KE_ExecuteNonQuery(SqlStr, cn2)
            SqlStr = "INSERT INTO MONEYDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT)VALUES('" & MyMNO & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'Cr'," & Val(txtPartyNo.Text) & ",0," & Val(txtProcFee.Text) & ")"
            KE_ExecuteNonQuery(SqlStr, cn2)

            ' Rows in XXX are removed where SNO equals the table name followed by the voucher
            ' number, so 'MONEY' with number 57 gives 'MONEY57'. The same pattern is used for
            ' journals and for the EMI itself at the end.
            SqlStr = "DELETE FROM XXX WHERE SNO='MONEY" & MyMNO.ToString & "'"
            KE_ExecuteNonQuery(SqlStr, cn2)

            ' The journal debits the party and credits the processing-fee account for the same
            ' amount, for example 500 each, so both fee vouchers balance.
            SqlStr = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT)VALUES('" & MyJRL & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'Dr'," & Val(txtPartyNo.Text) & "," & Val(txtProcFee.Text) & ",0)"
            KE_ExecuteNonQuery(SqlStr, cn2)
            SqlStr = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT)VALUES('" & MyJRL & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'Cr'," & cmbProcFeeAc.SelectedValue & ",0," & Val(txtProcFee.Text) & ")"
            KE_ExecuteNonQuery(SqlStr, cn2)

            SqlStr = "DELETE FROM XXX WHERE SNO='JOURNAL" & MyJRL.ToString & "'"
            KE_ExecuteNonQuery(SqlStr, cn2)

            ' Links the fee vouchers back to the header so that the next save's opening deletes
            ' can find them.
            SqlStr = "UPDATE EMI SET PROCFEEMNO='" & MyMNO & "',PROCFEEJRL='" & MyJRL & "' WHERE EMINO=" & eminovar
            KE_ExecuteNonQuery(SqlStr, cn2)
        Else
            ' With no fee, earlier fee vouchers are removed and the header links blanked. Each
            ' part runs only when its box holds a nonzero number.
            If Val(txtProcFeeMNO.Text) > 0 Then
                SqlStr = "DELETE FROM [MONEY] WHERE MNO='" & Val(txtProcFeeMNO.Text).ToString & "'"
                KE_ExecuteNonQuery(SqlStr, cn2)
                SqlStr = "DELETE FROM [MONEYDETAIL] WHERE MNO='" & Val(txtProcFeeMNO.Text).ToString & "'"
                KE_ExecuteNonQuery(SqlStr, cn2)
                txtProcFeeMNO.Text = ""
                SqlStr = "UPDATE EMI SET PROCFEEMNO='',PROCFEEJRL='' WHERE EMINO=" & eminovar
                KE_ExecuteNonQuery(SqlStr, cn2)
            End If
            If Val(txtProcFeeJRL.Text) > 0 Then
                SqlStr = "DELETE FROM [JOURNAL] WHERE MNO='" & Val(txtProcFeeJRL.Text).ToString & "'"
                KE_ExecuteNonQuery(SqlStr, cn2)
                SqlStr = "DELETE FROM [JOURNALDETAIL] WHERE MNO='" & Val(txtProcFeeJRL.Text).ToString & "'"
                KE_ExecuteNonQuery(SqlStr, cn2)
                txtProcFeeJRL.Text = ""
                SqlStr = "UPDATE EMI SET PROCFEEJRL='' WHERE EMINO=" & eminovar
                KE_ExecuteNonQuery(SqlStr, cn2)
            End If
        End If

        Dim MyContra As Integer
        lblIsJRL.Text = 0
        ' Writes one journal per grid row. The number in cell 6 is reused after its old rows are
        ' deleted; otherwise asNewNumber supplies a new one.
        For i = 0 To Dg.Rows.Count - 1
            MyContra = 1
            ' Each instalment's journal is cleared on its own due date.
            If IsDate(Dg(1, i).Value) Then MyDate1 = CDate(Dg(1, i).Value)
            Dim MNO1 As Integer = 0
            If IsDBNull(Dg.Rows(i).Cells(6).Value) Then
            Else
                MNO1 = Val(Dg.Rows(i).Cells(6).Value)
            End If

            If MNO1 = 0 Then
                MyContra = Val(asNewNumber("JOURNAL", "MNO", "JOURNAL", cn2))
            Else
                SqlStr = "DELETE FROM JOURNAL WHERE MNO='" & Val(Dg.Rows(i).Cells(6).Value) & "'"
                KE_ExecuteNonQuery(SqlStr, cn2)
                SqlStr = "DELETE FROM JOURNALDETAIL WHERE MNO='" & Val(Dg.Rows(i).Cells(6).Value) & "'"
                KE_ExecuteNonQuery(SqlStr, cn2)
                MyContra = Val(Dg.Rows(i).Cells(6).Value)
            End If
            Dim Narration As String = ""
            Dim isGoesTo As Integer = 0
            isGoesTo = 2
            If txtInvNo.Text <> "" Then
                Narration = "P-EMI- INVNO: " & txtInvNo.Text & ", TYPE: " & txtInvoiceType.Text & ",LOAN: " & TxtLoanAmt.Text & ",PARTY: " & txtpartyName.Text & ",NO: " & Dg.Rows(i).Cells(0).Value
            Else
                Narration = "P-EMI- LOAN: " & TxtLoanAmt.Text & ",PARTY: " & txtpartyName.Text & ",NO: " & Dg.Rows(i).Cells(0).Value
            End If
            ' Journal mode splits each instalment: Dr the party for column 2, Cr the principal
            ' account for column 4 and Cr the interest account for column 3. For example, 1000 =
            ' 800 + 200 gives Dr 1000, Cr 800 and Cr 200, which balances only when column 2 equals
            ' columns 3 and 4 combined.
            If isJournalValue = 1 Then
                lblIsJRL.Text = 1
                If txtInvNo.Text <> "" Then
                    Narration = "P-EMI- INVNO: " & txtInvNo.Text & ", TYPE: " & txtInvoiceType.Text & ",LOAN: " & TxtLoanAmt.Text & ",PARTY: " & txtpartyName.Text & ",NO: " & Dg.Rows(i).Cells(0).Value
                Else
                    Narration = "P-EMI- LOAN: " & TxtLoanAmt.Text & ",PARTY: " & txtpartyName.Text & ",NO: " & Dg.Rows(i).Cells(0).Value
                End If
                SqlStr = "INSERT INTO JOURNAL(MNO,MDATE,MOP,NARRATION,NOOFITEM,CLEARDATE,CSNO)VALUES('" & MyContra & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'C','" & Replace(Narration, "'", "''") & "'," & isGoesTo.ToString & ",#" & Format(MyDate1, "MM\/dd\/yyyy") & "#," & MyContra.ToString & ")"
                KE_ExecuteNonQuery(SqlStr, cn2)

                ' MNO2 is written as 1 on the debit line and 2 on each credit line.
                SqlStr = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)VALUES('" & MyContra.ToString & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'Dr'," & Val(txtPartyNo.Text) & "," & Val(Dg.Rows(i).Cells(2).Value) & ",0,1)"
                KE_ExecuteNonQuery(SqlStr, cn2)

                SqlStr = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)VALUES('" & MyContra.ToString & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'Cr'," & cmbAc.SelectedValue & ",0," & Val(Dg.Rows(i).Cells(4).Value) & ",2)"
                KE_ExecuteNonQuery(SqlStr, cn2)
                SqlStr = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)VALUES('" & MyContra.ToString & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'Cr'," & cmbInterestAc.SelectedValue & ",0," & Val(Dg.Rows(i).Cells(3).Value) & ",2)"
                KE_ExecuteNonQuery(SqlStr, cn2)
            Else
                ' Without journal mode, only interest is posted: Dr the party and Cr the interest
                ' account for column 3, for example 200 each. Principal is not booked by these
                ' journals.
                If txtInvNo.Text <> "" Then
                    Narration = "INTEREST-EMI- INVNO: " & txtInvNo.Text & ", TYPE: " & txtInvoiceType.Text & ",LOAN: " & TxtLoanAmt.Text & ",PARTY: " & txtpartyName.Text & ",NO: " & Dg.Rows(i).Cells(0).Value
                Else
                    Narration = "INTEREST-EMI- LOAN: " & TxtLoanAmt.Text & ",PARTY: " & txtpartyName.Text & ",NO: " & Dg.Rows(i).Cells(0).Value
                End If
                SqlStr = "INSERT INTO JOURNAL(MNO,MDATE,MOP,NARRATION,NOOFITEM,CLEARDATE,CSNO)VALUES('" & MyContra & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'C','" & Replace(Narration, "'", "''") & "'," & isGoesTo.ToString & ",#" & Format(MyDate1, "MM\/dd\/yyyy") & "#," & Val(MyContra) & ")"
                KE_ExecuteNonQuery(SqlStr, cn2)

                SqlStr = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)VALUES('" & MyContra.ToString & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'Dr'," & Val(txtPartyNo.Text) & "," & Val(Dg.Rows(i).Cells(3).Value) & ",0,1)"
                KE_ExecuteNonQuery(SqlStr, cn2)
                SqlStr = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)VALUES('" & MyContra.ToString & "',#" & Format(cdatevar, "MM\/dd\/yyyy") & "#,'Cr'," & cmbInterestAc.SelectedValue & ",0," & Val(Dg.Rows(i).Cells(3).Value) & ",2)"
                KE_ExecuteNonQuery(SqlStr, cn2)
            End If
            ' The match is on EMINO and MONTHNO, so if two grid rows shared a month number, both
            ' detail rows would end up with the later row's journal.
            SqlStr = "UPDATE EMIDETAIL SET JRLNO=" & MyContra.ToString & " WHERE EMINO=" & eminovar & " AND MONTHNO=" & Val(Dg.Rows(i).Cells(0).Value)
            KE_ExecuteNonQuery(SqlStr, cn2)

            SqlStr = "DELETE FROM XXX WHERE SNO='JOURNAL" & MyContra.ToString & "'"
            KE_ExecuteNonQuery(SqlStr, cn2)
        Next

        ' Runs through a direct OleDbCommand. The key is the upper-cased, trimmed serial, so
        ' serial 12 gives 'EMI12'.
        SqlStr = "DELETE FROM XXX WHERE SNO='EMI" & Replace(TxtEmiSno.Text.ToUpper.Trim, "'", "''") & "'"
        KCMD = New Data.OleDb.OleDbCommand
        KCMD = New Data.OleDb.OleDbCommand(SqlStr, cn2)
        KCMD.ExecuteNonQuery()
        KCMD.Dispose()
        ' Called while the connection is still open and before the form fields below are cleared.
        asSendSMS(cn2)
        If cn2.State = ConnectionState.Open Then cn2.Close()
        ' Party and loan fields are cleared and the defaults restored (monthly, journal mode on).
        ' The serial, the grid and the fee boxes keep their values.
        TxtLoanAmt.Text = ""
        txtpartyName.Text = ""
        txtMobile.Text = ""
        txtremarks.Text = ""
        txtInvNo.Text = ""
        rbMonthly.Checked = True
        rbDaily.Checked = False
        CheckBox1.Checked = True

        MsgBox("EMI has been created successfully.", vbInformation, "EMI ENTRY")
        TxtEmiSno.Focus()
        rKEmiRecordAdd = 1
        Exit Function

' Shows the error and closes the connection. No transaction wraps the statements, so rows written
' before the failure stay in the database; the resets that follow only clear local variables.
errVB6:
        MsgBox(Err.Description)
        If Not IsNothing(cn2) Then cn2.Close()
        SqlStr = Nothing
        recCount = 0
        newDT = Nothing
        cn2 = Nothing
        eminovar = 0
        invnovar = Nothing
        pcodevar = 0
        partynamevar = Nothing
        mobilenovar = Nothing
        loanamountvar = 0
        cdatevar = Nothing
        cdatevar = Nothing
        emistartdatevar = Nothing
        interestvar = 0
        noofemivar = 0
        emiamountvar = 0
        remarksvar = Nothing
        rowNovar = 0
        monthNovar = 0
        emimonthvar = Nothing
        emiamountvar1 = 0
        interestamountvar1 = 0
        princepalemi = 0
        ostprincipalvar = 0
        ProcFeeAc = 0
        InterestAc = 0
        EMIAccount = 0
        isJournalValue = 0
        KCMD = Nothing
    End Function

End Class
End Namespace

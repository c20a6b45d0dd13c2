' Loads, deletes and numbers EMI installment plans on a Windows form backed by an OLE DB database.
' Each change to TxtEmiSno runs rKEmiRecordRead, which fills the schedule grid from EMIDETAIL and
' the header fields from EMI joined to PARTY, then disables modify and delete once any installment
' shows a paid amount. rkEmiRecordDelete refuses plans with paid installments and otherwise
' removes the plan, its detail rows and the linked money and journal entries, then rewrites the
' plan number so the read runs again. asNewNumber and asNewNumberEMI reserve the next free number
' by inserting a row into table xxx tagged with the computer name, and rKEmiRecordRead deletes
' this machine's other EMI reservations. The read and delete routines open and close their own
' connection from lblConStr, while the numbering and autocomplete helpers use a connection passed
' in.
Imports System
Imports System.Data
Imports System.Data.DataTable
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.DateAndTime
Namespace pmsCommonNet4
Partial Public Class asMakeEMI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads the plan whose number is in TxtEmiSno; with no header row in EMI it resets the form to
    ''' new-entry defaults. Resume Next skips any failing statement, so a bad column value leaves
    ''' that control as it was and the rest still loads.
    ''' </summary>
    Private Sub rKEmiRecordRead()
        On Error Resume Next

        ' Both buttons start enabled; the branches below decide their final state.
        BtnAccept.Enabled = True
        BtnDelete.Enabled = True

        Dim asSql As String = ""

        Dim mR As Integer = 0
        Dim mn As Integer = 0
        Dim dT As New DataTable
        tssNote.Text = ""


        Dim cn As New OleDbConnection
        cn.ConnectionString = Me.lblConStr.Text
        If cn.State = 0 Then cn.Open()

        Dim asAdAmount As Double = 0
        Dim asEmino As Integer = 0

        ' Val keeps only a leading number, so "12A" reads plan 12 and an empty box reads plan 0.
        asEmino = Val(TxtEmiSno.Text)

        ' The grid copies columns 0 to 5 of this select by position, so reordering them changes
        ' what each grid column shows; jrlno and paid are read by name.
        asSql = "Select MONTHNO as [Month],EMIMONTH as [EMI Month],EMIAMOUNT as [EMI]," _
        & "INTERESTAMOUNT as [Interest], PRINCIPALEMIAMOUNT as [Princial Repayment],OSTPRINCIPAL as [OST Principal], jrlno,paid " _
        & " from EMIDETAIL where EMINO=" & asEmino & " Order By Monthno"

        dT = KE_as_TableDataListInDataTable(asSql, cn)

        mR = dT.Rows.Count

        ' The grid is filled by adding unbound rows, so any data binding is dropped before the
        ' rows are cleared.
        Dg.DataSource = Nothing
        Dg.Rows.Clear()

        If mR > 0 Then
            For jL = 0 To dT.Rows.Count - 1
                Dg.Rows.Add()
                Dg.Item(0, Dg.RowCount - 1).Value = dT.Rows(jL).Item(0)
                Dg.Item(1, Dg.RowCount - 1).Value = Format(dT.Rows(jL).Item(1), "dd/MM/yyyy")
                Dg.Item(2, Dg.RowCount - 1).Value = dT.Rows(jL).Item(2)
                Dg.Item(3, Dg.RowCount - 1).Value = dT.Rows(jL).Item(3)
                Dg.Item(4, Dg.RowCount - 1).Value = dT.Rows(jL).Item(4)
                Dg.Item(5, Dg.RowCount - 1).Value = dT.Rows(jL).Item(5)
                Dg.Item(6, Dg.RowCount - 1).Value = dT.Rows(jL).Item("jrlno")

                'delete, modify button disable in case if 1 or more EMI paid
                If asAdAmount = 0 Then
                    If dT.Rows(jL).Item("paid") > 0 Then
                        asAdAmount = dT.Rows(jL).Item("paid")
                    End If
                End If
            Next
        End If
        mn = Dg.RowCount.ToString()
        Me.lblNOItem.Text = Val(mn)
        dT.Dispose()

        ' Second query: the plan header with display names for its three linked accounts.
        dT = New DataTable
        ' LEFT JOINs keep the header even when an account code has no PARTY row; the matching name
        ' column is then null.
        asSql = "select EMI.*, PARTYPROC.PNAME AS PROCNAME, PARTYINT.PNAME AS INTPARTYNAME,PARTYEMI.PNAME AS PARTYEMINAME " _
            & " from ((EMI LEFT JOIN PARTY AS PARTYPROC ON EMI.PROCFREEAC=PARTYPROC.PCODE)  LEFT JOIN PARTY AS PARTYINT ON EMI.INTERESTAC=PARTYINT.PCODE)  " _
            & " LEFT JOIN PARTY AS PARTYEMI ON EMI.EMIACCOUNT=PARTYEMI.PCODE " _
            & " where EMINO=" & asEmino & ""

        dT = KE_as_TableDataListInDataTable(asSql, cn)

        mR = dT.Rows.Count

        If mR > 0 Then
            ' Null header columns become an empty string or 0 in the matching control.
            If IsDBNull((dT.Rows(0).Item("INVNO"))) Then
                txtInvNo.Text = ""
            Else
                txtInvNo.Text = dT.Rows(0).Item("INVNO")
            End If

            If IsDBNull((dT.Rows(0).Item("PCODE"))) Then
                txtPartyNo.Text = 0
            Else
                txtPartyNo.Text = dT.Rows(0).Item("PCODE")
            End If

            If IsDBNull((dT.Rows(0).Item("PARTYNAME"))) Then
                txtpartyName.Text = ""
            Else
                txtpartyName.Text = dT.Rows(0).Item("PARTYNAME")
            End If

            If IsDBNull((dT.Rows(0).Item("MOBILENO"))) Then
                txtMobile.Text = ""
            Else
                txtMobile.Text = dT.Rows(0).Item("MOBILENO")
            End If
            If IsDBNull((dT.Rows(0).Item("LOANAMOUNT"))) Then
                TxtLoanAmt.Text = 0
            Else
                TxtLoanAmt.Text = dT.Rows(0).Item("LOANAMOUNT")
            End If
            If IsDBNull((dT.Rows(0).Item("CREATEDATE"))) Then
                txtEmiDate.Text = ""
            Else
                txtEmiDate.Text = dT.Rows(0).Item("CREATEDATE")
            End If
            If IsDBNull((dT.Rows(0).Item("EMISTARTDATE"))) Then
                DtpEmiDate.Text = ""
            Else
                DtpEmiDate.Text = dT.Rows(0).Item("EMISTARTDATE")
            End If

            If IsDBNull((dT.Rows(0).Item("RATEOFINTEREST"))) Then
                txtInterest.Text = 0
            Else
                txtInterest.Text = dT.Rows(0).Item("RATEOFINTEREST")
            End If


            ' A null EMITYPE is treated as monthly; any value other than D or M leaves both radio
            ' buttons as they were.
            Dim asEmitype As String = ""
            If IsDBNull((dT.Rows(0).Item("EMITYPE"))) Then
                asEmitype = "M"
            Else
                asEmitype = dT.Rows(0).Item("EMITYPE")
            End If
            If asEmitype = "D" Then
                rbDaily.Checked = True
                rbMonthly.Checked = False
            ElseIf asEmitype = "M" Then
                rbDaily.Checked = False
                rbMonthly.Checked = True
            End If

            If IsDBNull((dT.Rows(0).Item("NOIFEMI"))) Then
                TxtEmiNo.Text = 0
            Else
                TxtEmiNo.Text = dT.Rows(0).Item("NOIFEMI")
            End If
            If IsDBNull((dT.Rows(0).Item("EMIAMOUNTMONTHLY"))) Then
                TxtEmiAmtGen.Text = 0
            Else
                TxtEmiAmtGen.Text = dT.Rows(0).Item("EMIAMOUNTMONTHLY")
            End If

            If IsDBNull((dT.Rows(0).Item("REMARKS"))) Then
                txtremarks.Text = ""
            Else
                txtremarks.Text = dT.Rows(0).Item("REMARKS")
            End If

            ' FindStringExact returns -1 when no item matches, which clears the selection; a null
            ' CALCULATIONON makes the call fail and Resume Next leaves the old selection.
            cmbCalculationOn.SelectedIndex = cmbCalculationOn.FindStringExact(dT.Rows(0).Item("CALCULATIONON"))
            ' ToString on a null gives an empty string, which Val turns into 0, so the box shows
            ' 0.00; a stored 150.5 shows 150.50.
            txtProcFee.Text = Format(Val(dT.Rows(0).Item("PROCESSINGFEE").ToString()), "########0.00")
            If IsDBNull((dT.Rows(0).Item("EMIDUEDATEDAY"))) Then
                txtDay.Text = ""
            Else
                txtDay.Text = dT.Rows(0).Item("EMIDUEDATEDAY")
            End If
            If Not IsDBNull((dT.Rows(0).Item("PROCFEEMNO"))) Then
                txtProcFeeMNO.Text = dT.Rows(0).Item("PROCFEEMNO")
            Else
                txtProcFeeMNO.Text = ""
            End If
            If Not IsDBNull((dT.Rows(0).Item("PROCFEEJRL"))) Then
                txtProcFeeJRL.Text = dT.Rows(0).Item("PROCFEEJRL")
            Else
                txtProcFeeJRL.Text = ""
            End If

            ' An account code of 0 or less means none was set; otherwise the combo item is found
            ' by the joined party name, not by code.
            If dT.Rows(0).Item("PROCFREEAC") > 0 Then
                cmbProcFeeAc.SelectedIndex = cmbProcFeeAc.FindStringExact(dT.Rows(0).Item("PROCNAME"))
            Else
                cmbProcFeeAc.SelectedIndex = -1
            End If

            If dT.Rows(0).Item("INTERESTAC") > 0 Then
                cmbInterestAc.SelectedIndex = cmbInterestAc.FindStringExact(dT.Rows(0).Item("INTPARTYNAME"))
            Else
                cmbInterestAc.SelectedIndex = -1
            End If

            lblEMIAmount.Text = Format(Val(dT.Rows(0).Item("TOTALEMIAMOUNT").ToString()), "#######0.00")
            lblInterest.Text = Format(Val(dT.Rows(0).Item("INTERESTAMOUNT").ToString()), "#######0.00")

            ' ISJOURNAL = 1 shows the EMI account picker. Unchecking fires
            ' CheckBox1_CheckedChanged, which hides it only when the check state actually changes.
            If dT.Rows(0).Item("ISJOURNAL") = 1 Then
                CheckBox1.Checked = True
                Label27.Visible = True
                cmbAc.Visible = True
                cmbAc.SelectedIndex = cmbAc.FindStringExact(dT.Rows(0).Item("PARTYEMINAME"))
            Else
                CheckBox1.Checked = False
            End If

            ' The caption marks the form as editing an existing plan.
            BtnAccept.Text = "&Modify"

            ' A positive paid amount locks both buttons and explains why in the status strip.
            If asAdAmount > 0 Then
                BtnAccept.Enabled = False
                BtnDelete.Enabled = False
                tssNote.Text = "You Can Not Modify/Delete As EMI Is Adjusted!"
            Else
                BtnAccept.Enabled = True
                BtnDelete.Enabled = True
            End If

            ' The paid check just below overrides this for BtnDelete, so delete ends enabled
            ' exactly when nothing is paid, whatever lblCallingType holds.
            If Val(lblCallingType.Text) = 0 Then
                BtnDelete.Enabled = True
            Else
                BtnDelete.Enabled = False
            End If

            'no delete allowed if any of installment was paid
            If asAdAmount > 0 Then
                BtnDelete.Enabled = False
            Else
                BtnDelete.Enabled = True
            End If

        Else

            ' Only calling type 0 clears party, invoice, loan and mobile; other calling types keep
            ' the values already on the form.
            If Val(lblCallingType.Text) = 0 Then
                txtpartyName.Text = ""
                txtPartyNo.Text = ""
                txtInvNo.Text = ""
                TxtLoanAmt.Text = ""
                txtMobile.Text = ""
                txtremarks.Text = ""

            End If


            ' New plans default to today for both the creation and start dates.
            txtEmiDate.Text = Format(Now.Date, "dd/MM/yyyy")
            DtpEmiDate.Text = Format(Now.Date, "dd/MM/yyyy")
            txtInterest.Text = ""
            TxtEmiNo.Text = ""
            TxtEmiAmtGen.Text = ""
            txtremarks.Text = ""
            rbMonthly.Checked = True

            rbDaily.Checked = False
            cmbCalculationOn.SelectedIndex = 0
            txtProcFee.Text = ""
            txtDay.Text = ""
            txtProcFeeMNO.Text = ""
            txtProcFeeJRL.Text = ""
            cmbProcFeeAc.SelectedIndex = -1
            cmbInterestAc.SelectedIndex = -1
            lblEMIAmount.Text = ""
            lblInterest.Text = ""
            ' New plans default to journal posting with the first EMI account in the list.
            CheckBox1.Checked = True
            Label27.Visible = True
            cmbAc.Visible = True
            cmbAc.SelectedIndex = 0


            BtnAccept.Text = "&Accept"


            ' An unsaved plan has nothing to delete.
            BtnDelete.Enabled = False

        End If

        dT.Dispose()

        Dim cm As New Microsoft.VisualBasic.Devices.Computer()
        ' Removes every xxx reservation made from this computer except the one for the shown
        ' number; with TxtEmiSno "7" only "EMI7" is kept. UCASE makes the computer-name match
        ' case-insensitive, and quotes are doubled to keep the SQL literal intact.
        asSql = "delete from xxx where sno<>'EMI" & Replace(TxtEmiSno.Text.Trim, "'", "''") & "' AND UCASE(CL)='" & Replace(cm.Name.ToUpper, "'", "''") & "'"
        KE_ExecuteNonQuery(asSql, cn)

        If cn.State = ConnectionState.Open Then
            If Not IsNothing(cn) Then
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Asks for confirmation and refuses when any installment has a paid amount. The money and
    ''' journal rows are deleted before EMIDETAIL and EMI because their subqueries read PROCFEEMNO,
    ''' PROCFEEJRL and JRLNO from those rows; deleting EMI first would leave them matching nothing.
    ''' </summary>
    Private Sub rkEmiRecordDelete()
        ' A failing statement shows its error and ends the delete without the success message.
        On Error GoTo errVB6

        Dim asSql As String = ""

        Dim asMsg As String = ""
        asMsg = "Are you sure to DELETE current EMI?"

        If MessageBox.Show(asMsg, "Delete EMI", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then Exit Sub


        Dim cn As New OleDbConnection
        cn.ConnectionString = Me.lblConStr.Text
        If cn.State = 0 Then cn.Open()

        Dim asEmino As Integer = 0

        asEmino = Val(TxtEmiSno.Text)

        Dim totPaid As Double = 0
        ' SUM over no rows gives null, which is read as 0, so a plan with no detail rows can still
        ' be deleted.
        asSql = "SELECT SUM(PAID) AS TOTPAID FROM EMIDETAIL WHERE EMINO=" & asEmino.ToString()
        Dim dt As New DataTable
        dt = KE_as_TableDataListInDataTable(asSql, cn)
        If dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0).Item("TOTPAID")) Then totPaid = dt.Rows(0).Item("TOTPAID")
        End If
        If totPaid > 0 Then
            MsgBox("Sorry! Can not DELETE current EMI as some of Installments was/were paid.")
            If Not IsNothing(cn) Then
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
            End If
            Exit Sub
        End If

        'delete proc fee charged entries if any
        asSql = "DELETE FROM [MONEY] WHERE MNO=(SELECT PROCFEEMNO FROM EMI WHERE EMINO=" & asEmino.ToString() & ")"
        KE_ExecuteNonQuery(asSql, cn)

        asSql = "DELETE FROM [MONEYDETAIL] WHERE MNO=(SELECT PROCFEEMNO FROM EMI WHERE EMINO=" & asEmino.ToString() & ")"
        KE_ExecuteNonQuery(asSql, cn)

        ' The processing-fee journal is found through PROCFEEJRL, the same way.
        asSql = "DELETE FROM [JOURNAL] WHERE MNO=(SELECT PROCFEEJRL FROM EMI WHERE EMINO=" & asEmino.ToString() & ")"
        KE_ExecuteNonQuery(asSql, cn)

        asSql = "DELETE FROM [JOURNALDETAIL] WHERE MNO=(SELECT PROCFEEJRL FROM EMI WHERE EMINO=" & asEmino.ToString() & ")"
        KE_ExecuteNonQuery(asSql, cn)

        ' Each installment's own journal is found through JRLNO in EMIDETAIL; IN covers all
        ' installments at once.
        asSql = "DELETE FROM [JOURNAL] WHERE MNO IN (SELECT JRLNO FROM EMIDETAIL WHERE EMINO=" & asEmino.ToString() & ")"
        KE_ExecuteNonQuery(asSql, cn)

        asSql = "DELETE FROM [JOURNALDETAIL] WHERE MNO IN (SELECT JRLNO FROM EMIDETAIL WHERE EMINO=" & asEmino.ToString() & ")"
        KE_ExecuteNonQuery(asSql, cn)

        ' EMIDETAIL goes before EMI, after every subquery above has used them.
        asSql = "Delete * from EMIDETAIL where EMINO=" & asEmino & ""
        KE_ExecuteNonQuery(asSql, cn)
        asSql = ""

        asSql = "Delete * from EMI where EMINO=" & asEmino & ""
        KE_ExecuteNonQuery(asSql, cn)

        ' The connection is closed before the message box, which blocks until the user responds.
        If cn.State = ConnectionState.Open Then
            If Not IsNothing(cn) Then
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
            End If
        End If
        'reset emi

        MsgBox("EMI " & asEmino.ToString() & " has been deleted successfully.")

        ' Clearing and then restoring the number fires TextChanged twice; the second read finds no
        ' header and resets the form to a new plan with the same number.
        TxtEmiSno.Text = ""
        TxtEmiSno.Text = asEmino.ToString()
        TxtLoanAmt.Focus()
        Exit Sub

' The statements run one by one with no transaction, so any delete that ran before the error stays
' applied.
errVB6:
        MsgBox(Err.Description)
        If Not IsNothing(cn) Then cn.Close()
    End Sub

    ''' <summary>
    ''' Every change reloads, including the text the delete routine writes back.
    ''' </summary>
    Private Sub TxtEmiSno_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtEmiSno.TextChanged

        On Error Resume Next

        rKEmiRecordRead()

    End Sub

    ''' <summary>
    ''' The user log entry is written after rkEmiRecordDelete returns, including when the user
    ''' answered No or the delete was refused.
    ''' </summary>
    Private Sub BtnDelete_Click(sender As System.Object, e As System.EventArgs) Handles BtnDelete.Click
        On Error Resume Next

        Dim asUl As New List(Of UserLogModel)
        rkEmiRecordDelete()
        ' Records the action, the plan number and the module over the form's connection string.
        Common.WriteUserlog_Thread("EMI DELETE", TxtEmiSno.Text, "ACCOUNTS", "", "", "", "", "", Nothing, 3, 0, Me.lblConStr.Text)
    End Sub

    ''' <summary>
    ''' Returns True when the box holds nothing but its empty mask: the text is compared with what a
    ''' freshly cleared box shows under the same mask. P_Type 1 uses a time mask and any other value
    ''' a date mask; the result is False otherwise.
    ''' </summary>
    Private Function IsNullMskDate(P_Msk As MaskedTextBox, Optional P_Type As Long = 0) As Boolean
        On Error Resume Next
        Dim asValue1 As String
        Dim asValue2 As String
        If P_Type = 1 Then
            asValue1 = P_Msk.Text
            ' Removing the mask before clearing lets the text become truly empty, so reapplying
            ' the mask gives the blank masked rendering to compare with.
            P_Msk.Mask = ""
            P_Msk.Text = ""
            P_Msk.Mask = "##:## >??"
            asValue2 = P_Msk.Text
            ' The user's text is put back, but the mask stays set to the one used for the
            ' comparison.
            P_Msk.Text = asValue1
            If asValue1 = asValue2 Then
                IsNullMskDate = True
            End If
        Else
            asValue1 = P_Msk.Text
            P_Msk.Mask = ""
            P_Msk.Text = ""
            P_Msk.Mask = "##/##/####"
            asValue2 = P_Msk.Text
            P_Msk.Text = asValue1
            If asValue1 = asValue2 Then
                IsNullMskDate = True
            End If
        End If
    End Function

    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        On Error Resume Next
        ' sender is read late-bound, so this works for any control with a checked property.
        If sender.checked = True Then
            Label27.Visible = True
            cmbAc.Visible = True
        Else
            Label27.Visible = False
            cmbAc.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Starts from the highest numeric value of NoField in TabelName plus one, skips numbers
    ''' already reserved in xxx as TextToCheck followed by the number, reserves the first free one
    ''' and returns it. With a highest value of 41 and "P42" already reserved, it returns 43 and
    ''' inserts "P43".
    ''' </summary>
    Private Function asNewNumber(TabelName As String, NoField As String, TextToCheck As String, asCon As OleDb.OleDbConnection) As String

        Dim strPrcName As String = ""
        strPrcName = SystemInformation.ComputerName
        Dim dtcurdate As Date = New Date
        dtcurdate = Today.Date
        Dim dtctime As Date = New Date
        ' The formatted time string is converted back to a Date, so only the time of day is kept
        ' for the Time column.
        dtctime = Format(Now, "h:m:s")
        Dim asStr As String = TextToCheck

        Dim tmpStr As String = ""
        Dim asNewNumber1 As String = ""
        tmpStr = "Select max(val(" & NoField & ")) from " & TabelName

        Dim cmd As New OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand(tmpStr, asCon)
        Dim asReader As OleDb.OleDbDataReader = cmd.ExecuteReader
        ' MAX returns one row even on an empty table, so the null check is what gives the first
        ' number 1.
        If asReader.HasRows Then
            asReader.Read()
            If IsDBNull(asReader.Item(0)) Then
                asNewNumber1 = 1
            Else
                asNewNumber1 = Val(asReader.Item(0)) + 1
            End If
        Else
            asNewNumber1 = 1
        End If

        Dim tmpNo As String = ""
        Dim tmpStr1 As String = ""

        tmpNo = asNewNumber1
        Dim dt1 As New DataTable
        ' Each pass tries the next number until no reservation row matches.
        Do
            tmpStr = "Select [No] from xxx where [sno]='" & Replace(TextToCheck, "'", "''") & tmpNo & "'"
            dt1 = KE_as_TableDataListInDataTable(tmpStr, asCon)
            If dt1.Rows.Count = 0 Then
                Exit Do
            End If
            tmpNo = (Val(tmpNo) + 1).ToString
            dt1.Dispose()
        Loop

        tmpNo = tmpNo.ToString

        tmpStr1 = asStr & tmpNo.ToString
        Dim asbType As String = ""
        asbType = tmpNo.ToString
        dt1.Dispose()
        tmpStr = ""
        tmpStr = "Insert into xxx ([Sno],[Name],[No],[CL],[Date],[Time])" _
        & "values('" & Replace(tmpStr1, "'", "''") & "','" & Replace(TextToCheck, "'", "''") & "','" & asbType & "','" & Replace(strPrcName, "'", "''") & "','" & Format(dtcurdate, "MM\/dd\/yyyy") & "','" & dtctime & "')"
        KE_ExecuteNonQuery(tmpStr, asCon)

        asNewNumber = tmpNo.ToString.Trim

    End Function
    ''' <summary>
    ''' Works like asNewNumber with the fixed prefix EMI, starting from the highest EMINO in EMI
    ''' plus one.
    ''' </summary>
    Private Function asNewNumberEMI(asCon As OleDb.OleDbConnection) As String

        Dim strPrcName As String = ""
        strPrcName = SystemInformation.ComputerName.ToString
        Dim dtcurdate As Date = New Date
        dtcurdate = Today.Date
        Dim dtctime As Date = New Date
        dtctime = Format(Now, "h:m:s")
        Dim asStr As String = "EMI"

        Dim tmpStr As String = ""
        Dim asNewNumber1 As String = ""
        tmpStr = "Select max(EMINO) from EMI"

        Dim cmd As New OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand(tmpStr, asCon)
        Dim asReader As OleDb.OleDbDataReader = cmd.ExecuteReader
        If asReader.HasRows Then
            asReader.Read()
            ' A null MAX becomes 0, so the first plan gets number 1.
            asNewNumber1 = Val(If(IsDBNull(asReader.Item(0)), 0, asReader.Item(0))) + 1
        Else
            asNewNumber1 = 1
        End If

        Dim tmpNo As String = ""
        Dim tmpStr1 As String = ""


        tmpNo = asNewNumber1
        Dim dt1 As New DataTable
        Do
            ' The EMI prefix matches the pattern rKEmiRecordRead deletes, so reservations made
            ' here are the ones it clears for this computer.
            tmpStr = "Select [No] from xxx where [sno]='EMI" & tmpNo & "'"
            dt1 = KE_as_TableDataListInDataTable(tmpStr, asCon)
            If dt1.Rows.Count = 0 Then
                Exit Do
            End If
            tmpNo = (Val(tmpNo) + 1).ToString
            dt1.Dispose()
        Loop

        tmpNo = tmpNo.ToString

        tmpStr1 = asStr & tmpNo.ToString
        Dim asbType As String = ""
        asbType = tmpNo.ToString
        dt1.Dispose()
        tmpStr = ""
        tmpStr = "Insert into xxx ([Sno],[Name],[No],[CL],[Date],[Time])" _
        & "values('" & tmpStr1 & "','EMI','" & asbType & "','" & Replace(strPrcName, "'", "''") & "','" & Format(dtcurdate, "MM\/dd\/yyyy") & "','" & dtctime & "')"
        KE_ExecuteNonQuery(tmpStr, asCon)

        asNewNumberEMI = tmpNo.ToString.Trim

    End Function

    ''' <summary>
    ''' Loads autocomplete lists: party entries as "name     Mobile: phone     Code: pcode", which
    ''' txtpartyName_Validating parses, and sale invoice numbers with the highest CSNO first.
    ''' </summary>
    Private Sub asLoadAutoComplete(asCon As OleDb.OleDbConnection)

        Dim asQry As String = ""
        Dim dt As New DataTable

        ' The iif turns a null phone1 into an empty string; with + concatenation a null would make
        ' the whole entry null.
        asQry = "select pname+'     Mobile: '+iif(phone1 is null,'',phone1)+ '     Code: '+ ltrim(rtrim(str(pcode))) AS PARTYNAME from party where accounttype=1 order by pname"
        dt = KE_as_TableDataListInDataTable(asQry, asCon)
        Dim asauto As New AutoCompleteStringCollection
        For Each cRow As DataRow In dt.Rows
            asauto.Add(cRow(0))
        Next
        txtpartyName.AutoCompleteCustomSource = asauto

        txtInvoiceType.Text = "SALE"

        asQry = "SELECT INVNO FROM SALE ORDER BY CSNO DESC"
        dt = New DataTable
        dt = KE_as_TableDataListInDataTable(asQry, asCon)
        Dim asAuto1 As New AutoCompleteStringCollection
        For Each cRow As DataRow In dt.Rows
            asAuto1.Add(cRow(0))
        Next

        txtInvNo.AutoCompleteCustomSource = asAuto1

    End Sub


    ''' <summary>
    ''' Runs only when lblCallingType is not "1" and the text contains "MOBILE:", meaning an
    ''' autocomplete entry was picked. Splitting the uppercased text on "CODE: " gives the code; for
    ''' "ABC     Mobile: 98     Code: 12" asAR(1) is "12", so the party number becomes 12.
    ''' </summary>
    Private Sub txtpartyName_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txtpartyName.Validating

        If lblCallingType.Text <> "1" Then

            If txtpartyName.Text <> "" Then

                'this code will execute when user select from autocomplete list
                If InStr(txtpartyName.Text.ToUpper, "MOBILE:") > 0 Then
                    Dim asAR() As String = Split(txtpartyName.Text.ToUpper, "CODE: ")
                    txtPartyNo.Text = Val(asAR(1))

                    Dim sql As String = ""

                    Dim cm As OleDb.OleDbConnection = New OleDb.OleDbConnection()
                    cm.ConnectionString = Me.lblConStr.Text
                    cm.Close()
                    sql = "select PNAME,phone1 from party where pcode=" & Val(txtPartyNo.Text)
                    Dim dt As New DataTable
                    dt = KE_as_TableDataListInDataTable(sql, cm)
                    If dt.Rows.Count > 0 Then
                        If Not IsDBNull(dt.Rows(0).Item("phone1")) Then txtMobile.Text = dt.Rows(0).Item("phone1")
                        ' Replacing the entry with the plain party name means the "MOBILE:" test
                        ' fails on later validations, so the lookup runs once for each pick.
                        If IsDBNull(dt.Rows(0).Item("PNAME")) Then txtpartyName.Text = "" Else txtpartyName.Text = dt.Rows(0).Item("PNAME")

                    End If
                    If cm IsNot Nothing Then If cm.State = ConnectionState.Closed Then cm.Close()

                End If

            End If

        End If

    End Sub


End Class
End Namespace

' Records penalties on overdue loan interest. For the party in TextBox2 it lists interest entries
' past their grace days and prices each row from the party's loan allotment fine settings. The
' checked rows are saved into Penalty and PenaltyDetail with a two-line journal that debits the
' party and credits the penalty account. Controls hold the shared state: TextBox2_TextChanged
' fills the fine-setting labels that CalculatePenalty reads, and btnok_Click or LoanPenaltyRead
' sets txtPenaltyAc for AcceptLoanPenalty. Any change to TxtSno reloads that number through
' LoanPenaltyRead, which switches btnaccept to "&Modify" when a saved penalty exists.
Imports System.Data.OleDb
Imports System.Data
Imports System.Globalization
Imports pmsEssGbNet
Imports System.Windows.Forms

Namespace pmsCommonNet4
Public Class frmLoanPenalty
    ''' <summary>
    ''' Form-owned connection opened in Load and closed by btnclose. Every command in this form runs
    ''' on it, so it must be open before delete, accept, journal or lookup code runs.
    ''' </summary>
    Dim asCon As New OleDbConnection
    ''' <summary>
    ''' Used only by CreateJournalForPenalty to obtain and register the next journal number.
    ''' </summary>
    Dim pmsessgballJournal As New pmsEssGbNetAll
    ''' <summary>
    ''' Any exception from opening the allotment screen is caught and dropped, so a failure shows no
    ''' message.
    ''' </summary>
    Private Sub Panel1_Click(sender As Object, e As EventArgs) Handles Panel1.Click, lblCreateNew1.Click, lblCreateNew.Click
        Try
            Dim xmlObj As New xmlUtility
            xmlObj.pmsOpenCreateLoanAllotment(lblConStr.Text, Nothing)
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' FRM is untyped and late-bound, so it must expose TxtSno and lblConStr. Detail rows are
    ''' deleted first; if that fails, the journal and header are left untouched.
    ''' </summary>
    Public Sub Sk_DeleteLoanPenalty(ByVal FRM)
        ' FRM Means ByVal FRM As Form
        ' Common Routine For Delete LoanPenalty
        Dim Strsql As String = String.Empty, SNo As Integer
        Dim ReturnVal As Integer
        Dim Cmd As New OleDbCommand
        Strsql = "Delete from [PenaltyDetail] where Sno = " & Val(FRM.TxtSno.Text) & ""
        Cmd = New OleDbCommand(Strsql, asCon)
        Try
            ReturnVal = Cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try


        Strsql = "Delete from Penalty where Sno = " & Val(FRM.TxtSno.Text) & ""
        Cmd = New OleDbCommand(Strsql, asCon)
        Try
            ' The journal number lives only on the Penalty header, so it has to be read before the
            ' header is deleted on the next line. If no header exists, the lookup yields nothing
            ' and DeleteJournal skips.
            DeleteJournal(PenaltyJournalNo(Val(FRM.TxtSno.Text)))
            ReturnVal = Cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try

        ' Action code 3 marks a delete in the user log; AcceptLoanPenalty uses 1 for entry and 2
        ' for edit.
        Common.WriteUserlog("Loan Penalty Delete", FRM.TxtSno.Text.Trim, "ACCOUNTS", "", "", "", "", "", Nothing, 3, 0, FRM.lblConStr.Text.Trim)
        ' Each assignment that changes TxtSno fires TxtSno_TextChanged, which reloads via
        ' LoanPenaltyRead. The newly generated number is overwritten at once. Restoring the
        ' deleted number finds no rows, so the form is left cleared in Accept mode on that number.
        SNo = FRM.TxtSno.Text
        FRM.TxtSno.Text = ""
        FRM.TxtSno.Text = PmsLoanV4Global.SK_NewMultiIntSNo("Sno", "Penalty", PmsLoanV4Global.G_con, "", "")
        FRM.TxtSno.Text = SNo
        FRM.TxtSno.Focus()
    End Sub

    Private Sub btndelete_Click(sender As Object, e As EventArgs) Handles btndelete.Click
        ' Errors raised inside Sk_DeleteLoanPenalty outside its own Try blocks come back here and
        ' are ignored.
        On Error Resume Next
        Dim reply As String = String.Empty

        reply = MsgBox("Delete ???" & Chr(13) & "Are You Sure ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If reply = vbYes Then
            Sk_DeleteLoanPenalty(Me)
        End If
    End Sub

    Private Sub btnaccept_Click(sender As Object, e As EventArgs) Handles btnaccept.Click
        AcceptLoanPenalty(Me)
    End Sub
    ''' <summary>
    ''' The frm argument is read late-bound, but the body also reads this form's own controls
    ''' directly, so it is called with Me. Order of work: check the party, total the checked
    ''' penalties, drop the old journal when modifying, write a new journal, and replace the detail
    ''' rows. It then replaces the header row with the new journal number and logs the action.
    ''' </summary>
    Public Sub AcceptLoanPenalty(ByVal frm)
        Dim ReturnVal As Integer, StrSql As String = String.Empty
        Dim Cmd As New OleDbCommand, Totalamt
        If TxtPartyName.Text = "" Then
            MsgBox("Please Select The PartyName ???", MsgBoxStyle.Information)
            TxtPartyName.Focus()
            Exit Sub
        End If

        Dim ReceiveJNo As String = String.Empty
        Dim totalpenal As Double = 0
        Dim RowNumber As Integer
        ' Totalamt is an untyped variable that starts as Nothing. Rows whose Column7 value is
        ' False or never set compare equal to False and are skipped. Example: two ticked rows of
        ' 12.5 and 7.5 give 20 for the journal.
        For RowNumber = 0 To Me.dg.Rows.Count - 1
            If Me.dg.Rows(RowNumber).Cells("Column7").Value = False Then
            Else
                Totalamt = Totalamt + Val(dg.Rows(RowNumber).Cells("Column5").Value.ToString())
            End If

        Next
        ' In modify mode the header still holds the previous JRLNo here, so the old voucher is
        ' removed before a new one is made.
        If frm.btnaccept.Text = "&Modify" Then
            DeleteJournal(PenaltyJournalNo(Val(TxtSno.Text.Trim)))
        End If
        ' The journal is written before any detail or header row. For that reason, each failure
        ' path below deletes it again using ReceiveJNo. No Try surrounds this call, so an error
        ' inside it ends the method with nothing else saved.
        ReceiveJNo = CreateJournalForPenalty(Val(txtPenaltyAc.Text), Val(TextBox2.Text), Totalamt)
        ' Existing detail rows for this number are cleared, so both Accept and Modify write the
        ' full set afresh.
        Cmd = New OleDbCommand("Delete From PenaltyDetail where Sno = ?", asCon)
        Cmd.Parameters.AddWithValue("?", Val(TxtSno.Text.Trim))
        ReturnVal = Cmd.ExecuteNonQuery

        For introw = 0 To Me.dg.RowCount - 1
            ' Only rows ticked in the first column, the one cbAll toggles, are stored.
            If dg.Rows(introw).Cells(0).Value = False Then
                Continue For
            End If

            ' Grid dates are day-first text. ToJetDate turns them into month-first text inside #
            ' delimiters, which is the order Access date literals are read in.
            StrSql = "INSERT INTO PenaltyDetail(Sno,PrincipalAmount,InterestAmount,PenaltyAmount,DueDate,LoanDate) Values(" & Val(TxtSno.Text.Trim) & "," & dg.Rows(introw).Cells("Column2").Value & "," & dg.Rows(introw).Cells("Column3").Value & "," & dg.Rows(introw).Cells("Column5").Value & ",#" & ToJetDate(dg.Rows(introw).Cells("Column4").Value) & "#,#" & ToJetDate(dg.Rows(introw).Cells("Column1").Value) & "#)"
            Cmd = New OleDbCommand(StrSql, asCon)
            Try
                ReturnVal = Cmd.ExecuteNonQuery
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
                ' Only the journal is rolled back; detail rows inserted before the failing one
                ' remain.
                DeleteJournal(ReceiveJNo)
                Exit Sub
            End Try

        Next
        ' The loan id comes from the first grid row whether or not it is ticked. The grid must
        ' hold at least one row here, and a penalty spanning several loans stores just this one.
        Dim LoanIDForPenalty As Integer = Me.dg.Rows(0).Cells("Column8").Value ' For multiaccept case'
        ' The header is replaced rather than updated. A failure here is ignored, since a new entry
        ' has no row to delete.
        StrSql = "Delete * From Penalty where Sno =" & Val(CType(frm.TxtSno.Text, Object)) & ""
        Cmd = New OleDbCommand(StrSql, asCon)
        Try
            ReturnVal = Cmd.ExecuteNonQuery
        Catch ex As Exception

        End Try


        ' TotalAmount comes from txttotalpenaltyamt, the total of all listed rows, not the
        ' ticked-row sum used for the journal. SDate is stored as the quoted day-first text typed
        ' in txtpenaltydate.
        StrSql = "INSERT INTO Penalty (Sno,Pcode,TotalAmount,SDate,JRLNo,LoanId) Values(" & Val(CType(frm.TxtSno.Text, Object)) & "," & Val(CType(frm.TextBox2.Text.trim, Object)) & "," & Val(CType(frm.txttotalpenaltyamt.Text.ToString(), Object)) & ",'" & frm.txtpenaltydate.Text.Trim & "'," & ReceiveJNo & "," & LoanIDForPenalty & ")"
        Cmd = New OleDbCommand(StrSql, asCon)
        Try
            ReturnVal = Cmd.ExecuteNonQuery
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            DeleteJournal(ReceiveJNo)
            Exit Sub
        End Try

        Common.WriteUserlog(IIf(frm.btnaccept.Text = "&Accept", "Loan Penalty Entry", "Loan Penalty Edit"), frm.TxtSno.Text.Trim, "ACCOUNTS", "", "", "", "", "", Nothing, IIf(frm.btnaccept.Text = "&Accept", 1, 2), 0, frm.lblConStr.Text.Trim)
        ' For a new entry, the next number is placed in TxtSno. Its TextChanged handler then
        ' clears the form for the following entry.
        If frm.btnaccept.Text = "&Accept" Then
            frm.TxtSno.Text = PmsLoanV4Global.SK_NewMultiIntSNo("SNo", "Penalty", PmsLoanV4Global.G_con, "", "")
            frm.TxtPartyName.Focus()
        Else
            frm.TxtSno.Focus()
        End If


    End Sub
    ''' <summary>
    ''' If the name is blank or fails validation against Party, a selection list of parties with
    ''' accounttype=1 opens, and validation then runs again. The Enter-key handler does the same but
    ''' passes btnok instead of btnaccept.
    ''' </summary>
    Private Sub TxtPartyName_DoubleClick(sender As Object, e As EventArgs) Handles TxtPartyName.DoubleClick
        Dim VStrsql As String = String.Empty
        PmsLoanV4Global.Sk_FrmSelection = New Sk_FrmSelectionJK
        If TxtPartyName.Text.Trim = "" Or Not PmsLoanV4Global.SK_Strvalidate(TxtPartyName, Me.TextBox2, "pcode", "pname", "Party", PmsLoanV4Global.G_con, "") Then
            VStrsql = "Select pname As B From party where accounttype=1 Order By pname"
            PmsLoanV4Global.Sk_Selectionwindow(Me.TxtPartyName, VStrsql, "Party Name", PmsLoanV4Global.G_con, btnaccept, Nothing, "")
            PmsLoanV4Global.SK_Strvalidate(TxtPartyName, Me.TextBox2, "pcode", "pname", "Party", PmsLoanV4Global.G_con, "")
        End If

    End Sub

    Private Sub btnclose_Click(sender As Object, e As EventArgs) Handles btnclose.Click
        Dim reply As MsgBoxResult
        On Error Resume Next
        ' The MsgBoxResult is compared directly, unlike btndelete_Click, which stores the reply in
        ' a String.
        reply = MsgBox("Close ???" & Chr(13) & "Are You Sure ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Loan Interest Raise")

        If reply = MsgBoxResult.Yes Then
            ' This runs before the connections close because it is handed G_con.
            PmsLoanV4Global.SK_CheckMultiIntSno(Me.TxtSno, Me.TextBox1, "SNo", "SDate", "Penalty", PmsLoanV4Global.G_con)

            ' G_con is shared through PmsLoanV4Global, so this closes it for every other user of
            ' that shared connection too.
            PmsLoanV4Global.G_con.Close()
            asCon.Close()

            ' Validation is turned off so that invalid control contents cannot block the close.
            Me.AutoValidate = Windows.Forms.AutoValidate.Disable
            Me.Close()
        End If
    End Sub

    Private Sub frmLoanPenalty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Connection or numbering errors during load are ignored, leaving the form open with
        ' whatever succeeded.
        On Error Resume Next

        If PmsLoanV4Global.G_con.State = ConnectionState.Closed Then
            PmsLoanV4Global.G_con.ConnectionString = Me.lblConStr.Text
            PmsLoanV4Global.G_con.Open("", "", "", -1)
        End If
        If asCon.State = ConnectionState.Closed Then
            asCon.ConnectionString = Me.lblConStr.Text.Trim
            asCon.Open()
        End If

        ' Setting TxtSno fires TxtSno_TextChanged, which reads that number through
        ' LoanPenaltyRead.
        Me.TxtSno.Text = PmsLoanV4Global.SK_NewMultiIntSNo("SNo", "Penalty", PmsLoanV4Global.G_con, "", "")
        ' btnok_Click later parses this text with CDate, so it must remain a valid date.
        Me.txtpenaltydate.Text = Format(Now(), "dd/MM/yyyy")
    End Sub

    Private Sub TxtPartyName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPartyName.KeyPress 'party
        On Error Resume Next
        Dim StrSql As String = String.Empty
        ' Only the Enter key (character 13) triggers the party lookup.
        If Asc(e.KeyChar) = 13 Then
            PmsLoanV4Global.Sk_FrmSelection = New Sk_FrmSelectionJK
            If TxtPartyName.Text.Trim = "" Or Not PmsLoanV4Global.SK_Strvalidate(TxtPartyName, Me.TextBox2, "pcode", "pname", "Party", PmsLoanV4Global.G_con, "") Then
                StrSql = "Select pname As B From party where accounttype=1 Order By pname"
                PmsLoanV4Global.Sk_Selectionwindow(Me.TxtPartyName, StrSql, "Party Name", PmsLoanV4Global.G_con, btnok, Nothing, "")
                PmsLoanV4Global.SK_Strvalidate(TxtPartyName, Me.TextBox2, "pcode", "pname", "Party", PmsLoanV4Global.G_con, "")
            Else
                PmsLoanV4Global.KeyF(e)
            End If

        End If


    End Sub
    ''' <summary>
    ''' Runs on every change of the party code, including when it is cleared, where Val gives 0.
    ''' Only the first matching allotment row is used when a party has several loans. The raw codes
    ''' are copied into lblPenaltyCriteria and PenaltyCalculateOn for CalculatePenalty.
    ''' </summary>
    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        Dim StrSql As String = String.Empty
        StrSql = "Select  LoanAllotment.PenaltyDay,LoanAllotment.FineCalcOn,LoanAllotment.FinePerAmt,LoanAllotment.FineCalcType,Party.pname from (loanallotment left join party On loanallotment.pcode=party.pcode) where party.pcode = " & Val(Me.TextBox2.Text) & ""
        Dim tmpTable As New DataTable
        Using DA As New OleDbDataAdapter(StrSql, Me.lblConStr.Text.Trim)
            DA.Fill(tmpTable)
        End Using


        If tmpTable.Rows.Count > 0 Then

            If Not IsDBNull(tmpTable.Rows(0)("PenaltyDay")) Then
                lblNoofPenalty.Text = tmpTable.Rows(0)("PenaltyDay")
            Else
                lblNoofPenalty.Text = ""
            End If

            ' Codes outside 1 to 3 leave lblamountday with its previous text.
            Dim LoanFineType As Integer = tmpTable.Rows(0)("FineCalcType")

            If LoanFineType = 1 Then
                Me.lblamountday.Text = "% / Annum"
            ElseIf LoanFineType = 2 Then
                Me.lblamountday.Text = "Amt/Day"
            ElseIf LoanFineType = 3 Then
                Me.lblamountday.Text = "Lump Sum Amount"
            End If

            Dim LoanFineOn As Integer = tmpTable.Rows(0)("FineCalcOn")


            If LoanFineOn = 1 Then
                Me.lblPenalty.Text = "Interest Amount"
            ElseIf LoanFineOn = 2 Then
                Me.lblPenalty.Text = "Principal Amt + Interest Amt"
            End If

            Me.lblvalue.Text = tmpTable.Rows(0)("FinePerAmt")
            Me.lblPenaltyCriteria.Text = tmpTable.Rows(0)("FineCalcType")
            Me.PenaltyCalculateOn.Text = tmpTable.Rows(0)("FineCalcOn")

        End If


    End Sub
    ''' <summary>
    ''' Rebuilds the grid for the party. It selects open loans whose interest entries have a journal
    ''' line posted to the loan's InterestAc and whose JRLNO appears in LoanInterestClubDetail. Each
    ''' row past its grace days gets an overdue day count and a penalty. On Error Resume Next means
    ''' a failing row is skipped silently.
    ''' </summary>
    Private Sub btnok_Click(sender As Object, e As EventArgs) Handles btnok.Click
        On Error Resume Next
        Dim objsukdb As New OleDbDataAdapter
        Me.dg.DataSource = Nothing
        Me.dg.Rows.Clear()
        Dim newnowdas As Date
        Dim InfoTbl As New DataTable
        Dim LoanId As String = String.Empty
        Dim StrSql As String = String.Empty
        Dim TotalPenaltyAmt As Double
        If TextBox2.Text = "" Then
            MsgBox("Please Select Party.")
            TxtPartyName.Focus()
            Exit Sub
        Else
            StrSql = "SELECT LoanInterestDetail.JRLNO,loanallotment.LoanID, loanallotment.LoanDate, loanallotment.LoanAmount, loanallotment.InterestDuesDate, LoanInterestDetail.InterestAmount, party.pname, LoanInterest.IntDate, loanallotment.PenaltyAc " +
        "        FROM(((loanallotment LEFT JOIN party ON loanallotment.pcode = party.pcode) LEFT JOIN LoanInterestDetail On loanallotment.LoanID = LoanInterestDetail.LoanID) LEFT JOIN JournalDetail As B On LoanInterestDetail.JRLNO = B.mno) LEFT JOIN LoanInterest On LoanInterestDetail.srno = LoanInterest.srno " +
        "WHERE(((party.pcode) = " & Val(Me.TextBox2.Text) & ") And ((B.pcode) = [LoanAllotment].[InterestAc]) And ((loanallotment.LoanClosed) = 0) And ((Val(LoanInterestDetail.JRLNO)) In (SELECT distinct LoanInterestClubDetail.JRLNo FROM LoanInterestClubDetail)));"
            InfoTbl = New DataTable
            Using objsukad As New OleDbDataAdapter(StrSql, Me.lblConStr.Text.Trim)
                objsukad.Fill(InfoTbl)
            End Using
            newnowdas = CDate(Me.txtpenaltydate.Text)
            If InfoTbl.Rows.Count > 0 Then

                ' The penalty account is taken from the first returned row only; 0 means the
                ' allotment has none set.
                If Val(InfoTbl.Rows(0)("PenaltyAc")) = 0 Then
                    Windows.Forms.MessageBox.Show("Penalty Account Setting Is Not Exist." & Chr(13) & Chr(10) & " Please Do It Through Loan Allotment Entry.")
                    Return
                End If
                'set Penalty Account
                txtPenaltyAc.Text = Val(InfoTbl.Rows(0)("PenaltyAc"))

                For Each r As DataRow In InfoTbl.Rows

                    Dim penaltydaycondition As Integer = 0
                    ' lblNoofPenalty holds the grace days loaded by TextBox2_TextChanged; a blank
                    ' label means no grace.
                    If Not Me.lblNoofPenalty.Text = "" Then
                        penaltydaycondition = CType(lblNoofPenalty.Text, Integer)
                    End If
                    ' Example: interest dated day 1, grace 5, penalty date day 10. The threshold
                    ' is day 6, which is before day 10, so the row is listed. The day count runs
                    ' from day 6 to day 11, giving 5, which counts the penalty date itself.
                    If CDate(r("IntDate")).AddDays(penaltydaycondition) < newnowdas.Date Then
                        Me.dg.Rows.Add()
                        Dim i As Short = 0
                        i = Me.dg.Rows.Count - 1
                        Dim noofdiffday As Integer = DateDiff(DateInterval.Day, CDate(r("IntDate")).AddDays(penaltydaycondition), newnowdas.Date.AddDays(1))
                        Me.dg.Rows(i).Cells(1).Value = r("LoanID")
                        Me.dg.Rows(i).Cells(2).Value = Format(CDate(r("LoanDate")), "dd/MM/yyyy")
                        Me.dg.Rows(i).Cells(3).Value = Format(Val(CType(r("LoanAmount").ToString(), Object)), "#######0.00")
                        Me.dg.Rows(i).Cells(4).Value = Format(Val(r("InterestAmount")), "########0.00")
                        Me.dg.Rows(i).Cells(5).Value = Format(CDate(r("InterestDuesDate")), "dd/MM/yyyy")
                        ' CalculatePenalty reads the fine labels, so the party's settings must
                        ' have loaded through TextBox2_TextChanged first.
                        Dim pNamt As Double = CalculatePenalty(Val(CType(r("InterestAmount").ToString(), Object)), Val(CType(r("LoanAmount").ToString(), Object)), noofdiffday)

                        Me.dg.Rows(i).Cells("Column5").Value = pNamt
                        TotalPenaltyAmt = TotalPenaltyAmt + pNamt

                    End If

                Next

                ' Totals every listed row regardless of tick state; AcceptLoanPenalty stores this
                ' value as the header total.
                txttotalpenaltyamt.Text = Format(TotalPenaltyAmt, "#######0.00")
            End If

        End If

    End Sub
    ''' <summary>
    ''' A new number is reserved through pmsessgballJournal, then a Journal header with two items
    ''' and two detail lines are inserted. The lines are a debit to PCODE and a credit to penaltyAc,
    ''' each for PenaltyAmt, with MNO2 set to 1 and 2. All lines use today's date, not the penalty
    ''' date, and the Integer number is returned as a String.
    ''' </summary>
    Private Function CreateJournalForPenalty(ByVal penaltyAc As Long, ByVal PCODE As Long, ByVal PenaltyAmt As Double) As String
        Dim ReceiveJNo As String = String.Empty
        Dim sCmd As New OleDbCommand
        Dim ReturnVal As Long
        Dim RowNumber As Integer = 0
        Dim strSql As String
        Dim JNo As Integer

        ' The TextBox exists only to receive the journal number from the numbering calls.
        Dim txtdate As New TextBox
        ' this is used For Finding the Voucher Transaction calculation

        pmsessgballJournal.JK_NewMultiSeriesNo_All(txtdate, "", Format(Now(), "dd/MM/yyyy"), CType(0, String), "journal", "mno", "mdate", False, 0, "1111111", 1)

        pmsessgballJournal.JK_AcceptAll(txtdate.Text, "journal", "1111111")
        ' Throws if the numbering calls leave non-numeric text, so nothing is inserted.
        JNo = CType(txtdate.Text, Integer)
        Dim NarrationForLoanInterest As String = "PENALTY ON LOAN INTEREST."
        ' The escaped slashes keep a literal slash whatever the culture's date separator. MNO is
        ' stored as quoted text, which is why DeleteJournal matches on Val(MNO).
        strSql = "INSERT INTO JOURNAL(MNO,MDATE,MOP,NARRATION,NOOFITEM,CSNO)" & "VALUES('" & JNo & "',#" & Format(Now().Date, "MM\/dd\/yyyy") & "#,'" & "C" & "','" & NarrationForLoanInterest & "'," & "2" & "," & JNo.ToString() & ")"

        Using cmd1 As New OleDbCommand
            cmd1.Connection = asCon
            cmd1.CommandText = strSql
            cmd1.CommandType = CommandType.Text
            cmd1.ExecuteNonQuery()
        End Using


        strSql = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)" & "VALUES('" & JNo.ToString() & "',#" & Format(Now().Date, "MM\/dd\/yyyy") & "#,'" & "Dr" & "'," & PCODE & "," & PenaltyAmt & "," & "0," & "1)"
        Using cmd1 As New OleDbCommand
            cmd1.Connection = asCon
            cmd1.CommandText = strSql
            cmd1.CommandType = CommandType.Text
            cmd1.ExecuteNonQuery()
        End Using

        strSql = "INSERT INTO JOURNALDETAIL(MNO,MDATE,ACCTYPE,PCODE,DRAMOUNT,CRAMOUNT,MNO2)" & "VALUES('" & JNo.ToString() & "',#" & Format(Now().Date, "MM\/dd\/yyyy") & "#,'" & "Cr" & "'," & penaltyAc & "," & "0," & PenaltyAmt & "," & "2)"

        Using cmd1 As New OleDbCommand
            cmd1.Connection = asCon
            cmd1.CommandText = strSql
            cmd1.CommandType = CommandType.Text
            cmd1.ExecuteNonQuery()
        End Using


        Return JNo
    End Function
    ''' <summary>
    ''' Basis 1 uses interest only and basis 2 uses principal plus interest; any other basis code
    ''' leaves amount 0. Criteria 1 gives an annual percentage: 12 on 1000 over 30 days is
    ''' 1000*(12/365)/100*30, about 9.86. Criteria 2 gives value times days: 2 per day for 30 days
    ''' is 60. Criteria 3 is a lump sum that ignores days and amount. Unknown codes return 0.
    ''' </summary>
    Public Function CalculatePenalty(ByVal interestAmt As Double, ByVal principalAmt As Double, ByVal exceedDay As Integer) As Double
        Dim penaltyAmt As Double = 0
        Dim amount As Double

        If PenaltyCalculateOn.Text = "1" Then '1 is Interest Amount
            amount = interestAmt
        ElseIf PenaltyCalculateOn.Text = "2" Then
            amount = interestAmt + principalAmt  '2 is principal amount + interest
        End If


        If lblPenaltyCriteria.Text = 2 Then 'Amount Per Day
            penaltyAmt = exceedDay * Val(lblvalue.Text)
        ElseIf lblPenaltyCriteria.Text = 1 Then 'Percentage Per Annum
            penaltyAmt = amount * (Val(lblvalue.Text) / 365) / 100 * exceedDay
        ElseIf lblPenaltyCriteria.Text = 3 Then 'Lump Sum
            penaltyAmt = Val(lblvalue.Text)
        End If

        Return penaltyAmt
    End Function

    ''' <summary>
    ''' Returns the header's JRLNo, or Nothing when no header has this number.
    ''' </summary>
    Private Function PenaltyJournalNo(ByVal sno As Double) As Object
        Dim cmdJ As New OleDbCommand("Select JRLNo From Penalty where Sno = ?", asCon)
        cmdJ.Parameters.AddWithValue("?", sno)
        Return cmdJ.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Nothing, blank and zero numbers are ignored. Detail lines are deleted before the Journal
    ''' header, and Val(MNO) matches the text-stored numbers.
    ''' </summary>
    Private Sub DeleteJournal(ByVal jno As Object)
        If Val(Convert.ToString(jno)) = 0 Then Exit Sub
        For Each table In {"JournalDetail", "Journal"}
            Using cmdJ As New OleDbCommand("Delete From " & table & " Where Val(MNO) = ?", asCon)
                cmdJ.Parameters.AddWithValue("?", Val(Convert.ToString(jno)))
                cmdJ.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Parsing is strict: text not in dd/MM/yyyy throws, which reaches AcceptLoanPenalty's caller
    ''' for detail inserts.
    ''' </summary>
    Private Function ToJetDate(ByVal value As Object) As String
        Return Date.ParseExact(value.ToString(), "dd/MM/yyyy", CultureInfo.CurrentCulture).ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Sets the first-column tick on every row to match cbAll.
    ''' </summary>
    Private Sub cbAll_CheckedChanged_1(sender As Object, e As EventArgs) Handles cbAll.CheckedChanged

        Dim status As Boolean = cbAll.Checked
        For Each row As DataGridViewRow In dg.Rows
            row.Cells(0).Value = status
        Next
    End Sub
    ''' <summary>
    ''' Clears the form, then loads the header, details and party for TxtSno. With no rows it stays
    ''' in Accept mode with OK enabled for a new entry. With rows it shows them, switches to Modify
    ''' and disables OK so the saved grid cannot be recalculated. Errors are skipped by On Error
    ''' Resume Next.
    ''' </summary>
    Public Sub LoanPenaltyRead()
        On Error Resume Next
        Dim pp As Integer
        Me.TxtPartyName.Text = ""
        Me.txttotalpenaltyamt.Text = ""
        Me.lblamountday.Text = ""
        Me.lblNoofPenalty.Text = ""
        Me.lblPenalty.Text = ""
        Me.lblvalue.Text = ""
        dg.Rows.Clear()
        Dim ActualVouchertable As New DataTable

        If TxtSno.Text = "" Then
            Exit Sub
        Else

            Dim NewstrSql As String = "SELECT Penalty.TotalAmount, Penalty.SDate, Penalty.LoanId, PenaltyDetail.PrincipalAmount, PenaltyDetail.InterestAmount, PenaltyDetail.PenaltyAmount, PenaltyDetail.DueDate, PenaltyDetail.LoanDate, party.pcode, party.pname FROM (Penalty LEFT JOIN PenaltyDetail ON Penalty.Sno = PenaltyDetail.Sno) LEFT JOIN party ON val(Penalty.Pcode) = party.pcode WHERE Penalty.Sno = " & Val(Me.TxtSno.Text)
            Using objsukd As New OleDbDataAdapter(NewstrSql, Me.lblConStr.Text.ToString.Trim)
                objsukd.Fill(ActualVouchertable)
            End Using

            Me.txtpenaltydate.Text = Format(Date.Now, "dd/MM/yyyy")
            Me.TxtPartyName.Text = ""
            Me.TextBox2.Text = ""
            Me.btnok.Enabled = True
            Me.btnaccept.Text = "&Accept"
            Dim Pcode As Integer
            If ActualVouchertable.Rows.Count <> 0 Then
                Pcode = CType(ActualVouchertable.Rows(0)("Pcode"), Integer)

            Else
                Return
            End If

            Me.TxtPartyName.Text = ActualVouchertable.Rows(0)("pname")
            Me.TextBox2.Text = Pcode
            ' The penalty account is looked up again from the allotment of the stored loan id,
            ' because the header does not hold it.
            Dim cmdAc As New OleDbCommand("Select PenaltyAc From LoanAllotment where LoanID = ?", asCon)
            cmdAc.Parameters.AddWithValue("?", Val(ActualVouchertable.Rows(0)("LoanId").ToString()))
            Me.txtPenaltyAc.Text = Val(Convert.ToString(cmdAc.ExecuteScalar()))
            Me.txtpenaltydate.Text = Format(ActualVouchertable.Rows(0)("SDate"), "dd/MM/yyyy")

            ' The stored total is shown as saved, without reformatting.
            Me.txttotalpenaltyamt.Text = ActualVouchertable.Rows(0)("TotalAmount")

            Me.btnaccept.Text = "&Modify"
            For Each r As DataRow In ActualVouchertable.Rows
                dg.Rows.Add()

                pp = dg.RowCount - 1

                ' Every reloaded row is ticked, since only ticked rows were saved and a Modify
                ' must keep them.
                dg.Item(0, pp).Value = True
                dg.Item(1, pp).Value = r("LoanId")
                dg.Item(2, pp).Value = Format(r("LoanDate"), "dd/MM/yyyy")
                dg.Item(3, pp).Value = r("PrincipalAmount")
                dg.Item(4, pp).Value = r("InterestAmount")
                dg.Item(5, pp).Value = Format(r("DueDate"), "dd/MM/yyyy")
                dg.Item(6, pp).Value = r("PenaltyAmount")
            Next

            Me.btnok.Enabled = False
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Runs on every change, including programmatic ones from Load, delete and accept, so each of
    ''' those triggers a full reload.
    ''' </summary>
    Private Sub TxtSno_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSno.TextChanged
        On Error Resume Next
        PmsLoanV4Global.SK_CheckMultiIntSno(Me.TxtSno, Me.TextBox1, "SNo", "SDate", "Penalty", PmsLoanV4Global.G_con)
        PmsLoanV4Global.SK_SavemultiIntSno(Me.TxtSno, "SNo", "Penalty", PmsLoanV4Global.G_con)
        LoanPenaltyRead()

    End Sub

    Private Sub TxtSno_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtSno.KeyUp
        On Error Resume Next
        Dim kCode As Short = e.KeyCode
        PmsLoanV4Global.JK_PrevMultiIntSno(kCode, Me.TxtSno, "SNo", "SDate", "Penalty", PmsLoanV4Global.G_con, Date.MinValue, "", 0)
    End Sub

    Private Sub TxtSno_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSno.KeyPress
        On Error Resume Next
        ' Enter is passed to KeyF; every key, Enter included, then goes to KeyValidate.
        If Asc(e.KeyChar) = 13 Then PmsLoanV4Global.KeyF(e)
        PmsLoanV4Global.KeyValidate(e)
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub TxtSno_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtSno.KeyDown
        On Error Resume Next
        ' F2 opens a list of saved penalties with date and party name, newest number first, with
        ' TxtSno passed as the target.
        If e.KeyCode = Keys.F2 Then
            Dim StrSql As String = String.Empty
            PmsLoanV4Global.Sk_FrmSelection = New Sk_FrmSelectionJK
            Dim reSize As String = String.Empty
            reSize = "1200,1200,2000,1200,1000,1000,1000,1000,1000"
            StrSql = "Select Penalty.Sno,Penalty.SDate As [Date],Party.pname as [Party Name] From ((Penalty left join Party on Penalty.pcode = Party.pcode)) order by Penalty.sno desc"
            PmsLoanV4Global.Sk_Selectionwindow(TxtSno, StrSql, "No", PmsLoanV4Global.G_con, TxtPartyName, Nothing, reSize)
        End If

    End Sub

    Private Sub TxtPartyName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtPartyName.TextChanged

    End Sub

    Private Sub txtPenaltyAc_TextChanged(sender As Object, e As EventArgs) Handles txtPenaltyAc.TextChanged

    End Sub
End Class
End Namespace

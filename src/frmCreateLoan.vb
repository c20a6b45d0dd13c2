' Captures and maintains loan allotment records for parties. On load it opens the shared
' connection G_con if it is closed, fills the interest, penalty and bank combos from the party
' table, and proposes a new loan number. Most other handlers move focus between fields on Enter
' and the arrow keys, or open selection windows that fill the party and salesman boxes and pass
' them to SK_Strvalidate with their companion boxes. Any change to TxtLoanId re-reads that loan
' through ReadGenerateLoan. Accept hands the whole form to AcceptGenerateLoan, and Delete removes
' journal lines, journal headers and then the allotment row. G_con is shared state that is opened
' at load and closed by both the Close button and FormClosing.
Namespace pmsCommonNet4
Partial Public Class frmCreateLoan

    Private Sub frmCreateLoan_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any failure below is skipped silently, so a bad connection string or query leaves the
        ' later fields and combos unfilled instead of stopping the form from opening.
        On Error Resume Next

        Dim str As String = String.Empty
        Dim finTable As New DataTable

        ' Both combos must already hold design-time items; with an empty list the assignment fails
        ' and is skipped by the error handler.
        Me.CmdLoanType.SelectedIndex = 0
        Me.CmdInterest.SelectedIndex = 0

        ' G_con is only opened when it is Closed, using the connection string held in lblConStr; a
        ' connection that is already open is reused as it is. It has to be open before
        ' SK_NewMultiIntSNo below uses it.
        If G_con.State = ConnectionState.Closed Then
            G_con.ConnectionString = Me.lblConStr.Text
            G_con.Open()
        End If

        ' Assigning the new number fires TxtLoanId_TextChanged, so loading the form also runs the
        ' check, save and read steps for this id.
        Me.TxtLoanId.Text = SK_NewMultiIntSNo("LoanID", "LoanAllotment", G_con, "", "")
        ' The day comes first, then the month, then the four-digit year, so the 5th of March shows
        ' as 05/03 followed by the year.
        Me.TxtLoanDate.Text = Format(Now, "dd/MM/yyyy")

        ' With this off, clicking Close does not trigger TxtLoanTenure_Validating, so the form can
        ' still be closed while the tenure value is out of range.
        Me.BtnClose.CausesValidation = False

        ' The bank combo stays disabled until rbBank is checked (see btnBank_CheckedChanged).
        Me.cmbBankName.Enabled = False
        Me.cmbBankName.Enabled = False

        ' Parties with account type 15 and pcode above 10 feed both the interest account and
        ' penalty account combos.
        str = "select pname,pcode from party where accounttype=15 and pcode>10"
        ' The adapter opens its own connection from the label's string instead of using G_con, and
        ' the Using block disposes it after the fill.
        Using da2 As New OleDb.OleDbDataAdapter(str, Me.lblConStr.Text.ToString.Trim)
            da2.Fill(finTable)
        End Using
        Me.cmbInterestAC.DataSource = finTable
        Me.cmbInterestAC.DisplayMember = "pname"
        Me.cmbInterestAC.ValueMember = "pcode"

        ' The copy gives the penalty combo its own table; two combos bound to the same DataTable
        ' share one currency position, so choosing in one would move the other.
        cmdpenalty.DataSource = finTable.Copy
        Me.cmdpenalty.DisplayMember = "pname"
        Me.cmdpenalty.ValueMember = "pcode"

        Dim pstable As New DataTable
        ' Parties with account type 17 and pcode above 10 become the bank choices.
        str = "select pname,pcode from party where accounttype=17 and pcode>10"
        Using da3 As New OleDb.OleDbDataAdapter(str, Me.lblConStr.Text.ToString.Trim)
            da3.Fill(pstable)
        End Using
        Me.cmbBankName.DataSource = pstable
        Me.cmbBankName.DisplayMember = "pname"
        Me.cmbBankName.ValueMember = "pcode"

    End Sub

    Private Sub BtnAccept_Click(sender As Object, e As EventArgs) Handles BtnAccept.Click
        ' Validation and saving are left entirely to AcceptGenerateLoan, which receives the whole
        ' form.
        Call AcceptGenerateLoan(Me)
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        ' Once the user confirms, the loan number is checked, automatic validation is turned off
        ' so no field can block the close, G_con is closed and the form closes. FormClosing closes
        ' G_con a second time, and the error handler there absorbs any failure.
        On Error Resume Next
        Dim ch As MsgBoxResult

        ' Chr(13) puts the question on a second line of the message box.
        ch = MsgBox("Close ???" & Chr(13) & "Are You Sure ?", vbQuestion + vbYesNo, "Generate Loan")
        If ch = MsgBoxResult.Yes Then
            SK_CheckMultiIntSno(Me.TxtLoanId, Me.Text10, "LoanID", "Narration", "LoanAllotment", G_con)
            Me.AutoValidate = Windows.Forms.AutoValidate.Disable
            G_con.Close()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Double-click lists parties of account type 1 that have no open loan (loanclosed=0) in
    ''' LoanAllotment, so a party with an open allotment cannot be picked here.
    ''' </summary>
    Private Sub TxtPartyName_DoubleClick(sender As Object, e As EventArgs) Handles TxtPartyName.DoubleClick

        On Error Resume Next
        Dim str As String = String.Empty
        ' Each lookup assigns a fresh selection form to the shared Sk_FrmSelection before
        ' Sk_Selectionwindow runs, so no state from an earlier pick carries over.
        Sk_FrmSelection = New Sk_FrmSelectionJK
        str = "Select pname As B From party where accounttype=1 And pcode Not In(Select pcode from loanallotment where loanclosed=0) " & _
            " Order By pname"


        Call Sk_Selectionwindow(Me.TxtPartyName, str, "Party Name", G_con, Me.CmdLoanType, Nothing, "")
        ' SK_Strvalidate receives the picked name, TextBox1 and the party table's pcode and pname
        ' columns; TextBox1_TextChanged reacts when that box changes.
        Call SK_Strvalidate(Me.TxtPartyName, Me.TextBox1, "pcode", "pname", "Party", G_con, "")

    End Sub

    Private Sub TxtPartyName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtPartyName.KeyPress
        On Error Resume Next
        Dim str As String = String.Empty

        ' On Enter, the picker opens only when the name is blank or SK_Strvalidate rejects it;
        ' otherwise KeyF handles the key. VB's Or does not short-circuit, so SK_Strvalidate runs
        ' even for a blank name.
        If Asc(e.KeyChar) = 13 Then
            Sk_FrmSelection = New Sk_FrmSelectionJK
            If Me.TxtPartyName.Text.Trim = "" Or Not SK_Strvalidate(Me.TxtPartyName, Me.TextBox1, "pcode", "pname", "Party", G_con, "") Then
                str = "Select pname As B From party where accounttype=1 And pcode Not In(Select pcode from loanallotment where loanclosed=0) " & _
                " Order By pname"

                Call Sk_Selectionwindow(Me.TxtPartyName, str, "Party Name", G_con, Me.CmdLoanType, Nothing, "")
                Call SK_Strvalidate(Me.TxtPartyName, Me.TextBox1, "pcode", "pname", "Party", G_con, "")
            Else
                KeyF(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter goes to KeyF, and every key, Enter included, is then passed to KeyValidate.
    ''' </summary>
    Private Sub TxtLoanId_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtLoanId.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            KeyF(e)
        End If
        KeyValidate(e)
    End Sub

    Private Sub TxtLoanDate_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtLoanDate.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            KeyF(e)
        End If
    End Sub

    ''' <summary>
    ''' This handler has no error trap, so an exception from KeyF or KeyValidate is not swallowed
    ''' here as it is in the neighbouring handlers.
    ''' </summary>
    Private Sub TxtLoanAmt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtLoanAmt.KeyPress
        If Asc(e.KeyChar) = 13 Then
            KeyF(e)
        End If
        KeyValidate(e)
    End Sub

    ''' <summary>
    ''' Enter in the tenure box jumps straight to TxtLoanAmt instead of going through KeyF.
    ''' </summary>
    Private Sub TxtLoanTenure_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtLoanTenure.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            Me.TxtLoanAmt.Focus()
        End If
        Call KeyValidate(e)
    End Sub

    Private Sub CmdInterest_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CmdInterest.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            KeyF(e)
        End If
    End Sub
    Private Sub TxtPercentPerYrOrAmt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtPercentPerYrOrAmt.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            KeyF(e)
        End If
        KeyValidate(e)
    End Sub
    Private Sub CmdLoanType_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CmdLoanType.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            KeyF(e)
        End If
    End Sub
    Private Sub TxtSalesMan_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtSalesMan.KeyPress
        On Error Resume Next
        Dim str As String = String.Empty
        ' Codes 97 to 122 are the lowercase letters a to z, so typing 'b' (98) is replaced by 'B'
        ' (66) before the Enter check runs.
        If Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Then
            e.KeyChar = ChrW(Asc(UCase(Chr(Asc(e.KeyChar)))))
        End If

        ' This uses the same validate-or-pick pattern as the party box, but over account type 30
        ' parties, with TextBox2 as the companion box and TxtDocument named in the selection call.
        If Asc(e.KeyChar) = 13 Then
            Sk_FrmSelection = New Sk_FrmSelectionJK
            If Me.TxtSalesMan.Text.Trim = "" Or Not SK_Strvalidate(Me.TxtSalesMan, Me.TextBox2, "Pcode", "pname", "[Party]", G_con, "") Then

                str = "Select Distinct pname As B From [Party] where accounttype = 30 Order By PName"

                Call Sk_Selectionwindow(Me.TxtSalesMan, str, "PARTY LIST", G_con, Me.TxtDocument, Nothing, "")
                Call SK_Strvalidate(Me.TxtSalesMan, Me.TextBox2, "Pcode", "pname", "[Party]", G_con, "")
            Else
                KeyF(e)
            End If
        End If
    End Sub
    Private Sub TxtDocument_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDocument.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Then
            ' With lenient conversion, the uppercased one-letter string is converted back to a
            ' Char, so the result matches the salesman box's conversion.
            e.KeyChar = e.KeyChar.ToString.ToUpper
        End If

        If Asc(e.KeyChar) = 13 Then
            KeyF(e)
        End If
    End Sub
    Private Sub TxtRemarks_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtRemarks.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Then
            e.KeyChar = e.KeyChar.ToString.ToUpper
        End If

        ' Enter in remarks moves focus to the Accept button, which ends the Enter chain of the
        ' form.
        If Asc(e.KeyChar) = 13 Then
            Me.BtnAccept.Focus()
        End If

    End Sub
    ''' <summary>
    ''' This runs on every change, including each typed digit and the assignment at load. Typing
    ''' "12" therefore checks, saves and reads loan 1 and then loan 12.
    ''' </summary>
    Private Sub TxtLoanId_TextChanged(sender As Object, e As EventArgs) Handles TxtLoanId.TextChanged
        On Error Resume Next
        SK_CheckMultiIntSno(Me.TxtLoanId, Me.Text10, "LoanID", "Narration", "LoanAllotment", G_con)

        SK_SavemultiIntSno(Me.TxtLoanId, "LoanID", "LoanAllotment", G_con)
        ' ReadGenerateLoan receives the form and works with the id now in TxtLoanId.
        Call ReadGenerateLoan(Me)
    End Sub
    Private Sub TxtSalesMan_DoubleClick(sender As Object, e As EventArgs) Handles TxtSalesMan.DoubleClick
        On Error Resume Next
        Dim str As String = String.Empty

        Sk_FrmSelection = New Sk_FrmSelectionJK
        str = "Select Distinct pname As B From [Party] where accounttype = 30 Order By PName"

        Call Sk_Selectionwindow(Me.TxtSalesMan, str, "PARTY LIST", G_con, Me.TxtDocument, Nothing, "")
        Call SK_Strvalidate(Me.TxtSalesMan, Me.TextBox2, "Pcode", "pname", "[Party]", G_con, "")
        str = Nothing
    End Sub
    ''' <summary>
    ''' KeyCode carries no modifier bits, so the key value fits in a Short before it is passed to
    ''' JK_PrevMultiIntSno along with the loan id box.
    ''' </summary>
    Private Sub TxtLoanId_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtLoanId.KeyUp
        On Error Resume Next
        Dim kyCode As Short

        kyCode = e.KeyCode
        Call JK_PrevMultiIntSno(kyCode, Me.TxtLoanId, "LoanID", "Pcode", "LoanAllotment", G_con, Nothing, "", 0)
    End Sub
    Private Sub TxtLoanId_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtLoanId.KeyDown
        On Error Resume Next
        ' Escape hides grid dg. Focus goes to Accept when a party is filled in, otherwise to
        ' Close.
        If e.KeyCode = Keys.Escape Then
            Me.dg.Visible = False
            If Me.TxtPartyName.Text.Trim <> "" Then
                Me.BtnAccept.Focus()
            Else
                Me.BtnClose.Focus()
            End If
        End If

        If e.KeyCode = Keys.F2 Then
            Dim str As String = String.Empty
            Sk_FrmSelection = New Sk_FrmSelectionJK
            Dim wid As String = String.Empty
            ' There are nine widths, one for each of the nine columns selected below, in the same
            ' order.
            wid = "1200,1200,2000,1200,1000,1000,1000,1000,1000"
            ' A loanStyle of 1 is shown as 'CC Type' and any other value as 'Flat Type'. The party
            ' and salesman names come from two left joins on Party, so a loan whose party or
            ' salesman code has no match still appears, with a blank name. The newest loan id is
            ' listed first.
            str = "Select A.loanid,A.loandate,B.pname as [Party],A.loanAmount as [Loan Amt],A.LoanType,iif(A.loanStyle=1,'CC Type','Flat Type') as LoanStyle,A.InterestType,A.InterestRate,C.pname as [Sales Man] " & _
                " From ((loanallotment as A left join Party as  B  on A.pcode = B.pcode) left join Party as C  On A.SalesManNo = C.pcode) order by A.loanId desc"
            Call Sk_Selectionwindow(Me.TxtLoanId, str, "Loan Allotment List", G_con, Me.BtnMonthly, Nothing, wid)
        End If
    End Sub
    Private Sub dg_KeyPress(sender As Object, e As KeyPressEventArgs) Handles dg.KeyPress
        On Error Resume Next
        ' Enter copies column 0 (the loan id) of the current row into TxtLoanId, whose TextChanged
        ' then reads that loan. If no row is current, the error is skipped and nothing changes.
        If Asc(e.KeyChar) = 13 Then
            Dim k As Integer
            k = dg.CurrentRow.Index
            Me.TxtLoanId.Text = dg(0, k).Value
            dg.Visible = False
            Me.TxtLoanId.Focus()
        End If

        ' Character 27 is Escape, which only hides the grid.
        If Asc(e.KeyChar) = 27 Then
            dg.Visible = False
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        On Error Resume Next
        ' A blank value from a failed lookup does not trigger a read; any non-empty value calls
        ' Sk_ReadGenerateLoan with the whole form.
        If Me.TextBox1.Text.Trim <> "" Then
            Call Sk_ReadGenerateLoan(Me)
        End If
    End Sub
    Private Sub dg_DoubleClick(sender As Object, e As EventArgs) Handles dg.DoubleClick
        On Error Resume Next
        Dim k As Integer
        k = dg.CurrentRow.Index
        Me.TxtLoanId.Text = Me.dg(0, k).Value
        Me.dg.Visible = False
        Me.TxtLoanId.Focus()
    End Sub

    ''' <summary>
    ''' Leaving a combo closes its drop-down, which the matching GotFocus or Enter handler had
    ''' opened.
    ''' </summary>
    Private Sub CmdLoanType_LostFocus(sender As Object, e As EventArgs) Handles CmdLoanType.LostFocus
        On Error Resume Next
        Me.CmdLoanType.BackColor = Color.White
        Me.CmdLoanType.DroppedDown = False
    End Sub

    Private Sub CmdInterest_LostFocus(sender As Object, e As EventArgs) Handles CmdInterest.LostFocus
        Me.CmdInterest.BackColor = Color.White
        Me.CmdInterest.DroppedDown = False
    End Sub
    Private Sub TxtPartyName_LostFocus(sender As Object, e As EventArgs) Handles TxtPartyName.LostFocus
        On Error Resume Next
        ' Text boxes are painted Lime while focused; on leaving, the party box turns LemonChiffon
        ' and most others turn White.
        Me.TxtPartyName.BackColor = Color.LemonChiffon
    End Sub
    Private Sub TxtPartyName_GotFocus(sender As Object, e As EventArgs) Handles TxtPartyName.GotFocus
        On Error Resume Next
        Me.TxtPartyName.BackColor = Color.Lime
    End Sub
    Private Sub BtnMonthly_LostFocus(sender As Object, e As EventArgs) Handles BtnMonthly.LostFocus
        On Error Resume Next
        Me.BtnMonthly.BackColor = Color.White
    End Sub
    Private Sub BtnMonthly_GotFocus(sender As Object, e As EventArgs) Handles BtnMonthly.GotFocus
        On Error Resume Next
        Me.BtnMonthly.BackColor = Color.Lime
    End Sub
    Private Sub TxtLoanAmt_GotFocus(sender As Object, e As EventArgs) Handles TxtLoanAmt.GotFocus
        On Error Resume Next
        Me.TxtLoanAmt.BackColor = Color.Lime
    End Sub
    Private Sub TxtLoanAmt_LostFocus(sender As Object, e As EventArgs) Handles TxtLoanAmt.LostFocus
        On Error Resume Next
        Me.TxtLoanAmt.BackColor = Color.White
    End Sub
    Private Sub CmdLoanType_GotFocus(sender As Object, e As EventArgs) Handles CmdLoanType.GotFocus
        On Error Resume Next
    End Sub

    Private Sub CmdInterest_GotFocus(sender As Object, e As EventArgs) Handles CmdInterest.GotFocus
        On Error Resume Next
        Me.CmdInterest.DroppedDown = True
    End Sub
    Private Sub TxtPercentPerYrOrAmt_LostFocus(sender As Object, e As EventArgs) Handles TxtPercentPerYrOrAmt.LostFocus
        On Error Resume Next
        Me.TxtPercentPerYrOrAmt.BackColor = Color.White
    End Sub
    Private Sub TxtPercentPerYrOrAmt_GotFocus(sender As Object, e As EventArgs) Handles TxtPercentPerYrOrAmt.GotFocus
        On Error Resume Next
        Me.TxtPercentPerYrOrAmt.BackColor = Color.Lime
    End Sub
    Private Sub TxtLoanTenure_GotFocus(sender As Object, e As EventArgs) Handles TxtLoanTenure.GotFocus
        Me.TxtLoanTenure.BackColor = Color.Lime
    End Sub
    Private Sub TxtSalesMan_LostFocus(sender As Object, e As EventArgs) Handles TxtSalesMan.LostFocus
        On Error Resume Next
        ' FromOle reads the value in OLE colour order (blue, green, red from high byte to low)
        ' rather than as ARGB.
        Me.TxtSalesMan.BackColor = ColorTranslator.FromOle(&HC0FFFF)
    End Sub
    Private Sub TxtSalesMan_GotFocus(sender As Object, e As EventArgs) Handles TxtSalesMan.GotFocus
        On Error Resume Next
        Me.TxtSalesMan.BackColor = Color.Lime
    End Sub
    Private Sub TxtDocument_GotFocus(sender As Object, e As EventArgs) Handles TxtDocument.GotFocus
        On Error Resume Next
        Me.TxtDocument.BackColor = Color.Lime
    End Sub
    Private Sub TxtDocument_LostFocus(sender As Object, e As EventArgs) Handles TxtDocument.LostFocus
        On Error Resume Next
        Me.TxtDocument.BackColor = Color.White
    End Sub
    Private Sub TxtRemarks_LostFocus(sender As Object, e As EventArgs) Handles TxtRemarks.LostFocus
        On Error Resume Next
        Me.TxtRemarks.BackColor = Color.White
    End Sub
    Private Sub TxtRemarks_GotFocus(sender As Object, e As EventArgs) Handles TxtRemarks.GotFocus
        On Error Resume Next
        Me.TxtRemarks.BackColor = Color.Lime
    End Sub

    ''' <summary>
    ''' Both interval buttons, Monthly and Daily, send Enter to TxtLoanTenure.
    ''' </summary>
    Private Sub BtnMonthly_KeyPress(sender As Object, e As KeyPressEventArgs) Handles BtnMonthly.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            Me.TxtLoanTenure.Focus()
        End If
    End Sub
    Private Sub TxtLoanTenure_LostFocus(sender As Object, e As EventArgs) Handles TxtLoanTenure.LostFocus
        Me.TxtLoanTenure.BackColor = Color.White
    End Sub
    Private Sub BtnAccept_LostFocus(sender As Object, e As EventArgs) Handles BtnAccept.LostFocus
        On Error Resume Next
        Me.BtnAccept.BackColor = Color.Lime
    End Sub

    ''' <summary>
    ''' Buttons use the reverse scheme: Red while focused and Lime once left.
    ''' </summary>
    Private Sub BtnAccept_GotFocus(sender As Object, e As EventArgs) Handles BtnAccept.GotFocus
        On Error Resume Next
        Me.BtnAccept.BackColor = Color.Red
    End Sub
    Private Sub BtnClose_GotFocus(sender As Object, e As EventArgs) Handles BtnClose.GotFocus
        On Error Resume Next
        Me.BtnClose.BackColor = Color.Red
    End Sub
    Private Sub BtnClose_LostFocus(sender As Object, e As EventArgs) Handles BtnClose.LostFocus
        On Error Resume Next
        Me.BtnClose.BackColor = Color.Lime
    End Sub

    Private Sub TxtPartyName_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtPartyName.KeyUp
        On Error Resume Next
        ' Down arrow, with or without Ctrl, moves forward to BtnMonthly. The KeyUp handlers chain
        ' forward through party, monthly, daily, amount and loan type, and separately from rate
        ' through tenure, and from salesman through document and remarks to Accept.
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Down Then
            Me.BtnMonthly.Focus()
        End If
    End Sub
    Private Sub BtnDaily_KeyUp(sender As Object, e As KeyEventArgs) Handles BtnDaily.KeyUp
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Down Then
            Me.TxtLoanAmt.Focus()
        End If
    End Sub
    Private Sub TxtLoanAmt_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtLoanAmt.KeyUp
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Down Then
            Me.CmdLoanType.Focus()
        End If
    End Sub
    Private Sub TxtPercentPerYrOrAmt_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtPercentPerYrOrAmt.KeyUp
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Down Then
            Me.TxtLoanTenure.Focus()
        End If
    End Sub
    Private Sub TxtLoanTenure_KeyUp(sender As Object, e As KeyEventArgs)
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Down Then
            Me.TxtSalesMan.Focus()
        End If
    End Sub
    Private Sub TxtSalesMan_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtSalesMan.KeyUp
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Down Then
            Me.TxtDocument.Focus()
        End If
    End Sub
    Private Sub TxtDocument_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtDocument.KeyUp
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Down Then
            Me.TxtRemarks.Focus()
        End If
    End Sub
    Private Sub TxtRemarks_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtRemarks.KeyUp
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Down Then
            Me.BtnAccept.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Ctrl+Down, plain Down or the D key all move from Monthly to Daily.
    ''' </summary>
    Private Sub BtnMonthly_KeyUp(sender As Object, e As KeyEventArgs) Handles BtnMonthly.KeyUp
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Down Then
            Me.BtnDaily.Focus()
        End If
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.D Then
            Me.BtnDaily.Focus()
        End If
    End Sub
    Private Sub TxtPartyName_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtPartyName.KeyDown
        On Error Resume Next
        ' In these KeyDown handlers, Up arrow, or Down with Ctrl held, moves backward. Party goes
        ' back to loan date, and loan date goes back to the loan id.
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Up Then
            Me.TxtLoanDate.Focus()
        End If
    End Sub
    Private Sub TxtLoanDate_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtLoanDate.KeyDown
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Up Then
            Me.TxtLoanId.Focus()
        End If
    End Sub
    Private Sub TxtLoanDate_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtLoanDate.KeyUp
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Down Then
            Me.TxtPartyName.Focus()
        End If
    End Sub
    Private Sub TxtRemarks_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtRemarks.KeyDown
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Up Then
            Me.TxtDocument.Focus()
        End If
    End Sub
    Private Sub TxtDocument_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtDocument.KeyDown
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Up Then
            Me.TxtSalesMan.Focus()
        End If
    End Sub
    Private Sub TxtSalesMan_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtSalesMan.KeyDown
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Up Then
            Me.TxtLoanTenure.Focus()
        End If
    End Sub
    Private Sub TxtLoanTenure_KeyDown(sender As Object, e As KeyEventArgs)
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Up Then
            Me.TxtPercentPerYrOrAmt.Focus()
        End If
    End Sub
    Private Sub TxtPercentPerYrOrAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtPercentPerYrOrAmt.KeyDown
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Up Then
            Me.CmdInterest.Focus()
        End If
    End Sub
    Private Sub CmdInterest_KeyDown(sender As Object, e As KeyEventArgs) Handles CmdInterest.KeyDown
    End Sub
    Private Sub CmdLoanType_KeyDown(sender As Object, e As KeyEventArgs) Handles CmdLoanType.KeyDown
    End Sub
    Private Sub TxtLoanAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtLoanAmt.KeyDown
        On Error Resume Next
        ' Up from the amount returns to BtnMonthly, and Up from BtnMonthly returns to the party
        ' box, which reverses the forward chain.
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Up Then
            Me.BtnMonthly.Focus()
        End If
    End Sub
    Private Sub BtnMonthly_KeyDown(sender As Object, e As KeyEventArgs) Handles BtnMonthly.KeyDown
        On Error Resume Next
        If (e.Control And e.KeyCode = Keys.Down) Or e.KeyCode = Keys.Up Then
            Me.TxtPartyName.Focus()
        End If
    End Sub
    Private Sub BtnDaily_GotFocus(sender As Object, e As EventArgs) Handles BtnDaily.GotFocus
        On Error Resume Next
        Me.BtnDaily.BackColor = Color.Lime
    End Sub
    Private Sub BtnDaily_LostFocus(sender As Object, e As EventArgs) Handles BtnDaily.LostFocus
        On Error Resume Next
        Me.BtnDaily.BackColor = Color.White
    End Sub
    Private Sub BtnDaily_KeyPress(sender As Object, e As KeyPressEventArgs) Handles BtnDaily.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            Me.TxtLoanTenure.Focus()
        End If
    End Sub
    Private Sub btnBank_CheckedChanged(sender As Object, e As EventArgs) Handles rbBank.CheckedChanged
        On Error Resume Next
        ' The bank combo can be chosen only while the bank option is checked; any other payment
        ' option disables it.
        If rbBank.Checked Then
            cmbBankName.Enabled = True
        Else
            cmbBankName.Enabled = False
        End If
    End Sub

    Private Sub CmdLoanType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmdLoanType.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Enter in the payment section leads to rdamount, whether it comes from cash, from the bank
    ''' combo or from the interest account combo.
    ''' </summary>
    Private Sub rbCash_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rbCash.KeyPress
        If Asc(e.KeyChar) = 13 Then
            Me.rdamount.Focus()
        End If
    End Sub

    Private Sub cmbPrincipal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbPrincipal.KeyPress
        If Asc(e.KeyChar) = 13 Then
            Me.cmbInterestAC.Focus()
        End If
    End Sub

    Private Sub cmbInterest_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbInterestAC.KeyPress
        If Asc(e.KeyChar) = 13 Then
            Me.rdamount.Focus()
        End If
    End Sub

    Private Sub cmbBankName_GotFocus(sender As Object, e As EventArgs) Handles cmbBankName.GotFocus
        Me.cmbBankName.DroppedDown = True
    End Sub

    Private Sub cmbPrincipal_GotFocus(sender As Object, e As EventArgs) Handles cmbPrincipal.GotFocus
        Me.cmbPrincipal.DroppedDown = True
    End Sub

    Private Sub cmbPrincipal_LostFocus(sender As Object, e As EventArgs) Handles cmbPrincipal.LostFocus
        Me.cmbPrincipal.DroppedDown = False
    End Sub

    Private Sub cmbInterest_GotFocus(sender As Object, e As EventArgs) Handles cmbInterestAC.GotFocus
        Me.cmbInterestAC.DroppedDown = True
    End Sub

    Private Sub cmbInterest_LostFocus(sender As Object, e As EventArgs) Handles cmbInterestAC.LostFocus
        Me.cmbInterestAC.DroppedDown = False
    End Sub

    ''' <summary>
    ''' The loan id is checked for generated interest first. If interest exists, Accept and Delete
    ''' are disabled and Label26 is shown, so the loan cannot be changed from this form until
    ''' another id is loaded.
    ''' </summary>
    Private Sub btnDetele_Click(sender As Object, e As EventArgs) Handles btnDetele.Click
        On Error Resume Next
        Dim ch As MsgBoxResult
        Dim str As String = String.Empty

        ch = MsgBox("Delete ?" & Chr(13) & "Are You Sure ?", vbQuestion + vbYesNo, "Generate Loan")
        If ch = MsgBoxResult.Yes Then
            If dmCheckInterestGenerated(Me.lblConStr.Text.ToString.Trim, Me.TxtLoanId.Text) Then
                Me.BtnAccept.Enabled = False
                Me.Label26.Visible = True
                Me.btnDetele.Enabled = False
                MessageBox.Show("Loan Can Not Be Delete Because Interest Raised For This Loan Id.")
            Else
                Me.BtnAccept.Enabled = True
                Me.Label26.Visible = False
                Me.btnDetele.Enabled = True

                SK_CheckMultiIntSno(Me.TxtLoanId, Me.Text10, "LoanID", "Narration", "LoanAllotment", G_con)


                ' lblJrNo holds journal numbers separated by commas. "101,102" gives arr(0)="101"
                ' and arr(1)="102", so both deletes use mno in ('101','102').
                Dim arr() As String = Split(Me.lblJrNo.Text, ",")
                If arr.Length > 0 Then
                    Dim user As String = Me.TxtLoanId.Text.Trim
                    ' The error handler lets a failed Execute continue, so Err is cleared first
                    ' and checked after each statement. The first failure shows its description
                    ' and stops the chain.
                    Err.Clear()
                    ' Journal detail rows are deleted before the journal headers they belong to.
                    ' Any single quote in a number is doubled so it stays inside the SQL literal.
                    str = "delete from JOURNALDETAIL where mno in ('" & arr(0).Replace("'", "''") & "','" & arr(1).Replace("'", "''") & "')"
                    G_con.Execute(str)
                    If Err.Number <> 0 Then MessageBox.Show("Loan Not Deleted. " & Err.Description) : Exit Sub
                    str = "delete from JOURNAL where mno in ('" & arr(0).Replace("'", "''") & "','" & arr(1).Replace("'", "''") & "')"
                    G_con.Execute(str)
                    If Err.Number <> 0 Then MessageBox.Show("Loan Not Deleted. " & Err.Description) : Exit Sub
                    ' Val reads only the leading number, so "12A" deletes loan 12 and non-numeric
                    ' text gives 0.
                    str = "delete from loanAllotment where loanid=" & Val(Me.TxtLoanId.Text.Trim)

                    G_con.Execute(str)
                    If Err.Number <> 0 Then MessageBox.Show("Loan Not Deleted. " & Err.Description) : Exit Sub
                    ' The log receives the loan id captured before clearLoanForm blanks the form.
                    Call Common.WriteUserlog("Generate Loan Delete", user, "ACCOUNTS", "", "", "", "", "", Nothing, 3, 0, lblConStr.Text.Trim)
                    MessageBox.Show("Loan Deleted Successfully.")
                    ' clearLoanForm resets the form only after all three deletes have succeeded.
                    Call clearLoanForm(Me)
                End If
                Me.TxtPartyName.Focus()
            End If

        End If

    End Sub

    Private Sub rbBank_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rbBank.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            Me.cmbBankName.Focus()
        End If
    End Sub

    Private Sub btnDetele_Leave(sender As Object, e As EventArgs) Handles btnDetele.Leave
        On Error Resume Next
        Me.btnDetele.BackColor = Color.Lime
    End Sub

    Private Sub btnDetele_GotFocus(sender As Object, e As EventArgs) Handles btnDetele.GotFocus
        On Error Resume Next
        Me.btnDetele.BackColor = Color.Red
    End Sub

    Private Sub rdamount_CheckedChanged(sender As Object, e As EventArgs) Handles rdamount.CheckedChanged

    End Sub

    Private Sub rdpercentage_CheckedChanged(sender As Object, e As EventArgs) Handles rdpercentage.CheckedChanged
        On Error Resume Next
    End Sub

    Private Sub cmbBankName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbBankName.KeyPress
        If Asc(e.KeyChar) = 13 Then
            Me.rdamount.Focus()
        End If
    End Sub

    Private Sub rdamount_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rdamount.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            ' Enter in the amount option moves on to the fine amount, then to the penalty account,
            ' then to the principal option and then to the penalty days box.
            Me.txtfineperamt.Focus()
        End If
    End Sub

    Private Sub cmdpenalty_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmdpenalty.KeyPress
        On Error Resume Next
        If Asc(e.KeyChar) = 13 Then
            Me.rbPrincipal.Focus()
        End If

    End Sub

    Private Sub cmdpenalty_Enter(sender As Object, e As EventArgs) Handles cmdpenalty.Enter
        On Error Resume Next
        Me.cmdpenalty.DroppedDown = True
    End Sub

    Private Sub CmdInterest_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmdInterest.SelectedIndexChanged
    End Sub

    Private Sub cmdpenalty_LostFocus(sender As Object, e As EventArgs) Handles cmdpenalty.LostFocus
        On Error Resume Next

        Me.cmdpenalty.DroppedDown = False
    End Sub

    Private Sub TxtLoanAmt_TextChanged(sender As Object, e As EventArgs) Handles TxtLoanAmt.TextChanged

    End Sub

    Private Sub txtfineperamt_TextChanged(sender As Object, e As EventArgs) Handles txtfineperamt.TextChanged

    End Sub

    ''' <summary>
    ''' Enter moves on to the penalty combo, and every key then goes through KeyValidate.
    ''' </summary>
    Private Sub txtfineperamt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtfineperamt.KeyPress
        If Asc(e.KeyChar) = 13 Then
            Me.cmdpenalty.Focus()
        End If
        Call KeyValidate(e)
    End Sub

    Private Sub rbPrincipal_CheckedChanged(sender As Object, e As EventArgs) Handles rbPrincipal.CheckedChanged

    End Sub

    Private Sub rbPrincipal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rbPrincipal.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            Me.txtNoofdayspanalty.Focus()
        End If
    End Sub


    Private Sub rbPrincipal_ImeModeChanged(sender As Object, e As EventArgs) Handles rbPrincipal.ImeModeChanged

    End Sub

    Private Sub Label30_Click(sender As Object, e As EventArgs) Handles Label30.Click

    End Sub

    ''' <summary>
    ''' Tenure is checked only against the checked interval. Monthly rejects values below 0 or above
    ''' 12, and daily rejects values below 0 or above 365. For example, 13 with Monthly checked
    ''' shows the message, and e.Cancel keeps focus in the box. Val turns text with no leading
    ''' number into 0, which passes. If neither interval is checked, nothing is checked.
    ''' </summary>
    Private Sub TxtLoanTenure_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtLoanTenure.Validating
        If Me.BtnMonthly.Checked Then
            If Val(Me.TxtLoanTenure.Text) < 0 Or Val(Me.TxtLoanTenure.Text) > 12 Then
                MessageBox.Show("Please Enter Month Interval Between 1 To 12.")
                e.Cancel = True
            End If
        ElseIf Me.BtnDaily.Checked Then
            If Val(Me.TxtLoanTenure.Text) < 0 Or Val(Me.TxtLoanTenure.Text) > 365 Then
                MessageBox.Show("Please Enter Day Interval Between 1 To 365.")
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This closes the shared G_con on every path that closes the form, including the Close button,
    ''' which has already closed it.
    ''' </summary>
    Private Sub frmCreateLoan_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        G_con.Close()
    End Sub

    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint

    End Sub

    Private Sub cmbInterestAC_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbInterestAC.SelectedIndexChanged

    End Sub

    Private Sub cmdpenalty_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmdpenalty.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Entering the loan type combo opens its list, as the interest, bank, principal and penalty
    ''' combos do when they get focus.
    ''' </summary>
    Private Sub CmdLoanType_Enter(sender As Object, e As EventArgs) Handles CmdLoanType.Enter
        CmdLoanType.DroppedDown = True
    End Sub

    Private Sub rbCash_CheckedChanged(sender As Object, e As EventArgs) Handles rbCash.CheckedChanged

    End Sub

    Private Sub TxtPartyName_TextChanged(sender As Object, e As EventArgs) Handles TxtPartyName.TextChanged

    End Sub

    Private Sub TxtLoanTenure_TextChanged(sender As Object, e As EventArgs) Handles TxtLoanTenure.TextChanged

    End Sub

    Private Sub TxtPercentPerYrOrAmt_TextChanged(sender As Object, e As EventArgs) Handles TxtPercentPerYrOrAmt.TextChanged

    End Sub

    ''' <summary>
    ''' The fine amount box follows the same focus colours as the other text boxes: Lime while
    ''' focused, White after.
    ''' </summary>
    Private Sub txtfineperamt_GotFocus(sender As Object, e As EventArgs) Handles txtfineperamt.GotFocus
        On Error Resume Next
        Me.txtfineperamt.BackColor = Color.Lime
    End Sub

    Private Sub txtfineperamt_LostFocus(sender As Object, e As EventArgs) Handles txtfineperamt.LostFocus
        Me.txtfineperamt.BackColor = Color.White
    End Sub

    Private Sub TxtLoanId_GotFocus(sender As Object, e As EventArgs) Handles TxtLoanId.GotFocus
        Me.TxtLoanId.BackColor = Color.Lime
    End Sub

    Private Sub TxtLoanId_LostFocus(sender As Object, e As EventArgs) Handles TxtLoanId.LostFocus
        Me.TxtLoanId.BackColor = Color.White
    End Sub

    Private Sub rbPrincipalAndInt_CheckedChanged(sender As Object, e As EventArgs) Handles rbPrincipalAndInt.CheckedChanged

    End Sub

    ''' <summary>
    ''' Both penalty basis options send Enter to the penalty days box.
    ''' </summary>
    Private Sub rbPrincipalAndInt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rbPrincipalAndInt.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            Me.txtNoofdayspanalty.Focus()
        End If
    End Sub

    Private Sub txtNoofdayspanalty_TextChanged(sender As Object, e As EventArgs) Handles txtNoofdayspanalty.TextChanged

    End Sub

    ''' <summary>
    ''' Enter returns to TxtSalesMan, which rejoins the main field order after the penalty section;
    ''' every key is also passed to KeyValidate.
    ''' </summary>
    Private Sub txtNoofdayspanalty_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNoofdayspanalty.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            Me.TxtSalesMan.Focus()
        End If
        Call KeyValidate(e)
    End Sub

    Private Sub cmbBankName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBankName.SelectedIndexChanged

    End Sub

End Class
End Namespace

' Form code that reads loan figures from its text boxes and writes a whole-number instalment
' amount into TxtEmiAmtGen. On load it opens an OLE DB connection from lblConStr and runs the SMS
' check. Calling type 0 then loads autocomplete, and type 1 looks up an existing EMI row by
' invoice number and type. The connection is closed before the serial number is set. Leaving the
' interest box recalculates the instalment, and cmbCalculationOn chooses the method. Numbers are
' parsed with Val, so blank or non-numeric text counts as zero.
Imports System.Data.OleDb
Namespace pmsCommonNet4
Partial Public Class asMakeEMI
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssTips As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents lblEMIAmount As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents lblInterest As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents lblCallingType As System.Windows.Forms.Label
    Public WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents txtInvoiceType As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents cmbAc As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents txtJrlNo As System.Windows.Forms.TextBox
    Public WithEvents lblIsJRL As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Index 0 uses the reducing-balance formula in rKEmiAmtGenerate, and index 1 uses the flat
    ''' split in txtInterest_LostFocus; any other index leaves the amount unchanged.
    ''' </summary>
    Friend WithEvents cmbCalculationOn As System.Windows.Forms.ComboBox
    Public WithEvents txtProcFeeMNO As System.Windows.Forms.TextBox
    Public WithEvents txtProcFeeJRL As System.Windows.Forms.TextBox
    Public WithEvents txtPartyNo As System.Windows.Forms.TextBox
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents cbSendSMS As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssSMSOff As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblRegistrationNo As System.Windows.Forms.Label
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssNote As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdEMIStyle As System.Windows.Forms.ContextMenuStrip
    Public WithEvents tsmMonthlyEMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmDailyEMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents rbDaily As System.Windows.Forms.RadioButton
    Friend WithEvents rbMonthly As System.Windows.Forms.RadioButton

#Region "Form/Window Specific Functions"
    Private Sub asMakeEMI_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Pressing Enter is turned into a Tab keystroke, so focus moves to the next control.
        On Error Resume Next
        If e.KeyCode = Keys.Return Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub asMakeEMI_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With On Error Resume Next, a failing step such as opening the connection or running the
        ' query is skipped and the handler carries on, so the form still opens with defaults.
        On Error Resume Next
        Dim strReturnEMISNo As String = ""
        Dim strQ As String = ""
        Dim cnn As New OleDbConnection
        cnn.ConnectionString = lblConStr.Text
        If cnn.State = ConnectionState.Closed Then cnn.Open()
        asCheckSMSAbility(cnn)
        ' Val returns 0 for empty or non-numeric text, so only an explicit 1 takes the lookup
        ' branch; every other value goes the autocomplete route or neither.
        If Val(lblCallingType.Text) = 0 Then
            asLoadAutoComplete(cnn)
        End If

        If Val(lblCallingType.Text) = 1 Then
            ' Single quotes are doubled so that invoice values containing an apostrophe stay
            ' inside their SQL string literals.
            strQ = "select * from emi where invno='" & Replace(txtInvNo.Text, "'", "''") & "' and invtype='" & Replace(txtInvoiceType.Text, "'", "''") & "'"
            Dim dtD As New DataTable

            dtD = KE_as_TableDataListInDataTable(strQ, cnn)
            ' When several rows match, only the first row's EMINO is used; with no match the
            ' string stays empty.
            If dtD.Rows.Count > 0 Then
                strReturnEMISNo = CStr(dtD.Rows(0)("EMINO"))
            End If

        End If

        ' The connection is closed here, so rKEmiSerialNo receives only the string: the found
        ' EMINO or an empty value.
        cnn.Close()
        cmbCalculationOn.SelectedIndex = 0
        rKEmiSerialNo(strReturnEMISNo)
        ' Only calling type 1 disables the serial box; every other value leaves it editable.
        If Val(lblCallingType.Text) = 1 Then
            TxtEmiSno.Enabled = False
        Else
            TxtEmiSno.Enabled = True
        End If
        strQ = Nothing
        strReturnEMISNo = Nothing
        cnn = Nothing
    End Sub


#End Region


#Region "UDF Functions"

    ''' <summary>
    ''' Runs each time the interest box loses focus, so the amount tracks the latest interest, loan
    ''' and instalment count.
    ''' </summary>
    Private Sub txtInterest_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInterest.LostFocus
        If cmbCalculationOn.SelectedIndex = 0 Then
            rKEmiAmtGenerate()
        ElseIf cmbCalculationOn.SelectedIndex = 1 Then 'emi amt will calculate 
            ' In the flat mode the interest box holds a total interest amount, not a rate. For
            ' example, 12000 interest on a 100000 loan over 12 instalments gives 112000 / 12 =
            ' 9333.33, shown as 9333.
            Dim dblTotalAndLoanAmount As Double = 0
            dblTotalAndLoanAmount = Val(txtInterest.Text) + Val(TxtLoanAmt.Text)
            Dim dblroundOff As Double = 0
            dblroundOff = CDbl(Format(dblTotalAndLoanAmount / Val(TxtEmiNo.Text), "#######0.00"))
            Dim dblEMI As Double = 0
            dblEMI = (dblTotalAndLoanAmount / Val(TxtEmiNo.Text))
            ' The format string rounds to a whole number, so the paise part is dropped from the
            ' shown amount.
            TxtEmiAmtGen.Text = Format(dblEMI, "######0")
        End If
    End Sub


    ''' <summary>
    ''' Treats the interest box as interest per instalment. For example, 1000 × 12 + 100000 =
    ''' 112000, and divided by 12 that is 9333.33, shown as 9333.
    ''' </summary>
    Private Sub rKEmiAmtGenerate_______()
        On Error Resume Next
        Dim dblTotalAndLoanAmount As Double = 0
        dblTotalAndLoanAmount = Val(txtInterest.Text) * Val(TxtEmiNo.Text) + Val(TxtLoanAmt.Text)
        Dim dblroundOff As Double = 0
        dblroundOff = CDbl(Format(dblTotalAndLoanAmount / Val(TxtEmiNo.Text), "#######0.00"))
        Dim dblEMI As Double = 0
        dblEMI = (dblTotalAndLoanAmount / Val(TxtEmiNo.Text))
        TxtEmiAmtGen.Text = Format(dblEMI, "######0")
    End Sub

    Private Sub rKEmiAmtGenerate()
        On Error Resume Next
        Dim dblEMI As Double = 0
        Dim dblIntRate As Double = Val(txtInterest.Text)
        Dim dblEMINo As Double = Val(TxtEmiNo.Text)
        ' The yearly percentage is divided by 12 and rounded to at most six decimals. For example,
        ' 12 gives exactly 1, and 10 gives 0.833333.
        dblEMI = CDbl(Format(dblIntRate / 12, "#######0.00####"))
        Dim dblLoanAmt As Double = Val(TxtLoanAmt.Text)
        Dim dblEMIAmount As Double
        Dim dblPrincipal As Double = dblLoanAmt
        Dim dblRate As Double = dblEMI
        Dim dblPeriods As Double = dblEMINo
        ' Reducing-balance instalment P*r*(1+r)^n/((1+r)^n-1), with r as the monthly rate in
        ' percent divided by 100. For example, 100000 at 12% for 12 instalments gives r = 0.01 and
        ' about 8884.88, shown as 8885. An interest-free plan divides the loan by the instalments.
        If dblRate = 0 Then
            ' With a zero rate the formula would divide zero by zero, so the loan is split evenly
            ' instead. For example, 60000 over 12 gives 5000.
            dblEMIAmount = dblPrincipal / dblPeriods
        Else
            dblEMIAmount = dblPrincipal * (dblRate / 100 * (((1 + dblRate / 100) ^ dblPeriods) / (((1 + dblRate / 100) ^ dblPeriods) - 1)))
        End If
        TxtEmiAmtGen.Text = Format(dblEMIAmount, "#######0")
        ' Assigning Nothing to a Double only resets it to 0; these lines do not change the result.
        dblEMI = Nothing
        dblIntRate = Nothing
        dblEMINo = Nothing
        dblLoanAmt = Nothing
        dblEMIAmount = Nothing
        dblPrincipal = Nothing
        dblRate = Nothing
        dblPeriods = Nothing
    End Sub

    ''' <summary>
    ''' Same monthly-rate calculation as rKEmiAmtGenerate, but it applies the formula for every
    ''' rate, with no separate zero-rate branch.
    ''' </summary>
    Private Sub rKEmiAmtGenerate_g070721()
        On Error Resume Next
        Dim dblEMI As Double = 0
        Dim dblIntRate As Double = Val(txtInterest.Text)
        Dim dblEMINo As Double = Val(TxtEmiNo.Text)
        dblEMI = CDbl(Format(dblIntRate / 12, "#######0.00####"))
        Dim dblLoanAmt As Double = Val(TxtLoanAmt.Text)
        Dim dblEMIAmount As Double
        Dim dblPrincipal As Double = dblLoanAmt
        Dim dblRate As Double = dblEMI
        Dim dblPeriods As Double = dblEMINo
        ' Here r is the monthly percentage divided by 100, and the result is P·r·(1+r)^n /
        ' ((1+r)^n − 1).
        dblEMIAmount = dblPrincipal * (dblRate / 100 * (((1 + dblRate / 100) ^ dblPeriods) / (((1 + dblRate / 100) ^ dblPeriods) - 1)))
        TxtEmiAmtGen.Text = Format(dblEMIAmount, "#######0")
        dblEMI = Nothing
        dblIntRate = Nothing
        dblEMINo = Nothing
        dblLoanAmt = Nothing
        dblEMIAmount = Nothing
        dblPrincipal = Nothing
        dblRate = Nothing
        dblPeriods = Nothing
    End Sub

#End Region
End Class
End Namespace

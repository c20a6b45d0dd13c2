' Fills party details from a sale invoice, decides whether the SMS controls appear, builds an EMI
' SMS text from the form's fields, stores an EMI style setting and steps keyboard focus through
' the entry fields. An invoice number typed into txtInvNo is looked up when focus leaves the box,
' over an OleDb connection built from the text in lblConStr, and the matching party's name, code
' and phone are copied into the form. asCheckSMSAbility shows or hides cbSendSMS from two settings
' tables. asSendSMS later reads cbSendSMS.Checked and the caption of BtnAccept to decide whether a
' message applies to the current save. Most inputs turn Enter into a Tab keystroke and select
' their whole text on focus.
Imports pmsEssGbNet4
Imports System.Data.OleDb

Namespace pmsCommonNet4
Partial Public Class asMakeEMI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below attach to these controls' events.
    ''' </summary>
    Public WithEvents txtpartyName As System.Windows.Forms.TextBox
    Public WithEvents txtInvNo As System.Windows.Forms.TextBox
    Public WithEvents txtMobile As System.Windows.Forms.TextBox
    Public WithEvents BtnAccept As System.Windows.Forms.Button
    Public WithEvents txtProcFee As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Runs when focus leaves the invoice box. Blank text skips the lookup, so the party fields
    ''' keep whatever they held. Only the first row of the sale and party join is used, and e.Cancel
    ''' is never set, so focus moves on even when nothing matches.
    ''' </summary>
    Private Sub txtInvNo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtInvNo.Validating
        If Me.txtInvNo.Text.Trim <> "" Then
            Dim [cStr] As String
            Dim asCon As New OleDb.OleDbConnection
            asCon.ConnectionString = lblConStr.Text
            asCon.Open()
            ' Single quotes are doubled so an invoice number such as O'1 stays inside the literal
            ' as a.invno='O''1'.
            [cStr] = "select a.phone1 as Mob,p.pname,a.pcode, p.phone1 from sale as a inner join party as p on a.pcode=p.pcode where a.invno='" & txtInvNo.Text.Replace("'", "''") & "'"

            Dim asTable As New DataTable
            asTable = KE_as_TableDataListInDataTable([cStr], asCon)

            ' With no matching sale, the name, party number and mobile are left as they were.
            If asTable.Rows.Count > 0 Then

                If IsDBNull(asTable.Rows(0).Item("pname")) Then
                    txtpartyName.Text = ""
                Else
                    txtpartyName.Text = asTable.Rows(0).Item("pname")
                End If


                If IsDBNull(asTable.Rows(0).Item("pcode")) Then
                    ' A sale row whose pcode is null shows party number 0.
                    txtPartyNo.Text = 0
                Else
                    txtPartyNo.Text = asTable.Rows(0).Item("pcode")
                End If

                ' The party's own phone is written first, but the sale's phone (aliased Mob) is
                ' checked next and overwrites it when filled. When the sale phone is null or empty,
                ' the party phone is kept.
                If IsDBNull(asTable.Rows(0).Item("phone1")) = False Then
                    txtMobile.Text = asTable.Rows(0).Item("phone1")
                End If

                If IsDBNull(asTable.Rows(0).Item("mob")) = False Then
                    If asTable.Rows(0).Item("mob") <> "" Then
                        txtMobile.Text = asTable.Rows(0).Item("mob")
                    Else
                        ' DBNull.ToString gives an empty string, so when both phones are null the
                        ' mobile box is cleared rather than keeping an earlier value.
                        txtMobile.Text = asTable.Rows(0).Item("phone1").ToString
                    End If
                Else
                    txtMobile.Text = asTable.Rows(0).Item("phone1").ToString
                End If
            End If

            If Not asCon Is Nothing Then
                If asCon.State <> ConnectionState.Closed Then
                    asCon.Close()
                End If
            End If

            [cStr] = Nothing
            asCon = Nothing
            asTable = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Clearing the party name also blanks the party number, so a code is not left behind without a
    ''' name.
    ''' </summary>
    Private Sub txtpartyName_TextChanged(sender As Object, e As System.EventArgs) Handles txtpartyName.TextChanged
        On Error Resume Next

        If Me.txtpartyName.Text.Trim = "" Then
            Me.txtPartyNo.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Two gates decide the SMS state. The first is the USESMS row in parameter2, which must have
    ''' FIELDVALUE1 exactly 1. A value of 2 passes the query's &gt;0 filter but still shows "SMS:
    ''' OFF". The second is the 'EMI ENTRY' row in mailsmssetting, which must have smsSentOption 1
    ''' before the send checkbox is shown and checked.
    ''' </summary>
    Private Sub asCheckSMSAbility(ByVal asCon As System.Data.OleDb.OleDbConnection)
        Dim [cStr] As String = ""
        Dim asTable As New DataTable

        [cStr] = "select * from parameter2 where UCASE(fieldname1)='USESMS' AND FIELDVALUE1>0"
        asTable = KE_as_TableDataListInDataTable([cStr], asCon)
        ' The checkbox is hidden before any check, so every early exit leaves it hidden.
        cbSendSMS.Visible = False
        If asTable.Rows.Count > 0 Then
            If asTable.Rows(0).Item("FIELDVALUE1") = 1 Then
                tssSMSOff.Text = "SMS: ON"
            Else
                tssSMSOff.Text = "SMS: OFF"
                tssSMSOff.ToolTipText = "SMS IS NOT ENABLED. PLEASE ENABLE SMS FACILITY."
                Exit Sub
            End If
        Else
            tssSMSOff.Text = "SMS: OFF"
            tssSMSOff.ToolTipText = "SMS IS NOT ENABLED. PLEASE ENABLE SMS FACILITY."
            Exit Sub
        End If

        [cStr] = "select * from mailsmssetting where UCASE(smsformname)='EMI ENTRY'"
        asTable = New DataTable
        asTable.Clear()
        asTable = KE_as_TableDataListInDataTable([cStr], asCon)
        ' The status is reset to OFF even after the first gate set it ON, so it reads ON only when
        ' both settings allow SMS.
        tssSMSOff.Text = "SMS: OFF"
        If asTable.Rows.Count > 0 Then
            If asTable.Rows(0).Item("smsSentOption") = 1 Then
                cbSendSMS.Visible = True
                cbSendSMS.Checked = True
                tssSMSOff.Text = "SMS: ON"
            Else
                ' The checkbox stays hidden and unchecked here, and asSendSMS returns early on an
                ' unchecked box.
                cbSendSMS.Checked = False
            End If
        Else
            cbSendSMS.Checked = False
        End If

        [cStr] = Nothing
        asTable = Nothing
    End Sub

    ''' <summary>
    ''' Builds the EMI message text after a chain of guards. It needs a non-empty
    ''' lblRegistrationNo.Tag, a checked cbSendSMS, a settings row with smsSentOption 1 and
    ''' non-empty text, a caption match and a 10-character mobile. Any failed guard returns with
    ''' nothing built.
    ''' </summary>
    Private Sub asSendSMS(ByVal asCon As System.Data.OleDb.OleDbConnection)
        If lblRegistrationNo.Tag = "" Then
            Exit Sub
        End If
        If cbSendSMS.Checked = False Then
            Exit Sub
        End If
        Dim [cStr] As String = ""
        Dim asTable As New DataTable

        ' The IIF turns a NULL message text into '', so the <>'' test excludes both NULL and empty
        ' texts.
        [cStr] = "select * from mailsmssetting where ucase(smsformname)='EMI ENTRY' AND smsSentOption=1 AND IIF(smsmessagetext IS NULL,'',smsmessagetext) <>''"
        asTable = KE_as_TableDataListInDataTable([cStr], asCon)
        If asTable.Rows.Count = 0 Then
            Exit Sub
        ElseIf asTable.Rows(0).Item("smsoption").ToString.ToUpper = "ENTRY" And BtnAccept.Text.ToUpper = "&MODIFY" Then
            Exit Sub
        ElseIf asTable.Rows(0).Item("smsoption").ToString.ToUpper = "MODIFY" And BtnAccept.Text.ToUpper = "&ACCEPT" Then
            Exit Sub
        End If

        Dim asMsgtext As String = ""
        asMsgtext = asTable.Rows(0).Item("smsmessagetext")
        If asMsgtext = "" Then
            Exit Sub
        End If

        ' Only the length is checked after trimming, so any 10 characters are accepted as a mobile
        ' number.
        If Me.txtMobile.Text.Trim.Length <> 10 Then
            Exit Sub
        End If

        ' Each placeholder is replaced with a case-sensitive String.Replace. A placeholder absent
        ' from the template is simply not changed, and a misspelled one stays in the text.
        asMsgtext = asMsgtext.Replace("<EMINO>", Me.TxtEmiSno.Text.Trim)
        ' If the masked text is laid out as dd/MM/yyyy, characters 1 to 6 are the day, month and
        ' both slashes, and characters 9 to 10 are the last two year digits. The result is a
        ' dd/MM/yy date.
        asMsgtext = asMsgtext.Replace("<EMICDATE>", Mid(Me.txtEmiDate.Text, 1, 6) & Mid(Me.txtEmiDate.Text, 9, 2))
        asMsgtext = asMsgtext.Replace("<EMIPARTY>", Me.txtpartyName.Text)
        asMsgtext = asMsgtext.Replace("<EMIMOB>", Me.txtMobile.Text.Trim)
        asMsgtext = asMsgtext.Replace("<EMISDATE>", Format(Me.DtpEmiDate.Value, "MMM yy"))
        asMsgtext = asMsgtext.Replace("<EMINOS>", Me.TxtEmiNo.Text)
        ' Val gives 0 for blank or non-numeric text and stops at the first character it cannot
        ' read, so "1,500" becomes 1.
        asMsgtext = asMsgtext.Replace("<EMIAMTPM>", Val(Me.TxtEmiAmtGen.Text).ToString)
        asMsgtext = asMsgtext.Replace("<EMIPFEE>", Val(Me.txtProcFee.Text).ToString)

        ' A daily plan prints DAILY. Otherwise the message shows the day of the month of the EMI
        ' start date.
        If rbDaily.Checked = True Then
            asMsgtext = asMsgtext.Replace("<EMIPDAY>", "DAILY")
        Else
            asMsgtext = asMsgtext.Replace("<EMIPDAY>", Me.DtpEmiDate.Value.Day.ToString)
        End If

        asMsgtext = asMsgtext.Replace("<EMIINV>", Me.txtInvNo.Text.Trim)
        asMsgtext = asMsgtext.Replace("<EMITTOTAMT>", Val(Me.lblEMIAmount.Text).ToString)
        asMsgtext = asMsgtext.Replace("<EMILOANAMT>", Val(Me.TxtLoanAmt.Text).ToString)
        Dim asFROM As DateTime
        Dim asTo As DateTime
        ' The range runs from the first day of the start month to (instalments - 1) months later.
        ' A start in April with 12 instalments ends in March of the next year. A blank count gives
        ' Val 0, and AddMonths(-1) then ends the range a month before it starts.
        asFROM = New DateTime(Me.DtpEmiDate.Value.Year, Me.DtpEmiDate.Value.Month, 1)
        asTo = Nothing
        asTo = asFROM.AddMonths(CInt(Val(Me.TxtEmiNo.Text) - 1))
        asMsgtext = asMsgtext.Replace("<EMIFROMTO>", Format(asFROM, "MMM yy") & "-" & Format(asTo, "MMM yy"))
        ' The COMPANY table is read only when a company placeholder is present, and only its first
        ' row is used. NAME fills <COMPNAMEBIG> and SHORTNAME fills <COMPANYNAME>. With no row,
        ' both placeholders stay in the text.
        If asMsgtext.Contains("<COMPANYNAME>") = True Or asMsgtext.Contains("<COMPNAMEBIG>") = True Then
            [cStr] = "SELECT * FROM [COMPANY]"
            Dim asTAB2 As New DataTable
            asTAB2 = KE_as_TableDataListInDataTable([cStr], asCon)
            If asTAB2.Rows.Count > 0 Then
                asMsgtext = asMsgtext.Replace("<COMPNAMEBIG>", asTAB2.Rows(0).Item("NAME").ToString)
                asMsgtext = asMsgtext.Replace("<COMPANYNAME>", asTAB2.Rows(0).Item("SHORTNAME").ToString)
            End If
        End If

        Dim asPath As String = ""
        asPath = Application.StartupPath
        Dim asXml As New xmlUtility
        [cStr] = Nothing
        asTable = Nothing
        asMsgtext = Nothing
        asFROM = Nothing
        asTo = Nothing
        asPath = Nothing
        asXml = Nothing
    End Sub

    Private Sub cmbCalculationOn_TextChanged(sender As Object, e As System.EventArgs) Handles cmbCalculationOn.TextChanged
        ' Selection 0 limits the interest box to 5 characters, and any other selection allows 8.
        ' Text already longer than a new, lower limit is not trimmed.
        If cmbCalculationOn.SelectedIndex = 0 Then
            txtInterest.MaxLength = 5
        Else
            txtInterest.MaxLength = 8
        End If
    End Sub

    ''' <summary>
    ''' Requests a full garbage collection while the form closes. It neither cancels nor changes the
    ''' close.
    ''' </summary>
    Private Sub asMakeEMI_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GC.Collect()
    End Sub
    ''' <summary>
    ''' The delete runs before the insert, so at most one EMITYPEDEF row remains, holding tp in the
    ''' column spelled FiledValue2. A Nothing tp is stored as an empty string.
    ''' </summary>
    Private Sub setParamteterForEMIStyle(ByVal tp As String)
        Dim conn As New OleDb.OleDbConnection
        conn.ConnectionString = lblConStr.Text
        If conn.State = ConnectionState.Closed Then
            conn.Open()
        End If

        Dim [cStr] As String = "Delete From parameter2 where fieldname1='EMITYPEDEF'"
        Dim scmd As New OleDb.OleDbCommand
        scmd = New OleDb.OleDbCommand([cStr], conn)
        scmd.ExecuteNonQuery()
        scmd.Dispose()

        [cStr] = "Insert into parameter2 (fieldname1,FiledValue2) values('EMITYPEDEF',?)"
        scmd = New OleDb.OleDbCommand([cStr], conn)
        ' OleDb binds parameters by position to the ? marker, so the name "@tp" is ignored and
        ' only the order counts.
        scmd.Parameters.AddWithValue("@tp", If(tp, ""))
        scmd.ExecuteNonQuery()
        scmd.Dispose()
        conn.Close()
    End Sub
    Private Sub txtProcFee_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtProcFee.TextChanged

    End Sub

    ''' <summary>
    ''' Character 13 is Enter. Sending {TAB} moves focus to the next control in tab order, and the
    ''' KeyPress handlers below repeat this for their own controls.
    ''' </summary>
    Private Sub txtProcFee_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtProcFee.KeyPress
        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TxtEmiAmtGen_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtEmiAmtGen.TextChanged

    End Sub

    Private Sub TxtEmiAmtGen_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TxtEmiAmtGen.KeyPress
        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txtInterest_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtInterest.TextChanged

    End Sub

    Private Sub txtInterest_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtInterest.KeyPress
        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TxtEmiNo_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtEmiNo.TextChanged

    End Sub

    Private Sub TxtEmiNo_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TxtEmiNo.KeyPress
        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub cbDaily_CheckedChanged(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one has no Handles clause, so it runs only if attached by
    ''' AddHandler.
    ''' </summary>
    Private Sub cbDaily_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub DtpEmiDate_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DtpEmiDate.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txtMobile_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtMobile.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txtremarks_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtremarks.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txtInvNo_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtInvNo.TextChanged

    End Sub

    Private Sub txtInvoiceType_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtInvoiceType.TextChanged

    End Sub

    Private Sub txtInvoiceType_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtInvoiceType.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TxtEmiSno_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TxtEmiSno.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub txtEmiDate_MaskInputRejected(sender As Object, e As System.Windows.Forms.MaskInputRejectedEventArgs) Handles txtEmiDate.MaskInputRejected

    End Sub

    Private Sub txtEmiDate_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtEmiDate.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TxtLoanAmt_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtLoanAmt.TextChanged

    End Sub

    Private Sub TxtLoanAmt_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TxtLoanAmt.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub cmbProcFeeAc_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbProcFeeAc.SelectedIndexChanged

    End Sub

    Private Sub cmbProcFeeAc_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbProcFeeAc.KeyDown

    End Sub

    Private Sub cmbProcFeeAc_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbProcFeeAc.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub cmbInterestAc_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbInterestAc.SelectedIndexChanged

    End Sub

    Private Sub cmbInterestAc_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbInterestAc.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub cmbAc_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbAc.SelectedIndexChanged

    End Sub

    Private Sub cmbAc_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbAc.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub CheckBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CheckBox1.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' sender is late-bound, so SelectAll is resolved at run time. On Error Resume Next hides the
    ''' failure if the sender has no such method. The GotFocus handlers below do the same for their
    ''' controls.
    ''' </summary>
    Private Sub TxtEmiSno_GotFocus(sender As Object, e As System.EventArgs) Handles TxtEmiSno.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub Textbox1_GotFocus(sender As Object, e As System.EventArgs) Handles Textbox1.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtDay_GotFocus(sender As Object, e As System.EventArgs) Handles txtDay.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub TxtEmiAmtGen_GotFocus(sender As Object, e As System.EventArgs) Handles TxtEmiAmtGen.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtEmiDate_GotFocus(sender As Object, e As System.EventArgs) Handles txtEmiDate.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub TxtEmiNo_GotFocus(sender As Object, e As System.EventArgs) Handles TxtEmiNo.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtInterest_GotFocus(sender As Object, e As System.EventArgs) Handles txtInterest.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtInvNo_GotFocus(sender As Object, e As System.EventArgs) Handles txtInvNo.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtInvoiceType_GotFocus(sender As Object, e As System.EventArgs) Handles txtInvoiceType.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtJrlNo_GotFocus(sender As Object, e As System.EventArgs) Handles txtJrlNo.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub TxtLoanAmt_GotFocus(sender As Object, e As System.EventArgs) Handles TxtLoanAmt.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtMobile_GotFocus(sender As Object, e As System.EventArgs) Handles txtMobile.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtpartyName_GotFocus(sender As Object, e As System.EventArgs) Handles txtpartyName.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtPartyNo_GotFocus(sender As Object, e As System.EventArgs) Handles txtPartyNo.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtProcFee_GotFocus(sender As Object, e As System.EventArgs) Handles txtProcFee.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtProcFeeJRL_GotFocus(sender As Object, e As System.EventArgs) Handles txtProcFeeJRL.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtProcFeeMNO_GotFocus(sender As Object, e As System.EventArgs) Handles txtProcFeeMNO.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub txtremarks_GotFocus(sender As Object, e As System.EventArgs) Handles txtremarks.GotFocus
        On Error Resume Next
        sender.SelectAll()
    End Sub

    Private Sub cmbCalculationOn_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbCalculationOn.SelectedIndexChanged

    End Sub

    Private Sub cmbCalculationOn_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbCalculationOn.KeyPress
        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub Panel2_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

    End Sub

    ''' <summary>
    ''' KeyDown sees Enter first and moves focus straight to the party name. That focus change
    ''' raises txtInvNo's Validating event, which performs the invoice lookup.
    ''' </summary>
    Private Sub txtInvNo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtInvNo.KeyDown
        On Error Resume Next

        If e.KeyCode = Keys.Enter Then
            Me.txtpartyName.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter in the party name jumps directly to the mobile box instead of following tab order.
    ''' </summary>
    Private Sub txtpartyName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtpartyName.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.txtMobile.Focus()
        End If
    End Sub

    Private Sub rbMonthly_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbMonthly.CheckedChanged

    End Sub

    Private Sub rbMonthly_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles rbMonthly.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' Whether rbDaily is checked decides the &lt;EMIPDAY&gt; text in asSendSMS. Enter here moves
    ''' on like the other inputs.
    ''' </summary>
    Private Sub rbDaily_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles rbDaily.KeyPress
        On Error Resume Next

        If Asc(e.KeyChar) = 13 Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

End Class
End Namespace

Namespace pmsCommonNet4
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class asMakeEMI
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.rbDaily = New System.Windows.Forms.RadioButton
        Me.rbMonthly = New System.Windows.Forms.RadioButton
        Me.cmbCalculationOn = New System.Windows.Forms.ComboBox
        Me.btnGenEmi = New System.Windows.Forms.Button
        Me.DtpEmiDate = New System.Windows.Forms.DateTimePicker
        Me.CmbCalType = New System.Windows.Forms.ComboBox
        Me.TxtEmiAmtGen = New System.Windows.Forms.TextBox
        Me.txtInterest = New System.Windows.Forms.TextBox
        Me.TxtEmiNo = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdEMIStyle = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmMonthlyEMI = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmDailyEMI = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cbSendSMS = New System.Windows.Forms.CheckBox
        Me.txtPartyNo = New System.Windows.Forms.TextBox
        Me.txtJrlNo = New System.Windows.Forms.TextBox
        Me.txtremarks = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtMobile = New System.Windows.Forms.TextBox
        Me.txtEmiDate = New System.Windows.Forms.MaskedTextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.TxtEmiSno = New System.Windows.Forms.TextBox
        Me.txtpartyName = New System.Windows.Forms.TextBox
        Me.txtInvoiceType = New System.Windows.Forms.TextBox
        Me.txtInvNo = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.TxtLoanAmt = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Textbox1 = New System.Windows.Forms.TextBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblEMIAmount = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.lblInterest = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.lblNOItem = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Dg = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblConStr = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.BtnReject = New System.Windows.Forms.Button
        Me.BtnDelete = New System.Windows.Forms.Button
        Me.BtnAccept = New System.Windows.Forms.Button
        Me.Label15 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.lblRegistrationNo = New System.Windows.Forms.Label
        Me.lblIsJRL = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblCallingType = New System.Windows.Forms.Label
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.txtProcFeeJRL = New System.Windows.Forms.TextBox
        Me.txtProcFeeMNO = New System.Windows.Forms.TextBox
        Me.txtDay = New System.Windows.Forms.TextBox
        Me.txtProcFee = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.cmbProcFeeAc = New System.Windows.Forms.ComboBox
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.cmbInterestAc = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tssTips = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tssSMSOff = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tssNote = New System.Windows.Forms.ToolStripStatusLabel
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.cmbAc = New System.Windows.Forms.ComboBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.cmdEMIStyle.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.Dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel12.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.rbDaily)
        Me.Panel1.Controls.Add(Me.rbMonthly)
        Me.Panel1.Controls.Add(Me.cmbCalculationOn)
        Me.Panel1.Controls.Add(Me.btnGenEmi)
        Me.Panel1.Controls.Add(Me.DtpEmiDate)
        Me.Panel1.Controls.Add(Me.CmbCalType)
        Me.Panel1.Controls.Add(Me.TxtEmiAmtGen)
        Me.Panel1.Controls.Add(Me.txtInterest)
        Me.Panel1.Controls.Add(Me.TxtEmiNo)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(6, 165)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(307, 155)
        Me.Panel1.TabIndex = 2
        '
        'rbDaily
        '
        Me.rbDaily.AutoSize = True
        Me.rbDaily.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDaily.ForeColor = System.Drawing.Color.Blue
        Me.rbDaily.Location = New System.Drawing.Point(173, 38)
        Me.rbDaily.Name = "rbDaily"
        Me.rbDaily.Size = New System.Drawing.Size(60, 22)
        Me.rbDaily.TabIndex = 2
        Me.rbDaily.TabStop = True
        Me.rbDaily.Text = "Da&ily"
        Me.TT.SetToolTip(Me.rbDaily, "Click here to generate EMI on Daily Basis.")
        Me.rbDaily.UseVisualStyleBackColor = True
        '
        'rbMonthly
        '
        Me.rbMonthly.AutoSize = True
        Me.rbMonthly.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbMonthly.ForeColor = System.Drawing.Color.Blue
        Me.rbMonthly.Location = New System.Drawing.Point(88, 37)
        Me.rbMonthly.Name = "rbMonthly"
        Me.rbMonthly.Size = New System.Drawing.Size(82, 22)
        Me.rbMonthly.TabIndex = 1
        Me.rbMonthly.TabStop = True
        Me.rbMonthly.Text = "Mo&nthly"
        Me.TT.SetToolTip(Me.rbMonthly, "Click here to generate EMI on Montly Basis.")
        Me.rbMonthly.UseVisualStyleBackColor = True
        '
        'cmbCalculationOn
        '
        Me.cmbCalculationOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCalculationOn.FormattingEnabled = True
        Me.cmbCalculationOn.Items.AddRange(New Object() {"EMI %", "MANUAL"})
        Me.cmbCalculationOn.Location = New System.Drawing.Point(105, 65)
        Me.cmbCalculationOn.Name = "cmbCalculationOn"
        Me.cmbCalculationOn.Size = New System.Drawing.Size(124, 24)
        Me.cmbCalculationOn.TabIndex = 4
        Me.TT.SetToolTip(Me.cmbCalculationOn, "Select any of one option given." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If you select EMI% then, the next value will b" & _
                "e treated as an Interest % per year." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Or if, you select MANUAL, the" & _
                " next value will be treated as AMOUNT as an Interest.")
        '
        'btnGenEmi
        '
        Me.btnGenEmi.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnGenEmi.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGenEmi.FlatAppearance.BorderSize = 0
        Me.btnGenEmi.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnGenEmi.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGenEmi.Location = New System.Drawing.Point(109, 121)
        Me.btnGenEmi.Name = "btnGenEmi"
        Me.btnGenEmi.Size = New System.Drawing.Size(189, 23)
        Me.btnGenEmi.TabIndex = 7
        Me.btnGenEmi.Text = "Generate EMI"
        Me.TT.SetToolTip(Me.btnGenEmi, "Click here to Generate EMI Structure monthly in right side grid.")
        Me.btnGenEmi.UseVisualStyleBackColor = False
        '
        'DtpEmiDate
        '
        Me.DtpEmiDate.CustomFormat = "dd/MM/yyyy"
        Me.DtpEmiDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpEmiDate.Location = New System.Drawing.Point(196, 12)
        Me.DtpEmiDate.Name = "DtpEmiDate"
        Me.DtpEmiDate.Size = New System.Drawing.Size(101, 22)
        Me.DtpEmiDate.TabIndex = 0
        Me.TT.SetToolTip(Me.DtpEmiDate, "EMI Date to be started from month.")
        '
        'CmbCalType
        '
        Me.CmbCalType.FormattingEnabled = True
        Me.CmbCalType.Location = New System.Drawing.Point(20, 184)
        Me.CmbCalType.Name = "CmbCalType"
        Me.CmbCalType.Size = New System.Drawing.Size(184, 24)
        Me.CmbCalType.TabIndex = 4
        Me.CmbCalType.Visible = False
        '
        'TxtEmiAmtGen
        '
        Me.TxtEmiAmtGen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtEmiAmtGen.Location = New System.Drawing.Point(196, 93)
        Me.TxtEmiAmtGen.Name = "TxtEmiAmtGen"
        Me.TxtEmiAmtGen.Size = New System.Drawing.Size(101, 22)
        Me.TxtEmiAmtGen.TabIndex = 6
        Me.TxtEmiAmtGen.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TT.SetToolTip(Me.TxtEmiAmtGen, "EMI Value per month.")
        '
        'txtInterest
        '
        Me.txtInterest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInterest.Location = New System.Drawing.Point(235, 66)
        Me.txtInterest.MaxLength = 2
        Me.txtInterest.Name = "txtInterest"
        Me.txtInterest.Size = New System.Drawing.Size(62, 22)
        Me.txtInterest.TabIndex = 5
        Me.txtInterest.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TT.SetToolTip(Me.txtInterest, "Value of Interest either in % per year or whole Interest Amount.")
        '
        'TxtEmiNo
        '
        Me.TxtEmiNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtEmiNo.Location = New System.Drawing.Point(239, 39)
        Me.TxtEmiNo.MaxLength = 3
        Me.TxtEmiNo.Name = "TxtEmiNo"
        Me.TxtEmiNo.Size = New System.Drawing.Size(58, 22)
        Me.TxtEmiNo.TabIndex = 3
        Me.TxtEmiNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TT.SetToolTip(Me.TxtEmiNo, "No of EMI (Month wise) to be alloted to the customer. (E.G 5,10,12,24 etc)")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(10, 93)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(171, 18)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "EMI Amount Generated"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(17, 163)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 18)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Calculation Type"
        Me.Label4.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(10, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 18)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "% Interest"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(10, 12)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 18)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "EMI Start Date"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 18)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "No Of EMI"
        '
        'cmdEMIStyle
        '
        Me.cmdEMIStyle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmMonthlyEMI, Me.tsmDailyEMI})
        Me.cmdEMIStyle.Name = "cmdEMIStyle"
        Me.cmdEMIStyle.Size = New System.Drawing.Size(143, 48)
        '
        'tsmMonthlyEMI
        '
        Me.tsmMonthlyEMI.Name = "tsmMonthlyEMI"
        Me.tsmMonthlyEMI.Size = New System.Drawing.Size(142, 22)
        Me.tsmMonthlyEMI.Text = "Monthly EMI"
        '
        'tsmDailyEMI
        '
        Me.tsmDailyEMI.Name = "tsmDailyEMI"
        Me.tsmDailyEMI.Size = New System.Drawing.Size(142, 22)
        Me.tsmDailyEMI.Text = "Daily EMI"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(452, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 18)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Loan Amount"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.cbSendSMS)
        Me.Panel2.Controls.Add(Me.txtPartyNo)
        Me.Panel2.Controls.Add(Me.txtJrlNo)
        Me.Panel2.Controls.Add(Me.txtremarks)
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Controls.Add(Me.txtMobile)
        Me.Panel2.Controls.Add(Me.txtEmiDate)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.TxtEmiSno)
        Me.Panel2.Controls.Add(Me.txtpartyName)
        Me.Panel2.Controls.Add(Me.txtInvoiceType)
        Me.Panel2.Controls.Add(Me.txtInvNo)
        Me.Panel2.Controls.Add(Me.Label23)
        Me.Panel2.Controls.Add(Me.TxtLoanAmt)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(6, 37)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(771, 125)
        Me.Panel2.TabIndex = 1
        '
        'cbSendSMS
        '
        Me.cbSendSMS.AutoSize = True
        Me.cbSendSMS.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSendSMS.Location = New System.Drawing.Point(567, 38)
        Me.cbSendSMS.Name = "cbSendSMS"
        Me.cbSendSMS.Size = New System.Drawing.Size(101, 22)
        Me.cbSendSMS.TabIndex = 5
        Me.cbSendSMS.Text = "S&end SMS"
        Me.TT.SetToolTip(Me.cbSendSMS, "Check TRUE if want to send SMS." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Check FALSE if do not want to send SMS.")
        Me.cbSendSMS.UseVisualStyleBackColor = True
        '
        'txtPartyNo
        '
        Me.txtPartyNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartyNo.Enabled = False
        Me.txtPartyNo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPartyNo.Location = New System.Drawing.Point(709, 65)
        Me.txtPartyNo.Name = "txtPartyNo"
        Me.txtPartyNo.Size = New System.Drawing.Size(55, 26)
        Me.txtPartyNo.TabIndex = 7
        '
        'txtJrlNo
        '
        Me.txtJrlNo.Location = New System.Drawing.Point(695, 6)
        Me.txtJrlNo.Name = "txtJrlNo"
        Me.txtJrlNo.Size = New System.Drawing.Size(61, 20)
        Me.txtJrlNo.TabIndex = 12
        Me.txtJrlNo.Visible = False
        '
        'txtremarks
        '
        Me.txtremarks.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtremarks.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtremarks.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtremarks.Location = New System.Drawing.Point(347, 94)
        Me.txtremarks.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.txtremarks.MaxLength = 200
        Me.txtremarks.Name = "txtremarks"
        Me.txtremarks.Size = New System.Drawing.Size(417, 26)
        Me.txtremarks.TabIndex = 9
        Me.TT.SetToolTip(Me.txtremarks, "Enter remarks for current EMI if any.")
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(277, 97)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(70, 18)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = "Remarks"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(13, 98)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 18)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Mobile No"
        '
        'txtMobile
        '
        Me.txtMobile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMobile.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtMobile.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMobile.Location = New System.Drawing.Point(121, 94)
        Me.txtMobile.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.txtMobile.MaxLength = 10
        Me.txtMobile.Name = "txtMobile"
        Me.txtMobile.Size = New System.Drawing.Size(150, 26)
        Me.txtMobile.TabIndex = 8
        Me.TT.SetToolTip(Me.txtMobile, "Mobile No of Party. It is required field." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Mobile Number length must be 10 digit." & _
                "")
        '
        'txtEmiDate
        '
        Me.txtEmiDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmiDate.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmiDate.Location = New System.Drawing.Point(328, 6)
        Me.txtEmiDate.Mask = "##/##/####"
        Me.txtEmiDate.Name = "txtEmiDate"
        Me.txtEmiDate.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtEmiDate.Size = New System.Drawing.Size(121, 26)
        Me.txtEmiDate.TabIndex = 1
        Me.TT.SetToolTip(Me.txtEmiDate, "EMI Creation Date.")
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(222, 11)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 18)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "EMI Date"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(13, 11)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 18)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "EMI No"
        '
        'TxtEmiSno
        '
        Me.TxtEmiSno.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtEmiSno.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtEmiSno.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtEmiSno.Location = New System.Drawing.Point(121, 7)
        Me.TxtEmiSno.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.TxtEmiSno.Name = "TxtEmiSno"
        Me.TxtEmiSno.Size = New System.Drawing.Size(95, 26)
        Me.TxtEmiSno.TabIndex = 0
        Me.TT.SetToolTip(Me.TxtEmiSno, "EMI No/Code." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "User can edit Old EMI by entering existing EMI.")
        '
        'txtpartyName
        '
        Me.txtpartyName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtpartyName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.txtpartyName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtpartyName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtpartyName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtpartyName.Location = New System.Drawing.Point(121, 65)
        Me.txtpartyName.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.txtpartyName.MaxLength = 50
        Me.txtpartyName.Name = "txtpartyName"
        Me.txtpartyName.Size = New System.Drawing.Size(585, 26)
        Me.txtpartyName.TabIndex = 6
        Me.TT.SetToolTip(Me.txtpartyName, "Party Name for which Loan/EMI will be generated." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Start typeing to search required P" & _
                "arty.")
        '
        'txtInvoiceType
        '
        Me.txtInvoiceType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvoiceType.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtInvoiceType.Enabled = False
        Me.txtInvoiceType.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInvoiceType.Location = New System.Drawing.Point(328, 36)
        Me.txtInvoiceType.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.txtInvoiceType.Name = "txtInvoiceType"
        Me.txtInvoiceType.Size = New System.Drawing.Size(199, 26)
        Me.txtInvoiceType.TabIndex = 4
        Me.TT.SetToolTip(Me.txtInvoiceType, "Type/Source of Invoice (e.g. SALE)")
        '
        'txtInvNo
        '
        Me.txtInvNo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtInvNo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.txtInvNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInvNo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtInvNo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInvNo.Location = New System.Drawing.Point(121, 36)
        Me.txtInvNo.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.txtInvNo.MaxLength = 20
        Me.txtInvNo.Name = "txtInvNo"
        Me.txtInvNo.Size = New System.Drawing.Size(95, 26)
        Me.txtInvNo.TabIndex = 3
        Me.TT.SetToolTip(Me.txtInvNo, "Inovice No (Sale) against loan will be provided." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Strat typing Invoice No to " & _
                "show similar list of Invoice.")
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(222, 40)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(98, 18)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "Invoice Type"
        '
        'TxtLoanAmt
        '
        Me.TxtLoanAmt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtLoanAmt.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtLoanAmt.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtLoanAmt.Location = New System.Drawing.Point(567, 4)
        Me.TxtLoanAmt.MaxLength = 8
        Me.TxtLoanAmt.Name = "TxtLoanAmt"
        Me.TxtLoanAmt.Size = New System.Drawing.Size(122, 26)
        Me.TxtLoanAmt.TabIndex = 2
        Me.TxtLoanAmt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TT.SetToolTip(Me.TxtLoanAmt, "Loan Amount to be Debited to customer.")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 18)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Invoice No"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(13, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 18)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Party Name"
        '
        'Textbox1
        '
        Me.Textbox1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Textbox1.Location = New System.Drawing.Point(597, -1)
        Me.Textbox1.Name = "Textbox1"
        Me.Textbox1.Size = New System.Drawing.Size(71, 26)
        Me.Textbox1.TabIndex = 7
        Me.Textbox1.Visible = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.lblEMIAmount)
        Me.Panel3.Controls.Add(Me.Label24)
        Me.Panel3.Controls.Add(Me.lblInterest)
        Me.Panel3.Controls.Add(Me.Label22)
        Me.Panel3.Controls.Add(Me.lblNOItem)
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Controls.Add(Me.Dg)
        Me.Panel3.Controls.Add(Me.Label16)
        Me.Panel3.Controls.Add(Me.Label12)
        Me.Panel3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.Location = New System.Drawing.Point(319, 165)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(458, 223)
        Me.Panel3.TabIndex = 4
        '
        'lblEMIAmount
        '
        Me.lblEMIAmount.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblEMIAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEMIAmount.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEMIAmount.Location = New System.Drawing.Point(175, 199)
        Me.lblEMIAmount.Name = "lblEMIAmount"
        Me.lblEMIAmount.Size = New System.Drawing.Size(96, 19)
        Me.lblEMIAmount.TabIndex = 12
        Me.lblEMIAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(107, 200)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(64, 18)
        Me.Label24.TabIndex = 11
        Me.Label24.Text = "EMI Amt"
        '
        'lblInterest
        '
        Me.lblInterest.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblInterest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInterest.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInterest.Location = New System.Drawing.Point(360, 200)
        Me.lblInterest.Name = "lblInterest"
        Me.lblInterest.Size = New System.Drawing.Size(88, 19)
        Me.lblInterest.TabIndex = 12
        Me.lblInterest.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(281, 200)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(63, 18)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "Interest"
        '
        'lblNOItem
        '
        Me.lblNOItem.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblNOItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNOItem.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNOItem.Location = New System.Drawing.Point(49, 199)
        Me.lblNOItem.Name = "lblNOItem"
        Me.lblNOItem.Size = New System.Drawing.Size(53, 19)
        Me.lblNOItem.TabIndex = 12
        Me.lblNOItem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(3, 201)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(43, 18)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "Total"
        '
        'Dg
        '
        Me.Dg.AllowUserToAddRows = False
        Me.Dg.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.Dg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8})
        Me.Dg.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.Dg.Location = New System.Drawing.Point(5, 23)
        Me.Dg.Name = "Dg"
        Me.Dg.RowHeadersVisible = False
        Me.Dg.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Dg.Size = New System.Drawing.Size(446, 174)
        Me.Dg.TabIndex = 0
        Me.Dg.TabStop = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "No"
        Me.Column1.Name = "Column1"
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 35
        '
        'Column2
        '
        Me.Column2.HeaderText = "EMI Date"
        Me.Column2.Name = "Column2"
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 85
        '
        'Column3
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.BottomRight
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column3.HeaderText = "EMI"
        Me.Column3.Name = "Column3"
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 60
        '
        'Column4
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.BottomRight
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column4.HeaderText = "Interest"
        Me.Column4.Name = "Column4"
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.Width = 55
        '
        'Column5
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.BottomRight
        Me.Column5.DefaultCellStyle = DataGridViewCellStyle7
        Me.Column5.HeaderText = "Principal Amt"
        Me.Column5.Name = "Column5"
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column6
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.BottomRight
        Me.Column6.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column6.HeaderText = "Remain Amt"
        Me.Column6.Name = "Column6"
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column7
        '
        Me.Column7.HeaderText = "JRL No"
        Me.Column7.Name = "Column7"
        '
        'Column8
        '
        Me.Column8.HeaderText = "JRLNOINTEREST"
        Me.Column8.Name = "Column8"
        Me.Column8.Visible = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(115, 3)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(120, 15)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "[ Bifurcations of EMI ]"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(3, 3)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(106, 18)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "EMI Structure"
        '
        'lblConStr
        '
        Me.lblConStr.AutoSize = True
        Me.lblConStr.Location = New System.Drawing.Point(435, 484)
        Me.lblConStr.Name = "lblConStr"
        Me.lblConStr.Size = New System.Drawing.Size(45, 13)
        Me.lblConStr.TabIndex = 5
        Me.lblConStr.Text = "Label15"
        Me.lblConStr.Visible = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.BtnReject)
        Me.Panel4.Controls.Add(Me.BtnDelete)
        Me.Panel4.Controls.Add(Me.BtnAccept)
        Me.Panel4.Location = New System.Drawing.Point(559, 429)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(218, 35)
        Me.Panel4.TabIndex = 7
        '
        'BtnReject
        '
        Me.BtnReject.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnReject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnReject.Location = New System.Drawing.Point(146, 2)
        Me.BtnReject.Name = "BtnReject"
        Me.BtnReject.Size = New System.Drawing.Size(66, 26)
        Me.BtnReject.TabIndex = 2
        Me.BtnReject.Text = "&Reject"
        Me.TT.SetToolTip(Me.BtnReject, "Click here to Reject EMI")
        Me.BtnReject.UseVisualStyleBackColor = True
        '
        'BtnDelete
        '
        Me.BtnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnDelete.Location = New System.Drawing.Point(74, 3)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(66, 26)
        Me.BtnDelete.TabIndex = 1
        Me.BtnDelete.Text = "&Delete"
        Me.TT.SetToolTip(Me.BtnDelete, "Click here to Delete EMI.")
        Me.BtnDelete.UseVisualStyleBackColor = True
        '
        'BtnAccept
        '
        Me.BtnAccept.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnAccept.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAccept.Location = New System.Drawing.Point(2, 3)
        Me.BtnAccept.Name = "BtnAccept"
        Me.BtnAccept.Size = New System.Drawing.Size(66, 26)
        Me.BtnAccept.TabIndex = 0
        Me.BtnAccept.Text = "&Accept"
        Me.TT.SetToolTip(Me.BtnAccept, "Click here to Accept/Modify EMI.")
        Me.BtnAccept.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(30, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(307, 18)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "EMI (Equated Monthly Installment) Creator"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.lblRegistrationNo)
        Me.Panel5.Controls.Add(Me.lblIsJRL)
        Me.Panel5.Controls.Add(Me.lblStatus)
        Me.Panel5.Controls.Add(Me.lblCallingType)
        Me.Panel5.Controls.Add(Me.Panel8)
        Me.Panel5.Controls.Add(Me.Panel9)
        Me.Panel5.Controls.Add(Me.Panel7)
        Me.Panel5.Controls.Add(Me.Panel6)
        Me.Panel5.Controls.Add(Me.Textbox1)
        Me.Panel5.Controls.Add(Me.Label15)
        Me.Panel5.Location = New System.Drawing.Point(6, 4)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(729, 31)
        Me.Panel5.TabIndex = 0
        '
        'lblRegistrationNo
        '
        Me.lblRegistrationNo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegistrationNo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblRegistrationNo.Location = New System.Drawing.Point(466, 5)
        Me.lblRegistrationNo.Name = "lblRegistrationNo"
        Me.lblRegistrationNo.Size = New System.Drawing.Size(253, 19)
        Me.lblRegistrationNo.TabIndex = 14
        Me.lblRegistrationNo.Text = "Label25"
        Me.lblRegistrationNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblIsJRL
        '
        Me.lblIsJRL.AutoSize = True
        Me.lblIsJRL.Location = New System.Drawing.Point(559, 8)
        Me.lblIsJRL.Name = "lblIsJRL"
        Me.lblIsJRL.Size = New System.Drawing.Size(13, 13)
        Me.lblIsJRL.TabIndex = 13
        Me.lblIsJRL.Text = "0"
        Me.lblIsJRL.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(535, 4)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(13, 13)
        Me.lblStatus.TabIndex = 12
        Me.lblStatus.Text = "0"
        Me.lblStatus.Visible = False
        '
        'lblCallingType
        '
        Me.lblCallingType.AutoSize = True
        Me.lblCallingType.Location = New System.Drawing.Point(502, 4)
        Me.lblCallingType.Name = "lblCallingType"
        Me.lblCallingType.Size = New System.Drawing.Size(13, 13)
        Me.lblCallingType.TabIndex = 12
        Me.lblCallingType.Text = "0"
        Me.lblCallingType.Visible = False
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Location = New System.Drawing.Point(18, 16)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(9, 10)
        Me.Panel8.TabIndex = 11
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.Red
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Location = New System.Drawing.Point(8, 16)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(9, 10)
        Me.Panel9.TabIndex = 10
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Location = New System.Drawing.Point(18, 5)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(9, 10)
        Me.Panel7.TabIndex = 9
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Maroon
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Location = New System.Drawing.Point(8, 5)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(9, 10)
        Me.Panel6.TabIndex = 8
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Controls.Add(Me.txtProcFeeJRL)
        Me.Panel10.Controls.Add(Me.txtProcFeeMNO)
        Me.Panel10.Controls.Add(Me.txtDay)
        Me.Panel10.Controls.Add(Me.txtProcFee)
        Me.Panel10.Controls.Add(Me.Label17)
        Me.Panel10.Controls.Add(Me.Label19)
        Me.Panel10.Location = New System.Drawing.Point(6, 324)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(307, 64)
        Me.Panel10.TabIndex = 3
        '
        'txtProcFeeJRL
        '
        Me.txtProcFeeJRL.Location = New System.Drawing.Point(142, 27)
        Me.txtProcFeeJRL.Name = "txtProcFeeJRL"
        Me.txtProcFeeJRL.Size = New System.Drawing.Size(43, 20)
        Me.txtProcFeeJRL.TabIndex = 4
        Me.txtProcFeeJRL.Visible = False
        '
        'txtProcFeeMNO
        '
        Me.txtProcFeeMNO.Location = New System.Drawing.Point(142, 6)
        Me.txtProcFeeMNO.Name = "txtProcFeeMNO"
        Me.txtProcFeeMNO.Size = New System.Drawing.Size(43, 20)
        Me.txtProcFeeMNO.TabIndex = 3
        Me.txtProcFeeMNO.Visible = False
        '
        'txtDay
        '
        Me.txtDay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDay.Enabled = False
        Me.txtDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDay.Location = New System.Drawing.Point(197, 33)
        Me.txtDay.Name = "txtDay"
        Me.txtDay.Size = New System.Drawing.Size(101, 22)
        Me.txtDay.TabIndex = 1
        Me.txtDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TT.SetToolTip(Me.txtDay, "EMI day, on which date EMI will be paid by the customer. (10, 11 or any valid day)" & _
                "")
        '
        'txtProcFee
        '
        Me.txtProcFee.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProcFee.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProcFee.Location = New System.Drawing.Point(196, 6)
        Me.txtProcFee.Name = "txtProcFee"
        Me.txtProcFee.Size = New System.Drawing.Size(101, 22)
        Me.txtProcFee.TabIndex = 0
        Me.txtProcFee.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TT.SetToolTip(Me.txtProcFee, "Processing Fee to be taken while generating EMI.")
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(10, 7)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(119, 18)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Processing Fee"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(11, 34)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(135, 18)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "EMI Due Date Day"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(128, 7)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(142, 18)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Processing Fee AC"
        '
        'cmbProcFeeAc
        '
        Me.cmbProcFeeAc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmbProcFeeAc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProcFeeAc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbProcFeeAc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbProcFeeAc.FormattingEnabled = True
        Me.cmbProcFeeAc.Location = New System.Drawing.Point(272, 4)
        Me.cmbProcFeeAc.Name = "cmbProcFeeAc"
        Me.cmbProcFeeAc.Size = New System.Drawing.Size(156, 23)
        Me.cmbProcFeeAc.TabIndex = 0
        Me.TT.SetToolTip(Me.cmbProcFeeAc, "Account Name in which PROCESSING FEE will be taken." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Note: Group Accoun" & _
                "t Must Be ""SALE"" For Account Name)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.cmbInterestAc)
        Me.Panel11.Controls.Add(Me.cmbProcFeeAc)
        Me.Panel11.Controls.Add(Me.Label21)
        Me.Panel11.Controls.Add(Me.Label20)
        Me.Panel11.Controls.Add(Me.Label18)
        Me.Panel11.Location = New System.Drawing.Point(6, 392)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(771, 34)
        Me.Panel11.TabIndex = 5
        '
        'cmbInterestAc
        '
        Me.cmbInterestAc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmbInterestAc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInterestAc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbInterestAc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbInterestAc.FormattingEnabled = True
        Me.cmbInterestAc.Location = New System.Drawing.Point(578, 4)
        Me.cmbInterestAc.Name = "cmbInterestAc"
        Me.cmbInterestAc.Size = New System.Drawing.Size(186, 23)
        Me.cmbInterestAc.TabIndex = 1
        Me.TT.SetToolTip(Me.cmbInterestAc, "Account Name in which INTEREST AMOUNT will be taken." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Note: Group Account Must" & _
                " Be ""SALE"" For Account Name)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(434, 7)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(117, 18)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "EMI Interest AC"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(3, 7)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(123, 18)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = "Account Section"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.StatusStrip1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.tssTips, Me.ToolStripStatusLabel3, Me.tssSMSOff, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabel5, Me.tssNote})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 471)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.Size = New System.Drawing.Size(784, 22)
        Me.StatusStrip1.TabIndex = 8
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Image = My.Resources.Resources.icon_logo_1
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(71, 17)
        Me.ToolStripStatusLabel1.Text = "PMS EMI"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(9, 17)
        Me.ToolStripStatusLabel2.Text = "|"
        '
        'tssTips
        '
        Me.tssTips.Name = "tssTips"
        Me.tssTips.Size = New System.Drawing.Size(145, 17)
        Me.tssTips.Text = "Welcome to PMS EMI Section"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(9, 17)
        Me.ToolStripStatusLabel3.Text = "|"
        '
        'tssSMSOff
        '
        Me.tssSMSOff.ForeColor = System.Drawing.Color.Blue
        Me.tssSMSOff.Name = "tssSMSOff"
        Me.tssSMSOff.Size = New System.Drawing.Size(51, 17)
        Me.tssSMSOff.Text = "SMS: Off"
        Me.tssSMSOff.ToolTipText = "SMS ability."
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(9, 17)
        Me.ToolStripStatusLabel4.Text = "|"
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(0, 17)
        '
        'tssNote
        '
        Me.tssNote.Name = "tssNote"
        Me.tssNote.Size = New System.Drawing.Size(111, 17)
        Me.tssNote.Text = "ToolStripStatusLabel6"
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.Controls.Add(Me.CheckBox1)
        Me.Panel12.Controls.Add(Me.cmbAc)
        Me.Panel12.Controls.Add(Me.Label27)
        Me.Panel12.Location = New System.Drawing.Point(7, 429)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(549, 35)
        Me.Panel12.TabIndex = 6
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(7, 5)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(140, 23)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "Create &Journal"
        Me.TT.SetToolTip(Me.CheckBox1, "Check TRUE, If want to create/raise JOURNAL for Principal amount too. ")
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'cmbAc
        '
        Me.cmbAc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmbAc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbAc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAc.FormattingEnabled = True
        Me.cmbAc.Location = New System.Drawing.Point(295, 4)
        Me.cmbAc.Name = "cmbAc"
        Me.cmbAc.Size = New System.Drawing.Size(249, 23)
        Me.cmbAc.TabIndex = 0
        Me.TT.SetToolTip(Me.cmbAc, "Account Name in which PRINCIPAL AMOUNT (EMI-INTEREST) will be taken.")
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(144, 7)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(149, 18)
        Me.Label27.TabIndex = 2
        Me.Label27.Text = "Principal Amount AC"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.icon_logo_1
        Me.PictureBox1.Location = New System.Drawing.Point(739, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(35, 31)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'TT
        '
        Me.TT.IsBalloon = True
        Me.TT.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TT.ToolTipTitle = "PMS: EMI Help"
        '
        'asMakeEMI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(784, 493)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel12)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.lblConStr)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "asMakeEMI"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "  EMI Generator"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.cmdEMIStyle.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.Dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnGenEmi As System.Windows.Forms.Button
    Friend WithEvents CmbCalType As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtremarks As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Textbox1 As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents BtnReject As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
End Class
End Namespace

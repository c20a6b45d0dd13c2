Namespace pmsCommonNet4
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateLoan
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateLoan))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtLoanId = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtPartyName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtAddress = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TxtMobile = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TxtLoanAmt = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BtnMonthly = New System.Windows.Forms.RadioButton()
        Me.BtnDaily = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CmdLoanType = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TxtPercentPerYrOrAmt = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.CmdInterest = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TxtSalesMan = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TxtHeadQtr = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TxtDocument = New System.Windows.Forms.TextBox()
        Me.BtnAccept = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TxtRemarks = New System.Windows.Forms.TextBox()
        Me.lblConStr = New System.Windows.Forms.Label()
        Me.TxtLoanDate = New System.Windows.Forms.MaskedTextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Text10 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.dg = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rbBank = New System.Windows.Forms.RadioButton()
        Me.rbCash = New System.Windows.Forms.RadioButton()
        Me.cmbBankName = New System.Windows.Forms.ComboBox()
        Me.cmbPrincipal = New System.Windows.Forms.ComboBox()
        Me.cmbInterestAC = New System.Windows.Forms.ComboBox()
        Me.btnDetele = New System.Windows.Forms.Button()
        Me.rdpercentage = New System.Windows.Forms.RadioButton()
        Me.rdamount = New System.Windows.Forms.RadioButton()
        Me.txtfineperamt = New System.Windows.Forms.TextBox()
        Me.TxtLoanTenure = New System.Windows.Forms.TextBox()
        Me.cmdpenalty = New System.Windows.Forms.ComboBox()
        Me.rbPrincipalAndInt = New System.Windows.Forms.RadioButton()
        Me.rbPrincipal = New System.Windows.Forms.RadioButton()
        Me.txtNoofdayspanalty = New System.Windows.Forms.TextBox()
        Me.rblumpsum = New System.Windows.Forms.RadioButton()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.lblConStrWt = New System.Windows.Forms.Label()
        Me.lblJrNo = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblstatus = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.lblInterestDueDate = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(5, -3)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(188, 29)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Loan Allotment"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 28)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Loan ID"
        '
        'TxtLoanId
        '
        Me.TxtLoanId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtLoanId.CausesValidation = False
        Me.TxtLoanId.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtLoanId.Location = New System.Drawing.Point(142, 29)
        Me.TxtLoanId.Name = "TxtLoanId"
        Me.TxtLoanId.Size = New System.Drawing.Size(100, 22)
        Me.TxtLoanId.TabIndex = 0
        Me.TxtLoanId.TabStop = False
        Me.ToolTip1.SetToolTip(Me.TxtLoanId, "Invoice No. Should Not Be Duplicate [F2 For all Saved Data] " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Up & Down Arrow for Previuos " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[Pg Up & Pg Dn for " & _
        "Skip 10]" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label3.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(302, 30)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Loan Date"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label4.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(6, 54)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 17)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Party Name"
        '
        'TxtPartyName
        '
        Me.TxtPartyName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TxtPartyName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtPartyName.Location = New System.Drawing.Point(142, 54)
        Me.TxtPartyName.Name = "TxtPartyName"
        Me.TxtPartyName.Size = New System.Drawing.Size(360, 22)
        Me.TxtPartyName.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.TxtPartyName, "Enter to Select Party Name  & Double Click")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label5.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(6, 79)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 17)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Address"
        '
        'TxtAddress
        '
        Me.TxtAddress.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtAddress.Location = New System.Drawing.Point(142, 79)
        Me.TxtAddress.Name = "TxtAddress"
        Me.TxtAddress.ReadOnly = True
        Me.TxtAddress.Size = New System.Drawing.Size(360, 22)
        Me.TxtAddress.TabIndex = 0
        Me.TxtAddress.TabStop = False
        Me.ToolTip1.SetToolTip(Me.TxtAddress, "Party's Address")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label6.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(5, 102)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 17)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Mobile No"
        '
        'TxtMobile
        '
        Me.TxtMobile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtMobile.Location = New System.Drawing.Point(142, 104)
        Me.TxtMobile.Name = "TxtMobile"
        Me.TxtMobile.ReadOnly = True
        Me.TxtMobile.Size = New System.Drawing.Size(120, 22)
        Me.TxtMobile.TabIndex = 2
        Me.TxtMobile.TabStop = False
        Me.ToolTip1.SetToolTip(Me.TxtMobile, "Party's Mobile")
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Silver
        Me.Label7.Location = New System.Drawing.Point(8, 130)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(502, 1)
        Me.Label7.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(6, 206)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 16)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Loan Amount"
        '
        'TxtLoanAmt
        '
        Me.TxtLoanAmt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtLoanAmt.Location = New System.Drawing.Point(144, 206)
        Me.TxtLoanAmt.Name = "TxtLoanAmt"
        Me.TxtLoanAmt.Size = New System.Drawing.Size(175, 22)
        Me.TxtLoanAmt.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.TxtLoanAmt, "Please Enter The Loan Amount.")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(6, 162)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 16)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Int. Calc. Type"
        '
        'BtnMonthly
        '
        Me.BtnMonthly.AutoSize = True
        Me.BtnMonthly.BackColor = System.Drawing.Color.White
        Me.BtnMonthly.Checked = True
        Me.BtnMonthly.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnMonthly.Location = New System.Drawing.Point(144, 160)
        Me.BtnMonthly.Name = "BtnMonthly"
        Me.BtnMonthly.Size = New System.Drawing.Size(96, 20)
        Me.BtnMonthly.TabIndex = 4
        Me.BtnMonthly.TabStop = True
        Me.BtnMonthly.Text = "Month Wise"
        Me.ToolTip1.SetToolTip(Me.BtnMonthly, "Please Select to Monthly")
        Me.BtnMonthly.UseVisualStyleBackColor = False
        '
        'BtnDaily
        '
        Me.BtnDaily.AutoSize = True
        Me.BtnDaily.BackColor = System.Drawing.Color.White
        Me.BtnDaily.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnDaily.Location = New System.Drawing.Point(243, 160)
        Me.BtnDaily.Name = "BtnDaily"
        Me.BtnDaily.Size = New System.Drawing.Size(83, 20)
        Me.BtnDaily.TabIndex = 5
        Me.BtnDaily.Text = "Day Wise"
        Me.ToolTip1.SetToolTip(Me.BtnDaily, "Please Select The Daily.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.BtnDaily.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.White
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(7, 136)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(67, 16)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Loan Type"
        '
        'CmdLoanType
        '
        Me.CmdLoanType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmdLoanType.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdLoanType.FormattingEnabled = True
        Me.CmdLoanType.Items.AddRange(New Object() {"CC Loan", "Flat Loan"})
        Me.CmdLoanType.Location = New System.Drawing.Point(142, 133)
        Me.CmdLoanType.Name = "CmdLoanType"
        Me.CmdLoanType.Size = New System.Drawing.Size(184, 24)
        Me.CmdLoanType.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.CmdLoanType, "Enter to Select  LoanType & Double Click" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.White
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(5, 231)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(119, 16)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Interest Per Annum"
        '
        'TxtPercentPerYrOrAmt
        '
        Me.TxtPercentPerYrOrAmt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtPercentPerYrOrAmt.Location = New System.Drawing.Point(243, 231)
        Me.TxtPercentPerYrOrAmt.Name = "TxtPercentPerYrOrAmt"
        Me.TxtPercentPerYrOrAmt.Size = New System.Drawing.Size(77, 22)
        Me.TxtPercentPerYrOrAmt.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.TxtPercentPerYrOrAmt, "Enter to Select Interest" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(331, 234)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(182, 16)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "(Percent Per Year Or Amount)"
        '
        'CmdInterest
        '
        Me.CmdInterest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmdInterest.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdInterest.FormattingEnabled = True
        Me.CmdInterest.Items.AddRange(New Object() {"Percent", "Amount"})
        Me.CmdInterest.Location = New System.Drawing.Point(144, 230)
        Me.CmdInterest.Name = "CmdInterest"
        Me.CmdInterest.Size = New System.Drawing.Size(92, 24)
        Me.CmdInterest.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.CmdInterest, "Enter to Select AnyOne  Precent Or Amount & Double Click" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Silver
        Me.Label15.Location = New System.Drawing.Point(7, 459)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(502, 1)
        Me.Label15.TabIndex = 3
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.White
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(5, 463)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(86, 16)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "Sales Person"
        '
        'TxtSalesMan
        '
        Me.TxtSalesMan.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TxtSalesMan.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSalesMan.Location = New System.Drawing.Point(140, 463)
        Me.TxtSalesMan.Name = "TxtSalesMan"
        Me.TxtSalesMan.Size = New System.Drawing.Size(175, 22)
        Me.TxtSalesMan.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.TxtSalesMan, "Sales Person " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please Type Any Character  " & _
                "Then Press Enter To Select Sales Person.")
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.White
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label17.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(273, 107)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(74, 17)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "HeadQTR"
        '
        'TxtHeadQtr
        '
        Me.TxtHeadQtr.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtHeadQtr.Location = New System.Drawing.Point(345, 105)
        Me.TxtHeadQtr.Name = "TxtHeadQtr"
        Me.TxtHeadQtr.ReadOnly = True
        Me.TxtHeadQtr.Size = New System.Drawing.Size(157, 22)
        Me.TxtHeadQtr.TabIndex = 3
        Me.TxtHeadQtr.TabStop = False
        Me.ToolTip1.SetToolTip(Me.TxtHeadQtr, "Party's HeadQTR")
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.White
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(5, 492)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(118, 16)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Documents Details"
        '
        'TxtDocument
        '
        Me.TxtDocument.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDocument.Location = New System.Drawing.Point(139, 489)
        Me.TxtDocument.Multiline = True
        Me.TxtDocument.Name = "TxtDocument"
        Me.TxtDocument.Size = New System.Drawing.Size(361, 47)
        Me.TxtDocument.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.TxtDocument, "Edit For Documents Releted")
        '
        'BtnAccept
        '
        Me.BtnAccept.BackColor = System.Drawing.Color.Lime
        Me.BtnAccept.CausesValidation = False
        Me.BtnAccept.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnAccept.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAccept.Location = New System.Drawing.Point(242, 580)
        Me.BtnAccept.Name = "BtnAccept"
        Me.BtnAccept.Size = New System.Drawing.Size(120, 27)
        Me.BtnAccept.TabIndex = 23
        Me.BtnAccept.Text = "&Generate Loan"
        Me.ToolTip1.SetToolTip(Me.BtnAccept, "Generate Loan To Loan Id Click On Generate Loan" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This Loan Can Not Be Modify,Bec" & _
        "ause It'sInterest Generated " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.BtnAccept.UseVisualStyleBackColor = False
        '
        'BtnClose
        '
        Me.BtnClose.BackColor = System.Drawing.Color.Lime
        Me.BtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnClose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnClose.Location = New System.Drawing.Point(438, 580)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(65, 27)
        Me.BtnClose.TabIndex = 25
        Me.BtnClose.Text = "&Close"
        Me.ToolTip1.SetToolTip(Me.BtnClose, "Press Alt+C For Close This Form" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.BtnClose.UseVisualStyleBackColor = False
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Silver
        Me.Label19.Location = New System.Drawing.Point(8, 568)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(502, 1)
        Me.Label19.TabIndex = 3
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Silver
        Me.Label20.Location = New System.Drawing.Point(9, 24)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(502, 1)
        Me.Label20.TabIndex = 3
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.White
        Me.Label21.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(6, 544)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(60, 16)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Remarks"
        '
        'TxtRemarks
        '
        Me.TxtRemarks.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtRemarks.Location = New System.Drawing.Point(138, 543)
        Me.TxtRemarks.Name = "TxtRemarks"
        Me.TxtRemarks.Size = New System.Drawing.Size(361, 22)
        Me.TxtRemarks.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me.TxtRemarks, "Edit For Remarks")
        '
        'lblConStr
        '
        Me.lblConStr.AutoSize = True
        Me.lblConStr.Location = New System.Drawing.Point(500, 416)
        Me.lblConStr.Name = "lblConStr"
        Me.lblConStr.Size = New System.Drawing.Size(39, 15)
        Me.lblConStr.TabIndex = 7
        Me.lblConStr.Text = "Label22"
        Me.lblConStr.Visible = False
        '
        'TxtLoanDate
        '
        Me.TxtLoanDate.AllowPromptAsInput = False
        Me.TxtLoanDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtLoanDate.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtLoanDate.Location = New System.Drawing.Point(405, 28)
        Me.TxtLoanDate.Mask = "##/##/####"
        Me.TxtLoanDate.Name = "TxtLoanDate"
        Me.TxtLoanDate.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.TxtLoanDate.Size = New System.Drawing.Size(98, 22)
        Me.TxtLoanDate.TabIndex = 1
        Me.TxtLoanDate.TabStop = False
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(466, 53)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(10, 22)
        Me.TextBox1.TabIndex = 7
        Me.TextBox1.Visible = False
        '
        'Text10
        '
        Me.Text10.AcceptsReturn = True
        Me.Text10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text10.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text10.Location = New System.Drawing.Point(96, 29)
        Me.Text10.Name = "Text10"
        Me.Text10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text10.Size = New System.Drawing.Size(25, 20)
        Me.Text10.TabIndex = 31
        Me.Text10.TabStop = False
        Me.Text10.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(315, 463)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(42, 22)
        Me.TextBox2.TabIndex = 16
        Me.TextBox2.TabStop = False
        Me.TextBox2.Visible = False
        '
        'dg
        '
        Me.dg.AllowUserToAddRows = False
        Me.dg.AllowUserToDeleteRows = False
        Me.dg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        Me.dg.Location = New System.Drawing.Point(573, 125)
        Me.dg.Name = "dg"
        Me.dg.ReadOnly = True
        Me.dg.RowHeadersVisible = False
        Me.dg.Size = New System.Drawing.Size(199, 194)
        Me.dg.TabIndex = 33
        Me.dg.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "Loan ID"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 120
        '
        'Column2
        '
        Me.Column2.HeaderText = "Loan Date"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 120
        '
        'Column3
        '
        Me.Column3.HeaderText = "Party Name"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 180
        '
        'Column4
        '
        Me.Column4.HeaderText = "Loan Amount"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 150
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Generate Loan"
        '
        'rbBank
        '
        Me.rbBank.AutoSize = True
        Me.rbBank.BackColor = System.Drawing.Color.White
        Me.rbBank.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbBank.Location = New System.Drawing.Point(83, 3)
        Me.rbBank.Name = "rbBank"
        Me.rbBank.Size = New System.Drawing.Size(56, 20)
        Me.rbBank.TabIndex = 1
        Me.rbBank.Text = "&Bank"
        Me.ToolTip1.SetToolTip(Me.rbBank, "Please Select The Daily.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.rbBank.UseVisualStyleBackColor = False
        '
        'rbCash
        '
        Me.rbCash.AutoSize = True
        Me.rbCash.BackColor = System.Drawing.Color.White
        Me.rbCash.Checked = True
        Me.rbCash.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbCash.Location = New System.Drawing.Point(5, 3)
        Me.rbCash.Name = "rbCash"
        Me.rbCash.Size = New System.Drawing.Size(56, 20)
        Me.rbCash.TabIndex = 0
        Me.rbCash.TabStop = True
        Me.rbCash.Text = "Cas&h"
        Me.ToolTip1.SetToolTip(Me.rbCash, "Please Select to Monthly")
        Me.rbCash.UseVisualStyleBackColor = False
        '
        'cmbBankName
        '
        Me.cmbBankName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBankName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBankName.FormattingEnabled = True
        Me.cmbBankName.Location = New System.Drawing.Point(143, 317)
        Me.cmbBankName.Name = "cmbBankName"
        Me.cmbBankName.Size = New System.Drawing.Size(177, 24)
        Me.cmbBankName.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.cmbBankName, "Enter to Select  Bank A/C & Double Click ")
        '
        'cmbPrincipal
        '
        Me.cmbPrincipal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrincipal.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPrincipal.FormattingEnabled = True
        Me.cmbPrincipal.Location = New System.Drawing.Point(587, 413)
        Me.cmbPrincipal.Name = "cmbPrincipal"
        Me.cmbPrincipal.Size = New System.Drawing.Size(189, 24)
        Me.cmbPrincipal.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.cmbPrincipal, "Enter to Select  LoanType & Double Click" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.cmbPrincipal.Visible = False
        '
        'cmbInterestAC
        '
        Me.cmbInterestAC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInterestAC.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbInterestAC.FormattingEnabled = True
        Me.cmbInterestAC.Location = New System.Drawing.Point(143, 257)
        Me.cmbInterestAC.Name = "cmbInterestAC"
        Me.cmbInterestAC.Size = New System.Drawing.Size(178, 24)
        Me.cmbInterestAC.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.cmbInterestAC, "Enter to Select  Interest A/C & Double Click" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'btnDetele
        '
        Me.btnDetele.BackColor = System.Drawing.Color.Lime
        Me.btnDetele.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDetele.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDetele.Location = New System.Drawing.Point(367, 580)
        Me.btnDetele.Name = "btnDetele"
        Me.btnDetele.Size = New System.Drawing.Size(65, 27)
        Me.btnDetele.TabIndex = 24
        Me.btnDetele.Text = "&Delete"
        Me.ToolTip1.SetToolTip(Me.btnDetele, "Press Alt+D For Delete The Generate Loan Id")
        Me.btnDetele.UseVisualStyleBackColor = False
        '
        'rdpercentage
        '
        Me.rdpercentage.AutoSize = True
        Me.rdpercentage.BackColor = System.Drawing.Color.White
        Me.rdpercentage.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdpercentage.Location = New System.Drawing.Point(89, 3)
        Me.rdpercentage.Name = "rdpercentage"
        Me.rdpercentage.Size = New System.Drawing.Size(90, 20)
        Me.rdpercentage.TabIndex = 1
        Me.rdpercentage.Text = "% / Annum"
        Me.ToolTip1.SetToolTip(Me.rdpercentage, "Please Select The AnyOne (%) Annum" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.rdpercentage.UseVisualStyleBackColor = False
        '
        'rdamount
        '
        Me.rdamount.AutoSize = True
        Me.rdamount.BackColor = System.Drawing.Color.White
        Me.rdamount.Checked = True
        Me.rdamount.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdamount.Location = New System.Drawing.Point(5, 3)
        Me.rdamount.Name = "rdamount"
        Me.rdamount.Size = New System.Drawing.Size(85, 20)
        Me.rdamount.TabIndex = 0
        Me.rdamount.TabStop = True
        Me.rdamount.Text = "&Amt / Day"
        Me.ToolTip1.SetToolTip(Me.rdamount, "Please Select The AnyOne Amount/Day." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.rdamount.UseVisualStyleBackColor = False
        '
        'txtfineperamt
        '
        Me.txtfineperamt.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtfineperamt.Location = New System.Drawing.Point(446, 348)
        Me.txtfineperamt.Name = "txtfineperamt"
        Me.txtfineperamt.Size = New System.Drawing.Size(59, 25)
        Me.txtfineperamt.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.txtfineperamt, "Please Enter The Fine Percent Amount ")
        '
        'TxtLoanTenure
        '
        Me.TxtLoanTenure.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtLoanTenure.Location = New System.Drawing.Point(144, 182)
        Me.TxtLoanTenure.Name = "TxtLoanTenure"
        Me.TxtLoanTenure.Size = New System.Drawing.Size(77, 22)
        Me.TxtLoanTenure.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.TxtLoanTenure, resources.GetString("TxtLoanTenure.ToolTip"))
        '
        'cmdpenalty
        '
        Me.cmdpenalty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdpenalty.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdpenalty.FormattingEnabled = True
        Me.cmdpenalty.Location = New System.Drawing.Point(143, 376)
        Me.cmdpenalty.Name = "cmdpenalty"
        Me.cmdpenalty.Size = New System.Drawing.Size(189, 24)
        Me.cmdpenalty.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.cmdpenalty, "Enter to Select  Penalty A/C & Double Click" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'rbPrincipalAndInt
        '
        Me.rbPrincipalAndInt.AutoSize = True
        Me.rbPrincipalAndInt.BackColor = System.Drawing.Color.White
        Me.rbPrincipalAndInt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPrincipalAndInt.Location = New System.Drawing.Point(124, 3)
        Me.rbPrincipalAndInt.Name = "rbPrincipalAndInt"
        Me.rbPrincipalAndInt.Size = New System.Drawing.Size(189, 20)
        Me.rbPrincipalAndInt.TabIndex = 1
        Me.rbPrincipalAndInt.Text = "&Principal Amt + Interest Amt"
        Me.ToolTip1.SetToolTip(Me.rbPrincipalAndInt, "Please Select The Principal Amt + Interest Amt Other Wise Principal Amt" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.rbPrincipalAndInt.UseVisualStyleBackColor = False
        '
        'rbPrincipal
        '
        Me.rbPrincipal.AutoSize = True
        Me.rbPrincipal.BackColor = System.Drawing.Color.White
        Me.rbPrincipal.Checked = True
        Me.rbPrincipal.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPrincipal.Location = New System.Drawing.Point(5, 3)
        Me.rbPrincipal.Name = "rbPrincipal"
        Me.rbPrincipal.Size = New System.Drawing.Size(117, 20)
        Me.rbPrincipal.TabIndex = 0
        Me.rbPrincipal.TabStop = True
        Me.rbPrincipal.Text = "&Interest Amount"
        Me.ToolTip1.SetToolTip(Me.rbPrincipal, "Please Select The Amount.")
        Me.rbPrincipal.UseVisualStyleBackColor = False
        '
        'txtNoofdayspanalty
        '
        Me.txtNoofdayspanalty.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNoofdayspanalty.Location = New System.Drawing.Point(152, 432)
        Me.txtNoofdayspanalty.Name = "txtNoofdayspanalty"
        Me.txtNoofdayspanalty.Size = New System.Drawing.Size(122, 25)
        Me.txtNoofdayspanalty.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.txtNoofdayspanalty, "Please Enter The No Of Penalty Day's" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'rblumpsum
        '
        Me.rblumpsum.AutoSize = True
        Me.rblumpsum.BackColor = System.Drawing.Color.White
        Me.rblumpsum.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rblumpsum.Location = New System.Drawing.Point(181, 3)
        Me.rblumpsum.Name = "rblumpsum"
        Me.rblumpsum.Size = New System.Drawing.Size(116, 20)
        Me.rblumpsum.TabIndex = 15
        Me.rblumpsum.Text = "&Lump Sum Amt"
        Me.ToolTip1.SetToolTip(Me.rblumpsum, "Please Select The AnyOne Principal Amt+ Interest Amt")
        Me.rblumpsum.UseVisualStyleBackColor = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.Color.White
        Me.Label22.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(6, 291)
        Me.Label22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(118, 16)
        Me.Label22.TabIndex = 34
        Me.Label22.Text = "Loan Amount From"
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.White
        Me.Label23.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(584, 394)
        Me.Label23.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(149, 16)
        Me.Label23.TabIndex = 38
        Me.Label23.Text = "Principal A/C"
        Me.Label23.Visible = False
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.White
        Me.Label24.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(6, 256)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(82, 16)
        Me.Label24.TabIndex = 11
        Me.Label24.Text = "Interest A/C"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbBank)
        Me.Panel1.Controls.Add(Me.rbCash)
        Me.Panel1.Location = New System.Drawing.Point(143, 288)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(177, 25)
        Me.Panel1.TabIndex = 11
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.White
        Me.Label25.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(6, 321)
        Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(63, 16)
        Me.Label25.TabIndex = 39
        Me.Label25.Text = "Bank A/C"
        '
        'lblConStrWt
        '
        Me.lblConStrWt.AutoSize = True
        Me.lblConStrWt.Location = New System.Drawing.Point(500, 431)
        Me.lblConStrWt.Name = "lblConStrWt"
        Me.lblConStrWt.Size = New System.Drawing.Size(39, 15)
        Me.lblConStrWt.TabIndex = 40
        Me.lblConStrWt.Text = "Label22"
        Me.lblConStrWt.Visible = False
        '
        'lblJrNo
        '
        Me.lblJrNo.BackColor = System.Drawing.Color.Transparent
        Me.lblJrNo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblJrNo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJrNo.Location = New System.Drawing.Point(93, 7)
        Me.lblJrNo.Name = "lblJrNo"
        Me.lblJrNo.Size = New System.Drawing.Size(29, 17)
        Me.lblJrNo.TabIndex = 41
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.White
        Me.Label26.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label26.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label26.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Maroon
        Me.Label26.Location = New System.Drawing.Point(7, 572)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(219, 38)
        Me.Label26.TabIndex = 42
        Me.Label26.Text = "This Loan Can Not Be Modify " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Because It'sInterest Generated."
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label26.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rblumpsum)
        Me.Panel2.Controls.Add(Me.rdpercentage)
        Me.Panel2.Controls.Add(Me.rdamount)
        Me.Panel2.Location = New System.Drawing.Point(143, 348)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(297, 25)
        Me.Panel2.TabIndex = 14
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.White
        Me.Label27.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(6, 352)
        Me.Label27.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(97, 16)
        Me.Label27.TabIndex = 45
        Me.Label27.Text = "Penalty Criteria"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.White
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(6, 183)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 16)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "Int. Calc. Interval"
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.White
        Me.Label28.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(9, 380)
        Me.Label28.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(83, 16)
        Me.Label28.TabIndex = 49
        Me.Label28.Text = "Penalty A/C"
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.Color.White
        Me.Label29.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(6, 409)
        Me.Label29.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(149, 16)
        Me.Label29.TabIndex = 50
        Me.Label29.Text = "Penalty Calculation On Amount"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.rbPrincipalAndInt)
        Me.Panel3.Controls.Add(Me.rbPrincipal)
        Me.Panel3.Location = New System.Drawing.Point(143, 404)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(335, 25)
        Me.Panel3.TabIndex = 18
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.Color.White
        Me.Label30.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Green
        Me.Label30.Location = New System.Drawing.Point(-3, 6)
        Me.Label30.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(99, 19)
        Me.Label30.TabIndex = 51
        Me.Label30.Text = "Journal No:"
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.lblstatus)
        Me.Panel4.Controls.Add(Me.Label31)
        Me.Panel4.Controls.Add(Me.lblInterestDueDate)
        Me.Panel4.Controls.Add(Me.Label34)
        Me.Panel4.Controls.Add(Me.Label30)
        Me.Panel4.Controls.Add(Me.lblJrNo)
        Me.Panel4.Location = New System.Drawing.Point(7, 613)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(497, 36)
        Me.Panel4.TabIndex = 52
        '
        'lblstatus
        '
        Me.lblstatus.BackColor = System.Drawing.Color.Transparent
        Me.lblstatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblstatus.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblstatus.Location = New System.Drawing.Point(183, 8)
        Me.lblstatus.Name = "lblstatus"
        Me.lblstatus.Size = New System.Drawing.Size(80, 21)
        Me.lblstatus.TabIndex = 55
        Me.lblstatus.Text = "Continue"
        Me.lblstatus.Visible = False
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.Color.White
        Me.Label31.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Green
        Me.Label31.Location = New System.Drawing.Point(267, 7)
        Me.Label31.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(117, 19)
        Me.Label31.TabIndex = 53
        Me.Label31.Text = "Int Dues Date:"
        '
        'lblInterestDueDate
        '
        Me.lblInterestDueDate.BackColor = System.Drawing.Color.Transparent
        Me.lblInterestDueDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblInterestDueDate.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInterestDueDate.Location = New System.Drawing.Point(380, 8)
        Me.lblInterestDueDate.Name = "lblInterestDueDate"
        Me.lblInterestDueDate.Size = New System.Drawing.Size(110, 17)
        Me.lblInterestDueDate.TabIndex = 52
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.BackColor = System.Drawing.Color.White
        Me.Label34.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.Green
        Me.Label34.Location = New System.Drawing.Point(122, 7)
        Me.Label34.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(64, 19)
        Me.Label34.TabIndex = 54
        Me.Label34.Text = "Status:"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Silver
        Me.Label11.Location = New System.Drawing.Point(8, 344)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(502, 1)
        Me.Label11.TabIndex = 53
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.Color.Silver
        Me.Label32.Location = New System.Drawing.Point(8, 284)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(502, 1)
        Me.Label32.TabIndex = 54
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.Color.White
        Me.Label33.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(5, 432)
        Me.Label33.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(149, 16)
        Me.Label33.TabIndex = 55
        Me.Label33.Text = "No Of Day's For Penalty"
        '
        'frmCreateLoan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(513, 651)
        Me.Controls.Add(Me.txtNoofdayspanalty)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.cmdpenalty)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.TxtLoanTenure)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtfineperamt)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.btnDetele)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.lblConStrWt)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmbInterestAC)
        Me.Controls.Add(Me.cmbPrincipal)
        Me.Controls.Add(Me.cmbBankName)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.dg)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Text10)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TxtLoanDate)
        Me.Controls.Add(Me.lblConStr)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnAccept)
        Me.Controls.Add(Me.CmdInterest)
        Me.Controls.Add(Me.CmdLoanType)
        Me.Controls.Add(Me.BtnDaily)
        Me.Controls.Add(Me.BtnMonthly)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TxtPercentPerYrOrAmt)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TxtLoanAmt)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TxtDocument)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TxtRemarks)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.TxtSalesMan)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TxtHeadQtr)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TxtMobile)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TxtAddress)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtPartyName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TxtLoanId)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "frmCreateLoan"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Generate Loan"
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents TxtLoanId As System.Windows.Forms.TextBox
    Public WithEvents BtnDaily As System.Windows.Forms.RadioButton
    Public WithEvents TxtSalesMan As System.Windows.Forms.TextBox
    Public WithEvents TxtDocument As System.Windows.Forms.TextBox
    Public WithEvents BtnAccept As System.Windows.Forms.Button
    Public WithEvents BtnClose As System.Windows.Forms.Button
    Public WithEvents TxtRemarks As System.Windows.Forms.TextBox
    Public WithEvents TxtPartyName As System.Windows.Forms.TextBox
    Public WithEvents TxtAddress As System.Windows.Forms.TextBox
    Public WithEvents TxtMobile As System.Windows.Forms.TextBox
    Public WithEvents TxtLoanAmt As System.Windows.Forms.TextBox
    Public WithEvents TxtHeadQtr As System.Windows.Forms.TextBox
    Public WithEvents TxtPercentPerYrOrAmt As System.Windows.Forms.TextBox
    Public WithEvents TxtLoanDate As System.Windows.Forms.MaskedTextBox
    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Public WithEvents Text10 As System.Windows.Forms.TextBox
    Public WithEvents TextBox2 As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblConStr As System.Windows.Forms.Label
    Public WithEvents dg As System.Windows.Forms.DataGridView
    Public WithEvents BtnMonthly As System.Windows.Forms.RadioButton
    Public WithEvents CmdLoanType As System.Windows.Forms.ComboBox
    Public WithEvents CmdInterest As System.Windows.Forms.ComboBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents rbBank As System.Windows.Forms.RadioButton
    Public WithEvents rbCash As System.Windows.Forms.RadioButton
    Public WithEvents cmbBankName As System.Windows.Forms.ComboBox
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents cmbPrincipal As System.Windows.Forms.ComboBox
    Public WithEvents cmbInterestAC As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents lblConStrWt As System.Windows.Forms.Label
    Public WithEvents lblJrNo As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents btnDetele As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents rdpercentage As System.Windows.Forms.RadioButton
    Public WithEvents rdamount As System.Windows.Forms.RadioButton
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents txtfineperamt As System.Windows.Forms.TextBox
    Public WithEvents TxtLoanTenure As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents cmdpenalty As System.Windows.Forms.ComboBox
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Public WithEvents rbPrincipalAndInt As System.Windows.Forms.RadioButton
    Public WithEvents rbPrincipal As System.Windows.Forms.RadioButton
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents lblInterestDueDate As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents lblstatus As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents txtNoofdayspanalty As System.Windows.Forms.TextBox
    Public WithEvents rblumpsum As System.Windows.Forms.RadioButton
End Class
End Namespace

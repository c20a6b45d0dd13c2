Namespace pmsCommonNet4
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoanClub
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
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblCreateNewLoan = New System.Windows.Forms.Label()
        Me.Btnclose = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnfind = New System.Windows.Forms.Button()
        Me.btnClunLoan = New System.Windows.Forms.Button()
        Me.dg = New System.Windows.Forms.DataGridView()
        Me.Column7 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtloanid = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblHqtr = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LblMobileNo = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Lbladdress = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LblPartyName = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TxtLoanDate = New System.Windows.Forms.MaskedTextBox()
        Me.LblFlat = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblLoanamout = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TxtRemarks = New System.Windows.Forms.TextBox()
        Me.lblConStr = New System.Windows.Forms.Label()
        Me.cbAll = New System.Windows.Forms.CheckBox()
        Me.txtSrPrev = New System.Windows.Forms.TextBox()
        Me.txtSrNo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblConStrWt = New System.Windows.Forms.Label()
        Me.txtPcode = New System.Windows.Forms.TextBox()
        Me.TxtPartyName = New System.Windows.Forms.TextBox()
        Me.lblInterestAc = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblPcode = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rbinterest = New System.Windows.Forms.RadioButton()
        Me.rbpenalty = New System.Windows.Forms.RadioButton()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Silver
        Me.Label20.Location = New System.Drawing.Point(13, 28)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(703, 1)
        Me.Label20.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(1, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(491, 29)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Add Interest Amount To Principal Amount"
        '
        'LblCreateNewLoan
        '
        Me.LblCreateNewLoan.AutoSize = True
        Me.LblCreateNewLoan.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblCreateNewLoan.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCreateNewLoan.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LblCreateNewLoan.Location = New System.Drawing.Point(563, 8)
        Me.LblCreateNewLoan.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LblCreateNewLoan.Name = "LblCreateNewLoan"
        Me.LblCreateNewLoan.Size = New System.Drawing.Size(153, 19)
        Me.LblCreateNewLoan.TabIndex = 4
        Me.LblCreateNewLoan.Text = "+ Create New Loan"
        '
        'Btnclose
        '
        Me.Btnclose.BackColor = System.Drawing.Color.Lime
        Me.Btnclose.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Btnclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btnclose.Location = New System.Drawing.Point(599, 404)
        Me.Btnclose.Name = "Btnclose"
        Me.Btnclose.Size = New System.Drawing.Size(120, 27)
        Me.Btnclose.TabIndex = 5
        Me.Btnclose.Text = "&Close"
        Me.ToolTip1.SetToolTip(Me.Btnclose, "Press Alt+C For Close This Form")
        Me.Btnclose.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(7, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 17)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Party Name"
        '
        'btnfind
        '
        Me.btnfind.BackColor = System.Drawing.Color.Lime
        Me.btnfind.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnfind.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnfind.Location = New System.Drawing.Point(454, 67)
        Me.btnfind.Name = "btnfind"
        Me.btnfind.Size = New System.Drawing.Size(108, 23)
        Me.btnfind.TabIndex = 2
        Me.btnfind.Text = "Find"
        Me.ToolTip1.SetToolTip(Me.btnfind, "Click On The Find btn And According To Record Show.")
        Me.btnfind.UseVisualStyleBackColor = False
        '
        'btnClunLoan
        '
        Me.btnClunLoan.BackColor = System.Drawing.Color.Lime
        Me.btnClunLoan.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnClunLoan.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClunLoan.Location = New System.Drawing.Point(326, 404)
        Me.btnClunLoan.Name = "btnClunLoan"
        Me.btnClunLoan.Size = New System.Drawing.Size(267, 27)
        Me.btnClunLoan.TabIndex = 4
        Me.btnClunLoan.Text = "Add Interest To Principal Amount"
        Me.ToolTip1.SetToolTip(Me.btnClunLoan, "Click On The Add Interest To Principal Amount Btn ")
        Me.btnClunLoan.UseVisualStyleBackColor = False
        '
        'dg
        '
        Me.dg.AllowUserToAddRows = False
        Me.dg.AllowUserToDeleteRows = False
        Me.dg.BackgroundColor = System.Drawing.Color.White
        Me.dg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column7, Me.Column8, Me.Column3, Me.Column6, Me.Column1, Me.Column9, Me.Column10})
        Me.dg.Location = New System.Drawing.Point(5, 197)
        Me.dg.Name = "dg"
        Me.dg.RowHeadersVisible = False
        Me.dg.Size = New System.Drawing.Size(714, 176)
        Me.dg.TabIndex = 10
        '
        'Column7
        '
        Me.Column7.HeaderText = ""
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 25
        '
        'Column8
        '
        Me.Column8.HeaderText = "Journal No"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 90
        '
        'Column3
        '
        Me.Column3.HeaderText = "Interest Amt"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "Paid Amt"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 135
        '
        'Column1
        '
        Me.Column1.HeaderText = "Dues Amt"
        Me.Column1.Name = "Column1"
        '
        'Column9
        '
        Me.Column9.HeaderText = "Journal Date"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Visible = False
        '
        'Column10
        '
        Me.Column10.HeaderText = "IntSrNo"
        Me.Column10.Name = "Column10"
        Me.Column10.Visible = False
        '
        'txtloanid
        '
        Me.txtloanid.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtloanid.Location = New System.Drawing.Point(532, 0)
        Me.txtloanid.Name = "txtloanid"
        Me.txtloanid.Size = New System.Drawing.Size(10, 25)
        Me.txtloanid.TabIndex = 1
        Me.txtloanid.TabStop = False
        Me.txtloanid.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Controls.Add(Me.LblHqtr)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.LblMobileNo)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Lbladdress)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.LblPartyName)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(5, 125)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(714, 68)
        Me.Panel1.TabIndex = 13
        '
        'LblHqtr
        '
        Me.LblHqtr.AutoSize = True
        Me.LblHqtr.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHqtr.Location = New System.Drawing.Point(340, 40)
        Me.LblHqtr.Name = "LblHqtr"
        Me.LblHqtr.Size = New System.Drawing.Size(0, 18)
        Me.LblHqtr.TabIndex = 0
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(238, 40)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 17)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "HeadQtr"
        '
        'LblMobileNo
        '
        Me.LblMobileNo.AutoSize = True
        Me.LblMobileNo.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMobileNo.Location = New System.Drawing.Point(106, 40)
        Me.LblMobileNo.Name = "LblMobileNo"
        Me.LblMobileNo.Size = New System.Drawing.Size(0, 18)
        Me.LblMobileNo.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(4, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 17)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Mobile"
        '
        'Lbladdress
        '
        Me.Lbladdress.AutoSize = True
        Me.Lbladdress.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbladdress.Location = New System.Drawing.Point(106, 22)
        Me.Lbladdress.Name = "Lbladdress"
        Me.Lbladdress.Size = New System.Drawing.Size(0, 18)
        Me.Lbladdress.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(4, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 17)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Address"
        '
        'LblPartyName
        '
        Me.LblPartyName.AutoSize = True
        Me.LblPartyName.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPartyName.Location = New System.Drawing.Point(106, 4)
        Me.LblPartyName.Name = "LblPartyName"
        Me.LblPartyName.Size = New System.Drawing.Size(0, 18)
        Me.LblPartyName.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 17)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Party Name"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Controls.Add(Me.TxtLoanDate)
        Me.Panel2.Controls.Add(Me.LblFlat)
        Me.Panel2.Controls.Add(Me.Label16)
        Me.Panel2.Controls.Add(Me.lblLoanamout)
        Me.Panel2.Controls.Add(Me.Label18)
        Me.Panel2.Controls.Add(Me.Label21)
        Me.Panel2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(5, 92)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(714, 28)
        Me.Panel2.TabIndex = 13
        '
        'TxtLoanDate
        '
        Me.TxtLoanDate.AllowPromptAsInput = False
        Me.TxtLoanDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtLoanDate.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtLoanDate.Location = New System.Drawing.Point(88, 3)
        Me.TxtLoanDate.Mask = "##/##/####"
        Me.TxtLoanDate.Name = "TxtLoanDate"
        Me.TxtLoanDate.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.TxtLoanDate.Size = New System.Drawing.Size(98, 22)
        Me.TxtLoanDate.TabIndex = 0
        '
        'LblFlat
        '
        Me.LblFlat.AutoSize = True
        Me.LblFlat.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LblFlat.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFlat.Location = New System.Drawing.Point(483, 5)
        Me.LblFlat.Name = "LblFlat"
        Me.LblFlat.Size = New System.Drawing.Size(0, 18)
        Me.LblFlat.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(412, 4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(75, 17)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Loan Type"
        '
        'lblLoanamout
        '
        Me.lblLoanamout.AutoSize = True
        Me.lblLoanamout.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoanamout.Location = New System.Drawing.Point(307, 4)
        Me.lblLoanamout.Name = "lblLoanamout"
        Me.lblLoanamout.Size = New System.Drawing.Size(0, 18)
        Me.lblLoanamout.TabIndex = 0
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(208, 5)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(93, 17)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Loan Amount"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(4, 4)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(39, 17)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Date"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(13, 400)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 17)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Remarks"
        '
        'TxtRemarks
        '
        Me.TxtRemarks.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtRemarks.Location = New System.Drawing.Point(77, 376)
        Me.TxtRemarks.Name = "TxtRemarks"
        Me.TxtRemarks.Size = New System.Drawing.Size(642, 25)
        Me.TxtRemarks.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.TxtRemarks, "Edit For Remarks")
        '
        'lblConStr
        '
        Me.lblConStr.AutoSize = True
        Me.lblConStr.Location = New System.Drawing.Point(9, 412)
        Me.lblConStr.Name = "lblConStr"
        Me.lblConStr.Size = New System.Drawing.Size(49, 13)
        Me.lblConStr.TabIndex = 25
        Me.lblConStr.Text = "lblConStr"
        Me.lblConStr.Visible = False
        '
        'cbAll
        '
        Me.cbAll.AutoSize = True
        Me.cbAll.Location = New System.Drawing.Point(11, 201)
        Me.cbAll.Name = "cbAll"
        Me.cbAll.Size = New System.Drawing.Size(15, 14)
        Me.cbAll.TabIndex = 28
        Me.cbAll.TabStop = False
        Me.cbAll.UseVisualStyleBackColor = True
        '
        'txtSrPrev
        '
        Me.txtSrPrev.Location = New System.Drawing.Point(166, 36)
        Me.txtSrPrev.Name = "txtSrPrev"
        Me.txtSrPrev.Size = New System.Drawing.Size(12, 20)
        Me.txtSrPrev.TabIndex = 33
        Me.txtSrPrev.Visible = False
        '
        'txtSrNo
        '
        Me.txtSrNo.Location = New System.Drawing.Point(57, 35)
        Me.txtSrNo.Name = "txtSrNo"
        Me.txtSrNo.Size = New System.Drawing.Size(100, 20)
        Me.txtSrNo.TabIndex = 32
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 17)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Sr No"
        '
        'lblConStrWt
        '
        Me.lblConStrWt.AutoSize = True
        Me.lblConStrWt.Location = New System.Drawing.Point(9, 432)
        Me.lblConStrWt.Name = "lblConStrWt"
        Me.lblConStrWt.Size = New System.Drawing.Size(45, 13)
        Me.lblConStrWt.TabIndex = 41
        Me.lblConStrWt.Text = "Label22"
        Me.lblConStrWt.Visible = False
        '
        'txtPcode
        '
        Me.txtPcode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPcode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPcode.Location = New System.Drawing.Point(390, 68)
        Me.txtPcode.Name = "txtPcode"
        Me.txtPcode.Size = New System.Drawing.Size(58, 22)
        Me.txtPcode.TabIndex = 43
        Me.txtPcode.Visible = False
        '
        'TxtPartyName
        '
        Me.TxtPartyName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TxtPartyName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtPartyName.Location = New System.Drawing.Point(93, 68)
        Me.TxtPartyName.Name = "TxtPartyName"
        Me.TxtPartyName.Size = New System.Drawing.Size(355, 22)
        Me.TxtPartyName.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.TxtPartyName, "Enter to Select Party Name  & Double Click." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This Party can be  selected Only by the party whose loan" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " has been passed and wil" & _
                "l show the same According to Record." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'lblInterestAc
        '
        Me.lblInterestAc.AutoSize = True
        Me.lblInterestAc.Location = New System.Drawing.Point(121, 425)
        Me.lblInterestAc.Name = "lblInterestAc"
        Me.lblInterestAc.Size = New System.Drawing.Size(45, 13)
        Me.lblInterestAc.TabIndex = 44
        Me.lblInterestAc.Text = "Label22"
        Me.lblInterestAc.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(479, 217)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(45, 13)
        Me.Label8.TabIndex = 45
        Me.Label8.Text = "Label22"
        Me.Label8.Visible = False
        '
        'lblPcode
        '
        Me.lblPcode.AutoSize = True
        Me.lblPcode.Location = New System.Drawing.Point(183, 425)
        Me.lblPcode.Name = "lblPcode"
        Me.lblPcode.Size = New System.Drawing.Size(45, 13)
        Me.lblPcode.TabIndex = 46
        Me.lblPcode.Text = "Label22"
        Me.lblPcode.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Interest To Principal"
        '
        'rbinterest
        '
        Me.rbinterest.AutoSize = True
        Me.rbinterest.Checked = True
        Me.rbinterest.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbinterest.Location = New System.Drawing.Point(186, 33)
        Me.rbinterest.Name = "rbinterest"
        Me.rbinterest.Size = New System.Drawing.Size(78, 22)
        Me.rbinterest.TabIndex = 47
        Me.rbinterest.TabStop = True
        Me.rbinterest.Text = "Interest "
        Me.rbinterest.UseVisualStyleBackColor = True
        '
        'rbpenalty
        '
        Me.rbpenalty.AutoSize = True
        Me.rbpenalty.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbpenalty.Location = New System.Drawing.Point(283, 34)
        Me.rbpenalty.Name = "rbpenalty"
        Me.rbpenalty.Size = New System.Drawing.Size(74, 22)
        Me.rbpenalty.TabIndex = 48
        Me.rbpenalty.Text = "Penalty"
        Me.rbpenalty.UseVisualStyleBackColor = True
        '
        'frmLoanClub
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(723, 433)
        Me.Controls.Add(Me.rbpenalty)
        Me.Controls.Add(Me.rbinterest)
        Me.Controls.Add(Me.lblPcode)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblInterestAc)
        Me.Controls.Add(Me.txtPcode)
        Me.Controls.Add(Me.TxtPartyName)
        Me.Controls.Add(Me.lblConStrWt)
        Me.Controls.Add(Me.txtSrPrev)
        Me.Controls.Add(Me.txtSrNo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbAll)
        Me.Controls.Add(Me.lblConStr)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TxtRemarks)
        Me.Controls.Add(Me.txtloanid)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.dg)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnClunLoan)
        Me.Controls.Add(Me.btnfind)
        Me.Controls.Add(Me.Btnclose)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.LblCreateNewLoan)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmLoanClub"
        Me.Text = "Interest To Principal"
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents LblFlat As System.Windows.Forms.Label
    Public WithEvents lblLoanamout As System.Windows.Forms.Label
    Public WithEvents LblPartyName As System.Windows.Forms.Label
    Public WithEvents Lbladdress As System.Windows.Forms.Label
    Public WithEvents LblMobileNo As System.Windows.Forms.Label
    Public WithEvents LblHqtr As System.Windows.Forms.Label
    Public WithEvents TxtRemarks As System.Windows.Forms.TextBox
    Public WithEvents btnClunLoan As System.Windows.Forms.Button
    Public WithEvents LblCreateNewLoan As System.Windows.Forms.Label
    Public WithEvents cbAll As System.Windows.Forms.CheckBox
    Public WithEvents btnfind As System.Windows.Forms.Button
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents lblConStr As System.Windows.Forms.Label
    Public WithEvents TxtLoanDate As System.Windows.Forms.MaskedTextBox
    Public WithEvents Btnclose As System.Windows.Forms.Button
    Public WithEvents txtloanid As System.Windows.Forms.TextBox
    Public WithEvents dg As System.Windows.Forms.DataGridView
    Public WithEvents txtSrPrev As System.Windows.Forms.TextBox
    Public WithEvents txtSrNo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblConStrWt As System.Windows.Forms.Label
    Public WithEvents txtPcode As System.Windows.Forms.TextBox
    Public WithEvents TxtPartyName As System.Windows.Forms.TextBox
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents lblInterestAc As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents lblPcode As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents rbinterest As System.Windows.Forms.RadioButton
    Public WithEvents rbpenalty As System.Windows.Forms.RadioButton
End Class
End Namespace

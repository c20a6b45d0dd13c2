Namespace pmsCommonNet4
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoanCloser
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnclose = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnFind = New System.Windows.Forms.Button()
        Me.btncloseLoan = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.txtloanidcloser = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LblHeadqtr = New System.Windows.Forms.Label()
        Me.lbldocument = New System.Windows.Forms.Label()
        Me.lblmobileno = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lbladdress = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LblPartyName = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Lbltype = New System.Windows.Forms.Label()
        Me.Lblinterest = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.lblloanstyle = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblloanamout = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Lblsalesperson = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.lbldate = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.lblinterestpaid = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.LbloOutstandingInterest = New System.Windows.Forms.Label()
        Me.txtClosingRemarks = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.l = New System.Windows.Forms.Label()
        Me.txtdocumentRelatedRemarks = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.lblConStr = New System.Windows.Forms.Label()
        Me.lbltotalInterest = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblConStrWt = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Silver
        Me.Label20.Location = New System.Drawing.Point(13, 28)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(716, 1)
        Me.Label20.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 29)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Loan Closer"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(576, 8)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(153, 19)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "+ Create New Loan"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Silver
        Me.Label3.Location = New System.Drawing.Point(13, 266)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(716, 1)
        Me.Label3.TabIndex = 5
        '
        'btnclose
        '
        Me.btnclose.BackColor = System.Drawing.Color.White
        Me.btnclose.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnclose.Location = New System.Drawing.Point(609, 390)
        Me.btnclose.Name = "btnclose"
        Me.btnclose.Size = New System.Drawing.Size(120, 27)
        Me.btnclose.TabIndex = 5
        Me.btnclose.Text = "&Close"
        Me.btnclose.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 39)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 17)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Loan ID"
        '
        'btnFind
        '
        Me.btnFind.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnFind.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnFind.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFind.Location = New System.Drawing.Point(254, 33)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(108, 27)
        Me.btnFind.TabIndex = 1
        Me.btnFind.Text = "Find"
        Me.ToolTip1.SetToolTip(Me.btnFind, "Please Enter The Loan Id And FindOut" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.btnFind.UseVisualStyleBackColor = False
        '
        'btncloseLoan
        '
        Me.btncloseLoan.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btncloseLoan.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btncloseLoan.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btncloseLoan.Location = New System.Drawing.Point(12, 389)
        Me.btncloseLoan.Name = "btncloseLoan"
        Me.btncloseLoan.Size = New System.Drawing.Size(157, 27)
        Me.btncloseLoan.TabIndex = 4
        Me.btncloseLoan.Text = "Close Loan"
        Me.btncloseLoan.UseVisualStyleBackColor = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 426)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(745, 22)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'txtloanidcloser
        '
        Me.txtloanidcloser.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtloanidcloser.Location = New System.Drawing.Point(77, 35)
        Me.txtloanidcloser.Name = "txtloanidcloser"
        Me.txtloanidcloser.Size = New System.Drawing.Size(159, 25)
        Me.txtloanidcloser.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtloanidcloser, "Please Enter The Loan Id And FindOut.")
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.SeaShell
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.LblHeadqtr)
        Me.Panel1.Controls.Add(Me.lbldocument)
        Me.Panel1.Controls.Add(Me.lblmobileno)
        Me.Panel1.Controls.Add(Me.Label25)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.lbladdress)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.LblPartyName)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(15, 66)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(714, 110)
        Me.Panel1.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(255, 39)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(63, 17)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "HeadQtr"
        '
        'LblHeadqtr
        '
        Me.LblHeadqtr.AutoSize = True
        Me.LblHeadqtr.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeadqtr.Location = New System.Drawing.Point(340, 40)
        Me.LblHeadqtr.Name = "LblHeadqtr"
        Me.LblHeadqtr.Size = New System.Drawing.Size(0, 18)
        Me.LblHeadqtr.TabIndex = 0
        '
        'lbldocument
        '
        Me.lbldocument.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldocument.Location = New System.Drawing.Point(106, 58)
        Me.lbldocument.Name = "lbldocument"
        Me.lbldocument.Size = New System.Drawing.Size(577, 41)
        Me.lbldocument.TabIndex = 0
        '
        'lblmobileno
        '
        Me.lblmobileno.AutoSize = True
        Me.lblmobileno.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmobileno.Location = New System.Drawing.Point(106, 40)
        Me.lblmobileno.Name = "lblmobileno"
        Me.lblmobileno.Size = New System.Drawing.Size(0, 18)
        Me.lblmobileno.TabIndex = 0
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(3, 57)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(84, 17)
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Documents"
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
        'lbladdress
        '
        Me.lbladdress.AutoSize = True
        Me.lbladdress.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbladdress.Location = New System.Drawing.Point(106, 22)
        Me.lbladdress.Name = "lbladdress"
        Me.lbladdress.Size = New System.Drawing.Size(0, 18)
        Me.lbladdress.TabIndex = 0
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
        Me.Panel2.BackColor = System.Drawing.Color.SeaShell
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Lbltype)
        Me.Panel2.Controls.Add(Me.Lblinterest)
        Me.Panel2.Controls.Add(Me.Label23)
        Me.Panel2.Controls.Add(Me.lblloanstyle)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.Label16)
        Me.Panel2.Controls.Add(Me.lblloanamout)
        Me.Panel2.Controls.Add(Me.Label18)
        Me.Panel2.Controls.Add(Me.Lblsalesperson)
        Me.Panel2.Controls.Add(Me.Label27)
        Me.Panel2.Controls.Add(Me.lbldate)
        Me.Panel2.Controls.Add(Me.Label21)
        Me.Panel2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(15, 177)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(714, 64)
        Me.Panel2.TabIndex = 13
        '
        'Lbltype
        '
        Me.Lbltype.AutoSize = True
        Me.Lbltype.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbltype.Location = New System.Drawing.Point(396, 41)
        Me.Lbltype.Name = "Lbltype"
        Me.Lbltype.Size = New System.Drawing.Size(0, 18)
        Me.Lbltype.TabIndex = 0
        '
        'Lblinterest
        '
        Me.Lblinterest.AutoSize = True
        Me.Lblinterest.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblinterest.Location = New System.Drawing.Point(105, 40)
        Me.Lblinterest.Name = "Lblinterest"
        Me.Lblinterest.Size = New System.Drawing.Size(0, 18)
        Me.Lblinterest.TabIndex = 0
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(285, 41)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(39, 17)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Type"
        '
        'lblloanstyle
        '
        Me.lblloanstyle.AutoSize = True
        Me.lblloanstyle.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblloanstyle.Location = New System.Drawing.Point(396, 22)
        Me.lblloanstyle.Name = "lblloanstyle"
        Me.lblloanstyle.Size = New System.Drawing.Size(0, 18)
        Me.lblloanstyle.TabIndex = 0
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(4, 38)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(79, 17)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Interest(%)"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(285, 22)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(76, 17)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Loan Style"
        '
        'lblloanamout
        '
        Me.lblloanamout.AutoSize = True
        Me.lblloanamout.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblloanamout.Location = New System.Drawing.Point(106, 22)
        Me.lblloanamout.Name = "lblloanamout"
        Me.lblloanamout.Size = New System.Drawing.Size(0, 18)
        Me.lblloanamout.TabIndex = 0
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(4, 21)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(93, 17)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Loan Amount"
        '
        'Lblsalesperson
        '
        Me.Lblsalesperson.AutoSize = True
        Me.Lblsalesperson.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblsalesperson.Location = New System.Drawing.Point(396, 3)
        Me.Lblsalesperson.Name = "Lblsalesperson"
        Me.Lblsalesperson.Size = New System.Drawing.Size(0, 18)
        Me.Lblsalesperson.TabIndex = 0
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(286, 3)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(96, 17)
        Me.Label27.TabIndex = 0
        Me.Label27.Text = "Sales Person"
        '
        'lbldate
        '
        Me.lbldate.AutoSize = True
        Me.lbldate.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldate.Location = New System.Drawing.Point(106, 4)
        Me.lbldate.Name = "lbldate"
        Me.lbldate.Size = New System.Drawing.Size(0, 18)
        Me.lbldate.TabIndex = 0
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
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(18, 244)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(90, 17)
        Me.Label29.TabIndex = 0
        Me.Label29.Text = "Total Interest"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(226, 244)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(89, 17)
        Me.Label31.TabIndex = 0
        Me.Label31.Text = "Interest Paid"
        '
        'lblinterestpaid
        '
        Me.lblinterestpaid.AutoSize = True
        Me.lblinterestpaid.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblinterestpaid.Location = New System.Drawing.Point(329, 244)
        Me.lblinterestpaid.Name = "lblinterestpaid"
        Me.lblinterestpaid.Size = New System.Drawing.Size(0, 18)
        Me.lblinterestpaid.TabIndex = 0
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(424, 243)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(139, 17)
        Me.Label33.TabIndex = 0
        Me.Label33.Text = "Outstanding Interest"
        '
        'LbloOutstandingInterest
        '
        Me.LbloOutstandingInterest.AutoSize = True
        Me.LbloOutstandingInterest.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbloOutstandingInterest.Location = New System.Drawing.Point(577, 244)
        Me.LbloOutstandingInterest.Name = "LbloOutstandingInterest"
        Me.LbloOutstandingInterest.Size = New System.Drawing.Size(0, 18)
        Me.LbloOutstandingInterest.TabIndex = 0
        '
        'txtClosingRemarks
        '
        Me.txtClosingRemarks.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClosingRemarks.Location = New System.Drawing.Point(15, 341)
        Me.txtClosingRemarks.Name = "txtClosingRemarks"
        Me.txtClosingRemarks.Size = New System.Drawing.Size(714, 25)
        Me.txtClosingRemarks.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.txtClosingRemarks, "Please Edit The Closing Remarks.")
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(14, 321)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(121, 17)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Closing Remarks"
        '
        'l
        '
        Me.l.AutoSize = True
        Me.l.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.l.Location = New System.Drawing.Point(146, 272)
        Me.l.Name = "l"
        Me.l.Size = New System.Drawing.Size(194, 17)
        Me.l.TabIndex = 0
        Me.l.Text = "Document Related Remarks"
        '
        'txtdocumentRelatedRemarks
        '
        Me.txtdocumentRelatedRemarks.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdocumentRelatedRemarks.Location = New System.Drawing.Point(147, 292)
        Me.txtdocumentRelatedRemarks.Name = "txtdocumentRelatedRemarks"
        Me.txtdocumentRelatedRemarks.Size = New System.Drawing.Size(582, 25)
        Me.txtdocumentRelatedRemarks.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtdocumentRelatedRemarks, "Please Edit The Document Related Remarks.")
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.Silver
        Me.Label36.Location = New System.Drawing.Point(14, 376)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(716, 1)
        Me.Label36.TabIndex = 5
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(18, 272)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(86, 17)
        Me.Label37.TabIndex = 8
        Me.Label37.Text = "Closer Date"
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker1.Location = New System.Drawing.Point(15, 292)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(118, 25)
        Me.DateTimePicker1.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.DateTimePicker1, "Please Select The Closer Date.")
        '
        'lblConStr
        '
        Me.lblConStr.AutoSize = True
        Me.lblConStr.Location = New System.Drawing.Point(187, 431)
        Me.lblConStr.Name = "lblConStr"
        Me.lblConStr.Size = New System.Drawing.Size(49, 13)
        Me.lblConStr.TabIndex = 24
        Me.lblConStr.Text = "lblConStr"
        Me.lblConStr.Visible = False
        '
        'lbltotalInterest
        '
        Me.lbltotalInterest.AutoSize = True
        Me.lbltotalInterest.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltotalInterest.Location = New System.Drawing.Point(121, 244)
        Me.lbltotalInterest.Name = "lbltotalInterest"
        Me.lbltotalInterest.Size = New System.Drawing.Size(0, 18)
        Me.lbltotalInterest.TabIndex = 0
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Loan Closer"
        '
        'lblConStrWt
        '
        Me.lblConStrWt.AutoSize = True
        Me.lblConStrWt.Location = New System.Drawing.Point(251, 431)
        Me.lblConStrWt.Name = "lblConStrWt"
        Me.lblConStrWt.Size = New System.Drawing.Size(45, 13)
        Me.lblConStrWt.TabIndex = 42
        Me.lblConStrWt.Text = "Label22"
        Me.lblConStrWt.Visible = False
        '
        'frmLoanCloser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(745, 448)
        Me.Controls.Add(Me.lblConStrWt)
        Me.Controls.Add(Me.lblConStr)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtdocumentRelatedRemarks)
        Me.Controls.Add(Me.txtClosingRemarks)
        Me.Controls.Add(Me.txtloanidcloser)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btncloseLoan)
        Me.Controls.Add(Me.LbloOutstandingInterest)
        Me.Controls.Add(Me.lblinterestpaid)
        Me.Controls.Add(Me.lbltotalInterest)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.l)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.btnclose)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmLoanCloser"
        Me.Text = "Loan Closer"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnclose As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LblHeadqtr As System.Windows.Forms.Label
    Friend WithEvents lblmobileno As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lbladdress As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblloanamout As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lbldate As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lbldocument As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Lbltype As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents LbloOutstandingInterest As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents l As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Public WithEvents lblConStr As System.Windows.Forms.Label
    Public WithEvents LblPartyName As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Lblinterest As System.Windows.Forms.Label
    Public WithEvents lbltotalInterest As System.Windows.Forms.Label
    Public WithEvents lblloanstyle As System.Windows.Forms.Label
    Public WithEvents Lblsalesperson As System.Windows.Forms.Label
    Public WithEvents lblinterestpaid As System.Windows.Forms.Label
    Public WithEvents txtloanidcloser As System.Windows.Forms.TextBox
    Public WithEvents btnFind As System.Windows.Forms.Button
    Public WithEvents btncloseLoan As System.Windows.Forms.Button
    Public WithEvents txtClosingRemarks As System.Windows.Forms.TextBox
    Public WithEvents txtdocumentRelatedRemarks As System.Windows.Forms.TextBox
    Public WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lblConStrWt As System.Windows.Forms.Label
End Class
End Namespace

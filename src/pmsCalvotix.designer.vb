Namespace pmsCommonNet4
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pmsCalvotix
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pmsCalvotix))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbOrdType = New System.Windows.Forms.CheckBox()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.cbCheckFactoryVahicle = New System.Windows.Forms.CheckBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.cbShowProductInformation = New System.Windows.Forms.CheckBox()
        Me.llRefresh = New System.Windows.Forms.LinkLabel()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.cbMode = New System.Windows.Forms.CheckBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.cbProductFullName = New System.Windows.Forms.CheckBox()
        Me.cbPartyFullName = New System.Windows.Forms.CheckBox()
        Me.lblConnectionString = New System.Windows.Forms.Label()
        Me.btnrefresh = New System.Windows.Forms.Button()
        Me.btnShow = New System.Windows.Forms.Button()
        Me.dtPick = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.lblTotalParty = New System.Windows.Forms.Label()
        Me.lblTotalProducts = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnReject = New System.Windows.Forms.Button()
        Me.btnMakeOrder = New System.Windows.Forms.Button()
        Me.btnValidate = New System.Windows.Forms.Button()
        Me.btnUpdateWebOrder = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pnlOrderInDetails = New System.Windows.Forms.Panel()
        Me.dg2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblImortDetails = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblMsgDetails = New System.Windows.Forms.Label()
        Me.pnlOrderEstimation = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.dg3 = New System.Windows.Forms.DataGridView()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.pnlDetails = New System.Windows.Forms.Panel()
        Me.DG1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblQty = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblProductcode = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblProductName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dg = New System.Windows.Forms.DataGridView()
        Me.cmsFactory = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsVehicle = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.tt1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout
        Me.Panel10.SuspendLayout
        Me.Panel7.SuspendLayout
        Me.Panel4.SuspendLayout
        Me.Panel2.SuspendLayout
        Me.Panel8.SuspendLayout
        CType(Me.PictureBox2,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel3.SuspendLayout
        Me.pnlOrderInDetails.SuspendLayout
        CType(Me.dg2,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel9.SuspendLayout
        Me.pnlOrderEstimation.SuspendLayout
        CType(Me.dg3,System.ComponentModel.ISupportInitialize).BeginInit
        Me.pnlDetails.SuspendLayout
        CType(Me.DG1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.dg,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.Panel1.Controls.Add(Me.cbOrdType)
        Me.Panel1.Controls.Add(Me.Panel10)
        Me.Panel1.Controls.Add(Me.Panel7)
        Me.Panel1.Controls.Add(Me.lblMsg)
        Me.Panel1.Controls.Add(Me.cbMode)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.lblConnectionString)
        Me.Panel1.Controls.Add(Me.btnrefresh)
        Me.Panel1.Controls.Add(Me.btnShow)
        Me.Panel1.Controls.Add(Me.dtPick)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1028, 61)
        Me.Panel1.TabIndex = 0
        '
        'cbOrdType
        '
        Me.cbOrdType.AutoSize = true
        Me.cbOrdType.Location = New System.Drawing.Point(13, 33)
        Me.cbOrdType.Name = "cbOrdType"
        Me.cbOrdType.Size = New System.Drawing.Size(105, 17)
        Me.cbOrdType.TabIndex = 12
        Me.cbOrdType.Text = "Web Order Wise"
        Me.cbOrdType.UseVisualStyleBackColor = true
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.cbCheckFactoryVahicle)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel10.Location = New System.Drawing.Point(535, 0)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(160, 61)
        Me.Panel10.TabIndex = 11
        '
        'cbCheckFactoryVahicle
        '
        Me.cbCheckFactoryVahicle.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbCheckFactoryVahicle.AutoSize = true
        Me.cbCheckFactoryVahicle.Checked = true
        Me.cbCheckFactoryVahicle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCheckFactoryVahicle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbCheckFactoryVahicle.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cbCheckFactoryVahicle.Location = New System.Drawing.Point(3, 15)
        Me.cbCheckFactoryVahicle.Name = "cbCheckFactoryVahicle"
        Me.cbCheckFactoryVahicle.Size = New System.Drawing.Size(140, 17)
        Me.cbCheckFactoryVahicle.TabIndex = 6
        Me.cbCheckFactoryVahicle.TabStop = false
        Me.cbCheckFactoryVahicle.Text = "Validate Factory/Vehicle"
        Me.cbCheckFactoryVahicle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbCheckFactoryVahicle.UseVisualStyleBackColor = true
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.cbShowProductInformation)
        Me.Panel7.Controls.Add(Me.llRefresh)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel7.Location = New System.Drawing.Point(695, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(173, 61)
        Me.Panel7.TabIndex = 4
        '
        'cbShowProductInformation
        '
        Me.cbShowProductInformation.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbShowProductInformation.AutoSize = true
        Me.cbShowProductInformation.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbShowProductInformation.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cbShowProductInformation.Location = New System.Drawing.Point(6, 31)
        Me.cbShowProductInformation.Name = "cbShowProductInformation"
        Me.cbShowProductInformation.Size = New System.Drawing.Size(153, 17)
        Me.cbShowProductInformation.TabIndex = 6
        Me.cbShowProductInformation.TabStop = false
        Me.cbShowProductInformation.Text = "Show Product's Information"
        Me.cbShowProductInformation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbShowProductInformation.UseVisualStyleBackColor = true
        '
        'llRefresh
        '
        Me.llRefresh.AutoSize = true
        Me.llRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.llRefresh.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.llRefresh.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.llRefresh.Location = New System.Drawing.Point(3, 5)
        Me.llRefresh.Name = "llRefresh"
        Me.llRefresh.Size = New System.Drawing.Size(168, 14)
        Me.llRefresh.TabIndex = 0
        Me.llRefresh.TabStop = true
        Me.llRefresh.Text = "* Refresh Vehicle and Factory"
        Me.tt1.SetToolTip(Me.llRefresh, "Click here to refresh/load new Vehicle and Facotry entries.")
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = true
        Me.lblMsg.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblMsg.Location = New System.Drawing.Point(487, 11)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(0, 14)
        Me.lblMsg.TabIndex = 10
        '
        'cbMode
        '
        Me.cbMode.AutoSize = true
        Me.cbMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cbMode.Location = New System.Drawing.Point(202, 10)
        Me.cbMode.Name = "cbMode"
        Me.cbMode.Size = New System.Drawing.Size(60, 17)
        Me.cbMode.TabIndex = 2
        Me.cbMode.Text = "&Existing"
        Me.tt1.SetToolTip(Me.cbMode, "Check True if want to view Existing Saved Order.")
        Me.cbMode.UseVisualStyleBackColor = true
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.cbProductFullName)
        Me.Panel4.Controls.Add(Me.cbPartyFullName)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(868, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(160, 61)
        Me.Panel4.TabIndex = 5
        '
        'cbProductFullName
        '
        Me.cbProductFullName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbProductFullName.AutoSize = true
        Me.cbProductFullName.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbProductFullName.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cbProductFullName.Location = New System.Drawing.Point(3, 12)
        Me.cbProductFullName.Name = "cbProductFullName"
        Me.cbProductFullName.Size = New System.Drawing.Size(148, 17)
        Me.cbProductFullName.TabIndex = 1
        Me.cbProductFullName.TabStop = false
        Me.cbProductFullName.Text = "Show Product's Full Name"
        Me.cbProductFullName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tt1.SetToolTip(Me.cbProductFullName, "Check True if want to view Product's Full Name.")
        Me.cbProductFullName.UseVisualStyleBackColor = true
        '
        'cbPartyFullName
        '
        Me.cbPartyFullName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbPartyFullName.AutoSize = true
        Me.cbPartyFullName.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbPartyFullName.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cbPartyFullName.Location = New System.Drawing.Point(3, 29)
        Me.cbPartyFullName.Name = "cbPartyFullName"
        Me.cbPartyFullName.Size = New System.Drawing.Size(135, 17)
        Me.cbPartyFullName.TabIndex = 6
        Me.cbPartyFullName.TabStop = false
        Me.cbPartyFullName.Text = "Show Party's Full Name"
        Me.cbPartyFullName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tt1.SetToolTip(Me.cbPartyFullName, "Check True if want to view Party's Full Name.")
        Me.cbPartyFullName.UseVisualStyleBackColor = true
        '
        'lblConnectionString
        '
        Me.lblConnectionString.AutoSize = true
        Me.lblConnectionString.Location = New System.Drawing.Point(532, 22)
        Me.lblConnectionString.Name = "lblConnectionString"
        Me.lblConnectionString.Size = New System.Drawing.Size(0, 13)
        Me.lblConnectionString.TabIndex = 3
        '
        'btnrefresh
        '
        Me.btnrefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnrefresh.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnrefresh.Location = New System.Drawing.Point(373, 7)
        Me.btnrefresh.Name = "btnrefresh"
        Me.btnrefresh.Size = New System.Drawing.Size(106, 23)
        Me.btnrefresh.TabIndex = 3
        Me.btnrefresh.TabStop = false
        Me.btnrefresh.Text = "Re&fresh"
        Me.tt1.SetToolTip(Me.btnrefresh, "Click here to refresh Existing Data with new order arrival for selected Date.")
        Me.btnrefresh.UseVisualStyleBackColor = true
        Me.btnrefresh.Visible = false
        '
        'btnShow
        '
        Me.btnShow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShow.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnShow.Location = New System.Drawing.Point(263, 7)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(106, 23)
        Me.btnShow.TabIndex = 3
        Me.btnShow.Text = "S&how"
        Me.tt1.SetToolTip(Me.btnShow, "Click here to show/load web order.")
        Me.btnShow.UseVisualStyleBackColor = true
        '
        'dtPick
        '
        Me.dtPick.CustomFormat = "dd/MM/yyyy"
        Me.dtPick.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtPick.Location = New System.Drawing.Point(94, 8)
        Me.dtPick.Name = "dtPick"
        Me.dtPick.Size = New System.Drawing.Size(102, 20)
        Me.dtPick.TabIndex = 1
        Me.tt1.SetToolTip(Me.dtPick, "Change if want to change For Date/")
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Order For Date: "
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.Panel2.Controls.Add(Me.Panel8)
        Me.Panel2.Controls.Add(Me.Panel6)
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Controls.Add(Me.btnSave)
        Me.Panel2.Controls.Add(Me.btnReject)
        Me.Panel2.Controls.Add(Me.btnMakeOrder)
        Me.Panel2.Controls.Add(Me.btnValidate)
        Me.Panel2.Controls.Add(Me.btnUpdateWebOrder)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 466)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1028, 42)
        Me.Panel2.TabIndex = 1
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.lblTotalParty)
        Me.Panel8.Controls.Add(Me.lblTotalProducts)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel8.Location = New System.Drawing.Point(568, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(133, 42)
        Me.Panel8.TabIndex = 9
        '
        'lblTotalParty
        '
        Me.lblTotalParty.AutoSize = true
        Me.lblTotalParty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblTotalParty.Location = New System.Drawing.Point(3, 5)
        Me.lblTotalParty.Name = "lblTotalParty"
        Me.lblTotalParty.Size = New System.Drawing.Size(94, 13)
        Me.lblTotalParty.TabIndex = 0
        Me.lblTotalParty.Text = "Total Parties: 0"
        '
        'lblTotalProducts
        '
        Me.lblTotalProducts.AutoSize = true
        Me.lblTotalProducts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblTotalProducts.Location = New System.Drawing.Point(3, 21)
        Me.lblTotalProducts.Name = "lblTotalProducts"
        Me.lblTotalProducts.Size = New System.Drawing.Size(105, 13)
        Me.lblTotalProducts.TabIndex = 1
        Me.lblTotalProducts.Text = "Total Products: 0"
        '
        'Panel6
        '
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel6.Location = New System.Drawing.Point(701, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(73, 42)
        Me.Panel6.TabIndex = 8
        '
        'PictureBox2
        '
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureBox2.Image = My.Resources.Resources.dynamiclogo
        Me.PictureBox2.Location = New System.Drawing.Point(774, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(254, 42)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 7
        Me.PictureBox2.TabStop = false
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(736, 14)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(33, 23)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = true
        Me.Button1.Visible = false
        '
        'btnSave
        '
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSave.Location = New System.Drawing.Point(337, 7)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(69, 25)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "&Save"
        Me.tt1.SetToolTip(Me.btnSave, "Click here to save/compose current order. You can keep a copy without making an" & _ 
                " order for future use.")
        Me.btnSave.UseVisualStyleBackColor = true
        '
        'btnReject
        '
        Me.btnReject.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnReject.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnReject.Location = New System.Drawing.Point(409, 7)
        Me.btnReject.Name = "btnReject"
        Me.btnReject.Size = New System.Drawing.Size(71, 25)
        Me.btnReject.TabIndex = 4
        Me.btnReject.Text = "&Reject"
        Me.tt1.SetToolTip(Me.btnReject, "Click here to Reject form.")
        Me.btnReject.UseVisualStyleBackColor = true
        '
        'btnMakeOrder
        '
        Me.btnMakeOrder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMakeOrder.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnMakeOrder.Location = New System.Drawing.Point(244, 7)
        Me.btnMakeOrder.Name = "btnMakeOrder"
        Me.btnMakeOrder.Size = New System.Drawing.Size(89, 25)
        Me.btnMakeOrder.TabIndex = 2
        Me.btnMakeOrder.Text = "Make &Order"
        Me.tt1.SetToolTip(Me.btnMakeOrder, "Click here to Make Order.")
        Me.btnMakeOrder.UseVisualStyleBackColor = true
        '
        'btnValidate
        '
        Me.btnValidate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnValidate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnValidate.Location = New System.Drawing.Point(8, 7)
        Me.btnValidate.Name = "btnValidate"
        Me.btnValidate.Size = New System.Drawing.Size(90, 25)
        Me.btnValidate.TabIndex = 0
        Me.btnValidate.Text = "&Validate"
        Me.tt1.SetToolTip(Me.btnValidate, "Click here to check/validate entries. If any validation found, the cells will be" & _ 
                " turned red color.")
        Me.btnValidate.UseVisualStyleBackColor = true
        '
        'btnUpdateWebOrder
        '
        Me.btnUpdateWebOrder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUpdateWebOrder.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnUpdateWebOrder.Location = New System.Drawing.Point(101, 7)
        Me.btnUpdateWebOrder.Name = "btnUpdateWebOrder"
        Me.btnUpdateWebOrder.Size = New System.Drawing.Size(140, 25)
        Me.btnUpdateWebOrder.TabIndex = 1
        Me.btnUpdateWebOrder.Text = "&Estimate Order Preview"
        Me.tt1.SetToolTip(Me.btnUpdateWebOrder, "Click here to view how your order will be generated in ORDER.")
        Me.btnUpdateWebOrder.UseVisualStyleBackColor = true
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.pnlOrderInDetails)
        Me.Panel3.Controls.Add(Me.Panel9)
        Me.Panel3.Controls.Add(Me.pnlOrderEstimation)
        Me.Panel3.Controls.Add(Me.pnlDetails)
        Me.Panel3.Controls.Add(Me.dg)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 61)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1028, 405)
        Me.Panel3.TabIndex = 1
        '
        'pnlOrderInDetails
        '
        Me.pnlOrderInDetails.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.pnlOrderInDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlOrderInDetails.Controls.Add(Me.dg2)
        Me.pnlOrderInDetails.Controls.Add(Me.Label16)
        Me.pnlOrderInDetails.Controls.Add(Me.Label17)
        Me.pnlOrderInDetails.Controls.Add(Me.lblImortDetails)
        Me.pnlOrderInDetails.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlOrderInDetails.Location = New System.Drawing.Point(396, 111)
        Me.pnlOrderInDetails.Name = "pnlOrderInDetails"
        Me.pnlOrderInDetails.Size = New System.Drawing.Size(564, 284)
        Me.pnlOrderInDetails.TabIndex = 5
        Me.pnlOrderInDetails.Visible = false
        '
        'dg2
        '
        Me.dg2.AllowUserToAddRows = false
        Me.dg2.AllowUserToDeleteRows = false
        Me.dg2.AllowUserToResizeColumns = false
        Me.dg2.AllowUserToResizeRows = false
        Me.dg2.BackgroundColor = System.Drawing.Color.White
        Me.dg2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dg2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dg2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dg2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dg2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn4})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dg2.DefaultCellStyle = DataGridViewCellStyle2
        Me.dg2.EnableHeadersVisualStyles = false
        Me.dg2.GridColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
        Me.dg2.Location = New System.Drawing.Point(8, 28)
        Me.dg2.Name = "dg2"
        Me.dg2.RowHeadersVisible = false
        Me.dg2.Size = New System.Drawing.Size(547, 249)
        Me.dg2.TabIndex = 2
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "PARTY NAME"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = true
        Me.DataGridViewTextBoxColumn1.Width = 200
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "FACTORY"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = true
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewTextBoxColumn2.HeaderText = "ORDER NO"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = true
        Me.DataGridViewTextBoxColumn2.Width = 90
        '
        'DataGridViewTextBoxColumn4
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewTextBoxColumn4.HeaderText = "ITEMS"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = true
        Me.DataGridViewTextBoxColumn4.Width = 80
        '
        'Label16
        '
        Me.Label16.AutoSize = true
        Me.Label16.Font = New System.Drawing.Font("Bookman Old Style", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Blue
        Me.Label16.Location = New System.Drawing.Point(528, 4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(26, 24)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "X"
        '
        'Label17
        '
        Me.Label17.AutoSize = true
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label17.Location = New System.Drawing.Point(133, 7)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(0, 13)
        Me.Label17.TabIndex = 0
        '
        'lblImortDetails
        '
        Me.lblImortDetails.AutoSize = true
        Me.lblImortDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblImortDetails.Location = New System.Drawing.Point(7, 7)
        Me.lblImortDetails.Name = "lblImortDetails"
        Me.lblImortDetails.Size = New System.Drawing.Size(120, 13)
        Me.lblImortDetails.TabIndex = 0
        Me.lblImortDetails.Text = "Order Import Details"
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(128,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Controls.Add(Me.Label12)
        Me.Panel9.Controls.Add(Me.lblMsgDetails)
        Me.Panel9.Location = New System.Drawing.Point(546, 26)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(460, 23)
        Me.Panel9.TabIndex = 7
        Me.Panel9.Visible = false
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = true
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Yellow
        Me.Label12.Location = New System.Drawing.Point(445, -3)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(13, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "x"
        '
        'lblMsgDetails
        '
        Me.lblMsgDetails.AutoSize = true
        Me.lblMsgDetails.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblMsgDetails.ForeColor = System.Drawing.Color.White
        Me.lblMsgDetails.Location = New System.Drawing.Point(0, 2)
        Me.lblMsgDetails.Name = "lblMsgDetails"
        Me.lblMsgDetails.Size = New System.Drawing.Size(10, 15)
        Me.lblMsgDetails.TabIndex = 0
        Me.lblMsgDetails.Text = "."
        '
        'pnlOrderEstimation
        '
        Me.pnlOrderEstimation.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.pnlOrderEstimation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlOrderEstimation.Controls.Add(Me.Label9)
        Me.pnlOrderEstimation.Controls.Add(Me.dg3)
        Me.pnlOrderEstimation.Controls.Add(Me.Label10)
        Me.pnlOrderEstimation.Controls.Add(Me.Label13)
        Me.pnlOrderEstimation.Controls.Add(Me.Label18)
        Me.pnlOrderEstimation.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlOrderEstimation.Location = New System.Drawing.Point(25, 56)
        Me.pnlOrderEstimation.Name = "pnlOrderEstimation"
        Me.pnlOrderEstimation.Size = New System.Drawing.Size(827, 394)
        Me.pnlOrderEstimation.TabIndex = 6
        Me.pnlOrderEstimation.Visible = false
        '
        'Label9
        '
        Me.Label9.AutoSize = true
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label9.Location = New System.Drawing.Point(3, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(131, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "ORDER ESTIMATION"
        '
        'dg3
        '
        Me.dg3.AllowUserToAddRows = false
        Me.dg3.AllowUserToDeleteRows = false
        Me.dg3.AllowUserToResizeRows = false
        Me.dg3.BackgroundColor = System.Drawing.Color.White
        Me.dg3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dg3.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dg3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dg3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dg3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column5, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.Column6, Me.DataGridViewTextBoxColumn6})
        Me.dg3.EnableHeadersVisualStyles = false
        Me.dg3.GridColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
        Me.dg3.Location = New System.Drawing.Point(3, 27)
        Me.dg3.Name = "dg3"
        Me.dg3.RowHeadersVisible = false
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.dg3.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.dg3.Size = New System.Drawing.Size(818, 351)
        Me.dg3.TabIndex = 2
        '
        'Column5
        '
        Me.Column5.HeaderText = "SL"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 50
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "PARTY NAME"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = true
        Me.DataGridViewTextBoxColumn5.Width = 225
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "FACTORY"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = true
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "VEHICLE"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = true
        '
        'Column6
        '
        Me.Column6.HeaderText = "PRODUCT NAME"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 225
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn6.HeaderText = "QUANTITY"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = true
        Me.DataGridViewTextBoxColumn6.Width = 90
        '
        'Label10
        '
        Me.Label10.AutoSize = true
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label10.Location = New System.Drawing.Point(134, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(0, 13)
        Me.Label10.TabIndex = 0
        '
        'Label13
        '
        Me.Label13.AutoSize = true
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label13.Location = New System.Drawing.Point(133, 32)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(0, 13)
        Me.Label13.TabIndex = 0
        '
        'Label18
        '
        Me.Label18.AutoSize = true
        Me.Label18.Font = New System.Drawing.Font("Bookman Old Style", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Blue
        Me.Label18.Location = New System.Drawing.Point(795, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(26, 24)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "X"
        '
        'pnlDetails
        '
        Me.pnlDetails.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.pnlDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDetails.Controls.Add(Me.DG1)
        Me.pnlDetails.Controls.Add(Me.Panel5)
        Me.pnlDetails.Controls.Add(Me.Label7)
        Me.pnlDetails.Controls.Add(Me.lblQty)
        Me.pnlDetails.Controls.Add(Me.Label4)
        Me.pnlDetails.Controls.Add(Me.Label6)
        Me.pnlDetails.Controls.Add(Me.lblProductcode)
        Me.pnlDetails.Controls.Add(Me.Label3)
        Me.pnlDetails.Controls.Add(Me.Label5)
        Me.pnlDetails.Controls.Add(Me.Label8)
        Me.pnlDetails.Controls.Add(Me.lblProductName)
        Me.pnlDetails.Controls.Add(Me.Label2)
        Me.pnlDetails.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlDetails.Location = New System.Drawing.Point(333, 59)
        Me.pnlDetails.Name = "pnlDetails"
        Me.pnlDetails.Size = New System.Drawing.Size(627, 340)
        Me.pnlDetails.TabIndex = 4
        Me.pnlDetails.Visible = false
        '
        'DG1
        '
        Me.DG1.AllowUserToAddRows = false
        Me.DG1.AllowUserToDeleteRows = false
        Me.DG1.AllowUserToResizeColumns = false
        Me.DG1.AllowUserToResizeRows = false
        Me.DG1.BackgroundColor = System.Drawing.Color.White
        Me.DG1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DG1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.DG1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DG1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        Me.DG1.EnableHeadersVisualStyles = false
        Me.DG1.GridColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
        Me.DG1.Location = New System.Drawing.Point(7, 76)
        Me.DG1.Name = "DG1"
        Me.DG1.RowHeadersVisible = false
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.DG1.RowsDefaultCellStyle = DataGridViewCellStyle9
        Me.DG1.Size = New System.Drawing.Size(614, 249)
        Me.DG1.TabIndex = 2
        '
        'Column1
        '
        Me.Column1.HeaderText = "PARTY NAME"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = true
        Me.Column1.Width = 300
        '
        'Column2
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle10
        Me.Column2.HeaderText = "QUANTITY"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = true
        Me.Column2.Width = 90
        '
        'Column3
        '
        Me.Column3.HeaderText = "FACTORY"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = true
        '
        'Column4
        '
        Me.Column4.HeaderText = "VEHICLE"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = true
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Silver
        Me.Panel5.Location = New System.Drawing.Point(7, 72)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(614, 2)
        Me.Panel5.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label7.Location = New System.Drawing.Point(118, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(11, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = ":"
        '
        'lblQty
        '
        Me.lblQty.AutoSize = true
        Me.lblQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblQty.Location = New System.Drawing.Point(134, 56)
        Me.lblQty.Name = "lblQty"
        Me.lblQty.Size = New System.Drawing.Size(0, 13)
        Me.lblQty.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "QUANTITY"
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label6.Location = New System.Drawing.Point(117, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(11, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = ":"
        '
        'lblProductcode
        '
        Me.lblProductcode.AutoSize = true
        Me.lblProductcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblProductcode.Location = New System.Drawing.Point(133, 32)
        Me.lblProductcode.Name = "lblProductcode"
        Me.lblProductcode.Size = New System.Drawing.Size(0, 13)
        Me.lblProductcode.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label3.Location = New System.Drawing.Point(7, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "PRODUCT CODE"
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label5.Location = New System.Drawing.Point(117, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(11, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = ":"
        '
        'Label8
        '
        Me.Label8.AutoSize = true
        Me.Label8.Font = New System.Drawing.Font("Bookman Old Style", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(595, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(26, 24)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "X"
        '
        'lblProductName
        '
        Me.lblProductName.AutoSize = true
        Me.lblProductName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblProductName.Location = New System.Drawing.Point(133, 7)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(0, 13)
        Me.lblProductName.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label2.Location = New System.Drawing.Point(7, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "PRODUCT NAME"
        '
        'dg
        '
        Me.dg.AllowUserToAddRows = false
        Me.dg.AllowUserToDeleteRows = false
        Me.dg.BackgroundColor = System.Drawing.Color.White
        Me.dg.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.dg.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dg.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dg.DefaultCellStyle = DataGridViewCellStyle12
        Me.dg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dg.Location = New System.Drawing.Point(0, 0)
        Me.dg.Name = "dg"
        Me.dg.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dg.RowHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.dg.RowHeadersWidth = 25
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.dg.RowsDefaultCellStyle = DataGridViewCellStyle14
        Me.dg.Size = New System.Drawing.Size(1028, 405)
        Me.dg.TabIndex = 0
        Me.dg.TabStop = false
        '
        'cmsFactory
        '
        Me.cmsFactory.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.cmsFactory.Name = "cmsFactory"
        Me.cmsFactory.Size = New System.Drawing.Size(61, 4)
        Me.cmsFactory.Tag = "FACTORY"
        '
        'cmsVehicle
        '
        Me.cmsVehicle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.cmsVehicle.Name = "cmsFactory"
        Me.cmsVehicle.Size = New System.Drawing.Size(61, 4)
        Me.cmsVehicle.Tag = "VEHICLE"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(49, 17)
        Me.ToolStripStatusLabel1.Text = "ALVERO PMS"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabel2.Text = "|"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'tt1
        '
        Me.tt1.IsBalloon = true
        Me.tt1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.tt1.ToolTipTitle = "PMS"
        '
        'pmsCalvotix
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1028, 508)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "pmsCalvotix"
        Me.Text = "Web Order Manipulation"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        Me.Panel10.ResumeLayout(false)
        Me.Panel10.PerformLayout
        Me.Panel7.ResumeLayout(false)
        Me.Panel7.PerformLayout
        Me.Panel4.ResumeLayout(false)
        Me.Panel4.PerformLayout
        Me.Panel2.ResumeLayout(false)
        Me.Panel8.ResumeLayout(false)
        Me.Panel8.PerformLayout
        CType(Me.PictureBox2,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel3.ResumeLayout(false)
        Me.pnlOrderInDetails.ResumeLayout(false)
        Me.pnlOrderInDetails.PerformLayout
        CType(Me.dg2,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel9.ResumeLayout(false)
        Me.Panel9.PerformLayout
        Me.pnlOrderEstimation.ResumeLayout(false)
        Me.pnlOrderEstimation.PerformLayout
        CType(Me.dg3,System.ComponentModel.ISupportInitialize).EndInit
        Me.pnlDetails.ResumeLayout(false)
        Me.pnlDetails.PerformLayout
        CType(Me.DG1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.dg,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents llRefresh As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents btnShow As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnReject As System.Windows.Forms.Button
    Friend WithEvents btnUpdateWebOrder As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tt1 As System.Windows.Forms.ToolTip
End Class
End Namespace

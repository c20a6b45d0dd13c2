Imports System.Data.OleDb

Namespace pmsCommonNet4
    ''' <summary>
    ''' Converts a day's ORDER IN orders into sale invoices (xmlUtility.pmsShowComfed with TP 1):
    ''' Show lists the orders of the date that still have quantity to release, and Convert hands
    ''' the ticked order numbers with the sale series and invoice date to
    ''' asClsConvertOrderToSale.asConvertOrderToSale_New_Normal. lblConnectionString is the main
    ''' database, lblConnectionString2 the second one the converter takes.
    ''' </summary>
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Public Class pmsFrmOderInToSale
        Inherits System.Windows.Forms.Form

        Friend WithEvents lblConnectionString As System.Windows.Forms.Label
        Friend WithEvents lblConnectionString2 As System.Windows.Forms.Label
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
        Friend WithEvents dtpInvDate As System.Windows.Forms.DateTimePicker
        Friend WithEvents txtSeries As System.Windows.Forms.TextBox
        Friend WithEvents btnShow As System.Windows.Forms.Button
        Friend WithEvents btnConvert As System.Windows.Forms.Button
        Friend WithEvents dg As System.Windows.Forms.DataGridView
        Friend WithEvents lblStatus As System.Windows.Forms.Label

        Private Sub InitializeComponent()
            Me.lblConnectionString = New System.Windows.Forms.Label()
            Me.lblConnectionString2 = New System.Windows.Forms.Label()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.dtpDate = New System.Windows.Forms.DateTimePicker()
            Me.dtpInvDate = New System.Windows.Forms.DateTimePicker()
            Me.txtSeries = New System.Windows.Forms.TextBox()
            Me.btnShow = New System.Windows.Forms.Button()
            Me.btnConvert = New System.Windows.Forms.Button()
            Me.dg = New System.Windows.Forms.DataGridView()
            Me.lblStatus = New System.Windows.Forms.Label()
            CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            Me.lblConnectionString.Visible = False
            Me.lblConnectionString2.Visible = False
            Me.Label1.Location = New System.Drawing.Point(8, 12)
            Me.Label1.Size = New System.Drawing.Size(70, 20)
            Me.Label1.Text = "Order Date"
            Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
            Me.dtpDate.CustomFormat = "dd/MM/yyyy"
            Me.dtpDate.Location = New System.Drawing.Point(80, 8)
            Me.dtpDate.Size = New System.Drawing.Size(100, 20)
            Me.Label2.Location = New System.Drawing.Point(190, 12)
            Me.Label2.Size = New System.Drawing.Size(80, 20)
            Me.Label2.Text = "Invoice Date"
            Me.dtpInvDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
            Me.dtpInvDate.CustomFormat = "dd/MM/yyyy"
            Me.dtpInvDate.Location = New System.Drawing.Point(272, 8)
            Me.dtpInvDate.Size = New System.Drawing.Size(100, 20)
            Me.Label3.Location = New System.Drawing.Point(382, 12)
            Me.Label3.Size = New System.Drawing.Size(70, 20)
            Me.Label3.Text = "Sale Series"
            Me.txtSeries.Location = New System.Drawing.Point(454, 8)
            Me.txtSeries.Size = New System.Drawing.Size(60, 20)
            Me.btnShow.Location = New System.Drawing.Point(524, 6)
            Me.btnShow.Size = New System.Drawing.Size(70, 24)
            Me.btnShow.Text = "&Show"
            Me.btnConvert.Location = New System.Drawing.Point(600, 6)
            Me.btnConvert.Size = New System.Drawing.Size(80, 24)
            Me.btnConvert.Text = "&Convert"
            Me.dg.Location = New System.Drawing.Point(8, 38)
            Me.dg.Size = New System.Drawing.Size(672, 300)
            Me.dg.AllowUserToAddRows = False
            Me.dg.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            Me.lblStatus.Location = New System.Drawing.Point(8, 344)
            Me.lblStatus.Size = New System.Drawing.Size(672, 20)
            Me.lblStatus.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
            Me.ClientSize = New System.Drawing.Size(688, 370)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblConnectionString, Me.lblConnectionString2, Me.Label1, Me.dtpDate, Me.Label2, Me.dtpInvDate, Me.Label3, Me.txtSeries, Me.btnShow, Me.btnConvert, Me.dg, Me.lblStatus})
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Order In To Sale"
            CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>The ORDER IN orders of the date with quantity still to release, ticked.</summary>
        Private Sub btnShow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShow.Click
            ' Only detail lines with quantity above releaseqty are summed. Lines of 10/4 and 5/5
            ' give a PendingQty of 6. Orders with nothing pending do not appear at all.
            Dim dt As New DataTable
            Using con As New OleDbConnection(lblConnectionString.Text)
                Dim da As New OleDbDataAdapter("SELECT orderin.sno AS OrderNo, party.pname AS Party, SUM(orderindetail.quantity - orderindetail.releaseqty) AS PendingQty FROM (orderin INNER JOIN orderindetail ON orderin.sno = orderindetail.sno) LEFT JOIN party ON orderin.pcode = party.pcode WHERE orderin.[date] = ? AND orderindetail.quantity > orderindetail.releaseqty GROUP BY orderin.sno, party.pname ORDER BY orderin.sno", con)
                ' Orders are matched on the date part of dtpDate.
                da.SelectCommand.Parameters.AddWithValue("@date", dtpDate.Value.Date)
                da.Fill(dt)
            End Using
            ' The tick column is added after the fill at position 0, so it shows first, and every
            ' row starts ticked.
            dt.Columns.Add("Convert", GetType(Boolean)).SetOrdinal(0)
            For Each r As DataRow In dt.Rows
                r("Convert") = True
            Next
            dg.DataSource = dt
            lblStatus.Text = dt.Rows.Count & " order(s)"
        End Sub

        Private Sub btnConvert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConvert.Click
            Dim dt As DataTable = TryCast(dg.DataSource, DataTable)
            If dt Is Nothing Then Exit Sub
            ' This commits a checkbox still being edited, so its value is in the DataTable before
            ' the ticks are read.
            dg.EndEdit()
            ' The ticked order numbers are joined with commas, e.g. "101,105".
            Dim orders As String = String.Join(",", (From r As DataRow In dt.Rows Where CBool(r("Convert")) Select CStr(r("OrderNo"))).ToArray())
            If orders = "" Then
                MsgBox("No order is ticked", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            Dim converter As New asClsConvertOrderToSale
            ' The converter gets two new connections, the main one and the second, plus both
            ' dates, the trimmed series and -1. Its returned text lists the invoices made, and
            ' empty text means none.
            Dim invoices As String = converter.asConvertOrderToSale_New_Normal(orders, New OleDbConnection(lblConnectionString.Text), dtpDate.Value.Date, dtpInvDate.Value.Date, txtSeries.Text.Trim, -1, New OleDbConnection(lblConnectionString2.Text))
            ' The list is reloaded so fully released orders drop out. The status is set afterwards
            ' because reloading overwrites lblStatus with the order count.
            btnShow_Click(sender, e)
            lblStatus.Text = If(invoices = "", "No invoice was made", "Invoices: " & invoices)
        End Sub
    End Class
End Namespace

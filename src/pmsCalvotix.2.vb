' Loads one day's web orders, chosen in dtPick, and builds an order-planning grid from them.
' asPrepairForm fills the form's tables through one shared OleDb connection and lays out one row
' per ordered product. Each party gets a quantity column followed by a FACTORY and a VEHICLE
' column. Right-clicking a FACTORY or VEHICLE cell opens a context menu built from those in-memory
' tables, and the chosen item's text and key are written into that cell's Value and Tag. The
' factory key stored in a FACTORY cell narrows the vehicle list for the VEHICLE cell beside it, so
' a factory is picked first. The connection string comes in through lblConnectionString, and Load
' copies it into asConStr, which asPrepairForm needs.
Imports System.Data.OleDb
Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection shared by asPrepairForm and asCheckOrderInStatus. asPrepairForm replaces it,
    ''' opens it, and at the end closes it and sets it to Nothing, so asCheckOrderInStatus can query
    ''' only while called from inside that method.
    ''' </summary>
    Dim asCon As New OleDbConnection
    ''' <summary>
    ''' Last mouse-down position in dg's client coordinates, set by dg_MouseDown and used to place
    ''' the context menus at the pointer.
    ''' </summary>
    Dim MouseX, MouseY As Integer

    Friend WithEvents cmsFactory As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsVehicle As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' Public so the opener can put the connection string in Text before the form loads; Load moves
    ''' it into asConStr and blanks the label.
    ''' </summary>
    Public WithEvents lblConnectionString As System.Windows.Forms.Label
    ''' <summary>
    ''' Status text; asCheckOrderInStatus appends to it on a new line when it already holds a
    ''' message.
    ''' </summary>
    Friend WithEvents lblMsg As System.Windows.Forms.Label

#Region "PREPAIR FORM/REPORT"
    ''' <summary>
    ''' Reloads every table for the picked date and rebuilds dg from nothing. Each call replaces the
    ''' tables and columns, so running it again gives a fresh grid rather than adding to the old
    ''' one.
    ''' </summary>
    Private Sub asPrepairForm()
        ' Any failing query or grid step is skipped and the remaining steps still run, so a failed
        ' load can leave some tables or columns empty instead of raising an error.
        On Error Resume Next
        Dim strs As String = ""
        ' Enabled again on each load; asCheckOrderInStatus turns it off when an Order In exists
        ' for the date.
        btnMakeOrder.Enabled = True
        Dim ad As New OleDbDataAdapter
        asCon = New OleDbConnection

        asCon.ConnectionString = asConStr
        asCon.Open()
        'get weborder as on date
        strs = "Select * from weborder where fordate=?"
        ad = New OleDbDataAdapter(strs, asCon)
        ' Only the date part is passed, so the picker's time of day plays no part in matching
        ' fordate.
        ad.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = dtPick.Value.Date
        ' The old table is replaced by a new one before filling, so rows from an earlier date
        ' never mix with the new ones.
        dtWBOrder.Dispose()
        dtWBOrder.Clear()
        dtWBOrder = New DataTable
        ad.Fill(dtWBOrder)
        ad.Dispose()

        'get webODer Detail as on date
        strs = "Select weborder.pcode,weborder.fordate,weborderdetail.* from weborderdetail inner join weborder on weborderdetail.custordid=weborder.custordid " _
        & " where weborder.fordate=?"
        ad = New OleDbDataAdapter(strs, asCon)
        ad.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = dtPick.Value.Date
        dtWBOrderDetail.Dispose()
        dtWBOrderDetail.Clear()
        dtWBOrderDetail = New DataTable
        ad.Fill(dtWBOrderDetail)
        ad.Dispose()
        'get weborder as on date
        dtParty.Dispose()
        dtParty.Clear()
        ' One row per party with an order that day, sorted by name. Its row count fixes the number
        ' of column triplets, and its order is the left-to-right party order in the grid.
        strs = "SELECT distinct party.pcode, party.pname,party.printname, party.billingon  FROM weborder INNER JOIN party ON weborder.pcode = party.pcode where weborder.fordate=? order by party.pname"
        ad = New OleDbDataAdapter(strs, asCon)
        ad.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = dtPick.Value.Date
        ad.Fill(dtParty)
        ad.Dispose()
        lblTotalParty.Text = "Total Parties: " & dtParty.Rows.Count
        dtP.Dispose()
        dtP.Clear()
        ' These master tables are loaded whole, not by date; the menus and the factory lookup
        ' filter them in memory later.
        strs = "Select * from PRODUCT order by pname"
        ad = New OleDbDataAdapter(strs, asCon)
        ad.Fill(dtP)
        ad.Dispose()

        dtPRate.Dispose()
        dtPRate.Clear()
        'Load productDetailwise factory rate
        strs = "Select * from PartyDetailRate"
        ad = New OleDbDataAdapter(strs, asCon)
        ad.Fill(dtPRate)
        ad.Dispose()

        dtF.Clear()
        strs = "Select * from factoryMaster"
        ad = New OleDbDataAdapter(strs, asCon)
        ad.Fill(dtF)
        ad.Dispose()

        dtFV.Clear()
        strs = "Select * from factoryvehicledetail "
        ad = New OleDbDataAdapter(strs, asCon)
        ad.Fill(dtFV)
        ad.Dispose()

        dtFP.Clear()
        strs = "Select * from FactoryProductDetails"
        ad = New OleDbDataAdapter(strs, asCon)
        ad.Fill(dtFP)
        ad.Dispose()

        dtV.Clear()
        strs = "Select * from vehiclemaster"
        ad = New OleDbDataAdapter(strs, asCon)
        ad.Fill(dtV)
        ad.Dispose()

        dtVParty.Clear()
        strs = "Select * from VehiclePartyDetails"
        ad = New OleDbDataAdapter(strs, asCon)
        ad.Fill(dtVParty)
        ad.Dispose()

        Dim dtProduct As New DataTable
        Dim dc As New DataGridViewColumn
        Dim ar() As String
        'remove prev columns
        For i As Integer = dg.Columns.Count - 1 To 2 Step -1
            dg.Columns.RemoveAt(i)
        Next
        dg.Rows.Clear()
        ' Three leading columns plus one triplet per party. Triplets start at index 3: quantity at
        ' 3+3k, FACTORY at 4+3k, VEHICLE at 5+3k. With 2 parties, 3 + 2*3 = 9 columns, and the
        ' second party's quantity column is 6.
        dg.ColumnCount = 3 + (dtParty.Rows.Count * 3)
        ' ar(0) carries the running grand total of all product rows.
        ReDim ar(dtParty.Rows.Count)
        dg.Columns(0).HeaderText = "PRODUCT NAME"
        dg.Columns(1).HeaderText = "CODE"
        dg.Columns(2).HeaderText = "PROD GROUP"
        dg.Columns(3).HeaderText = "TOTAL"
        dg.Columns(0).ReadOnly = True
        dg.Columns(1).ReadOnly = True
        dg.Columns(2).ReadOnly = True
        dg.Columns(3).ReadOnly = True
        dg.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        Dim cnt As Integer = 3
        ' Starts at 1 so the first party's triplet is shaded Linen. It flips after every triplet,
        ' so parties 1, 3, 5 are shaded and 2, 4 keep the default color.
        Dim lastIsShowed As Integer = 1
        For i As Integer = 0 To dtParty.Rows.Count - 1
            Dim colHeader As String = ""
            Dim useprintname As Integer = 0
            ' With cbPartyFullName unchecked, the header uses the print name when it is present
            ' and not blank, and the party name otherwise. When the box is checked, the party name
            ' is always used.
            If cbPartyFullName.Checked = False Then
                If IsDBNull(dtParty.Rows(i).Item("printname")) Then
                    colHeader = dtParty.Rows(i).Item("PNAME")
                Else
                    If dtParty.Rows(i).Item("printname").ToString.Trim = "" Then
                        colHeader = dtParty.Rows(i).Item("PNAME")
                    Else
                        useprintname = 1
                        colHeader = dtParty.Rows(i).Item("printname")
                    End If

                End If
            Else
                colHeader = dtParty.Rows(i).Item("PNAME")
            End If
            dg.Columns(cnt).HeaderText = colHeader
            ' The quantity column's Name is the party code; the fill loop and the totals row read
            ' it back with Val to match order rows to columns.
            dg.Columns(cnt).Name = dtParty.Rows(i).Item("PCODE")
            Dim newFont As New Font("Arial", 9, FontStyle.Bold)
            dg.Columns(cnt).HeaderCell.Style.Font = newFont
            dg.Columns(cnt).HeaderCell.Style.ForeColor = Color.Blue
            dg.Columns(cnt).HeaderCell.Style.WrapMode = DataGridViewTriState.True
            dg.Columns(cnt).Width = 60
            dg.Columns(cnt).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Dim newColor As New Color
            newColor = Color.Linen
            If lastIsShowed = 0 Then
            Else
                dg.Columns(cnt).HeaderCell.Style.BackColor = newColor
                dg.Columns(cnt).DefaultCellStyle.BackColor = newColor
            End If
            cnt = cnt + 1
            dg.Columns(cnt).HeaderText = "FACTORY"
            ' FACTORY and VEHICLE column names are built from their own index, so they stay
            ' distinct across parties. Other code finds these columns by HeaderText and by their
            ' position after the quantity column.
            dg.Columns(cnt).Name = cnt.ToString & "_FACTORY"
            dg.Columns(cnt).ReadOnly = True
            If lastIsShowed = 0 Then
            Else
                dg.Columns(cnt).HeaderCell.Style.BackColor = newColor
                dg.Columns(cnt).DefaultCellStyle.BackColor = newColor
            End If
            cnt = cnt + 1
            dg.Columns(cnt).HeaderText = "VEHICLE"
            dg.Columns(cnt).Name = cnt.ToString & "_VEHICLE"
            dg.Columns(cnt).ReadOnly = True
            If lastIsShowed = 0 Then
            Else
                dg.Columns(cnt).HeaderCell.Style.BackColor = newColor
                dg.Columns(cnt).DefaultCellStyle.BackColor = newColor
            End If
            If lastIsShowed = 0 Then
                lastIsShowed = 1
            Else
                lastIsShowed = 0
            End If

            cnt = cnt + 1
        Next


        dg.Columns(0).Width = 200
        dg.Columns(1).Width = 75
        dg.Columns(2).Width = 100
        dg.Columns(3).Width = 75

        'get distinct product with party if order found
        Dim dtTemp As New DataTable
        ' Distinct products ordered for the date, sorted by name; this sets the grid's row order
        ' and the product count shown.
        strs = "SELECT DISTINCT product.pno1, product.pname, product.productprintname,product.groupname  FROM (weborder INNER JOIN weborderdetail ON weborder.custordid = weborderdetail.custordid) " _
      & " INNER JOIN product ON weborderdetail.pno1 = product.pno1  where weborder.fordate =? ORDER BY product.pname"
        ad = New OleDbDataAdapter(strs, asCon)
        ad.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = dtPick.Value.Date
        ad.Fill(dtTemp)

        lblTotalProducts.Text = "Total Products: " & dtTemp.Rows.Count
        '''''''''''''''''''''''''''''''get with sub factory'''''''''''''''''''''''''''''
        strs = "SELECT product.pno1, product.pname,product.productprintname, Sum(weborderdetail.qty) AS totQty, party.pcode, party.pname AS PartyName,party.printname, weborder.sno, product.groupname FROM ((weborder INNER JOIN weborderdetail ON weborder.custordid = weborderdetail.custordid) INNER JOIN product ON weborderdetail.pno1 = product.pno1)  LEFT JOIN party ON weborder.pcode = party.pcode " _
        & " WHERE(((weborder.pcode) > 0) And ((weborder.fordate) = ?))  GROUP BY product.pno1, product.pname, party.pcode, party.pname, weborder.sno,party.printname,product.productprintname, product.groupname  ORDER BY product.pname, party.pname"
        ' dtQty has one row per product, party and weborder.sno with the summed quantity. A party
        ' with two orders for the same product therefore gives two rows, which the fill loop adds
        ' together.
        Dim dtQty As New DataTable
        ad = New OleDbDataAdapter(strs, asCon)
        ad.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = dtPick.Value.Date
        ad.Fill(dtQty)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'now fill in the grid data row wise
        Dim previousRowProduct As String = ""
        Dim pNo As Integer = 0
        ' Each product's rows are picked out by setting RowFilter on dtQty's DefaultView. That
        ' same view is refiltered for every product and again in the totals loop, so each filter
        ' replaces the last.
        For ig As Integer = 0 To dtTemp.Rows.Count - 1
            pNo = 0
            pNo = dtTemp.Rows(ig).Item("pno1")
            Dim dv As New DataView
            dv.RowFilter = ""
            dv = dtQty.DefaultView
            dv.RowFilter = "PNO1=" & pNo.ToString
            Dim curRow As Integer = 0
            If dv.Count > 0 Then
                ' A new grid row is started when nothing has been written yet or when this
                ' product's pname differs from previousRowProduct.
                If previousRowProduct = "" Or previousRowProduct <> dv.Item(0).Item("pname") Then
                    dg.Rows.Add()
                    curRow = dg.Rows.Count - 1
                    ' With cbProductFullName unchecked, the display name is the first 100
                    ' characters of the print name when it has more than two characters, otherwise
                    ' pname. For example, a print name "AB" falls back to pname.
                    If cbProductFullName.Checked = False Then
                        Dim tempStr As String = ""
                        If Not IsDBNull(dv.Item(0).Item("productprintname")) Then
                            tempStr = Mid(dv.Item(0).Item("productprintname").ToString, 1, 100)
                        End If
                        If tempStr.Length <= 2 Or tempStr = "" Then
                            previousRowProduct = dv.Item(0).Item("pname")
                        Else
                            previousRowProduct = tempStr
                        End If
                    Else
                        previousRowProduct = dv.Item(0).Item("pname")
                    End If

                    Dim grpstr As String = ""
                    If Not IsDBNull(dv.Item(0).Item("groupname")) Then
                        grpstr = dv.Item(0).Item("groupname")
                    Else
                        grpstr = ""
                    End If
                    dg.Rows(curRow).Cells(0).Value = previousRowProduct
                    dg.Rows(curRow).Cells(1).Value = pNo
                    dg.Rows(curRow).Cells(2).Value = grpstr
                    ' The total starts as "0" and is replaced only when the product's summed
                    ' quantity is above zero.
                    dg.Rows(curRow).Cells(3).Value = "0"
                End If
                Dim totalRow As Double = 0
                'active row

                For ihh As Integer = 0 To dv.Count - 1
                    ' Steps by 3 so that only each party's quantity column (3, 6, 9, ...) is
                    ' compared.
                    For ic As Integer = 3 To dg.Columns.Count - 1 Step 3
                        'now find that party exist in this row
                        If Not dg.Columns.Item(ic).HeaderText.Contains("VEHICLE") Or Not dg.Columns.Item(ic).HeaderText.Contains("FACTORY") Then
                            'filter selective columns
                            Dim pCodeRecord As Integer = 0
                            Dim pCodeCol As Integer = 0
                            ' Val turns the party code and the column name into numbers, so a null
                            ' or non-numeric value becomes 0.
                            pCodeRecord = Val(dv.Item(ihh).Item("pcode"))
                            pCodeCol = Val(dg.Columns(ic).Name)
                            'compara col
                            If pCodeRecord = pCodeCol Then
                                ' On a match, the quantity is added to the row total and to the
                                ' cell, where Val("" & value) counts an empty cell as 0. For
                                ' example, orders of 5 and 3 from one party leave 8 in its column.
                                ' The FACTORY column at ic + 1 of this row is then passed to
                                ' asGetFacotryAccordingToProduct with the product and party codes.
                                totalRow = totalRow + dv.Item(ihh).Item("totQty")
                                'if match show data
                                dg.Rows(curRow).Cells(ic).Value = Val("" & dg.Rows(curRow).Cells(ic).Value) + dv.Item(ihh).Item("totQty")
                                '=========================================================================
                                'fill the factory and vehicle
                                '=========================================================================
                                asGetFacotryAccordingToProduct(pNo, pCodeCol, ic + 1, curRow)
                                '=========================================================================
                            End If
                        End If
                    Next
                Next
                ' Only a positive total overwrites the cell and feeds the grand total in ar(0).
                If totalRow > 0 Then
                    dg.Rows(curRow).Cells(3).Value = totalRow.ToString
                    'for all total
                    ar(0) = Val(ar(0)) + totalRow
                End If
            End If
        Next
        '=========================GRID PARTY TOTALS============================
        If dg.Rows.Count > 0 Then
            ' Two rows are added: the first stays blank as a spacer and the last becomes the TOTAL
            ' row. dg_CellMouseClick skips the last two rows, so neither opens a menu.
            dg.Rows.Add()
            dg.Rows.Add()
            Dim lastRowOfGrid As Integer = 0
            lastRowOfGrid = dg.Rows.Count - 1
            dg.Rows(lastRowOfGrid).Cells(0).Value = "TOTAL"
            dg.Rows(lastRowOfGrid).Cells(3).Value = ar(0)
            For icol As Integer = 3 To dg.ColumnCount - 1 Step 3
                ' Each party's column total is recomputed from dtQty with Compute over the rows
                ' for that pcode, rather than by adding up grid cells.
                Dim iCodeCol As Integer = Val(dg.Columns(icol).Name)
                Dim dv As New DataView
                dv.RowFilter = ""
                dv = dtQty.DefaultView
                dv.RowFilter = "pcode=" & CStr(iCodeCol)
                If dv.Count > 0 Then
                    Dim totalSum As Double = 0
                    totalSum = dv.ToTable.Compute("sum(totQty) ", "pcode=" & CStr(iCodeCol))
                    dg.Rows(lastRowOfGrid).Cells(icol).Value = totalSum.ToString
                End If
            Next
            ' Freezing column 3 keeps columns 0 to 3 in place while the party columns scroll
            ' sideways.
            dg.Columns(3).Frozen = True
            ' Runs before the connection is closed below, since it queries through asCon; it is
            ' reached only when the grid has rows.
            asCheckOrderInStatus()
        End If

        strs = Nothing
        ad = Nothing
        ' The connection is closed and dropped here; the menu and cell handlers afterwards work
        ' only on the in-memory tables.
        asCon.Close()
        asCon = Nothing
        dtProduct = Nothing
        dc = Nothing
        cnt = 0
        lastIsShowed = 0
        dtTemp = Nothing
        dtQty = Nothing
        previousRowProduct = Nothing
    End Sub
    ''' <summary>
    ''' Looks for Order In rows on the picked date through the still-open asCon. When any exist, the
    ''' Make Order button is disabled and a note is added to lblMsg.
    ''' </summary>
    Private Sub asCheckOrderInStatus()
        Dim strs As String
        Dim ad As New OleDbDataAdapter
        strs = "Select * from orderin where [date]=?"
        Dim dtOrd As New DataTable
        ad = New OleDbDataAdapter(strs, asCon)
        ad.SelectCommand.Parameters.Add("?", OleDbType.Date).Value = dtPick.Value.Date
        ad.Fill(dtOrd)
        If dtOrd.Rows.Count > 0 Then
            btnMakeOrder.Enabled = False
            If lblMsg.Text <> "" Then
                lblMsg.Text = lblMsg.Text & vbCrLf & "This order has converted to Order In."
            Else
                lblMsg.Text = "This order has converted to Order In."
            End If

        End If
        strs = Nothing
        ad = Nothing
        dtOrd = Nothing

    End Sub
#End Region

    ''' <summary>
    ''' A right-click on a FACTORY or VEHICLE cell makes it the current cell and pops up the
    ''' matching menu. The ItemClicked handlers write to dg.CurrentCell, so selecting the cell first
    ''' is what routes the choice to it.
    ''' </summary>
    Private Sub dg_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dg.CellMouseClick
        On Error Resume Next
        Dim emptyRowsToIgnore As Integer = 0
        ' With cbOrdType checked, clicks on the first row are ignored.
        If cbOrdType.Checked = True Then
            emptyRowsToIgnore = 1
        End If
        If e.RowIndex < emptyRowsToIgnore Then Exit Sub
        '================================================
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Columns 0 to 3 and the last two rows, the spacer and TOTAL, are excluded.
            If e.ColumnIndex > 3 And e.RowIndex < dg.Rows.Count - 2 Then
                dg.ClearSelection()
                dg.CurrentCell = dg.Item(e.ColumnIndex, e.RowIndex)
                dg.Item(e.ColumnIndex, e.RowIndex).Selected = True
                If dg.Columns(e.ColumnIndex).HeaderText = "VEHICLE" Then
                    asGetVehicleList()
                    ' MouseX and MouseY come from dg_MouseDown, which fires before the click
                    ' event, so the menu opens at the pointer.
                    cmsVehicle.Show(dg, New Point(MouseX, MouseY))
                ElseIf dg.Columns(e.ColumnIndex).HeaderText = "FACTORY" Then
                    asGetFatoryList()
                    cmsFactory.Show(dg, New Point(MouseX, MouseY))
                End If
            End If
        End If
        emptyRowsToIgnore = 0
    End Sub
    ''' <summary>
    ''' Closes the shared connection if a load left it open; after a completed load asCon is
    ''' Nothing, which the check allows for.
    ''' </summary>
    Private Sub pmsCalvotix_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        If Not asCon Is Nothing Then
            If asCon.State <> ConnectionState.Closed Then
                asCon.Close()
            End If
        End If


        MouseX = Nothing
        MouseY = Nothing

        GC.Collect()
    End Sub
    Private Sub pmsCalvotix_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strs As String = ""
        ' asConStr must be set before asPrepairForm runs; clearing the label keeps the connection
        ' string off the screen.
        asConStr = lblConnectionString.Text
        lblConnectionString.Text = ""

        Panel9.Visible = False
        asCheckFactoryChecking(1)
        strs = Nothing
    End Sub

    ''' <summary>
    ''' Builds cmsVehicle for the current VEHICLE cell. The factory code is read from the Tag of the
    ''' cell to its left, which is the FACTORY column of the same party triplet and holds the SNO
    ''' chosen in cmsFactory.
    ''' </summary>
    Private Sub asGetVehicleList()
        On Error Resume Next
        cmsVehicle.Items.Clear()
        Dim cellSelected As Integer = dg.CurrentCell.ColumnIndex
        Dim rowseleted As Integer = dg.CurrentCell.RowIndex
        Dim factorySno As Integer = 0
        ' Val turns a missing or empty Tag into 0. For example, a FACTORY cell tagged 7 gives
        ' factorySno 7 and the filter sno=7.
        factorySno = Val(dg.Rows(rowseleted).Cells(cellSelected - 1).Tag)
        Dim dv As New DataView
        dv.RowFilter = ""
        dv = dtFV.DefaultView
        dv.RowFilter = "sno=" & factorySno.ToString
        Dim dtVShow As New DataTable
        ' If the factory has linked vehicles, only those are listed; otherwise every vehicle in
        ' dtV is. After CLEAR FACTORY the Tag is "0", and sno=0 matches no rows unless dtFV has an
        ' sno of 0, so all vehicles show.
        If dv.Count > 0 Then
            dtVShow.Clear()
            dtVShow = dv.ToTable
        Else
            dtVShow = dtV
        End If

        For ic As Integer = 0 To dtVShow.Rows.Count - 1
            Dim tsmi As New ToolStripMenuItem
            ' The CLEAR VEHICLE entry, tagged "0", and a separator are added once before the first
            ' vehicle, so an empty list gets no entries at all.
            If ic = 0 Then
                tsmi.Text = "CLEAR VEHICLE"
                tsmi.Tag = "0"
                cmsVehicle.Items.Add(tsmi)
                cmsVehicle.Cursor = Cursors.Hand
                Dim tsp As New ToolStripSeparator
                cmsVehicle.Items.Add(tsp)
            End If
            tsmi = New ToolStripMenuItem
            tsmi.Text = dtVShow.Rows(ic).Item("vehiclename")
            tsmi.Tag = dtVShow.Rows(ic).Item("vehicleno")
            tsmi.Name = "MNUVEH_" & dtVShow.Rows(ic).Item("vehicleno")
            tsmi.Image = My.Resources.vehicle
            ' Items.Find by the MNUVEH_ name skips a vehicle number already in the menu, so
            ' duplicate links give a single entry.
            Dim t As ToolStripItem() = cmsVehicle.Items.Find("MNUVEH_" & dtVShow.Rows(ic).Item("vehicleno").ToString, True)
            If t.Length = 0 Then
                cmsVehicle.Items.Add(tsmi)
                cmsVehicle.Cursor = Cursors.Hand
            End If
        Next

        ' When the list was narrowed to one factory, a View All Vehicle submenu offers every
        ' vehicle. Each item's name includes the row index, so the Find check does not drop
        ' entries whose vehicle number repeats.
        If dtVShow.Rows.Count <> dtV.Rows.Count Then
            Dim tsmiVAll As New ToolStripMenuItem
            tsmiVAll.Text = "View All Vehicle"
            tsmiVAll.Name = "tsmiAll"
            Dim tsmi As New ToolStripMenuItem
            For ic As Integer = 0 To dtV.Rows.Count - 1
                tsmi = New ToolStripMenuItem
                tsmi.Text = dtV.Rows(ic).Item("vehiclename")
                tsmi.Tag = dtV.Rows(ic).Item("vehicleno")
                tsmi.Name = "MNUVEH_" & ic.ToString & "_" & dtV.Rows(ic).Item("vehicleno")
                tsmi.Image = My.Resources.vehicle
                Dim t As ToolStripItem() = cmsVehicle.Items.Find("MNUVEH_" & ic.ToString & "_" & dtV.Rows(ic).Item("vehicleno").ToString, True)
                ' Submenu items are wired to mnuClick directly because cmsVehicle.ItemClicked
                ' reports clicks on its own top-level items. RemoveHandler first keeps the handler
                ' from being attached twice.
                RemoveHandler tsmi.Click, AddressOf mnuClick
                AddHandler tsmi.Click, AddressOf mnuClick
                If t.Length = 0 Then
                    tsmiVAll.DropDownItems.Add(tsmi)
                    cmsVehicle.Cursor = Cursors.Hand
                End If
            Next
            cmsVehicle.Items.Add(tsmiVAll)
        End If


        If Not asCon Is Nothing Then
            If asCon.State = ConnectionState.Closed Then
                asCon.Close()
            End If
        End If


        cellSelected = 0
        rowseleted = 0
        factorySno = 0
        dv = Nothing
        dtVShow = Nothing
    End Sub
    ''' <summary>
    ''' Lists every factory in dtF, with SNAME as text and SNO as Tag, after a CLEAR FACTORY entry
    ''' tagged "0"; an empty dtF leaves the menu empty. The Tag picked here is what asGetVehicleList
    ''' later reads to narrow the vehicles.
    ''' </summary>
    Private Sub asGetFatoryList()
        On Error Resume Next
        cmsFactory.Items.Clear()
        For ic As Integer = 0 To dtF.Rows.Count - 1
            Dim tsmi As New ToolStripMenuItem
            If ic = 0 Then
                tsmi.Text = "CLEAR FACTORY"
                tsmi.Tag = "0"
                cmsFactory.Items.Add(tsmi)
                cmsFactory.Cursor = Cursors.Hand
                Dim tsp As New ToolStripSeparator
                cmsFactory.Items.Add(tsp)
            End If
            tsmi = New ToolStripMenuItem
            tsmi.Text = dtF.Rows(ic).Item("SNAME")
            tsmi.Tag = dtF.Rows(ic).Item("SNO")
            tsmi.Image = My.Resources.location
            cmsFactory.Items.Add(tsmi)
            cmsFactory.Cursor = Cursors.Hand
        Next
    End Sub
    ''' <summary>
    ''' Writes the clicked item's text and key into the current cell when it is a VEHICLE column,
    ''' using the same Wheat color the other handlers use to mark cells set by the user.
    ''' </summary>
    Private Sub MNUItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Dim cellSelected As Integer = dg.CurrentCell.ColumnIndex
        Dim rowseleted As Integer = dg.CurrentCell.RowIndex
        If dg.Columns(cellSelected).HeaderText = "VEHICLE" Then
            dg.Item(cellSelected, rowseleted).Value = e.ClickedItem.Text
            dg.Item(cellSelected, rowseleted).Tag = e.ClickedItem.Tag
            dg.Item(cellSelected, rowseleted).Style.BackColor = Color.Wheat
        End If
        cellSelected = 0
        rowseleted = 0
    End Sub
    ''' <summary>
    ''' Handles the View All Vehicle submenu items. sender is read late-bound for Text and Tag,
    ''' which a ToolStripMenuItem provides, and the result goes into the current VEHICLE cell.
    ''' </summary>
    Private Sub mnuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cellSelected As Integer = dg.CurrentCell.ColumnIndex
        Dim rowseleted As Integer = dg.CurrentCell.RowIndex
        If dg.Columns(cellSelected).HeaderText = "VEHICLE" Then
            dg.Item(cellSelected, rowseleted).Value = sender.TEXT
            dg.Item(cellSelected, rowseleted).Tag = sender.Tag
            dg.Item(cellSelected, rowseleted).Style.BackColor = Color.Wheat
        End If
        cellSelected = 0
        rowseleted = 0
    End Sub

    ''' <summary>
    ''' CLEAR VEHICLE empties the cell and stores Tag "0". The View All Vehicle parent only opens
    ''' its submenu and changes nothing. Any other item stores the vehicle name as Value and the
    ''' vehicle number as Tag.
    ''' </summary>
    Private Sub cmsVehicle_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cmsVehicle.ItemClicked
        On Error Resume Next
        Dim cellSelected As Integer = dg.CurrentCell.ColumnIndex
        Dim rowseleted As Integer = dg.CurrentCell.RowIndex
        If dg.Columns(cellSelected).HeaderText = "VEHICLE" Then
            If e.ClickedItem.Text = "CLEAR VEHICLE" Then
                dg.Item(cellSelected, rowseleted).Value = ""
                dg.Item(cellSelected, rowseleted).Tag = e.ClickedItem.Tag
                dg.Item(cellSelected, rowseleted).Style.BackColor = Color.Wheat
            Else
                If e.ClickedItem.Name = "tsmiAll" Then
                Else
                    dg.Item(cellSelected, rowseleted).Value = e.ClickedItem.Text
                    dg.Item(cellSelected, rowseleted).Tag = e.ClickedItem.Tag
                    dg.Item(cellSelected, rowseleted).Style.BackColor = Color.Wheat
                End If
            End If

        End If
        cellSelected = 0
        rowseleted = 0
    End Sub

    Private Sub dg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dg.MouseDown
        On Error Resume Next
        MouseX = e.X
        MouseY = e.Y
    End Sub

    ''' <summary>
    ''' Follows the same pattern for FACTORY cells. CLEAR FACTORY blanks the text and stores Tag
    ''' "0"; any other item stores the factory name and SNO, which the neighbouring VEHICLE cell's
    ''' menu depends on.
    ''' </summary>
    Private Sub cmsFactory_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cmsFactory.ItemClicked
        On Error Resume Next
        Dim cellSelected As Integer = dg.CurrentCell.ColumnIndex
        Dim rowseleted As Integer = dg.CurrentCell.RowIndex
        If dg.Columns(cellSelected).HeaderText = "FACTORY" Then
            If e.ClickedItem.Text = "CLEAR FACTORY" Then
                dg.Item(cellSelected, rowseleted).Value = ""
                dg.Item(cellSelected, rowseleted).Tag = e.ClickedItem.Tag
                dg.Item(cellSelected, rowseleted).Style.BackColor = Color.Wheat
            Else
                dg.Item(cellSelected, rowseleted).Value = e.ClickedItem.Text
                dg.Item(cellSelected, rowseleted).Tag = e.ClickedItem.Tag
                dg.Item(cellSelected, rowseleted).Style.BackColor = Color.Wheat
            End If

        End If
        cellSelected = 0
        rowseleted = 0
    End Sub

    ''' <summary>
    ''' Attaches key filtering to the grid's text editor for columns past 3. DataGridView reuses its
    ''' editing TextBox between edits, so each handler is removed before it is added to keep a
    ''' single subscription. A non-TextBox editor makes the cast fail, and that step is skipped.
    ''' </summary>
    Private Sub dg_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dg.EditingControlShowing
        On Error Resume Next
        Dim tb As TextBox = CType(e.Control, TextBox)
        Dim colSelected As Integer = dg.CurrentCell.ColumnIndex
        If colSelected > 3 Then
            If dg.Columns(colSelected).HeaderText <> "FACTORY" Or dg.Columns(colSelected).HeaderText <> "VEHICLE" Then
                'assign keypress event
                RemoveHandler tb.KeyPress, AddressOf Me.txtEditCell_KeyPress
                AddHandler tb.KeyPress, New KeyPressEventHandler(AddressOf txtEditCell_KeyPress)
                RemoveHandler tb.PreviewKeyDown, AddressOf Me.txtBox_PreviewKeyDown
                AddHandler tb.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf txtBox_PreviewKeyDown)
            Else
            End If
        End If
        tb = Nothing
        colSelected = 0
    End Sub
    ''' <summary>
    ''' On Enter, writes the editor's text to the current cell, hides the editor and marks the cell
    ''' Wheat, as the menu choices do.
    ''' </summary>
    Private Sub txtEditCell_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            dg.CurrentCell.Value = dg.EditingControl.Text
            dg.EditingControl.Visible = False
            dg.CurrentCell.Style.BackColor = Color.Wheat
        End If
    End Sub
    ''' <summary>
    ''' Backspace (code 8) always passes so input can be corrected. Any other key goes to
    ''' pmsCheckDoubleValue, and when that returns False, Handled = True keeps the character out of
    ''' the cell.
    ''' </summary>
    Private Sub txtEditCell_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        On Error Resume Next
        Dim asKeyAsc As Integer
        asKeyAsc = Asc(e.KeyChar)
        'if key is back space then exit
        If Asc(e.KeyChar) = 8 Then
        Else
            If pmsCheckDoubleValue(Sender, e) = False Then
                e.Handled = True
            End If
        End If
        asKeyAsc = 0
    End Sub
End Class
End Namespace

' Lays out a product-by-party grid of pending web orders for the date chosen in dtPick, read
' through OLE DB. asPrepairForm_PartyWebOrderWise loads the day's unconverted orders, plus
' product, rate, factory and vehicle lookup tables, into form-level DataTables. It then rebuilds
' dg as three fixed columns followed by a quantity/FACTORY/VEHICLE triplet for each party order,
' fills one row per ordered product and appends a TOTAL row. asAddCheckBox writes into row 0 and
' into each triplet, so it needs that layout to already exist. Both methods find party columns by
' position in steps of three.
Imports System.Data.OleDb

Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid also holds the order keys: each party quantity column carries them in its Name, so
    ''' the fill and total loops parse Name rather than header text.
    ''' </summary>
    Friend WithEvents dg As System.Windows.Forms.DataGridView
    Friend WithEvents dtPick As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnMakeOrder As System.Windows.Forms.Button
    Friend WithEvents cbPartyFullName As System.Windows.Forms.CheckBox
    Friend WithEvents cbProductFullName As System.Windows.Forms.CheckBox
    Friend WithEvents cbMode As System.Windows.Forms.CheckBox
    Friend WithEvents lblTotalParty As System.Windows.Forms.Label
    Friend WithEvents lblTotalProducts As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents lblMsgDetails As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cbShowProductInformation As System.Windows.Forms.CheckBox
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents cbCheckFactoryVahicle As System.Windows.Forms.CheckBox
    Friend WithEvents cbOrdType As System.Windows.Forms.CheckBox
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn

    ''' <summary>
    ''' These lookup tables are refilled on every rebuild and kept at form level, so they stay
    ''' available after the connection is disposed. dtF, dtFV, dtFP, dtV and dtVParty are cleared
    ''' and refilled in place rather than recreated.
    ''' </summary>
    Dim dtF, dtFV, dtFP, dtV, dtVParty, dtP, dtPRate As New DataTable
    Dim asConStr As String
    ''' <summary>
    ''' dtWBOrder and dtWBOrderDetail are replaced by new instances on each load, while dtParty is
    ''' cleared and refilled in place.
    ''' </summary>
    Dim dtWBOrder, dtWBOrderDetail, dtParty As New DataTable

    ''' <summary>
    ''' Turns row 0 into a selection row: column 0 gets a master checkbox and each party quantity
    ''' column gets its own, all starting checked. dg must already have row 0 and the 3 + 3n column
    ''' layout, otherwise the asI + 1 and asI + 2 lookups run past the last column.
    ''' </summary>
    Private Sub asAddCheckBox()
        Dim checkbox As New DataGridViewCheckBoxCell()
        checkbox.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        checkbox.Value = True
        checkbox.Style.BackColor = Color.White
        checkbox.ToolTipText = "Check True To Check All Orders And Check False To Un-Check All Orders."
        ' Assigning a new cell object makes only this cell a checkbox, while the column keeps its
        ' text type.
        dg.Item(0, 0) = checkbox
        Dim als As Integer = 0
        ' Step 3 lands on each party's quantity column; with two parties the loop visits 3 and 6
        ' and whitens 4, 5, 7 and 8.
        For asI = 3 To dg.ColumnCount - 1 Step 3
            Dim checkboxS As New DataGridViewCheckBoxCell()
            checkboxS.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            checkboxS.Value = True
            checkboxS.Style.BackColor = Color.White
            checkboxS.ToolTipText = "Check True To Include Current Order And Check False To Exclude Current Order."
            dg.Item(asI, 0) = checkboxS
            dg.Item(asI + 1, 0).Style.BackColor = Color.White
            dg.Item(asI + 2, 0).Style.BackColor = Color.White
        Next

        checkbox = Nothing
        als = 0
    End Sub


    ''' <summary>
    ''' Rebuilds dg from scratch for the date in dtPick, showing only orders whose OrderInNo is 0 or
    ''' null. Every query shares the one connection opened here, and the Finally block disposes it
    ''' even if a query throws.
    ''' </summary>
    Private Sub asPrepairForm_PartyWebOrderWise()
        Dim als As String = ""
        btnMakeOrder.Enabled = True
        Dim dtaS As New OleDbDataAdapter
        Dim cnS As New OleDbConnection
        cnS.ConnectionString = asConStr
        cnS.Open()
        Try
        ' The backslash makes the slash literal, so the date literal is always #MM/dd/yyyy#
        ' whatever the machine's date separator is.
        als = "Select * from weborder where fordate=#" + Format(dtPick.Value.Date, "MM\/dd\/yyyy") + "#"
        dtaS = New OleDbDataAdapter(als, cnS)
        dtWBOrder.Dispose()
        dtWBOrder.Clear()
        dtWBOrder = New DataTable
        dtaS.Fill(dtWBOrder)
        dtaS.Dispose()

        als = "Select weborder.pcode,weborder.fordate,weborderdetail.* from weborderdetail inner join weborder on weborderdetail.custordid=weborder.custordid " _
            + " where weborder.fordate=#" + Format(dtPick.Value.Date, "MM\/dd\/yyyy") + "#" _
            + " and (weborder.OrderInNo=0 or weborder.orderinno is null)"
        dtaS = New OleDbDataAdapter(als, cnS)
        dtWBOrderDetail.Dispose()
        dtWBOrderDetail.Clear()
        dtWBOrderDetail = New DataTable
        dtaS.Fill(dtWBOrderDetail)
        dtaS.Dispose()


        dtParty.Dispose()
        dtParty.Clear()
        ' Returns one row per party order, so a party appears once for each custordid, sorted by
        ' party name and then counter. The LEFT JOIN keeps orders whose counter has no
        ' webordercount match, leaving ORDCOUNTER null.
        als = " SELECT distinct party.pcode, party.pname,party.printname, party.billingon, weborder.custordid, " _
        + " WebOrder.WebOrderCounter AS ORDCOUNTERNO, WebOrderCount.SNAME AS ORDCOUNTER, weborder.ordershift" _
        + " FROM (weborder " _
            + " INNER JOIN party ON weborder.pcode = party.pcode) " _
        + " LEFT JOIN webordercount ON WEBORDER.WebOrderCounter=webordercount.SNO " _
        + " where weborder.fordate=#" + Format(dtPick.Value.Date, "MM\/dd\/yyyy") + "# " _
        + " and (weborder.OrderInNo=0 or weborder.orderinno is null)" _
        + " order by party.pname, WebOrder.WebOrderCounter"
        dtaS = New OleDbDataAdapter(als, cnS)
        dtaS.Fill(dtParty)
        dtaS.Dispose()
        lblTotalParty.Text = "Total Parties: " & dtParty.Rows.Count

        dtP.Dispose()
        dtP.Clear()
        als = "Select * from PRODUCT order by pname"
        dtaS = New OleDbDataAdapter(als, cnS)
        dtaS.Fill(dtP)
        dtaS.Dispose()

        dtPRate.Dispose()
        dtPRate.Clear()
        als = "Select * from PartyDetailRate"
        dtaS = New OleDbDataAdapter(als, cnS)
        dtaS.Fill(dtPRate)
        dtaS.Dispose()


        dtF.Clear()
        als = "Select * from factoryMaster"
        dtaS = New OleDbDataAdapter(als, cnS)
        dtaS.Fill(dtF)
        dtaS.Dispose()


        dtFV.Clear()
        als = "Select * from factoryvehicledetail "
        dtaS = New OleDbDataAdapter(als, cnS)
        dtaS.Fill(dtFV)
        dtaS.Dispose()


        dtFP.Clear()
        als = "Select * from FactoryProductDetails"
        dtaS = New OleDbDataAdapter(als, cnS)
        dtaS.Fill(dtFP)
        dtaS.Dispose()


        dtV.Clear()
        als = "Select * from vehiclemaster"
        dtaS = New OleDbDataAdapter(als, cnS)
        dtaS.Fill(dtV)
        dtaS.Dispose()


        dtVParty.Clear()
        als = "Select * from VehiclePartyDetails"
        dtaS = New OleDbDataAdapter(als, cnS)
        dtaS.Fill(dtVParty)
        dtaS.Dispose()


        Dim dtProdOrder As New DataTable
        Dim cmN As New DataGridViewColumn

        ' Removes every column from index 2 upward, keeping PRODUCT NAME and CODE; setting
        ' ColumnCount then regrows TOTAL and the party triplets.
        For asI = dg.Columns.Count - 1 To 2 Step -1
            dg.Columns.RemoveAt(asI)
        Next
        dg.Rows.Clear()
        ' Three fixed columns plus three per party order, so 4 orders give 15 columns.
        dg.ColumnCount = 3 + dtParty.Rows.Count * 3

        ' Only element 0 is used, as the grand total of all quantities.
        Dim totRow(dtParty.Rows.Count) As String
        dg.Columns(0).HeaderText = "PRODUCT NAME"
        dg.Columns(1).HeaderText = "CODE"
        dg.Columns(2).HeaderText = "TOTAL"
        dg.Columns(0).ReadOnly = True
        dg.Columns(1).ReadOnly = True
        dg.Columns(2).ReadOnly = True
        dg.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight


        Dim krCol As Integer = 3
        Dim krC As Integer = 1
        For kI = 0 To dtParty.Rows.Count - 1
            Dim partyName As String = ""
            Dim printName As Integer = 0
            Dim LineS As String = ""

            ' The dash line is as long as the name, so in the Courier New header font it reads as
            ' an underline.
            LineS = StrDup(dtParty.Rows(kI)("pname").ToString.Length, "-")
            Dim OrdShift As Integer = 0
            Dim OrdShiftText As String = "MORNING"
            ' A null shift counts as 0, which is MORNING; any non-zero value means EVENING.
            If IsDBNull(dtParty.Rows(kI)("ordershift")) Then
            Else
                OrdShift = dtParty.Rows(kI)("ordershift")
            End If

            If OrdShift = 0 Then
            Else
                OrdShiftText = "EVENING"
            End If
            Dim ordCounterNo As Integer = 1
            Dim OrdCouter As String = "ORD-1"
            Dim OrdCounterNull As Boolean = True
            ' With no counter the header falls back to ORD-1 and omits the shift tag; the shift is
            ' shown only when a counter name exists.
            If IsDBNull(dtParty.Rows(kI)("ORDCOUNTER")) Then
            Else
                OrdCouter = dtParty.Rows(kI)("ORDCOUNTER")
                OrdCounterNull = False
            End If

            If cbPartyFullName.Checked = False Then


                ' The print name is used only when the full-name box is unchecked and printname is
                ' non-blank after trimming; otherwise pname is used.
                If IsDBNull(dtParty.Rows(kI)("printname")) Then
                    partyName = dtParty.Rows(kI)("PNAME") & vbCrLf & LineS & vbCrLf & OrdCouter & IIf(OrdCounterNull = False, " [" & OrdShiftText & "]", "")
                Else
                    If dtParty.Rows(kI)("printname").ToString.Trim = "" Then
                        partyName = dtParty.Rows(kI)("PNAME") & vbCrLf & LineS & vbCrLf & OrdCouter & IIf(OrdCounterNull = False, " [" & OrdShiftText & "]", "")
                    Else
                        printName = 1
                        LineS = StrDup(dtParty.Rows(kI)("PRINTNAME").ToString.Length, "-")
                        partyName = dtParty.Rows(kI)("printname") & vbCrLf & LineS & vbCrLf & OrdCouter & IIf(OrdCounterNull = False, " [" & OrdShiftText & "]", "")


                    End If
                End If
            Else
                partyName = dtParty.Rows(kI)("PNAME") & vbCrLf & LineS & vbCrLf & OrdCouter & IIf(OrdCounterNull = False, " [" & OrdShiftText & "]", "")
            End If

            dg.Columns(krCol).HeaderText = partyName
            ' Name packs the keys the fill and total loops read back: pcode, custordid, counter
            ' number and shift, joined by |PMS|. For pcode 15, custordid A7 and shift 1 it becomes
            ' 15|PMS|A7|PMS|1|PMS|1, and Split returns 15, A7, 1, 1. The counter number is always
            ' 1 here.
            dg.Columns(krCol).Name = dtParty.Rows(kI)("PCODE") & "|PMS|" & dtParty.Rows(kI)("CUSTORDID") & "|PMS|" & ordCounterNo.ToString & "|PMS|" & OrdShift
            Dim dfont As New Font("Courier New", 10, FontStyle.Bold)

            dg.Columns(krCol).HeaderCell.Style.Font = dfont
            dg.Columns(krCol).HeaderCell.Style.ForeColor = Color.Blue
            dg.Columns(krCol).HeaderCell.Style.WrapMode = DataGridViewTriState.True
            ' The fixed width of 60 is set only when cbMode is unchecked, but header autosizing is
            ' applied in either case.
            If cbMode.CheckState = CheckState.Unchecked Then
                dg.Columns(krCol).Width = 60
            End If
            dg.Columns(krCol).AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader

            dg.Columns(krCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Dim colr As New Color
            colr = Color.Linen
            ' krC starts at 1 and flips after each triplet, so the first, third and fifth parties
            ' are shaded Linen and the others keep the default colour.
            If krC = 0 Then
            Else
                dg.Columns(krCol).HeaderCell.Style.BackColor = colr
                dg.Columns(krCol).DefaultCellStyle.BackColor = colr
            End If
            krCol += 1

            ' FACTORY and VEHICLE columns get a position-based Name such as 4_FACTORY, so they
            ' never carry |PMS| keys.
            dg.Columns(krCol).HeaderText = "FACTORY"
            dg.Columns(krCol).Name = krCol.ToString & "_FACTORY"
            dg.Columns(krCol).ReadOnly = True
            If krC = 0 Then
            Else
                dg.Columns(krCol).HeaderCell.Style.BackColor = colr
                dg.Columns(krCol).DefaultCellStyle.BackColor = colr
            End If

            krCol += 1
            dg.Columns(krCol).HeaderText = "VEHICLE"
            dg.Columns(krCol).Name = krCol.ToString & "_VEHICLE"
            dg.Columns(krCol).ReadOnly = True
            If krC = 0 Then
            Else
                dg.Columns(krCol).HeaderCell.Style.BackColor = colr
                dg.Columns(krCol).DefaultCellStyle.BackColor = colr
            End If
            If krC = 0 Then
                krC = 1
            Else
                krC = 0
            End If

            krCol += 1
        Next
        dg.Columns(0).Width = 200
        dg.Columns(1).Width = 75
        dg.Columns(2).Width = 75

        Dim dtProductInSale As DataTable

        dtProductInSale = New DataTable
        ' Distinct products in the day's pending orders, sorted by name; this query sets the row
        ' order and the product count.
        als = "SELECT DISTINCT product.pno1, product.pname, product.productprintname " _
              + " FROM (weborder INNER JOIN weborderdetail ON weborder.custordid = weborderdetail.custordid) " _
              + " INNER JOIN product ON weborderdetail.pno1 = product.pno1 " _
              + " where weborder.fordate =#" + Format(dtPick.Value.Date, "MM\/dd\/yyyy") + "#" _
              + " and (weborder.OrderInNo=0 or weborder.orderinno is null)" _
              + " ORDER BY product.pname"
        dtaS = New OleDbDataAdapter(als, cnS)
        dtaS.Fill(dtProductInSale)
        lblTotalProducts.Text = "Total Products: " & dtProductInSale.Rows.Count


        ' Sums the quantity per product, party and order. Orders with a pcode not above 0 are left
        ' out here, so their quantities never reach the grid.
        als = "SELECT product.pno1, product.pname,left(product.productprintname,100) as productprintname, Sum(weborderdetail.qty) AS totQty, party.pcode, party.pname AS PartyName,party.printname, weborder.sno, WEBORDER.CUSTORDID" _
        + " FROM ((weborder INNER JOIN weborderdetail ON weborder.custordid = weborderdetail.custordid) INNER JOIN product ON weborderdetail.pno1 = product.pno1) " _
        + " LEFT JOIN party ON weborder.pcode = party.pcode " _
        + " WHERE(((weborder.pcode) > 0) And ((weborder.fordate) = #" + Format(dtPick.Value.Date, "MM\/dd\/yyyy") + "#))  and (weborder.OrderInNo=0 or weborder.orderinno is null) " _
        + " GROUP BY product.pno1, product.pname, party.pcode, party.pname, weborder.sno,party.printname,left(product.productprintname,100), WEBORDER.CUSTORDID " _
        + " ORDER BY product.pname, party.pname"
        Dim dtWebOrderDetail As New DataTable
        dtaS = New OleDbDataAdapter(als, cnS)
        dtaS.Fill(dtWebOrderDetail)

        Dim oldPname As String = ""
        Dim oldPno As Integer = 0

        ' Row 0 stays blank for the asAddCheckBox checkboxes, so product rows start at index 1.
        dg.Rows.Add()

        For IX = 0 To dtProductInSale.Rows.Count - 1
            Dim pnoS As Integer = 0
            pnoS = dtProductInSale.Rows(IX)("pno1")
            Dim dvProduct As New DataView

            dvProduct.RowFilter = ""
            ' The table's DefaultView is reused for every product and again in the totals loop.
            ' Each pass resets RowFilter, and the freshly created DataView is discarded.
            dvProduct = dtWebOrderDetail.DefaultView
            dvProduct.RowFilter = "PNO1=" & pnoS.ToString

            Dim Row As Integer = 0

            If dvProduct.Count > 0 Then

                ' A grid row is started when the product changes. Products come in pname
                ' order, so repeated lines for one product share a row.
                If oldPname = "" Or oldPname <> dvProduct.Item(0)("pname") Or oldPno <> pnoS Then


                    dg.Rows.Add()
                    Row = dg.Rows.Count - 1

                    ' With the full-name box unchecked, a print name longer than two characters
                    ' replaces pname as the row label.
                    If cbProductFullName.Checked = False Then
                        Dim prPrintName As String = ""
                        If Not IsDBNull(dvProduct.Item(0)("productprintname")) Then
                            prPrintName = Mid(dvProduct.Item(0)("productprintname").ToString, 1, 100)
                        End If

                        If prPrintName.Length <= 2 Or prPrintName = "" Then
                            oldPname = dvProduct.Item(0)("pname")
                        Else
                            oldPname = prPrintName
                        End If
                    Else
                        oldPname = dvProduct.Item(0)("pname")
                    End If

                    dg.Rows(Row).Cells(0).Value = oldPname
                    dg.Rows(Row).Cells(1).Value = pnoS
                    dg.Rows(Row).Cells(2).Value = "0"
                    oldPno = pnoS
                End If

                Dim diT As Double = 0
                For IY = 0 To dvProduct.Count - 1

                    ' Each step of three reaches one party order column. The detail line is
                    ' matched to a column by the pcode and custordid parsed from the column Name.
                    For iCol = 3 To dg.Columns.Count - 1 Step 3
                        If Not dg.Columns(iCol).HeaderText.Contains("VEHICLE") Or Not dg.Columns(iCol).HeaderText.Contains("FACTORY") Then
                            Dim pCode As Integer = 0
                            Dim ordPcode As Integer = 0
                            Dim custOrdNo As String = ""
                            Dim ordCustOrdNo As String = ""

                            pCode = Val(dvProduct.Item(IY)("pcode"))

                            Dim ColHeader() As String
                            ColHeader = Split(dg.Columns(iCol).Name, "|PMS|")

                            custOrdNo = dvProduct.Item(IY)("custordid")

                            ordPcode = Val(ColHeader(0))
                            ordCustOrdNo = ColHeader(1)
                            ' Both keys must match, because a party with two orders on the same
                            ' day has two columns sharing one pcode.
                            If pCode = ordPcode And custOrdNo = ordCustOrdNo Then
                                diT = dvProduct.Item(IY)("totQty")
                                dg.Rows(Row).Cells(iCol).Value = dvProduct.Item(IY)("totQty")
                                ' Passes the product, the party code, the FACTORY column index
                                ' next to this quantity column and the grid row.
                                asGetFacotryAccordingToProduct(pnoS, ordPcode, iCol + 1, Row)
                                ' Only positive quantities feed the row TOTAL and the grand total;
                                ' quantities 5 and 3 for one product across two parties give 8 in
                                ' column 2.
                                If diT > 0 Then

                                    dg.Rows(Row).Cells(2).Value = Val(dg.Rows(Row).Cells(2).Value) + diT
                                    totRow(0) = Val(totRow(0)) + diT
                                End If
                            End If
                        End If
                    Next
                Next
            End If

        Next

        ' This is always true, because row 0 was added earlier, so a TOTAL row is written even on
        ' a day with no orders.
        If dg.Rows.Count > 0 Then

            ' The first added row is a blank spacer and the second becomes the TOTAL row.
            dg.Rows.Add()
            dg.Rows.Add()
            Dim tRw As Integer = 0
            tRw = dg.Rows.Count - 1

            dg.Rows(tRw).Cells(0).Value = "TOTAL"
            dg.Rows(tRw).Cells(2).Value = totRow(0)

            For asI = 3 To dg.ColumnCount - 1 Step 3
                Dim ColHeader() As String
                Dim pCode As Integer
                ColHeader = Split(dg.Columns(asI).Name, "|PMS|")

                pCode = Val(ColHeader(0))

                Dim ColCustOrdId As String = ""
                ColCustOrdId = ColHeader(1)

                Dim dvProduct As New DataView

                dvProduct.RowFilter = ""
                dvProduct = dtWebOrderDetail.DefaultView
                ' custordid is quoted in the filter, so it is compared as text against the value
                ' parsed from the column Name.
                dvProduct.RowFilter = "pcode=" & pCode & " and custordid='" & ColCustOrdId & "'"
                If dvProduct.Count > 0 Then
                    Dim Qty As Double = 0
                    ' Compute sums totQty over the filtered copy, giving the column's total across
                    ' all products. Unlike the row totals above, this includes lines whose
                    ' quantity is not positive.
                    Qty = dvProduct.ToTable().Compute("sum(totQty) ", "pcode=" & pCode & " and custordid='" & ColCustOrdId & "'")

                    dg.Rows(tRw).Cells(asI).Value = Qty.ToString
                End If
            Next
            ' Freezing column 2 also freezes the columns to its left, so the name, code and total
            ' stay visible while scrolling across parties.
            dg.Columns(2).Frozen = True
        End If

        als = Nothing
        dtaS = Nothing
        dtProdOrder = Nothing
        cmN = Nothing
        Finally
            ' Disposing the connection closes it whether the load finished or threw.
            cnS.Dispose()
            cnS = Nothing
        End Try
    End Sub

End Class
End Namespace

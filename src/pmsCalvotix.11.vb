' Rebuilds the grid dg as a pivot of web orders for the date in dtPick: one row per product, and
' for each party a group of three columns for quantity, factory and vehicle, with a spacer row and
' a TOTAL row at the bottom. JK_RefreshSaveOrdeManipulation opens the shared connection asCon and
' checks that the date has saved data. It then sizes the columns from the party list returned by
' jk_GetPartyCodeWithName and loads product and party lists and several master tables into
' form-level tables. Next it merges quantities from Webordersaved and from
' weborder/weborderdetail, with saved quantities taking precedence, and fills the cells.
' jk_GetPartyCodeWithName returns Nothing on any error, after closing asCon, which makes the
' refresh stop before the grid is touched.
Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Refresh runs in a fixed order: connect, validate the date, build columns, load data, merge
    ''' quantities, fill product rows, then add totals. The grid is cleared only after the date
    ''' check and the party query succeed, so an early exit leaves the previous grid on screen.
    ''' </summary>
    Private Sub JK_RefreshSaveOrdeManipulation()
        Dim asCmd As New OleDb.OleDbCommand
        Dim asDa As OleDb.OleDbDataAdapter
        Dim dtOrders As New DataTable
        Dim dtOrderDetail As New DataTable
        Dim WOrderSQl As String = ""
        Dim orderSql As String = ""
        Dim asDate As Date = Nothing
        Dim dtParties As New DataTable
        Dim asSql As String
        '----------------------DB Connection----------------
        If asCon.State = ConnectionState.Closed Or asCon.State = ConnectionState.Broken Then
            If asCon.ConnectionString = "" Then
                asCon.ConnectionString = asConStr
                asCon.Open()
            Else
                asCon.Open()
            End If
        End If
        '------------------Check Data For Entered Date is Available or not----------------------------------
        If jk_CheckForDate(dtPick.Value, "Webordersaved", asCon, 0) = False Then
            MsgBox("Data not available on the date : " & Format(dtPick.Value, "dd/MM/yyyy"), vbExclamation, "Web Order Manipulation")
            Exit Sub
        Else
            asDate = dtPick.Value
        End If
        '----------------GET ALL PARTY (USED IN COLS NAME)
        dtParties = jk_GetPartyCodeWithName(asDate, asCon, True)
        If dtParties Is Nothing Then Exit Sub
        '------------COLUMN INIT------------    
        'row, manj indicater, factory code,vehicle code
        Dim tmpColVal As New DataGridViewColumn
        dg.Rows.Clear()
        '---------------CREATE COLUMNS
        dg.ColumnCount = 3 + (dtParties.Rows.Count * 3)
        ' The array has one slot per party plus one, but only element 0 is used here, as the
        ' running grand total held as text and read back through Val.
        Dim totRowQty(dtParties.Rows.Count) As String
        dg.Columns(0).HeaderText = "PRODUCT NAME"
        dg.Columns(1).HeaderText = "CODE"
        dg.Columns(2).HeaderText = "TOTAL"
        dg.Columns(0).ReadOnly = True
        dg.Columns(1).ReadOnly = True
        dg.Columns(2).ReadOnly = True
        '----FOR TOTAL THINGS
        dg.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        Dim colChk As Integer = 3 ''INITILIZING COLOUMN CHECK 
        Dim chkLnColor As Integer = 1
        For chk As Integer = 0 To dtParties.Rows.Count - 1
            Dim asColHdr As String = ""
            Dim asprintCheck As Integer = 0
            ' When cbPartyFullName is unchecked, the party's printname is used as the header if it
            ' is neither null nor blank, otherwise pname; when checked, pname is always used.
            If cbPartyFullName.Checked = False Then
                If IsDBNull(dtParties.Rows(chk)("printname")) = True Then
                    asColHdr = dtParties.Rows(chk)("PNAME")
                Else
                    If dtParties.Rows(chk)("printname").ToString.Trim = "" Then
                        asColHdr = dtParties.Rows(chk)("PNAME")
                    Else
                        asprintCheck = 1
                        asColHdr = dtParties.Rows(chk)("printname")
                    End If
                End If
            Else
                asColHdr = dtParties.Rows(chk)("PNAME")
            End If

            dg.Columns(colChk).HeaderText = asColHdr
            ' The quantity column's Name stores the party code (first field of the party row);
            ' later steps read it back with Val to match order rows to columns, so this name must
            ' stay numeric.
            dg.Columns(colChk).Name = dtParties.Rows(chk)(0)
            Dim asFont As Font = New Font("Arial", 9, FontStyle.Bold)
            dg.Columns(colChk).HeaderCell.Style.Font = asFont
            dg.Columns(colChk).HeaderCell.Style.ForeColor = Color.Blue
            dg.Columns(colChk).HeaderCell.Style.WrapMode = DataGridViewTriState.True
            dg.Columns(colChk).Width = 60
            dg.Columns(colChk).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Dim asColor As Color = Nothing
            asColor = Color.Linen
            ' chkLnColor starts at 1 and flips after each party, so the first, third, fifth… party
            ' groups get a Linen background on all three columns and the others keep the default
            ' colour.
            Select Case chkLnColor
                Case 0

                Case Else
                    dg.Columns(colChk).HeaderCell.Style.BackColor = asColor
                    dg.Columns(colChk).DefaultCellStyle.BackColor = asColor
            End Select

            colChk = colChk + 1
            dg.Columns(colChk).HeaderText = "FACTORY"
            ' Factory and vehicle column names are built from their own column index, for example
            ' "4_FACTORY", so they never equal a party code.
            dg.Columns(colChk).Name = colChk.ToString & "_FACTORY"
            dg.Columns(colChk).ReadOnly = True
            '---------FACTORY

            Select Case chkLnColor
                Case 0

                Case Else
                    dg.Columns(colChk).HeaderCell.Style.BackColor = asColor
                    dg.Columns(colChk).DefaultCellStyle.BackColor = asColor
            End Select
            colChk = colChk + 1
            '--------Vehicle
            dg.Columns(colChk).HeaderText = "VEHICLE"
            dg.Columns(colChk).Name = colChk.ToString & "_VEHICLE"
            dg.Columns(colChk).ReadOnly = True
            Select Case chkLnColor
                Case 0

                Case Else
                    dg.Columns(colChk).HeaderCell.Style.BackColor = asColor
                    dg.Columns(colChk).DefaultCellStyle.BackColor = asColor
            End Select
            If chkLnColor = 0 Then
                chkLnColor = 1
            Else
                chkLnColor = 0
            End If
            colChk = colChk + 1
        Next
        '--------------------------------------
        dg.Columns(0).Width = 200
        dg.Columns(1).Width = 75
        dg.Columns(2).Width = 75
        '-----------DB CONNECT IF NOT
        If asCon.State = ConnectionState.Closed Or asCon.State = ConnectionState.Broken Then
            If asCon.ConnectionString = "" Then
                asCon.ConnectionString = asConStr
                asCon.Open()
            Else
                asCon.Open()
            End If
        End If
        '--------------------------------------------------------------GET DATA FOR FILL PRODUCT
        Dim dtProductName As New DataTable
        ' Distinct products that appear either in saved rows or in web order details for the date;
        ' UNION removes products present in both. The backslash in the format keeps "/" as the
        ' date separator whatever the culture, so the Access #MM/dd/yyyy# literal is read
        ' correctly.
        WOrderSQl = "SELECT DISTINCT Webordersaved.productcode as pno1, product.pname ,product.productprintname  FROM Webordersaved INNER JOIN" & _
                          " product ON Webordersaved.productcode = product.pno1  where Webordersaved.fordate =#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# ORDER BY product.pname"
        orderSql = "SELECT DISTINCT product.pno1, product.pname, product.productprintname  FROM (weborder" & _
                      " INNER JOIN weborderdetail ON weborder.custordid = weborderdetail.custordid)  INNER JOIN product ON weborderdetail.pno1 = product.pno1" & _
                      "  where weborder.fordate =#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# ORDER BY product.pname"
        asSql = WOrderSQl & " union " & orderSql
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtProductName)
        lblTotalProducts.Text = "Total Products: " & dtProductName.Rows.Count
        asDa.Dispose()
        '--------------------------------------------------------------GET DATA FOR FILL PARIES
        dtParties.Dispose()
        dtParties = New DataTable
        WOrderSQl = "SELECT distinct Webordersaved.partycode AS pcode, party.pname,party.printname FROM Webordersaved INNER JOIN party ON Webordersaved.partycode = party.pcode where Webordersaved.fordate=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# order by party.pname"
        orderSql = "SELECT distinct party.pcode, party.pname,party.printname FROM weborder INNER JOIN party ON weborder.pcode = party.pcode where weborder.fordate=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# order by party.pname"
        asSql = WOrderSQl & " union " & orderSql
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtParties)
        asDa.Dispose()
        lblTotalParty.Text = "Total Parties: " & dtParties.Rows.Count
        '----------------------------------------------------------------GET PRODUCT TABLE
        dtP.Clear()
        asSql = "Select * from PRODUCT order by pname"
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtP)
        asDa.Dispose()
        '----------------------------------------------------------------GET FACTORY TABLE
        dtF.Clear()
        asSql = "Select * from factoryMaster"
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtF)
        asDa.Dispose()
        'get factoryvehicled

        dtFV.Clear()
        asSql = "Select * from factoryvehicledetail "
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtFV)
        asDa.Dispose()
        'getfactoryproduct detail
        dtFP.Clear()
        asSql = "Select * from FactoryProductDetails"
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtFP)
        asDa.Dispose()
        '----------------------------------------------------------------GET VEHICLE MASTER
        dtV.Clear()
        asSql = "Select * from vehiclemaster"
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtV)
        asDa.Dispose()

        '----------------------------------------------------------------GET VEHICLE PARTY DETAILS
        dtVParty.Clear()
        asSql = "Select * from VehiclePartyDetails"
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtVParty)
        asDa.Dispose()
        '----------------------------------------------------------------GET MAIN ORDER TABLE

        asSql = "SELECT Webordersaved.productcode as pno1, product.pname, product.productprintname, Webordersaved.partyqty AS totQty, Webordersaved.partycode as pcode, party.pname AS PartyName, Webordersaved.sno,Webordersaved.factorycode as fcode,Webordersaved.vehiclecode as vcode" & _
                              " FROM (Webordersaved INNER JOIN product ON Webordersaved.productcode = product.pno1)  LEFT JOIN party ON Webordersaved.partycode = party.pcode " & _
                       " WHERE(((Webordersaved.partycode) > 0) And (val(Webordersaved.partyqty)>0) and ((Webordersaved.fordate) = #" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#)) " & _
                        " ORDER BY product.pname, party.pname"
        Dim dtWebordersaved As New DataTable
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtWebordersaved)
        asDa.Dispose()
        '_________________________________________
        asSql = "SELECT product.pno1, product.pname,product.productprintname, Sum(weborderdetail.qty) AS totQty, party.pcode, party.pname AS PartyName,party.printname, weborder.sno" &
                                   " FROM ((weborder INNER JOIN weborderdetail ON weborder.custordid = weborderdetail.custordid) INNER JOIN product" &
                                   " ON weborderdetail.pno1 = product.pno1)  LEFT JOIN party ON weborder.pcode = party.pcode " &
                                   " WHERE(((weborder.pcode) > 0) And ((weborder.fordate) = #" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#)) " &
                                   " GROUP BY product.pno1, product.pname, party.pcode, party.pname, weborder.sno,party.printname,product.productprintname " &
                                   " ORDER BY product.pname, party.pname"

        Dim dtWeborder As New DataTable
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtWeborder)
        asDa.Dispose()
        '________________________ both query concataned
        WOrderSQl = "SELECT Webordersaved.productcode as pno1, product.pname, product.productprintname,0 AS totQty, Webordersaved.partycode as pcode, party.pname AS PartyName, party.printname " & _
                                " FROM (Webordersaved INNER JOIN product ON Webordersaved.productcode = product.pno1) " & _
                                " LEFT JOIN party ON Webordersaved.partycode = party.pcode " & _
                           " WHERE(((Webordersaved.partycode) > 0) And (val(Webordersaved.partyqty)>0) and ((Webordersaved.fordate) = #" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#)) " & _
                            " ORDER BY product.pname, party.pname"
        orderSql = "SELECT product.pno1, product.pname,product.productprintname,0 AS totQty, party.pcode, party.pname AS PartyName,party.printname " & _
                        " FROM ((weborder INNER JOIN weborderdetail ON weborder.custordid = weborderdetail.custordid) INNER JOIN product" & _
                        " ON weborderdetail.pno1 = product.pno1)  LEFT JOIN party ON weborder.pcode = party.pcode " & _
                        " WHERE(((weborder.pcode) > 0) And ((weborder.fordate) = #" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#)) " & _
                        " GROUP BY product.pno1, product.pname, party.pcode, party.pname, weborder.sno,party.printname,product.productprintname " & _
                        " ORDER BY product.pname, PartyName"
        asSql = WOrderSQl & " union " & orderSql
        Dim dtOrderUnion As New DataTable
        asDa = New OleDb.OleDbDataAdapter(asSql, asCon)
        asDa.Fill(dtOrderUnion)
        asDa.Dispose()
        ' For each pair the saved quantity wins when it is above 0, otherwise the web order
        ' quantity is used. Example: saved 12 and web 10 gives 12; no saved row and web 10 gives
        ' 10; neither gives 0.
        For chk As Integer = 0 To dtOrderUnion.Rows.Count - 1
            Dim asPno1 As Integer = 0
            Dim asPcode As Integer = 0
            Dim pno1VOl As Double = 0.0R
            Dim pcodeVOl As Double = 0.0R
            Dim dv As New DataView
            '------------------------------------------------------ SAVED ORDER TABLE
            asPno1 = dtOrderUnion.Rows(chk)("pno1")
            asPcode = CInt(Val(dtOrderUnion.Rows(chk)("pcode").ToString))
            dv.RowFilter = ""
            ' DefaultView is the table's shared view, so each new RowFilter replaces the previous
            ' one; only the first matching row's quantity is taken.
            dv = dtWebordersaved.DefaultView
            dv.RowFilter = "pno1=" & asPno1.ToString & "and pcode=" & asPcode.ToString
            If dv.Count > 0 Then
                pno1VOl = Val(dv(0).Item("totQty"))
            End If
            '-------------------------------------------------------WEB ORDER TABLE
            Dim dvWeb As New DataView
            dvWeb.RowFilter = ""
            dvWeb = dtWeborder.DefaultView
            ' When several web order rows match (different sno), only the first one's summed
            ' quantity is used here.
            dvWeb.RowFilter = "pno1=" & asPno1.ToString & "and pcode=" & asPcode.ToString
            If dvWeb.Count > 0 Then
                pcodeVOl = Val(dvWeb(0).Item("totQty"))
            End If
            dtOrderUnion.Rows(chk).Item("totQty") = IIf(pno1VOl > 0, pno1VOl, pcodeVOl)
        Next
        '--------------------------------------------------------------------------------------------------------------------MANIPULATION---------------
        Dim prdName As String = ""
        ' Each distinct product is filtered against the merged pairs; products without any pair
        ' add no row.
        For prdRowCount As Integer = 0 To dtProductName.Rows.Count - 1 ''GET EACH PRODUCT
            Dim prdcode As Integer = dtProductName.Rows(prdRowCount).Item("pno1")
            Dim dvPrdOrd As New DataView
            dvPrdOrd.RowFilter = ""
            dvPrdOrd = dtOrderUnion.DefaultView
            dvPrdOrd.RowFilter = "PNO1=" & prdcode.ToString
            ' asChk1 defaults to the last existing row, so when no new row is added, this
            ' product's quantities are written into the previous row.
            Dim asChk1 As Integer = dg.Rows.Count - 1
            Dim dv1 As New DataView
            If dvPrdOrd.Count > 0 Then
                'NEW ROW CREATE ONLY FOR DIFFERENT PRODUCTS..
                If prdName = "" Or prdName <> dvPrdOrd(0).Item("pname") Then
                    dg.Rows.Add()
                    asChk1 = dg.Rows.Count - 1
                    'productname
                    If IsDBNull(dvPrdOrd(0).Item("pname")) = False Then
                        prdName = dvPrdOrd(0).Item("pname")
                    Else
                        prdName = ""
                    End If
                    Dim getPname As String
                    If cbProductFullName.Checked = False Then
                        getPname = ""
                        If IsDBNull(dvPrdOrd(0).Item("productprintname")) = False Then
                            getPname = dvPrdOrd(0).Item("productprintname")
                        End If
                        If getPname = "" Then
                            prdName = dvPrdOrd(0).Item("pname")
                        Else
                            prdName = getPname
                        End If
                    Else
                        prdName = dvPrdOrd(0).Item("pname")
                    End If
                    dg.Rows(asChk1).Cells(0).Value = prdName
                    'productcode
                    dg.Rows(asChk1).Cells(1).Value = prdcode
                    'TOTAL QTY
                    dg.Rows(asChk1).Cells(2).Value = "0"
                End If
                Dim asTotQty As Double = 0
                For incr As Integer = 0 To dvPrdOrd.Count - 1
                    ' Steps by 3 so that only the quantity column of each party group is visited;
                    ' factory and vehicle cells are reached as prdChk + 1 and prdChk + 2.
                    For prdChk As Integer = 3 To dg.Columns.Count - 1 Step 3
                        If dg.Columns(prdChk).HeaderText.Contains("_VEHICLE") = False Or dg.Columns(prdChk).HeaderText.Contains("_FACTORY") = False Then
                            Dim gCoCode As Integer = 0
                            Dim gColCode As Integer = 0
                            gCoCode = Val(dvPrdOrd(incr).Item("pcode"))
                            gColCode = Val(dg.Columns(prdChk).Name)
                            ' When the order row's party code equals the column's party code, the
                            ' quantity is written into that cell and added to the row total.
                            If gCoCode = gColCode Then
                                asTotQty = asTotQty + dvPrdOrd(incr).Item("totQty")
                                dg.Rows(asChk1).Cells(prdChk).Value = dvPrdOrd(incr).Item("totQty")
                            End If
                            ' Called for every party column, whether or not this party ordered the
                            ' product, with the product code, party code, factory column index and
                            ' grid row.
                            asGetFacotryAccordingToProduct(prdcode, gColCode, prdChk + 1, asChk1)
                            Dim dvQty As New DataView
                            DvQty.RowFilter = ""
                            dvQty = dtWebordersaved.DefaultView
                            ' The saved row for this product and party supplies factory and
                            ' vehicle codes; a code above 0 is looked up by sno, the name goes
                            ' into the cell's Value and the code into its Tag, so the numeric code
                            ' stays available next to the displayed name.
                            DvQty.RowFilter = "pno1=" & prdcode.ToString & "and pcode=" & gColCode.ToString
                            Dim asFCode As Integer = 0
                            Dim asFName As String = ""
                            Dim asVCode As Integer = 0
                            Dim asVName As String = ""
                            If DvQty.Count > 0 Then
                                asFCode = DvQty.Item(0).Item("fcode")
                                asVCode = DvQty.Item(0).Item("vcode")
                                If asFCode > 0 Then
                                    dv1.RowFilter = ""
                                    dv1 = New DataView
                                    dv1 = dtF.DefaultView
                                    dv1.RowFilter = "sno=" & asFCode
                                    If dv1.Count > 0 Then
                                        If IsDBNull(dv1.Item(0).Item("sname")) Then
                                            asFName = ""
                                        Else
                                            asFName = dv1.Item(0).Item("sname")
                                        End If
                                        dg.Rows(asChk1).Cells(prdChk + 1).Value = asFName
                                        dg.Rows(asChk1).Cells(prdChk + 1).Tag = asFCode
                                    End If

                                End If
                                If asVCode > 0 Then
                                    dv1.RowFilter = ""
                                    dv1 = New DataView
                                    dv1 = dtV.DefaultView
                                    dv1.RowFilter = "sno=" & asVCode
                                    If dv1.Count > 0 Then
                                        asVCode = dv1.Item(0).Item("sno")
                                        If IsDBNull(dv1.Item(0).Item("vehiclename")) Then
                                            asVName = ""
                                        Else
                                            asVName = dv1.Item(0).Item("vehiclename")
                                        End If
                                        dg.Rows(asChk1).Cells(prdChk + 2).Value = asVName
                                        dg.Rows(asChk1).Cells(prdChk + 2).Tag = asVCode
                                    End If

                                End If
                            End If

                        End If
                    Next
                Next

                ' The row total is written only when positive; otherwise the cell keeps the "0"
                ' set when the row was created. The same amount is added to the grand total in
                ' totRowQty(0).
                If asTotQty > 0 Then
                    dg.Rows(asChk1).Cells(2).Value = asTotQty.ToString
                    totRowQty(0) = Val(totRowQty(0)) + asTotQty
                End If
            End If

        Next


        ' Adds an empty spacer row and then the TOTAL row. Each party's total is the sum of totQty
        ' over all merged pairs with that party code. Example: quantities 5 and 3 for party 7 give
        ' 8 under party 7's quantity column.
        If dg.Rows.Count > 0 Then
            dg.Rows.Add()
            dg.Rows.Add()
            Dim asChk As Integer = 0
            asChk = dg.Rows.Count - 1
            dg.Rows(asChk).Cells(0).Value = "TOTAL"
            dg.Rows(asChk).Cells(2).Value = totRowQty(0)
            For incr As Integer = 3 To dg.ColumnCount - 1 Step 3

                Dim pcode As Integer = Val(dg.Columns(incr).Name)
                Dim dv As New DataView
                dv.RowFilter = ""
                dv = dtOrderUnion.DefaultView
                dv.RowFilter = "pcode=" & pcode

                If dv.Count > 0 Then

                    Dim asTotQty As Double = 0
                    ' Compute runs on a copied table from the filtered view; dv.Count > 0
                    ' guarantees at least one row, so the sum is not null.
                    asTotQty = dv.ToTable.Compute("sum(totQty) ", "pcode=" & pcode)
                    dg.Rows(asChk).Cells(incr).Value = asTotQty.ToString
                End If
            Next
            ' Freezing column 2 also freezes the columns to its left, so name, code and total stay
            ' visible while scrolling across party columns.
            dg.Columns(2).Frozen = True
        End If
        ' The shared connection is closed at the end of every successful refresh; the next refresh
        ' reopens it at the top.
        If asCon.State = ConnectionState.Open Then
            asCon.Close()
        End If


        asCmd = Nothing
        asDa = Nothing
        dtOrders = Nothing
        dtOrderDetail = Nothing
        asDate = Nothing
        dtParties = Nothing
        tmpColVal = Nothing
        totRowQty = Nothing
        colChk = Nothing
        chkLnColor = Nothing
        asSql = Nothing
        dtProductName = Nothing
        dtOrderUnion = Nothing
        prdName = Nothing
        dtWebordersaved = Nothing
        dtWeborder = Nothing
    End Sub


    ''' <summary>
    ''' Returns pcode, pname and printname for parties with orders on Fordate. With refresh True it
    ''' is the union of weborder parties (date taken from dtPick) and saved parties, ordered by
    ''' name. Otherwise only saved parties are returned, ordered by partyPos, so columns follow the
    ''' saved position. Both sides of the saved join go through val(), so codes stored as text and
    ''' as numbers still match.
    ''' </summary>
    Private Function jk_GetPartyCodeWithName(ByVal Fordate As Date, rCon As OleDb.OleDbConnection, Optional refresh As Boolean = False) As DataTable
        Try
            Dim sql As String = ""
            If refresh = True Then
                Dim orderSql As String = "SELECT distinct party.pcode, party.pname,party.printname FROM weborder INNER JOIN party ON weborder.pcode = party.pcode where weborder.fordate=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# order by party.pname"
                ' Grouping includes partyPos, so a party saved with two different positions on the
                ' date is returned twice.
                Dim WOrderSQl As String = "select  Webordersaved.partycode AS pcode, party.pname,party.printname from Webordersaved inner join party on val(Webordersaved.partycode) = val(party.pcode) where Webordersaved.fordate =#" & Format(Fordate, "MM\/dd\/yyyy") & "#  group by Webordersaved.partycode,party.pname,Webordersaved.partyPos,party.printname order by party.pname"
                sql = orderSql & " union " & WOrderSQl
            Else
                sql = "select  Webordersaved.partycode AS pcode, party.pname,party.printname from Webordersaved inner join party on val(Webordersaved.partycode) = val(party.pcode) where Webordersaved.fordate =#" & Format(Fordate, "MM\/dd\/yyyy") & "#  group by Webordersaved.partycode,party.pname,Webordersaved.partyPos,party.printname order by Webordersaved.partyPos"
            End If
            Dim selCom As New OleDb.OleDbCommand
            Dim dtparty As New DataTable
            selCom.Connection = rCon
            selCom.CommandText = sql
            selCom.CommandType = CommandType.Text
            Dim da As New OleDb.OleDbDataAdapter(selCom)
            da.Fill(dtparty)
            da.Dispose()
            selCom.Dispose()
            Return dtparty
        Catch ex As Exception
            If Not asCon Is Nothing Then
                If asCon.State = ConnectionState.Open Then asCon.Close()
            End If
            Return Nothing
        End Try
    End Function
End Class
End Namespace

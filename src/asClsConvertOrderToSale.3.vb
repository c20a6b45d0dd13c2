Imports System.Data.OleDb
Imports System.Windows.Forms

Namespace pmsCommonNet4
    Partial Public Class asClsConvertOrderToSale
        ''' <summary>
        ''' Builds one sale invoice per selected order of the day and returns the new invoice
        ''' numbers joined by ", ", or "" when no order yields a line. asPartyCode arrives as a
        ''' comma list of order numbers and is reused later to hold each order's party code. CatType
        ''' limits lines by GST product category: -1 takes all, 1 takes categories null, 0 or 1, and
        ''' 2 takes categories 2 or 3. asCon is closed on return.
        ''' </summary>
        Public Function asConvertOrderToSale_New_Normal(ByVal asPartyCode As String, _
                                       ByVal asCon As OleDbConnection, _
                                       ByVal asDate As Date, _
                                       ByVal asInvDate As Date, _
                                       ByVal seriesName As String, _
                                       ByVal CatType As Integer, _
                                       ByVal asCon2 As OleDbConnection) As String

            ' These Object locals are late-bound and shared by all three billing loops below. Most
            ' are reassigned for each stock row, and arithmetic on them goes through Val or
            ' Format. So at any moment a value such as db_Qty, tempAmount or mrp_ may be held as
            ' formatted text rather than as a number, and every sum has to pass it through Val
            ' first.
            Dim asPmsServerStr3 As Object
            Dim AutoSchemeSaleFrom As Object
            Dim nearexpirydays As Object
            Dim negpbill As Object
            Dim multidiscount As Object
            Dim currentDate As Object
            Dim saleRate_ As Object
            Dim qty As Object
            Dim posD As Object = Nothing
            Dim orderQty As Object
            Dim freeQty_ As Object
            Dim orderDisc1 As Object
            Dim orderDisc2 As Object
            Dim rsDiscount As Object
            Dim exciseAmt As Object
            Dim stlnRemarks As Object
            Dim releaseNotCheckFlg As Object = Nothing
            Dim taxfieldName As Object
            Dim chkcnt As Object
            Dim stk_FieldValue As Object
            Dim productCode_ As Object
            Dim batchno_ As Object
            Dim mrp_ As Object
            Dim tempMinMRp As Object
            Dim sg_rate As Object
            Dim temp_qty As Object
            Dim batBal As Object = Nothing
            Dim db_Qty As Object
            Dim is_last As Object
            Dim db_BatQty As Object
            Dim scheme_ As Object
            Dim schArr As Object
            Dim qty_ As Object
            Dim sch_qty_ As Object
            Dim dividend_ As Object
            Dim quotent_ As Object
            Dim mult_ As Object
            Dim mult2_ As Object
            Dim add_ As Object
            Dim remainning_ As Object
            Dim tempUnitQty As Object
            Dim tempBatUnitQty As Object
            Dim tempAmount As Object
            Dim netSaleValue As Object = Nothing
            Dim stlnGrAmt As Object
            Dim tempDiscount As Object
            Dim tempDiscount_ As Object
            Dim Disc_Amt As Object
            Dim stlnTaxPerLocal As Object
            Dim stlnchkDisc As Object
            Dim tempTax As Object
            Dim stlnTax As Object
            Dim stlnScheme As Object
            Dim scheme_Amt As Object
            Dim schemeAmount As Object = Nothing
            Dim rsCalAmt As Object
            Dim stlnDiscountRs As Object
            Dim stlnRSCalamt As Object
            Dim stlnItemCaldiscamt As Object
            Dim itemCalDiscAmt As Object = Nothing
            Dim netRateValue As Object
            Dim netAmountValue As Object
            Dim stlnNetRate As Object
            Dim stlnNetAmount As Object
            Dim netAmt_tmp As Object
            Dim netAmt As Object

            ' sqlquery is one scratch buffer for every select, insert and update in the method.
            ' Any code that reads its text back has to run before the next statement is built into
            ' it.
            Dim sqlquery As String = ""
            Dim strAdd As String = ""
            Dim batchNoOfOrder As String = ""
            ' sqltable and sqltable1 hold the header and line table names, sale and saledetail.
            ' They are spliced directly into the insert statements.
            Dim sqltable, sqltable1 As String

            'tax database beside the main database
            Dim db_server As String = Common.GetDataSourceFromConnStr(asCon.ConnectionString, "Data Source")
            ' The tax database sits in the same folder as the main file, with "pms" in the file
            ' name replaced by "PmsTax". For example, C:\data\pms.mdb becomes C:\data\PmsTax.mdb.
            ' Replace is case-sensitive, so a name without lowercase "pms" points back at the main
            ' file.
            Common.fileTaxDB = db_server.Substring(0, db_server.LastIndexOf("\") + 1) & db_server.Substring(db_server.LastIndexOf("\") + 1).Replace("pms", "PmsTax")
            ' The password is the value of the Jet OLEDB:Database Password key in the main
            ' connection string. It is stored in the shared Common.D_pwd, so other code that reads
            ' that field sees this database's password after the call.
            Dim dbPassword As String = Common.GetDataSourceFromConnStr(asCon.ConnectionString, "Jet OLEDB:Database Password")
            Common.D_pwd = dbPassword
            ' The tax database is opened with the main database's password.
            asPmsServerStr3 = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Common.fileTaxDB & ";Persist Security Info=False;Jet OLEDB:Database Password=" & Common.D_pwd

            ' OleDbConnection does not accept a new ConnectionString while it is open, so the
            ' shared tax connection is closed first.
            If Common.G_Con5_TaxDB.State = ConnectionState.Open Then
                ' The same shared connection object is re-pointed just below. It is therefore
                ' closed here even when some other part of the program opened it.
                Common.G_Con5_TaxDB.Close()
            End If

            ' Only the connection string changes here. The tax connection is left closed and is
            ' not opened by this method.
            Common.G_Con5_TaxDB.ConnectionString = asPmsServerStr3

            ' rs first holds the header row of the current order, which is read for salespersonno
            ' and the WebToSale update. It is later overwritten with the invmaxno row, so any read
            ' of the order header must come before that reuse.
            Dim rs As New DataTable
            ' paramTable is read once, before the loop. Every setting it supplies, such as the
            ' negative billing, scheme, multi discount and decimal options, stays fixed for all
            ' orders in this call.
            Dim paramTable As New DataTable

            ' Every setting below reads row 0, so the parameter table must hold at least one row.
            paramTable = asFillDataTable("select * from parameter", asCon)
            ' A value of 2 takes free units from Sk_PartyProductScheme. Any other value takes them
            ' from the stock row's Scheme text, and only a value of 1 stores that text on the
            ' line.
            AutoSchemeSaleFrom = paramTable.Rows(0).Item("AutoSchemeSaleFrom")
            nearexpirydays = paramTable.Rows(0).Item("nearexpirydays")
            ' negpbill is a 0 or 1 copy of negativebilling, taken once. It picks the stock query
            ' for each line and decides how a batch at zero or below is treated in the loops.
            If paramTable.Rows(0).Item("negativebilling") = True Then
                negpbill = 1 'Negative billing facility
            Else
                negpbill = 0
            End If

            'Multi Discount facility
            If Convert.ToInt16(paramTable.Rows(0).Item("multidiscount")) <> 0 Then
                multidiscount = 1
            Else
                multidiscount = 0
            End If

            ' The Access iif yields 1 only when defaultcashcredit is true. A false or null value
            ' gives 2, so in practice only 1 or 2 reach the loops.
            Dim WSR As Integer = 0
            ' WSR is 1 when the default is cash and 2 otherwise. It picks the discount column (dis
            ' or Dis1), triggers the cash receipt at 1267 and is written into INVOICETYPE.
            WSR = as_GetValue("select iif(defaultcashcredit=true,1,2) as tot from parameter", asCon)

            ' asconverted gathers the numbers of accepted invoices only. Rejected numbers are
            ' never added, so an empty result means that no order in the list produced a sale
            ' line.
            Dim asconverted As String = ""
            ' Split on an empty string returns one empty element. That is why an empty list still
            ' yields the single entry 0 below, and the IN clause stays valid.
            Dim partyArr() As String = Split(asPartyCode, ",")
            ' Val maps each entry to a number, and any text without leading digits becomes 0.
            ' Example: "12, 15,x" gives "12,15,0". An empty asPartyCode gives "0".
            Dim orderSnoList As String = String.Join(",", partyArr.Select(Function(x) Val(x).ToString()).ToArray())
            ' invoiceMain reserves each invoice number from both connection strings. It later
            ' confirms the number with JK_AcceptSale or releases it with JK_RejectSale. The
            ' invoice-number call is the only use of asCon2 in this method.
            Dim invoiceMain As New pmsEssGbNet4.Main
            Dim rsTempFifo As New DataTable
            ' Each distinct order and vehicle row gets its own invoice number and pass below.
            sqlquery = "Select distinct orderin.sno,orderin.pcode, orderindetail.vehicleno from orderin inner join orderindetail on orderin.sno=orderindetail.sno where orderin.date =#" & Format(asDate, "MM\/dd\/yyyy") & "#  and orderin.sno in (" & orderSnoList & ") "
            ' Only orders dated asDate are picked, whatever their numbers in the list. The vehicle
            ' is not read after this query, so two vehicle rows for one order run the same order
            ' twice. The second run finds only lines whose quantity still exceeds releaseqty.
            rsTempFifo = asFillDataTable(sqlquery, asCon)

            ' sNoOrder is a Long, so a null pcode in the order row fails the assignment in the
            ' loop with InvalidCastException.
            Dim sNoOrder As Long
            Dim sNoOrderStr As String
            Dim rec As Integer
            Dim recinvSeriesname As String
            Dim recinvNumber As String
            Dim recInvno As String
            Dim asNextBillNo As Long
            Dim tempField As String
            Dim tempVal As String
            Dim tempCount As Integer
            Dim totalGross As Double
            Dim totalTax As Double
            Dim totalDiscount As Double
            Dim netTotal As Double
            Dim roundOffAmt As Double
            Dim NetItem As Integer
            Dim TotalNetItem As Integer
            Dim netRemarks As String
            Dim rs_tbl As DataTable
            Dim fs As Boolean
            Dim skippedCount As Integer
            Dim counter_ As Integer
            Dim rs_TEMP As DataTable
            Dim paidAmount As Double
            Dim counter As Integer
            Dim productCodeStr As String
            Dim DiscFieldVal As Object
            Dim chkPerDisc As Object
            Dim disc1Val As Object
            Dim disc2Val As Object
            Dim rsDisVal As Object
            Dim discLevel As Integer
            Dim stlnMultiDisc As String
            Dim stockTable As DataTable
            Dim discountValues As IDictionary
            Dim multiDiscText As String
            Dim rowNoArr() As DataRow
            Dim counter12 As Integer
            Dim strQry1 As String
            Dim tmpTable1 As DataTable
            Dim tempDecimalUpTo As String
            Dim SaleRateInclToExclRate As String
            Dim stlnGstMaster As String
            Dim productName As String = Nothing
            Dim tempUpTo As Object
            Dim rowCountVal As Double
            Dim rowCounter As Double
            Dim counter13 As Integer
            Dim productName2 As String = Nothing
            Dim counter2 As Integer
            Dim stockBalance As Double
            Dim lastRowNo As Double
            Dim rowNo As Double
            Dim counter14 As Integer
            Dim productName3 As String = Nothing

            ' Each pass builds one invoice. Lines are billed from stock, the gathered tax rows are
            ' saved, and then the number is either accepted with a header, an optional cash
            ' receipt and an invmaxno update, or rejected. The totals and counters reset below
            ' keep one invoice's sums out of the next.
            For countFifo As Integer = 0 To rsTempFifo.Rows.Count - 1
                sNoOrder = 0
                sNoOrderStr = ""
                ' sNoOrderStr is the order number as text. It is spliced unquoted into the queries
                ' on orderin and orderindetail, so it must be numeric.
                sNoOrderStr = rsTempFifo.Rows(countFifo).Item("sno")
                ' sNoOrder holds the order's pcode, the party, not its sno. It is used as the
                ' party in the discount lookup, the cash entries and the invoice header.
                sNoOrder = rsTempFifo.Rows(countFifo).Item("pcode")
                ' rs holds the header row of this order. Only row 0 is read from it later, for
                ' salespersonno and the WebToSale update.
                sqlquery = "select * from orderin where sno =" & sNoOrderStr
                rs = asFillDataTable(sqlquery, asCon)

                rec = 0
                recinvSeriesname = ""
                recinvNumber = ""
                recInvno = ""

                ' The table names are set again for every order, so each invoice's lines go into
                ' saledetail and its header into sale.
                sqltable = "sale"
                sqltable1 = "saledetail"

                asNextBillNo = 0
                ' One invoice number is taken per order before any line is written. It ends in
                ' JK_AcceptSale at 1373 or JK_RejectSale at 1407.
                recInvno = invoiceMain.pmsGenerateInvoiceNoString(asCon.ConnectionString, asCon2.ConnectionString, seriesName, asInvDate, "123456")
                ' The numeric part is the invoice number with the series text removed. Example:
                ' series "A" and "A105" give 105. A remainder that is not numeric throws on the
                ' assignment to Long.
                asNextBillNo = If(String.IsNullOrEmpty(seriesName), recInvno, recInvno.Replace(seriesName, ""))
                ' recinvSeriesname and recinvNumber are the two halves written into SERIESNAME and
                ' CSNO, and they are used to move the invmaxno row. Example: series "A" and number
                ' "A105" give "A" and "105".
                recinvSeriesname = seriesName
                recinvNumber = asNextBillNo.ToString()
                ' currentDate is today's date. Two of the stock queries read it while the rest
                ' call Now.Date directly, which gives the same date unless the run crosses
                ' midnight.
                currentDate = Now.Date
                tempField = ""
                tempVal = ""
                tempCount = 0
                ' Gross, tax and discount are running sums over every sale line of this invoice.
                ' The net total and round-off are recomputed from them after each line, so the
                ' values left after the last line are the ones written to the header and the
                ' receipt.
                totalGross = 0
                totalTax = 0
                totalDiscount = 0
                netTotal = 0
                roundOffAmt = 0
                ' NetItem becomes NOITEM in the header, and TotalNetItem decides between accepting
                ' and rejecting the number. Both rise by one for each sale line written, in all
                ' three loops.
                NetItem = 0
                TotalNetItem = 0
                netRemarks = ""
                ' asPartyCode is a String, so the 0 and then the Long party code are both stored
                ' as text before being passed to the rate conversion.
                asPartyCode = 0
                ' From here asPartyCode holds the party code for SaleRateInclusiveRateSale.
                asPartyCode = sNoOrder
                rs_tbl = New DataTable

                'category wise sale from order entry
                If CatType = -1 Then
                    ' The left join to product only supplies pname for the sort. An order line
                    ' whose product row is missing is still returned here.
                    sqlquery = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)left join product on product.pno1 =orderindetail.pno1)  where orderin.sno=" & sNoOrderStr & " and quantity>releaseqty   order by product.pname ASC"
                ElseIf CatType = 1 Then
                    ' A null category is treated as 0. Lines of uncategorised products, and lines
                    ' with no product row at all, fall into category type 1.
                    sqlquery = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)  left join product on orderindetail.pno1=product.pno1)  where orderin.sno=" & sNoOrderStr & " AND orderindetail.quantity>orderindetail.releaseqty and  iif(Product.gstProdCategory is null,0,Product.gstProdCategory) in (1,0) order by product.pname ASC"
                ElseIf CatType = 2 Then
                    ' Here the category must be 2 or 3 outright. A null category, including one
                    ' from a missing product row, fails the test and the line is left out.
                    sqlquery = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)  left join product on orderindetail.pno1=product.pno1)  where orderin.sno=" & sNoOrderStr & " AND orderindetail.quantity>orderindetail.releaseqty and Product.gstProdCategory in (2,3) order by product.pname ASC"
                End If
                ' rs_tbl is the worklist for the batch pass, in product-name order. It holds only
                ' lines that still have an open quantity.
                rs_tbl = asFillDataTable(sqlquery, asCon)

                fs = False
                skippedCount = 0
                counter_ = 0
                rs_TEMP = New DataTable

                ' Each order line can yield several sale lines, one per stock row drawn. qty is
                ' its open quantity and orderQty sums what has already been drawn for it.
                For counter = 0 To rs_tbl.Rows.Count - 1
                    productCodeStr = "0"
                    productCodeStr = rs_tbl.Rows(counter).Item("pno1")
                    saleRate_ = rs_tbl.Rows(counter).Item("rate")
                    ' This is the still-open quantity of the line. Earlier conversions raised
                    ' ReleaseQty.
                    qty = rs_tbl.Rows(counter).Item("QUANTITY") - rs_tbl.Rows(counter).Item("ReleaseQty")
                    ' ToString turns a null batchno into an empty string, which sends the line
                    ' down the no-batch branch below.
                    batchNoOfOrder = rs_tbl.Rows(counter).Item("batchno").ToString()
                    ' posD is written into productpos of the sale line and passed to the godown
                    ' and tax detail calls. It is spliced unquoted into the insert, so it must be
                    ' numeric.
                    posD = rs_tbl.Rows(counter).Item("ProductPos")
                    ' orderQty must start at 0 for each order line, because the share taken from
                    ' each batch is worked out as qty minus orderQty.
                    orderQty = 0
                    freeQty_ = 0
                    orderDisc1 = 0
                    orderDisc2 = 0
                    rsDiscount = 0
                    exciseAmt = 0
                    stlnRemarks = ""
                    discLevel = 0
                    stlnMultiDisc = ""

                    ' A discount percentage on the order line wins. Only a 0 falls back to the
                    ' discount master for this party and product.
                    If rs_tbl.Rows(counter).Item("discountper") = 0 Then
                        ' The lookup is keyed by party code and product, not by order. Two orders
                        ' for one party and product therefore get the same master discount.
                        discountValues = DiscountMasterDistribution_ReturnVal(asCon, sNoOrder, rs_tbl.Rows(counter).Item("pno1"))
                        If WSR = 1 Then
                            DiscFieldVal = discountValues("dis")
                        Else
                            DiscFieldVal = discountValues("Dis1")
                        End If
                        ' Val turns non-numeric entries into 0, so a level with no usable number
                        ' adds nothing to the two-level text below.
                        chkPerDisc = Val(discountValues("dis"))
                        disc1Val = Val(discountValues("Dis1"))
                        disc2Val = Val(discountValues("dis2"))
                        rsDisVal = Val(discountValues("RsDis"))
                        discLevel = 0
                        multiDiscText = ""
                        ' When this parameter is True, the percentage chosen above is replaced by
                        ' MultiDisc applied to the two-level text. The cash or credit column
                        ' choice then no longer decides the line's discount.
                        If paramTable.Rows(0).Item("multidiscount") = True Then
                            ' orderDisc1 and orderDisc2 are 0 at this point, so the text is the
                            ' master's two levels. For example, 10 and 5 give "10+5".
                            multiDiscText = CStr(Val(orderDisc1) + Val(disc1Val)) & "+" & CStr(Val(orderDisc2) + Val(disc2Val))
                            ' stlnMultiDisc keeps the two-level text for stlnchkDisc later. It
                            ' stays empty when the order line carries its own percentage.
                            stlnMultiDisc = multiDiscText
                            DiscFieldVal = MultiDisc(multiDiscText)
                        End If
                    Else
                        ' The order line's own percentage is used unchanged, and no multi-discount
                        ' text is built for it.
                        DiscFieldVal = rs_tbl.Rows(counter).Item("discountper")
                    End If

                    ' stockTable is recreated for each order line, so no row from the previous
                    ' line's stock read is reused.
                    stockTable = New DataTable

                    'checks batchno is present in order
                    If batchNoOfOrder.Trim() <> "" Then
                        ' Without negative billing, the ordered batch is sought at any quantity.
                        ' Whether it has stock is judged in the loop, not in SQL.
                        If negpbill = 0 Then
                            ' In Access SQL And binds tighter than Or. This returns the ordered
                            ' batch when it is unexpired, plus every batch of the product that has
                            ' no expiry date, whatever its batch number. The filter at 329 and the
                            ' skip at 333 narrow that set back down.
                            sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And batchno='" & asSqlText(batchNoOfOrder) & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And ExpDate is Null"
                        Else
                            ' This flag chooses between queries that only require stock above zero
                            ' and queries that require a batch to hold the whole open quantity.
                            If releaseNotCheckFlg = 1 Then
                                If paramTable.Rows(0).Item("negativebilling") = False Then
                                    ' Both halves of the Or require Quantity above zero, so an
                                    ' ordered batch that is empty or negative gets no row here.
                                    sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And batchno='" & asSqlText(batchNoOfOrder) & "' And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And Quantity > (0) And ExpDate is Null"
                                Else
                                    ' The parentheses keep the batch test in both halves. Only the
                                    ' ordered batch is returned, unexpired or without expiry, at
                                    ' any quantity.
                                    sqlquery = "Select * From Stock Where (Pno1 = (" & Val(productCodeStr) & ") And batchno='" & asSqlText(batchNoOfOrder) & "'  And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(productCodeStr) & ") and batchno='" & asSqlText(batchNoOfOrder) & "'  And ExpDate is Null)"
                                End If
                            Else
                                'if stock is more than orderqty
                                If paramTable.Rows(0).Item("negativebilling") = False Then
                                    ' Only batches that hold the whole open quantity are returned,
                                    ' so this path never splits a line across batches.
                                    sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And batchno='" & asSqlText(batchNoOfOrder) & "' And Quantity >= (" & Val(qty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And Quantity >= (" & Val(qty) & ") And ExpDate Is Null"
                                Else
                                    ' This returns the same set as the parenthesised query above:
                                    ' only the ordered batch, at any quantity.
                                    sqlquery = "Select * From Stock Where (Pno1 = (" & Val(productCodeStr) & ") And batchno='" & asSqlText(batchNoOfOrder) & "' And ExpDate > #" & Format(currentDate, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(productCodeStr) & ") and batchno='" & asSqlText(batchNoOfOrder) & "' And ExpDate Is Null)"
                                End If
                            End If
                        End If
                    Else
                        ' Lines without a batch number may draw from any unexpired or undated
                        ' batch of the product.
                        If negpbill = 0 Then
                            ' Without negative billing, the batch with the most stock is used
                            ' first, and the oldest entry breaks ties.
                            sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And ExpDate is Null Order BY Quantity DESC,entdate"
                        Else
                            If releaseNotCheckFlg = 1 Then
                                If paramTable.Rows(0).Item("negativebilling") = False Then
                                    sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And Quantity > (0) And ExpDate is Null Order BY entdate"
                                Else
                                    ' Without parentheses, And binds first. Unexpired batches need
                                    ' stock above zero, while batches without an expiry date come
                                    ' back at any quantity.
                                    sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ")  And ExpDate is Null Order BY entdate"
                                End If
                            Else
                                'if stock is more than orderqty
                                If paramTable.Rows(0).Item("negativebilling") = False Then
                                    ' Only batches that can cover the whole open quantity are
                                    ' returned, earliest entdate first, so the line is normally
                                    ' billed from the first row.
                                    sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And Quantity >= (" & Val(qty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And Quantity >= (" & Val(qty) & ") And ExpDate Is Null Order BY entdate"
                                Else
                                    ' In negative billing the oldest entry is used first, and the
                                    ' higher quantity breaks ties.
                                    sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And ExpDate > #" & Format(currentDate, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And ExpDate Is Null Order BY entdate ASC,Quantity DESC"
                                End If
                            End If
                        End If
                    End If

                    ' taxfieldName is the order line's taxper. It is the tax key passed to the
                    ' rate conversion, TaxCal and TaxCal_NET, and it is stored as the sale line's
                    ' taxper text.
                    taxfieldName = rs_tbl.Rows(counter).Item("taxper")
                    ' The row order returned here is the order in which batches are drawn for this
                    ' line.
                    stockTable = asFillDataTable(sqlquery, asCon)
                    ' A product with no matching stock row gives chkcnt 0, and its order line gets
                    ' no sale line in this pass.
                    chkcnt = stockTable.Rows.Count

                    ' Lines with a batch number go through the first loop, which bills only the
                    ' ordered batch when it is present. Other lines go through the second loop,
                    ' which walks every returned row.
                    If batchNoOfOrder <> "" Then
                        ' rowNoArr holds the stock rows of the ordered batch. When it is present,
                        ' the loop below bills only that batch. When it is absent (expired or no
                        ' row), the loop falls through to the other returned rows, the no-expiry
                        ' batches.
                        rowNoArr = stockTable.Select("batchno='" & asSqlText(batchNoOfOrder) & "'")
                        ' With no rows, the line stays open and gets no sale line in this loop.
                        ' The leftover pass may still pick it up.
                        If chkcnt > 0 Then
                            skippedCount = 0
                            For counter12 = 0 To stockTable.Rows.Count - 1
                                If batchNoOfOrder <> stockTable.Rows(counter12).Item("batchno") And rowNoArr.Length > 0 Then
                                    Continue For
                                End If
                                ' fs is worked out afresh for each stock row and only becomes True
                                ' when negative billing is on.
                                fs = False
                                ' The batch's salerate replaces the order line's rate, so the rate
                                ' stored on the order line is not what this loop bills.
                                saleRate_ = stockTable.Rows(counter12).Item("salerate")
                                ' stk_FieldValue starts as the batch's stock and is adjusted below
                                ' only as a local figure.
                                stk_FieldValue = stockTable.Rows(counter12).Item("Quantity")

                                'partial sale from other batches
                                If negpbill = 1 And batchNoOfOrder <> "" Then
                                    ' Checks whether other batches exist by running the same SQL
                                    ' with every "batchno=" turned into "batchno<>". Any change to
                                    ' the spacing of "batchno=" in the queries above stops this
                                    ' replacement from matching.
                                    strQry1 = sqlquery.Replace("batchno=", "batchno<>")
                                    ' Only the row count of tmpTable1 is used, and any row at all
                                    ' sets fs to True.
                                    tmpTable1 = asFillDataTable(strQry1, asCon)
                                    If tmpTable1.Rows.Count > 0 Then
                                        fs = True
                                    End If
                                End If

                                If paramTable.Rows(0).Item("negativebilling") = False Then
                                    ' When other batches exist, an ordered batch at exactly zero
                                    ' is passed over.
                                    If fs = True And stk_FieldValue = 0 Then
                                        Continue For
                                    End If
                                End If

                                If negpbill = 1 Then
                                    If paramTable.Rows(0).Item("negativebilling") = False Then
                                        If Val(stk_FieldValue) <= 0 Then
                                            ' Turns zero or negative stock into a positive figure
                                            ' so the batch passes the > 0 test at 382. For
                                            ' example, -3 becomes 4 and 0 becomes 1. The figure
                                            ' only gates the batch and caps db_Qty at 428. Nothing
                                            ' here changes the stock row.
                                            stk_FieldValue = Val(stk_FieldValue) * -1 + 1
                                        End If
                                    Else
                                        If Val(stk_FieldValue) <= 0 Then
                                            ' With negative billing allowed, a batch at zero or
                                            ' below is treated as holding exactly the open
                                            ' quantity, so the whole open quantity can be billed
                                            ' from it.
                                            stk_FieldValue = qty
                                        End If
                                    End If
                                End If

                                If negpbill = 0 Then
                                    ' Without negative billing only strictly negative stock is
                                    ' flipped. Zero stays zero and is skipped at 382.
                                    If Val(stk_FieldValue) < 0 Then
                                        stk_FieldValue = Val(stk_FieldValue) * -1 + 1
                                    End If
                                    If Val(stk_FieldValue) < qty Then
                                        stk_FieldValue = stk_FieldValue
                                    End If
                                End If

                                If Val(stk_FieldValue) = 0 Then
                                    If negpbill = 0 Then
                                        stk_FieldValue = stk_FieldValue
                                    End If
                                End If

                                ' Only a row whose adjusted stock figure is above zero produces a
                                ' sale line. Any other row only raises skippedCount.
                                If Val(stk_FieldValue) > 0 Then
                                    ' A zero rate is read again from the same column and formatted
                                    ' to two decimals. For example, 12.5 becomes "12.50", and null
                                    ' becomes "0.00".
                                    If saleRate_ = 0 Then
                                        ' A null Salerate counts as 0.
                                        saleRate_ = Format(IIf(IsDBNull(stockTable.Rows(counter12).Item("Salerate")), 0, stockTable.Rows(counter12).Item("Salerate")), "########0.00")
                                    End If

                                    ' productCode_ is the numeric product number. It is used
                                    ' unquoted in the insert, in the stock and release updates and
                                    ' in the product lookup.
                                    productCode_ = Val(productCodeStr)
                                    batchno_ = stockTable.Rows(counter12).Item("Batchno")
                                    ' mrp_ is two-decimal text, so 30 becomes "30.00". Val(mrp_)
                                    ' converts it back for the rate lookup, while TaxCal,
                                    ' TaxCal_NET and the insert receive the text itself.
                                    mrp_ = Format(stockTable.Rows(counter12).Item("mrp"), "########0.00")
                                    tempMinMRp = Format(stockTable.Rows(counter12).Item("mrp"), "########0.00")

                                    ' The result is cleared first, so a converted rate from an
                                    ' earlier row is not reused when this call returns nothing
                                    ' usable.
                                    SaleRateInclToExclRate = ""
                                    ' A positive result from SaleRateInclusiveRateSale replaces
                                    ' the stock rate. Zero or non-numeric text keeps the stock
                                    ' rate.
                                    SaleRateInclToExclRate = SaleRateInclusiveRateSale(taxfieldName, saleRate_, productCode_, batchno_, asPartyCode, Val(mrp_), asCon, paramTable.Rows(0).Item("decimalupto"))
                                    If Val(SaleRateInclToExclRate) > 0 Then
                                        saleRate_ = Val(SaleRateInclToExclRate)
                                    End If
                                    'find decimal no from upto
                                    tempUpTo = Val(saleRate_)
                                    ' The rate is cut to the configured decimalupto before any
                                    ' amount is worked out. sg_rate is both the charged rate and
                                    ' the value stored as rate.
                                    tempDecimalUpTo = as_DecimalUpto24Num(tempUpTo, paramTable.Rows(0).Item("decimalupto"))
                                    sg_rate = tempDecimalUpTo

                                    ' Without negative billing, each batch gives at most what the
                                    ' line still needs, so the batches of one line add up to no
                                    ' more than the open quantity.
                                    If negpbill = 0 Then
                                        ' A batch at zero or below counts as able to cover the
                                        ' open quantity.
                                        If stockTable.Rows(counter12).Item("Quantity") > 0 Then
                                            temp_qty = stockTable.Rows(counter12).Item("Quantity")
                                            If Val(temp_qty) < qty Then
                                                temp_qty = temp_qty
                                            End If
                                        Else
                                            temp_qty = qty
                                        End If

                                        ' batBal is what is still open on this order line after
                                        ' earlier batches. The batch gives the smaller of its
                                        ' stock and batBal. Example: qty 25 with batches of 10
                                        ' then 30 gives 10 (is_last 0), then 15 (is_last 5).
                                        batBal = Val(qty) - Val(orderQty)

                                        If Val(temp_qty) < Val(batBal) Then
                                            db_Qty = temp_qty
                                            ' is_last records whether this batch covered the rest
                                            ' of the line (5) or only part of it (0).
                                            is_last = 0
                                        Else
                                            db_Qty = batBal
                                            is_last = 5
                                        End If
                                        ' The "0.00##" pattern keeps at most four decimals and
                                        ' rounds. For example, 2.123456 becomes 2.1235. Val then
                                        ' turns the text back into a number for the sums below.
                                        db_Qty = Format(Val(db_Qty), "########0.00##")
                                        db_Qty = Val(db_Qty)
                                        ' Free units start at zero. Only a scheme below can set
                                        ' them.
                                        db_BatQty = 0
                                    Else
                                        ' With negative billing no remainder is tracked. Each
                                        ' billed batch of a batch-bound line takes the whole open
                                        ' quantity unless the cap for other batches applies.
                                        If fs = True Then
                                            If paramTable.Rows(0).Item("negativebilling") = False Then
                                                ' When other batches exist and negative billing is
                                                ' off, the line is capped at the flipped stock
                                                ' figure. Otherwise the whole open quantity is
                                                ' billed from this batch.
                                                If qty > stk_FieldValue Then
                                                    db_Qty = Format(Val(stk_FieldValue), "########0.00##")
                                                Else
                                                    db_Qty = Format(Val(qty), "########0.00##")
                                                End If
                                            Else
                                                db_Qty = Format(Val(qty), "########0.00##")
                                            End If
                                        Else
                                            db_Qty = Format(Val(qty), "########0.00##")
                                        End If
                                        db_Qty = Val(db_Qty)
                                        db_BatQty = 0
                                        ' is_last is 5 on every negative-billing row.
                                        is_last = 5
                                    End If

                                    ' orderQty totals what was taken from batches for this order
                                    ' line and is reset for each line. It is counted before the
                                    ' scheme split, so free units are included.
                                    orderQty = Val(orderQty) + Val(db_Qty)

                                    ' Party-product schemes are looked up with this order's party,
                                    ' the product and the units about to be billed. The same
                                    ' product can therefore get a different scheme for another
                                    ' party or quantity.
                                    If Val(AutoSchemeSaleFrom) = 2 Then
                                        scheme_ = Sk_PartyProductScheme(asCon, sNoOrder, productCodeStr, db_Qty, Now.Date, 0, 0)
                                    Else
                                        ' A stock scheme comes from the batch row itself. A null
                                        ' becomes empty text, which skips the split below.
                                        scheme_ = IIf(IsDBNull(stockTable.Rows(counter12).Item("Scheme")), "", stockTable.Rows(counter12).Item("Scheme"))
                                    End If

                                    ' Leading and trailing spaces are ignored, so a scheme of only
                                    ' spaces counts as none.
                                    If LTrim(RTrim(scheme_)) <> "" Then
                                        If AutoSchemeSaleFrom = 2 Then
                                            ' This is the party-product scheme path. The scheme
                                            ' value and db_Qty give the free units, and the paid
                                            ' units are reduced by the same number.
                                            db_BatQty = Val(scheme_) / (Val(db_Qty) + Val(scheme_)) * 100
                                            ' Fix cuts the free figure toward zero. Example: a
                                            ' scheme value of 2 with db_Qty 18 gives 2 / 20 * 100
                                            ' = 10, so 10 units become free and 8 stay paid.
                                            db_BatQty = Fix(Val(db_BatQty))
                                            db_Qty = Val(db_Qty) - Val(db_BatQty)
                                        Else
                                            ' A scheme text of "0" means no scheme, and the split
                                            ' is left out.
                                            If scheme_ <> "0" And scheme_ <> "" Then
                                                ' A stock scheme is "paid+free" text. Text without a
                                                ' "+" is read as having no free part.
                                                schArr = Split(scheme_ & "+", "+")
                                                ' Appending "+" means the split always has at least
                                                ' two parts, so schArr(1) exists even for text like
                                                ' "10".
                                                qty_ = Val(schArr(0))
                                                sch_qty_ = Val(schArr(1))
                                                ' The free split applies only when db_Qty is above
                                                ' the scheme's paid figure. Otherwise every unit is
                                                ' billed as paid and the free quantity stays 0.
                                                If Val(db_Qty) > Val(qty_) Then
                                                    ' dividend_ is the size of one scheme round, paid
                                                    ' units plus free units.
                                                    dividend_ = Val(qty_) + Val(sch_qty_)
                                                    quotent_ = Val(db_Qty) / Val(dividend_)
                                                    quotent_ = Fix(Val(quotent_))
                                                    ' Whole scheme rounds set the split, and the
                                                    ' leftover units are billed as paid. Example: scheme
                                                    ' "10+2" and db_Qty 30 give a dividend of 12 and a
                                                    ' quotient of 2, so 20 paid plus 4 free, with 6 left
                                                    ' over. The result is 26 paid and 4 free, and the
                                                    ' total is still 30.
                                                    mult_ = Val(qty_) * Val(quotent_)
                                                    mult2_ = Val(sch_qty_) * Val(quotent_)
                                                    add_ = Val(mult_) + Val(mult2_)
                                                    remainning_ = Val(db_Qty) - Val(add_)
                                                    mult_ = Val(mult_) + Val(remainning_)
                                                    db_Qty = Val(mult_)
                                                    db_BatQty = Val(mult2_)
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' tempUnitQty becomes the quantity column and tempBatUnitQty
                                    ' the freequantity column. Their sum is what leaves stock and
                                    ' is released on the order line.
                                    tempUnitQty = Val(db_Qty)
                                    tempBatUnitQty = Val(db_BatQty)

                                    ' Only paid units are charged. Free units reach the tax call
                                    ' and the stock reduction but add nothing to the amount.
                                    tempAmount = Val(db_Qty) * Val(sg_rate)
                                    ' Amounts are rounded to two decimals as text before they are
                                    ' summed or written.
                                    tempAmount = Format(Val(tempAmount), "########0.00")
                                    netSaleValue = netSaleValue + tempAmount
                                    stlnGrAmt = Format(Val(tempAmount), "########0.00")

                                    'Discount Cal
                                    tempDiscount = Val(tempAmount) * Val(DiscFieldVal) / 100
                                    ' The percentage applies to the paid amount only. Example:
                                    ' 50.00 at 5 percent gives 2.50.
                                    tempDiscount = Format(Val(tempDiscount), "########0.00")
                                    ' tempDiscount_ is the percentage as two-decimal text. It goes
                                    ' into discountper and is passed to TaxCal_NET.
                                    tempDiscount_ = Format(Val(DiscFieldVal), "########0.00")
                                    tempDiscount = Format(Val(tempDiscount), "########0.00")
                                    Disc_Amt = Format(Val(tempDiscount), "########0.00")

                                    stlnTaxPerLocal = taxfieldName
                                    If multidiscount = 1 Then
                                        stlnchkDisc = stlnMultiDisc
                                    Else
                                        stlnchkDisc = " "
                                    End If

                                    'tax cal
                                    tempTax = TaxCal(sg_rate, mrp_, db_Qty, db_BatQty, DiscFieldVal, taxfieldName, 0, 0, 0, 0, asCon)
                                    ' The tax from TaxCal is rounded to two decimals. The same
                                    ' figure goes into the line's tax, its net amount and the
                                    ' invoice's tax total.
                                    tempTax = Format(Val(tempTax), "########0.00")
                                    stlnTax = Format(Val(tempTax), "########0.00")

                                    ' The scheme text is stored on the line only for stock
                                    ' schemes.
                                    If AutoSchemeSaleFrom = 1 Then
                                        ' Only the exact value 1 stores the stock scheme text on
                                        ' the line. The party-scheme setting stores a single
                                        ' space.
                                        stlnScheme = scheme_
                                    Else
                                        stlnScheme = " "
                                    End If

                                    scheme_Amt = Format(Val(schemeAmount), "########0.00")
                                    ' rsCalAmt is the per-unit rupee discount times the paid
                                    ' units. Example: 0.50 on 10 units gives 5.00.
                                    rsCalAmt = Val(rsDiscount) * Val(db_Qty)
                                    stlnDiscountRs = Format(Val(rsDiscount), "########0.00")
                                    stlnRSCalamt = Format(Val(rsCalAmt), "########0.00")
                                    stlnItemCaldiscamt = Format(Val(itemCalDiscAmt), "########0.00")

                                    netRateValue = 0
                                    netAmountValue = 0
                                    ' The net rate spreads the net amount over paid plus free
                                    ' units. Example: 10 paid at 5.00 is 50.00. Add tax 2.50, take
                                    ' off a 2.50 discount and add 2 free units, and the result is
                                    ' 50.00 / 12 = 4.17.
                                    netRateValue = (Val(tempAmount) + Val(stlnTax) - (Val(Disc_Amt) + Val(stlnRSCalamt) + Val(stlnItemCaldiscamt))) / (Val(tempUnitQty) + Val(tempBatUnitQty))
                                    stlnNetRate = Format(Val(netRateValue), "########0.00")
                                    netAmountValue = Val(tempAmount) + Val(stlnTax) - (Val(Disc_Amt) + Val(stlnRSCalamt) + Val(stlnItemCaldiscamt))
                                    stlnNetAmount = Format(Val(netAmountValue), "########0.00")

                                    ' The invoice sums take the rounded line figures, so the
                                    ' header totals match the sum of the written lines.
                                    totalGross += Val(tempAmount)
                                    totalTax += Val(tempTax)
                                    totalDiscount += Val(tempDiscount)

                                    ' The order line's four discount percentages and amounts are
                                    ' copied onto the sale line. A null in any of them fails the
                                    ' Double assignment.
                                    sqlquery = "Select discount1,discount2,discount3,discount4,discount1Amt,Discount2Amt,Discount3Amt,Discount4Amt from OrderIndetail WHERE sno = " & rs_tbl.Rows(counter).Item("sno") & " and pno1=" & productCode_ & " and autoinc=" & rs_tbl.Rows(counter).Item("autoinc")
                                    ' The four discount levels are read again for the exact order
                                    ' line, matched on sno, product and autoinc, so a product that
                                    ' appears twice on one order keeps each line's own levels.
                                    Dim table_Dist As DataTable = asFillDataTable(sqlquery, asCon)

                                    Dim table_discount1 As Double = 0
                                    Dim table_discount2 As Double = 0
                                    Dim table_discount3 As Double = 0
                                    Dim table_discount4 As Double = 0

                                    Dim table_discount1Amt As Double = 0
                                    Dim table_Discount2Amt As Double = 0
                                    Dim table_Discount3Amt As Double = 0
                                    Dim table_Discount4Amt As Double = 0

                                    ' If the order line is not found, all eight discount columns
                                    ' are written as 0.
                                    If Not (table_Dist Is Nothing) Then
                                        If (table_Dist.Rows.Count > 0) Then
                                            table_discount1 = table_Dist.Rows(0).Item("discount1")
                                            table_discount2 = table_Dist.Rows(0).Item("discount2")
                                            table_discount3 = table_Dist.Rows(0).Item("discount3")
                                            table_discount4 = table_Dist.Rows(0).Item("discount4")

                                            table_discount1Amt = table_Dist.Rows(0).Item("discount1Amt")
                                            table_Discount2Amt = table_Dist.Rows(0).Item("Discount2Amt")
                                            table_Discount3Amt = table_Dist.Rows(0).Item("Discount3Amt")
                                            table_Discount4Amt = table_Dist.Rows(0).Item("Discount4Amt")
                                        End If
                                    End If

                                    ' Column order matters here. excise takes scheme_Amt, discount
                                    ' takes the discount amount and discountper the percentage,
                                    ' rscalamtdis repeats discountrs, and orderno takes the order
                                    ' sno. Numbers are placed as formatted text, so they need "."
                                    ' as the decimal separator.
                                    sqlquery = "insert into " & sqltable1 & " (invno,pno1,batchno,quantity,freequantity,taxper,tax,rate,mrp,amount,netrate,NETAMOUNT,scheme,type,excise, discountrs,rscalamt,rscalamtdis,productpos,orderno,discount,discountper, DISCOUNT1, discount2,discount3,discount4,discount1Amt,Discount2Amt,Discount3Amt,Discount4Amt) values('" & asSqlText(recInvno) & "'," & productCode_ & ",'" & asSqlText(batchno_) & "'," & tempUnitQty & "," & tempBatUnitQty & ",'" & asSqlText(stlnTaxPerLocal) & "'," & stlnTax & "," & sg_rate & "," & mrp_ & "," & tempAmount & "," & stlnNetRate & "," & stlnNetAmount & ",'" & asSqlText(stlnScheme) & "','SALE'," & scheme_Amt & "," & stlnDiscountRs & "," & stlnRSCalamt & "," & stlnDiscountRs & "," & posD & "," & rs_tbl.Rows(counter).Item("sno") & "," & Disc_Amt & "," & tempDiscount_ & "," & table_discount1 & "," & table_discount2 & "," & table_discount3 & "," & table_discount4 & "," & table_discount1Amt & "," & table_Discount2Amt & "," & table_Discount3Amt & "," & table_Discount4Amt & "  )"
                                    ' The sale line is written first. Stock, godown and order
                                    ' release are then updated, in that order, for each billed
                                    ' row.
                                    asRunInsertUpdateQuery(sqlquery, asCon)
                                    NetItem = NetItem + 1

                                    'update in stock
                                    sqlquery = "UPDATE STOCK SET QUANTITY=QUANTITY- " & tempUnitQty + tempBatUnitQty & " WHERE BATCHNO='" & asSqlText(batchno_) & "' AND PNO1=" & productCode_
                                    ' Paid and free units both leave stock, so 26 paid and 4 free
                                    ' take 30. Every stock row with this product and batch number
                                    ' is reduced.
                                    asRunInsertUpdateQuery(sqlquery, asCon)
                                    'Godown Level
                                    asApplyGodownForConvertedSale(asCon, rs_tbl.Rows(counter), recInvno, productCode_, batchno_, tempUnitQty + tempBatUnitQty, posD)

                                    'order release update
                                    sqlquery = "update orderindetail set releaseqty=releaseqty+" & (tempUnitQty + tempBatUnitQty).ToString() & " where sno=" & rs_tbl.Rows(counter).Item("sno") & " and pno1=" & productCode_ & " and autoinc=" & rs_tbl.Rows(counter).Item("autoinc")
                                    ' Raising releaseqty takes the line out of later
                                    ' quantity>releaseqty reads. That includes the leftover pass
                                    ' and any repeat pass over the same order.
                                    asRunInsertUpdateQuery(sqlquery, asCon)

                                    stlnGstMaster = String.Empty
                                    sqlquery = "SELECT product.pname,stock.batchno,product.pno1  from (product left join stock on product.pno1 = stock.pno1) WHERE product.pno1 = " & Val(productCode_) & ""
                                    ' The product name is read only to label the tax detail row.
                                    ' If there is no product row, the name from an earlier line is
                                    ' kept.
                                    rs_TEMP = Common.pmsFillDataTable("Select * from product Where Pno1 = " & Val(productCode_) & "", asCon.ConnectionString)
                                    If Not rs_TEMP Is Nothing AndAlso rs_TEMP.Rows.Count > 0 Then
                                        productName = rs_TEMP.Rows(0).Item("pname")
                                    End If

                                    'calculate tax
                                    Common.ADOStrcnn = asCon.ConnectionString
                                    ' TaxCal_NET reads Common.ADOStrcnn, which is why it is set
                                    ' just above. stlnGstMaster is cleared first so that no
                                    ' earlier line's value is passed on unless this call sets it.
                                    Common.TaxCal_NET(sg_rate, mrp_, tempUnitQty, tempBatUnitQty, tempDiscount_, stlnTaxPerLocal, 0, 0, 0, 0, 0, 0, 0, stlnGstMaster, True)

                                    ' Tax detail rows build up on the shared Common.pmsfrmtax and
                                    ' are saved once per invoice at 1259.
                                    mdlTaxDetails.pmsSetTaxDetails(Common.pmsfrmtax, "SALE", recInvno, "", productName, CInt(Val(productCode_)), batchno_, CInt(Val(posD)), stlnGstMaster)

                                    'rounded off
                                    netTotal = totalGross + totalTax - totalDiscount
                                    ' netAmt_tmp is the unrounded total as two-decimal text, and
                                    ' the round-off below is measured from it.
                                    netAmt_tmp = Format(netTotal, "#######0.00")
                                    netAmt = Fix(Val(Format(netTotal, "#######0.00")))
                                    ' The total rounds to the nearest whole unit, and exact halves
                                    ' go up. For 123.45: Fix gives 123, plus 0.5 gives 123.5,
                                    ' which is above 123.45, so the result is 123 and the
                                    ' round-off is -0.45. For 123.60 the result is 124 and the
                                    ' round-off is 0.40.
                                    netAmt = netAmt + 0.5
                                    If Val(netAmt) > netTotal Then
                                        netAmt = netAmt - 0.5
                                    Else
                                        netAmt = netAmt + 0.5
                                    End If
                                    ' netTotal is overwritten with the rounded figure, but the
                                    ' next line recomputes it from the unrounded sums, so the
                                    ' rounding never builds up across lines.
                                    netTotal = Val(netAmt)
                                    ' roundOffAmt is the rounded total minus the two-decimal
                                    ' total, for example 124 - 123.60 = 0.40. It is written to
                                    ' ROUNDEDOFF in the header.
                                    roundOffAmt = Val(netAmt) - Val(netAmt_tmp)
                                    roundOffAmt = Val(Format(roundOffAmt, "########0.00"))

                                    TotalNetItem = TotalNetItem + 1
                                Else
                                    ' A row with no positive stock figure produces no sale line.
                                    skippedCount = skippedCount + 1
                                End If
                            Next
                        End If
                    Else
                        ' Lines without a batch number walk every returned stock row in query
                        ' order. The walk ends when a row yields no paid units or the rows run
                        ' out.
                        If chkcnt > 0 Then
                            fs = False
                            rowCountVal = 0
                            rowCounter = 0
                            ' rowCountVal and rowCounter let the branch at 678 spot the final
                            ' stock row.
                            For counter13 = 0 To stockTable.Rows.Count - 1
                                ' As in the batch-bound loop, the batch's salerate replaces the
                                ' order line's rate.
                                saleRate_ = stockTable.Rows(counter13).Item("salerate")
                                stk_FieldValue = stockTable.Rows(counter13).Item("Quantity")
                                ' rowCountVal is the same on every row. It is set inside the loop
                                ' only so the last-row test can compare it with rowCounter.
                                rowCountVal = stockTable.Rows.Count
                                rowCounter += 1

                                'Negative Billing
                                If negpbill = 1 Then
                                    ' When negative billing is on, a batch at zero or below always
                                    ' gets the flipped figure in this loop, so every returned row
                                    ' passes the positive test. For example, 0 becomes 1 and -5
                                    ' becomes 6.
                                    If Val(stk_FieldValue) <= 0 Then
                                        stk_FieldValue = Val(stk_FieldValue) * -1 + 1
                                    End If
                                End If

                                If negpbill = 0 Then
                                    If Val(stk_FieldValue) < 0 Then
                                        stk_FieldValue = Val(stk_FieldValue) * -1 + 1
                                    End If
                                    If Val(stk_FieldValue) < qty Then
                                        stk_FieldValue = stk_FieldValue
                                    End If
                                End If

                                If Val(stk_FieldValue) = 0 Then
                                    If negpbill = 0 Then
                                        stk_FieldValue = stk_FieldValue
                                    End If
                                End If

                                If Val(stk_FieldValue) > 0 Then
                                    If saleRate_ = 0 Then
                                        saleRate_ = Format(IIf(IsDBNull(stockTable.Rows(counter13).Item("Salerate")), 0, stockTable.Rows(counter13).Item("Salerate")), "########0.00")
                                    End If

                                    productCode_ = Val(productCodeStr)
                                    batchno_ = stockTable.Rows(counter13).Item("Batchno")
                                    mrp_ = Format(stockTable.Rows(counter13).Item("mrp"), "########0.00")
                                    tempMinMRp = Format(stockTable.Rows(counter13).Item("mrp"), "########0.00")

                                    SaleRateInclToExclRate = ""
                                    SaleRateInclToExclRate = SaleRateInclusiveRateSale(taxfieldName, saleRate_, productCode_, batchno_, asPartyCode, Val(mrp_), asCon, paramTable.Rows(0).Item("decimalupto"))
                                    If Val(SaleRateInclToExclRate) > 0 Then
                                        saleRate_ = Val(SaleRateInclToExclRate)
                                    End If
                                    'find decimal no from upto
                                    tempUpTo = Val(saleRate_)
                                    tempDecimalUpTo = as_DecimalUpto24Num(tempUpTo, paramTable.Rows(0).Item("decimalupto"))
                                    sg_rate = tempDecimalUpTo

                                    If negpbill = 0 Then
                                        ' This has the same batch-or-remainder rule as 403 and
                                        ' 412.
                                        If stockTable.Rows(counter13).Item("Quantity") > 0 Then
                                            temp_qty = stockTable.Rows(counter13).Item("Quantity")
                                            If Val(temp_qty) < qty Then
                                                temp_qty = temp_qty
                                            End If
                                        Else
                                            temp_qty = qty
                                        End If

                                        ' batBal is what is still open after earlier rows of this
                                        ' line, as in the batch-bound loop. qty itself is not
                                        ' reduced here without negative billing.
                                        batBal = Val(qty) - Val(orderQty)

                                        If Val(temp_qty) < Val(batBal) Then
                                            db_Qty = temp_qty
                                            is_last = 0
                                        Else
                                            db_Qty = batBal
                                            is_last = 5
                                        End If
                                        db_Qty = Format(Val(db_Qty), "########0.00##")
                                        db_Qty = Val(db_Qty)
                                        db_BatQty = 0
                                    Else
                                        'last batch takes the remaining order qty
                                        If rowCountVal = rowCounter Then
                                            db_Qty = Format(Val(qty), "########0.00##")
                                        Else
                                            ' Rows before the last give the smaller of qty and the
                                            ' stock figure, and the last row takes whatever qty
                                            ' still holds. Example, with no scheme: qty 12 over
                                            ' rows of 5 and 3 gives 5, qty drops to 7, and the
                                            ' last row bills 7 although it shows 3.
                                            If qty < Val(stk_FieldValue) Then
                                                db_Qty = qty
                                            Else
                                                db_Qty = Format(Val(stk_FieldValue), "########0.00##")
                                            End If
                                        End If
                                        db_Qty = Val(db_Qty)
                                        db_BatQty = 0
                                        is_last = 5
                                    End If

                                    orderQty = Val(orderQty) + Val(db_Qty)

                                    If Val(AutoSchemeSaleFrom) = 2 Then
                                        scheme_ = Sk_PartyProductScheme(asCon, sNoOrder, productCodeStr, db_Qty, Now.Date, 0, 0)
                                    Else
                                        scheme_ = IIf(IsDBNull(stockTable.Rows(counter13).Item("Scheme")), "", stockTable.Rows(counter13).Item("Scheme"))
                                    End If

                                    If LTrim(RTrim(scheme_)) <> "" Then
                                        If AutoSchemeSaleFrom = 2 Then
                                            db_BatQty = Val(scheme_) / (Val(db_Qty) + Val(scheme_)) * 100
                                            db_BatQty = Fix(Val(db_BatQty))
                                            db_Qty = Val(db_Qty) - Val(db_BatQty)
                                        Else
                                            If scheme_ <> "0" And scheme_ <> "" Then
                                                schArr = Split(scheme_ & "+", "+")
                                                qty_ = Val(schArr(0))
                                                sch_qty_ = Val(schArr(1))
                                                If Val(db_Qty) > Val(qty_) Then
                                                    dividend_ = Val(qty_) + Val(sch_qty_)
                                                    quotent_ = Val(db_Qty) / Val(dividend_)
                                                    quotent_ = Fix(Val(quotent_))
                                                    mult_ = Val(qty_) * Val(quotent_)
                                                    mult2_ = Val(sch_qty_) * Val(quotent_)
                                                    add_ = Val(mult_) + Val(mult2_)
                                                    remainning_ = Val(db_Qty) - Val(add_)
                                                    mult_ = Val(mult_) + Val(remainning_)
                                                    db_Qty = Val(mult_)
                                                    db_BatQty = Val(mult2_)
                                                End If
                                            End If
                                        End If
                                    End If

                                    tempUnitQty = Val(db_Qty)
                                    ' A batch that yields no paid units ends the batch walk for
                                    ' this order line. This also keeps the rate division at 770
                                    ' from running on zero paid units.
                                    If tempUnitQty = 0 Then
                                        Exit For
                                    End If
                                    tempBatUnitQty = Val(db_BatQty)

                                    ' From here to the release update, the steps match the
                                    ' batch-bound loop: amount, discount, tax, net figures,
                                    ' insert, stock, godown and release.
                                    tempAmount = Val(db_Qty) * Val(sg_rate)
                                    tempAmount = Format(Val(tempAmount), "########0.00")
                                    netSaleValue = netSaleValue + tempAmount
                                    stlnGrAmt = Format(Val(tempAmount), "########0.00")

                                    'Discount Cal
                                    tempDiscount = Val(tempAmount) * Val(DiscFieldVal) / 100
                                    tempDiscount = Format(Val(tempDiscount), "########0.00")
                                    tempDiscount_ = Format(Val(DiscFieldVal), "########0.00")
                                    tempDiscount = Format(Val(tempDiscount), "########0.00")
                                    Disc_Amt = Format(Val(tempDiscount), "########0.00")

                                    stlnTaxPerLocal = taxfieldName
                                    If multidiscount = 1 Then
                                        stlnchkDisc = stlnMultiDisc
                                    Else
                                        stlnchkDisc = " "
                                    End If

                                    'tax cal
                                    tempTax = TaxCal(sg_rate, mrp_, db_Qty, db_BatQty, DiscFieldVal, taxfieldName, 0, 0, 0, 0, asCon)
                                    tempTax = Format(Val(tempTax), "########0.00")
                                    stlnTax = Format(Val(tempTax), "########0.00")

                                    If AutoSchemeSaleFrom = 1 Then
                                        stlnScheme = scheme_
                                    Else
                                        stlnScheme = " "
                                    End If

                                    scheme_Amt = Format(Val(schemeAmount), "########0.00")
                                    rsCalAmt = Val(rsDiscount) * Val(db_Qty)
                                    stlnDiscountRs = Format(Val(rsDiscount), "########0.00")
                                    stlnRSCalamt = Format(Val(rsCalAmt), "########0.00")
                                    stlnItemCaldiscamt = Format(Val(itemCalDiscAmt), "########0.00")

                                    netRateValue = 0
                                    netAmountValue = 0
                                    netRateValue = (Val(tempAmount) + Val(stlnTax) - (Val(Disc_Amt) + Val(stlnRSCalamt) + Val(stlnItemCaldiscamt))) / (Val(tempUnitQty) + Val(tempBatUnitQty))
                                    stlnNetRate = Format(Val(netRateValue), "########0.00")
                                    netAmountValue = Val(tempAmount) + Val(stlnTax) - (Val(Disc_Amt) + Val(stlnRSCalamt) + Val(stlnItemCaldiscamt))
                                    stlnNetAmount = Format(Val(netAmountValue), "########0.00")

                                    totalGross += Val(tempAmount)
                                    totalTax += Val(tempTax)
                                    totalDiscount += Val(tempDiscount)

                                    sqlquery = "Select discount1,discount2,discount3,discount4,discount1Amt,Discount2Amt,Discount3Amt,Discount4Amt from OrderIndetail WHERE sno = " & rs_tbl.Rows(counter).Item("sno") & " and pno1=" & productCode_ & " and autoinc=" & rs_tbl.Rows(counter).Item("autoinc")
                                    Dim table_Dist As DataTable = asFillDataTable(sqlquery, asCon)

                                    Dim table_discount1 As Double = 0
                                    Dim table_discount2 As Double = 0
                                    Dim table_discount3 As Double = 0
                                    Dim table_discount4 As Double = 0

                                    Dim table_discount1Amt As Double = 0
                                    Dim table_Discount2Amt As Double = 0
                                    Dim table_Discount3Amt As Double = 0
                                    Dim table_Discount4Amt As Double = 0

                                    If Not (table_Dist Is Nothing) Then
                                        If (table_Dist.Rows.Count > 0) Then
                                            table_discount1 = table_Dist.Rows(0).Item("discount1")
                                            table_discount2 = table_Dist.Rows(0).Item("discount2")
                                            table_discount3 = table_Dist.Rows(0).Item("discount3")
                                            table_discount4 = table_Dist.Rows(0).Item("discount4")

                                            table_discount1Amt = table_Dist.Rows(0).Item("discount1Amt")
                                            table_Discount2Amt = table_Dist.Rows(0).Item("Discount2Amt")
                                            table_Discount3Amt = table_Dist.Rows(0).Item("Discount3Amt")
                                            table_Discount4Amt = table_Dist.Rows(0).Item("Discount4Amt")
                                        End If
                                    End If

                                    ' The insert has the same columns in the same order as in the
                                    ' batch-bound loop. Only the source of the stock row differs.
                                    sqlquery = "insert into " & sqltable1 & " (invno,pno1,batchno,quantity,freequantity,taxper,tax,rate,mrp,amount,netrate,NETAMOUNT,scheme,type,excise, discountrs,rscalamt,rscalamtdis,productpos,orderno,discount,discountper, DISCOUNT1, discount2,discount3,discount4,discount1Amt,Discount2Amt,Discount3Amt,Discount4Amt) values('" & asSqlText(recInvno) & "'," & productCode_ & ",'" & asSqlText(batchno_) & "'," & tempUnitQty & "," & tempBatUnitQty & ",'" & asSqlText(stlnTaxPerLocal) & "'," & stlnTax & "," & sg_rate & "," & mrp_ & "," & tempAmount & "," & stlnNetRate & "," & stlnNetAmount & ",'" & asSqlText(stlnScheme) & "','SALE'," & scheme_Amt & "," & stlnDiscountRs & "," & stlnRSCalamt & "," & stlnDiscountRs & "," & posD & "," & rs_tbl.Rows(counter).Item("sno") & "," & Disc_Amt & "," & tempDiscount_ & "," & table_discount1 & "," & table_discount2 & "," & table_discount3 & "," & table_discount4 & "," & table_discount1Amt & "," & table_Discount2Amt & "," & table_Discount3Amt & "," & table_Discount4Amt & "  )"
                                    asRunInsertUpdateQuery(sqlquery, asCon)
                                    NetItem = NetItem + 1

                                    'update in stock
                                    sqlquery = "UPDATE STOCK SET QUANTITY=QUANTITY- " & tempUnitQty + tempBatUnitQty & " WHERE BATCHNO='" & asSqlText(batchno_) & "' AND PNO1=" & productCode_
                                    asRunInsertUpdateQuery(sqlquery, asCon)
                                    'Godown Level
                                    asApplyGodownForConvertedSale(asCon, rs_tbl.Rows(counter), recInvno, productCode_, batchno_, tempUnitQty + tempBatUnitQty, posD)

                                    'order release update
                                    sqlquery = "update orderindetail set releaseqty=releaseqty+" & (tempUnitQty + tempBatUnitQty).ToString() & " where sno=" & rs_tbl.Rows(counter).Item("sno") & " and pno1=" & productCode_ & " and autoinc=" & rs_tbl.Rows(counter).Item("autoinc")
                                    ' Release rises by paid plus free units, while qty below falls
                                    ' by paid units only.
                                    asRunInsertUpdateQuery(sqlquery, asCon)

                                    stlnGstMaster = String.Empty
                                    sqlquery = "SELECT product.pname,stock.batchno,product.pno1  from (product left join stock on product.pno1 = stock.pno1) WHERE product.pno1 = " & Val(productCode_) & ""
                                    rs_TEMP = Common.pmsFillDataTable("Select * from product Where Pno1 = " & Val(productCode_) & "", asCon.ConnectionString)
                                    If Not rs_TEMP Is Nothing AndAlso rs_TEMP.Rows.Count > 0 Then
                                        productName2 = rs_TEMP.Rows(0).Item("pname")
                                    End If

                                    'calculate tax
                                    Common.ADOStrcnn = asCon.ConnectionString
                                    Common.TaxCal_NET(sg_rate, mrp_, tempUnitQty, tempBatUnitQty, tempDiscount_, stlnTaxPerLocal, 0, 0, 0, 0, 0, 0, 0, stlnGstMaster, True)

                                    mdlTaxDetails.pmsSetTaxDetails(Common.pmsfrmtax, "SALE", recInvno, "", productName2, CInt(Val(productCode_)), batchno_, CInt(Val(posD)), stlnGstMaster)

                                    'rounded off
                                    netTotal = totalGross + totalTax - totalDiscount
                                    netAmt_tmp = Format(netTotal, "#######0.00")
                                    netAmt = Fix(Val(Format(netTotal, "#######0.00")))
                                    netAmt = netAmt + 0.5
                                    If Val(netAmt) > netTotal Then
                                        netAmt = netAmt - 0.5
                                    Else
                                        netAmt = netAmt + 0.5
                                    End If
                                    netTotal = Val(netAmt)
                                    roundOffAmt = Val(netAmt) - Val(netAmt_tmp)
                                    roundOffAmt = Val(Format(roundOffAmt, "########0.00"))

                                    TotalNetItem = TotalNetItem + 1

                                    ' In negative billing qty shrinks by the paid units taken.
                                    ' db_Qty is read after the scheme split here, so free units do
                                    ' not reduce qty.
                                    If negpbill = 1 Then
                                        qty = qty - db_Qty
                                    End If
                                Else
                                    skippedCount = skippedCount + 1
                                End If
                            Next
                        End If
                    End If
                Next

                'order lines still open after the batchwise pass
                If batchNoOfOrder <> "" Then
                    ' batchNoOfOrder still holds the batch of the last line walked in the batch
                    ' pass, so whether this pass runs depends on that line having a batch number.
                    ' An exception anywhere in the pass is shown in a message box and swallowed.
                    ' The order then goes on to the tax save and the accept or reject step with
                    ' the lines already written.
                    Try
                        sqlquery = ""
                        ' The line query is the same as in the batch pass, so the category filter
                        ' and the name order stay the same.
                        If CatType = -1 Then
                            sqlquery = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)left join product on product.pno1 =orderindetail.pno1)  where orderin.sno=" & sNoOrderStr & " and quantity>releaseqty   order by product.pname ASC "
                        ElseIf CatType = 1 Then
                            sqlquery = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)  left join product on orderindetail.pno1=product.pno1)  where orderin.sno=" & sNoOrderStr & " AND orderindetail.quantity>orderindetail.releaseqty and  iif(Product.gstProdCategory is null,0,Product.gstProdCategory) in (1,0) order by product.pname ASC"
                        ElseIf CatType = 2 Then
                            sqlquery = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)  left join product on orderindetail.pno1=product.pno1)  where orderin.sno=" & sNoOrderStr & " AND orderindetail.quantity>orderindetail.releaseqty and Product.gstProdCategory in (2,3) order by product.pname ASC"
                        End If
                        ' Re-reading the open lines leaves out anything the first loop fully
                        ' released.
                        rs_tbl = asFillDataTable(sqlquery, asCon)

                        ' These values are cleared before the walk. Each line then sets its own
                        ' qty, rate and batch.
                        skippedCount = 0
                        counter2 = 0
                        saleRate_ = 0
                        qty = 0
                        batchNoOfOrder = ""
                        stlnRemarks = ""
                        sqltable1 = "saledetail"

                        For counter2 = 0 To rs_tbl.Rows.Count - 1
                            productCodeStr = "0"
                            productCodeStr = rs_tbl.Rows(counter2).Item("pno1")
                            saleRate_ = rs_tbl.Rows(counter2).Item("rate")
                            ' qty is recomputed from the fresh read, so it is exactly what the
                            ' batch pass left open.
                            qty = rs_tbl.Rows(counter2).Item("QUANTITY") - rs_tbl.Rows(counter2).Item("ReleaseQty")
                            batchNoOfOrder = rs_tbl.Rows(counter2).Item("batchno").ToString()
                            orderQty = 0
                            freeQty_ = 0
                            orderDisc1 = 0
                            orderDisc2 = 0
                            rsDiscount = 0
                            exciseAmt = 0
                            stlnRemarks = ""
                            discLevel = 0
                            stlnMultiDisc = ""

                            If rs_tbl.Rows(counter2).Item("discountper") = 0 Then
                                discountValues = DiscountMasterDistribution_ReturnVal(asCon, sNoOrder, rs_tbl.Rows(counter2).Item("pno1"))
                                If WSR = 1 Then
                                    DiscFieldVal = discountValues("dis")
                                Else
                                    DiscFieldVal = discountValues("Dis1")
                                End If
                                chkPerDisc = Val(discountValues("dis"))
                                disc1Val = Val(discountValues("Dis1"))
                                disc2Val = Val(discountValues("dis2"))
                                rsDisVal = Val(discountValues("RsDis"))
                                discLevel = 0
                                multiDiscText = ""
                                If paramTable.Rows(0).Item("multidiscount") = True Then
                                    multiDiscText = CStr(Val(orderDisc1) + Val(disc1Val)) & "+" & CStr(Val(orderDisc2) + Val(disc2Val))
                                    stlnMultiDisc = multiDiscText
                                    DiscFieldVal = MultiDisc(multiDiscText)
                                End If
                            Else
                                DiscFieldVal = rs_tbl.Rows(counter2).Item("discountper")
                            End If

                            stockTable = New DataTable

                            If batchNoOfOrder.Trim() <> "" Then
                                If negpbill = 0 Then
                                    sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And batchno='" & asSqlText(batchNoOfOrder) & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And ExpDate is Null"
                                Else
                                    If releaseNotCheckFlg = 1 Then
                                        If paramTable.Rows(0).Item("negativebilling") = False Then
                                            sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And batchno='" & asSqlText(batchNoOfOrder) & "' And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And Quantity > (0) And ExpDate is Null"
                                        Else
                                            ' Unlike the matching query of the batch pass, the
                                            ' no-expiry half here has no batch test. Every undated
                                            ' batch of the product comes back beside the ordered
                                            ' one.
                                            sqlquery = "Select * From Stock Where (Pno1 = (" & Val(productCodeStr) & ") And batchno='" & asSqlText(batchNoOfOrder) & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(productCodeStr) & ") And ExpDate is Null)"
                                        End If
                                    Else
                                        If paramTable.Rows(0).Item("negativebilling") = False Then
                                            sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And batchno='" & asSqlText(batchNoOfOrder) & "' And Quantity >= (" & Val(qty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And Quantity >= (" & Val(qty) & ") And ExpDate Is Null"
                                        Else
                                            ' Here too the no-expiry half drops the batch test, so
                                            ' undated batches of any number are returned.
                                            sqlquery = "Select * From Stock Where (Pno1 = (" & Val(productCodeStr) & ") And batchno='" & asSqlText(batchNoOfOrder) & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(productCodeStr) & ")  And ExpDate Is Null)"
                                        End If
                                    End If
                                End If
                            Else
                                If negpbill = 0 Then
                                    ' Batches are taken earliest entdate first here, while the
                                    ' batch pass's matching query puts the largest stock first.
                                    sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And ExpDate is Null Order BY entdate"
                                Else
                                    If releaseNotCheckFlg = 1 Then
                                        If paramTable.Rows(0).Item("negativebilling") = False Then
                                            sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And Quantity > (0) And ExpDate is Null Order BY entdate"
                                        Else
                                            sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ")  And ExpDate is Null Order BY entdate"
                                        End If
                                    Else
                                        If paramTable.Rows(0).Item("negativebilling") = False Then
                                            sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And Quantity >= (" & Val(qty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And Quantity >= (" & Val(qty) & ") And ExpDate Is Null Order BY entdate"
                                        Else
                                            ' Rows come back earliest entdate first, at any
                                            ' quantity, whether unexpired or undated.
                                            sqlquery = "Select * From Stock Where Pno1 = (" & Val(productCodeStr) & ") And ExpDate > #" & Format(currentDate, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(productCodeStr) & ") And ExpDate Is Null Order BY entdate"
                                        End If
                                    End If
                                End If
                            End If

                            taxfieldName = rs_tbl.Rows(counter2).Item("taxper")
                            stockTable = asFillDataTable(sqlquery, asCon)
                            chkcnt = stockTable.Rows.Count
                            ' rowNoArr shows whether the ordered batch is among the rows.
                            ' DataTable.Select compares strings without regard to case by default.
                            rowNoArr = stockTable.Select("batchno='" & asSqlText(batchNoOfOrder) & "'")
                            stockBalance = 0

                            If chkcnt > 0 Then
                                skippedCount = 0
                                lastRowNo = 0
                                rowNo = 0
                                For counter14 = 0 To stockTable.Rows.Count - 1
                                    'the ordered batch was already handled
                                    If batchNoOfOrder = stockTable.Rows(counter14).Item("batchno") And rowNoArr.Length > 0 Then
                                        Continue For
                                    End If
                                    lastRowNo = stockTable.Rows.Count - 1
                                    rowNo += 1
                                    saleRate_ = stockTable.Rows(counter14).Item("salerate")
                                    stk_FieldValue = stockTable.Rows(counter14).Item("Quantity")

                                    ' rowNo counts from 1 the rows that got past the skip above.
                                    ' Rows with stock at zero or below are passed over except when
                                    ' rowNo equals Count - 1.
                                    If lastRowNo <> rowNo AndAlso stk_FieldValue <= 0 Then
                                        Continue For
                                    End If

                                    ' Once the open quantity reaches zero, no further batch is
                                    ' billed for this line.
                                    If qty = 0 Then
                                        Exit For
                                    End If

                                    If negpbill = 1 Then
                                        If Val(stk_FieldValue) <= 0 Then
                                            stk_FieldValue = Val(stk_FieldValue) * -1 + 1
                                        End If
                                    End If

                                    If negpbill = 0 Then
                                        If Val(stk_FieldValue) < 0 Then
                                            stk_FieldValue = Val(stk_FieldValue) * -1 + 1
                                        End If
                                        If Val(stk_FieldValue) < qty Then
                                            stk_FieldValue = stk_FieldValue
                                        End If
                                    End If

                                    If Val(stk_FieldValue) = 0 Then
                                        If negpbill = 0 Then
                                            stk_FieldValue = stk_FieldValue
                                        End If
                                    End If

                                    If Val(stk_FieldValue) > 0 Then
                                        If saleRate_ = 0 Then
                                            saleRate_ = Format(IIf(IsDBNull(stockTable.Rows(counter14).Item("Salerate")), 0, stockTable.Rows(counter14).Item("Salerate")), "########0.00")
                                        End If

                                        ' These fields are cleared for each stock row so that no
                                        ' value from an earlier row reaches this row's insert.
                                        productCode_ = ""
                                        batchno_ = ""
                                        mrp_ = ""
                                        sg_rate = ""
                                        tempUnitQty = 0
                                        tempBatUnitQty = 0
                                        stlnGrAmt = "0"
                                        tempDiscount_ = "0"
                                        Disc_Amt = "0"
                                        stlnTaxPerLocal = ""
                                        stlnTax = "0"
                                        stlnchkDisc = ""
                                        stlnScheme = ""
                                        stlnNetRate = "0"
                                        stlnNetAmount = "0"
                                        scheme_Amt = "0"
                                        stlnDiscountRs = "0"
                                        stlnRSCalamt = "0"
                                        stlnItemCaldiscamt = "0"

                                        productCode_ = Val(productCodeStr)
                                        batchno_ = stockTable.Rows(counter14).Item("Batchno")
                                        mrp_ = Format(stockTable.Rows(counter14).Item("mrp"), "########0.00")
                                        tempMinMRp = Format(stockTable.Rows(counter14).Item("mrp"), "########0.00")

                                        SaleRateInclToExclRate = ""
                                        SaleRateInclToExclRate = SaleRateInclusiveRateSale(taxfieldName, saleRate_, productCode_, batchno_, asPartyCode, Val(mrp_), asCon, paramTable.Rows(0).Item("decimalupto"))
                                        If Val(SaleRateInclToExclRate) > 0 Then
                                            saleRate_ = Val(SaleRateInclToExclRate)
                                        End If
                                        tempUpTo = Val(saleRate_)
                                        tempDecimalUpTo = as_DecimalUpto24Num(tempUpTo, paramTable.Rows(0).Item("decimalupto"))
                                        sg_rate = tempDecimalUpTo

                                        If negpbill = 0 Then
                                            ' Unlike 403, temp_qty is held to the open quantity
                                            ' here.
                                            If stockTable.Rows(counter14).Item("Quantity") > 0 Then
                                                temp_qty = stockTable.Rows(counter14).Item("Quantity")
                                                If Val(temp_qty) < qty Then
                                                    temp_qty = temp_qty
                                                Else
                                                    temp_qty = qty
                                                End If
                                            Else
                                                temp_qty = qty
                                            End If

                                            ' batBal is the open quantity left on this line,
                                            ' which qty already tracks after each billed row.
                                            If qty > 0 Then
                                                batBal = Val(qty)
                                            End If

                                            ' Example: qty 8 with batches of 5 and 10 gives 5 with
                                            ' is_last 0 and qty drops to 3. The next batch gives 3
                                            ' with is_last 5, qty reaches 0, and the walk stops.
                                            If Val(temp_qty) < Val(batBal) Then
                                                db_Qty = temp_qty
                                                is_last = 0
                                            Else
                                                db_Qty = batBal
                                                is_last = 5
                                            End If
                                            db_Qty = Format(Val(db_Qty), "########0.00##")
                                            db_Qty = Val(db_Qty)
                                            db_BatQty = 0
                                        Else
                                            ' The last row takes the remaining open quantity, as
                                            ' at 678.
                                            If lastRowNo = rowNo Then
                                                db_Qty = Format(Val(qty), "########0.00##")
                                            Else
                                                If qty < Val(stk_FieldValue) Then
                                                    db_Qty = qty
                                                Else
                                                    db_Qty = Format(Val(stk_FieldValue), "########0.00##")
                                                End If
                                            End If
                                            db_Qty = Val(db_Qty)
                                            db_BatQty = 0
                                            is_last = 5
                                        End If

                                        orderQty = Val(orderQty) + Val(db_Qty)

                                        If AutoSchemeSaleFrom = 2 Then
                                            scheme_ = Sk_PartyProductScheme(asCon, sNoOrder, productCodeStr, db_Qty, Now.Date, 0, 0)
                                        Else
                                            scheme_ = IIf(IsDBNull(stockTable.Rows(counter14).Item("Scheme")), "", stockTable.Rows(counter14).Item("Scheme"))
                                        End If

                                        If LTrim(RTrim(scheme_)) <> "" Then
                                            If AutoSchemeSaleFrom = 2 Then
                                                db_BatQty = Val(scheme_) / (Val(db_Qty) + Val(scheme_)) * 100
                                                db_BatQty = Fix(Val(db_BatQty))
                                                db_Qty = Val(db_Qty) - Val(db_BatQty)
                                            Else
                                                If scheme_ <> "0" And scheme_ <> "" Then
                                                    schArr = Split(scheme_ & "+", "+")
                                                    qty_ = Val(schArr(0))
                                                    sch_qty_ = Val(schArr(1))
                                                    If Val(db_Qty) > Val(qty_) Then
                                                        dividend_ = Val(qty_) + Val(sch_qty_)
                                                        quotent_ = Val(db_Qty) / Val(dividend_)
                                                        quotent_ = Fix(Val(quotent_))
                                                        mult_ = Val(qty_) * Val(quotent_)
                                                        mult2_ = Val(sch_qty_) * Val(quotent_)
                                                        add_ = Val(mult_) + Val(mult2_)
                                                        remainning_ = Val(db_Qty) - Val(add_)
                                                        mult_ = Val(mult_) + Val(remainning_)
                                                        db_Qty = Val(mult_)
                                                        db_BatQty = Val(mult2_)
                                                    End If
                                                End If
                                            End If
                                        End If

                                        tempUnitQty = Val(db_Qty)
                                        tempBatUnitQty = Val(db_BatQty)

                                        tempAmount = Val(db_Qty) * Val(sg_rate)
                                        tempAmount = Format(Val(tempAmount), "########0.00")
                                        netSaleValue = netSaleValue + tempAmount
                                        stlnGrAmt = Format(Val(tempAmount), "########0.00")

                                        'Discount Cal
                                        tempDiscount = Val(tempAmount) * Val(DiscFieldVal) / 100
                                        tempDiscount = Format(Val(tempDiscount), "########0.00")
                                        tempDiscount_ = Format(Val(DiscFieldVal), "########0.00")
                                        tempDiscount = Format(Val(tempDiscount), "########0.00")
                                        Disc_Amt = Format(Val(tempDiscount), "########0.00")

                                        stlnTaxPerLocal = taxfieldName
                                        If multidiscount = 1 Then
                                            stlnchkDisc = stlnMultiDisc
                                        Else
                                            stlnchkDisc = " "
                                        End If

                                        'tax cal
                                        tempTax = TaxCal(sg_rate, mrp_, db_Qty, db_BatQty, DiscFieldVal, taxfieldName, 0, 0, 0, 0, asCon)
                                        tempTax = Format(Val(tempTax), "########0.00")
                                        stlnTax = Format(Val(tempTax), "########0.00")

                                        If AutoSchemeSaleFrom = 1 Then
                                            stlnScheme = scheme_
                                        Else
                                            stlnScheme = " "
                                        End If

                                        scheme_Amt = Format(Val(schemeAmount), "########0.00")
                                        rsCalAmt = Val(rsDiscount) * Val(db_Qty)
                                        stlnDiscountRs = Format(Val(rsDiscount), "########0.00")
                                        stlnRSCalamt = Format(Val(rsCalAmt), "########0.00")
                                        stlnItemCaldiscamt = Format(Val(itemCalDiscAmt), "########0.00")

                                        netRateValue = 0
                                        netAmountValue = 0
                                        ' The divisor is paid plus free units of this row, so the
                                        ' net rate is per unit delivered.
                                        netRateValue = (Val(tempAmount) + Val(stlnTax) - (Val(Disc_Amt) + Val(stlnRSCalamt) + Val(stlnItemCaldiscamt))) / (Val(tempUnitQty) + Val(tempBatUnitQty))
                                        stlnNetRate = Format(Val(netRateValue), "########0.00")
                                        netAmountValue = Val(tempAmount) + Val(stlnTax) - (Val(Disc_Amt) + Val(stlnRSCalamt) + Val(stlnItemCaldiscamt))
                                        stlnNetAmount = Format(Val(netAmountValue), "########0.00")

                                        totalGross += Val(tempAmount)
                                        totalTax += Val(tempTax)
                                        totalDiscount += Val(tempDiscount)

                                        sqlquery = "Select discount1,discount2,discount3,discount4,discount1Amt,Discount2Amt,Discount3Amt,Discount4Amt from OrderIndetail WHERE sno = " & rs_tbl.Rows(counter2).Item("sno") & " and pno1=" & productCode_ & " and autoinc=" & rs_tbl.Rows(counter2).Item("autoinc")
                                        Dim table_Dist As DataTable = asFillDataTable(sqlquery, asCon)

                                        Dim table_discount1 As Double = 0
                                        Dim table_discount2 As Double = 0
                                        Dim table_discount3 As Double = 0
                                        Dim table_discount4 As Double = 0

                                        Dim table_discount1Amt As Double = 0
                                        Dim table_Discount2Amt As Double = 0
                                        Dim table_Discount3Amt As Double = 0
                                        Dim table_Discount4Amt As Double = 0

                                        If Not (table_Dist Is Nothing) Then
                                            If (table_Dist.Rows.Count > 0) Then
                                                table_discount1 = table_Dist.Rows(0).Item("discount1")
                                                table_discount2 = table_Dist.Rows(0).Item("discount2")
                                                table_discount3 = table_Dist.Rows(0).Item("discount3")
                                                table_discount4 = table_Dist.Rows(0).Item("discount4")

                                                table_discount1Amt = table_Dist.Rows(0).Item("discount1Amt")
                                                table_Discount2Amt = table_Dist.Rows(0).Item("Discount2Amt")
                                                table_Discount3Amt = table_Dist.Rows(0).Item("Discount3Amt")
                                                table_Discount4Amt = table_Dist.Rows(0).Item("Discount4Amt")
                                            End If
                                        End If

                                        sqlquery = "insert into " & sqltable1 & " (invno,pno1,batchno,quantity,freequantity,taxper,tax,rate,mrp,amount,netrate,NETAMOUNT,scheme,type,excise, discountrs,rscalamt,rscalamtdis,productpos,orderno,discount,discountper, DISCOUNT1, discount2,discount3,discount4,discount1Amt,Discount2Amt,Discount3Amt,Discount4Amt) values('" & asSqlText(recInvno) & "'," & productCode_ & ",'" & asSqlText(batchno_) & "'," & tempUnitQty & "," & tempBatUnitQty & ",'" & asSqlText(stlnTaxPerLocal) & "'," & stlnTax & "," & sg_rate & "," & mrp_ & "," & tempAmount & "," & stlnNetRate & "," & stlnNetAmount & ",'" & asSqlText(stlnScheme) & "','SALE'," & scheme_Amt & "," & stlnDiscountRs & "," & stlnRSCalamt & "," & stlnDiscountRs & "," & posD & "," & rs_tbl.Rows(counter2).Item("sno") & "," & Disc_Amt & "," & tempDiscount_ & "," & table_discount1 & "," & table_discount2 & "," & table_discount3 & "," & table_discount4 & "," & table_discount1Amt & "," & table_Discount2Amt & "," & table_Discount3Amt & "," & table_Discount4Amt & "  )"
                                        asRunInsertUpdateQuery(sqlquery, asCon)
                                        NetItem = NetItem + 1

                                        'update in stock
                                        sqlquery = "UPDATE STOCK SET QUANTITY=QUANTITY- " & tempUnitQty + tempBatUnitQty & " WHERE BATCHNO='" & asSqlText(batchno_) & "' AND PNO1=" & productCode_
                                        asRunInsertUpdateQuery(sqlquery, asCon)
                                        'Godown Level
                                        asApplyGodownForConvertedSale(asCon, rs_tbl.Rows(counter2), recInvno, productCode_, batchno_, tempUnitQty + tempBatUnitQty, posD)

                                        'order release update
                                        sqlquery = "update orderindetail set releaseqty=releaseqty+" & (tempUnitQty + tempBatUnitQty).ToString() & " where sno=" & rs_tbl.Rows(counter2).Item("sno") & " and pno1=" & productCode_ & " and autoinc=" & rs_tbl.Rows(counter2).Item("autoinc")
                                        ' Release is raised by paid plus free units, so free units
                                        ' also count toward closing the order line.
                                        asRunInsertUpdateQuery(sqlquery, asCon)

                                        stlnGstMaster = String.Empty
                                        sqlquery = "SELECT product.pname,stock.batchno,product.pno1  from (product left join stock on product.pno1 = stock.pno1) WHERE product.pno1 = " & Val(productCode_) & ""
                                        rs_TEMP = Common.pmsFillDataTable("Select * from product Where Pno1 = " & Val(productCode_) & "", asCon.ConnectionString)
                                        If Not rs_TEMP Is Nothing AndAlso rs_TEMP.Rows.Count > 0 Then
                                            productName3 = rs_TEMP.Rows(0).Item("pname")
                                        End If

                                        Common.TaxCal_NET(sg_rate, mrp_, tempUnitQty, tempBatUnitQty, tempDiscount_, stlnTaxPerLocal, 0, 0, 0, 0, 0, 0, 0, stlnGstMaster, True)

                                        mdlTaxDetails.pmsSetTaxDetails(Common.pmsfrmtax, "SALE", recInvno, "", productName3, CInt(Val(productCode_)), batchno_, CInt(Val(posD)), stlnGstMaster)

                                        'rounded off
                                        netTotal = totalGross + totalTax - totalDiscount
                                        netAmt_tmp = Format(netTotal, "#######0.00")
                                        netAmt = Fix(Val(Format(netTotal, "#######0.00")))
                                        netAmt = netAmt + 0.5
                                        If Val(netAmt) > netTotal Then
                                            netAmt = netAmt - 0.5
                                        Else
                                            netAmt = netAmt + 0.5
                                        End If
                                        netTotal = Val(netAmt)
                                        roundOffAmt = Val(netAmt) - Val(netAmt_tmp)
                                        roundOffAmt = Val(Format(roundOffAmt, "########0.00"))

                                        TotalNetItem = TotalNetItem + 1

                                        ' qty falls by the paid units taken. When it reaches zero,
                                        ' the check at 983 stops the walk for this line.
                                        qty = qty - db_Qty
                                        If Val(is_last) > 0 Then
                                            Continue For
                                        End If
                                    Else
                                        skippedCount = skippedCount + 1
                                    End If
                                Next
                            End If
                        Next
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                End If

                ' skippedCount restarts for each walked stock list, so it reflects rows passed
                ' over in the last list walked for this order. rs row 0 is still the order header
                ' read at the top of the pass.
                If skippedCount > 0 Then
                    sqlquery = "update orderin set WebToSale=true where sno=" & rs.Rows(tempCount).Item("sno")
                    asRunInsertUpdateQuery(sqlquery, asCon)
                End If

                ' Saves the gathered tax rows under this invoice number. The shared form is then
                ' replaced so the next order starts with an empty set.
                mdlTaxDetails.pmsSaveModifyTaxDetails(Common.pmsfrmtax, "Accept", "SALE", recInvno, 0)
                ' The old form is closed before the reference is dropped, and a new one is
                ' assigned at once, so Common.pmsfrmtax is not left as Nothing for the next order.
                Common.pmsfrmtax.Close()
                Common.pmsfrmtax = Nothing
                Common.pmsfrmtax = New pmsFrmTaxDetails()

                ' paidAmount stays 0 unless the cash branch runs, and that value becomes PAID in
                ' the header.
                paidAmount = 0
                ' A header, receipt and numbering update are written only when at least one line
                ' was billed. Otherwise the number is rejected at 1404.
                If TotalNetItem > 0 Then
                    'cash sale: money entry against the invoice
                    If WSR = 1 Then
                        Dim lsMoneyNo As String = ""
                        Dim moneyCount As Long = 0
                        ' The next money number is the highest numeric mno plus 1. Example: 41
                        ' gives 42. An empty table or a null maximum leaves Val at 0, and
                        ' numbering starts at 1.
                        moneyCount = as_GetValue("SELECT COUNT(*) AS TOT FROM [MONEY]", asCon)
                        If moneyCount > 0 Then
                            lsMoneyNo = as_GetValue("select max(val(mno))+1 as tot from [money]", asCon)
                        End If
                        If Val(lsMoneyNo) = 0 Then
                            lsMoneyNo = "1"
                        End If

                        Dim partyCredit As Double = 0
                        Dim cashDebit As Double = 0
                        Dim newCredit As Double = 0
                        Dim newDebit As Double = 0
                        ' Party 1 is the other side of the cash entry. The Dr line and the debit
                        ' increase below both use pcode 1.
                        sqlquery = "Select debit from party where pcode=1"
                        cashDebit = as_GetValue(sqlquery, asCon)
                        sqlquery = "Select credit from party where pcode=" & sNoOrder
                        partyCredit = as_GetValue(sqlquery, asCon)
                        newCredit = partyCredit
                        newDebit = cashDebit

                        sqlquery = "Update party set credit=" & newCredit.ToString() & " where pcode=" & sNoOrder
                        asRunInsertUpdateQuery(sqlquery, asCon)
                        sqlquery = "Update party set debit=" & newDebit.ToString() & " where pcode=1"
                        asRunInsertUpdateQuery(sqlquery, asCon)

                        ' The Cr line to the customer uses the invoice date and marks the full net
                        ' total as adjusted and paid.
                        sqlquery = "insert into moneydetail(mno,acctype,pcode,cramount,mdate,padjustment,paid)values('" & lsMoneyNo & "','Cr'," & sNoOrder & "," & netTotal & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#," & netTotal & "," & netTotal & ")"
                        ' The same money number joins this Cr line to the Dr line and the money
                        ' header written below.
                        asRunInsertUpdateQuery(sqlquery, asCon)
                        sqlquery = ""

                        ' The party's credit rises by the rounded net total. Example: credit 500
                        ' and a net total of 124 give 624.
                        sqlquery = "Update party set credit=credit+" & netTotal & " where pcode=" & sNoOrder
                        asRunInsertUpdateQuery(sqlquery, asCon)
                        sqlquery = ""

                        ' The matching Dr line to party 1 carries the same invoice date.
                        sqlquery = "insert into moneydetail(mno,acctype,pcode,dramount,mdate)values('" & lsMoneyNo & "','Dr',1," & netTotal & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                        ' Like the Cr line, the Dr line carries the invoice date, not today's
                        ' date.
                        asRunInsertUpdateQuery(sqlquery, asCon)
                        sqlquery = ""

                        ' Party 1's debit rises by the same amount, so the two sides of the
                        ' receipt balance.
                        sqlquery = "Update party set debit=debit+" & netTotal & " where pcode=1"
                        asRunInsertUpdateQuery(sqlquery, asCon)
                        sqlquery = ""

                        Dim moneyRemarks As String = ""
                        ' The receipt narration comes from the message table, and a null becomes
                        ' empty text.
                        moneyRemarks = as_GetValue("Select iif(moneyremarks is null,'',moneyremarks) as moneyremarks from [message]", asCon)
                        Dim moneyCsno As Long = 0

                        ' noofitem is 2 because exactly two detail lines are written above, one Cr
                        ' and one Dr. csno repeats the money number.
                        sqlquery = "Insert into [money](mno, numberd,mop,mdate,noofitem,narration,SalesPersonNo,fromwhere,csno) values('" & lsMoneyNo & "',0,'C',#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,2,'" & asSqlText(moneyRemarks) & "',0,1," & lsMoneyNo & ")"
                        ' lsMoneyNo is always numeric text here, so it sits quoted in mno and
                        ' unquoted in csno. The values mop 'C' and fromwhere 1 are the same for
                        ' every receipt written here.
                        asRunInsertUpdateQuery(sqlquery, asCon)
                        sqlquery = ""

                        ' Links the receipt to this invoice for the full net total.
                        sqlquery = "Insert into adjustvalue (orderby,type,fromno,tono,amount,totype)values(1,15,'" & lsMoneyNo & "','" & asSqlText(recInvno) & "'," & netTotal & ",'Distribution')"
                        ' Type 15 and totype 'Distribution' are fixed. fromno is the money number
                        ' and tono is the invoice number.
                        asRunInsertUpdateQuery(sqlquery, asCon)
                        sqlquery = ""

                        ' For cash, PAID equals the rounded net total. A credit sale keeps 0.
                        paidAmount = netTotal
                    End If

                    ' rs_tbl holds whichever line list was read last for this order, which is the
                    ' leftover pass's list if that pass ran. Its first row supplies the app order
                    ' number. If that read found no open lines, the remark carries an empty
                    ' number.
                    Dim appOrderNo As String = ""
                    If rs_tbl IsNot Nothing AndAlso rs_tbl.Rows.Count > 0 Then
                        ' OrElse stops a DBNull from reaching the string comparison.
                        If IsDBNull(rs_tbl.Rows(0).Item("apporderno")) OrElse rs_tbl.Rows(0).Item("apporderno") = "" Then
                            appOrderNo = ""
                        Else
                            appOrderNo = rs_tbl.Rows(0).Item("apporderno")
                        End If
                    Else
                        appOrderNo = ""
                    End If

                    sqlquery = ""
                    sqlquery = "Select * from party  where pcode=" & sNoOrder.ToString()
                    Dim partyTable As New DataTable
                    partyTable = asFillDataTable(sqlquery, asCon)
                    Dim bstNo As String = ""
                    Dim gstinType As Integer = 0
                    Dim stateCode As String = ""
                    Dim phone1 As String = ""
                    Dim invType As Integer = 1
                    Dim address2 As String = ""
                    ' invType stays 1 when the party is not found. It is 0 when the company has no
                    ' state code and 2 when the party's state differs from the company's.
                    If partyTable.Rows.Count > 0 Then
                        ' ToString turns null text fields into empty strings before they are
                        ' quoted into the header.
                        bstNo = partyTable.Rows(0).Item("bstno").ToString()
                        ' Convert.ToInt16 throws InvalidCastException on a null gstintype, so the
                        ' party row must carry a value there.
                        gstinType = Convert.ToInt16(partyTable.Rows(0).Item("gstintype"))
                        stateCode = partyTable.Rows(0).Item("statecode").ToString()
                        phone1 = partyTable.Rows(0).Item("phone1").ToString()
                        address2 = partyTable.Rows(0).Item("address2").ToString()
                        Dim companyStateCode As String = as_GetValue("select statecode from company", asCon)
                        If companyStateCode = "" Then
                            invType = 0
                        Else
                            If stateCode <> companyStateCode Then
                                invType = 2
                            End If
                        End If
                    End If

                    ' The default "0" keeps the SALESPERSONNO slot numeric in the SQL when the
                    ' order has none.
                    Dim salesPersonNo As String = "0"
                    ' salesPersonNo is spliced unquoted, so a non-null value must be numeric.
                    If rs.Rows.Count > 0 Then
                        If Not IsDBNull(rs.Rows(0).Item("salespersonno")) Then
                            salesPersonNo = rs.Rows(0).Item("salespersonno").ToString()
                        End If
                    End If

                    ' GROSS takes the rounded net total and TOTAL takes the gross sum. The time is
                    ' written in 12-hour form with AM or PM. NOITEM counts the sale lines written.
                    sqlquery = "INSERT INTO " & sqltable & " (INVNO,SERIESNAME,CSNO,INVDATE,INVTIME,PCODE,GROSS, NOITEM,PAID,TOTAL,REMARKS,INVOICETYPE,PRODWISETAX,PRODWISEDISCOUNT,ADDRESS1, ROUNDEDOFF,SALESPERSONNO,ORDERNO,INVMODE,BILLINGON,Phone1,bstno,GSTINTYPE,statecode,address2,invtype) VALUES('" & asSqlText(recInvno) & "','" & asSqlText(recinvSeriesname) & "'," & recinvNumber & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,#" & Format(Now, "hh:mm tt") & "#," & sNoOrder & "," & netTotal & "," & NetItem.ToString() & "," & paidAmount & "," & totalGross & ",'CONVERTED FROM APP ORDER -" & asSqlText(appOrderNo) & "'," & WSR & "," & totalTax & "," & totalDiscount & ",''," & roundOffAmt & "," & salesPersonNo & " ,'" & asSqlText(sNoOrderStr) & "','A','SaleRate','" & asSqlText(phone1) & "','" & asSqlText(bstNo) & "'," & gstinType.ToString() & ",'" & asSqlText(stateCode) & "','" & asSqlText(address2) & "'," & invType.ToString() & ")"
                    asRunInsertUpdateQuery(sqlquery, asCon)
                    sqlquery = ""

                    ' The number is confirmed only after the header insert. The reject branch
                    ' releases it instead.
                    invoiceMain.JK_AcceptSale(recInvno)
                    ' The user log receives the rounded net total together with the tax and
                    ' discount sums of the written lines.
                    WriteOrderToSaleUserLog(recInvno, asCon, netTotal, totalTax, totalDiscount)

                    ' Clears the XXX row keyed "SALE" plus the invoice number. This happens on
                    ' both the accept and reject paths.
                    sqlquery = "DELETE * FROM XXX WHERE SNO='SALE" & asSqlText(recInvno) & "'"
                    asRunInsertUpdateQuery(sqlquery, asCon)
                    sqlquery = ""
                    rec = rec + 1

                    'Update Invmaxno
                    Dim invMaxTable As New DataTable
                    ' A null SeriesN is compared as empty text, so an empty series name matches
                    ' rows stored with a null series.
                    sqlquery = "select * from invmaxno where itype='SALE' and iif(SeriesN is null,'',SeriesN)='" & asSqlText(recinvSeriesname) & "'"
                    rs = asFillDataTable(sqlquery, asCon)
                    Dim invmaxdate As Date = Nothing
                    ' The stored series number only moves forward. An invoice dated before the
                    ' stored maxinvdate leaves the row as it is, and a series with no row gets
                    ' one.
                    If rs.Rows.Count > 0 Then
                        ' A null maxinvdate fails the assignment to Date.
                        invmaxdate = rs.Rows(0).Item("maxinvdate")
                        If invmaxdate > asInvDate Then
                        Else
                            ' Equal dates also update, so an invoice dated the same day as the
                            ' stored maximum moves the stored number.
                            sqlquery = "Update invmaxno set sno='" & asSqlText(recinvNumber) & "', MAXINVDATE=#" & Format(asInvDate, "MM\/dd\/yyyy") & "# where seriesn='" & asSqlText(recinvSeriesname) & "' and itype='SALE'"
                            asRunInsertUpdateQuery(sqlquery, asCon)
                        End If
                    Else
                        sqlquery = "insert into invmaxno (itype,seriesn,sno,maxinvdate)values('SALE','" & asSqlText(recinvSeriesname) & "'," & recinvNumber & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                        asRunInsertUpdateQuery(sqlquery, asCon)
                    End If

                    ' Example: two accepted invoices A105 and A106 give "A105, A106".
                    If asconverted = "" Then
                        asconverted = recInvno
                    Else
                        asconverted = asconverted & ", " & recInvno
                    End If
                Else
                    ' No line was billed, so the reserved number is handed back and no sale header
                    ' is written.
                    sqlquery = "DELETE * FROM XXX WHERE SNO='SALE" & asSqlText(recInvno) & "'"
                    asRunInsertUpdateQuery(sqlquery, asCon)
                    sqlquery = ""
                    ' The rejected number is not added to the returned list.
                    invoiceMain.JK_RejectSale(recInvno)
                End If
            Next

            ' The caller's connection is closed here, so it must be reopened before further use.
            asCon.Close()

            ' The list holds only accepted invoice numbers, in the order the orders were
            ' processed.
            Return asconverted

        End Function

        ''' <summary>
        ''' Doubles single quotes for SQL text literals. Nothing and DBNull both become "".
        ''' </summary>
        Private Shared Function asSqlText(ByVal value As Object) As String
            ' Example: it's becomes it''s, so the text can sit inside a single-quoted SQL literal.
            Return Convert.ToString(value).Replace("'", "''")
        End Function
    End Class
End Namespace

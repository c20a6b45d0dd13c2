' Turns stored orders into sale invoices, one invoice for each comma-separated order serial passed
' in asPartyCode. For each serial it reserves an invoice number, reads the order rows and their
' outstanding detail lines, and picks stock batches for each line. It then applies the scheme free
' quantity, discount and tax, and writes one saledetail row per batch used, lowering stock and
' raising the order's released quantity as it goes. If anything was billed, it writes the cash
' money entries when the default is cash, the sale header, the acceptance, the log and the
' per-series invmaxno record; otherwise the reserved number goes to JK_RejectSale. It returns a
' text map of order serials to invoice numbers and closes asCon before returning.
Imports pmsEssGbNet4
Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale

    ''' <summary>
    ''' asPartyCode carries order serials, not party codes. CatType -1 takes every outstanding line,
    ''' 1 takes products whose gstProdCategory is 0, 1 or null, and 2 takes categories 2 or 3. The
    ''' result is empty when no order produced a sale.
    ''' </summary>
    Function asConvertOrderToSale_New_G15042023(ByVal asPartyCode As String, ByVal asCon As OleDb.OleDbConnection, ByVal asDate As DateTime, ByVal asInvDate As DateTime, ByVal seriesName As String, ByVal CatType As Integer, ByVal asCon2 As OleDb.OleDbConnection) As String

        Dim billingMode, SchemePartyCode, TotalInvAmt, ncess_sma, ntotdiscount As Object
        Dim asSql As String = ""
        Dim asSql1 As String = ""
        Dim m As String = ""
        Dim SaleTable, SaleDetailTable As String
        Dim rsorderin As New DataTable
        Dim rsPara As New DataTable
        ' Every flag below is read from the first parameter row, so the parameter table must hold
        ' at least one row or Rows(0) throws.
        rsPara = asFillDataTable("select * from parameter", asCon)
        Dim WithScheme As Object = rsPara.Rows(0).Item("AutoSchemeSaleFrom")
        Dim setalert As Object = rsPara.Rows(0).Item("nearexpirydays")
        Dim negativeStock As Object
        ' negativeStock is 1 only when negative billing is allowed; it picks the stock query form
        ' and the quantity rules in the batch loop.
        If rsPara.Rows(0).Item("negativebilling") = True Then
            negativeStock = 1
        Else
            negativeStock = 0
        End If
        Dim multidisc As Object
        ' multidisc decides whether DISCOUNT1 and discount1Amt in saledetail receive the discount
        ' or zero.
        If Convert.ToInt16(rsPara.Rows(0).Item("multidiscount")) > 0 Then
            multidisc = 1
        Else
            multidisc = 0
        End If
        Dim moneytype As Integer = 0
        ' moneytype is 1 when the default is cash and 2 for credit. Cash selects the "dis"
        ' discount column, triggers the money postings and is stored as INVOICETYPE.
        moneytype = as_GetValue("select iif(defaultcashcredit=true,1,2) as tot from parameter", asCon)
        Dim AllOrderNo As String = ""
        ' Each comma-separated piece becomes its own invoice. An empty input still gives one
        ' piece, "", which Val turns into serial 0.
        Dim AllParties() As String = Split(asPartyCode, ",")
        Dim Gen As pmsEssGbNet4.Main = New pmsEssGbNet4.Main
        ' All invoice totals, counters and the order-serial list are reset here, so nothing
        ' carries from one invoice to the next.
        For jj As Integer = 0 To AllParties.Length - 1
            ' Despite its name, DefaultSaleRate ends up holding the pcode of the first order row.
            ' It is the customer for scheme lookup, money postings and the sale header.
            Dim DefaultSaleRate As Long = 0
            Dim asSql3 As String = ""
            asSql3 = AllParties(jj)
            ' Val keeps only the leading number, so "12abc" queries serial 12 and a non-numeric
            ' piece queries serial 0.
            asSql = "select * from orderin where sno =" & Val(asSql3)
            rsorderin = asFillDataTable(asSql, asCon)
            Dim noitems As Integer = 0
            Dim nseriesname As String = ""
            Dim nsno As String = ""
            Dim invno As String = ""
            SaleTable = "sale"
            SaleDetailTable = "saledetail"
            Dim lInvno As Long = 0
            ' The number is reserved before any line is known to bill. The else branch near the
            ' end hands it back through JK_RejectSale when nothing was billed.
            invno = Gen.pmsGenerateInvoiceNoString(asCon.ConnectionString, asCon2.ConnectionString, seriesName, asInvDate, "123456")
            ' The series prefix is stripped to get the numeric part. For example, series "A" and
            ' invoice "A125" give 125, which becomes nsno for CSNO and invmaxno. A remainder that
            ' is not numeric makes the conversion to Long throw.
            lInvno = If(String.IsNullOrEmpty(seriesName), invno, invno.Replace(seriesName, ""))
            nseriesname = seriesName
            nsno = lInvno.ToString
            Dim dt As Date
            ' dt is today's date, used as the expiry cut-off in two of the negative-billing stock
            ' queries.
            dt = Now.Date
            Dim n As String = ""
            Dim prevSno As String = ""
            Dim itotalnet As Double = 0
            Dim totaltax As Double = 0
            Dim totdis As Double = 0
            Dim nactamt As Double = 0
            Dim netAmount As Double = 0
            Dim nItemCount As Integer = 0
            Dim nSaleCounter As Integer = 0
            Dim allSr As String = ""
            ' Because prevSno stays empty, the serial of each order row is appended to n. n is the
            ' "Order No" part of the returned summary.
            For I As Integer = 0 To rsorderin.Rows.Count - 1
                If I = 0 Then DefaultSaleRate = rsorderin.Rows(I).Item("pcode")
                If prevSno = "" Or prevSno <> rsorderin.Rows(I).Item("sno").ToString Then
                    If n = "" Then
                        n = rsorderin.Rows(I).Item("sno")
                    Else
                        n = n & "," & rsorderin.Rows(I).Item("sno")
                    End If
                End If
                allSr = rsorderin.Rows(I).Item("sno")
                ' asPartyCode now holds the customer code, which SaleRateInclusiveRateSale
                ' receives for every batch.
                asPartyCode = 0
                asPartyCode = DefaultSaleRate
                SchemePartyCode = DefaultSaleRate

                Dim rsOrderDetail As New DataTable
                ' Only detail lines whose quantity exceeds releaseqty are read, so a line already
                ' fully released is skipped. A partly released line bills only the remainder.
                If CatType = -1 Then
                    asSql = "Select orderindetail.* from orderindetail where orderindetail.sno=" & rsorderin.Rows(I).Item("sno") & " AND quantity>releaseqty"
                ElseIf CatType = 1 Then
                    asSql = "Select orderindetail.* from orderindetail left join product on orderindetail.pno1=product.pno1 where orderindetail.sno=" & rsorderin.Rows(I).Item("sno") & " AND orderindetail.quantity>orderindetail.releaseqty and iif(Product.gstProdCategory is null,0,Product.gstProdCategory) in (1,0)"
                ElseIf CatType = 2 Then
                    asSql = "Select orderindetail.* from orderindetail left join product on orderindetail.pno1=product.pno1 where orderindetail.sno=" & rsorderin.Rows(I).Item("sno") & " AND orderindetail.quantity>orderindetail.releaseqty and Product.gstProdCategory in (2,3)"
                End If
                rsOrderDetail = asFillDataTable(asSql, asCon)
                Dim rsRecordCounter As Integer = 0
                ' actQty is the outstanding quantity for the line. For example, quantity 10 with
                ' releaseqty 4 gives 6 still to bill.
                For j As Integer = 0 To rsOrderDetail.Rows.Count - 1
                    Dim pno1 As String = "0"
                    pno1 = rsOrderDetail.Rows(j).Item("pno1")
                    Dim saleRate As Object = rsOrderDetail.Rows(j).Item("rate")
                    Dim actQty As Object = rsOrderDetail.Rows(j).Item("QUANTITY") - rsOrderDetail.Rows(j).Item("ReleaseQty")
                    ' Single quotes in the batch number are doubled so it can sit inside a quoted
                    ' SQL literal.
                    m = rsOrderDetail.Rows(j).Item("batchno").ToString.Replace("'", "''")
                    Dim TotalAmount As Object = 0
                    Dim NetRate As Object = 0
                    Dim CumulativeNet As Object = 0
                    Dim CumulativeAmount As Object = 0
                    Dim RsDiscount As Object = 0
                    Dim TotalNet As Object = 0
                    Dim allbatchno As Object = ""
                    Dim alldiscunt As String = ""
                    Dim maxDisc As Object

                    '--------------------- dist master

                    If rsOrderDetail.Rows(j).Item("discountper") = 0 Then
                        ' A zero discount percent on the order line falls back to the discount
                        ' master for this customer and product. Cash takes "dis", credit takes
                        ' "Dis1".
                        Dim dic As IDictionary = DiscountMasterDistribution_ReturnVal(asCon, rsorderin.Rows(I).Item("pcode"), rsOrderDetail.Rows(j).Item("pno1"))

                        If moneytype = 1 Then
                            maxDisc = dic("dis")
                        Else
                            maxDisc = dic("Dis1")
                        End If

                        Dim ddmdis As Object = Val(dic("dis"))
                        Dim ddmdis1 As Object = Val(dic("Dis1"))
                        Dim ddmdis2 As Object = Val(dic("dis2"))
                        Dim ddmRsDis As Object = Val(dic("RsDis"))

                        Dim nrow As Integer = 0
                        Dim totDiscount As String = ""

                        ' CumulativeNet and CumulativeAmount are still 0 here, so the string is
                        ' just Dis1 "+" dis2. For example, 5 and 2 give "5+2", which MultiDisc
                        ' turns into the single percent used below.
                        If rsPara.Rows(0).Item("multidiscount") = True Then
                            totDiscount = (Val(CumulativeNet) + Val(ddmdis1)) & "+" & (Val(CumulativeAmount) + Val(ddmdis2))
                            alldiscunt = totDiscount
                            maxDisc = MultiDisc(totDiscount)
                        End If
                    Else
                        ' A non-zero percent typed on the order line always wins over the discount
                        ' master.
                        maxDisc = rsOrderDetail.Rows(j).Item("discountper")
                    End If

                    Dim rsbatch As New DataTable
                    ' When the order names a batch, the query targets that batch. Otherwise it
                    ' takes any qualifying batch of the product, earliest entdate first. Dates are
                    ' written as #MM/dd/yyyy# literals for the Access SQL dialect.
                    If m.Trim <> "" Then
                        If negativeStock = 0 Then
                            ' AND binds tighter than OR. So this returns the named unexpired
                            ' batch, plus any batch of the product that has no expiry date,
                            ' whatever its batch number, when it holds the full outstanding
                            ' quantity.
                            asSql = "Select * From Stock Where Pno1 = (" & Val(pno1) & ") And batchno='" & m & "' And Quantity >= (" & Val(actQty) & ") And ExpDate > #" & Format(Date.Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(pno1) & ") And Quantity >= (" & Val(actQty) & ") And ExpDate is Null"
                        Else
                            If billingMode = 1 Then
                                If rsPara.Rows(0).Item("negativebilling") = False Then
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(pno1) & ") And batchno='" & m & "' And Quantity > (0) And ExpDate > #" & Format(Date.Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(pno1) & ") And Quantity > (0) And ExpDate is Null"
                                Else
                                    ' With negative billing, stock quantity is not checked, so the
                                    ' named batch is returned even at zero or below. Only expiry,
                                    ' unexpired or none, filters it.
                                    asSql = "Select * From Stock Where (Pno1 = (" & Val(pno1) & ") And batchno='" & m & "'  And ExpDate > #" & Format(Date.Now.Date, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(pno1) & ") and batchno='" & m & "'  And ExpDate is Null)"
                                End If
                            Else
                                If rsPara.Rows(0).Item("negativebilling") = False Then
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(pno1) & ") And batchno='" & m & "' And Quantity >= (" & Val(actQty) & ") And ExpDate > #" & Format(Date.Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(pno1) & ") And Quantity >= (" & Val(actQty) & ") And ExpDate Is Null"
                                Else
                                    asSql = "Select * From Stock Where (Pno1 = (" & Val(pno1) & ") And batchno='" & m & "' And ExpDate > #" & Format(dt, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(pno1) & ") and batchno='" & m & "' And ExpDate Is Null)"
                                End If
                            End If
                        End If

                    Else
                        If negativeStock = 0 Then
                            ' Every row returned already holds the full outstanding quantity, so
                            ' the first batch by entdate covers the whole line and the loop stops
                            ' after it.
                            asSql = "Select * From Stock Where Pno1 = (" & Val(pno1) & ") And Quantity >= (" & Val(actQty) & ") And ExpDate > #" & Format(Date.Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(pno1) & ") And Quantity >= (" & Val(actQty) & ") And ExpDate is Null Order BY entdate"
                        Else
                            If billingMode = 1 Then
                                If rsPara.Rows(0).Item("negativebilling") = False Then
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(pno1) & ") And Quantity > (0) And ExpDate > #" & Format(Date.Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(pno1) & ") And Quantity > (0) And ExpDate is Null Order BY entdate"
                                Else
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(pno1) & ") And Quantity > (0) And ExpDate > #" & Format(Date.Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(pno1) & ")  And ExpDate is Null Order BY entdate"
                                End If
                            Else
                                If rsPara.Rows(0).Item("negativebilling") = False Then
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(pno1) & ") And Quantity >= (" & Val(actQty) & ") And ExpDate > #" & Format(Date.Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(pno1) & ") And Quantity >= (" & Val(actQty) & ") And ExpDate Is Null Order BY entdate"
                                Else
                                    ' Under negative billing any unexpired or undated batch of the
                                    ' product qualifies regardless of stock, oldest entdate first.
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(pno1) & ") And ExpDate > #" & Format(dt, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(pno1) & ") And ExpDate Is Null Order BY entdate"
                                End If
                            End If
                        End If
                    End If

                    Dim nSgstPer As Object = rsOrderDetail.Rows(j).Item("taxper")
                    rsbatch = asFillDataTable(asSql, asCon)
                    ' If no batch matches, the line bills nothing and writes no saledetail row,
                    ' stock or releaseqty change.
                    Dim iTotal As Object = rsbatch.Rows.Count
                    If iTotal > 0 Then
                        rsRecordCounter = 0
                        Dim lCounter As Integer = 0
                        For K As Integer = 0 To rsbatch.Rows.Count - 1
                            Dim nQty As Object = rsbatch.Rows(K).Item("Quantity")
                            ' A zero or negative stock figure is flipped to a positive value, so
                            ' the line can still pass the check at 202. For example, -3 becomes 4
                            ' and 0 becomes 1.
                            If negativeStock = 1 Then
                                If Val(nQty) <= 0 Then
                                    nQty = Val(nQty) * -1 + 1
                                End If
                            End If
                            If negativeStock = 0 Then
                                If Val(nQty) < 0 Then
                                    nQty = Val(nQty) * -1 + 1
                                End If
                                ' Without negative billing, the working quantity is raised to at
                                ' least the outstanding quantity. This check only gates the batch;
                                ' the billed amount is worked out separately below.
                                If Val(nQty) < actQty Then
                                    nQty = actQty
                                End If
                            End If
                            If Val(nQty) = 0 Then
                                If negativeStock = 0 Then
                                    nQty = actQty
                                End If
                            End If
                            If Val(nQty) > 0 Then
                                ' A zero rate on the order line takes the batch Salerate, or 0
                                ' when that is null. Once set, the rate carries to later batches
                                ' of the same line.
                                If saleRate = 0 Then
                                    saleRate = Format(IIf(IsDBNull(rsbatch.Rows(K).Item("Salerate")), 0, rsbatch.Rows(K).Item("Salerate")), "########0.00")
                                End If
                                Dim npno1 As String = ""
                                Dim nBatchno As String = ""
                                Dim ncMRP As String = ""
                                Dim nSaleRate As String = ""
                                Dim nQuantity As Double = 0
                                Dim nFreeQuantity As Double = 0
                                Dim nAmt As String = "0"
                                Dim nradadis As String = "0"
                                Dim ndisAMt As String = "0"
                                Dim nTax As String = ""
                                Dim njold As String = "0"
                                Dim dasf As String = ""
                                Dim typlike As String = ""
                                Dim nNetRate As String = "0"
                                Dim nNetAmount As String = "0"
                                Dim nCessAmt As String = "0"
                                Dim nRsDis As String = "0"
                                Dim nRsDisAmt As String = "0"
                                Dim nradadisamt As String = "0"
                                npno1 = Val(pno1)
                                nBatchno = rsbatch.Rows(K).Item("Batchno")
                                ncMRP = Format(rsbatch.Rows(K).Item("mrp"), "########0.00")
                                Dim nMRP As Object = Format(rsbatch.Rows(K).Item("mrp"), "########0.00")
                                Dim dsdf As String
                                Dim nAmount As String = ""
                                ' A positive result from SaleRateInclusiveRateSale replaces the
                                ' rate. The rate is then cut to the parameter's decimalupto places
                                ' before use.
                                nAmount = SaleRateInclusiveRateSale(nSgstPer, saleRate, npno1, nBatchno, asPartyCode, Val(ncMRP), asCon, rsPara.Rows(0).Item("decimalupto"))

                                If Val(nAmount) > 0 Then
                                    saleRate = Val(nAmount)
                                End If
                                Dim vfgdf As Object = Val(saleRate)
                                dsdf = as_DecimalUpto24Num(vfgdf, rsPara.Rows(0).Item("decimalupto"))
                                nSaleRate = dsdf

                                Dim nStockQty As Object
                                Dim nPendingQty As Object
                                Dim nBillQty As Object
                                Dim njsc As Object
                                Dim NcFreequantity As Object

                                ' Here TotalAmount is the quantity already billed for this line,
                                ' not money. The bill is the smaller of the stock, raised to at
                                ' least actQty, and what is still pending. For example, actQty 10
                                ' with a batch of 25 bills 10 and sets njsc to 5, which ends the
                                ' batch loop.
                                If negativeStock = 0 Then

                                    If rsbatch.Rows(K).Item("Quantity") > 0 Then

                                        nStockQty = rsbatch.Rows(K).Item("Quantity")
                                        If Val(nStockQty) < actQty Then
                                            nStockQty = actQty
                                        End If
                                    Else
                                        nStockQty = actQty
                                    End If
                                    nPendingQty = Val(actQty) - Val(TotalAmount)
                                    If Val(nStockQty) < Val(nPendingQty) Then
                                        nBillQty = nStockQty
                                        njsc = 0
                                    Else
                                        nBillQty = nPendingQty
                                        njsc = 5
                                    End If

                                    ' Formatting and re-reading rounds the quantity to at most
                                    ' four decimals, so 3.14159 becomes 3.1416.
                                    nBillQty = Format(Val(nBillQty), "########0.00##")
                                    nBillQty = Val(nBillQty)

                                    NcFreequantity = 0

                                Else
                                    ' Under negative billing the whole outstanding quantity is
                                    ' billed from the first batch, and njsc 5 stops further
                                    ' batches.
                                    nBillQty = Format(Val(actQty), "########0.00##")
                                    nBillQty = Val(nBillQty)

                                    NcFreequantity = 0

                                    njsc = 5

                                End If

                                TotalAmount = Val(TotalAmount) + Val(nBillQty)

                                Dim vscheme As Object
                                ' WithScheme 2 asks Sk_PartyProductScheme for a party-wise scheme
                                ' on today's date. Any other value reads the Scheme column of the
                                ' batch.
                                If WithScheme = 2 Then
                                    vscheme = Sk_PartyProductScheme(asCon, SchemePartyCode, pno1, nBillQty, Date.Now.Date, 0, 0)
                                Else
                                    vscheme = IIf(IsDBNull(rsbatch.Rows(K).Item("Scheme")), "", rsbatch.Rows(K).Item("Scheme"))
                                End If

                                If (LTrim(RTrim(vscheme)) <> "") Then

                                    If WithScheme = 2 Then
                                        ' The party scheme value is treated as a percentage share
                                        ' of free goods, truncated. For example, scheme 5 on 100
                                        ' gives 5/105*100 = 4.76, so free 4 and billed 96.
                                        NcFreequantity = (Val(vscheme) / (Val(nBillQty) + Val(vscheme))) * 100
                                        NcFreequantity = Fix(Val(NcFreequantity))
                                        nBillQty = Val(nBillQty) - Val(NcFreequantity)
                                    Else
                                        If vscheme <> "0" And vscheme <> "" Then
                                            ' The batch scheme is read as "buy+free", and a plain
                                            ' number is read as having no free part. Whole
                                            ' scheme sets are counted and any remainder goes to
                                            ' the billed side, so billed plus free still equals
                                            ' the original quantity. For example, "10+2" on 25
                                            ' gives np = 2, billed 20 + 1 = 21 and free 4.
                                            Dim arrs As Object = Split(vscheme & "+", "+")
                                            Dim sch1 As Object = Val(arrs(0))
                                            Dim sch2 As Object = Val(arrs(1))

                                            ' The batch scheme applies only when the bill exceeds
                                            ' the buy part. For example, "10+2" on 8 leaves 8
                                            ' billed and nothing free.
                                            If Val(nBillQty) > Val(sch1) Then
                                                Dim ndiv As Object = Val(sch1) + Val(sch2)
                                                Dim np As Object = Val(nBillQty) / Val(ndiv)

                                                np = Fix(Val(np))

                                                Dim cntr1Qty As Object = Val(sch1) * Val(np)
                                                Dim cntr2Qty As Object = Val(sch2) * Val(np)
                                                Dim tmpvscheme As Object = Val(cntr1Qty) + Val(cntr2Qty)
                                                Dim diffqty As Object = Val(nBillQty) - Val(tmpvscheme)
                                                cntr1Qty = Val(cntr1Qty) + Val(diffqty)

                                                nBillQty = Val(cntr1Qty)
                                                NcFreequantity = Val(cntr2Qty)
                                            End If
                                        End If

                                    End If

                                End If
                                ' Billed plus free is what later leaves stock and is added to
                                ' releaseqty, so the scheme never changes the total issued.
                                nQuantity = Val(nBillQty)
                                nFreeQuantity = Val(NcFreequantity)

                                ' The gross is quantity times rate to two decimals, and the
                                ' discount is gross times maxDisc over 100. For example, 96 at
                                ' 10.00 gives 960.00, and 5% of that is 48.00.
                                Dim ScmTotal As Object = Val(nBillQty) * Val(nSaleRate)
                                ScmTotal = Format(Val(ScmTotal), "########0.00")
                                TotalInvAmt = TotalInvAmt + ScmTotal
                                nAmt = Format(Val(ScmTotal), "########0.00")
                                Dim TotalDisc As Object = Val(ScmTotal) * Val(maxDisc) / 100
                                TotalDisc = Val(ScmTotal) * Val(maxDisc) / 100
                                TotalDisc = Format(Val(TotalDisc), "########0.00")

                                nradadis = Format(Val(maxDisc), "########0.00")

                                TotalDisc = Format(Val(TotalDisc), "########0.00")
                                ndisAMt = Format(Val(TotalDisc), "########0.00")

                                nTax = nSgstPer
                                If multidisc = 1 Then
                                    dasf = alldiscunt
                                Else
                                    dasf = " "
                                End If

                                ' TaxCal works out the tax amount from rate, MRP, billed and free
                                ' quantities, discount and tax percent. Its two-decimal result is
                                ' stored as the tax column and added to the invoice tax.
                                Dim nTotSgstAmt As Object = TaxCal(nSaleRate, ncMRP, nBillQty, NcFreequantity, maxDisc, nSgstPer, 0, 0, 0, 0, asCon)
                                nTotSgstAmt = Format(Val(nTotSgstAmt), "########0.00")
                                njold = Format(Val(nTotSgstAmt), "########0.00")
                                ' The scheme text goes into the saledetail scheme column only when
                                ' WithScheme is 1; otherwise a blank is written.
                                If WithScheme = 1 Then
                                    typlike = vscheme
                                Else
                                    typlike = " "
                                End If
                                nCessAmt = Format(Val(ncess_sma), "########0.00")
                                Dim nRsDisTotal As Object = Val(RsDiscount) * Val(nBillQty)
                                nRsDis = Format(Val(RsDiscount), "########0.00")
                                nRsDisAmt = Format(Val(nRsDisTotal), "########0.00")
                                nradadisamt = Format(Val(ntotdiscount), "########0.00")
                                Dim columns As Object = 0
                                Dim iNettote As Object = 0
                                ' The net amount is gross plus tax minus every discount amount,
                                ' and the net rate spreads it over billed plus free. For example,
                                ' 960 + 45.60 - 48 = 957.60 over 100 units gives 9.58.
                                columns = (Val(ScmTotal) + Val(njold) - (Val(ndisAMt) + Val(nRsDisAmt) + Val(nradadisamt))) / (Val(nQuantity) + Val(nFreeQuantity))
                                nNetRate = Format(Val(columns), "########0.00")
                                iNettote = Val(ScmTotal) + Val(njold) - (Val(ndisAMt) + Val(nRsDisAmt) + Val(nradadisamt))
                                nNetAmount = Format(Val(iNettote), "########0.00")

                                lCounter = lCounter + 1
                                ' These totals run across every line and order of the current
                                ' invoice and feed the header insert.
                                itotalnet = itotalnet + Val(ScmTotal)
                                totaltax = totaltax + Val(nTotSgstAmt)
                                totdis = totdis + Val(TotalDisc)

                                ' productpos is lCounter, which restarts at 1 for each order line.
                                ' orderno receives the order serial.
                                asSql = ("insert into " & SaleDetailTable & " (invno,pno1,batchno,quantity,freequantity,taxper,tax,rate,mrp,amount,netrate,NETAMOUNT,scheme,type,excise, discountrs,rscalamt,rscalamtdis,productpos,orderno,discount,discountper, DISCOUNT1, discount1Amt) values('" & invno.Replace("'", "''") & "'," & npno1 & ",'" & nBatchno.Replace("'", "''") & "'," & nQuantity & "," & nFreeQuantity & ",'" & nTax & "'," & njold & "," & nSaleRate & "," & ncMRP & "," & ScmTotal & "," & nNetRate & "," & nNetAmount & ",'" & typlike & "','SALE'," & nCessAmt & "," & nRsDis & "," & nRsDisAmt & "," & nRsDis & "," & lCounter & "," & rsorderin.Rows(I).Item("sno") & "," & ndisAMt & "," & nradadis & "," & IIf(multidisc = 1, nradadis, 0) & "," & IIf(multidisc = 1, ndisAMt, 0) & "  )")
                                asRunInsertUpdateQuery(asSql, asCon)

                                nItemCount += 1
                                ' Stock drops by billed plus free on the exact batch used, so
                                ' under negative billing it can go below zero.
                                asSql = "UPDATE STOCK SET QUANTITY=QUANTITY- " & (nQuantity + nFreeQuantity) & " WHERE BATCHNO='" & nBatchno.Replace("'", "''") & "' AND PNO1=" & npno1

                                asRunInsertUpdateQuery(asSql, asCon)

                                ' The update matches on order serial and product, so every detail
                                ' row of this order with the same product is raised by the same
                                ' amount.
                                asSql = "update orderindetail set releaseqty=releaseqty+" & (nQuantity + nFreeQuantity).ToString & " where sno=" & rsorderin.Rows(I).Item("sno") & " and pno1=" & npno1

                                asRunInsertUpdateQuery(asSql, asCon)

                                ' The invoice net is rebuilt from the running totals after every
                                ' row and rounded to a whole number, half up. For example, 1234.56
                                ' becomes 1235 with round-off 0.44, and 1234.40 becomes 1234 with
                                ' round-off -0.40. The round-off is stored as ROUNDEDOFF.
                                nactamt = itotalnet + totaltax - totdis
                                Dim nsTr As Object = Format(nactamt, "#######0.00")
                                Dim nActNum As Object = Fix(Val(Format(nactamt, "#######0.00")))

                                nActNum = nActNum + 0.5
                                If Val(nActNum) > nactamt Then
                                    nActNum = nActNum - 0.5
                                Else
                                    nActNum = nActNum + 0.5
                                End If
                                nactamt = Val(nActNum)
                                netAmount = Val(nActNum) - Val(nsTr)
                                netAmount = Val(Format(netAmount, "########0.00"))

                                nSaleCounter = nSaleCounter + 1
                                ' njsc above zero means the line is fully billed, so no later
                                ' batch is touched.
                                If Val(njsc) > 0 Then
                                    Exit For
                                End If
                            Else
                                rsRecordCounter = rsRecordCounter + 1
                            End If
                        Next
                    End If
                Next
                If rsRecordCounter > 0 Then asSql = "update orderin set WebToSale=true where sno=" & rsorderin.Rows(I).Item("sno")
            Next

            Dim webAmount As Double = 0
            ' A sale is written only when at least one saledetail row was inserted.
            If nSaleCounter > 0 Then

                ' The money voucher number is max(val(mno))+1 over the money table, or 1 when the
                ' table is empty.
                If moneytype = 1 Then
                    Dim nMno As String = ""
                    Dim ltot As Long = 0
                    ltot = as_GetValue("SELECT COUNT(*) AS TOT FROM [MONEY]", asCon)
                    If ltot > 0 Then
                        nMno = as_GetValue("select max(val(mno))+1 as tot from [money]", asCon)
                    End If
                    If Val(nMno) = 0 Then
                        nMno = "1"
                    End If
                    Dim DebitAmount As Double = 0
                    Dim CreditAmount As Double = 0
                    Dim NewCreditAmount As Double = 0
                    Dim NewDebitAmount As Double = 0

                    asSql = "Select iif(credit is null,0,credit) as tot from party where pcode=" & DefaultSaleRate
                    CreditAmount = as_GetValue(asSql, asCon)
                    asSql = "Select iif(debit is null,0,debit) as tot from party where pcode=1"
                    DebitAmount = as_GetValue(asSql, asCon)

                    NewCreditAmount = CreditAmount
                    NewDebitAmount = DebitAmount
                    asSql = "Update party set credit=" & NewCreditAmount.ToString & " where pcode=" & DefaultSaleRate

                    asRunInsertUpdateQuery(asSql, asCon)

                    asSql = "Update party set debit=" & NewDebitAmount.ToString & " where pcode=1"

                    asRunInsertUpdateQuery(asSql, asCon)

                    ' The customer gets a Cr entry fully paid and adjusted, and party code 1 gets
                    ' a matching Dr entry. Both party balances rise by the rounded invoice amount,
                    ' so the cash receipt offsets the sale.
                    asSql = "insert into moneydetail(mno,acctype,pcode,cramount,mdate,padjustment,paid)values('" & nMno & "','Cr'," & DefaultSaleRate & "," & nactamt & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#," & nactamt & "," & nactamt & ")"
                    asRunInsertUpdateQuery(asSql, asCon)

                    asSql = ""

                    asSql = "Update party set credit=credit+" & nactamt & " where pcode=" & DefaultSaleRate
                    asRunInsertUpdateQuery(asSql, asCon)

                    asSql = ""

                    asSql = "insert into moneydetail(mno,acctype,pcode,dramount,mdate)values('" & nMno & "','Dr',1," & nactamt & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"

                    asRunInsertUpdateQuery(asSql, asCon)
                    asSql = ""

                    asSql = "Update party set debit=debit+" & nactamt & " where pcode=1"

                    asRunInsertUpdateQuery(asSql, asCon)

                    asSql = ""

                    Dim moneyremarks As String = ""

                    moneyremarks = as_GetValue("Select iif(moneyremarks is null,'',moneyremarks) as moneyremarks from [message]", asCon)

                    Dim checkval As Long = 0

                    ' mop 'C' marks cash, and noofitem is 2 for the two moneydetail rows above.
                    ' csno repeats the voucher number, and the narration comes from the message
                    ' table.
                    asSql = "Insert into [money](mno, numberd,mop,mdate,noofitem,narration,SalesPersonNo,fromwhere,csno) values('" & nMno & "',0,'C',#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,2,'" & moneyremarks.Replace("'", "''") & "',0,1," & nMno & ")"

                    asRunInsertUpdateQuery(asSql, asCon)
                    asSql = ""

                    ' adjustvalue links the money voucher to the invoice number for the full
                    ' amount.
                    asSql = "Insert into adjustvalue (orderby,type,fromno,tono,amount,totype)values(1,15,'" & nMno & "','" & invno.Replace("'", "''") & "'," & nactamt & ",'Distribution')"

                    asRunInsertUpdateQuery(asSql, asCon)

                    asSql = ""
                    ' webAmount stays 0 for credit, and it becomes the PAID value in the sale
                    ' header.
                    webAmount = nactamt

                End If

                Dim OrderNo As String = ""
                ' The remarks quote the apporderno of the first order row, or nothing when it is
                ' null.
                OrderNo = IIf(IsDBNull(rsorderin.Rows(0).Item("apporderno")), "", rsorderin.Rows(0).Item("apporderno"))

                asSql = ""
                asSql = "Select * from party  where pcode=" & DefaultSaleRate.ToString

                Dim rsparty As New DataTable
                rsparty = asFillDataTable(asSql, asCon)
                Dim bstno As String = ""
                Dim gstintype As Integer = 0
                Dim statecode As String = ""
                Dim Phone1 As String = ""
                Dim invtype As Integer = 1
                Dim address2 As String = ""
                ' The customer's contact and GST fields are copied into the header. invtype is 1
                ' by default, 0 when the company has no state code, and 2 when the party's state
                ' differs. For example, company "27" and party "29" give 2. A missing party leaves
                ' these blank and invtype 1.
                If rsparty.Rows.Count > 0 Then
                    bstno = rsparty.Rows(0).Item("bstno").ToString
                    gstintype = Convert.ToInt16(rsparty.Rows(0).Item("gstintype"))
                    statecode = rsparty.Rows(0).Item("statecode").ToString
                    Phone1 = rsparty.Rows(0).Item("phone1").ToString
                    address2 = rsparty.Rows(0).Item("address2").ToString

                    Dim company_state As String = as_GetValue("select statecode from company", asCon)
                    If company_state = "" Then
                        invtype = 0
                    Else
                        If statecode <> company_state Then invtype = 2
                    End If
                End If

                ' GROSS holds the rounded net, TOTAL the pre-tax gross sum, PRODWISETAX and
                ' PRODWISEDISCOUNT the summed tax and discount, and ORDERNO the raw serial text.
                ' The header is written after its detail and money rows.
                asSql = "INSERT INTO " & SaleTable & " (INVNO,SERIESNAME,CSNO,INVDATE,INVTIME,PCODE,GROSS, NOITEM,PAID,TOTAL,REMARKS,INVOICETYPE,PRODWISETAX,PRODWISEDISCOUNT,ADDRESS1, ROUNDEDOFF,SALESPERSONNO,ORDERNO,INVMODE,BILLINGON,Phone1,bstno,GSTINTYPE,statecode,address2,invtype)VALUES('" & invno.Replace("'", "''") & "','" & nseriesname.Replace("'", "''") & "'," & nsno & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,#" & Format(Now, "hh:mm tt") & "#," & DefaultSaleRate & "," & nactamt & "," & nItemCount.ToString & "," & webAmount & "," & itotalnet & ",'CONVERTED FROM APP ORDER -" & OrderNo.Replace("'", "''") & "'," & moneytype & "," & totaltax & "," & totdis & ",''," & netAmount & ",0,'" & asSql3.Replace("'", "''") & "','A','SaleRate','" & Phone1.Replace("'", "''") & "','" & bstno.Replace("'", "''") & "'," & gstintype.ToString & ",'" & statecode.Replace("'", "''") & "','" & address2.Replace("'", "''") & "'," & invtype.ToString & ")"
                asRunInsertUpdateQuery(asSql, asCon)

                asSql = ""

                ' JK_AcceptSale runs only after the header insert, and the log entry then records
                ' the rounded amount, tax and discount.
                Gen.JK_AcceptSale(invno)

                WriteOrderToSaleUserLog(invno, asCon, nactamt, totaltax, totdis)
                ' The row in XXX keyed by "SALE" plus the invoice number is deleted in both the
                ' accepted and rejected paths.
                asSql = "DELETE * FROM XXX WHERE SNO='SALE" & invno.Replace("'", "''") & "'" : asRunInsertUpdateQuery(asSql, asCon)
                asSql = ""
                noitems = noitems + 1
                Dim dtable2 As New DataTable

                ' rsorderin is reused here, since the order rows are no longer needed after the
                ' apporderno read above.
                asSql = "select * from invmaxno where itype='SALE' and iif(SeriesN is null,'',SeriesN)='" & nseriesname.Replace("'", "''") & "'"
                rsorderin = asFillDataTable(asSql, asCon)
                Dim maxInvDate As Date = Nothing
                If rsorderin.Rows.Count > 0 Then
                    maxInvDate = rsorderin.Rows(0).Item("maxinvdate")
                    ' The series record moves forward only when this invoice date is not earlier
                    ' than the stored one. For example, stored 10th with invoice 12th updates it,
                    ' while stored 15th leaves it as is.
                    If Not (maxInvDate > asInvDate) Then
                        asSql = "Update invmaxno set sno='" & nsno & "', MAXINVDATE=#" & Format(asInvDate, "MM\/dd\/yyyy") & "# where seriesn='" & nseriesname.Replace("'", "''") & "' and itype='SALE'"
                        asRunInsertUpdateQuery(asSql, asCon)
                    End If
                Else
                    asSql = "insert into invmaxno (itype,seriesn,sno,maxinvdate)values('SALE','" & nseriesname.Replace("'", "''") & "'," & nsno & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(asSql, asCon)
                End If

                ' This builds text such as "Order No: 12 --> A125, Order No: 13 --> A126". Orders
                ' that billed nothing add no entry.
                If AllOrderNo = "" Then
                    AllOrderNo = "Order No: " & n & " --> " & invno
                Else
                    AllOrderNo = AllOrderNo & ", Order No: " & n & " --> " & invno
                End If

            Else
                ' Nothing was billed, so no header, money or invmaxno rows are written and the
                ' reserved number goes to JK_RejectSale.
                asSql = "DELETE * FROM XXX WHERE SNO='SALE" & invno.Replace("'", "''") & "'" : asRunInsertUpdateQuery(asSql, asCon)
                asSql = ""
                Gen.JK_RejectSale(invno)
            End If
        Next

        ' The caller's connection is closed here, so it must be reopened before any further use.
        asCon.Close()
        Return AllOrderNo
    End Function

End Class
End Namespace

Imports System.Data.OleDb
Imports System.Globalization

Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale

    ''' <summary>
    ''' Converts each order whose sno appears in the comma-separated list passed as asPartyCode, and
    ''' whose date equals asDate, into one sale invoice. For each order it writes saledetail lines
    ''' from the order lines that are still pending, reduces stock and raises releaseqty. When
    ''' defaultcashcredit is set it also posts a receipt. It then inserts the sale header and moves
    ''' the series high-water mark. It returns the created invoice numbers joined by commas, or an
    ''' empty string if nothing was converted, and it closes asCon before returning.
    ''' </summary>
    Public Function asConvertOrderToSale_PartyOrdWise(asPartyCode As String, ByVal asCon As OleDbConnection, ByVal asDate As Date, ByVal asBillSeries As String) As String
        Dim asSaleFrom, asNearExpiryDays, asNegativeBilling, asMultiDiscount, asStockMrp, asAllowClaim, asSchemeCalculation, asAccountHead, asActualSaleTotal, asExciseAmt, asDeduction As Object

        Dim asQueryString As String = ""
        Dim asStockQueryString As String = ""
        Dim asBatchNo As String = ""

        Dim asPendingQty As Object
        Dim asBillingRate As Object

        Dim asProductTable As New DataTable
        Dim asParameterTable As New DataTable

        ' Every parameter read below comes from row 0, so the parameter table must hold at least
        ' one row or these lookups fail.
        asParameterTable = asFillDataTable("select * from parameter", asCon)
        asSaleFrom = asParameterTable.Rows(0).Item("AutoSchemeSaleFrom")
        asNearExpiryDays = asParameterTable.Rows(0).Item("nearexpirydays")
        ' negativebilling is reduced to a 1/0 flag. The flag chooses the stock query, how stock
        ' quantity is adjusted, and whether one stock row takes the whole pending quantity.
        If asParameterTable.Rows(0).Item("negativebilling") = True Then
            asNegativeBilling = 1
        Else
            asNegativeBilling = 0
        End If
        If Convert.ToInt16(asParameterTable.Rows(0).Item("multidiscount")) > 0 Then
            asMultiDiscount = 1
        Else
            asMultiDiscount = 0
        End If

        Dim asDiscountOnWhich As Integer = 0

        ' 1 when defaultcashcredit is true, otherwise 2. The value picks the discount-master key
        ' ("dis" or "Dis1"), decides whether a receipt is posted after the lines are written, and
        ' is stored in the sale header.
        asDiscountOnWhich = CType(as_GetValue("select iif(defaultcashcredit=true,1,2) as tot from parameter", asCon), Integer)

        Dim asInvSeries As String = ""

        Dim asLastInvNo As Long = 0

        ' asNumericSnoList rejects non-numeric entries before the query is built. The backslash in
        ' MM\/dd\/yyyy forces a literal slash for the Access #date# literal, whatever the
        ' culture's date separator. The left join leaves statecode null for an order with no
        ' matching party.
        asQueryString = "select orderin.*, party.statecode  from orderin left join party on orderin.pcode=party.pcode where orderin.sno in (" + asNumericSnoList(asPartyCode) + ") and orderin.date=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
        asProductTable = asFillDataTable(asQueryString, asCon)

        Dim ashdnNooforders As Integer = 0

        ' Holds today's date. In the negative-billing stock queries it acts as the expiry cutoff
        ' in place of Now.Date.
        asAllowClaim = Now.Date
        Dim asOrderNo As String = ""
        Dim asBILLSeriesN As String = ""
        Dim asBillSno As String = ""

        Dim asActualSaleAmount As Double = 0
        Dim asTaxAmt As Double = 0
        Dim asDiscountToPass As Double = 0
        Dim asNetAmount As Double = 0
        Dim asRoundOff As Double = 0

        Dim asTotalItems As Integer = 0
        Dim asConvertedItems As Integer = 0
        Dim asOrderShift As Integer = 0


        ' One pass per order. The totals and counters are reset at the top so that each invoice
        ' carries only its own lines.
        For asCount As Integer = 0 To asProductTable.Rows.Count - 1
            asOrderShift = 0
            asActualSaleAmount = 0
            asTaxAmt = 0
            asDiscountToPass = 0
            asNetAmount = 0
            asRoundOff = 0
            asTotalItems = 0
            asConvertedItems = 0

            Dim asLineNo As Integer = 0

            Dim asBILLSeriesArr As String() = Nothing
            Dim asBillNo As String
            Dim asSaleFromTable, asSaleItemTable As String
            asBillNo = ""

            asSaleFromTable = "sale"
            asSaleItemTable = "saledetail"

            asLastInvNo = 0
            ' Despite its name, asLastInvNo holds the order's party code. It is used to fetch the
            ' invoice number, for the party credit updates and as the sale PCODE.
            asLastInvNo = CType(asProductTable.Rows(asCount).Item("pcode"), Long)
            asOrderShift = asProductTable.Rows(asCount).Item("ordershift")
            ' asSaleInvoice returns a string of the form "billno::series::serial". All three parts
            ' are indexed, so a reply with fewer than two "::" separators throws here.
            asBILLSeriesArr = Split(asSaleInvoice(asCon, asSaleFromTable, asLastInvNo, asBillSeries), "::")
            asBillNo = asBILLSeriesArr(0)
            asBILLSeriesN = asBILLSeriesArr(1)
            asBillSno = asBILLSeriesArr(2)

            ' From here on asPartyCode holds the current order's party code, not the sno list it
            ' arrived with.
            asPartyCode = 0
            asPartyCode = asProductTable.Rows(asCount).Item("pcode")

            Dim TempTable As New DataTable

            ' Only order lines with quantity > releaseqty are fetched, so lines already fully
            ' released are skipped on a rerun.
            asQueryString = "Select * from orderindetail where sno=" & asProductTable.Rows(asCount)("sno") & " AND quantity>releaseqty"
            TempTable = asFillDataTable(asQueryString, asCon)

            Dim asCSNo2 As Integer = 0


            For j As Integer = 0 To TempTable.Rows.Count - 1

                Dim asProductPno As String = "0"
                asProductPno = TempTable.Rows(j).Item("pno1")

                asBillingRate = TempTable.Rows(j).Item("rate")
                ' Pending quantity is ordered minus already released. For example, 10 ordered with
                ' 4 released leaves 6 to bill.
                asPendingQty = TempTable.Rows(j).Item("QUANTITY") - TempTable.Rows(j).Item("ReleaseQty")
                ' Single quotes are doubled because the batch number is later embedded in quoted
                ' SQL literals.
                asBatchNo = TempTable.Rows(j)("batchno").ToString.Replace("'", "''")
                Dim asIssuedQty As Object = 0
                Dim asTotal As Object = 0
                Dim asDis1 As Object = 0
                Dim asDis2 As Object = 0
                Dim asRsDis As Object = 0
                Dim asMultiDisCountPerc As Object = 0
                Dim asSchemeText As Object = ""

                Dim asDiscount As Object
                Dim asTempCSNo As Integer = 0
                Dim MultiDisNew As String = ""
                ' A line with a zero discountper takes its discount from the discount master for
                ' this party and product. Otherwise the line's own percentage is used.
                If TempTable.Rows(j).Item("discountper") = 0 Then
                    Dim dicVal As IDictionary = DiscountMasterDistribution_ReturnVal(asCon, asProductTable.Rows(asCount).Item("pcode"), TempTable.Rows(j).Item("pno1"))
                    If asDiscountOnWhich = 1 Then
                        asDiscount = dicVal(key:="dis")
                    Else
                        asDiscount = dicVal(key:="Dis1")
                    End If
                    Dim asDisVal As Object = Val(dicVal(key:="dis"))
                    Dim asDis1Val As Object = Val(dicVal(key:="Dis1"))
                    Dim asDis2Val As Object = Val(dicVal(key:="dis2"))
                    Dim asRsDisVal As Object = Val(dicVal(key:="RsDis"))
                    asTempCSNo = 0
                    Dim asTempMulti As String = ""
                    If asParameterTable.Rows(0).Item("multidiscount") = True Then
                        ' asDis1 and asDis2 are still 0 here, so the string is just the two master
                        ' discounts. For example, Dis1 10 and dis2 5 give "10+5", which is kept
                        ' for the saledetail multi-discount text and passed to MultiDisc to get
                        ' the discount actually applied.
                        asTempMulti = Val(asDis1) + Val(asDis1Val) & "+" & Val(asDis2) + Val(asDis2Val)
                        MultiDisNew = asTempMulti
                        asDiscount = MultiDisc(asTempMulti)
                    End If
                Else
                    asDiscount = TempTable.Rows(j).Item("discountper")
                End If

                Dim asOptStock As New DataTable

                ' With a batch number the stock search is limited to that batch; without one, all
                ' of the product's stock is searched. Each query accepts stock rows that are not
                ' yet expired or that have no expiry date.
                If asBatchNo.Trim <> "" Then
                    If asNegativeBilling = 0 Then
                        ' AND binds tighter than OR in this unparenthesised filter. As a result,
                        ' the null-expiry alternative matches any batch of the product, not only
                        ' asBatchNo.
                        asStockQueryString = "Select * From Stock Where Pno1 = (" & Val(asProductPno) & ") And batchno='" & asBatchNo & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductPno) & ") And ExpDate is Null"
                    ElseIf asSchemeCalculation = 1 Then
                        If asParameterTable.Rows(0).Item("negativebilling") = False Then
                            asStockQueryString = "Select * From Stock Where Pno1 = (" & Val(asProductPno) & ") And batchno='" & asBatchNo & "' And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductPno) & ") And Quantity > (0) And ExpDate is Null"
                        Else
                            asStockQueryString = "Select * From Stock Where (Pno1 = (" & Val(asProductPno) & ") And batchno='" & asBatchNo & "'  And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(asProductPno) & ") and batchno='" & asBatchNo & "'  And ExpDate is Null)"
                        End If
                    Else
                        If asParameterTable.Rows(0).Item("negativebilling") = False Then
                            asStockQueryString = "Select * From Stock Where Pno1 = (" & Val(asProductPno) & ") And batchno='" & asBatchNo & "' And Quantity >= (" & Val(asPendingQty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductPno) & ") And Quantity >= (" & Val(asPendingQty) & ") And ExpDate Is Null"
                        Else
                            asStockQueryString = "Select * From Stock Where (Pno1 = (" & Val(asProductPno) & ") And batchno='" & asBatchNo & "' And ExpDate > #" & Format(asAllowClaim, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(asProductPno) & ") and batchno='" & asBatchNo & "' And ExpDate Is Null)"
                        End If
                    End If
                Else
                    If asNegativeBilling = 0 Then
                        ' Order BY entdate returns the oldest stock entries first, so the earliest
                        ' stock is consumed first when several rows qualify.
                        asStockQueryString = "Select * From Stock Where Pno1 = (" & Val(asProductPno) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductPno) & ") And ExpDate is Null Order BY entdate"
                    ElseIf asSchemeCalculation = 1 Then
                        If asParameterTable.Rows(0).Item("negativebilling") = False Then
                            asStockQueryString = "Select * From Stock Where Pno1 = (" & Val(asProductPno) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductPno) & ") And Quantity > (0) And ExpDate is Null Order BY entdate"
                        Else
                            asStockQueryString = "Select * From Stock Where Pno1 = (" & Val(asProductPno) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductPno) & ")  And ExpDate is Null Order BY entdate"
                        End If
                    Else
                        If asParameterTable.Rows(0).Item("negativebilling") = False Then
                            asStockQueryString = "Select * From Stock Where Pno1 = (" & Val(asProductPno) & ") And Quantity >= (" & Val(asPendingQty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductPno) & ") And Quantity >= (" & Val(asPendingQty) & ") And ExpDate Is Null Order BY entdate"
                        Else
                            asStockQueryString = "Select * From Stock Where Pno1 = (" & Val(asProductPno) & ") And ExpDate > #" & Format(asAllowClaim, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductPno) & ") And ExpDate Is Null Order BY entdate"
                        End If
                    End If
                End If

                ' The tax percentage comes from the order line, not the stock row. The same value
                ' feeds the inclusive-rate lookup, TaxCal and the saledetail taxper column.
                Dim asTaxRate As Object = TempTable.Rows(j).Item("taxper")

                asOptStock = asFillDataTable(asStockQueryString, asCon)
                Dim asOptStockCount As Object = asOptStock.Rows.Count


                If asOptStockCount > 0 Then
                    asCSNo2 = 0
                    ' Walks the candidate stock rows. A row with a usable quantity produces one
                    ' saledetail line, and the loop ends once the pending quantity is fully issued
                    ' (asStopFlag > 0).
                    For i As Integer = 0 To asOptStock.Rows.Count - 1
                        Dim asStockQty As Object = asOptStock.Rows(i).Item("Quantity")
                        ' With negative billing, a zero or negative stock quantity is turned
                        ' positive plus one (for example, -3 becomes 4 and 0 becomes 1), so the
                        ' row still counts as available.
                        If asNegativeBilling = 1 Then
                            If Val(asStockQty) <= 0 Then
                                asStockQty = Val(asStockQty) * -1 + 1
                            End If
                        End If
                        If asNegativeBilling = 0 Then
                            ' Without negative billing, negative stock is flipped the same way and
                            ' then raised to the pending quantity. For example, stock 2 with 6
                            ' pending is treated as 6, so stock on hand does not stop the line
                            ' from being billed.
                            If Val(asStockQty) < 0 Then
                                asStockQty = Val(asStockQty) * -1 + 1
                            End If

                            If Val(asStockQty) < asPendingQty Then
                                asStockQty = asPendingQty
                            End If
                        End If

                        ' A zero quantity is replaced by the pending quantity only when negative
                        ' billing is off. Otherwise the row falls through to the skip counter
                        ' below.
                        If Val(asStockQty) = 0 Then
                            If asNegativeBilling = 0 Then
                                asStockQty = asPendingQty
                            End If
                        End If

                        If Val(asStockQty) > 0 Then
                            ' An order rate of 0 falls back to the stock row's Salerate, with null
                            ' treated as 0. Because asBillingRate persists across stock rows, the
                            ' first row's rate is kept for later rows of the same order line.
                            If asBillingRate = 0 Then
                                asBillingRate = Format(IIf(IsDBNull(asOptStock.Rows(i)("Salerate")) = True, 0, asOptStock.Rows(i)("Salerate")), "########0.00")
                            End If

                            Dim tempProdpno As String = ""
                            Dim tempBatchno As String = ""
                            Dim tempMrp As String = ""
                            Dim tempSaleRate As String = ""
                            Dim tempSaleQty As Double = 0.0
                            Dim tempFreeQty As Double = 0.0
                            Dim tempAmount As String = "0"
                            Dim tempDiscPer As String = "0"
                            Dim tempDiscAmt As String = "0"
                            Dim tempTaxPer As String = ""
                            Dim tempTax As String = "0"
                            Dim tempMultiDisc As String = ""
                            Dim tempScheme As String = ""
                            Dim tempNetRate As String = "0"
                            Dim tempNetAmount As String = "0"
                            Dim tempExcise As String = "0"
                            Dim tempRsDis As String = "0"
                            Dim tempRsCalAmt As String = "0"
                            Dim tempDeduction As String = "0"
                            tempProdpno = Val(asProductPno)
                            tempBatchno = asOptStock.Rows(i)("Batchno")
                            tempMrp = Format(asOptStock.Rows(i)("mrp"), "########0.00")
                            asStockMrp = Format(asOptStock.Rows(i)("mrp"), "########0.00")

                            Dim tmpBILLINGRATE As String
                            Dim tmpinclusiverate As String = ""
                            ' A positive inclusive rate replaces the billing rate before rounding.
                            ' A result of 0 or less leaves the order or stock rate unchanged.
                            tmpinclusiverate = SaleRateInclusiveRateSale(asTaxRate, asBillingRate, tempProdpno, tempBatchno, asPartyCode, Val(tempMrp), asCon, asParameterTable.Rows(0).Item("decimalupto"))
                            If Val(tmpinclusiverate) > 0 Then
                                asBillingRate = Val(tmpinclusiverate)
                            End If

                            Dim asUnitBillingRate As Object = Val(asBillingRate)
                            ' The unit rate is rounded to the number of decimals given by the
                            ' decimalupto parameter, and this rounded rate is the one billed.
                            tmpBILLINGRATE = as_DecimalUpto24Num(asUnitBillingRate, asParameterTable.Rows(0).Item("decimalupto"))

                            tempSaleRate = tmpBILLINGRATE

                            Dim asAvailQty, asBalanceQty, asSaleQty, asStopFlag, asFreeQty As Object
                            ' Available stock is raised to at least the pending quantity, and the
                            ' balance is pending minus what earlier stock rows already issued. For
                            ' example, pending 6, issued 0 and stock 10 give available 10 and
                            ' balance 6, so 6 is sold and asStopFlag 5 ends the stock loop.
                            If asNegativeBilling = 0 Then
                                If asOptStock.Rows(i).Item("Quantity") > 0 Then
                                    asAvailQty = asOptStock.Rows(i).Item("Quantity")
                                    If Val(asAvailQty) < asPendingQty Then
                                        asAvailQty = asPendingQty
                                    End If
                                Else
                                    asAvailQty = asPendingQty
                                End If

                                asBalanceQty = Val(asPendingQty) - Val(asIssuedQty)

                                If Val(asAvailQty) < Val(asBalanceQty) Then
                                    asSaleQty = asAvailQty
                                    asStopFlag = 0
                                Else
                                    asSaleQty = asBalanceQty
                                    asStopFlag = 5
                                End If
                                asSaleQty = Format(Val(asSaleQty), "########0.00")
                                asSaleQty = Val(asSaleQty)
                                asFreeQty = 0
                            Else
                                ' Under negative billing the whole pending quantity is sold from
                                ' this first stock row, and the loop stops after it.
                                asSaleQty = Format(Val(asPendingQty), "########0.00")
                                asSaleQty = Val(asSaleQty)
                                asFreeQty = 0
                                asStopFlag = 5
                            End If

                            ' The running issued total lowers the balance that any following stock
                            ' row of the same order line may take.
                            asIssuedQty = Val(asIssuedQty) + Val(asSaleQty)

                            Dim asClaimPer As Object
                            ' When AutoSchemeSaleFrom is 2, the scheme comes from the
                            ' party-product scheme lookup for this quantity. Otherwise it is the
                            ' stock row's Scheme text, with null treated as empty.
                            If asSaleFrom = 2 Then
                                asClaimPer = Sk_PartyProductScheme(asCon, asPartyCode, asProductPno, asSaleQty, Now.Date, 0, 0)
                            Else
                                asClaimPer = IIf(IsDBNull(asOptStock.Rows(i)("Scheme")), "", asOptStock.Rows(i)("Scheme"))
                            End If

                            If LTrim(RTrim(asClaimPer)) <> "" Then
                                If asSaleFrom = 2 Then
                                    ' The party scheme is converted to a free quantity as
                                    ' Fix(claim / (sale + claim) × 100). For example, claim 10 on
                                    ' sale 90 gives 10 free, and the billed quantity drops to 80.
                                    asFreeQty = (Val(asClaimPer) / ((Val(asSaleQty)) + Val(asClaimPer))) * 100
                                    asFreeQty = Fix(Val(asFreeQty))
                                    asSaleQty = Val(asSaleQty) - Val(asFreeQty)

                                Else
                                    If asClaimPer <> "0" And asClaimPer <> "" Then
                                        Dim asTempArr As Object
                                        ' A stock scheme has the form "buy+free". Appending "+"
                                        ' guarantees a second element, so "10" reads as 10+0. For
                                        ' example, "10+2" on a quantity of 25 gives 2 full sets
                                        ' (20 sold, 4 free) plus a remainder of 1 added to sold,
                                        ' making 21 sold and 4 free, still 25 in total.
                                        asTempArr = Split(asClaimPer & "+", "+")
                                        Dim asTempFreeQty, asTempFreeRate As Object
                                        asTempFreeQty = Val(asTempArr(0))
                                        asTempFreeRate = Val(asTempArr(1))

                                        If Val(asSaleQty) > Val(asTempFreeQty) Then
                                            Dim mainFQty, AvgRate As Object
                                            Dim tempSQty, tempFQty, tempNQty As Object
                                            Dim TempSaleQty2 As Object

                                            mainFQty = Val(asTempFreeQty) + Val(asTempFreeRate)

                                            AvgRate = (Val(asSaleQty) / Val(mainFQty))
                                            AvgRate = Fix(Val(AvgRate))
                                            tempSQty = Val(asTempFreeQty) * Val(AvgRate)
                                            tempFQty = Val(asTempFreeRate) * Val(AvgRate)
                                            TempSaleQty2 = Val(tempSQty) + Val(tempFQty)
                                            tempNQty = Val(asSaleQty) - Val(TempSaleQty2)
                                            tempSQty = Val(tempSQty) + Val(tempNQty)
                                            asSaleQty = Val(tempSQty)
                                            asFreeQty = Val(tempFQty)
                                        End If
                                    End If
                                End If
                            End If

                            tempSaleQty = Val(asSaleQty)
                            tempFreeQty = Val(asFreeQty)

                            Dim asTempActualQty As Object
                            ' Only the sold quantity is charged, so free goods add nothing to the
                            ' line amount.
                            asTempActualQty = Val(asSaleQty) * Val(tempSaleRate)
                            asActualSaleTotal = asActualSaleTotal + asTempActualQty

                            tempAmount = Format(Val(asTempActualQty), "########0.00")

                            Dim asDiscToPass As Object

                            ' The discount is a percentage of the line amount. For example,
                            ' 1000.00 at 5% gives 50.00, rounded to two decimals.
                            asDiscToPass = (Val(asTempActualQty) * Val(asDiscount)) / 100
                            asDiscToPass = (Val(asTempActualQty) * Val(asDiscount)) / 100
                            asDiscToPass = Format(Val(asDiscToPass), "########0.00")

                            tempDiscPer = Format(Val(asDiscount), "########0.00")
                            tempDiscAmt = Format(Val(asDiscToPass), "########0.00")

                            tempTaxPer = asTaxRate

                            ' The multi-discount text is stored only when multidiscount is on.
                            ' Otherwise a single space is written.
                            If asMultiDiscount = 1 Then
                                tempMultiDisc = MultiDisNew
                            Else
                                tempMultiDisc = " "
                            End If

                            Dim asTax As Object = TaxCal(tempSaleRate, tempMrp, asSaleQty, asFreeQty, asDiscount, asTaxRate, 0, 0, 0, 0, asCon)
                            tempTax = Format(Val(asTax), "########0.00")

                            ' The scheme text is kept on the line only for AutoSchemeSaleFrom 1.
                            ' Party-product schemes are reflected only in the split between sold
                            ' and free quantity.
                            If asSaleFrom = 1 Then
                                tempScheme = asClaimPer
                            Else
                                tempScheme = " "
                            End If

                            tempExcise = Format(Val(asExciseAmt), "########0.00")

                            Dim asRsCalAmt As Object
                            asRsCalAmt = Val(asRsDis) * Val(asSaleQty)
                            tempRsDis = Format(Val(asRsDis), "########0.00")
                            tempRsCalAmt = Format(Val(asRsCalAmt), "########0.00")
                            tempDeduction = Format(Val(asDeduction), "########0.00")

                            Dim asNetRateCalc As Object = 0
                            Dim asNetAmountCalc As Object = 0
                            ' The net rate spreads the net line value over sold plus free units.
                            ' For example, amount 1000, tax 50 and discount 50 over 21 sold and 4
                            ' free give 1000 / 25 = 40.00.
                            asNetRateCalc = ((Val(asTempActualQty)) + Val(tempTax) - (Val(tempDiscAmt) + Val(tempRsCalAmt) + Val(tempDeduction))) / (Val(tempSaleQty) + Val(tempFreeQty))
                            tempNetRate = Format(Val(asNetRateCalc), "########0.00")

                            asNetAmountCalc = (Val(asTempActualQty)) + Val(tempTax) - (Val(tempDiscAmt) + Val(tempRsCalAmt) + Val(tempDeduction))
                            tempNetAmount = Format(Val(asNetAmountCalc), "########0.00")

                            ' asLineNo numbers the lines within this invoice. It becomes
                            ' productpos and is passed to the godown helper.
                            asLineNo = asLineNo + 1
                            asActualSaleAmount += Val(asTempActualQty)
                            asTaxAmt += Val(asTax)
                            asDiscountToPass += Val(asDiscToPass)


                            ' Writes one saledetail row. The invoice amount uses the unformatted
                            ' amount, orderno links the line back to the order's sno, and type is
                            ' fixed to SALE.
                            asQueryString = "insert into " & asSaleItemTable & " (invno,pno1,batchno,quantity,freequantity,taxper,tax," & _
                                            "rate,mrp,amount,netrate,NETAMOUNT,scheme,type,excise, discountrs,rscalamt,rscalamtdis,productpos," & _
                                            "orderno,discount,discountper) values('" & asBillNo & "'," & tempProdpno & ",'" & tempBatchno.Replace("'", "''") & "'," & tempSaleQty & "," & tempFreeQty & ",'" & tempTaxPer & "'," _
                                            & tempTax & "," & tempSaleRate & "," & tempMrp & "," & asTempActualQty & "," & tempNetRate & "," & tempNetAmount & ",'" & tempScheme & "','SALE'," & tempExcise & "," & tempRsDis & "," _
                                            & tempRsCalAmt & "," & tempRsDis & "," & asLineNo & "," & asProductTable.Rows(asCount)("sno") & "," & tempDiscAmt & "," & tempDiscPer & ")"


                            asRunInsertUpdateQuery(asQueryString, asCon)
                            asTotalItems = asTotalItems + 1
                            ' Stock of this batch and product is reduced by sold plus free
                            ' quantity. Under negative billing this can drive the quantity below
                            ' zero.
                            asStockQueryString = "UPDATE STOCK SET QUANTITY=QUANTITY- " & (tempSaleQty + tempFreeQty) & " WHERE BATCHNO='" & tempBatchno.Replace("'", "''") & "' AND PNO1=" & tempProdpno


                            asRunInsertUpdateQuery(asStockQueryString, asCon)


                            asApplyGodownForConvertedSale(asCon, TempTable.Rows(j), asBillNo, tempProdpno, tempBatchno, tempSaleQty + tempFreeQty, asLineNo)


                            ' releaseqty rises by the shipped quantity. The filter is only on
                            ' order sno and product, so every line of that product in the order is
                            ' raised.
                            asQueryString = "update orderindetail set releaseqty=releaseqty+" & (tempSaleQty + tempFreeQty).ToString & " where sno=" & asProductTable.Rows(asCount)("sno") & " and pno1=" & tempProdpno

                            asRunInsertUpdateQuery(asQueryString, asCon)

                            ' The invoice net is recomputed after every line, so the value left
                            ' after the last line covers the whole order.
                            asNetAmount = asActualSaleAmount + asTaxAmt - asDiscountToPass
                            Dim TempTemp As Object = asNetAmount
                            ' Rounds to the nearest whole unit, with halves rounding up. For
                            ' example, 123.30 gives 123 with round-off -0.30, and 123.70 gives 124
                            ' with round-off 0.30.
                            Dim TempTemp1 As Object = Fix(asNetAmount)
                            TempTemp1 = TempTemp1 + 0.5
                            If Val(TempTemp1) > asNetAmount Then

                                TempTemp1 = TempTemp1 - 0.5
                            Else

                                TempTemp1 = TempTemp1 + 0.5
                            End If

                            asNetAmount = Val(TempTemp1)

                            asRoundOff = Val(TempTemp1) - Val(TempTemp)

                            asConvertedItems = asConvertedItems + 1

                            ' A positive asStopFlag means the order line's pending quantity is
                            ' fully issued, so the remaining stock rows are not used.
                            If Val(asStopFlag) > 0 Then
                                Exit For
                            End If
                        Else
                            ' Counts stock rows whose adjusted quantity stayed at zero or below,
                            ' so no sale line was written for them.
                            asCSNo2 = asCSNo2 + 1
                        End If

                    Next
                End If
            Next

            If asCSNo2 > 0 Then
                asQueryString = "update orderin set WebToSale=true where sno=" & asProductTable.Rows(asCount)("sno")
            End If

            Dim asPayment As Double = 0
            ' A sale header, receipt and series update are written only for orders that produced
            ' at least one line. Otherwise only the XXX row for the reserved bill number is
            ' deleted.
            If asConvertedItems > 0 Then

                ' When defaultcashcredit is set, the sale is treated as paid. A receipt with a new
                ' money number is posted, and PAID in the header is set to the net amount.
                If asDiscountOnWhich = 1 Then

                    Dim tmpMnoForCrNote As String = ""
                    Dim tmpLastCrNoteNo As Long = 0
                    tmpLastCrNoteNo = CType(as_GetValue("SELECT COUNT(*) AS TOT FROM [MONEY]", asCon), Long)

                    If tmpLastCrNoteNo > 0 Then
                        ' The next receipt number is the largest numeric mno plus one. An empty
                        ' money table or a non-numeric result falls back to "1".
                        tmpMnoForCrNote = CType(as_GetValue("select max(val(mno))+1 as tot from [money]", asCon), String)
                    End If

                    If Val(tmpMnoForCrNote) = 0 Then
                        tmpMnoForCrNote = "1"
                    End If


                    Dim tmpSaleInvCr As Double = 0
                    Dim tmpSaleInvDr As Double = 0
                    Dim tPay As Double = 0
                    Dim asDebitAmt As Double = 0


                    asQueryString = "Select debit from party where pcode=1"
                    tmpSaleInvDr = as_GetValue(asQueryString, asCon)

                    asQueryString = "Select credit from party where pcode=" & asLastInvNo
                    tmpSaleInvCr = as_GetValue(asQueryString, asCon)

                    tPay = tmpSaleInvCr
                    asDebitAmt = tmpSaleInvDr

                    asQueryString = "Update party set credit=" & (tPay).ToString & " where pcode=" & asLastInvNo
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = "Update party set debit=" & (asDebitAmt).ToString & " where pcode=1"
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    ' The receipt is posted as double entry: a Cr detail and a credit increase for
                    ' the order's party, then a matching Dr detail and a debit increase for party
                    ' code 1, each for the rounded net amount.
                    asQueryString = "insert into moneydetail(mno,acctype,pcode,cramount,mdate,padjustment,paid)values('" & tmpMnoForCrNote & "'," & "'" & "Cr" & "'," & asLastInvNo & "," & asNetAmount & ",#" & Format(Now.Date, "MM\/dd\/yyyy") & "#," & asNetAmount & "," & asNetAmount & ")"
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = ""
                    asQueryString = "Update party set credit=credit+" & asNetAmount & " where pcode=" & asLastInvNo
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = ""
                    asQueryString = "insert into moneydetail(mno,acctype,pcode,dramount,mdate)values('" & tmpMnoForCrNote & "'," & "'" & "Dr" & "',1," & asNetAmount & ",#" & Format(Now.Date, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = ""
                    asQueryString = "Update party set debit=debit+" & asNetAmount & " where pcode=1"
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = ""
                    Dim asMoneyRemarks As String = ""
                    asMoneyRemarks = as_GetValue("Select iif(moneyremarks is null,'',moneyremarks) as moneyremarks from [message]", asCon)
                    Dim asCsNoForMoney As Long = 0
                    ' The money header reuses the receipt number, quoted in mno and unquoted as
                    ' csno. Its narration is the moneyremarks text from the message table.
                    asQueryString = "Insert into [money](mno, numberd,mop,mdate,noofitem,narration,SalesPersonNo,fromwhere,csno) values('" & tmpMnoForCrNote & "',0,'C',#" & Format(Now.Date, "MM\/dd\/yyyy") & "#,2,'" & asMoneyRemarks & "',0,1," & tmpMnoForCrNote & ")"
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = ""

                    ' Links the receipt (fromno) to the new bill (tono) for the net amount, so the
                    ' payment appears as settled against this invoice.
                    asQueryString = "Insert into adjustvalue (orderby,type,fromno,tono,amount,totype)values(1,15,'" & tmpMnoForCrNote & "','" & asBillNo & "'," & asNetAmount & ",'Distribution')"
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = ""

                    asPayment = asNetAmount

                End If

                Dim asAppOrderNo As String = ""
                ' The app order number, with null treated as empty, is quote-escaped because it is
                ' placed in the header REMARKS text.
                asAppOrderNo = CStr(IIf(IsDBNull(asProductTable.Rows(asCount).Item("apporderno")) = True, "", asProductTable.Rows(asCount).Item("apporderno"))).Replace("'", "''")
                asOrderNo = asProductTable.Rows(asCount)("sno").ToString

                asQueryString = ""

                Dim asTempCompany As New DataTable
                Dim asCompanyState As String = ""

                asQueryString = "Select * from company"
                asTempCompany = asFillDataTable(asQueryString, asCon)

                ' The company table must have a row. Its statecode is compared with the party's to
                ' set invtype: 1 when the states match, 2 otherwise, including when the party has
                ' no statecode.
                asCompanyState = asTempCompany.Rows(0).Item("statecode").ToString

                ' Inserts the sale header. GROSS receives the rounded net, TOTAL the pre-tax line
                ' amount, INVOICETYPE the 1/2 cash-credit value, PRODWISETAX and PRODWISEDISCOUNT
                ' the summed tax and discount, and ROUNDEDOFF the last computed round-off. The
                ' invoice date is asDate while INVTIME is the current time.
                asQueryString = "INSERT INTO " & asSaleFromTable & " (INVNO,SERIESNAME,CSNO,INVDATE,INVTIME,PCODE,GROSS, " & _
                                "NOITEM,PAID,TOTAL,REMARKS,INVOICETYPE,PRODWISETAX,PRODWISEDISCOUNT,ADDRESS1, " & _
                                "ROUNDEDOFF,SALESPERSONNO,ORDERNO,ORDERSHIFT,statecode,invtype)VALUES('" & asBillNo & "','" & asBILLSeriesN & "'," & asBillSno & ",#" & Format(asDate, "MM\/dd\/yyyy") & "#,#" & Format(Now, "hh:mm tt") & "#," & asLastInvNo & "," & asNetAmount & "," & asTotalItems.ToString & "," & asPayment & "," & asActualSaleAmount & ",'CONVERTED FROM APP ORDER -" & asAppOrderNo & "'," & asDiscountOnWhich & "," & asTaxAmt & "," & asDiscountToPass & ",''," & Format(asRoundOff, "#######.00") & ",0,'" & asOrderNo & "'," & asOrderShift.ToString & ",'" & asProductTable.Rows(asCount).Item("statecode").ToString & "'," & IIf(asCompanyState = asProductTable.Rows(asCount).Item("statecode").ToString, 1, 2) & ")"


                asRunInsertUpdateQuery(asQueryString, asCon)

                asQueryString = ""

                WriteOrderToSaleUserLog(asBillNo, asCon, asNetAmount, asTaxAmt, asDiscountToPass)

                ' The XXX row keyed "SALE" plus the bill number is deleted here and in the else
                ' branch, so it is removed whether or not the order converted.
                asQueryString = "DELETE * FROM XXX WHERE SNO='SALE" & asBillNo & "'"
                asRunInsertUpdateQuery(asQueryString, asCon)

                asQueryString = ""
                ashdnNooforders = ashdnNooforders + 1

                ' The series filter treats a null SeriesN as an empty string so that series-less
                ' invoices match their invmaxno row.
                asQueryString = "select * from invmaxno where itype='SALE' and iif(SeriesN is null,'',SeriesN)='" & asBILLSeriesN & "'"
                Dim dt As New DataTable
                dt = asFillDataTable(asQueryString, asCon)
                Dim tempMaxDt As Date
                If dt.Rows.Count > 0 Then
                    tempMaxDt = dt.Rows(0)("maxinvdate")
                    ' The stored serial and date move only when asDate is not earlier than the
                    ' recorded maximum date, so a back-dated conversion leaves a later high-water
                    ' mark in place. A series with no row gets a new one.
                    If tempMaxDt <= asDate Then
                        asQueryString = "Update invmaxno set sno='" & asBillSno & "', MAXINVDATE=#" & Format(asDate, "MM\/dd\/yyyy") & "# where seriesn='" & asBILLSeriesN & "' and itype='SALE'"
                        asRunInsertUpdateQuery(asQueryString, asCon)
                    End If
                Else
                    asQueryString = "insert into invmaxno (itype,seriesn,sno,maxinvdate)values('SALE','" & asBILLSeriesN & "'," & asBillSno & ",#" & Format(asDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(asQueryString, asCon)
                End If

                ' Collects the converted bill numbers, separated by commas, in order-table order.
                If asInvSeries = "" Then
                    asInvSeries = asBillNo
                Else
                    asInvSeries = asInvSeries & "," & asBillNo
                End If
            Else
                asQueryString = "DELETE * FROM XXX WHERE SNO='SALE" & asBillNo & "'"
                asRunInsertUpdateQuery(asQueryString, asCon)
                asQueryString = ""
            End If
        Next
        ' The caller's connection is closed here, so asCon must be reopened before it is used
        ' again.
        asCon.Close()
        Return asInvSeries
    End Function

    Private Shared Function asNumericSnoList(ByVal asList As String) As String
        Dim asParts As String() = If(asList, "").Split(","c)
        Dim asNumbers As New List(Of String)
        For Each asPart As String In asParts
            asNumbers.Add(Long.Parse(asPart.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture))
        Next
        Return String.Join(",", asNumbers)
    End Function

End Class
End Namespace

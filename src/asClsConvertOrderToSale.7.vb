' Converts pending app orders into sale invoices, one invoice for each party and vehicle pair
' among the selected orders for the given order date. Settings come from the parameter table
' first. For each pair the code loads the unreleased order lines, then for each line it picks a
' stock batch, prices it with discount, scheme and tax, writes a saledetail row, reduces stock and
' raises the line's released quantity. Running totals feed the rounding, any cash-receipt
' postings, the sale header and the per-series invoice counter. All SQL is Jet/Access text run on
' asCon, and asCon is closed at the end.
Imports pmsEssGbNet4
Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale


    ''' <summary>
    ''' asPartyCode is a comma list of order serial numbers (orderin.sno), not a party code. asDate
    ''' filters orders and asInvDate dates the invoices. CatType picks which products are billed.
    ''' asCon2 is used only for invoice-number generation. Returns the created invoice numbers
    ''' joined by ", ", or an empty string when nothing was billed.
    ''' </summary>
    Function asConvertOrderToSale_New_VehicleWise_280218_G080621(ByVal asPartyCode As String, ByVal asCon As OleDb.OleDbConnection, ByVal asDate As Date, ByVal asInvDate As Date, ByVal seriesName As String, CatType As Integer, ByVal asCon2 As OleDb.OleDbConnection) As String
        ' Most working values are late-bound Objects, so arithmetic and comparisons depend on Val
        ' and implicit conversion. Several are reused across order lines and batches, which is why
        ' the loops reset them.
        Dim AutoEstSch As Object, nearexpDays As Object, negBilling As Object, multiDiscount As Object
        Dim mProcode As Object, mRate As Object, mQuantity As Object, mDisc1 As Object, mxDisc1 As Object, mDisc3 As Object, mxDisc3 As Object, mDisc4 As Object, mxDisc4 As Object, mxrsdisc As Object
        Dim mcode As Object, msaletax As Object, n As Object, mxQt As Object, mxMrp As Object, mxSalerate As Object, mQt1 As Object, mQty As Object, mflag As Object, mfree As Object, mscheme As Object, mPartyCode As Object
        Dim ssArr As Object, m1 As Object, m2 As Object, m3 As Object, m4 As Object, br As Object, b2 As Object, br1 As Object, xs As Object
        Dim msampleamt As Object, mamount As Object, mDiscAmount As Object, mTaxableamt As Object, mexcise As Object, mtotalrs As Object, mLessAmt As Object, temNetRate As Object, negTem As Object, mStringAmt As Object, mroundamt As Object
        Dim aQry As String = ""
        Dim aQry1 As String = ""
        Dim mbatchno As String = ""

        Dim tableNName As String, tableNName2 As String

        Dim rsOrderIn As New DataTable
        Dim rsParameter As New DataTable
        ' Settings are read from the first parameter row only, so the table must hold at least one
        ' row or Rows(0) throws.
        rsParameter = asFillDataTable("select * from parameter", asCon)
        AutoEstSch = rsParameter.Rows(0)("AutoSchemeSaleFrom")
        nearexpDays = rsParameter.Rows(0)("nearexpirydays")
        If rsParameter.Rows(0)("negativebilling") = True Then
            negBilling = 1
        Else
            negBilling = 0
        End If
        ' multiDiscount is 1 or 0 and later decides whether the discount string and the DISCOUNT1
        ' columns are filled.
        If Convert.ToInt16(rsParameter.Rows(0)("multidiscount")) <> 0 Then
            multiDiscount = 1
        Else
            multiDiscount = 0
        End If
        Dim discType As Integer = 0
        ' discType is 1 when the default mode is cash and 2 otherwise. It chooses the discount
        ' column, triggers the cash postings and is stored as INVOICETYPE.
        discType = as_GetValue("select iif(defaultcashcredit=true,1,2) as tot from parameter", asCon)

        Dim msg As String = ""

        ' Each item is forced to a whole number through Val and CLng, so "12, 7x,abc" becomes
        ' "12,7,0". An empty input becomes "0", which matches no real order.
        Dim aQryArr() = Split(asPartyCode, ",")
        Dim mSnoList As String = ""
        For Each mSnoItem As String In aQryArr
            If mSnoList <> "" Then mSnoList = mSnoList & ","
            mSnoList = mSnoList & CLng(Val(mSnoItem)).ToString
        Next

        Dim atrObj As New pmsEssGbNet4.Main
        Dim rsSort As New DataTable
        Dim i As Integer, j As Integer

        ' Each distinct (pcode, vehicleno) row leads to at most one invoice. Orders must both be
        ' in the sno list and carry the date asDate.
        aQry = "Select distinct orderin.pcode, orderindetail.vehicleno from orderin inner join orderindetail on orderin.sno=orderindetail.sno where orderin.date =#" & Format(asDate, "MM\/dd\/yyyy") & "#  and orderin.sno in (" & mSnoList & ") "
        rsSort = asFillDataTable(aQry, asCon)
        For i = 0 To rsSort.Rows.Count - 1
            Dim mPcode As Long = 0
            Dim mAsCode As String = ""
            mAsCode = rsSort.Rows(i)("pcode")

            mPcode = rsSort.Rows(i)("pcode")

            ' This loads every order the party has on asDate, not only the selected ones.
            aQry = "select * from orderin where pcode =" & mAsCode & " and date=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
            rsOrderIn = asFillDataTable(aQry, asCon)
            j = 0
            Dim mInvNo As String = ""
            Dim mseriesname As String = ""
            Dim mInvNo1 As String = ""

            tableNName = "sale"
            tableNName2 = "saledetail"
            Dim xINvNo As Long = 0
            ' The invoice number comes from the series and the invoice date. xINvNo removes the
            ' series text, so series "S" with "S105" gives 105. That number is then stored as CSNO
            ' and in invmaxno. The conversion to Long throws if the remainder is not numeric.
            mInvNo = atrObj.pmsGenerateInvoiceNoString(asCon.ConnectionString, asCon2.ConnectionString, seriesName, asInvDate, "123456")
            xINvNo = If(String.IsNullOrEmpty(seriesName), mInvNo, mInvNo.Replace(seriesName, ""))
            mseriesname = seriesName
            Dim mSeriesSql As String = Replace(mseriesname, "'", "''")
            Dim mInvNoSql As String = Replace(mInvNo, "'", "''")
            mInvNo1 = xINvNo.ToString
            ' mProcode holds today's date and serves as the expiry cutoff in two of the
            ' negative-billing stock queries.
            mProcode = Now.Date

            Dim mVehicleNo As String = ""
            Dim mBatch As String = ""
            Dim mEntDate As Integer = 0
            Dim tamount As Double = 0
            Dim ttaxamount As Double = 0
            Dim tdisc1amount As Double = 0
            Dim totAmt As Double = 0
            Dim mRound As Double = 0
            Dim counter As Integer = 0
            Dim nItems As Integer = 0
            Dim mOrderNo As String = ""

            ' asPartyCode is reused from here on to carry this group's party code into
            ' SaleRateInclusiveRateSale.
            asPartyCode = 0
            asPartyCode = mPcode

            Dim rsOrderInDetails1 As New DataTable
            ' Only lines with quantity > releaseqty are fetched. CatType -1 takes all products.
            ' CatType 1 takes products whose gstProdCategory is 0, 1 or null, and through the left
            ' join also lines with no product row. CatType 2 takes only categories 2 and 3. The
            ' vehicle number is matched through Val, so a non-numeric one compares as 0.
            If CatType = -1 Then
                'all products
                aQry = "Select orderindetail.* from orderin inner join orderindetail on orderin.sno=orderindetail.sno  where orderin.pcode=" & mAsCode & " AND orderindetail.vehicleno=" & Val(rsSort.Rows(i)("vehicleno").ToString) & " and quantity>releaseqty   and orderin.[date]=#" & Format(asDate, "MM\/dd\/yyyy") & "#"

            ElseIf CatType = 1 Then
                'only general
                aQry = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)  left join product on orderindetail.pno1=product.pno1)  where orderin.pcode=" & mAsCode & " and orderindetail.vehicleno=" & Val(rsSort.Rows(i)("vehicleno").ToString) & " AND orderindetail.quantity>orderindetail.releaseqty and  iif(Product.gstProdCategory is null,0,Product.gstProdCategory) in (1,0)  and orderin.[date]=#" & Format(asDate, "MM\/dd\/yyyy") & "#"


            ElseIf CatType = 2 Then
                'only gst
                aQry = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)  left join product on orderindetail.pno1=product.pno1)  where orderin.pcode=" & mAsCode & " and orderindetail.vehicleno=" & Val(rsSort.Rows(i)("vehicleno").ToString) & " AND orderindetail.quantity>orderindetail.releaseqty and Product.gstProdCategory in (2,3) " _
                                                                      & "  and orderin.[date]=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
            End If

            rsOrderInDetails1 = asFillDataTable(aQry, asCon)

            ' tsno counts stock rows passed over because their usable quantity was not positive.
            Dim tsno As Integer = 0

            For count = 0 To rsOrderInDetails1.Rows.Count - 1

                Dim mcode1 As String = "0"
                mcode1 = rsOrderInDetails1.Rows(count)("pno1")

                mRate = rsOrderInDetails1.Rows(count)("rate")
                ' mQuantity is the still-pending amount, e.g. ordered 10 with 4 released gives 6.
                mQuantity = rsOrderInDetails1.Rows(count)("QUANTITY") - rsOrderInDetails1.Rows(count)("ReleaseQty")
                mbatchno = Replace(rsOrderInDetails1.Rows(count)("batchno").ToString, "'", "''")


                ' These are reset for each order line. mDisc1 accumulates the quantity already
                ' taken from earlier batches of this line.
                mDisc1 = 0
                mxDisc1 = 0
                mDisc3 = 0
                mxDisc3 = 0
                mDisc4 = 0
                mxDisc4 = 0
                mxrsdisc = ""

                ' Discount values are looked up per party and product. Cash invoices use "dis" and
                ' credit invoices use "Dis1".
                Dim dCollection As IDictionary = DiscountMasterDistribution_ReturnVal(asCon, mPcode, rsOrderInDetails1.Rows(count)("pno1"))

                Dim mDisc2, mDis, mDis1, mDis2, mRsDis As Object
                Dim mDiscX As Integer = 0
                If discType = 1 Then
                    mDisc2 = dCollection("dis")
                Else
                    mDisc2 = dCollection("Dis1")
                End If


                mDis = Val(dCollection("dis"))
                mDis1 = Val(dCollection("Dis1"))
                mDis2 = Val(dCollection("dis2"))
                mRsDis = Val(dCollection("RsDis"))

                mDiscX = 0
                Dim pDiscount As String = ""
                Dim mmultiDiscount As String = ""

                ' With multi-discount on, a string such as "5+2" is built from Dis1 and dis2;
                ' mDisc3 and mxDisc3 are 0 at this point. MultiDisc turns the string into the
                ' single percentage used below, overriding the cash/credit choice. The raw string
                ' is kept for the discount column.
                If rsParameter.Rows(0)("multidiscount") = True Then
                    mmultiDiscount = Val(mDisc3) + Val(mDis1) & "+" & Val(mxDisc3) + Val(mDis2)

                    pDiscount = mmultiDiscount
                    mDisc2 = MultiDisc(mmultiDiscount)
                End If

                Dim rsStock1 As New DataTable

                'Added on 131116
                If mbatchno.Trim() <> "" Then
                    If negBilling = 0 Then
                        aQry = "Select * From Stock Where Pno1 = (" & Val(mcode1) & ") And batchno='" & mbatchno & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(mcode1) & ") And ExpDate is Null"
                    Else
                        If mcode = 1 Then
                            If rsParameter.Rows(0)("negativebilling") = False Then
                                aQry = "Select * From Stock Where Pno1 = (" & Val(mcode1) & ") And batchno='" & mbatchno & "' And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(mcode1) & ") And Quantity > (0) And ExpDate is Null"
                            Else
                                aQry = "Select * From Stock Where (Pno1 = (" & Val(mcode1) & ") And batchno='" & mbatchno & "'  And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(mcode1) & ") and batchno='" & mbatchno & "'  And ExpDate is Null)"
                            End If
                        Else
                            If rsParameter.Rows(0)("negativebilling") = False Then
                                ' Here the stock row must already hold at least the pending
                                ' quantity.
                                aQry = "Select * From Stock Where Pno1 = (" & Val(mcode1) & ") And batchno='" & mbatchno & "' And Quantity >= (" & Val(mQuantity) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(mcode1) & ") And Quantity >= (" & Val(mQuantity) & ") And ExpDate Is Null"
                            Else
                                aQry = "Select * From Stock Where (Pno1 = (" & Val(mcode1) & ") And batchno='" & mbatchno & "' And ExpDate > #" & Format(mProcode, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(mcode1) & ") and batchno='" & mbatchno & "' And ExpDate Is Null)"
                            End If

                        End If
                    End If
                Else

                    If negBilling = 0 Then
                        aQry = "Select * From Stock Where Pno1 = (" & Val(mcode1) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(mcode1) & ") And ExpDate is Null Order BY entdate"
                    Else
                        If mcode = 1 Then
                            If rsParameter.Rows(0)("negativebilling") = False Then
                                aQry = "Select * From Stock Where Pno1 = (" & Val(mcode1) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(mcode1) & ") And Quantity > (0) And ExpDate is Null Order BY entdate"
                            Else
                                aQry = "Select * From Stock Where Pno1 = (" & Val(mcode1) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(mcode1) & ") " _
                                     & " And ExpDate is Null Order BY entdate"
                            End If
                        Else

                            If rsParameter.Rows(0)("negativebilling") = False Then
                                aQry = "Select * From Stock Where Pno1 = (" & Val(mcode1) & ") And Quantity >= (" & Val(mQuantity) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(mcode1) & ") And Quantity >= (" & Val(mQuantity) & ") And ExpDate Is Null Order BY entdate"
                            Else
                                aQry = "Select * From Stock Where Pno1 = (" & Val(mcode1) & ") And ExpDate > #" & Format(mProcode, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(mcode1) & ") And ExpDate Is Null Order BY entdate"
                            End If
                        End If
                    End If
                End If

                'added on 080621
                msaletax = CStr(as_GetValue("select saletax from product where pno1=" & mcode1, asCon))
                ' The stock query chosen above runs only after the product's sale-tax code has
                ' been read.
                rsStock1 = asFillDataTable(aQry, asCon)
                n = rsStock1.Rows.Count
                If n > 0 Then
                    tsno = 0
                    Dim x As Integer = 0
                    ' Candidate batches are walked in query order. The loop leaves early once a
                    ' batch has covered the line (mflag > 0).
                    For p = 0 To rsStock1.Rows.Count - 1
                        mxQt = rsStock1.Rows(p)("Quantity")
                        ' With negative billing, zero or negative stock is turned positive so the
                        ' row still counts as available, e.g. -3 becomes 4 and 0 becomes 1.
                        If negBilling = 1 Then
                            If Val(mxQt) <= 0 Then
                                mxQt = Val(mxQt) * -1 + 1
                            End If
                        End If
                        ' Without negative billing, negative stock is flipped the same way and
                        ' then raised to at least the pending quantity, so the batch never looks
                        ' short.
                        If negBilling = 0 Then
                            If Val(mxQt) < 0 Then
                                mxQt = Val(mxQt) * -1 + 1
                            End If

                            If Val(mxQt) < mQuantity Then
                                mxQt = mQuantity
                            End If
                        End If
                        If Val(mxQt) = 0 Then
                            If negBilling = 0 Then
                                mxQt = mQuantity
                            End If
                        End If
                        If Val(mxQt) > 0 Then
                            ' An order rate of 0 falls back to the batch sale rate, with a null
                            ' rate becoming 0, formatted to two decimals.
                            If mRate = 0 Then
                                mRate = Format(IIf(IsDBNull(rsStock1.Rows(p)("Salerate")), 0, rsStock1.Rows(p)("Salerate")), "########0.00")
                            End If

                            Dim mpno As String = ""
                            Dim mStBatch As String = ""
                            Dim mStMrp As String = ""
                            Dim mnetrate As String = ""
                            Dim msaleRateR As Double = 0
                            Dim mfreeR As Double = 0
                            Dim mnetqty As String = "0"
                            Dim mfdiscper As String = "0"
                            Dim mDisc1amt As String = "0"
                            Dim mstaxper As String = ""
                            Dim mTaxAmount As String = "0"
                            Dim mdiscStr As String = ""
                            Dim mschemeR As String = ""
                            Dim mnetrateR As String = "0"
                            Dim mnetamountNeg As String = "0"
                            Dim mexciseR As String = "0"
                            Dim mdiscountrs As String = "0"
                            Dim mrscalamt As String = "0"
                            Dim mLessAmtS As String = "0"
                            mpno = Val(mcode1)
                            mStBatch = rsStock1.Rows(p)("Batchno")
                            mStMrp = Format(rsStock1.Rows(p)("mrp"), "########0.00")
                            mxMrp = Format(rsStock1.Rows(p)("mrp"), "########0.00")

                            Dim mDecRate As String
                            Dim mprdrate As String = ""
                            ' An inclusive rate from SaleRateInclusiveRateSale replaces the rate
                            ' only when it is positive. The result is then cut to the configured
                            ' decimalupto places.
                            mprdrate = SaleRateInclusiveRateSale(msaletax, mRate, mpno, mStBatch, asPartyCode, Val(mStMrp), asCon, rsParameter.Rows(0)("decimalupto"))
                            If Val(mprdrate) > 0 Then
                                mRate = Val(mprdrate)
                            End If
                            Dim xMxSaleRate As Object = Val(mRate)
                            mDecRate = as_DecimalUpto24Num(xMxSaleRate, rsParameter.Rows(0)("decimalupto"))
                            mnetrate = mDecRate

                            ' Without negative billing, the usable stock (mxSalerate, despite its
                            ' name a quantity) is never below mQuantity, and mDisc1 starts at 0.
                            ' So the first batch reached takes the whole pending quantity and sets
                            ' mflag to 5, which ends the batch loop.
                            If negBilling = 0 Then
                                If rsStock1.Rows(p)("Quantity") > 0 Then
                                    mxSalerate = rsStock1.Rows(p)("Quantity")
                                    If Val(mxSalerate) < mQuantity Then
                                        mxSalerate = mQuantity
                                    End If
                                Else
                                    mxSalerate = mQuantity
                                End If

                                mQt1 = Val(mQuantity) - Val(mDisc1)
                                If Val(mxSalerate) < Val(mQt1) Then
                                    mQty = mxSalerate
                                    mflag = 0
                                Else
                                    mQty = mQt1
                                    mflag = 5
                                End If
                                mQty = Format(Val(mQty), "########0.00##")
                                mQty = Val(mQty)
                                mfree = 0
                            Else
                                ' With negative billing, the whole pending quantity is billed from
                                ' this batch whatever its stock.
                                mQty = Format(Val(mQuantity), "########0.00##")
                                mQty = Val(mQty)
                                mfree = 0
                                mflag = 5

                            End If
                            ' mDisc1 is raised by the quantity just taken, so a later batch would
                            ' only get the remainder.
                            mDisc1 = Val(mDisc1) + Val(mQty)

                            ' A scheme setting of 2 asks Sk_PartyProductScheme for a party/product
                            ' scheme value. Any other setting reads the batch's Scheme text.
                            If AutoEstSch = 2 Then


                                mscheme = Sk_PartyProductScheme(asCon, mPcode, mcode1, mQty, Now.Date, 0, 0)
                            Else
                                mscheme = IIf(IsDBNull(rsStock1.Rows(p)("Scheme")), "", rsStock1.Rows(p)("Scheme"))
                            End If

                            If LTrim(RTrim(mscheme)) <> "" Then
                                If AutoEstSch = 2 Then
                                    ' The scheme value becomes a free percentage of the total,
                                    ' truncated. For example, qty 100 with scheme 10 gives
                                    ' Fix(10/110*100) = 9 free, leaving 91 billed.
                                    mfree = Val(mscheme) / (Val(mQty) + Val(mscheme)) * 100
                                    mfree = Fix(Val(mfree))
                                    mQty = Val(mQty) - Val(mfree)
                                Else
                                    If mscheme <> "0" And mscheme <> "" Then
                                        ' A batch scheme is "buy+free". Appending "+" guarantees a
                                        ' second element, so "10" reads as 10+0. For qty 25 with
                                        ' "10+1": 2 full sets of 11 give 20 billed and 2 free, and
                                        ' the 3 left over are added to billed, giving 23 billed
                                        ' and 2 free. Quantities not above the buy count are
                                        ' untouched.
                                        ssArr = Split(mscheme & "+", "+")

                                        m1 = Val(ssArr(0))
                                        m2 = Val(ssArr(1))
                                        If Val(mQty) > Val(m1) Then
                                            m3 = Val(m1) + Val(m2)
                                            m4 = Val(mQty) / Val(m3)
                                            m4 = Fix(Val(m4))

                                            br = Val(m1) * Val(m4)
                                            b2 = Val(m2) * Val(m4)
                                            br1 = Val(br) + Val(b2)
                                            xs = Val(mQty) - Val(br1)
                                            br = Val(br) + Val(xs)


                                            mQty = Val(br)
                                            mfree = Val(b2)

                                        End If
                                    End If
                                End If
                            End If

                            msaleRateR = Val(mQty)
                            mfreeR = Val(mfree)

                            ' The line amount is billed quantity times net rate, kept to two
                            ' decimals. Free quantity is not charged.
                            msampleamt = Val(mQty) * Val(mnetrate)
                            msampleamt = Format(Val(msampleamt), "########0.00")
                            mamount = mamount + msampleamt
                            mnetqty = Format(Val(msampleamt), "########0.00")


                            'disc amt
                            mDiscAmount = Val(msampleamt) * Val(mDisc2) / 100
                            ' The discount amount is a percentage of the line amount, e.g. 500.00
                            ' at 5% gives 25.00.
                            mDiscAmount = Format(Val(mDiscAmount), "########0.00")

                            'disc %
                            mfdiscper = Format(Val(mDisc2), "########0.00")
                            mDiscAmount = Format(Val(mDiscAmount), "########0.00")

                            mDisc1amt = Format(Val(mDiscAmount), "########0.00")

                            mstaxper = msaletax
                            If multiDiscount = 1 Then
                                mdiscStr = pDiscount
                            Else
                                mdiscStr = " "
                            End If

                            'taxableamt
                            mTaxableamt = TaxCal(mnetrate, mStMrp, mQty, mfree, mDisc2, msaletax, 0, 0, 0, 0, asCon)
                            ' The TaxCal result is stored both as the taxable amount and in the
                            ' tax column, and only it is summed into ttaxamount.
                            mTaxableamt = Format(Val(mTaxableamt), "########0.00")
                            'taxamount
                            mTaxAmount = Format(Val(mTaxableamt), "########0.00")


                            ' Scheme text is saved on the row only when schemes come from the
                            ' batch (setting 1).
                            If AutoEstSch = 1 Then
                                mschemeR = mscheme
                            Else
                                mschemeR = " "
                            End If

                            mexciseR = Format(Val(mexcise), "########0.00")

                            'totalrs
                            mtotalrs = Val(mDisc4) * Val(mQty)
                            mdiscountrs = Format(Val(mDisc4), "########0.00")
                            mrscalamt = Format(Val(mtotalrs), "########0.00")
                            mLessAmtS = Format(Val(mLessAmt), "########0.00")

                            'netrateR
                            temNetRate = 0
                            negTem = 0
                            ' Net rate per unit spreads the amount after tax and discount over
                            ' billed plus free. For example, 500 + 45 tax - 25 discount over 10
                            ' units gives 52.00. mDisc4 was reset to 0, so the per-unit rupee
                            ' discount adds nothing here.
                            temNetRate = ((Val(msampleamt) + Val(mTaxAmount)) - (Val(mDisc1amt) + Val(mrscalamt) + Val(mLessAmtS))) / (Val(msaleRateR) + Val(mfreeR))
                            mnetrateR = Format(Val(temNetRate), "########0.00")

                            ' The net amount is the same figure before division, stored as
                            ' NETAMOUNT.
                            negTem = (Val(msampleamt) + Val(mTaxAmount)) - (Val(mDisc1amt) + Val(mrscalamt) + Val(mLessAmtS))
                            mnetamountNeg = Format(Val(negTem), "########0.00")

                            ' x numbers rows within the current order line, starting at 1 for each
                            ' line; it is stored as productpos.
                            x = x + 1

                            ' Invoice-level totals build up across all lines and feed the rounding
                            ' and the sale header.
                            tamount = tamount + Val(msampleamt)
                            ttaxamount = ttaxamount + Val(mTaxableamt)
                            tdisc1amount = tdisc1amount + Val(mDiscAmount)

                            ' orderno stores the order's sno. DISCOUNT1 and discount1Amt are
                            ' filled only in multi-discount mode, otherwise 0.
                            aQry = "insert into " & tableNName2 & " (invno,pno1,batchno,quantity,freequantity,taxper,tax,rate,mrp,amount,netrate,NETAMOUNT,scheme,type,excise, " _
                                    & "discountrs,rscalamt,rscalamtdis,productpos,orderno,discount,discountper, DISCOUNT1, discount1Amt) " _
                                    & "values('" & mInvNoSql & "'," & mpno & ",'" & Replace(mStBatch, "'", "''") & "'," & msaleRateR & "," & mfreeR & ",'" & Replace(mstaxper, "'", "''") & "'," & mTaxAmount & "," & mnetrate & "," & mStMrp & "," _
                                    & msampleamt & "," & mnetrateR & "," & mnetamountNeg & ",'" & mschemeR & "','SALE'," & mexciseR & "," & mdiscountrs & "," _
                                    & mrscalamt & "," & mdiscountrs & "," & x & "," & rsOrderInDetails1.Rows(count)("sno") & "," & mDisc1amt & "," & mfdiscper & "," & IIf(multiDiscount = 1, mfdiscper, 0) & "," & IIf(multiDiscount = 1, mDisc1amt, 0) & " )"


                            asRunInsertUpdateQuery(aQry, asCon)

                            counter = counter + 1

                            ' Stock of this batch and product drops by billed plus free quantity.
                            aQry = "UPDATE STOCK SET QUANTITY=QUANTITY- " & msaleRateR + mfreeR & " WHERE BATCHNO='" & Replace(mStBatch, "'", "''") & "' AND PNO1=" & mpno
                            asRunInsertUpdateQuery(aQry, asCon)

                            'update orderbooking
                            aQry = "update orderindetail set releaseqty=releaseqty+" & (msaleRateR + mfreeR).ToString & " where sno=" & rsOrderInDetails1.Rows(count)("sno") & " and pno1=" & mpno & " and autoinc=" & rsOrderInDetails1.Rows(count)("autoinc")

                            ' The order line's released quantity rises by billed plus free,
                            ' matched by sno, pno1 and autoinc. This keeps the line out of a later
                            ' run once it is covered.
                            asRunInsertUpdateQuery(aQry, asCon)

                            'rounded amt
                            totAmt = tamount + ttaxamount - tdisc1amount
                            ' The total is recomputed from the running sums after every item, so
                            ' the last item's pass holds the final invoice figures.
                            mStringAmt = Format(totAmt, "#######0.00")


                            ' The total is rounded to the nearest whole number, with halves
                            ' rounding up. For 123.40: 123 + 0.5 = 123.5 exceeds 123.40, so the
                            ' result falls back to 123. For 123.60 or 123.50, another 0.5 is
                            ' added, giving 124.
                            mroundamt = Fix(Val(Format(totAmt, "#######0.00")))
                            mroundamt += 0.5
                            If Val(mroundamt) > totAmt Then
                                mroundamt = mroundamt - 0.5
                            Else

                                mroundamt += 0.5
                            End If
                            totAmt = Val(mroundamt)

                            ' mRound is the rounding adjustment, e.g. 123 - 123.40 = -0.40, stored
                            ' as ROUNDEDOFF.
                            mRound = Val(mroundamt) - Val(mStringAmt)
                            mRound = Val(Format(mRound, "########0.00"))
                            ' nItems counts written detail rows. Only when it is positive does the
                            ' group get a sale header.
                            nItems = nItems + 1

                            If Val(mflag) > 0 Then
                                Exit For
                            End If
                        Else
                            ' Reached only when the adjusted quantity is not positive.
                            tsno = tsno + 1
                        End If
                    Next
                End If

            Next

            If (tsno > 0) Then
                aQry = "update orderin set WebToSale=true where sno=" & rsOrderIn.Rows(mEntDate)("sno")
            End If
            Dim total_amt As Double = 0

            ' A group with no written items gets no header and its invoice is rejected below.
            If nItems > 0 Then
                ''''''''IF CASH THEN UPDATE PARTY TABLE CREDIT ENTRY''''''''
                If discType = 1 Then 'cash type
                    Dim mnoCash As String = ""
                    Dim noOfItem As Long = 0

                    ' The cash voucher number is the highest numeric mno plus one. It is 1 when
                    ' the money table is empty or the lookup yields 0.
                    noOfItem = as_GetValue("SELECT COUNT(*) AS TOT FROM [MONEY]", asCon)
                    If noOfItem > 0 Then
                        mnoCash = as_GetValue("select max(val(mno))+1 as tot from [money]", asCon)
                    End If
                    If (Val(mnoCash) = 0) Then
                        mnoCash = "1"
                    End If

                    'update cash credit
                    Dim partyCredit As Double = 0
                    Dim cashDebit As Double = 0
                    Dim newCredit As Double = 0
                    Dim newDebit As Double = 0

                    aQry = "Select debit from party where pcode=1"
                    cashDebit = as_GetValue(aQry, asCon)

                    aQry = "Select credit from party where pcode=" & mPcode
                    partyCredit = as_GetValue(aQry, asCon)

                    ' Both balances are written back unchanged here. The actual increases by the
                    ' invoice total happen in steps 4 and 6.
                    newCredit = partyCredit
                    newDebit = cashDebit

                    '(1)update party credit
                    aQry = "Update party set credit=" & newCredit.ToString & " where pcode=" & mPcode
                    asRunInsertUpdateQuery(aQry, asCon)

                    '(2)update cash party debit
                    aQry = "Update party set debit=" & newDebit.ToString & " where pcode=1"
                    asRunInsertUpdateQuery(aQry, asCon)

                    '(3)update moneydetail(cash)
                    aQry = "insert into moneydetail(mno,acctype,pcode,cramount,mdate,padjustment,paid)" _
                            & "values('" & mnoCash & "','Cr'," & mPcode & "," & totAmt & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#," & totAmt & "," & totAmt & ")"
                    ' The party's credit line records the full total as both adjustment and paid.
                    asRunInsertUpdateQuery(aQry, asCon)

                    '(4)
                    aQry = ""
                    ' Party credit grows by the rounded invoice total.
                    aQry = "Update party set credit=credit+" & totAmt & " where pcode=" & mPcode
                    asRunInsertUpdateQuery(aQry, asCon)

                    '(5)
                    aQry = ""
                    ' A matching debit line is posted to party code 1, the cash party.
                    aQry = "insert into moneydetail(mno,acctype,pcode,dramount,mdate)" _
                            & "values('" & mnoCash & "','Dr',1," & totAmt & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(aQry, asCon)

                    '(6)
                    aQry = ""
                    ' Cash party debit grows by the same total, balancing step 4.
                    aQry = "Update party set debit=debit+" & totAmt & " where pcode=1"
                    asRunInsertUpdateQuery(aQry, asCon)

                    '(7)
                    aQry = ""
                    Dim moneyremarks As String = ""
                    moneyremarks = as_GetValue("Select iif(moneyremarks is null,'',moneyremarks) as moneyremarks from [message]", asCon)
                    moneyremarks = Replace(moneyremarks, "'", "''")
                    Dim CSNO As Long = 0

                    ' The voucher header uses payment mode 'C' and reuses the voucher number as
                    ' csno. Remarks come from the message table, with quotes doubled.
                    aQry = "Insert into [money](mno, numberd,mop,mdate,noofitem,narration,SalesPersonNo,fromwhere,csno) " _
                                & "values('" & mnoCash & "',0,'C',#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,2,'" & moneyremarks & "',0,1," & mnoCash & ")"
                    asRunInsertUpdateQuery(aQry, asCon)

                    '(8)
                    aQry = ""
                    ' This row links the cash voucher to the invoice number for the full total.
                    aQry = "Insert into adjustvalue (orderby,type,fromno,tono,amount,totype)" _
                          & "values(1,15,'" & mnoCash & "','" & mInvNoSql & "'," & totAmt & ",'Distribution')"
                    asRunInsertUpdateQuery(aQry, asCon)

                    aQry = ""
                    ' PAID in the header equals the rounded total for cash invoices and stays 0
                    ' for credit ones.
                    total_amt = totAmt
                End If

                'insert order info 
                Dim mOrderDetail As String = ""
                ' Only the first fetched detail line's app order number goes into the remarks.
                mOrderDetail = IIf(IsDBNull(rsOrderInDetails1.Rows(0)("apporderno")), "", rsOrderInDetails1.Rows(0)("apporderno"))
                mOrderDetail = Replace(mOrderDetail, "'", "''")

                aQry = ""
                ' GROSS holds the rounded total, TOTAL the amount before tax and discount, and
                ' ROUNDEDOFF the rounding difference. ORDERNO receives the party code text.
                aQry = "INSERT INTO " & tableNName & " (INVNO,SERIESNAME,CSNO,INVDATE,INVTIME,PCODE,GROSS, " _
                    & "NOITEM,PAID,TOTAL,REMARKS,INVOICETYPE,PRODWISETAX,PRODWISEDISCOUNT,ADDRESS1, " _
                    & "ROUNDEDOFF,SALESPERSONNO,ORDERNO)" _
                    & "VALUES('" & mInvNoSql & "','" & mSeriesSql & "'," & mInvNo1 & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,#" & Format(Now, "hh:mm tt") & "#," & mPcode & "," & totAmt & "," & counter.ToString & "," & total_amt & "," & tamount & ",'CONVERTED FROM APP ORDER -" & mOrderDetail & "'," & discType & "," & ttaxamount & "," & tdisc1amount & ",''," & mRound & ",0,'" & mAsCode & "')"
                asRunInsertUpdateQuery(aQry, asCon)

                aQry = ""

                ' The accept call runs only after the header exists. The XXX row keyed
                ' "SALE"+invoice number is removed on both the accept and the reject path.
                atrObj.JK_AcceptSale(mInvNo)
                WriteOrderToSaleUserLog(mInvNo, asCon, totAmt, ttaxamount, tdisc1amount)
                aQry = "DELETE * FROM XXX WHERE SNO='SALE" & mInvNoSql & "'"
                asRunInsertUpdateQuery(aQry, asCon)
                aQry = ""
                j = j + 1

                Dim rsSearch As New DataTable
                ' invmaxno keeps the last invoice number and date for each sale series. An empty
                ' series is compared as "".
                aQry = "select * from invmaxno where itype='SALE' and iif(SeriesN is null,'',SeriesN)='" & mSeriesSql & "'"
                rsOrderIn = asFillDataTable(aQry, asCon)

                Dim tMaxDate As Date = Nothing
                If rsOrderIn.Rows.Count > 0 Then
                    tMaxDate = rsOrderIn.Rows(0)("maxinvdate")
                    ' The counter moves only when the stored date is not later than this invoice's
                    ' date, so a back-dated invoice leaves it as it is.
                    If tMaxDate <= asInvDate Then
                        aQry = "Update invmaxno set sno='" & mInvNo1 & "', MAXINVDATE=#" & Format(asInvDate, "MM\/dd\/yyyy") & "# where seriesn='" & mSeriesSql & "' and itype='SALE'"
                        asRunInsertUpdateQuery(aQry, asCon)
                    End If
                Else
                    aQry = "insert into invmaxno (itype,seriesn,sno,maxinvdate)" _
                        & "values('SALE','" & mSeriesSql & "'," & mInvNo1 & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(aQry, asCon)
                End If


                ' Created invoice numbers are joined with ", " for the return value.
                If msg = "" Then

                    msg = mInvNo
                Else
                    msg = msg & ", " & mInvNo
                End If
            Else


                ' A group with no items gets its XXX row removed and its invoice number rejected
                ' instead.
                aQry = "DELETE * FROM XXX WHERE SNO='SALE" & mInvNoSql & "'"
                asRunInsertUpdateQuery(aQry, asCon)


                aQry = ""
                atrObj.JK_RejectSale(mInvNo)

            End If


        Next
        ' The connection is closed here, so callers must reopen asCon before using it again.
        asCon.Close()


        ' The return value is empty when no group produced an invoice.
        asConvertOrderToSale_New_VehicleWise_280218_G080621 = msg
    End Function

End Class
End Namespace

' Converts pending orders into sale invoices, writing to the database through OleDb with Jet-style
' SQL. Each comma-separated order number is handled in turn: the order header and its unreleased
' detail lines are read, and a stock batch is chosen for each line. The scheme free quantity,
' discount, tax and net amounts are worked out, a saledetail row is inserted, and the stock and
' released quantity are updated. An order that billed at least one line may get cash money
' entries, then gets a sale header, an accept call, a log entry and an invmaxno update; otherwise
' its generated invoice is rejected. The first parameter row is read once and drives the branches
' for every order.
Imports System.Data.OleDb
Imports System.Drawing.Printing

Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale


    ''' <summary>
    ''' asPartyCode is split on commas and each piece is used as an orderin sno; it is later
    ''' overwritten with the order's party code. asCon carries every read and write and is closed
    ''' before returning, while asCon2 only supplies a connection string for invoice number
    ''' generation. CatType -1, 1 or 2 selects which detail lines are billed. The result lists each
    ''' converted order with its invoice, or is empty when nothing was billed.
    ''' </summary>
    Function asConvertOrderToSale_New(ByVal asPartyCode As String, ByVal asCon As OleDbConnection,
                                  ByVal asDate As Date, ByVal asInvDate As Date, ByVal seriesName As String,
                                  ByVal CatType As Integer, ByVal asCon2 As OleDbConnection) As String

        Dim asSql As String = ""
        Dim asSql2 As String = ""
        Dim asBatchNo As String = ""
        Dim asSaleTable As String
        Dim asSaleTable2 As String
        Dim dsTemp As New DataTable

        Dim dsTemp12 As New DataTable
        Dim autoSchemeSaleFrom As Object
        Dim nearExpiryDays As Object
        Dim negativeBilling As Object
        Dim allowMultiDisc As Object
        Dim autoSchemeMode As Object
        Dim schemePartyCode As Object
        Dim asTotalAmt As Object
        Dim exciseAmt As Object
        Dim otherDiscAmt As Object

        Dim asRetStr As String = ""
        ' Only row 0 of parameter is used from here on. An empty parameter table makes Rows(0)
        ' throw before any order is touched.
        dsTemp12 = asFillDataTable("select * from parameter", asCon)

        ' autoSchemeSaleFrom selects the scheme source for each billed line: 2 asks
        ' Sk_PartyProductScheme, any other value reads the Scheme column of the stock row.
        autoSchemeSaleFrom = dsTemp12.Rows(0).Item("AutoSchemeSaleFrom")
        nearExpiryDays = dsTemp12.Rows(0).Item("nearexpirydays")

        ' The boolean flag is turned into 1 or 0 so later checks can compare negativeBilling with
        ' numbers.
        If dsTemp12.Rows(0).Item("negativebilling") = True Then
            negativeBilling = 1
        Else
            negativeBilling = 0
        End If


        ' The same multidiscount column is tested again at the discount lookup, there compared
        ' with True.
        If Convert.ToInt16(dsTemp12.Rows(0).Item("multidiscount")) > 0 Then
            allowMultiDisc = 1
        Else
            allowMultiDisc = 0
        End If

        Dim AccTran As Integer = 0
        ' AccTran is 1 when defaultcashcredit is true and 2 otherwise. A value of 1 picks the
        ' "dis" discount column and posts money entries, and the number itself goes into the sale
        ' header's INVOICETYPE column.
        AccTran = as_GetValue("select iif(defaultcashcredit=true,1,2) as tot from parameter", asCon)
        Dim PartCodeArr() As String



        Dim partCodes As String()
        ' An empty asPartyCode still gives one element, so one pass runs with Val("") = 0 as the
        ' sno.
        partCodes = Split(asPartyCode, ",")

        Dim objMainEn As New pmsEssGbNet4.Main

        ' Every order number gets its own invoice number and its own sale header, and its totals
        ' start again from zero.
        For asCount = 0 To partCodes.Length - 1

            Dim asPCode As Long = 0

            Dim tempStr As String = ""
            tempStr = partCodes(asCount)


            asSql = "select * from orderin where sno =" & Val(tempStr)

            dsTemp = asFillDataTable(asSql, asCon)

            Dim CountRowPcode As Integer = 0
            Dim seriesname_v As String = ""
            Dim invno_v As String = ""
            Dim asInvStr As String = ""
            asSaleTable = "sale"
            asSaleTable2 = "saledetail"
            Dim als1 As Long = 0

            ' A new invoice string is generated for each order. als1 is that string with the
            ' series text removed, so series "A" and "A105" give 105. It becomes invno_v for the
            ' CSNO column and for invmaxno.
            asInvStr = objMainEn.pmsGenerateInvoiceNoString(asCon.ConnectionString, asCon2.ConnectionString, seriesName, asInvDate, "123456")
            als1 = If(String.IsNullOrEmpty(seriesName), asInvStr, asInvStr.Replace(seriesName, ""))
            ' seriesname_v has its quotes doubled because it is placed inside quoted SQL literals
            ' in the header insert and the invmaxno queries.
            seriesname_v = JetText(seriesName)
            invno_v = als1.ToString


            Dim Adays2 As Object
            ' Adays2 holds today's date and serves as the expiry cutoff in two of the stock
            ' queries, just as Now.Date does in the others.
            Adays2 = Now.Date


            Dim asSno As String = ""
            Dim asPrevSno As String = ""

            Dim aD As Integer = 0

            ' These per-order accumulators collect gross (asGrandTot), tax (asGrandNetAmt) and
            ' discount (asGrandRdOff) over all inserted lines. They feed the rounded total and the
            ' header's TOTAL, PRODWISETAX and PRODWISEDISCOUNT columns.
            Dim asGrandTot As Double = 0
            Dim asGrandNetAmt As Double = 0
            Dim asGrandRdOff As Double = 0
            Dim asFinalGrandTot As Double = 0
            Dim asRoundedOffAmt As Double = 0
            Dim asNoOfItems As Integer = 0
            Dim noOfItemsEx As Integer = 0
            Dim asSno1 As String = ""

            ' dsTemp holds the header rows for this sno. Each row's detail lines are billed under
            ' the same invoice string.
            For aD = 0 To dsTemp.Rows.Count - 1

                If aD = 0 Then
                    ' The party code comes from the first header row and is used for discount and
                    ' scheme lookups, the money entries and the header insert.
                    asPCode = dsTemp.Rows(aD).Item("pcode")
                End If

                If asPrevSno = "" Or asPrevSno <> dsTemp.Rows(aD).Item("sno").ToString Then

                    ' asSno gathers the header sno values as a comma list; it appears only in the
                    ' returned message.
                    If asSno = "" Then
                        asSno = dsTemp.Rows(aD).Item("sno")
                    Else

                        asSno = asSno & "," & dsTemp.Rows(aD).Item("sno")

                    End If

                End If


                asSno1 = dsTemp.Rows(aD).Item("sno")

                ' asPartyCode now carries the numeric party code as text, and that value is passed
                ' to SaleRateInclusiveRateSale.
                asPartyCode = 0
                asPartyCode = asPCode

                Dim dsTemp2 As New DataTable
                ' Every variant keeps only outstanding lines (quantity > releaseqty). CatType 1
                ' takes products whose gstProdCategory is 0 or 1, and also lines with no matching
                ' product or a null category, since the left join plus iif turns those into 0.
                ' CatType 2 takes categories 2 and 3.
                If CatType = -1 Then

                    asSql = "Select orderindetail.* from orderindetail where orderindetail.sno=" & dsTemp.Rows(aD).Item("sno") & " AND quantity>releaseqty"
                ElseIf CatType = 1 Then

                    asSql = "Select orderindetail.* from orderindetail left join product on orderindetail.pno1=product.pno1 where orderindetail.sno=" & dsTemp.Rows(aD).Item("sno") & " AND orderindetail.quantity>orderindetail.releaseqty and iif(Product.gstProdCategory is null,0,Product.gstProdCategory) in (1,0)"
                ElseIf CatType = 2 Then
                    asSql = "Select orderindetail.* from orderindetail left join product on orderindetail.pno1=product.pno1 where orderindetail.sno=" & dsTemp.Rows(aD).Item("sno") & " AND orderindetail.quantity>orderindetail.releaseqty and Product.gstProdCategory in (2,3)"
                End If

                dsTemp2 = asFillDataTable(asSql, asCon)

                Dim aleMax As Integer = 0

                For al As Integer = 0 To dsTemp2.Rows.Count - 1
                    Dim chkPno1 As String = "0"
                    chkPno1 = dsTemp2.Rows(al).Item("pno1")
                    Dim aleRate As Object
                    Dim aleQty As Object
                    aleRate = dsTemp2.Rows(al).Item("rate")
                    ' aleQty is the outstanding quantity: ordered 10 with 4 already released gives
                    ' 6.
                    aleQty = dsTemp2.Rows(al).Item("QUANTITY") - dsTemp2.Rows(al).Item("ReleaseQty")
                    ' A blank batch number on the order line lets the stock query take any batch
                    ' of the product, oldest entdate first.
                    asBatchNo = JetText(dsTemp2.Rows(al).Item("batchno").ToString)

                    ' AlreadyBilledQty adds up what has been billed for this detail line across
                    ' the stock rows tried, and starts again at 0 for every line.
                    Dim AlreadyBilledQty As Object = 0
                    Dim aleQty1 As Object = 0
                    Dim AlreadyBilledQtyExrs As Object = 0
                    Dim alreadyBilledFreers As Object = 0
                    Dim aleRsRate As Object = 0
                    Dim aleQty6 As Object = 0
                    Dim aleSchemeStr As Object = ""

                    Dim alreadyBilledQtyEx As Object
                    Dim alreadyBilledFree As Object
                    Dim rsDisc As Object
                    Dim AlreadyBilledSchemeStr As String = ""
                    Dim ssssTot As DataTable
                    Dim ale0 As Object
                    Dim ale0Per As Object


                    ' A line without its own discount percent takes one from
                    ' DiscountMasterDistribution_ReturnVal for this party and product: "dis" when
                    ' AccTran is 1, "Dis1" otherwise.
                    If dsTemp2.Rows(al).Item("discountper") = 0 Then
                        Dim arrDiscount As IDictionary = DiscountMasterDistribution_ReturnVal(asCon, dsTemp.Rows(aD).Item("pcode"), dsTemp2.Rows(al).Item("pno1"))
                        If AccTran = 1 Then
                            ale0Per = arrDiscount("dis")

                        Else
                            ale0Per = arrDiscount("Dis1")

                        End If
                        ale0 = Val(arrDiscount("dis"))
                        alreadyBilledQtyEx = Val(arrDiscount("Dis1"))
                        alreadyBilledFree = Val(arrDiscount("dis2"))
                        rsDisc = Val(arrDiscount("RsDis"))
                        Dim alem As Integer = 0
                        Dim allDisc As String = ""

                        ' Under multi-discount, Dis1 and dis2 are joined as "a+b" (Dis1 10 and
                        ' dis2 5 give "10+5"), and MultiDisc turns that string into the single
                        ' percent used below. The two rupee parts added here start at 0.
                        If dsTemp12.Rows(0).Item("multidiscount") = True Then
                            allDisc = (Val(AlreadyBilledQtyExrs) + Val(alreadyBilledQtyEx)) & "+" & (Val(alreadyBilledFreers) + Val(alreadyBilledFree))
                            AlreadyBilledSchemeStr = allDisc
                            ale0Per = MultiDisc(allDisc)
                        End If

                    Else

                        ' An order line with a nonzero discountper keeps that percent unchanged.
                        ale0Per = dsTemp2.Rows(al).Item("discountper")

                    End If


                    ssssTot = New DataTable
                    ' The stock query depends on whether the line names a batch and on negative
                    ' billing. With negativeBilling 0, the query takes rows that expire after
                    ' today or have no expiry date, and ignores quantity. Otherwise autoSchemeMode
                    ' and the raw flag choose among variants that require positive stock, stock at
                    ' least equal to the outstanding quantity, or no quantity condition.
                    If asBatchNo.Trim <> "" Then
                        If negativeBilling = 0 Then
                            ' Jet evaluates AND before OR. The second alternative here has no
                            ' batchno condition, so rows of the product with a null expiry match
                            ' in any batch; the parenthesised forms below keep the batch in both
                            ' alternatives.
                            asSql = "Select * From Stock Where Pno1 = (" & Val(chkPno1) & ") And batchno='" & asBatchNo & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(chkPno1) & ") And ExpDate is Null"
                        Else
                            If autoSchemeMode = 1 Then
                                If dsTemp12.Rows(0).Item("negativebilling") = False Then
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(chkPno1) & ") And batchno='" & asBatchNo & "' And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(chkPno1) & ") And Quantity > (0) And ExpDate is Null"
                                Else
                                    asSql = "Select * From Stock Where (Pno1 = (" & Val(chkPno1) & ") And batchno='" & asBatchNo & "'  And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(chkPno1) & ") and batchno='" & asBatchNo & "'  And ExpDate is Null)"
                                End If
                            Else
                                If dsTemp12.Rows(0).Item("negativebilling") = False Then
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(chkPno1) & ") And batchno='" & asBatchNo & "' And Quantity >= (" & Val(aleQty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(chkPno1) & ") And Quantity >= (" & Val(aleQty) & ") And ExpDate Is Null"
                                Else
                                    asSql = "Select * From Stock Where (Pno1 = (" & Val(chkPno1) & ") And batchno='" & asBatchNo & "' And ExpDate > #" & Format(Adays2, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(chkPno1) & ") and batchno='" & asBatchNo & "' And ExpDate Is Null)"
                                End If
                            End If
                        End If

                    Else

                        If negativeBilling = 0 Then
                            ' Without a batch, results are sorted by entdate so the earliest stock
                            ' entries are tried first.
                            asSql = "Select * From Stock Where Pno1 = (" & Val(chkPno1) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(chkPno1) & ") And ExpDate is Null Order BY entdate"
                        Else
                            If autoSchemeMode = 1 Then
                                If dsTemp12.Rows(0).Item("negativebilling") = False Then
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(chkPno1) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(chkPno1) & ") And Quantity > (0) And ExpDate is Null Order BY entdate"
                                Else
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(chkPno1) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(chkPno1) & ")  And ExpDate is Null Order BY entdate"
                                End If
                            Else
                                If dsTemp12.Rows(0).Item("negativebilling") = False Then
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(chkPno1) & ") And Quantity >= (" & Val(aleQty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(chkPno1) & ") And Quantity >= (" & Val(aleQty) & ") And ExpDate Is Null Order BY entdate"
                                Else
                                    asSql = "Select * From Stock Where Pno1 = (" & Val(chkPno1) & ") And ExpDate > #" & Format(Adays2, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(chkPno1) & ") And ExpDate Is Null Order BY entdate"
                                End If
                            End If
                        End If

                    End If
                    Dim aleTax As Object
                    aleTax = dsTemp2.Rows(al).Item("taxper")

                    ' Each returned stock row is a candidate batch for this line. An empty result
                    ' bills nothing for the line.
                    ssssTot = asFillDataTable(asSql, asCon)
                    Dim alCount As Integer = ssssTot.Rows.Count

                    If alCount > 0 Then
                        ' aleMax counts stock rows that are skipped because their adjusted
                        ' quantity is not positive.
                        aleMax = 0
                        Dim rowcount As Integer = 0
                        For alEnter = 0 To ssssTot.Rows.Count - 1
                            Dim asQty, mmI_mmrp, asQty2, asQty6, realQty, AutoSchemeType, asSQty, allDiscStr As Object
                            Dim spLit, realQty2, realQty3, realQty4, realQty5, realQty6, realQty7, realQty8, realQty9 As Object
                            Dim asQty15, asDiscPer, asTaxVal, rsCalAmt, asgstper, asSlno, aR, aT As Object

                            ' With negative billing on, a stock quantity of zero or below becomes
                            ' its magnitude plus one (-3 gives 4, 0 gives 1), so the batch can
                            ' still be billed. With it off, only negative values are flipped, and
                            ' then the quantity is raised to at least the outstanding amount.
                            asQty = ssssTot.Rows(alEnter).Item("Quantity")
                            If negativeBilling = 1 Then
                                If Val(asQty) <= 0 Then
                                    asQty = Val(asQty) * -1 + 1
                                End If
                            End If


                            If negativeBilling = 0 Then
                                If Val(asQty) < 0 Then
                                    asQty = Val(asQty) * -1 + 1
                                End If

                                If Val(asQty) < aleQty Then
                                    asQty = aleQty
                                End If
                            End If


                            If Val(asQty) = 0 Then
                                If negativeBilling = 0 Then
                                    asQty = aleQty
                                End If
                            End If

                            ' A row whose quantity is still zero or below after the adjustments
                            ' inserts nothing and only increments aleMax.
                            If Val(asQty) > 0 Then

                                ' An order rate of 0 takes the stock row's Salerate, with null
                                ' counted as 0. Once set, that rate stays for later stock rows of
                                ' the same line.
                                If aleRate = 0 Then
                                    aleRate = Format(IIf(IsDBNull(ssssTot.Rows(alEnter).Item("Salerate")) = True, 0, ssssTot.Rows(alEnter).Item("Salerate")), "########0.00")
                                End If

                                Dim asPno As String = ""
                                Dim asBCode As String = ""
                                Dim asMrp As String = ""
                                Dim asRate As String = ""
                                Dim asSaleQty As Double = 0
                                Dim asFreeQty As Double = 0
                                Dim asGrossAmt As String = "0"
                                Dim asDiscPerStr As String = "0"
                                Dim asDiscAmt As String = "0"
                                Dim asCat As String = ""
                                Dim asTaxAmt As String = "0"
                                Dim asDiscRs As String = ""
                                Dim asProdPos As String = ""
                                Dim asNetRate As String = "0"
                                Dim asNetAmt As String = "0"
                                Dim asExcise As String = "0"
                                Dim asRsDisc As String = "0"
                                Dim asRsCalAmt As String = "0"
                                Dim asOtherDisc As String = "0"

                                asPno = Val(chkPno1)
                                asBCode = ssssTot.Rows(alEnter).Item("Batchno")
                                asMrp = Format(ssssTot.Rows(alEnter).Item("mrp"), "########0.00")
                                mmI_mmrp = Format(ssssTot.Rows(alEnter).Item("mrp"), "########0.00")

                                Dim asRateStr As String
                                Dim schmExists As String = ""
                                ' A positive result from SaleRateInclusiveRateSale replaces the
                                ' rate. The rate is then rounded to the parameter's decimalupto
                                ' places and used as text in the SQL.
                                schmExists = SaleRateInclusiveRateSale(aleTax, aleRate, asPno, asBCode, asPartyCode, Val(asMrp), asCon, dsTemp12.Rows(0).Item("decimalupto"))
                                If Val(schmExists) > 0 Then
                                    aleRate = Val(schmExists)
                                End If

                                asRateStr = as_DecimalUpto24Num(Val(aleRate), dsTemp12.Rows(0).Item("decimalupto"))
                                asRate = asRateStr

                                ' realQty is the smaller of asQty2 and the outstanding remainder
                                ' asQty6, and a tie goes to asQty6. For example, outstanding 6,
                                ' nothing billed yet and stock 10 give asQty2 10 and asQty6 6, so
                                ' realQty is 6. AutoSchemeType 5 ends the stock loop after this
                                ' insert, while 0 lets the next batch be tried.
                                If negativeBilling = 0 Then

                                    If ssssTot.Rows(alEnter).Item("Quantity") > 0 Then
                                        asQty2 = ssssTot.Rows(alEnter).Item("Quantity")
                                        If Val(asQty2) < aleQty Then
                                            asQty2 = aleQty
                                        End If
                                    Else
                                        asQty2 = aleQty
                                    End If


                                    asQty6 = Val(aleQty) - Val(AlreadyBilledQty)

                                    If Val(asQty2) < Val(asQty6) Then
                                        realQty = asQty2
                                        AutoSchemeType = 0
                                    Else
                                        realQty = asQty6
                                        AutoSchemeType = 5
                                    End If

                                    ' Formatting keeps at most four decimals before the quantity
                                    ' is turned back into a number.
                                    realQty = Format(Val(realQty), "########0.00##")
                                    realQty = Val(realQty)
                                    asSQty = 0
                                Else
                                    ' With negative billing on, the whole outstanding quantity is
                                    ' billed from the first usable stock row, and type 5 stops the
                                    ' loop.
                                    realQty = Format(Val(aleQty), "########0.00##")
                                    realQty = Val(realQty)
                                    asSQty = 0
                                    AutoSchemeType = 5
                                End If

                                ' The running billed total for the line makes asQty6 smaller on
                                ' any later stock row.
                                AlreadyBilledQty = Val(AlreadyBilledQty) + Val(realQty)

                                If autoSchemeSaleFrom = 2 Then
                                    schemePartyCode = asPCode
                                    allDiscStr = Sk_PartyProductScheme(asCon, schemePartyCode, chkPno1, realQty, Now.Date, 0, 0)
                                Else
                                    allDiscStr = IIf(IsDBNull(ssssTot.Rows(alEnter).Item("Scheme")) = True, "", ssssTot.Rows(alEnter).Item("Scheme"))
                                End If

                                If LTrim(RTrim(allDiscStr)) <> "" Then


                                    If autoSchemeSaleFrom = 2 Then


                                        ' With source 2, the scheme value is taken as a free
                                        ' quantity and turned into a whole-number share of the
                                        ' billed quantity. For realQty 100 and value 10:
                                        ' 10/110*100 = 9.09, truncated to 9, giving sale 91 and
                                        ' free 9, still 100 in total.
                                        asSQty = (Val(allDiscStr) / (Val(realQty) + Val(allDiscStr))) * 100

                                        asSQty = Fix(Val(asSQty))
                                        realQty = Val(realQty) - Val(asSQty)

                                    Else

                                        ' A scheme value without "+" has no free part. It
                                        ' applies only when the billed quantity exceeds the buy
                                        ' part. Example: realQty 25 with "10+2" gives 2 whole
                                        ' blocks of 12, so 20 sale and 4 free. The leftover 1 goes
                                        ' to sale, giving 21 sale and 4 free, and the total stays
                                        ' 25.
                                        If allDiscStr <> "0" And allDiscStr <> "" Then
                                            ' Adding "+" before splitting makes sure a second
                                            ' element always exists, and Val of that empty element
                                            ' is 0.
                                            spLit = Split(allDiscStr & "+", "+")
                                            realQty2 = Val(spLit(0))
                                            realQty3 = Val(spLit(1))

                                            ' When realQty does not exceed the buy part, the
                                            ' quantities stay as they are and asSQty stays 0.
                                            If Val(realQty) > Val(realQty2) Then

                                                realQty4 = Val(realQty2) + Val(realQty3)

                                                realQty5 = Val(realQty) / Val(realQty4)


                                                realQty5 = Fix(Val(realQty5))

                                                realQty6 = Val(realQty2) * Val(realQty5)
                                                realQty7 = Val(realQty3) * Val(realQty5)

                                                realQty8 = Val(realQty6) + Val(realQty7)

                                                realQty9 = Val(realQty) - Val(realQty8)

                                                realQty6 = Val(realQty6) + Val(realQty9)

                                                realQty = Val(realQty6)

                                                asSQty = Val(realQty7)


                                            End If

                                        End If

                                    End If
                                End If

                                ' Only the sale quantity is priced. The free quantity is stored,
                                ' taken off stock and counted as released, but it adds no gross
                                ' amount.
                                asSaleQty = Val(realQty)
                                asFreeQty = Val(asSQty)

                                ' Gross is quantity times rate rounded to two places: 9 at 55.50
                                ' gives 499.50.
                                asQty15 = Val(realQty) * Val(asRate)
                                asQty15 = Format(Val(asQty15), "########0.00")

                                asTotalAmt = asTotalAmt + asQty15

                                asGrossAmt = Format(Val(asQty15), "########0.00")

                                ' The discount amount is a percent of gross: 499.50 at 10% gives
                                ' 49.95. asDiscPerStr keeps the percent itself, and asDiscAmt
                                ' keeps the amount.
                                asDiscPer = Val(asQty15) * Val(ale0Per) / 100

                                asDiscPer = Val(asQty15) * Val(ale0Per) / 100

                                asDiscPer = Format(Val(asDiscPer), "########0.00")

                                asDiscPerStr = Format(Val(ale0Per), "########0.00")

                                asDiscPer = Format(Val(asDiscPer), "########0.00")
                                asDiscAmt = Format(Val(asDiscPer), "########0.00")

                                asCat = aleTax


                                If allowMultiDisc = 1 Then
                                    asDiscRs = AlreadyBilledSchemeStr
                                Else
                                    asDiscRs = " "
                                End If

                                ' TaxCal gives the tax amount for this line from rate, MRP, sale
                                ' and free quantities, discount percent and tax category, rounded
                                ' to two places.
                                asTaxVal = TaxCal(asRate, asMrp, realQty, asSQty, ale0Per, aleTax, 0, 0, 0, 0, asCon)

                                asTaxVal = Format(Val(asTaxVal), "########0.00")

                                asTaxAmt = Format(Val(asTaxVal), "########0.00")

                                ' asProdPos carries the stock scheme text only when
                                ' autoSchemeSaleFrom is 1. The insert below writes it to the
                                ' scheme column.
                                If autoSchemeSaleFrom = 1 Then
                                    asProdPos = allDiscStr
                                Else
                                    asProdPos = " "
                                End If


                                asExcise = Format(Val(exciseAmt), "########0.00")
                                rsCalAmt = Val(aleRsRate) * Val(realQty)
                                asRsDisc = Format(Val(aleRsRate), "########0.00")
                                asRsCalAmt = Format(Val(rsCalAmt), "########0.00")
                                asOtherDisc = Format(Val(otherDiscAmt), "########0.00")

                                asgstper = 0
                                asSlno = 0

                                ' The net amount is gross plus tax minus all discounts, and the
                                ' net rate spreads it over sale plus free quantity. Gross 500, tax
                                ' 45, discount 50 and 9 sale plus 1 free give net amount 495.00
                                ' and net rate 49.50.
                                asgstper = ((Val(asQty15) + Val(asTaxAmt)) - (Val(asDiscAmt) + Val(asRsCalAmt) + Val(asOtherDisc))) / (Val(asSaleQty) + Val(asFreeQty))
                                asNetRate = Format(Val(asgstper), "########0.00")

                                asSlno = (Val(asQty15) + Val(asTaxAmt)) - (Val(asDiscAmt) + Val(asRsCalAmt) + Val(asOtherDisc))
                                asNetAmt = Format(Val(asSlno), "########0.00")


                                ' rowcount numbers the inserted rows within this detail line and
                                ' is also passed to the godown step.
                                rowcount = rowcount + 1
                                asGrandTot = asGrandTot + Val(asQty15)
                                asGrandNetAmt = asGrandNetAmt + Val(asTaxVal)
                                asGrandRdOff = asGrandRdOff + Val(asDiscPer)
                                ' The values go in column order. scheme receives asProdPos,
                                ' productpos receives rowcount, orderno receives the order sno,
                                ' discount receives the discount amount and discountper receives
                                ' the percent. DISCOUNT1 and discount1Amt repeat the percent and
                                ' the amount only under multi-discount, and are 0 otherwise.
                                asSql = "insert into " & asSaleTable2 & " (invno,pno1,batchno,quantity,freequantity,taxper,tax,rate,mrp,amount,netrate,NETAMOUNT," &
                                        "scheme,type,excise, discountrs,rscalamt,rscalamtdis,productpos,orderno,discount,discountper, DISCOUNT1, discount1Amt)" &
                                          " values('" & JetText(asInvStr) & "'," & asPno & ",'" & JetText(asBCode) & "'," & asSaleQty & "," & asFreeQty & ",'" & JetText(asCat) & "'," & asTaxAmt & "," & asRate & "," & asMrp & "," &
                                        asQty15 & "," & asNetRate & "," & asNetAmt & ",'" & JetText(asProdPos) & "','SALE'," & asExcise & "," & asRsDisc & "," & asRsCalAmt & "," & asRsDisc & "," & rowcount & "," & dsTemp.Rows(aD).Item("sno") & "," &
                                        asDiscAmt & "," & asDiscPerStr & "," & IIf(allowMultiDisc = 1, asDiscPerStr, 0) & "," & IIf(allowMultiDisc = 1, asDiscAmt, 0) & "  )"

                                asRunInsertUpdateQuery(asSql, asCon)

                                asNoOfItems = asNoOfItems + 1

                                ' The batch row is reduced by sale plus free quantity. With
                                ' negative billing on, the quantity can drop below zero.
                                asSql = "UPDATE STOCK SET QUANTITY=QUANTITY- " & asSaleQty + asFreeQty & " WHERE BATCHNO='" & JetText(asBCode) & "' AND PNO1=" & asPno
                                asRunInsertUpdateQuery(asSql, asCon)

                                asApplyGodownForConvertedSale(asCon, dsTemp2.Rows(al), asInvStr, asPno, asBCode, asSaleQty + asFreeQty, rowcount)

                                ' Raising releaseqty means a fully released line no longer meets
                                ' quantity > releaseqty in later runs. The WHERE uses sno and
                                ' pno1, so every line of this product in the order is raised.
                                asSql = "update orderindetail set releaseqty=releaseqty+" & (asSaleQty + asFreeQty).ToString & " where sno=" & dsTemp.Rows(aD).Item("sno") & " and pno1=" & asPno
                                asRunInsertUpdateQuery(asSql, asCon)


                                ' The running total is gross plus tax minus discount, rounded to a
                                ' whole number at 0.5. Fix(total)+0.5 is compared with the total:
                                ' 123.40 gives 123.5 > 123.40, so the result falls back to 123
                                ' (rounded off -0.40); 123.60 and 123.50 go up to 124. The total
                                ' is recomputed after every line, so the last value covers the
                                ' whole order.
                                asFinalGrandTot = asGrandTot + asGrandNetAmt - asGrandRdOff
                                aR = Format(asFinalGrandTot, "#######0.00")
                                aT = Fix(Val(Format(asFinalGrandTot, "#######0.00")))
                                aT = aT + 0.5

                                If Val(aT) > asFinalGrandTot Then
                                    aT = aT - 0.5
                                Else
                                    aT = aT + 0.5
                                End If
                                asFinalGrandTot = Val(aT)
                                asRoundedOffAmt = Val(aT) - Val(aR)


                                asRoundedOffAmt = Val(Format(asRoundedOffAmt, "########0.00"))

                                noOfItemsEx = noOfItemsEx + 1

                                ' Type 5 means the outstanding quantity has been covered, so no
                                ' further stock rows are tried for this line.
                                If Val(AutoSchemeType) > 0 Then
                                    Exit For
                                End If

                            Else
                                aleMax = aleMax + 1
                            End If

                        Next
                    End If


                Next

                If aleMax > 0 Then
                    asSql = "update orderin set WebToSale=true where sno=" & dsTemp.Rows(aD).Item("sno")
                End If

            Next

            Dim aleTaxPer As Double = 0

            ' noOfItemsEx counts inserted detail rows for this order. Zero means no sale header is
            ' written, and the invoice is rejected in the Else branch.
            If noOfItemsEx > 0 Then
                ' The cash posting runs only when AccTran is 1. In that case the header's PAID
                ' column gets the rounded total; otherwise it stays 0.
                If AccTran = 1 Then

                    Dim moneynoV As String = ""
                    Dim moneynoCount As Long = 0
                    ' The next money number is the highest numeric mno plus one. An empty table,
                    ' or a result of 0, starts the numbering at 1.
                    moneynoCount = as_GetValue("SELECT COUNT(*) AS TOT FROM [MONEY]", asCon)
                    If moneynoCount > 0 Then
                        moneynoV = as_GetValue("select max(val(mno))+1 as tot from [money]", asCon)
                    End If
                    If Val(moneynoV) = 0 Then
                        moneynoV = "1"
                    End If
                    Dim oldcredit As Double = 0
                    Dim oldDebit As Double = 0
                    Dim newCredit As Double = 0
                    Dim newDebit As Double = 0

                    asSql = "Select debit from party where pcode=1"
                    oldDebit = as_GetValue(asSql, asCon)
                    asSql = "Select credit from party where pcode=" & asPCode
                    oldcredit = as_GetValue(asSql, asCon)

                    newCredit = oldcredit
                    newDebit = oldDebit

                    asSql = "Update party set credit=" & newCredit.ToString & " where pcode=" & asPCode
                    asRunInsertUpdateQuery(asSql, asCon)

                    asSql = "Update party set debit=" & newDebit.ToString & " where pcode=1"
                    asRunInsertUpdateQuery(asSql, asCon)


                    ' The party gets a credit entry for the rounded total, with adjustment and
                    ' paid both set to that total, and party pcode 1 gets the matching debit. Each
                    ' party's balance column is raised by the same amount, and both entries share
                    ' one mno and the invoice date.
                    asSql = "insert into moneydetail(mno,acctype,pcode,cramount,mdate,padjustment,paid)values('" & moneynoV & "','Cr'," & asPCode & "," & asFinalGrandTot & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#," & asFinalGrandTot & "," & asFinalGrandTot & ")"
                    asRunInsertUpdateQuery(asSql, asCon)

                    asSql = ""
                    asSql = "Update party set credit=credit+" & asFinalGrandTot & " where pcode=" & asPCode

                    asRunInsertUpdateQuery(asSql, asCon)
                    asSql = ""


                    asSql = "insert into moneydetail(mno,acctype,pcode,dramount,mdate)values('" & moneynoV & "','Dr',1," & asFinalGrandTot & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(asSql, asCon)

                    asSql = ""
                    asSql = "Update party set debit=debit+" & asFinalGrandTot & " where pcode=1"
                    asRunInsertUpdateQuery(asSql, asCon)
                    asSql = ""


                    Dim Remark As String = ""

                    Remark = JetText(as_GetValue("Select iif(moneyremarks is null,'',moneyremarks) as moneyremarks from [message]", asCon))
                    Dim NewDetailNo As Long = 0

                    ' The money header uses the same mno, the invoice date and the remark from the
                    ' message table, and records noofitem as 2, matching the two detail rows just
                    ' inserted.
                    asSql = "Insert into [money](mno, numberd,mop,mdate,noofitem,narration,SalesPersonNo,fromwhere,csno) values('" & moneynoV & "',0,'C',#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,2,'" & Remark & "',0,1," & moneynoV & ")"
                    asRunInsertUpdateQuery(asSql, asCon)

                    asSql = ""

                    ' adjustvalue links the money number to the invoice string with the rounded
                    ' total.
                    asSql = "Insert into adjustvalue (orderby,type,fromno,tono,amount,totype)values(1,15,'" & moneynoV & "','" & JetText(asInvStr) & "'," & asFinalGrandTot & ",'Distribution')"
                    asRunInsertUpdateQuery(asSql, asCon)
                    asSql = ""

                    aleTaxPer = asFinalGrandTot

                End If

                Dim appno As String = ""
                ' The app order number from the first header row is placed in the sale header's
                ' REMARKS text.
                appno = IIf(IsDBNull(dsTemp.Rows(0).Item("apporderno")) = True, "", dsTemp.Rows(0).Item("apporderno"))

                asSql = ""
                asSql = "Select * from party  where pcode=" & asPCode.ToString
                Dim dsTemp500 As New DataTable
                dsTemp500 = asFillDataTable(asSql, asCon)
                Dim asbstno As String = ""
                Dim asgstintype As Integer = 0
                Dim asstatecode As String = ""
                Dim asPhone As String = ""
                Dim asInternal As Integer = 1
                Dim aaddress2 As String = ""

                ' asInternal is written to invtype. It stays 1 when the party row is missing or
                ' its state code matches the company's, becomes 0 when the company has no state
                ' code, and becomes 2 when the two state codes differ.
                If dsTemp500.Rows.Count > 0 Then
                    asbstno = dsTemp500.Rows(0).Item("bstno").ToString
                    asgstintype = Convert.ToInt16(dsTemp500.Rows(0).Item("gstintype"))
                    asstatecode = dsTemp500.Rows(0).Item("statecode").ToString
                    asPhone = dsTemp500.Rows(0).Item("phone1").ToString
                    aaddress2 = dsTemp500.Rows(0).Item("address2").ToString

                    Dim Compstatecode As String = ""
                    Compstatecode = as_GetValue("select statecode from company", asCon)
                    If Compstatecode = "" Then
                        asInternal = 0
                    Else
                        If asstatecode <> Compstatecode Then
                            asInternal = 2
                        End If
                    End If

                End If

                ' The columns are mapped as follows: GROSS gets the rounded total, TOTAL the
                ' summed gross, PAID the posted amount, PRODWISETAX the summed tax and
                ' PRODWISEDISCOUNT the summed discount. ORDERNO gets the raw order number text,
                ' and the time is written as a Jet date literal in hh:mm tt form.
                asSql = "INSERT INTO " & asSaleTable & " (INVNO,SERIESNAME,CSNO,INVDATE,INVTIME,PCODE,GROSS, " &
                                        "NOITEM,PAID,TOTAL,REMARKS,INVOICETYPE,PRODWISETAX,PRODWISEDISCOUNT," &
                                        "ADDRESS1, ROUNDEDOFF,SALESPERSONNO,ORDERNO," &
                                        "INVMODE,BILLINGON,Phone1,bstno,GSTINTYPE,statecode,address2,invtype)" &
                                        "VALUES('" & JetText(asInvStr) & "','" & seriesname_v & "'," & invno_v & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,#" & Format(Now, "hh:mm tt") & "#," & asPCode &
                                        "," & asFinalGrandTot & "," & asNoOfItems.ToString & "," & aleTaxPer & "," & asGrandTot & ",'CONVERTED FROM APP ORDER -" & JetText(appno) & "'," & AccTran & "," & asGrandNetAmt & "," &
                                        asGrandRdOff & ",''," & asRoundedOffAmt & ",0,'" & JetText(tempStr) & "','A','SaleRate','" & JetText(asPhone) & "','" & JetText(asbstno) & "'," & asgstintype.ToString & ",'" & JetText(asstatecode) & "','" & JetText(aaddress2) & "'," & asInternal.ToString & ")"

                asRunInsertUpdateQuery(asSql, asCon)
                asSql = ""

                ' The invoice string from generation is passed back to the same Main object once
                ' the header exists, while the other branch calls JK_RejectSale with it.
                objMainEn.JK_AcceptSale(asInvStr)

                WriteOrderToSaleUserLog(asInvStr, asCon, asFinalGrandTot, asGrandNetAmt, asGrandRdOff)

                ' Both outcomes delete the XXX row whose SNO is "SALE" followed by the invoice
                ' string.
                asSql = "DELETE * FROM XXX WHERE SNO='SALE" & JetText(asInvStr) & "'"
                asRunInsertUpdateQuery(asSql, asCon)
                asSql = ""
                CountRowPcode = CountRowPcode + 1
                Dim dsTemp7 As New DataTable

                ' dsTemp is reused here for the invmaxno row of this series. An empty series
                ' matches rows whose SeriesN is null.
                asSql = "select * from invmaxno where itype='SALE' and iif(SeriesN is null,'',SeriesN)='" & seriesname_v & "'"
                dsTemp = asFillDataTable(asSql, asCon)

                Dim maxInvDate As Date
                If dsTemp.Rows.Count > 0 Then
                    maxInvDate = dsTemp.Rows(0).Item("maxinvdate")
                    ' The stored last number and date move forward only when the stored date is
                    ' not later than this invoice date. When no row exists for the series, one is
                    ' inserted.
                    If Date.Compare(maxInvDate, asInvDate) <= 0 Then

                        asSql = "Update invmaxno set sno='" & invno_v & "', " &
                                "MAXINVDATE=#" & Format(asInvDate, "MM\/dd\/yyyy") & "# where seriesn='" & seriesname_v & "' and itype='SALE'"
                        asRunInsertUpdateQuery(asSql, asCon)
                    End If

                Else
                    asSql = "insert into invmaxno (itype,seriesn,sno,maxinvdate)values('SALE','" & seriesname_v & "'," &
                            "" & invno_v & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(asSql, asCon)
                End If

                ' Each converted order adds "Order No: <sno> --> <invoice>" to the result, with
                ' entries separated by ", ".
                If asRetStr = "" Then
                    asRetStr = "Order No: " & asSno & " --> " & asInvStr
                Else
                    asRetStr = asRetStr & ", Order No: " & asSno & " --> " & asInvStr
                End If

            Else
                asSql = "DELETE * FROM XXX WHERE SNO='SALE" & JetText(asInvStr) & "'"
                asRunInsertUpdateQuery(asSql, asCon)
                asSql = ""
                objMainEn.JK_RejectSale(asInvStr)
            End If


        Next

        ' The connection passed in by the caller is closed here, even though the caller opened it.
        asCon.Close()

        Return asRetStr

    End Function

    ''' <summary>
    ''' Single quotes are doubled so the value can sit inside a quoted Jet SQL literal: it's becomes
    ''' it''s. Nothing is returned as Nothing.
    ''' </summary>
    Private Shared Function JetText(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

End Class
End Namespace

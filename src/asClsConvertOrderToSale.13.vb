' Turns pending order lines into sale invoices, one invoice per order row returned by the order
' query, and returns the new invoice numbers as a comma-separated string. For each order it reads
' the unreleased detail lines, picks stock rows per product and batch, and works out billed and
' free quantities, discount, tax and net rate. It then writes sale detail rows, reduces stock and
' raises each line's released quantity. When at least one line is billed, it writes the sale
' header, optional money entries and the series counter, and accepts the number; otherwise it
' rejects it. The parameter row read at the start steers every branch, and the caller's connection
' is closed before returning.
Imports System
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Web
Imports Ionic.Zip
Imports System.Collections.Generic

Namespace pmsCommonNet4

Partial Public Class asClsConvertOrderToSale
    ''' <summary>
    ''' asPartyCode carries comma-separated order serial numbers, not party codes; only orders dated
    ''' asDate are taken. asInvDate dates the invoices and money entries, seriesName prefixes the
    ''' invoice numbers, and CatType limits the product categories billed. asCon2 is used only to
    ''' build the connection string for invoice numbering.
    ''' </summary>
    Public Function asConvertOrderToSale_New_Normal_06012025(asPartyCode As String, ByVal asCon As System.Data.OleDb.OleDbConnection, asDate As Date, asInvDate As Date, seriesName As String, CatType As Integer,
                                                      asCon2 As OleDbConnection) As String

        Dim asStr As String = ""
        Dim asStrInsert As String = ""
        Dim asBillbatchno As String = ""

        Dim asDtOrderInFrom As New DataTable
        Dim asDtParameter As New DataTable
        Dim asSaleRate As Object
        Dim asAutoSchemeSaleFrom As Object
        Dim nearexpirydays As Object
        Dim negativebilling As Object
        Dim asMultiDiscount As Object
        Dim adddate As Object
        Dim asNearExpiry As Object
        Dim asTaxper, asrowcount, asBillingQuantity, asBillingProductCode, asBillingBatchno, asBillingORMRP, asMRP, asBillingSaleRate As Object
        Dim asStockQuantity, asFreeAvailable, asBillingFreequantity, asSchemeItem, asQunatitySchemeItem, asProductScheme As Object
        Dim arschname, ars, ars2, arsquantity, arsmul, arsq, arsqty, asarsfreequantity, arsextraQty As Object
        Dim asBillQty, asSchemeQty, asNetAmt, asSaleamt, asAmtalldiscount1, asAmtdiscount, asDiscratestr, asAmtdiscountstr, asTaxPerValue, asprdtdisc As Object
        Dim asProductTax, asProductTaxStr, asprdtschme, asProductTotal, asTotalAmt, asproquantity, asproquantity1, asproductfq, asproductfq2, asproquantity2 As Object
        Dim asdiscrate1, asdiscountper2, asdiscountper1, asdiscountper2str, asround, asroundonly As Object

        ' The parameter table is read once, and only its first row is used, so the code expects at
        ' least one row there. The flags taken from it decide stock filtering, scheme source and
        ' discount handling for every order line below.
        asDtParameter = asFillDataTable("select * from parameter", asCon)
        asAutoSchemeSaleFrom = asDtParameter.Rows(0)("AutoSchemeSaleFrom")
        nearexpirydays = asDtParameter.Rows(0)("nearexpirydays")
        ' negativebilling becomes 1 or 0 here, and that number picks the stock query branch and
        ' the quantity rules later on.
        If asDtParameter.Rows(0)("negativebilling") = True Then
            negativebilling = 1
        Else
            negativebilling = 0
        End If
        If Convert.ToInt16(asDtParameter.Rows(0)("multidiscount")) <> 0 Then
            asMultiDiscount = 1
        Else
            asMultiDiscount = 0
        End If

        Dim tag As Integer = 0
        ' tag is 1 when defaultcashcredit is true and 2 otherwise. It picks the discount-master
        ' column, decides whether a money receipt is posted, and is stored as the invoice type.
        tag = as_GetValue("select iif(defaultcashcredit=true,1,2) as tot from parameter", asCon)
        Dim asStrInvNoSave As String = ""
        ' Val turns each list item into a number before it goes into the IN list, so an item that
        ' isn't numeric becomes 0 rather than raw text in the SQL.
        Dim asParty() As String = Split(asPartyCode, ",")
        Dim dorlelioEss As New pmsEssGbNet4.Main
        Dim asDatatableParty As New DataTable
        ' The date goes into the SQL as an Access #MM/dd/yyyy# literal. The backslashes keep the
        ' slashes fixed whatever the local date separator is.
        asStr = "Select distinct orderin.sno,orderin.pcode, orderindetail.vehicleno from orderin inner join orderindetail on orderin.sno=orderindetail.sno where orderin.date =#" & Format(asDate, "MM\/dd\/yyyy") & "#  and orderin.sno in (" & String.Join(",", asParty.Select(Function(asPartyItem) CStr(Val(asPartyItem)))) & ") "

        asDatatableParty = asFillDataTable(asStr, asCon)
        For asPartyRow As Integer = 0 To asDatatableParty.Rows.Count - 1
            Dim asOrderSno As Long = 0
            Dim asOrderNo As String = ""
            ' sno is the order number and pcode is the party that placed it; the variable names
            ' here are the other way round (asOrderSno holds the party code).
            asOrderNo = asDatatableParty.Rows(asPartyRow)("sno")
            asOrderSno = asDatatableParty.Rows(asPartyRow)("pcode")

            asStr = "select * from orderin where sno =" & asOrderNo
            asDtOrderInFrom = asFillDataTable(asStr, asCon)
            Dim asBilluty As Integer = 0
            Dim asInvNoAuto As String = ""
            Dim asSeriesn As String = ""
            Dim asInvnovalue As String = ""
            Dim asTable As String = "sale"
            Dim asProductTable As String = "saledetail"
            Dim asInvseriescurrentno As Long = 0
            ' A fresh invoice number is generated for each order before any line is checked. It is
            ' either accepted after the header is written or rejected when nothing could be
            ' billed.
            asInvnovalue = dorlelioEss.pmsGenerateInvoiceNoString(asCon.ConnectionString, asCon2.ConnectionString, seriesName, asInvDate, "123456")
            ' The numeric part is the generated string with the series text removed. For example,
            ' series "A" and number "A125" give 125, which is stored as CSNO and in invmaxno.
            asInvseriescurrentno = If(String.IsNullOrEmpty(seriesName), asInvnovalue, asInvnovalue.Replace(seriesName, ""))
            asSeriesn = Replace(seriesName, "'", "''")
            asInvNoAuto = asInvseriescurrentno.ToString

            adddate = Now.Date
            Dim asString As String = ""
            Dim asStringSale As String = ""
            Dim asInvno As Integer = 0
            Dim astot As Double = 0
            Dim ast1 As Double = 0
            Dim ast2 As Double = 0
            Dim as3 As Double = 0
            Dim aschangeamt As Double = 0
            Dim astotproduct As Integer = 0
            Dim asConverted As Integer = 0
            Dim asStrInsertInvdetail As String = ""
            ' asPartyCode is reused from here on to hold the current party code, which is passed
            ' to the inclusive sale-rate lookup.
            asPartyCode = 0
            asPartyCode = asOrderSno

            'ORDER ITEMS STILL TO BE RELEASED
            Dim asDtSerachCrit As New DataTable

            ' CatType -1 takes every pending line. 1 takes products whose GST category is 0, 1 or
            ' missing (the left join can give null). 2 takes categories 2 or 3. A line is pending
            ' while quantity exceeds releaseqty.
            If CatType = -1 Then
                asStr = "Select orderindetail.* from orderin inner join orderindetail on orderin.sno=orderindetail.sno  where orderin.sno=" & asOrderNo & " and quantity>releaseqty   "
            ElseIf CatType = 1 Then
                asStr = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)  left join product on orderindetail.pno1=product.pno1)  where orderin.sno=" & asOrderNo & " AND orderindetail.quantity>orderindetail.releaseqty and  iif(Product.gstProdCategory is null,0,Product.gstProdCategory) in (1,0) "
            ElseIf CatType = 2 Then
                asStr = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)  left join product on orderindetail.pno1=product.pno1)  where orderin.sno=" & asOrderNo & " AND orderindetail.quantity>orderindetail.releaseqty and Product.gstProdCategory in (2,3) "
            End If

            asDtSerachCrit = asFillDataTable(asStr, asCon)

            Dim asBatchNowiseData As Boolean = False
            Dim asrowcountblank As Integer = 0
            For rr As Integer = 0 To asDtSerachCrit.Rows.Count - 1

                Dim asProductCode As String = "0"
                asProductCode = asDtSerachCrit.Rows(rr)("pno1")
                asSaleRate = asDtSerachCrit.Rows(rr)("rate")

                ' Only the unreleased part is billed. For example, 25 ordered with 5 already
                ' released leaves asQty = 20.
                Dim asQty = asDtSerachCrit.Rows(rr)("QUANTITY") - asDtSerachCrit.Rows(rr)("ReleaseQty")

                asBillbatchno = asDtSerachCrit.Rows(rr)("batchno").ToString
                Dim asBillbatchnoSql As String = Replace(asBillbatchno, "'", "''")

                ' asAvailableFree is reset for each order line and adds up the quantity already
                ' billed from earlier stock rows of that line.
                Dim asAvailableFree As Object = 0
                Dim asTax As Object = 0
                Dim asTotTax As Object = 0
                Dim asTotBillingAmt As Object = 0
                Dim asAmount As Object = 0
                Dim asTaxAmount As Object = 0
                Dim asstr1 As String = ""

                Dim asDisc, asDiscRate, asDisc1Rate, asDisc2Rate, asrsdisrate As Object
                Dim asFreeschemeitem As Integer = 0
                Dim asDiscFormula As String = ""

                ' A line with no discount percent of its own takes one from the discount master
                ' for this party and product. tag 1 uses the dis column and any other tag uses
                ' Dis1.
                If asDtSerachCrit.Rows(rr)("discountper") = 0 Then
                    Dim asDiscMast As System.Collections.IDictionary
                    asDiscMast = DiscountMasterDistribution_ReturnVal(asCon, asOrderSno, asDtSerachCrit.Rows(rr)("pno1"))
                    If tag = 1 Then
                        asDisc = asDiscMast("dis")
                    Else
                        asDisc = asDiscMast("Dis1")
                    End If

                    asDiscRate = Val(asDiscMast("dis"))
                    asDisc1Rate = Val(asDiscMast("Dis1"))
                    asDisc2Rate = Val(asDiscMast("dis2"))
                    asrsdisrate = Val(asDiscMast("RsDis"))

                    asFreeschemeitem = 0
                    Dim srhmacode As String = ""
                    If asDtParameter.Rows(0)("multidiscount") = True Then
                        ' asTotTax and asTotBillingAmt are still 0 here, so the formula text is
                        ' just the two master rates joined by "+", e.g. "10+5". MultiDisc turns
                        ' that text into the line's discount, and the text itself is kept for the
                        ' product discount column.
                        srhmacode = Val(asTotTax) + Val(asDisc1Rate) & "+" & Val(asTotBillingAmt) + Val(asDisc2Rate)
                        asDiscFormula = srhmacode
                        asDisc = MultiDisc(srhmacode)
                    End If

                Else
                    asDisc = asDtSerachCrit.Rows(rr)("discountper")
                End If

                Dim asdt1 As New DataTable
                'SALERATE BASED ON BATCHNO
                If asBillbatchno.Trim <> "" Then
                    If negativebilling = 0 Then
                        ' Because AND binds tighter than OR, rows with no expiry date match on
                        ' product alone, not on batch.
                        asStr = "Select * From Stock Where Pno1 = (" & Val(asProductCode) & ") And batchno='" & asBillbatchnoSql & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductCode) & ") And ExpDate is Null"

                    Else
                        If asNearExpiry = 1 Then

                            If asDtParameter.Rows(0)("negativebilling") = False Then
                                asStr = "Select * From Stock Where Pno1 = (" & Val(asProductCode) & ") And batchno='" & asBillbatchnoSql & "' And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductCode) & ") And Quantity > (0) And ExpDate is Null"

                            Else
                                asStr = "Select * From Stock Where (Pno1 = (" & Val(asProductCode) & ") And batchno='" & asBillbatchnoSql & "'  And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(asProductCode) & ") and batchno='" & asBillbatchnoSql & "'  And ExpDate is Null)"
                            End If
                        Else
                            If asDtParameter.Rows(0)("negativebilling") = False Then
                                asStr = "Select * From Stock Where Pno1 = (" & Val(asProductCode) & ") And batchno='" & asBillbatchnoSql & "' And Quantity >= (" & Val(asQty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductCode) & ") And Quantity >= (" & Val(asQty) & ") And ExpDate Is Null"
                            Else
                                asStr = "Select * From Stock Where (Pno1 = (" & Val(asProductCode) & ") And batchno='" & asBillbatchnoSql & "' And ExpDate > #" & Format(adddate, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(asProductCode) & ") and batchno='" & asBillbatchnoSql & "' And ExpDate Is Null)"
                            End If
                        End If
                    End If

                Else
                    If negativebilling = 0 Then

                        ' Without a batch, unexpired or undated stock is read largest quantity
                        ' first, then by entry date, so the first rows billed are the fullest.
                        asStr = "Select * From Stock Where Pno1 = (" & Val(asProductCode) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductCode) & ") And ExpDate is Null Order BY Quantity DESC,entdate"
                    Else
                        If asNearExpiry = 1 Then
                            If asDtParameter.Rows(0)("negativebilling") = False Then
                                asStr = "Select * From Stock Where Pno1 = (" & Val(asProductCode) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductCode) & ") And Quantity > (0) And ExpDate is Null Order BY entdate"
                            Else
                                asStr = "Select * From Stock Where Pno1 = (" & Val(asProductCode) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductCode) & ")  And ExpDate is Null Order BY entdate"
                            End If
                        Else
                            If asDtParameter.Rows(0)("negativebilling") = False Then
                                asStr = "Select * From Stock Where Pno1 = (" & Val(asProductCode) & ") And Quantity >= (" & Val(asQty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductCode) & ") And Quantity >= (" & Val(asQty) & ") And ExpDate Is Null Order BY entdate"
                            Else
                                asStr = "Select * From Stock Where Pno1 = (" & Val(asProductCode) & ") And ExpDate > #" & Format(adddate, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProductCode) & ") And ExpDate Is Null Order BY entdate"
                            End If
                        End If
                    End If
                End If

                asTaxper = asDtSerachCrit.Rows(rr)("taxper")

                ' The stock rows fetched here are the candidates for billing this order line, and
                ' each one with a positive quantity can produce a sale detail row.
                asdt1 = asFillDataTable(asStr, asCon)

                asrowcount = asdt1.Rows.Count
                ' asdt1Batchwise holds the stock rows whose batch equals the order batch. If any
                ' exist, rows of other batches are skipped at the next check. If none exist, every
                ' fetched row is a candidate.
                Dim asdt1Batchwise() As DataRow = asdt1.Select("batchno='" & asBillbatchnoSql & "'")
                If asrowcount > 0 Then
                    asrowcountblank = 0
                    Dim astempsrno As Integer = 0
                    For asStockIn As Integer = 0 To asdt1.Rows.Count - 1

                        If asBillbatchno <> asdt1.Rows(asStockIn)("batchno") And asdt1Batchwise.Length > 0 Then
                            Continue For
                        Else

                            asSaleRate = asdt1.Rows(asStockIn)("salerate")
                            asBillingQuantity = asdt1.Rows(asStockIn)("Quantity")

                            ' With negative billing and a named batch, the same query with
                            ' batchno<> checks whether other batches of the product exist. If they
                            ' do, asBatchNowiseData turns on, and it stays on for later lines of
                            ' this order too.
                            If negativebilling = 1 And asBillbatchno <> "" Then
                                asStr = asStr.Replace("batchno=", "batchno<>")
                                Dim asdt2 As DataTable
                                asdt2 = asFillDataTable(asStr, asCon)
                                If asdt2.Rows.Count > 0 Then
                                    asBatchNowiseData = True
                                End If
                            End If

                            ' Once other batches are known to exist, an empty stock row is passed
                            ' over instead of being billed into negative stock.
                            If asBatchNowiseData = True And asBillingQuantity = 0 Then
                                Continue For
                            End If

                            If negativebilling = 1 Then
                                If Val(asBillingQuantity) <= 0 Then
                                    ' A zero or negative stock quantity becomes its absolute value
                                    ' plus one, so the row counts as billable. For example, -3
                                    ' gives 4 and 0 gives 1.
                                    asBillingQuantity = Val(asBillingQuantity) * -1 + 1
                                End If
                            End If

                            If negativebilling = 0 Then
                                If Val(asBillingQuantity) < 0 Then
                                    asBillingQuantity = Val(asBillingQuantity) * -1 + 1
                                End If

                                If Val(asBillingQuantity) < asQty Then
                                    asBillingQuantity = asBillingQuantity
                                End If

                            End If

                            If Val(asBillingQuantity) = 0 Then
                                If negativebilling = 0 Then
                                    asBillingQuantity = asBillingQuantity
                                End If
                            End If

                            ' Only rows with a positive quantity after the adjustments above are
                            ' billed. The rest are counted in asrowcountblank.
                            If Val(asBillingQuantity) > 0 Then
                                ' The order line's rate was replaced by the stock sale rate above.
                                ' If that is 0, the stock rate is read again with DBNull treated
                                ' as 0 and formatted to two decimals.
                                If asSaleRate = 0 Then
                                    asSaleRate = Format(IIf(IsDBNull(asdt1.Rows(asStockIn)("Salerate")) = True, 0, asdt1.Rows(asStockIn)("Salerate")), "########0.00")
                                End If

                                asBillingProductCode = Val(asProductCode)
                                asBillingBatchno = asdt1.Rows(asStockIn)("Batchno")
                                asBillingORMRP = Format(asdt1.Rows(asStockIn)("mrp"), "########0.00")
                                asMRP = Format(asdt1.Rows(asStockIn)("mrp"), "########0.00")

                                Dim asDecimalSaleRate As String
                                Dim asinclusivesaleRate As String = ""
                                ' A positive rate from the inclusive-rate lookup replaces the
                                ' stock sale rate. The result is then cut to the number of
                                ' decimals set in the parameter decimalupto.
                                asinclusivesaleRate = SaleRateInclusiveRateSale(asTaxper, asSaleRate, asBillingProductCode, asBillingBatchno, asPartyCode, Val(asBillingORMRP), asCon, asDtParameter.Rows(0)("decimalupto"))
                                If Val(asinclusivesaleRate) > 0 Then
                                    asSaleRate = Val(asinclusivesaleRate)
                                End If

                                asDecimalSaleRate = as_DecimalUpto24Num(Val(asSaleRate), asDtParameter.Rows(0)("decimalupto"))
                                asBillingSaleRate = asDecimalSaleRate

                                If negativebilling = 0 Then

                                    If asdt1.Rows(asStockIn)("Quantity") > 0 Then
                                        asStockQuantity = asdt1.Rows(asStockIn)("Quantity")
                                        If Val(asStockQuantity) < asQty Then
                                            asStockQuantity = asStockQuantity
                                        End If
                                    Else
                                        asStockQuantity = asQty
                                    End If
                                    ' asFreeAvailable is what is still owed on the order line. For
                                    ' example, with asQty 10 and 6 billed from an earlier stock
                                    ' row, 4 remain.
                                    asFreeAvailable = Val(asQty) - Val(asAvailableFree)

                                    ' Without negative billing, a row bills the smaller of its
                                    ' stock and what remains. Stock 6 against 10 remaining bills
                                    ' 6, and the next row then sees 4 remaining.
                                    If Val(asStockQuantity) < Val(asFreeAvailable) Then
                                        asBillingFreequantity = asStockQuantity
                                        asSchemeItem = 0
                                    Else
                                        asBillingFreequantity = asFreeAvailable
                                        asSchemeItem = 5
                                    End If
                                    asBillingFreequantity = Format(Val(asBillingFreequantity), "########0.00##")
                                    asBillingFreequantity = Val(asBillingFreequantity)
                                    asQunatitySchemeItem = 0

                                Else
                                    ' With negative billing, the whole remaining order quantity is
                                    ' billed from this row. When other batches exist, the row's
                                    ' own quantity is billed instead.
                                    If asBatchNowiseData = True Then
                                        asBillingFreequantity = Format(Val(asBillingQuantity), "########0.00##")
                                    Else
                                        asBillingFreequantity = Format(Val(asQty), "########0.00##")
                                    End If
                                    asBillingFreequantity = Val(asBillingFreequantity)
                                    asQunatitySchemeItem = 0
                                    asSchemeItem = 5
                                End If

                                asAvailableFree = Val(asAvailableFree) + Val(asBillingFreequantity)
                                ' AutoSchemeSaleFrom 2 asks for the party and product scheme on
                                ' the quantity being billed. Any other value uses the Scheme text
                                ' stored on the stock row.
                                If Val(asAutoSchemeSaleFrom) = 2 Then
                                    asProductScheme = Sk_PartyProductScheme(asCon, asOrderSno, asProductCode, asBillingFreequantity, Now.Date, 0, 0)
                                Else
                                    asProductScheme = IIf(IsDBNull(asdt1.Rows(asStockIn)("Scheme")) = True, "", asdt1.Rows(asStockIn)("Scheme"))
                                End If

                                If LTrim(RTrim(asProductScheme)) <> "" Then
                                    If asAutoSchemeSaleFrom = 2 Then
                                        ' Here the scheme value counts free units per 100 of
                                        ' billed plus free. For example, scheme 10 on 90 units
                                        ' gives Fix(10 / 100 * 100) = 10 free, and the billed
                                        ' quantity becomes 80.
                                        asQunatitySchemeItem = Val(asProductScheme) / (Val(asBillingFreequantity) + Val(asProductScheme)) * 100
                                        asQunatitySchemeItem = Fix(Val(asQunatitySchemeItem))
                                        asBillingFreequantity = Val(asBillingFreequantity) - Val(asQunatitySchemeItem)
                                    Else
                                        If asProductScheme <> "0" And asProductScheme <> "" Then
                                            ' The scheme text holds a '+'. Without it the
                                            ' scheme has no free part.
                                            arschname = Split(asProductScheme & "+", "+")
                                            ' ars is the number of units paid for and ars2 the
                                            ' number given free per full set; a scheme with no '+'
                                            ' gives ars2 = 0.
                                            ars = Val(arschname(0))
                                            ars2 = Val(arschname(1))
                                            ' The split applies only when the quantity exceeds the
                                            ' paid part of one set. For example, scheme 10+1 on 25
                                            ' gives sets of 11 and Fix(25/11) = 2 sets. That is 20
                                            ' paid and 2 free, with 3 left over added to paid, so
                                            ' 23 are billed and 2 are free.
                                            If Val(asBillingFreequantity) > Val(ars) Then

                                                arsquantity = Val(ars) + Val(ars2)
                                                arsmul = Val(asBillingFreequantity) / Val(arsquantity)
                                                arsmul = Fix(Val(arsmul))
                                                arsq = Val(ars) * Val(arsmul)
                                                arsqty = Val(ars2) * Val(arsmul)

                                                asarsfreequantity = Val(arsq) + Val(arsqty)

                                                arsextraQty = Val(asBillingFreequantity) - Val(asarsfreequantity)  'left over quantity
                                                arsq = Val(arsq) + Val(arsextraQty)
                                                asBillingFreequantity = Val(arsq)
                                                asQunatitySchemeItem = Val(arsqty)
                                            End If

                                        End If
                                    End If
                                End If

                                asBillQty = Val(asBillingFreequantity)
                                asSchemeQty = Val(asQunatitySchemeItem)
                                ' The line's net amount is billed units times sale rate, rounded
                                ' to two decimals. Free units add nothing to it.
                                asNetAmt = Val(asBillingFreequantity) * Val(asBillingSaleRate)
                                asNetAmt = Format(Val(asNetAmt), "########0.00")
                                asSaleamt = asSaleamt + asNetAmt

                                asAmtalldiscount1 = Format(Val(asNetAmt), "########0.00")
                                ' The discount amount is a percentage of net. For example, 230.00
                                ' at 5% gives 11.50.
                                asAmtdiscount = Val(asNetAmt) * Val(asDisc) / 100
                                asAmtdiscount = Format(Val(asAmtdiscount), "########0.00")

                                asDiscratestr = Format(Val(asDisc), "########0.00")
                                asAmtdiscount = Format(Val(asAmtdiscount), "########0.00")
                                asAmtdiscountstr = Format(Val(asAmtdiscount), "########0.00")

                                asTaxPerValue = asTaxper
                                If asMultiDiscount = 1 Then
                                    asprdtdisc = asDiscFormula
                                Else
                                    asprdtdisc = " "
                                End If

                                ' TaxCal gets the billed and free quantities, the rate, the MRP,
                                ' the discount and the tax percent, and its result is rounded to
                                ' two decimals before it is stored and totalled.
                                asProductTax = TaxCal(asBillingSaleRate, asBillingORMRP, asBillingFreequantity, asQunatitySchemeItem, asDisc, asTaxper, 0, 0, 0, 0, asCon)
                                asProductTax = Format(Val(asProductTax), "########0.00")
                                asProductTaxStr = Format(Val(asProductTax), "########0.00")

                                ' The scheme text is written to the detail row only when schemes
                                ' come from stock (AutoSchemeSaleFrom 1); otherwise a blank is
                                ' stored.
                                If asAutoSchemeSaleFrom = 1 Then
                                    asprdtschme = asProductScheme
                                Else
                                    asprdtschme = " "
                                End If

                                asProductTotal = Format(Val(asTotalAmt), "########0.00")

                                asproquantity = Val(asAmount) * Val(asBillingFreequantity)

                                asproquantity1 = Format(Val(asAmount), "########0.00")

                                asproductfq = Format(Val(asproquantity), "########0.00")
                                asproductfq2 = Format(Val(asproquantity2), "########0.00")

                                asdiscrate1 = 0
                                asdiscountper2 = 0

                                ' The net rate spreads net plus tax minus discount over billed
                                ' plus free units. For example, (230.00 + 10.93 - 11.50) / (23 +
                                ' 2) = 9.1772, stored as 9.18.
                                asdiscrate1 = (Val(asNetAmt) + Val(asProductTaxStr) - (Val(asAmtdiscountstr) + Val(asproductfq) + Val(asproductfq2))) / (Val(asBillQty) + Val(asSchemeQty))

                                asdiscountper1 = Format(Val(asdiscrate1), "########0.00")

                                asdiscountper2 = Val(asNetAmt) + Val(asProductTaxStr) - (Val(asAmtdiscountstr) + Val(asproductfq) + Val(asproductfq2))
                                asdiscountper2str = Format(Val(asdiscountper2), "########0.00")
                                ' astempsrno numbers the detail rows written for this order line
                                ' and is stored as productpos. It starts again for the next order
                                ' line.
                                astempsrno = astempsrno + 1
                                ' astot, ast1 and ast2 add up net, tax and discount across every
                                ' line of the invoice, and feed the header and the rounded total.
                                astot = astot + Val(asNetAmt)
                                ast1 = ast1 + Val(asProductTax)
                                ast2 = ast2 + Val(asAmtdiscount)

                                'CHECK FROM ORDERINDETAIL - IF ANY DISCOUNT PRESERVED FROM ORDER TABLE
                                asStr = "Select discount1,discount2,discount3,discount4,discount1Amt,Discount2Amt,Discount3Amt,Discount4Amt from OrderIndetail WHERE sno = " & asDtSerachCrit.Rows(rr)("sno") & " and pno1=" & asBillingProductCode & " and autoinc=" & asDtSerachCrit.Rows(rr)("autoinc")
                                Dim asDtWebSearch As DataTable
                                asDtWebSearch = asFillDataTable(asStr, asCon)

                                Dim ad1 As Double = 0
                                Dim ad2 As Double = 0
                                Dim ad3 As Double = 0
                                Dim ad4 As Double = 0
                                Dim adamt1 As Double = 0
                                Dim adamt2 As Double = 0
                                Dim adamt3 As Double = 0
                                Dim adamt4 As Double = 0

                                If asDtWebSearch IsNot Nothing Then
                                    If asDtWebSearch.Rows.Count > 0 Then
                                        ad1 = asDtWebSearch.Rows(0)("discount1")
                                        ad2 = asDtWebSearch.Rows(0)("discount2")
                                        ad3 = asDtWebSearch.Rows(0)("discount3")
                                        ad4 = asDtWebSearch.Rows(0)("discount4")
                                        adamt1 = asDtWebSearch.Rows(0)("discount1Amt")
                                        adamt2 = asDtWebSearch.Rows(0)("Discount2Amt")
                                        adamt3 = asDtWebSearch.Rows(0)("Discount3Amt")
                                        adamt4 = asDtWebSearch.Rows(0)("Discount4Amt")
                                    End If
                                End If

                                ' Each stock row billed gives one sale detail row under the
                                ' generated invoice number. Quantity is the billed units and
                                ' freequantity the scheme units.
                                asStr = "insert into " & asProductTable & " (invno,pno1,batchno,quantity,freequantity,taxper,tax,rate,mrp,amount,netrate,NETAMOUNT,scheme,type,excise, discountrs,rscalamt,rscalamtdis,productpos,orderno,discount,discountper, DISCOUNT1, discount2,discount3,discount4,discount1Amt,Discount2Amt,Discount3Amt,Discount4Amt) values(" &
                                      "'" & asInvnovalue & "'," & asBillingProductCode & ",'" & Replace(asBillingBatchno, "'", "''") & "'," & asBillQty & "," & asSchemeQty & ",'" & asTaxPerValue & "'," &
                                      "" & asProductTaxStr & "," & asBillingSaleRate & "," & asBillingORMRP & "," & asNetAmt & "," & asdiscountper1 & "," & asdiscountper2str & ",'" & Replace(asprdtschme, "'", "''") & "'," &
                                      "'" & "SALE" & "'," & asProductTotal & "," & asproquantity1 & "," & asproductfq & "," & asproquantity1 & "," & astempsrno & "," & asDtSerachCrit.Rows(rr)("sno") & "," & asAmtdiscountstr & "," & asDiscratestr & "," & ad1 & "," & ad2 & "," & ad3 & "," & ad4 & "," & adamt1 & "," & adamt2 & "," & adamt3 & "," & adamt4 & "  )"

                                asRunInsertUpdateQuery(asStr, asCon)

                                astotproduct = astotproduct + 1

                                ' Stock of the billed batch falls by billed plus free units, e.g.
                                ' 23 + 2 = 25.
                                asStr = "UPDATE STOCK SET QUANTITY=QUANTITY- " & asBillQty + asSchemeQty & " WHERE BATCHNO='" & Replace(asBillingBatchno, "'", "''") & "' AND PNO1=" & asBillingProductCode
                                asRunInsertUpdateQuery(asStr, asCon)

                                'UPDATE RELEASEQTY IN ORDERINDETAIL
                                asStr = "update orderindetail set releaseqty=releaseqty+" & (asBillQty + asSchemeQty).ToString & " where sno=" & asDtSerachCrit.Rows(rr)("sno") & " and pno1=" & asBillingProductCode & " and autoinc=" & asDtSerachCrit.Rows(rr)("autoinc")
                                asRunInsertUpdateQuery(asStr, asCon)

                                ' The running total is net plus tax minus discount, rounded to a
                                ' whole amount with halves going up. For example, 123.40 gives
                                ' 123.00 and 123.60 gives 124.00. aschangeamt keeps the
                                ' difference, here -0.40. It is recomputed after each line, so the
                                ' values left at the end cover the whole invoice.
                                as3 = astot + ast1 - ast2
                                asround = Format(as3, "#######0.00")
                                asroundonly = Fix(Val(Format(as3, "#######0.00")))
                                asroundonly = asroundonly + 0.5
                                If Val(asroundonly) > as3 Then
                                    asroundonly = asroundonly - 0.5
                                Else
                                    asroundonly = asroundonly + 0.5
                                End If
                                as3 = Val(asroundonly)
                                aschangeamt = Val(asroundonly) - Val(asround)
                                aschangeamt = Val(Format(aschangeamt, "########0.00"))
                                asConverted = asConverted + 1

                            Else
                                asrowcountblank = asrowcountblank + 1
                            End If

                        End If
                    Next
                End If
            Next

            If asrowcountblank > 0 Then
                asStr = "update orderin set WebToSale=true where sno=" & asDtOrderInFrom.Rows(asInvno)("sno")
            End If
            Dim asMONEYVALUE As Double = 0
            ' The header, accounts and counter are written only if at least one detail row was
            ' inserted. Otherwise the number is rejected and the order stays pending.
            If asConverted > 0 Then
                ' With tag 1 the invoice is settled at once. A money voucher credits the party and
                ' debits party code 1 with the rounded total, which then also becomes the
                ' invoice's paid amount.
                If tag = 1 Then
                    Dim asStrMno As String = ""
                    Dim astotmno As Long = 0
                    ' The next voucher number is the highest numeric mno plus one, or 1 when the
                    ' money table is empty.
                    astotmno = as_GetValue("SELECT COUNT(*) AS TOT FROM [MONEY]", asCon)
                    If astotmno > 0 Then
                        asStrMno = as_GetValue("select max(val(mno))+1 as tot from [money]", asCon)
                    End If

                    If Val(asStrMno) = 0 Then
                        asStrMno = "1"
                    End If

                    Dim asPartyCredit As Double = 0
                    Dim asCashDebit As Double = 0
                    Dim asTotalCeditAfteramountinsert As Double = 0
                    Dim asTotalDebitAfteramountinsert As Double = 0

                    asStr = "Select debit from party where pcode=1"
                    asCashDebit = as_GetValue(asStr, asCon)

                    asStr = "Select credit from party where pcode=" & asOrderSno
                    asPartyCredit = as_GetValue(asStr, asCon)

                    asTotalCeditAfteramountinsert = asPartyCredit
                    asTotalDebitAfteramountinsert = asCashDebit

                    asStr = "Update party set credit=" & asTotalCeditAfteramountinsert.ToString & " where pcode=" & asOrderSno
                    asRunInsertUpdateQuery(asStr, asCon)

                    asStr = "Update party set debit=" & asTotalDebitAfteramountinsert.ToString & " where pcode=1"
                    asRunInsertUpdateQuery(asStr, asCon)

                    ' Both moneydetail rows share the voucher number. The Cr row for the ordering
                    ' party records the full total as adjusted and paid, and the Dr row goes to
                    ' party code 1 for the same amount.
                    asStr = "insert into moneydetail(mno,acctype,pcode,cramount,mdate,padjustment,paid)values('" & asStrMno & "','Cr'," & asOrderSno & "," & as3 & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#," & as3 & "," & as3 & ")"
                    asRunInsertUpdateQuery(asStr, asCon)

                    asStr = ""
                    asStr = "Update party set credit=credit+" & as3 & " where pcode=" & asOrderSno
                    asRunInsertUpdateQuery(asStr, asCon)

                    asStr = ""
                    asStr = "insert into moneydetail(mno,acctype,pcode,dramount,mdate)values('" & asStrMno & "','Dr',1," & as3 & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(asStr, asCon)

                    asStr = ""
                    asStr = "Update party set debit=debit+" & as3 & " where pcode=1"
                    asRunInsertUpdateQuery(asStr, asCon)

                    asStr = ""
                    Dim asMessate As String = ""
                    asMessate = as_GetValue("Select iif(moneyremarks is null,'',moneyremarks) as moneyremarks from [message]", asCon)
                    asMessate = Replace(asMessate, "'", "''")

                    Dim asCSNo As Long = 0
                    ' The money header is dated with the invoice date, uses the message table's
                    ' remarks as narration, and reuses the voucher number as csno.
                    asStr = "Insert into [money](mno, numberd,mop,mdate,noofitem,narration,SalesPersonNo,fromwhere,csno) values('" & asStrMno & "',0,'C',#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,2,'" & asMessate & "',0,1," & asStrMno & ")"
                    asRunInsertUpdateQuery(asStr, asCon)

                    asStr = ""
                    ' adjustvalue links the voucher number to the invoice number for the same
                    ' rounded amount.
                    asStr = "Insert into adjustvalue (orderby,type,fromno,tono,amount,totype)values(1,15,'" & asStrMno & "','" & asInvnovalue & "'," & as3 & ",'Distribution')"
                    asRunInsertUpdateQuery(asStr, asCon)

                    asStr = ""
                    asMONEYVALUE = as3
                End If

                Dim astempstr1 As String = ""
                ' The app order reference is taken from the first pending line, which must exist
                ' because at least one line was converted.
                astempstr1 = IIf(IsDBNull(asDtSerachCrit.Rows(0)("apporderno")) = True, "", asDtSerachCrit.Rows(0)("apporderno"))
                asStr = ""
                asStr = "Select * from party  where pcode=" & asOrderSno.ToString
                Dim asDtParty As New DataTable
                asDtParty = asFillDataTable(asStr, asCon)
                Dim asBstno As String = ""
                Dim agst As Integer = 0
                Dim astatecode As String = ""
                Dim asmobileno As String = ""
                Dim asGstINType As Integer = 1
                Dim Apaddress2 As String = ""
                ' GST type starts at 1. It becomes 0 when the company has no state code, and 2
                ' when the party's state code differs from the company's. It stays 1 if the party
                ' row is missing.
                If asDtParty.Rows.Count > 0 Then
                    asBstno = asDtParty.Rows(0)("bstno").ToString
                    agst = Convert.ToInt16(asDtParty.Rows(0)("gstintype"))
                    astatecode = asDtParty.Rows(0)("statecode").ToString
                    asmobileno = asDtParty.Rows(0)("phone1").ToString
                    Apaddress2 = asDtParty.Rows(0)("address2").ToString.Replace("'", "''")
                    Dim aciProre As String = ""
                    aciProre = as_GetValue("select statecode from company", asCon)
                    If aciProre = "" Then
                        asGstINType = 0
                    Else

                        If astatecode <> aciProre Then
                            asGstINType = 2

                        End If
                    End If

                End If

                Dim asDefaultsalespersonno As String = "0"
                If asDtOrderInFrom.Rows.Count > 0 Then
                    If IsDBNull(asDtOrderInFrom.Rows(0)("salespersonno")) = False Then
                        asDefaultsalespersonno = asDtOrderInFrom.Rows(0)("salespersonno").ToString
                    End If
                End If
                ' The header stores the rounded total as GROSS and the unrounded net as TOTAL.
                ' Summed tax and discount go in the product-wise columns and the rounding change
                ' in ROUNDEDOFF. PAID is 0 unless a receipt was posted above.
                asStr = "INSERT INTO " & asTable & " (INVNO,SERIESNAME,CSNO,INVDATE,INVTIME,PCODE,GROSS, NOITEM,PAID,TOTAL,REMARKS,INVOICETYPE,PRODWISETAX,PRODWISEDISCOUNT,ADDRESS1, ROUNDEDOFF,SALESPERSONNO,ORDERNO,INVMODE,BILLINGON,Phone1,bstno,GSTINTYPE,statecode,address2,invtype) VALUES('" & asInvnovalue & "','" & asSeriesn & "'," & asInvNoAuto & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,#" & Format(Now, "hh:mm tt") & "#," & asOrderSno & "," & as3 & "," & astotproduct.ToString & "," & asMONEYVALUE & "," & astot & ",'CONVERTED FROM APP ORDER -" & Replace(astempstr1, "'", "''") & "'," & tag & "," & ast1 & "," & ast2 & ",''," & aschangeamt & "," & Val(asDefaultsalespersonno) & " ,'" & Replace(asOrderNo, "'", "''") & "','A','SaleRate','" & Replace(asmobileno, "'", "''") & "','" & Replace(asBstno, "'", "''") & "'," & agst.ToString & ",'" & Replace(astatecode, "'", "''") & "','" & Apaddress2 & "'," & asGstINType.ToString & ")"
                asRunInsertUpdateQuery(asStr, asCon)

                asStr = ""
                ' The invoice number taken at the start of this order is accepted on the same
                ' object that generated it, only after the header and details are written.
                dorlelioEss.JK_AcceptSale(asInvnovalue)
                WriteOrderToSaleUserLog(asInvnovalue, asCon, as3, ast1, ast2)

                ' The XXX row keyed by "SALE" followed by the invoice number is removed, both here
                ' and when the number is rejected.
                asStr = "DELETE * FROM XXX WHERE SNO='" & "SALE" & asInvnovalue & "'"
                asRunInsertUpdateQuery(asStr, asCon)
                asStr = ""

                asBilluty = asBilluty + 1

                'UPDATE INVMAXNO
                Dim asinvmaxdt As New DataTable
                ' asDtOrderInFrom is reused to hold the invmaxno row of this series. The orderin
                ' row it held before is no longer needed at this point.
                asStr = "select * from invmaxno where itype='SALE' and iif(SeriesN is null,'',SeriesN)='" & asSeriesn & "'"

                asDtOrderInFrom = asFillDataTable(asStr, asCon)
                Dim asmaxinvdate As Date
                If asDtOrderInFrom.Rows.Count > 0 Then
                    asmaxinvdate = asDtOrderInFrom.Rows(0)("maxinvdate")
                    ' The counter moves to this invoice only when its stored date is not later
                    ' than the invoice date. A missing row for the series is inserted instead.
                    If asmaxinvdate <= asInvDate = True Then
                        asStr = "Update invmaxno set sno='" & asInvNoAuto & "', MAXINVDATE=#" & Format(asInvDate, "MM\/dd\/yyyy") & "# where seriesn='" & asSeriesn & "' and itype='SALE'"
                        asRunInsertUpdateQuery(asStr, asCon)

                    End If
                Else

                    asStr = "insert into invmaxno (itype,seriesn,sno,maxinvdate)values("

                    asStr = asStr & "'" & "SALE" & "',"
                    asStr = asStr & "'" & asSeriesn & "',"
                    asStr = asStr & "" & asInvNoAuto & ","
                    asStr = asStr & "#" & Format(asInvDate, "MM\/dd\/yyyy") & "#"
                    asStr = asStr & ")"
                    asRunInsertUpdateQuery(asStr, asCon)

                End If

                ' Each accepted invoice number is appended, so several orders give a list such as
                ' "A125, A126".
                If asStrInvNoSave = "" Then
                    asStrInvNoSave = asInvnovalue
                Else
                    asStrInvNoSave = asStrInvNoSave & ", " & asInvnovalue
                End If
            Else
                asStr = "DELETE * FROM XXX WHERE SNO='" & "SALE" & asInvnovalue & "'"
                asRunInsertUpdateQuery(asStr, asCon)
                asStr = ""
                dorlelioEss.JK_RejectSale(asInvnovalue)
            End If
        Next

        ' The caller's connection is closed here. If no order produced an invoice, the result is
        ' an empty string.
        asCon.Close()
        Return asStrInvNoSave
    End Function

End Class

End Namespace

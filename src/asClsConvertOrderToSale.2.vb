Imports System.Data.OleDb
Imports pmsEssGbNet4.dorsaRio

Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale
    ''' <summary>
    ''' Turns the orders stored in orderin for a given date into sale invoices, one invoice per
    ''' party code in the comma-separated asPartyCode. The parameter row is read once and decides
    ''' negative billing, multi discount, scheme source and cash or credit handling for every party.
    ''' For each party the method reserves an invoice number, walks each order header and each
    ''' detail with unreleased quantity, picks a stock row, and writes a saledetail line. It also
    ''' lowers stock, applies the godown step and raises releaseqty for that detail. Running totals
    ''' for all of that party's headers then feed one sale master row, an optional cash receipt and
    ''' the invmaxno series update. It returns the created invoice numbers joined by commas and
    ''' closes asCon before returning.
    ''' </summary>
    Public Function asConvertOrderToSale(asPartyCode As String, asCon As OleDb.OleDbConnection, asDate As Date) As String
        Dim asQueryString As String = ""
        Dim asCmdString As String = ""
        Dim asBNo As String = ""
        Dim asFTable As New DataTable
        Dim asTable As New DataTable
        ' These are declared once for the whole method, so totalamount and asI4 keep their values
        ' from one party to the next instead of restarting at zero.
        Dim asAutoSchemeSaleFrom, asnearexpirydays, asnegativebilling, asmultidiscount, asRATE, asQTY, asSaleFrom, asI4, totalamount, asExciseVal, asRsCalDisVal As Object

        ' Only the first row of parameter is used; an empty table makes Rows(0) throw before any
        ' order is touched.
        asFTable = asFillDataTable("select * from parameter", asCon)
        asAutoSchemeSaleFrom = asFTable.Rows(0).Item("AutoSchemeSaleFrom")
        asnearexpirydays = asFTable.Rows(0).Item("nearexpirydays")
        ' asnegativebilling is 1 or 0 and drives the stock query and the quantity handling, while
        ' some inner branches test the raw column again, so the two always agree.
        If (asFTable.Rows(0).Item("negativebilling") = True) Then
            asnegativebilling = 1
        Else
            asnegativebilling = 0
        End If
        ' asmultidiscount only decides whether the discount text is copied into the detail
        ' remarks; the discount calculation itself tests the raw multidiscount column.
        If Convert.ToInt16(asFTable.Rows(0).Item("multidiscount")) > 0 Then
            asmultidiscount = 1
        Else
            asmultidiscount = 0
        End If
        Dim IsDefaultCashCredit As Integer = 0

        ' The value is 1 for default cash and 2 otherwise. It picks the dis or Dis1 discount,
        ' decides whether a money receipt is posted, and is stored as the invoice type.
        IsDefaultCashCredit = as_GetValue("select iif(defaultcashcredit=true,1,2) as tot from parameter", asCon)

        Dim asInvNo As String = ""
        ' Each code is passed through Val, so an empty or non-numeric entry becomes party 0 and is
        ' still processed.
        Dim PCODE As String() = Split(asPartyCode, ",")
        For asI = 0 To PCODE.Length - 1
            Dim asPC As Long = 0
            asPC = Val(PCODE(asI))
            ' The date is written as an Access literal between # marks; the escaped slashes keep
            ' the separator as "/" whatever the current culture is.
            asQueryString = "select * from orderin where pcode =" & asPC.ToString & " and date=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
            asTable = asFillDataTable(asQueryString, asCon)
            Dim IInvno As Integer = 0

            Dim asInvSeries() As String

            Dim ISeriesName = ""
            Dim ISno = ""
            Dim invno As String = ""
            Dim InvMast As String = ""
            Dim InvDet As String = ""
            InvMast = "sale"
            InvDet = "saledetail"

            ' The result is expected as "invoice::series::serial"; fewer than three parts makes
            ' the indexing below throw. The number is reserved before it is known whether any line
            ' qualifies, which is why both end branches delete the XXX row keyed by it.
            asInvSeries = Split(asSaleInvoice(asCon, InvMast, CStr(asPC), ""), "::")
            invno = asInvSeries(0)
            ISeriesName = asInvSeries(1)
            ISno = asInvSeries(2)
            Dim asCurrDate As New Date
            asCurrDate = Now.Date
            Dim aspartysno As String = ""
            Dim mainpartysno As String = ""
            Dim asI1 As Integer = 0
            ' These totals restart for each party and collect the lines of all that party's
            ' headers, so several orders on the same date end up on one invoice.
            Dim asTotGrossAmt As Double = 0
            Dim asTotTax As Double = 0
            Dim asTotDis As Double = 0
            Dim asNetAmt As Double = 0
            Dim asNegAdj As Double = 0
            Dim asnominalaccno As Integer = 0
            Dim aspaid As Integer = 0
            For asI1 = 0 To asTable.Rows.Count - 1
                ' mainpartysno is never assigned, so every header's sno is appended. For example,
                ' headers 12 and 15 give "12,15", which is later stored as ORDERNO.
                If mainpartysno = "" Or mainpartysno <> asTable.Rows(asI1).Item("sno").ToString Then
                    If aspartysno = "" Then
                        aspartysno = asTable.Rows(asI1).Item("sno")
                    Else
                        aspartysno = aspartysno & "," & asTable.Rows(asI1).Item("sno")
                    End If
                End If
                ' The parameter is reused to hold the current party code as text for the
                ' inclusive-rate call further down.
                asPartyCode = 0
                asPartyCode = asPC
                Dim asOrderInTable As New DataTable
                ' The quantity>releaseqty filter skips fully released lines, so running the
                ' conversion again only picks up what is still pending.
                asQueryString = "Select * from orderindetail where sno=" & asTable.Rows(asI1).Item("sno") & " AND quantity>releaseqty"
                asOrderInTable = asFillDataTable(asQueryString, asCon)
                ' asI2 is zeroed here and again before each detail's stock scan. When the header
                ' is checked it therefore holds the skipped stock rows of the last detail that
                ' found any stock.
                Dim asI2 As Integer = 0
                For asDetRow = 0 To asOrderInTable.Rows.Count - 1
                    Dim asProduct_No1 As String = "0"
                    asProduct_No1 = asOrderInTable.Rows(asDetRow).Item("pno1")
                    asRATE = asOrderInTable.Rows(asDetRow).Item("rate")
                    ' The pending quantity is ordered minus released; for example, ordered 10 with
                    ' 4 already released gives 6.
                    asQTY = asOrderInTable.Rows(asDetRow).Item("QUANTITY") - asOrderInTable.Rows(asDetRow).Item("ReleaseQty")
                    asBNo = asOrderInTable.Rows(asDetRow).Item("batchno").ToString
                    ' Single quotes are doubled so the batch number can sit inside a quoted SQL
                    ' literal.
                    Dim asBNoSql As String = Replace(asBNo, "'", "''")


                    ' asQtyDone holds how much of this detail has been placed across the stock
                    ' rows scanned so far.
                    Dim asQtyDone As Object = 0
                    ' These stay 0 in this method, so the multi discount text reduces to the Dis1
                    ' and dis2 values, and the per-unit rupee discount is 0.
                    Dim as4dis As Object = 0
                    Dim as4dis1 As Object = 0
                    Dim as4dis2 As Object = 0
                    Dim asrsdis As Object = 0
                    Dim asexpdatestring As Object = 0
                    Dim asschemetext As Object = ""
                    Dim as4 As IDictionary
                    ' The returned dictionary is read by the keys dis, Dis1, dis2 and RsDis for
                    ' this order's party and product.
                    as4 = DiscountMasterDistribution_ReturnVal(asCon, asTable.Rows(asI1).Item("pcode"), asOrderInTable.Rows(asDetRow).Item("pno1"))
                    Dim aspcsDiscount, iscash, asdis1, asdis2, asdisperrs As Object
                    Dim asexpirydays As Integer = 0
                    Dim freeqty As Object
                    Dim asq As Object
                    Dim asscheme As Object
                    ' Cash parties get the dis percentage and credit parties get Dis1.
                    If IsDefaultCashCredit = 1 Then
                        aspcsDiscount = as4("dis")
                    Else
                        aspcsDiscount = as4("Dis1")
                    End If
                    iscash = Val(as4("dis"))
                    asdis1 = Val(as4("Dis1"))
                    asdis2 = Val(as4("dis2"))
                    asdisperrs = Val(as4("RsDis"))
                    asexpirydays = 0
                    Dim asdetailremarks As String = ""
                    Dim asRsDisText As String = ""

                    If asFTable.Rows(0).Item("multidiscount") = True Then
                        ' The + operator binds tighter than &, so Dis1 5 and dis2 2 produce the
                        ' text "5+2". MultiDisc's result from that text then replaces the discount
                        ' percentage.
                        asRsDisText = Val(as4dis1) + Val(asdis1) & "+" & Val(as4dis2) + Val(asdis2)
                        asdetailremarks = asRsDisText
                        aspcsDiscount = MultiDisc(asRsDisText)
                    End If

                    Dim asTable3 As New DataTable
                    ' The stock query depends on whether the order names a batch and on the
                    ' negative billing setting. With a batch the query targets that batch; without
                    ' one it takes any unexpired stock of the product, oldest entdate first.
                    If asBNo.Trim <> "" Then
                        If asnegativebilling = 0 Then
                            ' AND binds tighter than OR, so the second half matches any batch of
                            ' the product whose ExpDate is Null, not only the ordered batch.
                            asQueryString = "Select * From Stock Where Pno1 = (" & Val(asProduct_No1) & ") And batchno='" & asBNoSql & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProduct_No1) & ") And ExpDate is Null"
                        Else
                            ' asSaleFrom is a local that is never assigned, so this test is not
                            ' met. Because negative billing is on here, the raw column is True and
                            ' the query chosen is the one that ignores Quantity.
                            If asSaleFrom = 1 Then
                                If asFTable.Rows(0).Item("negativebilling") = False Then
                                    asQueryString = "Select * From Stock Where Pno1 = (" & Val(asProduct_No1) & ") And batchno='" & asBNoSql & "' And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProduct_No1) & ") And Quantity > (0) And ExpDate is Null"
                                Else
                                    asQueryString = "Select * From Stock Where (Pno1 = (" & Val(asProduct_No1) & ") And batchno='" & asBNoSql & "'  And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(asProduct_No1) & ") and batchno='" & asBNoSql & "'  And ExpDate is Null)"
                                End If
                            Else
                                If asFTable.Rows(0).Item("negativebilling") = False Then
                                    asQueryString = "Select * From Stock Where Pno1 = (" & Val(asProduct_No1) & ") And batchno='" & asBNoSql & "' And Quantity >= (" & Val(asQTY) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProduct_No1) & ") And Quantity >= (" & Val(asQTY) & ") And ExpDate Is Null"
                                Else
                                    asQueryString = "Select * From Stock Where (Pno1 = (" & Val(asProduct_No1) & ") And batchno='" & asBNoSql & "' And ExpDate > #" & Format(asCurrDate, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(asProduct_No1) & ") and batchno='" & asBNoSql & "' And ExpDate Is Null)"
                                End If
                            End If
                        End If
                    Else
                        If asnegativebilling = 0 Then
                            ' With no batch given, all unexpired or no-expiry stock of the product
                            ' qualifies, and the rows come earliest entdate first.
                            asQueryString = "Select * From Stock Where Pno1 = (" & Val(asProduct_No1) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProduct_No1) & ") And ExpDate is Null Order BY entdate"
                        Else
                            ' As with the batch case, the unassigned asSaleFrom and the True
                            ' negative billing column lead to the query without any Quantity
                            ' condition.
                            If asSaleFrom = 1 Then
                                If asFTable.Rows(0).Item("negativebilling") = False Then
                                    asQueryString = "Select * From Stock Where Pno1 = (" & Val(asProduct_No1) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProduct_No1) & ") And Quantity > (0) And ExpDate is Null Order BY entdate"
                                Else
                                    asQueryString = "Select * From Stock Where Pno1 = (" & Val(asProduct_No1) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProduct_No1) & ")  And ExpDate is Null Order BY entdate"
                                End If
                            Else
                                If asFTable.Rows(0).Item("negativebilling") = False Then
                                    asQueryString = "Select * From Stock Where Pno1 = (" & Val(asProduct_No1) & ") And Quantity >= (" & Val(asQTY) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProduct_No1) & ") And Quantity >= (" & Val(asQTY) & ") And ExpDate Is Null Order BY entdate"
                                Else
                                    asQueryString = "Select * From Stock Where Pno1 = (" & Val(asProduct_No1) & ") And ExpDate > #" & Format(asCurrDate, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asProduct_No1) & ") And ExpDate Is Null Order BY entdate"
                                End If
                            End If
                        End If
                    End If
                    Dim asQty_To_LessTot As Object
                    Dim asQty_To_Less As Object
                    Dim asRemaining_Qty As Object
                    Dim asVatTax As Object
                    ' The product's saletax is read once per detail and used both as the stored
                    ' tax percent and as the input to the rate and tax routines.
                    asVatTax = CStr(as_GetValue("select saletax from product where pno1=" & asProduct_No1, asCon))
                    asTable3 = asFillDataTable(asQueryString, asCon)
                    Dim asTotalTables As Object = asTable3.Rows.Count
                    ' A detail that finds no stock rows writes nothing and leaves its releaseqty
                    ' unchanged.
                    If asTotalTables > 0 Then
                        asI2 = 0
                        Dim asI3 As Integer = 0
                        For asStockRow = 0 To asTable3.Rows.Count - 1
                            asQty_To_LessTot = asTable3.Rows(asStockRow).Item("Quantity")
                            ' Under negative billing a stock of zero or less becomes its negation
                            ' plus one, for example -3 gives 4 and 0 gives 1, so the row can still
                            ' be billed.
                            If asnegativebilling = 1 Then
                                If Val(asQty_To_LessTot) <= 0 Then
                                    asQty_To_LessTot = Val(asQty_To_LessTot) * -1 + 1
                                End If
                            End If
                            ' Without negative billing a negative stock is flipped the same way,
                            ' and the result is then raised to at least the pending quantity.
                            If asnegativebilling = 0 Then
                                If Val(asQty_To_LessTot) < 0 Then
                                    asQty_To_LessTot = Val(asQty_To_LessTot) * -1 + 1
                                End If
                                If Val(asQty_To_LessTot) < asQTY Then
                                    asQty_To_LessTot = asQTY
                                End If
                            End If

                            If Val(asQty_To_LessTot) = 0 Then
                                If asnegativebilling = 0 Then
                                    asQty_To_LessTot = asQTY
                                End If
                            End If

                            If Val(asQty_To_LessTot) > 0 Then
                                ' A zero order rate falls back to the stock row's Salerate, with a
                                ' null rate read as 0.
                                If asRATE = 0 Then
                                    asRATE = Format(IIf(IsDBNull(asTable3.Rows(asStockRow).Item("Salerate")), 0, asTable3.Rows(asStockRow).Item("Salerate")), "########0.00")
                                End If
                                Dim asPNO As String = ""
                                Dim aspno1 As String = ""
                                Dim amrp As String = ""
                                Dim SaleRate As String = ""
                                Dim AsQty1 As Double = 0
                                Dim AsQty2 As Double = 0
                                Dim asamt As String = "0"
                                Dim asdisper As String = "0"
                                Dim asdisrs As String = "0"
                                Dim AstaxPer As String = ""
                                Dim astax As String = "0"
                                Dim asdetremarks As String = ""
                                Dim asremarks As String = ""
                                Dim asnetrate As String = "0"
                                Dim asnetamtText As String = "0"
                                Dim asexcisev As String = "0"
                                Dim asdiscountrs As String = "0"
                                Dim asrscalamt As String = "0"
                                Dim asrscaldisamt As String = "0"
                                Dim astaxforadjustment As Object
                                Dim asamount As Object
                                Dim aspurchcom As Object
                                Dim cstaxdifference As Object
                                Dim adisrs As Object
                                Dim ascommonpositionDIS As Object
                                Dim ascommonpositionSCH As Object

                                asPNO = Val(asProduct_No1)
                                ' aspno1 receives the stock row's Batchno, and the line, stock and
                                ' godown updates are keyed by it.
                                aspno1 = asTable3.Rows(asStockRow).Item("Batchno")

                                amrp = Format(asTable3.Rows(asStockRow).Item("mrp"), "########0.00")
                                cstaxdifference = Format(asTable3.Rows(asStockRow).Item("mrp"), "########0.00")
                                Dim comajoratecst As String
                                Dim comajoratecstString As String = ""
                                ' A positive result from the inclusive-rate routine replaces the
                                ' rate. The rate is then rounded to the decimalupto setting before
                                ' any amount is computed.
                                comajoratecstString = SaleRateInclusiveRateSale(asVatTax, asRATE, asPNO, aspno1, asPartyCode, Val(amrp), asCon, asFTable.Rows(0).Item("decimalupto"))
                                If Val(comajoratecstString) > 0 Then
                                    asRATE = Val(comajoratecstString)
                                End If
                                comajoratecst = as_DecimalUpto24Num(Val(asRATE), asFTable.Rows(0).Item("decimalupto"))
                                SaleRate = comajoratecst

                                ' asQty_To_Less is never below asQTY, and on the first stock row
                                ' the remaining quantity equals asQTY. For example, pending 6
                                ' against stock 2 takes 6 from that row and sets asI4 to 5, so the
                                ' scan ends after that single row.
                                If asnegativebilling = 0 Then
                                    If asTable3.Rows(asStockRow).Item("Quantity") > 0 Then
                                        asQty_To_Less = asTable3.Rows(asStockRow).Item("Quantity")
                                        If Val(asQty_To_Less) < asQTY Then
                                            asQty_To_Less = asQTY
                                        End If
                                    Else
                                        asQty_To_Less = asQTY
                                    End If
                                    asRemaining_Qty = Val(asQTY) - Val(asQtyDone)
                                    If Val(asQty_To_Less) < Val(asRemaining_Qty) Then
                                        asq = asQty_To_Less
                                        asI4 = 0
                                    Else
                                        asq = asRemaining_Qty
                                        asI4 = 5

                                    End If
                                    ' The quantity is kept to at most four decimals by formatting
                                    ' it and reading it back with Val.
                                    asq = Format(Val(asq), "########0.00##")
                                    asq = Val(asq)
                                    freeqty = 0
                                Else
                                    asq = Format(Val(asQTY), "########0.00##")
                                    asq = Val(asq)
                                    freeqty = 0
                                    asI4 = 5
                                End If
                                asQtyDone = Val(asQtyDone) + Val(asq)
                                ' Setting 2 asks Sk_PartyProductScheme for the scheme; any other
                                ' value uses the stock row's Scheme text, with null read as empty.
                                If asAutoSchemeSaleFrom = 2 Then
                                    asscheme = Sk_PartyProductScheme(asCon, asPC, asProduct_No1, asq, Now.Date, 0, 0)
                                Else
                                    asscheme = IIf(IsDBNull(asTable3.Rows(asStockRow).Item("Scheme")), "", asTable3.Rows(asStockRow).Item("Scheme"))
                                End If

                                If LTrim(RTrim(asscheme)) <> "" Then
                                    If (asAutoSchemeSaleFrom = 2) Then
                                        ' The result is treated as a percentage of the total. For
                                        ' example, asq 100 with scheme 10 gives Fix(10/110*100) =
                                        ' 9 free and 91 billed.
                                        freeqty = Val(asscheme) / (Val(asq) + Val(asscheme)) * 100
                                        freeqty = Fix(Val(freeqty))
                                        asq = Val(asq) - Val(freeqty)
                                    Else
                                        If (asscheme <> "0" And asscheme <> "") Then
                                            Dim sparray As Object
                                            Dim schFreeQTY As Object
                                            Dim NormalQTY As Object
                                            ' The appended "+" means sparray(1) always exists,
                                            ' even for a scheme text without a plus. For example,
                                            ' "10+1" gives 10 and 1.
                                            sparray = Split(asscheme & "+", "+")
                                            schFreeQTY = Val(sparray(0))
                                            NormalQTY = Val(sparray(1))
                                            Dim totalqtyscheme As Object
                                            ' Trace with asq 25 and scheme "10+1": purcrate is
                                            ' Fix(25/11) = 2, then 20 and 2, a leftover of 3, so
                                            ' 23 is billed and 2 is free.
                                            If Val(asq) > Val(schFreeQTY) Then
                                                totalqtyscheme = Val(schFreeQTY) + Val(NormalQTY)
                                                Dim purcrate As Object
                                                purcrate = Val(asq) / Val(totalqtyscheme)
                                                purcrate = Fix(Val(purcrate))
                                                Dim totalfreeamount As Object
                                                Dim totalNormalamount As Object
                                                Dim totalamountwithscheme As Object
                                                totalfreeamount = Val(schFreeQTY) * Val(purcrate)
                                                totalNormalamount = Val(NormalQTY) * Val(purcrate)
                                                totalamountwithscheme = Val(totalfreeamount) + Val(totalNormalamount)
                                                Dim totlessschemeper As Object
                                                totlessschemeper = Val(asq) - Val(totalamountwithscheme)
                                                totalfreeamount = Val(totalfreeamount) + Val(totlessschemeper)
                                                asq = Val(totalfreeamount)
                                                freeqty = Val(totalNormalamount)
                                            End If
                                        End If
                                    End If
                                End If
                                ' AsQty1 is the billed quantity and AsQty2 is the free quantity;
                                ' only the billed part is charged at SaleRate.
                                AsQty1 = Val(asq)
                                AsQty2 = Val(freeqty)
                                asamount = Val(asq) * Val(SaleRate)
                                totalamount = totalamount + asamount
                                asamt = Format(Val(asamount), "########0.00")
                                ' The discount is a percentage of the line amount; for example,
                                ' 230.00 at 5 percent gives 11.50.
                                aspurchcom = Val(asamount) * Val(aspcsDiscount) / 100
                                aspurchcom = Format(Val(aspurchcom), "########0.00")

                                asdisper = Format(Val(aspcsDiscount), "########0.00")
                                asdisrs = Format(Val(aspurchcom), "########0.00")
                                AstaxPer = asVatTax
                                ' The multi discount text is kept as the detail remark only when
                                ' the setting is on; otherwise a single space is stored.
                                If asmultidiscount = 1 Then
                                    asdetremarks = asdetailremarks
                                Else
                                    asdetremarks = " "
                                End If
                                astaxforadjustment = TaxCal(SaleRate, amrp, asq, freeqty, aspcsDiscount, asVatTax, 0, 0, 0, 0, asCon)
                                astax = Format(Val(astaxforadjustment), "########0.00")
                                ' The scheme text is kept as the line remark only when schemes
                                ' come from the stock rows.
                                If asAutoSchemeSaleFrom = 1 Then
                                    asremarks = asscheme
                                Else
                                    asremarks = " "
                                End If
                                ' asExciseVal and asRsCalDisVal are not assigned in this method,
                                ' so these fields format to 0.00.
                                asexcisev = Format(Val(asExciseVal), "########0.00")
                                adisrs = Val(asrsdis) * Val(asq)
                                asdiscountrs = Format(Val(asrsdis), "########0.00")
                                asrscalamt = Format(Val(adisrs), "########0.00")
                                asrscaldisamt = Format(Val(asRsCalDisVal), "########0.00")
                                ascommonpositionDIS = 0
                                ascommonpositionSCH = 0
                                ' The net rate spreads the net line value over billed plus free
                                ' quantity; for example, (230 + 12 - 11.50) / 25 = 9.22. With zero
                                ' total quantity the Double division gives a non-finite value
                                ' instead of throwing.
                                ascommonpositionDIS = (Val(asamount) + Val(astax) - (Val(asdisrs) + Val(asrscalamt) + Val(asrscaldisamt))) / (Val(AsQty1) + Val(AsQty2))
                                asnetrate = Format(Val(ascommonpositionDIS), "########0.00")
                                ascommonpositionSCH = Val(asamount) + Val(astax) - (Val(asdisrs) + Val(asrscalamt) + Val(asrscaldisamt))
                                asnetamtText = Format(Val(ascommonpositionSCH), "########0.00")
                                ' asI3 restarts at zero for each order detail, so productpos
                                ' numbers lines within that detail and not across the invoice.
                                asI3 = asI3 + 1
                                asTotGrossAmt = asTotGrossAmt + Val(asamount)
                                asTotTax = asTotTax + Val(astaxforadjustment)
                                asTotDis = asTotDis + Val(aspurchcom)
                                ' Numeric values go in unquoted and text values in quotes. The
                                ' header sno goes into orderno, so each line can be traced back to
                                ' its order.
                                asQueryString = "insert into " & InvDet & " (invno,pno1,batchno,quantity,freequantity,taxper,tax,rate,mrp,amount,netrate,NETAMOUNT,scheme,type,excise, discountrs,rscalamt,rscalamtdis,productpos,orderno,discount,discountper) values('" & invno & "'," & asPNO & ",'" & Replace(aspno1, "'", "''") & "'," & AsQty1 & "," & AsQty2 & ",'" & AstaxPer & "'," & astax & "," & SaleRate & "," & amrp & "," & asamount & "," & asnetrate & "," & asnetamtText &
                                        ",'" & asremarks & "','SALE'," & asexcisev & "," & asdiscountrs & "," & asrscalamt & "," & asrscaldisamt & "," & asI3 & "," & asTable.Rows(asI1).Item("sno") & "," & asdisrs & "," & asdisper & ")"

                                asRunInsertUpdateQuery(asQueryString, asCon)


                                ' asnominalaccno counts the detail lines written for this party
                                ' and becomes NOITEM on the invoice.
                                asnominalaccno = asnominalaccno + 1
                                ' The + binds tighter than &, so billed plus free is subtracted as
                                ' one number. The update hits every stock row with that batch and
                                ' product.
                                asQueryString = "UPDATE STOCK SET QUANTITY=QUANTITY- " & AsQty1 + AsQty2 & " WHERE BATCHNO='" & Replace(aspno1, "'", "''") & "' AND PNO1=" & asPNO
                                asRunInsertUpdateQuery(asQueryString, asCon)
                                asApplyGodownForConvertedSale(asCon, asOrderInTable.Rows(asDetRow), invno, asPNO, aspno1, AsQty1 + AsQty2, asI3)

                                ' releaseqty grows by billed plus free. Once it reaches the
                                ' ordered quantity, the detail drops out of the
                                ' quantity>releaseqty filter.
                                asQueryString = "update orderindetail set releaseqty=releaseqty+" & (AsQty1 + AsQty2).ToString & " where sno=" & asTable.Rows(asI1).Item("sno") & " and pno1=" & asPNO
                                asRunInsertUpdateQuery(asQueryString, asCon)

                                ' The net amount is rebuilt from the running totals after every
                                ' line and rounded to a whole number. 123.30 gives 123 with an
                                ' adjustment of -0.30, and 123.70 gives 124 with +0.30.
                                asNetAmt = asTotGrossAmt + asTotTax - asTotDis
                                Dim asNetAmt2 As Object
                                Dim asNetAmtO As Object
                                asNetAmtO = asNetAmt
                                asNetAmt2 = Fix(asNetAmt)
                                asNetAmt2 = asNetAmt2 + 0.5
                                If Val(asNetAmt2) > asNetAmt Then
                                    asNetAmt2 = asNetAmt2 - 0.5
                                Else
                                    asNetAmt2 = asNetAmt2 + 0.5
                                End If
                                asNetAmt = Val(asNetAmt2)
                                asNegAdj = Val(asNetAmt2) - Val(asNetAmtO)

                                aspaid = aspaid + 1
                                ' asI4 is 5 once the pending quantity is fully placed, which stops
                                ' scanning further stock rows for this detail.
                                If Val(asI4) > 0 Then
                                    Exit For
                                End If
                            Else
                                asI2 = asI2 + 1
                            End If
                        Next
                    End If
                Next
                ' The order header is flagged WebToSale only when this count is positive.
                If (asI2 > 0) Then
                    asQueryString = "update orderin set WebToSale=true where sno=" & asTable.Rows(asI1).Item("sno")
                    asRunInsertUpdateQuery(asQueryString, asCon)
                End If
            Next
            Dim asAdjustment As Double = 0


            ' aspaid counts lines written for the party; with none, no invoice, receipt or series
            ' update is made and only the reserved XXX row is removed.
            If aspaid > 0 Then
                If IsDefaultCashCredit = 1 Then
                    Dim asmnonew As String = ""
                    Dim monoval As Long = 0
                    ' The next receipt number is the highest numeric mno plus one, or 1 when the
                    ' table is empty or the lookup gives 0.
                    monoval = as_GetValue("SELECT COUNT(*) AS TOT FROM [MONEY]", asCon)
                    If monoval > 0 Then
                        asmnonew = as_GetValue("select max(val(mno))+1 as tot from [money]", asCon)
                    End If
                    If Val(asmnonew) = 0 Then asmnonew = "1"
                    Dim asdebit As Double = 0
                    Dim ascredit As Double = 0
                    Dim ascredit1 As Double = 0
                    Dim asdebit1 As Double = 0
                    ' These balances are read and written back unchanged before the net amount is
                    ' added below.
                    asQueryString = "Select debit from party where pcode=1"
                    asdebit = as_GetValue(asQueryString, asCon)
                    asQueryString = "Select credit from party where pcode=" & asPC
                    ascredit = as_GetValue(asQueryString, asCon)

                    ascredit1 = ascredit
                    asdebit1 = asdebit

                    asQueryString = "Update party set credit=" & ascredit1.ToString & " where pcode=" & asPC
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = "Update party set debit=" & asdebit1.ToString & " where pcode=1"
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    ' The party gets a credit row whose padjustment and paid equal the net amount;
                    ' its credit balance is then raised by the same amount.
                    asQueryString = "insert into moneydetail(mno,acctype,pcode,cramount,mdate,padjustment,paid)values('" & asmnonew & "','Cr'," & asPC & "," & asNetAmt & ",#" & Format(Now.Date, "MM\/dd\/yyyy") & "#," & asNetAmt & "," & asNetAmt & ")"
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = ""
                    asQueryString = "Update party set credit=credit+" & asNetAmt & " where pcode=" & asPC
                    asRunInsertUpdateQuery(asQueryString, asCon)


                    asQueryString = ""
                    ' A matching debit row of the same amount is posted to party 1, and party 1's
                    ' debit balance is raised to match.
                    asQueryString = "insert into moneydetail(mno,acctype,pcode,dramount,mdate)values('" & asmnonew & "','Dr',1," & asNetAmt & ",#" & Format(Now.Date, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = ""
                    asQueryString = "Update party set debit=debit+" & asNetAmt & " where pcode=1"
                    asRunInsertUpdateQuery(asQueryString, asCon)

                    asQueryString = ""
                    Dim asmoneyrem As String = ""
                    asmoneyrem = as_GetValue("Select iif(moneyremarks is null,'',moneyremarks) as moneyremarks from [message]", asCon)

                    Dim monosno As Long = 0

                    ' The receipt header is dated today with mode 'C' and two items, matching the
                    ' two moneydetail rows. Its narration comes from the message table, and csno
                    ' repeats the receipt number.
                    asQueryString = "Insert into [money](mno, numberd,mop,mdate,noofitem,narration,SalesPersonNo,fromwhere,csno) values('" & asmnonew & "',0,'C',#" & Format(Now.Date, "MM\/dd\/yyyy") & "#,2,'" & Replace(asmoneyrem, "'", "''") & "',0,1," & asmnonew & ")"

                    asRunInsertUpdateQuery(asQueryString, asCon)
                    asQueryString = ""
                    ' The adjustment row ties the receipt number to the invoice number for the
                    ' full net amount, and PAID on the invoice is set to that amount. Credit
                    ' parties keep PAID at 0.
                    asQueryString = "Insert into adjustvalue (orderby,type,fromno,tono,amount,totype)values(1,15,'" & asmnonew & "','" & invno & "'," & asNetAmt & ",'Distribution')"
                    asRunInsertUpdateQuery(asQueryString, asCon)
                    asQueryString = ""
                    asAdjustment = asNetAmt
                End If


                Dim asinvno1 = ""
                ' The first header's app order number goes into the invoice remark; null becomes
                ' empty text.
                asinvno1 = IIf(IsDBNull(asTable.Rows(0).Item("apporderno")), "", asTable.Rows(0).Item("apporderno"))
                asQueryString = ""
                ' The values follow the column list in order: GROSS gets the rounded net, TOTAL
                ' the gross, INVOICETYPE the cash or credit flag, PRODWISETAX the tax and
                ' PRODWISEDISCOUNT the discount. The invoice is dated asDate, while the receipt
                ' entries above use today.
                asQueryString = "INSERT INTO " & InvMast & " (INVNO,SERIESNAME,CSNO,INVDATE,INVTIME,PCODE,GROSS, NOITEM,PAID,TOTAL,REMARKS,INVOICETYPE,PRODWISETAX,PRODWISEDISCOUNT,ADDRESS1, ROUNDEDOFF,SALESPERSONNO,ORDERNO)VALUES('" & invno & "','" & ISeriesName &
                "'," & ISno & ",#" & Format(asDate, "MM\/dd\/yyyy") & "#,#" & Format(Now, "hh:mm tt") & "#," & asPC & "," & asNetAmt & "," & asnominalaccno.ToString & "," & asAdjustment & "," & asTotGrossAmt & ",'CONVERTED FROM APP ORDER -" & Replace(asinvno1, "'", "''") & "'," & IsDefaultCashCredit & "," & asTotTax & "," & asTotDis & ",''," & asNegAdj & ",0,'" & aspartysno & "')"
                asRunInsertUpdateQuery(asQueryString, asCon)
                asQueryString = ""
                WriteOrderToSaleUserLog(invno, asCon, asNetAmt, asTotTax, asTotDis)
                ' The XXX row keyed by "SALE" plus the invoice number is deleted whether or not an
                ' invoice is saved, matching the empty branch below.
                asQueryString = "DELETE * FROM XXX WHERE SNO='SALE" & invno & "'"
                asRunInsertUpdateQuery(asQueryString, asCon)
                asQueryString = ""
                IInvno = IInvno + 1
                Dim asTable5 As New DataTable
                asQueryString = "select * from invmaxno where itype='SALE' and iif(SeriesN is null,'',SeriesN)='" & ISeriesName & "'"
                ' asTable now holds the invmaxno rows, so the order headers are no longer
                ' available after this point.
                asTable = asFillDataTable(asQueryString, asCon)

                Dim MAXINVDATE As Date
                If asTable.Rows.Count > 0 Then
                    MAXINVDATE = asTable.Rows(0).Item("maxinvdate")
                    ' The series row moves forward only when its stored date is not later than
                    ' asDate, so converting for an earlier date leaves the series row as it was.
                    If MAXINVDATE <= asDate Then
                        asQueryString = "Update invmaxno set sno='" & ISno & "', MAXINVDATE=#" & Format(asDate, "MM\/dd\/yyyy") & "# where seriesn='" & ISeriesName & "' and itype='SALE'"
                        asRunInsertUpdateQuery(asQueryString, asCon)
                    End If
                Else
                    ' A series with no row yet gets one starting at this invoice's serial and
                    ' date.
                    asQueryString = "insert into invmaxno (itype,seriesn,sno,maxinvdate)values('SALE','" & ISeriesName & "'," & ISno & ",#" & Format(asDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(asQueryString, asCon)
                End If
                ' Invoice numbers are joined in party order; a party with no lines adds nothing.
                If asInvNo = "" Then
                    asInvNo = invno
                Else
                    asInvNo = asInvNo & "," & invno
                End If

            Else
                asQueryString = "DELETE * FROM XXX WHERE SNO='SALE" & invno & "'"
                asRunInsertUpdateQuery(asQueryString, asCon)
                asQueryString = ""
            End If
        Next
        ' The caller's connection is closed here, so it must be reopened before it is used again.
        ' An empty string is returned when no invoice was created.
        asCon.Close()
        Return asInvNo

    End Function

End Class
End Namespace

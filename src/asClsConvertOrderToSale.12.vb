' Converts pending order lines into sale invoices, creating one invoice for each distinct party
' and vehicle pair among the given orders on the given order date. For each pair it reads the
' unreleased order lines, picks a stock batch, splits quantity into paid and free units by scheme,
' writes saledetail rows, reduces stock, updates godown stock and releaseqty, and keeps running
' invoice totals. When at least one row was billed, it writes the sale header, writes receipt
' entries if so configured, accepts the reserved number through Main and updates invmaxno;
' otherwise it rejects the reserved number. It returns the created invoice numbers joined by ", ".
Imports pmsEssGbNet4

Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale

    ''' <summary>
    ''' asPartyCode arrives as a comma-separated list of orderin sno values, not party codes; it is
    ''' later overwritten with each party code. CatType -1 bills all lines, 1 bills product
    ''' categories null, 0 or 1, and 2 bills categories 2 or 3. asCon2 is used here only for
    ''' generating invoice numbers. The result is an empty string when nothing was billed.
    ''' </summary>
    Function asConvertOrderToSale_New_VehicleWise_280218(ByVal asPartyCode As String, ByVal asCon As OleDb.OleDbConnection, ByVal asDate As Date, ByVal asInvDate As Date, ByVal seriesName As String, ByVal CatType As Integer, ByVal asCon2 As OleDb.OleDbConnection) As String

        Dim AutoScheme, nearexpirydays, negativebillin, MultiDiscFlag, MabDate As Object
        Dim Rate, Code, Qty, Batchbase, TotDisc, RsDisc, SchemeType, TOtTax, conRate As Object
        Dim Qtyy, VariableQty, Temp1, StopFlag, Disc1, Sce As Object
        Dim TotResc, sctot, Ex, Tot, Result, Gr, vatamount, TMAmt, PTRAmt As Object
        Dim netAmt, DiscRs, Tax, Excise, RsDiscTotal, ExtraDisc, Margin, Margin1, DBTotal1, DBTotal As Object
        Dim Query, Rtype As String
        Dim Strsql As String = ""
        Dim narration As String = ""

        Dim asPartyTable1 As New DataTable
        Dim asSelectParameter_dt As New DataTable
        ' Settings come from the first parameter row; Rows(0) throws if the parameter table is
        ' empty.
        asSelectParameter_dt = asFillDataTable("select * from parameter", asCon)
        ' AutoScheme 2 takes the scheme from Sk_PartyProductScheme per party and product; any
        ' other value uses the stock row's Scheme text. Only 1 also stores that text as the
        ' detail's scheme name.
        AutoScheme = asSelectParameter_dt.Rows(0).Item("AutoSchemeSaleFrom")
        nearexpirydays = asSelectParameter_dt.Rows(0).Item("nearexpirydays")
        ' negativebillin is 1 when negative billing is on; it chooses the stock queries and how a
        ' non-positive stock quantity is treated.
        If asSelectParameter_dt.Rows(0).Item("negativebilling") = True Then
            negativebillin = 1
        Else
            negativebillin = 0
        End If

        ' MultiDiscFlag decides whether DISCOUNT1 and discount1Amt repeat the line's discount or
        ' get 0.
        If Convert.ToInt16(asSelectParameter_dt.Rows(0).Item("multidiscount")) <> 0 Then
            MultiDiscFlag = 1
        Else
            MultiDiscFlag = 0
        End If

        Dim asInvOrderDefaultCashCredit As Integer = 0

        ' 1 when defaultcashcredit is true, else 2. Value 1 selects the "dis" discount column,
        ' creates receipt entries, and is stored as the header's INVOICETYPE.
        asInvOrderDefaultCashCredit = as_GetValue("select iif(defaultcashcredit=true,1,2) as tot from parameter", asCon)

        Dim asInvoiceNo As String = ""

        Dim asPartyCode_Ary() As String

        asPartyCode_Ary = Split(asPartyCode, ",")
        Dim asMain As New pmsEssGbNet4.Main
        Dim i1 As Integer
        Dim asPartyTable As New DataTable

        Dim asSnoList As String = ""
        ' Each piece goes through Val so the IN list holds only numbers; for example "12, 15,x"
        ' becomes "12,15,0".
        For Each asSno As String In asPartyCode_Ary
            If asSnoList <> "" Then asSnoList = asSnoList & ","
            asSnoList = asSnoList & CStr(Val(asSno))
        Next

        ' Distinct pcode and vehicleno pairs drive the outer loop, so a party with two vehicles
        ' gets two invoices. Dates use #MM/dd/yyyy# with escaped slashes so the culture's date
        ' separator does not leak into the Access literal.
        Strsql = "Select distinct orderin.pcode, orderindetail.vehicleno from " & _
                 "orderin inner join orderindetail on orderin.sno=orderindetail.sno " & _
                 "where orderin.date =#" & Format(asDate, "MM\/dd\/yyyy") & "#  and orderin.sno in (" & asSnoList & ") "

        asPartyTable = asFillDataTable(Strsql, asCon)
        For i1 = 0 To asPartyTable.Rows.Count - 1

            Dim allPartyCode As Long = 0
            Dim partyCode As String = ""

            ' partyCode is spliced into SQL text, while allPartyCode is the numeric form used for
            ' discounts, schemes and ledger rows.
            partyCode = asPartyTable.Rows(i1).Item("pcode")
            allPartyCode = asPartyTable.Rows(i1).Item("pcode")

            ' Holds all of the party's orders on that date, whatever the vehicle. Its first row
            ' later supplies the salesperson.
            Strsql = "select * from orderin where pcode =" & partyCode & " and date=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
            asPartyTable1 = asFillDataTable(Strsql, asCon)

            Dim invSeries As String = ""
            Dim invNo As String = ""
            Dim asinv_no As String = ""
            Query = "sale"
            Rtype = "saledetail"
            Dim Manulinvoiceno As Long = 0

            ' Reserves the next invoice number for the series; the string returned includes the
            ' series prefix.
            asinv_no = asMain.pmsGenerateInvoiceNoString(asCon.ConnectionString, asCon2.ConnectionString, seriesName, CStr(asInvDate), "123456")
            ' Removing the series name leaves the numeric part, converted implicitly to Long;
            ' series "A" with "A105" gives 105. A non-numeric remainder makes the conversion
            ' throw.
            Manulinvoiceno = Replace(asinv_no, seriesName, "")
            invSeries = Replace(seriesName, "'", "''")
            Dim asinvNoSql As String = Replace(asinv_no, "'", "''")
            invNo = Manulinvoiceno.ToString

            ' MabDate is today's date, used as the expiry cutoff in two of the negative-billing
            ' stock queries.
            MabDate = Now.Date
            Dim c1 As Integer = 0
            ' These totals and counters restart for every party and vehicle invoice. selCount
            ' counts billed rows and decides between writing the header and rejecting the number.
            Dim vInvTotal As Double = 0
            Dim vInvTax As Double = 0
            Dim TotDiscount As Double = 0
            Dim TOtAmt As Double = 0
            Dim roundOff As Double = 0
            Dim ItemCount As Integer = 0
            Dim selCount As Integer = 0

            ' asPartyCode now holds the party code, which SaleRateInclusiveRateSale receives
            ' below.
            asPartyCode = 0
            asPartyCode = allPartyCode

            Dim asProdTable As New DataTable
            ' Every branch keeps only lines where quantity exceeds releaseqty, so fully released
            ' lines are not billed again. In branch 2, lines without a product row drop out,
            ' because a null gstProdCategory fails the IN test.
            If CatType = -1 Then
                Strsql = "Select orderindetail.* from orderin inner join orderindetail on orderin.sno=orderindetail.sno  where orderin.pcode=" & partyCode & " AND orderindetail.vehicleno=" & asPartyTable.Rows(i1).Item("vehicleno") & " and quantity>releaseqty   and orderin.[date]=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
            ElseIf CatType = 1 Then
                Strsql = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno) " & _
                " left join product on orderindetail.pno1=product.pno1) " & _
                " where orderin.pcode=" & partyCode & " and orderindetail.vehicleno=" & asPartyTable.Rows(i1).Item("vehicleno") & " AND orderindetail.quantity>orderindetail.releaseqty and " & _
                " iif(Product.gstProdCategory is null,0,Product.gstProdCategory) in (1,0)  and orderin.[date]=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
            ElseIf CatType = 2 Then
                Strsql = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno) " & _
                " left join product on orderindetail.pno1=product.pno1) " & _
                " where orderin.pcode=" & partyCode & " and orderindetail.vehicleno=" & asPartyTable.Rows(i1).Item("vehicleno") & " AND orderindetail.quantity>orderindetail.releaseqty and Product.gstProdCategory in (2,3)   and orderin.[date]=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
            End If

            ' gstprodcategory=0 for goods
            ' gstprodcategory=1 for esentialgoods-->0% gst, But GST will show in sale invoice
            ' gstprodcategory=2 for service
            ' gstprodcategory=3 for goods with unknown gst rate
            ' gstprodcategory=4 for goods with unknown hsn
            asProdTable = asFillDataTable(Strsql, asCon)
            ' x6 counts stock rows skipped because their working quantity was not positive.
            Dim x6 As Integer = 0
            Dim asRS As Double

            ' Each pass bills one order line against one or more stock rows.
            For j = 0 To asProdTable.Rows.Count - 1
                Dim Parray As String = "0"
                Parray = asProdTable.Rows(j).Item("pno1")
                Rate = asProdTable.Rows(j).Item("rate")
                ' Code is the quantity still to bill; for 10 ordered and 4 released it is 6.
                Code = asProdTable.Rows(j).Item("QUANTITY") - asProdTable.Rows(j).Item("ReleaseQty")
                ' The order line's batch number. When it is blank, any batch of the product may be
                ' used, earliest entdate first.
                narration = asProdTable.Rows(j).Item("batchno").ToString
                Dim narrationSql As String = Replace(narration, "'", "''")

                Qty = 0
                Batchbase = 0
                TotDisc = 0
                RsDisc = 0
                Dim Disc, DisVal, Dis1, dis2, disRN As Object
                Dim DiscValue As String = ""

                ' A zero discountper on the order line means the discount comes from the discount
                ' master for this party and product: "dis" when the default is 1, "Dis1"
                ' otherwise.
                If asProdTable.Rows(j).Item("discountper") = 0 Then
                    Dim obj As IDictionary = DiscountMasterDistribution_ReturnVal(asCon, allPartyCode, asProdTable.Rows(j).Item("pno1"))
                    If asInvOrderDefaultCashCredit = 1 Then
                        Disc = obj.Item("dis")
                    Else
                        Disc = obj.Item("Dis1")
                    End If

                    DisVal = Val(obj.Item("dis")) 'dis/sch
                    Dis1 = Val(obj.Item("Dis1")) 'dis1/sch
                    dis2 = Val(obj.Item("dis2"))
                    disRN = Val(obj.Item("RsDis"))
                    Dim DiscValueMulti As String = ""
                    If asSelectParameter_dt.Rows(0).Item("multidiscount") = True Then
                        ' Batchbase and TotDisc were just set to 0, so this is Dis1 and dis2
                        ' joined by "+", such as "5+2". MultiDisc turns that string into the
                        ' single percent used as Disc.
                        DiscValueMulti = (Val(Batchbase) + Val(Dis1)) & "+" & (Val(TotDisc) + Val(dis2))
                        DiscValue = DiscValueMulti
                        Disc = MultiDisc(DiscValueMulti)
                    End If
                Else
                    Disc = asProdTable.Rows(j).Item("discountper")
                End If

                Dim asProdSale_dt As New DataTable

                ' AND binds tighter than OR in these filters. Each query therefore returns
                ' unexpired rows of the requested batch, or rows of the product that have no
                ' expiry date. The branches differ only in their quantity condition: none, above
                ' 0, or at least the remaining quantity.
                If narration.Trim <> "" Then
                    If negativebillin = 0 Then
                        Strsql = "Select * From Stock Where Pno1 = (" & Val(Parray) & ") And batchno='" & narrationSql & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(Parray) & ") And ExpDate is Null"
                    Else
                        If SchemeType = 1 Then
                            If asSelectParameter_dt.Rows(0).Item("negativebilling") = False Then
                                Strsql = "Select * From Stock Where Pno1 = (" & Val(Parray) & ") And batchno='" & narrationSql & "' And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(Parray) & ") And Quantity > (0) And ExpDate is Null"
                            Else
                                Strsql = "Select * From Stock Where (Pno1 = (" & Val(Parray) & ") And batchno='" & narrationSql & "'  And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "#) Or " & _
                                         "(Pno1 = (" & Val(Parray) & ") and batchno='" & narrationSql & "'  And ExpDate is Null)"
                            End If
                        Else
                            If asSelectParameter_dt.Rows(0).Item("negativebilling") = False Then
                                Strsql = "Select * From Stock Where Pno1 = (" & Val(Parray) & ") And batchno='" & narrationSql & "' And Quantity >= (" & Val(Code) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(Parray) & ") And Quantity >= (" & Val(Code) & ") And ExpDate Is Null"
                            Else
                                Strsql = "Select * From Stock Where (Pno1 = (" & Val(Parray) & ") And batchno='" & narrationSql & "' And ExpDate > #" & Format(MabDate, "MM\/dd\/yyyy") & "#) Or " & _
                                         "(Pno1 = (" & Val(Parray) & ") and batchno='" & narrationSql & "' And ExpDate Is Null)"
                            End If
                        End If
                    End If
                Else
                    If negativebillin = 0 Then
                        ' Without a batch, ordering by entdate makes the loop consume the
                        ' earliest-entered stock first.
                        Strsql = "Select * From Stock Where Pno1 = (" & Val(Parray) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(Parray) & ") And ExpDate is Null Order BY entdate"
                    Else
                        If SchemeType = 1 Then
                            If asSelectParameter_dt.Rows(0).Item("negativebilling") = False Then
                                Strsql = "Select * From Stock Where Pno1 = (" & Val(Parray) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(Parray) & ") And Quantity > (0) And ExpDate is Null Order BY entdate"
                            Else
                                Strsql = "Select * From Stock Where Pno1 = (" & Val(Parray) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or " & _
                                         "Pno1 = (" & Val(Parray) & ")  And ExpDate is Null Order BY entdate"
                            End If
                        Else
                            If asSelectParameter_dt.Rows(0).Item("negativebilling") = False Then
                                Strsql = "Select * From Stock Where Pno1 = (" & Val(Parray) & ") And Quantity >= (" & Val(Code) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(Parray) & ") And Quantity >= (" & Val(Code) & ") And ExpDate Is Null Order BY entdate"
                            Else
                                Strsql = "Select * From Stock Where Pno1 = (" & Val(Parray) & ") And ExpDate > #" & Format(MabDate, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(Parray) & ") And ExpDate Is Null Order BY entdate"
                            End If
                        End If
                    End If
                End If
                ' The tax percent comes from the order line, not from the stock row.
                TOtTax = asProdTable.Rows(j).Item("taxper")

                asProdSale_dt = asFillDataTable(Strsql, asCon)
                Dim ChkProduct As Object = asProdSale_dt.Rows.Count
                ' If any returned row matches the order's batch, the loop below skips the other
                ' rows. If none match, every returned row is a candidate.
                Dim myarr() As DataRow = asProdSale_dt.Select("batchno='" & narrationSql & "'")

                If ChkProduct > 0 Then
                    x6 = 0
                    Dim ii As Integer = 0

                    For i0 = 0 To asProdSale_dt.Rows.Count - 1
                        If narration <> asProdSale_dt.Rows(i0).Item("batchno") And myarr.Length > 0 Then
                            Continue For
                        End If
                        ' conRate here holds the batch's stock quantity, not a rate; it only
                        ' decides whether the row can be billed.
                        conRate = asProdSale_dt.Rows(i0).Item("Quantity")

                        ' With negative billing, a non-positive stock becomes its magnitude plus
                        ' 1, so -3 gives 4 and 0 gives 1, and the row remains billable.
                        If negativebillin = 1 Then
                            If Val(conRate) <= 0 Then
                                conRate = Val(conRate) * (-1) + 1
                            End If
                        End If
                        ' Without negative billing, negative stock is also made positive, and any
                        ' quantity below the remaining order quantity is raised to it; stock 2
                        ' against 6 pending gives 6.
                        If negativebillin = 0 Then
                            If Val(conRate) < 0 Then
                                conRate = (Val(conRate) * (-1)) + 1
                            End If
                            If Val(conRate) < Code Then
                                conRate = Code
                            End If
                        End If

                        If Val(conRate) = 0 Then
                            If negativebillin = 0 Then
                                conRate = Code
                            End If
                        End If

                        ' Rows still at zero or below are counted in x6 and not billed.
                        If Val(conRate) > 0 Then

                            ' An order rate of 0 falls back to the stock sale rate, or 0 when that
                            ' is null, with two decimals.
                            If Rate = 0 Then
                                Rate = Format(IIf(IsDBNull(asProdSale_dt.Rows(i0).Item("Salerate")) = True, 0, asProdSale_dt.Rows(i0).Item("Salerate")), "########0.00")
                            End If

                            Dim ProductNo As String = ""
                            Dim batchno As String = ""
                            Dim MRPvar As String = ""
                            Dim pRate As String = ""
                            Dim TotalQty As Double = 0
                            Dim Topsqty As Double = 0
                            Dim DiscPer As String = "0"
                            Dim DiscAmt As String = "0"
                            Dim taxPercent As String = ""
                            Dim tradeMarginQ As String = "0"
                            Dim SchemeName As String = ""
                            Dim NetRate As String = "0"
                            Dim Netamount As String = "0"
                            Dim ExciseAmt As String = "0"
                            Dim Rsamt As String = "0"
                            Dim RsCalAmt As String = "0"
                            Dim ExtraDiscAmt As String = "0"

                            ProductNo = Val(Parray)
                            batchno = asProdSale_dt.Rows(i0).Item("Batchno")
                            Dim batchnoSql As String = Replace(batchno, "'", "''")
                            MRPvar = Format(asProdSale_dt.Rows(i0).Item("mrp"), "########0.00")

                            Dim rate_str As String
                            Dim rate_sale As String = ""
                            ' Only a positive result from SaleRateInclusiveRateSale replaces the
                            ' rate. The rate is then shaped to the decimalupto setting and kept as
                            ' the string pRate used for amount and tax.
                            rate_sale = SaleRateInclusiveRateSale(TOtTax, Rate, ProductNo, batchno, asPartyCode, Val(MRPvar), asCon, asSelectParameter_dt.Rows(0).Item("decimalupto"))
                            If Val(rate_sale) > 0 Then
                                Rate = Val(rate_sale)
                            End If
                            rate_str = as_DecimalUpto24Num(Val(Rate), asSelectParameter_dt.Rows(0).Item("decimalupto"))
                            pRate = rate_str

                            ' Qtyy is raised to at least Code, and Qty is 0 on the first billed
                            ' batch, so Temp1 becomes the whole remaining quantity. StopFlag 5
                            ' then ends the batch loop after that row.
                            If negativebillin = 0 Then
                                If asProdSale_dt.Rows(i0).Item("Quantity") > 0 Then
                                    Qtyy = asProdSale_dt.Rows(i0).Item("Quantity")
                                    If Val(Qtyy) < Code Then
                                        Qtyy = Code
                                    End If
                                Else
                                    Qtyy = Code
                                End If
                                VariableQty = Val(Code) - Val(Qty)
                                If Val(Qtyy) < Val(VariableQty) Then
                                    Temp1 = Qtyy
                                    StopFlag = 0
                                Else
                                    Temp1 = VariableQty
                                    StopFlag = 5
                                End If
                                ' Formatting and re-reading rounds the quantity to at most four
                                ' decimals, such as 2.12345 to 2.1235.
                                Temp1 = Format(Val(Temp1), "########0.00##")
                                Temp1 = Val(Temp1)
                                Disc1 = 0
                            Else
                                ' With negative billing, the full remaining quantity is billed
                                ' from this row regardless of its stock.
                                Temp1 = Format(Val(Code), "########0.00##")
                                Temp1 = Val(Temp1)
                                Disc1 = 0
                                StopFlag = 5
                            End If

                            ' Qty accumulates paid plus free units billed so far for this order
                            ' line.
                            Qty = Val(Qty) + Val(Temp1)

                            If AutoScheme = 2 Then
                                Sce = Sk_PartyProductScheme(asCon, allPartyCode, Parray, Temp1, Now.Date, 0, 0)
                            Else
                                Sce = IIf(IsDBNull(asProdSale_dt.Rows(i0).Item("Scheme")), "", asProdSale_dt.Rows(i0).Item("Scheme"))
                            End If

                            ' A blank scheme leaves all of Temp1 as paid units and Disc1 at 0.
                            If LTrim(RTrim(Sce)) <> "" Then
                                If AutoScheme = 2 Then
                                    Disc1 = Val(Sce) / (Val(Temp1) + Val(Sce)) * 100
                                    Disc1 = Fix(Val(Disc1))
                                    Temp1 = Val(Temp1) - Val(Disc1)
                                Else
                                    If Sce <> "0" And Sce <> "" Then

                                        ' Sce has the form "paid+free"; without "+" it has no
                                        ' free part.
                                        TotResc = Split(Sce & "+", "+")
                                        sctot = Val(TotResc(0))
                                        Ex = Val(TotResc(1))

                                        ' For scheme "10+2" and Temp1 25: Tot is 12, Result is 2,
                                        ' Gr is 20, free units are 4, and the leftover 1 is added
                                        ' to paid. That leaves 21 paid and 4 free, still 25 in
                                        ' all. When Temp1 does not exceed the paid part, no free
                                        ' units are given.
                                        If Val(Temp1) > Val(sctot) Then

                                            Tot = Val(sctot) + Val(Ex)
                                            Result = Val(Temp1) / Val(Tot)
                                            Result = Fix(Val(Result))
                                            Gr = Val(sctot) * Val(Result)
                                            vatamount = Val(Ex) * Val(Result)
                                            TMAmt = Val(Gr) + Val(vatamount)
                                            PTRAmt = Val(Temp1) - Val(TMAmt)
                                            Gr = Val(Gr) + Val(PTRAmt)

                                            Temp1 = Val(Gr)
                                            Disc1 = Val(vatamount)

                                        End If
                                    End If
                                End If
                            End If

                            ' TotalQty is the paid units and Topsqty the free units. Only paid
                            ' units are charged: 20 at 12.50 gives 250.00, and a 4 percent
                            ' discount gives 10.00.
                            TotalQty = Val(Temp1)
                            Topsqty = Val(Disc1)
                            netAmt = Val(Temp1) * Val(pRate)
                            netAmt = Format(Val(netAmt), "########0.00")
                            DiscRs = Val(netAmt) * Val(Disc) / 100
                            DiscRs = Format(Val(DiscRs), "########0.00")
                            DiscPer = Format(Val(Disc), "########0.00")
                            DiscRs = Format(Val(DiscRs), "########0.00")
                            DiscAmt = Format(Val(DiscRs), "########0.00")
                            taxPercent = TOtTax

                            ' TaxCal returns the tax amount for the row from rate, MRP, paid and
                            ' free units, discount and tax percent. That amount is stored in both
                            ' the tax column and tradeMarginQ.
                            Tax = TaxCal(pRate, MRPvar, Temp1, Disc1, Disc, TOtTax, 0, 0, 0, 0, asCon)
                            Tax = Format(Val(Tax), "########0.00")
                            tradeMarginQ = Format(Val(Tax), "########0.00")
                            If AutoScheme = 1 Then
                                SchemeName = Sce
                            Else
                                SchemeName = " "
                            End If
                            ExciseAmt = Format(Val(Excise), "########0.00")
                            ' RsDisc was reset to 0 for this order line, so the per-unit rupee
                            ' discount and its total are 0 here.
                            RsDiscTotal = Val(RsDisc) * Val(Temp1)
                            Rsamt = Format(Val(RsDisc), "########0.00")
                            RsCalAmt = Format(Val(RsDiscTotal), "########0.00")
                            ExtraDiscAmt = Format(Val(ExtraDisc), "########0.00")

                            Margin = 0
                            Margin1 = 0

                            ' NetRate spreads the net amount over paid plus free units: amount 250
                            ' plus tax 30 less discount 10 gives 270, and 270 over 24 units gives
                            ' 11.25.
                            Margin = (Val(netAmt) + Val(tradeMarginQ) - (Val(DiscAmt) + Val(RsCalAmt) + Val(ExtraDiscAmt))) / (Val(TotalQty) + Val(Topsqty))
                            NetRate = Format(Val(Margin), "########0.00")
                            Margin1 = Val(netAmt) + Val(tradeMarginQ) - (Val(DiscAmt) + Val(RsCalAmt) + Val(ExtraDiscAmt))
                            Netamount = Format(Val(Margin1), "########0.00")
                            ' ii restarts for each order line and is written as productpos and
                            ' passed to the godown update.
                            ii = ii + 1
                            vInvTotal = vInvTotal + Val(netAmt)
                            vInvTax = vInvTax + Val(Tax)
                            TotDiscount = TotDiscount + Val(DiscRs)

                            ' Numeric values are placed into the SQL text unquoted, while text
                            ' values have their single quotes doubled. orderno takes the order's
                            ' sno.
                            Strsql = "insert into " & Rtype & " (invno,pno1,batchno,quantity,freequantity,taxper,tax,rate,mrp,amount,netrate,NETAMOUNT,scheme,type,excise, discountrs,rscalamt,rscalamtdis,productpos,orderno,discount,discountper, DISCOUNT1, discount1Amt) values('" & asinvNoSql & "'," & ProductNo & ",'" & batchnoSql & "'," & TotalQty & "," & Topsqty & ",'" & Replace(taxPercent, "'", "''") & "'," & _
                              tradeMarginQ & "," & pRate & "," & MRPvar & "," & netAmt & "," & NetRate & "," & _
                             Netamount & ",'" & Replace(SchemeName, "'", "''") & "','" & "SALE" & "'," & ExciseAmt & "," & Rsamt & "," & RsCalAmt & "," & Rsamt & "," & ii & "," & _
                             asProdTable.Rows(j).Item("sno") & "," & DiscAmt & "," & DiscPer & "," & _
                             IIf(MultiDiscFlag = 1, DiscPer, 0) & "," & IIf(MultiDiscFlag = 1, DiscAmt, 0) & " )"
                            asRunInsertUpdateQuery(Strsql, asCon)

                            ItemCount = ItemCount + 1
                            ' Stock drops by paid plus free units for every stock row with this
                            ' batch and product.
                            Strsql = "UPDATE STOCK SET QUANTITY=QUANTITY- " & TotalQty + Topsqty & " WHERE BATCHNO='" & batchnoSql & "'" & " AND PNO1=" & ProductNo
                            asRunInsertUpdateQuery(Strsql, asCon)

                            asApplyGodownForConvertedSale(asCon, asProdTable.Rows(j), asinv_no, ProductNo, batchno, TotalQty + Topsqty, ii)

                            ' releaseqty rises by the billed units on the exact order line,
                            ' matched by sno, pno1 and autoinc. This keeps the line out of later
                            ' conversions once it is fully released.
                            Strsql = "update orderindetail set releaseqty=releaseqty+" & (TotalQty + Topsqty).ToString & " where sno=" & asProdTable.Rows(j).Item("sno") & " and pno1=" & ProductNo & " and autoinc=" & asProdTable.Rows(j).Item("autoinc")
                            asRunInsertUpdateQuery(Strsql, asCon)

                            ' The invoice total is recomputed after every billed row, so the
                            ' values left after the last row cover the whole invoice.
                            TOtAmt = vInvTotal + vInvTax - TotDiscount

                            ' Rounds to the nearest whole amount: 270.30 gives 270 with roundOff
                            ' -0.30, and 270.70 gives 271 with roundOff 0.30. An exact .50 rounds
                            ' up.
                            DBTotal1 = Format(TOtAmt, "#######0.00")
                            DBTotal = Fix(Val(Format(TOtAmt, "#######0.00")))

                            DBTotal = DBTotal + 0.5

                            If Val(DBTotal) > TOtAmt Then
                                DBTotal = DBTotal - 0.5
                            Else
                                DBTotal = DBTotal + 0.5
                            End If

                            TOtAmt = Val(DBTotal)
                            roundOff = Val(DBTotal) - Val(DBTotal1)
                            roundOff = Val(Format(roundOff, "########0.00"))

                            selCount = selCount + 1

                            If Val(StopFlag) > 0 Then
                                Exit For
                            End If
                        Else
                            x6 = x6 + 1
                        End If
                    Next
                End If
            Next

            If x6 > 0 Then

                Strsql = "update orderin set WebToSale=true where sno=" & asPartyTable1.Rows(c1).Item("sno")

            End If
            ' asRS becomes the header's PAID amount; it stays 0 unless receipt entries are
            ' written.
            asRS = 0

            ' The header and receipt are written only when at least one detail row was billed.
            If selCount > 0 Then
                If asInvOrderDefaultCashCredit = 1 Then

                    Dim msno As String = ""
                    Dim MONEYCOUNT As Long = 0
                    ' The next receipt number is the largest numeric mno plus 1, or "1" when the
                    ' money table is empty.
                    MONEYCOUNT = as_GetValue("SELECT COUNT(*) AS TOT FROM [MONEY]", asCon)
                    If MONEYCOUNT > 0 Then
                        msno = as_GetValue("select max(val(mno))+1 as tot from [money]", asCon)
                    End If

                    If Val(msno) = 0 Then
                        msno = "1"
                    End If

                    Dim OpngCr As Double = 0
                    Dim OpngDb As Double = 0
                    Dim UpdatedCr As Double = 0
                    Dim UpdatedDb As Double = 0

                    Strsql = "Select debit from party where pcode=1"
                    OpngDb = as_GetValue(Strsql, asCon)

                    Strsql = "Select credit from party where pcode=" & allPartyCode
                    OpngCr = as_GetValue(Strsql, asCon)

                    UpdatedCr = OpngCr
                    UpdatedDb = OpngDb

                    Strsql = "Update party set credit=" & UpdatedCr.ToString & " where pcode=" & allPartyCode
                    asRunInsertUpdateQuery(Strsql, asCon)

                    Strsql = "Update party set debit=" & UpdatedDb.ToString & " where pcode=1"
                    asRunInsertUpdateQuery(Strsql, asCon)

                    ' The receipt records TOtAmt twice: as a Cr line for the party and as a Dr
                    ' line for party code 1. The two party balances are raised by the same amount.
                    Strsql = "insert into moneydetail(mno,acctype,pcode,cramount,mdate,padjustment,paid)values('" & msno & "','Cr'," & allPartyCode & "," & TOtAmt & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#," & TOtAmt & "," & TOtAmt & ")"
                    asRunInsertUpdateQuery(Strsql, asCon)

                    Strsql = ""
                    Strsql = "Update party set credit=credit+" & TOtAmt & " where pcode=" & allPartyCode
                    asRunInsertUpdateQuery(Strsql, asCon)

                    Strsql = ""
                    Strsql = "insert into moneydetail(mno,acctype,pcode,dramount,mdate)values('" & msno & "','Dr',1," & TOtAmt & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(Strsql, asCon)

                    Strsql = ""
                    Strsql = "Update party set debit=debit+" & TOtAmt & " where pcode=1"
                    asRunInsertUpdateQuery(Strsql, asCon)

                    Strsql = ""
                    Dim asMoneyRemarks As String = ""
                    asMoneyRemarks = as_GetValue("Select iif(moneyremarks is null,'',moneyremarks) as moneyremarks from [message]", asCon)

                    'insert into money
                    Strsql = "Insert into [money](mno, numberd,mop,mdate,noofitem,narration,SalesPersonNo,fromwhere,csno) " & _
                            "values('" & msno & "',0,'C',#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,2,'" & Replace(asMoneyRemarks, "'", "''") & "',0,1," & msno & ")"
                    asRunInsertUpdateQuery(Strsql, asCon)

                    'insert into adjustvalue table
                    Strsql = ""
                    ' Links the receipt number to this invoice number for the full amount.
                    Strsql = "Insert into adjustvalue (orderby,type,fromno,tono,amount,totype)" & _
                                "values(1,15,'" & msno & "','" & asinvNoSql & "'," & TOtAmt & ",'Distribution')"
                    asRunInsertUpdateQuery(Strsql, asCon)

                    Strsql = ""
                    asRS = TOtAmt

                End If

                Dim headercode As String = ""
                ' The first order line's apporderno appears in the header remarks.
                headercode = IIf(IsDBNull(asProdTable.Rows(0).Item("apporderno")), "", asProdTable.Rows(0).Item("apporderno"))

                Strsql = ""
                Strsql = "Select * from party  where pcode=" & allPartyCode.ToString
                Dim asSaleBwToPcode As New DataTable
                asSaleBwToPcode = asFillDataTable(Strsql, asCon)
                Dim BStNo As String = ""
                Dim GstInType As Integer = 0
                Dim statecode As String = ""
                Dim partyPhone As String = ""
                Dim geninvin As Integer = 1
                Dim partyAddress As String = ""
                ' GST fields default to blanks and 0 when the party row is missing. geninvin is 0
                ' when the company has no state code, 2 when the party's state differs, and
                ' otherwise 1; it is stored as invtype.
                If asSaleBwToPcode.Rows.Count > 0 Then
                    BStNo = asSaleBwToPcode.Rows(0).Item("bstno").ToString
                    GstInType = Convert.ToInt16(asSaleBwToPcode.Rows(0).Item("gstintype"))
                    statecode = asSaleBwToPcode.Rows(0).Item("statecode").ToString
                    partyPhone = asSaleBwToPcode.Rows(0).Item("phone1").ToString
                    partyAddress = asSaleBwToPcode.Rows(0).Item("address2").ToString
                    Dim compStateCode As String = as_GetValue("select statecode from company", asCon)
                    If compStateCode = "" Then
                        geninvin = 0
                    Else
                        If statecode <> compStateCode Then
                            geninvin = 2
                        End If
                    End If
                End If
                Dim asrpname As String = "0"
                ' The salesperson comes from the first order of this party on that date.
                If Not IsDBNull(asPartyTable1.Rows(0).Item("salespersonno")) Then
                    asrpname = asPartyTable1.Rows(0).Item("salespersonno").ToString
                End If

                ' GROSS holds the rounded total and TOTAL the sum of row amounts before tax and
                ' discount. ORDERNO receives the party code, and INVTIME uses the current time as
                ' hh:mm tt.
                Strsql = "INSERT INTO " & Query & " (INVNO,SERIESNAME,CSNO,INVDATE,INVTIME,PCODE,GROSS, NOITEM,PAID,TOTAL,REMARKS,INVOICETYPE,PRODWISETAX,PRODWISEDISCOUNT,ADDRESS1, ROUNDEDOFF,SALESPERSONNO,ORDERNO,INVMODE,BILLINGON,Phone1,bstno,GSTINTYPE,statecode,address2,invtype) " & _
                        "VALUES('" & asinvNoSql & "','" & invSeries & "'," & invNo & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,#" & Format(Now(), "hh:mm tt") & "#," & allPartyCode & "," & TOtAmt & "," & ItemCount.ToString & "," & asRS & "," & vInvTotal & ",'CONVERTED FROM APP ORDER -" & Replace(headercode, "'", "''") & "'," & asInvOrderDefaultCashCredit & "," & vInvTax & "," & TotDiscount & ",''," & roundOff & "," & asrpname & " ,'" & partyCode & "','A','SaleRate','" & Replace(partyPhone, "'", "''") & "','" & Replace(BStNo, "'", "''") & "'," & GstInType.ToString & ",'" & Replace(statecode, "'", "''") & "','" & Replace(partyAddress, "'", "''") & "'," & geninvin.ToString & ")"
                asRunInsertUpdateQuery(Strsql, asCon)

                Strsql = ""
                ' The reserved number is accepted only after the header exists. The XXX row keyed
                ' by "SALE" plus the invoice number is deleted here, as it also is on the reject
                ' path.
                asMain.JK_AcceptSale(asinv_no)
                WriteOrderToSaleUserLog(asinv_no, asCon, TOtAmt, vInvTax, TotDiscount)
                Strsql = "DELETE * FROM XXX WHERE SNO='SALE" & asinvNoSql & "'"
                asRunInsertUpdateQuery(Strsql, asCon)
                Strsql = ""

                'update invmaxno
                Strsql = "select * from invmaxno where itype='" & "SALE" & "' and iif(SeriesN is null,'',SeriesN)='" & invSeries & "'"
                asPartyTable1 = asFillDataTable(Strsql, asCon)
                Dim asOldInvoiceMaxDate As Date

                If asPartyTable1.Rows.Count > 0 Then
                    asOldInvoiceMaxDate = asPartyTable1.Rows(0).Item("maxinvdate")
                    If asOldInvoiceMaxDate > asInvDate Then
                    Else
                        Strsql = "Update invmaxno set sno='" & invNo & "', MAXINVDATE=#" & Format(asInvDate, "MM\/dd\/yyyy") & "# where seriesn='" & invSeries & "' and itype='" & "SALE" & "'"
                        asRunInsertUpdateQuery(Strsql, asCon)
                    End If
                Else
                    Strsql = "insert into invmaxno (itype,seriesn,sno,maxinvdate)values('" & "SALE" & "','" & invSeries & "'," & invNo & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(Strsql, asCon)
                End If

                ' Invoice numbers are gathered across all party and vehicle pairs for the return
                ' value.
                If asInvoiceNo = "" Then
                    asInvoiceNo = asinv_no
                Else
                    asInvoiceNo = asInvoiceNo & ", " & asinv_no
                End If

            Else
                ' Nothing was billed for this pair, so the reserved invoice number is released
                ' through JK_RejectSale.
                Strsql = "DELETE * FROM XXX WHERE SNO='SALE" & asinvNoSql & "'"
                asRunInsertUpdateQuery(Strsql, asCon)
                Strsql = ""
                asMain.JK_RejectSale(asinv_no)
            End If

        Next
        ' Closes the caller's asCon before returning, so callers must reopen it for further use;
        ' asCon2 stays open.
        asCon.Close()
        Return asInvoiceNo
    End Function

End Class
End Namespace

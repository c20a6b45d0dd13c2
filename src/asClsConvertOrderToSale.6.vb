' Turns pending customer orders for one order date into sale invoices, with one invoice for each
' distinct party and vehicle number among the selected order serial numbers. For each group it
' reserves an invoice number and bills every unreleased order line against a matching stock batch.
' Each billed line lowers stock, raises the released quantity on the order line and adds to the
' gross, tax and discount totals. When at least one line is billed, it writes the sale header,
' cash receipt entries when cash billing is set, and the series counter, then confirms the invoice
' through the Main object; otherwise it rejects the reserved number. All statements run one by one
' on asCon, which is closed before the comma-separated invoice list is returned.
Imports System.Data.OleDb
Imports pmsEssGbNet4.ClsPackage.Cls
Imports System.Math
Imports System.Runtime.CompilerServices
Imports Axmshflexgridlib
Imports System.Web
Imports System.Web.Services
Imports Ionic.Zip
Imports System.Net.Http


Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale

    ''' <summary>
    ''' asPartyCode arrives as a comma-separated list of orderin serial numbers. asDate selects the
    ''' orders; asInvDate dates the invoice, the money entries and the series counter. CatType -1
    ''' takes all products, 1 takes only products whose gstProdCategory is null, 0 or 1, and 2 takes
    ''' only categories 2 or 3. asCon2 is used only to generate the invoice number. The result joins
    ''' the numbers of all invoices created with ", " and is empty when nothing was billed.
    ''' </summary>
    Public Function asConvertOrderToSale_New_VehicleWise_280218_G15042023(ByVal asPartyCode As String, ByVal asCon As OleDbConnection, ByVal asDate As Date, ByVal asInvDate As Date, ByVal seriesName As String, ByVal CatType As Integer, ByVal asCon2 As OleDbConnection) As String
        Dim asSqlQry As String = ""
        Dim adataQry As String = ""
        Dim oldbatch As String = ""
        Dim sdmi As String
        Dim sdh As String

        Dim asTable As New DataTable
        Dim dataTable_New2 As New DataTable

        Dim mrkp As Object
        Dim asLabel34 As Object
        Dim pendingQty As Object
        Dim asTotalQty As Object
        Dim ausalerate As Object
        Dim aulabel31 As Object
        Dim auplabel40 As Object
        Dim auplabel3 As Object
        Dim aupltax As Object
        Dim prodDescr As Object
        Dim negativebillingMode As Object
        Dim asUserTaxPer As Object
        Dim asNewRcrdCount As Object
        Dim asNewQty As Object
        Dim mrp As Object
        Dim asStockQty As Object
        Dim asBalanceQty As Object
        Dim tempQty1 As Object
        Dim tempFree As Object
        Dim tempschper As Object
        Dim asCmpD As Object
        Dim asCmpDArr As Object
        Dim cmpar1 As Object
        Dim cmpar2 As Object
        Dim cmpar3 As Object
        Dim cmpar4 As Object
        Dim cmpar5 As Object
        Dim cmpar6 As Object
        Dim cmpar7 As Object
        Dim cmpar8 As Object
        Dim asNAmount As Object
        Dim asComAmount As Object
        Dim asPdist As Object
        Dim asaltax As Object
        Dim asExciseAmt As Object
        Dim createsdsub1 As Object
        Dim otherpdist1 As Object
        Dim TotalWOD As Object
        Dim TotalWD2 As Object
        Dim abcd As Object
        Dim abc As Object

        ' The first parameter row supplies the settings for the whole run: scheme source, negative
        ' billing, multi-discount and the decimal precision used for rates.
        dataTable_New2 = asFillDataTable("select * from parameter", asCon)
        Dim autoscheme As Object = dataTable_New2.Rows(0)("AutoSchemeSaleFrom")
        Dim nearexpirydays As Object = dataTable_New2.Rows(0)("nearexpirydays")
        Dim negativebilling As Object
        ' negativebilling becomes 1 or 0 here and decides below both which stock rows are queried
        ' and how their quantities are treated.
        If dataTable_New2.Rows(0)("negativebilling") = True Then
            negativebilling = 1
        Else
            negativebilling = 0
        End If
        Dim multidiscount As Object
        If Convert.ToInt16(dataTable_New2.Rows(0)("multidiscount")) <> 0 Then
            multidiscount = 1
        Else
            multidiscount = 0
        End If

        Dim asDefCashCredit As Integer = 0
        asDefCashCredit = as_GetValue("select iif(defaultcashcredit=true,1,2) as tot from parameter", asCon)
        ''0 if not defined 1 for cash , 2 for credit
        Dim asRetVal As String = ""
        ' The list is split before the loop, so reusing asPartyCode later for the current party
        ' code does not change which orders are read.
        Dim asChkPartyCodeArr() As String = Split(asPartyCode, ",")
        Dim obj_de As New pmsEssGbNet4.Main
        Dim ius As Integer
        Dim asTable_new As New DataTable
        Dim asItemPnoArr() As String
        ' Each entry passes through Val, so a blank or non-numeric entry becomes 0. Dates are
        ' written as Access #MM/dd/yyyy# literals; the escaped slash keeps the separator fixed
        ' whatever the current culture.
        asSqlQry = "Select distinct orderin.pcode, orderindetail.vehicleno from orderin inner join orderindetail on orderin.sno=orderindetail.sno where orderin.date =#" & Format(asDate, "MM\/dd\/yyyy") & "#  and orderin.sno in (" & String.Join(",", asChkPartyCodeArr.Select(Function(asSno) Val(asSno))) & ") "
        asTable_new = asFillDataTable(asSqlQry, asCon)
        ' One pass is made per distinct party and vehicle pair, so two vehicles for the same party
        ' give two separate invoices.
        For iii As Integer = 0 To asTable_new.Rows.Count - 1
            Dim partyCodeNo As Long = 0
            Dim str_partycode As String = ""
            str_partycode = asTable_new.Rows(iii)("pcode")
            partyCodeNo = asTable_new.Rows(iii)("pcode")
            ' asTable holds the party's orders for the date. Only its first row is read later, for
            ' the salesperson, and the invmaxno lookup near the end of the pass overwrites it.
            asSqlQry = "select * from orderin where pcode =" & str_partycode & " and date=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
            asTable = asFillDataTable(asSqlQry, asCon)

            Dim PartyGrSl As Integer = 0
            Dim seriesInvSern As String = ""
            Dim egInvSern As String = ""
            Dim invnos As String = ""

            sdmi = "sale"
            sdh = "saledetail"

            Dim egTmpInSern As Long = 0

            ' The invoice number is obtained before it is known whether any line can be billed;
            ' the pass ends with either JK_AcceptSale or JK_RejectSale on this number.
            invnos = obj_de.pmsGenerateInvoiceNoString(asCon.ConnectionString, asCon2.ConnectionString, seriesName, asInvDate, "123456")

            ' Removing the series name leaves the numeric part, which is assigned to a Long for
            ' CSNO and the invmaxno counter. Example: series "A" and invoice "A152" give 152.
            egTmpInSern = If(String.IsNullOrEmpty(seriesName), invnos, invnos.Replace(seriesName, ""))

            seriesInvSern = seriesName
            egInvSern = egTmpInSern.ToString

            ' mrkp holds today's date and serves as the expiry cutoff in two of the
            ' negative-billing stock queries.
            mrkp = Now.Date
            Dim sno As String = ""
            Dim pc As String = ""
            Dim asRowNo As Integer = 0
            Dim labelGrossAmount As Double = 0
            Dim labelTaxAmount As Double = 0
            Dim asDisAmount As Double = 0
            Dim labelNetAmount As Double = 0
            Dim asNetTotalAmount As Double = 0
            Dim numberOfBill As Integer = 0
            Dim pCounter As Integer = 0
            Dim orderNos As String = ""

            ' From here asPartyCode carries the current party code, which is passed to
            ' SaleRateInclusiveRateSale.
            asPartyCode = 0
            asPartyCode = partyCodeNo

            Dim asTable1 As New DataTable

            ' Only lines with quantity greater than releaseqty are pending. Because billing raises
            ' releaseqty, a later run does not bill the same quantity again.
            If CatType = -1 Then
                asSqlQry = "Select orderindetail.* from orderin inner join orderindetail on orderin.sno=orderindetail.sno  where orderin.pcode=" & str_partycode & " AND orderindetail.vehicleno=" & asTable_new.Rows(iii)("vehicleno") & " and quantity>releaseqty   and orderin.[date]=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
            ElseIf CatType = 1 Then 'non spirit only
                asSqlQry = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)  left join product on orderindetail.pno1=product.pno1)  where orderin.pcode=" & str_partycode & " and orderindetail.vehicleno=" & asTable_new.Rows(iii)("vehicleno") & " AND orderindetail.quantity>orderindetail.releaseqty and " & " iif(Product.gstProdCategory is null,0,Product.gstProdCategory) in (1,0)  and orderin.[date]=#" & Format(asDate, "MM\/dd\/yyyy") & "#"

            ElseIf CatType = 2 Then 'spirit only
                asSqlQry = "Select orderindetail.* from ((orderin inner join orderindetail on orderin.sno=orderindetail.sno)  left join product on orderindetail.pno1=product.pno1)  where orderin.pcode=" & str_partycode & " and orderindetail.vehicleno=" & asTable_new.Rows(iii)("vehicleno") & " AND orderindetail.quantity>orderindetail.releaseqty and Product.gstProdCategory in (2,3)   and orderin.[date]=#" & Format(asDate, "MM\/dd\/yyyy") & "#"
            End If

            asTable1 = asFillDataTable(asSqlQry, asCon)
            Dim loopTime As Integer = 0

            Dim auplabel3f As Double
            ' Totals, pCounter and numberOfBill were reset for this party and vehicle pass and
            ' collect over all of its order lines.
            For i As Integer = 0 To asTable1.Rows.Count - 1
                Dim asIPCode As String = "0"
                asIPCode = asTable1.Rows(i)("pno1")

                asLabel34 = asTable1.Rows(i)("rate")
                ' pendingQty is what remains to be billed on this line; for example 30 ordered and
                ' 10 released gives 20.
                pendingQty = asTable1.Rows(i)("QUANTITY") - asTable1.Rows(i)("ReleaseQty") 'pending qty

                oldbatch = asTable1.Rows(i)("batchno").ToString

                ' asTotalQty counts the paid quantity already billed for this order line across
                ' the stock rows visited.
                asTotalQty = 0
                ausalerate = 0
                aulabel31 = 0
                auplabel40 = 0
                auplabel3 = 0
                aupltax = 0
                prodDescr = ""
                Dim asDis1 As Object
                Dim asDiscDescr As String = ""
                ' A discount percentage stored on the order line takes precedence; only a zero
                ' value falls back to the discount master for this party and product.
                If asTable1.Rows(i)("discountper") = 0 Then

                    Dim dictDisDistM As IDictionary = DiscountMasterDistribution_ReturnVal(asCon, partyCodeNo, asTable1.Rows(i)("pno1"))

                    ' Cash billing takes the "dis" entry; every other setting takes "Dis1".
                    If asDefCashCredit = 1 Then
                        asDis1 = dictDisDistM("dis")
                    Else
                        asDis1 = dictDisDistM("Dis1")
                    End If
                    ' Val turns each entry into a number, so non-numeric text gives 0.
                    Dim dis As Object = Val(dictDisDistM("dis"))
                    Dim Dis1 As Object = Val(dictDisDistM("Dis1"))
                    Dim dis2 As Object = Val(dictDisDistM("dis2"))
                    Dim RsDis As Object = Val(dictDisDistM("RsDis"))

                    Dim tempvariable21 As Integer = 0
                    Dim stemp As String = ""

                    If dataTable_New2.Rows(0)("multidiscount") = True Then

                        ' aulabel31 and auplabel40 were reset to 0 for this line, so the text is
                        ' just Dis1 and dis2 joined by "+", e.g. "5+2". MultiDisc turns that text
                        ' into the percentage used, and the text is kept in asDiscDescr.
                        stemp = Val(aulabel31) + Val(Dis1) & "+" & Val(auplabel40) + Val(dis2)
                        asDiscDescr = stemp
                        asDis1 = MultiDisc(stemp)

                    End If
                Else
                    asDis1 = asTable1.Rows(i)("discountper")
                End If


                Dim rsstocktable1 As New DataTable

                ' When the order line names a batch, the query looks for that batch. Without one
                ' it takes all batches of the product ordered by entdate, so the oldest entry is
                ' tried first.
                If oldbatch.Trim <> "" Then

                    If negativebilling = 0 Then
                        ' Access evaluates And before Or, so the second alternative matches any
                        ' batch of the product that has no expiry date. Rows for other batches are
                        ' then filtered out through rowss.
                        asSqlQry = "Select * From Stock Where Pno1 = (" & Val(asIPCode) & ") And batchno='" & oldbatch.Replace("'", "''") & "' And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asIPCode) & ") And ExpDate is Null"


                    Else
                        If negativebillingMode = 1 Then
                            If dataTable_New2.Rows(0)("negativebilling") = False Then
                                asSqlQry = "Select * From Stock Where Pno1 = (" & Val(asIPCode) & ") And batchno='" & oldbatch.Replace("'", "''") & "' And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asIPCode) & ") And Quantity > (0) And ExpDate is Null"
                            Else
                                asSqlQry = "Select * From Stock Where (Pno1 = (" & Val(asIPCode) & ") And batchno='" & oldbatch.Replace("'", "''") & "'  And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(asIPCode) & ") and batchno='" & oldbatch.Replace("'", "''") & "'  And ExpDate is Null)"
                            End If
                        Else
                            If dataTable_New2.Rows(0)("negativebilling") = False Then
                                asSqlQry = "Select * From Stock Where Pno1 = (" & Val(asIPCode) & ") And batchno='" & oldbatch.Replace("'", "''") & "' And Quantity >= (" & Val(pendingQty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asIPCode) & ") And Quantity >= (" & Val(pendingQty) & ") And ExpDate Is Null"


                            Else
                                asSqlQry = "Select * From Stock Where (Pno1 = (" & Val(asIPCode) & ") And batchno='" & oldbatch.Replace("'", "''") & "' And ExpDate > #" & Format(mrkp, "MM\/dd\/yyyy") & "#) Or (Pno1 = (" & Val(asIPCode) & ") and batchno='" & oldbatch.Replace("'", "''") & "' And ExpDate Is Null)"


                            End If
                        End If

                    End If


                Else

                    If negativebilling = 0 Then
                        asSqlQry = "Select * From Stock Where Pno1 = (" & Val(asIPCode) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asIPCode) & ") And ExpDate is Null Order BY entdate"

                    Else
                        If negativebillingMode = 1 Then

                            If dataTable_New2.Rows(0)("negativebilling") = False Then
                                asSqlQry = "Select * From Stock Where Pno1 = (" & Val(asIPCode) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asIPCode) & ") And Quantity > (0) And ExpDate is Null Order BY entdate"
                            Else
                                asSqlQry = "Select * From Stock Where Pno1 = (" & Val(asIPCode) & ") And Quantity > (0) And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asIPCode) & ")  And ExpDate is Null Order BY entdate"
                            End If
                        Else
                            If dataTable_New2.Rows(0)("negativebilling") = False Then
                                asSqlQry = "Select * From Stock Where Pno1 = (" & Val(asIPCode) & ") And Quantity >= (" & Val(pendingQty) & ") And ExpDate > #" & Format(Now.Date, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asIPCode) & ") And Quantity >= (" & Val(pendingQty) & ") And ExpDate Is Null Order BY entdate"
                            Else
                                ' With negative billing on and no batch named, every unexpired or
                                ' undated batch qualifies whatever its quantity, oldest entry
                                ' first.
                                asSqlQry = "Select * From Stock Where Pno1 = (" & Val(asIPCode) & ") And ExpDate > #" & Format(mrkp, "MM\/dd\/yyyy") & "# Or Pno1 = (" & Val(asIPCode) & ") And ExpDate Is Null Order BY entdate"

                            End If
                        End If
                    End If


                End If

                ' The tax percentage comes from the order line, not from stock, and is passed
                ' unchanged to the rate, tax and detail-row steps.
                asUserTaxPer = asTable1.Rows(i)("taxper")
                rsstocktable1 = asFillDataTable(asSqlQry, asCon)
                asNewRcrdCount = rsstocktable1.Rows.Count
                ' rowss holds the stock rows of the ordered batch. When it has any, rows of other
                ' batches are skipped; when it has none, every returned row is eligible, so the
                ' line falls back to another batch.
                Dim rowss() As DataRow = rsstocktable1.Select("batchno='" & oldbatch.Replace("'", "''") & "'")


                If asNewRcrdCount > 0 Then

                    loopTime = 0
                    Dim productPos As Integer = 0
                    For im As Integer = 0 To rsstocktable1.Rows.Count - 1

                        ' Example: when ordered batch "B1" is returned, only B1 rows are
                        ' processed; when it is absent, the loop uses the batches the query
                        ' returned in their order.
                        If oldbatch <> rsstocktable1.Rows(im)("batchno") And rowss.Length > 0 Then
                            Continue For
                        Else
                            asNewQty = rsstocktable1.Rows(im)("Quantity")

                            ' A stock quantity at or below zero is replaced by its magnitude plus
                            ' one, so -2 becomes 3 and 0 becomes 1, and the row still counts as
                            ' available.
                            If negativebilling = 1 Then
                                If Val(asNewQty) <= 0 Then
                                    asNewQty = (Val(asNewQty) * -1) + 1 'FROM 0 TO -N SO IF -2 TAKE 2 +1
                                End If
                            End If
                            ' Without negative billing, the value is also raised to at least
                            ' pendingQty, and pendingQty is positive for every line the query
                            ' returns.
                            If negativebilling = 0 Then
                                If Val(asNewQty) < 0 Then
                                    asNewQty = (Val(asNewQty) * -1) + 1 'FROM 0 TO -N SO IF -2 TAKE 2 +1

                                End If
                                If Val(asNewQty) < pendingQty Then
                                    asNewQty = pendingQty
                                End If
                            End If

                            If Val(asNewQty) = 0 Then
                                If negativebilling = 0 Then
                                    asNewQty = pendingQty
                                End If
                            End If


                            If Val(asNewQty) > 0 Then

                                ' The order rate is used when it is set. A zero rate falls back to
                                ' the batch sale rate, and a null sale rate to 0.
                                If asLabel34 = 0 Then
                                    asLabel34 = Format(IIf(IsDBNull(rsstocktable1.Rows(im)("Salerate")), 0, rsstocktable1.Rows(im)("Salerate")), "########0.00")
                                End If

                                Dim tmpnewIPCode As String = ""
                                Dim tmpnewbatchno As String = ""
                                Dim tmpmrp As String = ""
                                Dim asLabel31 As String = ""
                                Dim lastcompd1 As Double = 0
                                Dim lastcompd2 As Double = 0
                                Dim aupstaxamt As String = "0"
                                Dim auplabel5 As String = "0"
                                Dim asPdist1 As String = "0"
                                Dim taxper1 As String = ""
                                Dim asTaxAmt As String = "0"
                                Dim asDisText As String = ""
                                Dim GoDis As String = ""
                                Dim TotalWOD1 As String = "0"
                                Dim TotalWD3 As String = "0"
                                Dim asdis1a As String = "0"
                                Dim discsasub As String = "0"
                                Dim prodWiseDiscount1 As String = "0"
                                Dim otherpdist1c As String = "0"

                                tmpnewIPCode = Val(asIPCode)
                                tmpnewbatchno = rsstocktable1.Rows(im)("Batchno")
                                tmpmrp = Format(rsstocktable1.Rows(im)("mrp"), "########0.00")

                                mrp = Format(rsstocktable1.Rows(im)("mrp"), "########0.00")
                                Dim mrpNewSaleDist As String
                                Dim asLNewMRP As String = ""

                                ' A positive rate returned by SaleRateInclusiveRateSale replaces
                                ' the current one; zero or less keeps it. as_DecimalUpto24Num then
                                ' rounds the rate to the decimalupto setting, and asLabel31 is the
                                ' rate used for amounts and for the detail row.
                                asLNewMRP = SaleRateInclusiveRateSale(asUserTaxPer, asLabel34, tmpnewIPCode, tmpnewbatchno, asPartyCode, Val(tmpmrp), asCon, dataTable_New2.Rows(0)("decimalupto"))
                                If Val(asLNewMRP) > 0 Then
                                    asLabel34 = Val(asLNewMRP)
                                End If

                                mrpNewSaleDist = as_DecimalUpto24Num(Val(asLabel34), dataTable_New2.Rows(0)("decimalupto"))
                                asLabel31 = mrpNewSaleDist
                                If negativebilling = 0 Then


                                    ' asStockQty is the batch quantity but never less than
                                    ' pendingQty, so a short or empty batch still covers the whole
                                    ' pending quantity.
                                    If rsstocktable1.Rows(im)("Quantity") > 0 Then
                                        asStockQty = rsstocktable1.Rows(im)("Quantity")

                                        If Val(asStockQty) < pendingQty Then
                                            asStockQty = pendingQty
                                        End If

                                    Else
                                        asStockQty = pendingQty
                                    End If

                                    ' asBalanceQty is what remains of the line after earlier rows.
                                    ' Since asStockQty is at least pendingQty, the Else branch
                                    ' applies on the first billed row: it bills the whole balance
                                    ' and sets tempFree, so the loop stops after that row.
                                    asBalanceQty = Val(pendingQty) - Val(asTotalQty)

                                    If Val(asStockQty) < Val(asBalanceQty) Then

                                        tempQty1 = asStockQty
                                        tempFree = 0
                                    Else
                                        tempQty1 = asBalanceQty

                                        tempFree = 5
                                    End If

                                    ' The quantity is rounded to at most four decimals, e.g.
                                    ' 2.123456 becomes 2.1235, and is then turned back into a
                                    ' number.
                                    tempQty1 = Format(Val(tempQty1), "########0.00##")
                                    tempQty1 = Val(tempQty1)


                                    tempschper = 0
                                Else
                                    ' With negative billing, the full pending quantity is billed
                                    ' from this row whatever its stock, and tempFree is set so
                                    ' only this row is used.
                                    tempQty1 = Format(Val(pendingQty), "########0.00##")
                                    tempQty1 = Val(tempQty1)

                                    tempschper = 0
                                    tempFree = 5
                                End If


                                asTotalQty = Val(asTotalQty) + Val(tempQty1)

                                ' autoscheme 2 asks Sk_PartyProductScheme for the party scheme on
                                ' this quantity. Any other value reads the scheme text stored on
                                ' the stock batch, with null read as empty.
                                If autoscheme = 2 Then
                                    asCmpD = Sk_PartyProductScheme(asCon, partyCodeNo, asIPCode, tempQty1, Now.Date, 0, 0)
                                Else
                                    asCmpD = IIf(IsDBNull(rsstocktable1.Rows(im)("Scheme")), "", rsstocktable1.Rows(im)("Scheme"))

                                End If

                                If LTrim(RTrim(asCmpD)) <> "" Then
                                    If autoscheme = 2 Then

                                        ' The returned value becomes a whole-number percentage of
                                        ' the quantity plus that value. That figure is stored as
                                        ' the free quantity and subtracted from the paid quantity.
                                        tempschper = Val(asCmpD) / (Val(tempQty1) + Val(asCmpD)) * 100


                                        tempschper = Fix(Val(tempschper))
                                        tempQty1 = Val(tempQty1) - Val(tempschper)
                                    Else
                                        ' The scheme text is "buy+free"; without a "+" it has no
                                        ' free part. Example "10+2" with 25
                                        ' units: 25 / 12 gives 2 whole sets, so 20 paid and 4
                                        ' free; the 1 unit left over is added to the paid part,
                                        ' giving 21 billed and 4 free, still 25 in all.
                                        If asCmpD <> "0" And asCmpD <> "" Then
                                            ' Appending "+" guarantees a second element, so text
                                            ' such as "10" gives a free part of 0.
                                            asCmpDArr = Split(asCmpD & "+", "+")
                                            cmpar1 = Val(asCmpDArr(0))
                                            cmpar2 = Val(asCmpDArr(1))
                                            ' Nothing is split when the billed quantity does not
                                            ' exceed the buy part; for example "10+2" on 8 units
                                            ' bills 8 with no free units.
                                            If Val(tempQty1) > Val(cmpar1) Then
                                                cmpar5 = Val(cmpar1) + Val(cmpar2)
                                                cmpar3 = Val(tempQty1) / Val(cmpar5)

                                                cmpar3 = Fix(Val(cmpar3))

                                                cmpar4 = Val(cmpar1) * Val(cmpar3)
                                                cmpar6 = Val(cmpar2) * Val(cmpar3)

                                                cmpar7 = Val(cmpar4) + Val(cmpar6)
                                                cmpar8 = Val(tempQty1) - Val(cmpar7)
                                                cmpar4 = Val(cmpar4) + Val(cmpar8)

                                                tempQty1 = Val(cmpar4)

                                                tempschper = Val(cmpar6)

                                            End If
                                        End If
                                    End If

                                End If

                                ' lastcompd1 is the paid quantity and lastcompd2 the free quantity
                                ' written to the detail row. Their sum is what leaves stock and
                                ' what is released on the order line.
                                lastcompd1 = Val(tempQty1)

                                lastcompd2 = Val(tempschper)

                                ' Example: 21 paid units at rate 10 give 210.00, and a 5 percent
                                ' discount on that gives asPdist 10.50.
                                asNAmount = Val(tempQty1) * Val(asLabel31)

                                asNAmount = Format(Val(asNAmount), "########0.00")


                                asComAmount = asComAmount + asNAmount


                                aupstaxamt = Format(Val(asNAmount), "########0.00")


                                asPdist = Val(asNAmount) * Val(asDis1) / 100
                                asPdist = Format(Val(asPdist), "########0.00")


                                ' auplabel5 holds the discount percentage and asPdist1 the
                                ' discount amount, both kept with two decimals.
                                auplabel5 = Format(Val(asDis1), "########0.00")

                                asPdist = Format(Val(asPdist), "########0.00")
                                asPdist1 = Format(Val(asPdist), "########0.00")

                                taxper1 = asUserTaxPer

                                If multidiscount = 1 Then
                                    asDisText = asDiscDescr
                                Else
                                    asDisText = " "
                                End If

                                ' TaxCal receives the rate, MRP, paid and free quantity, discount
                                ' and tax percentage, and returns the tax amount for the line.
                                asaltax = TaxCal(asLabel31, tmpmrp, tempQty1, tempschper, asDis1, asUserTaxPer, 0, 0, 0, 0, asCon)
                                asaltax = Format(Val(asaltax), "########0.00")
                                asTaxAmt = Format(Val(asaltax), "########0.00")

                                ' The scheme text is stored on the detail row only when schemes
                                ' come from the stock batch (autoscheme 1); otherwise a single
                                ' space is stored.
                                If autoscheme = 1 Then
                                    GoDis = asCmpD
                                Else
                                    GoDis = " "
                                End If

                                asdis1a = Format(Val(asExciseAmt), "########0.00")

                                ' auplabel3 was reset to 0 for this order line and is not changed
                                ' afterwards, so the per-unit and total product-wise discounts
                                ' come out as 0.
                                createsdsub1 = Val(auplabel3) * Val(tempQty1)

                                discsasub = Format(Val(auplabel3), "########0.00")

                                prodWiseDiscount1 = Format(Val(createsdsub1), "########0.00")

                                otherpdist1c = Format(Val(otherpdist1), "########0.00")

                                TotalWOD = 0
                                TotalWD2 = 0

                                ' TotalWOD spreads the net line amount over paid plus free units
                                ' and is stored in NETRATE. Example: 210 + 10 tax - 10.50 discount
                                ' = 209.50, over 25 units = 8.38. TotalWD2 is the same net amount
                                ' undivided, stored as NETAMOUNT.
                                TotalWOD = (Val(asNAmount) + Val(asTaxAmt) - (Val(asPdist1) + Val(prodWiseDiscount1) + Val(otherpdist1c))) / (Val(lastcompd1) + Val(lastcompd2))
                                TotalWOD1 = Format(Val(TotalWOD), "########0.00")
                                TotalWD2 = Val(asNAmount) + Val(asTaxAmt) - (Val(asPdist1) + Val(prodWiseDiscount1) + Val(otherpdist1c))
                                TotalWD3 = Format(Val(TotalWD2), "########0.00")

                                productPos = productPos + 1

                                labelGrossAmount += Val(asNAmount)
                                labelTaxAmount += Val(asaltax)
                                asDisAmount += Val(asPdist)

                                ' Values are appended in the same order as the column list, so
                                ' adding a column means adding its value at the same position in
                                ' the next statement.
                                asSqlQry = "insert into " & sdh & " (invno,pno1,batchno,quantity,freequantity,taxper,tax,rate,mrp,amount,netrate,NETAMOUNT,scheme,type,excise, discountrs,rscalamt,rscalamtdis,productpos,orderno,discount,discountper, DISCOUNT1, discount1Amt) values('" & invnos.Replace("'", "''") & "'," & tmpnewIPCode & ",'" & tmpnewbatchno.Replace("'", "''") & "'," & lastcompd1 & "," & lastcompd2 & ",'" & taxper1.Replace("'", "''") & "'," & asTaxAmt & "," & asLabel31 & "," & tmpmrp & ","

                                ' discount receives the discount amount and discountper the
                                ' percentage. DISCOUNT1 and discount1Amt repeat them only when
                                ' multi-discount is on and hold 0 otherwise. orderno receives the
                                ' order line's sno.
                                asSqlQry = asSqlQry & "" & asNAmount & "," & TotalWOD1 & "," & TotalWD3 & ",'" & GoDis.Replace("'", "''") & "','SALE'," & asdis1a & "," & discsasub & "," & prodWiseDiscount1 & "," & discsasub & "," & productPos & "," & asTable1.Rows(i)("sno") & "," & asPdist1 & "," & auplabel5 & "," & IIf(multidiscount = 1, auplabel5, 0) & "," & IIf(multidiscount = 1, asPdist1, 0) & " )"

                                asRunInsertUpdateQuery(asSqlQry, asCon)
                                numberOfBill = numberOfBill + 1

                                ' Because + binds tighter than &, the paid and free quantities are
                                ' summed before being concatenated. With negative billing, the
                                ' stock quantity can go below zero here.
                                asSqlQry = "UPDATE STOCK SET QUANTITY=QUANTITY- " & lastcompd1 + lastcompd2 & " WHERE BATCHNO='" & tmpnewbatchno.Replace("'", "''") & "' AND PNO1=" & tmpnewIPCode

                                asRunInsertUpdateQuery(asSqlQry, asCon)

                                ' The update is keyed by sno, pno1 and autoinc, so only this order
                                ' line changes. Releasing paid plus free units drops the line from
                                ' the pending query once it is fully billed.
                                asSqlQry = "update orderindetail set releaseqty=releaseqty+" & (lastcompd1 + lastcompd2).ToString & " where sno=" & asTable1.Rows(i)("sno") & " and pno1=" & tmpnewIPCode & " and autoinc=" & asTable1.Rows(i)("autoinc")

                                asRunInsertUpdateQuery(asSqlQry, asCon)

                                ' The net total is rebuilt from the unrounded sums after every
                                ' billed row, so the rounding below never compounds.
                                labelNetAmount = labelGrossAmount + labelTaxAmount - asDisAmount

                                abcd = Format(labelNetAmount, "#######0.00")

                                ' This rounds to the nearest whole amount, with halves going up.
                                ' For 123.40 the midpoint 123.5 lies above it, so the result is
                                ' 123; 123.60 and 123.50 both give 124.
                                abc = Fix(Val(Format(labelNetAmount, "#######0.00")))
                                abc = abc + 0.5

                                If Val(abc) > labelNetAmount Then
                                    abc = abc - 0.5
                                Else
                                    abc = abc + 0.5
                                End If

                                labelNetAmount = Val(abc)

                                ' asNetTotalAmount is the round-off, e.g. 124 - 123.60 = 0.40 or
                                ' 123 - 123.40 = -0.40, and is stored as ROUNDEDOFF in the header.
                                asNetTotalAmount = Val(abc) - Val(abcd)
                                asNetTotalAmount = Val(Format(asNetTotalAmount, "########0.00"))
                                pCounter = pCounter + 1
                                ' tempFree is positive whenever this row covered the remaining
                                ' balance, and that ends the stock scan for this order line.
                                If Val(tempFree) > 0 Then
                                    Exit For
                                End If

                            Else
                                loopTime = loopTime + 1
                            End If

                        End If

                    Next

                End If


            Next
            If loopTime > 0 Then
                asSqlQry = "update orderin set WebToSale=true where sno=" & asTable.Rows(asRowNo)("sno")
            End If
            auplabel3f = 0

            ' pCounter counts the detail rows written; zero means nothing was billed, and the
            ' reserved number is rejected in the Else branch.
            If pCounter > 0 Then

                If asDefCashCredit = 1 Then
                    Dim moneynno As String = ""
                    Dim cnt As Long = 0
                    ' The next money number is one above the largest numeric mno, or 1 when the
                    ' table is empty or the result is not a positive number.
                    cnt = as_GetValue("SELECT COUNT(*) AS TOT FROM [MONEY]", asCon)
                    If cnt > 0 Then
                        moneynno = as_GetValue("select max(val(mno))+1 as tot from [money]", asCon)
                    End If


                    If Val(moneynno) = 0 Then
                        moneynno = "1"
                    End If

                    Dim asPartyCredit As Double = 0
                    Dim asCashDebit As Double = 0
                    Dim asNewPartyCredit As Double = 0
                    Dim asNewCashDebit As Double = 0

                    ' Party 1's debit and this party's credit are read and written back unchanged;
                    ' the actual posting happens through the increments below.
                    asSqlQry = "Select debit from party where pcode=1"
                    asCashDebit = CDbl(as_GetValue(asSqlQry, asCon))
                    asSqlQry = "Select credit from party where pcode=" & partyCodeNo
                    asPartyCredit = CDbl(as_GetValue(asSqlQry, asCon))

                    asNewPartyCredit = asPartyCredit

                    asNewCashDebit = asCashDebit

                    asSqlQry = "Update party set credit=" & asNewPartyCredit.ToString & " where pcode=" & partyCodeNo
                    asRunInsertUpdateQuery(asSqlQry, asCon)
                    asSqlQry = "Update party set debit=" & asNewCashDebit.ToString & " where pcode=1"
                    asRunInsertUpdateQuery(asSqlQry, asCon)

                    ' Two moneydetail rows share the money number. One is a credit for the party,
                    ' with adjusted and paid both equal to the rounded invoice total; the other is
                    ' a debit of the same amount for party 1. Each row is followed by a matching
                    ' increase of that party's balance.
                    asSqlQry = "insert into moneydetail(mno,acctype,pcode,cramount,mdate,padjustment,paid)values('" & moneynno & "','Cr'," & partyCodeNo & "," & labelNetAmount & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#," & labelNetAmount & "," & labelNetAmount & ")"

                    asRunInsertUpdateQuery(asSqlQry, asCon)
                    asSqlQry = ""

                    asSqlQry = "Update party set credit=credit+" & labelNetAmount & " where pcode=" & partyCodeNo
                    asRunInsertUpdateQuery(asSqlQry, asCon)
                    asSqlQry = ""

                    asSqlQry = "insert into moneydetail(mno,acctype,pcode,dramount,mdate)values('" & moneynno & "','Dr',1," & labelNetAmount & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(asSqlQry, asCon)

                    asSqlQry = ""
                    asSqlQry = "Update party set debit=debit+" & labelNetAmount & " where pcode=1"
                    asRunInsertUpdateQuery(asSqlQry, asCon)


                    asSqlQry = ""
                    Dim asNarrationStr2 As String = ""
                    asNarrationStr2 = as_GetValue("Select iif(moneyremarks is null,'',moneyremarks) as moneyremarks from [message]", asCon)

                    Dim lrno As Long = 0
                    ' The money header records mode 'C', two items for the two detail rows, and
                    ' the narration from message.moneyremarks with quotes escaped.
                    asSqlQry = "Insert into [money](mno, numberd,mop,mdate,noofitem,narration,SalesPersonNo,fromwhere,csno) values('" & moneynno & "',0,'C',#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,2,'" & asNarrationStr2.Replace("'", "''") & "',0,1," & moneynno & ")"

                    asRunInsertUpdateQuery(asSqlQry, asCon)

                    asSqlQry = ""
                    ' adjustvalue links the money number to the invoice number for the full
                    ' rounded amount.
                    asSqlQry = "Insert into adjustvalue (orderby,type,fromno,tono,amount,totype)values(1,15,'" & moneynno & "','" & invnos.Replace("'", "''") & "'," & labelNetAmount & ",'Distribution')"
                    asRunInsertUpdateQuery(asSqlQry, asCon)
                    asSqlQry = ""

                    ' For cash billing the invoice is saved as fully paid; for credit billing
                    ' auplabel3f stays 0.
                    auplabel3f = labelNetAmount
                End If
                Dim apporderno As String = ""
                ' asTable1 holds the current pass's order lines, and the app order number is taken
                ' from the first of them.
                apporderno = IIf(IsDBNull(asTable1.Rows(0)("apporderno")), "", asTable1.Rows(0)("apporderno"))


                asSqlQry = ""
                asSqlQry = "Select * from party  where pcode=" & partyCodeNo.ToString
                Dim dtPartyDetails As New DataTable
                dtPartyDetails = asFillDataTable(asSqlQry, asCon)
                Dim gstno As String = ""
                Dim gsttyp As Integer = 0
                Dim stateCD As String = ""
                Dim phone1 As String = ""
                Dim invtyp As Integer = 1
                Dim bilAddr2 As String = ""
                If dtPartyDetails.Rows.Count > 0 Then
                    gstno = dtPartyDetails.Rows(0)("bstno").ToString
                    gsttyp = Convert.ToInt16(dtPartyDetails.Rows(0)("gstintype"))
                    stateCD = dtPartyDetails.Rows(0)("statecode").ToString
                    phone1 = dtPartyDetails.Rows(0)("phone1").ToString
                    bilAddr2 = dtPartyDetails.Rows(0)("address2").ToString

                    ' invtype stays 1 when the party's state matches the company's and becomes 2
                    ' when they differ. It becomes 0 when the company has no state code. Without a
                    ' party row it stays 1 and the GST fields stay empty.
                    Dim nmCs As String = as_GetValue("select statecode from company", asCon)
                    If nmCs = "" Then
                        invtyp = 0
                    Else
                        If stateCD <> nmCs Then
                            invtyp = 2
                        End If
                    End If

                End If

                Dim salepersonnme11 As String = "0"

                ' The salesperson comes from the party's first orderin row for the date; a null
                ' value leaves "0".
                If IsDBNull(asTable.Rows(0)("salespersonno")) = False Then
                    salepersonnme11 = asTable.Rows(0)("salespersonno").ToString

                End If

                ' GROSS receives the rounded net total and TOTAL the sum of line amounts.
                ' INVOICETYPE stores the cash/credit setting, PAID the cash amount, CSNO the
                ' numeric part of the invoice number, INVTIME the current clock time and ORDERNO
                ' the party code text.
                asSqlQry = "INSERT INTO " & sdmi & " (INVNO,SERIESNAME,CSNO,INVDATE,INVTIME,PCODE,GROSS, NOITEM,PAID,TOTAL,REMARKS,INVOICETYPE,PRODWISETAX,PRODWISEDISCOUNT,ADDRESS1, ROUNDEDOFF,SALESPERSONNO,ORDERNO,INVMODE,BILLINGON,Phone1,bstno,GSTINTYPE,statecode,address2,invtype) VALUES('" & invnos.Replace("'", "''") & "','" & seriesInvSern.Replace("'", "''") & "'," & egInvSern & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#,#" & Format(Now, "hh:mm tt") & "#," & partyCodeNo & "," & labelNetAmount & "," & numberOfBill.ToString & "," & auplabel3f & "," & labelGrossAmount & ",'CONVERTED FROM APP ORDER -" & apporderno.Replace("'", "''") & "'," & asDefCashCredit & "," & labelTaxAmount & "," & asDisAmount & ",''," & asNetTotalAmount & "," & salepersonnme11 & " ,'" & str_partycode & "','A','SaleRate','" & phone1.Replace("'", "''") & "','" & gstno.Replace("'", "''") & "'," & gsttyp.ToString & ",'" & stateCD.Replace("'", "''") & "','" & bilAddr2.Replace("'", "''") & "'," & invtyp.ToString & ")"


                asRunInsertUpdateQuery(asSqlQry, asCon)

                asSqlQry = ""

                ' Header and detail rows are written before JK_AcceptSale is called with the
                ' invoice number; the user log then records the totals.
                obj_de.JK_AcceptSale(invnos)

                WriteOrderToSaleUserLog(invnos, asCon, labelNetAmount, labelTaxAmount, asDisAmount)

                ' The XXX row keyed by "SALE" plus the invoice number is deleted on both the
                ' accept and the reject path.
                asSqlQry = "DELETE * FROM XXX WHERE SNO='SALE" & invnos.Replace("'", "''") & "'"
                asRunInsertUpdateQuery(asSqlQry, asCon)
                asSqlQry = ""

                PartyGrSl = PartyGrSl + 1


                Dim tab18 As New DataTable

                ' asTable is reused here, so it no longer holds orderin rows after this point; the
                ' next pass reloads it.
                asSqlQry = "select * from invmaxno where itype='SALE' and iif(SeriesN is null,'',SeriesN)='" & seriesInvSern.Replace("'", "''") & "'"
                asTable = asFillDataTable(asSqlQry, asCon)


                Dim maxinvdate As Date

                If asTable.Rows.Count > 0 Then
                    maxinvdate = CDate(asTable.Rows(0)("maxinvdate"))

                    ' The series counter only moves forward in date. An invoice dated before the
                    ' stored maxinvdate leaves it unchanged, and a series with no row gets a new
                    ' one.
                    If CDate(maxinvdate) <= asInvDate Then
                        asSqlQry = "Update invmaxno set sno='" & egInvSern & "', MAXINVDATE=#" & Format(asInvDate, "MM\/dd\/yyyy") & "# where seriesn='" & seriesInvSern.Replace("'", "''") & "' and itype='SALE'"
                        asRunInsertUpdateQuery(asSqlQry, asCon)

                    End If


                Else
                    asSqlQry = "insert into invmaxno (itype,seriesn,sno,maxinvdate)values('SALE','" & seriesInvSern.Replace("'", "''") & "'," & egInvSern & ",#" & Format(asInvDate, "MM\/dd\/yyyy") & "#)"
                    asRunInsertUpdateQuery(asSqlQry, asCon)
                End If

                ' Invoice numbers are collected in creation order, one per billed party and
                ' vehicle pair.
                If asRetVal = "" Then
                    asRetVal = invnos
                Else
                    asRetVal += ", " & invnos

                End If
            Else
                ' The reserved number is released because no detail row was written for this pair.
                asSqlQry = "DELETE * FROM XXX WHERE SNO='SALE" & invnos.Replace("'", "''") & "'"
                asRunInsertUpdateQuery(asSqlQry, asCon)
                asSqlQry = ""

                obj_de.JK_RejectSale(invnos)
            End If
        Next
        ' asCon is closed before returning, so a caller that keeps using it must reopen it.
        asCon.Close()

        Return asRetVal
    End Function

End Class
End Namespace

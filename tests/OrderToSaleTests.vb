Imports pmsCommonNet4

Public Class OrderToSaleTests
    ' Orders as Make Order writes them for 10-01-2026 (order 1 RAMESH: milk 12 at 20, curd 5 at
    ' 28; order 2 SURESH: milk 20 at 19 on van 7), stock in one batch each, the company and its
    ' parameters.
    Friend Shared Sub AddOrders(ByVal db As TestDb)
        WebOrderTests.AddWebOrders(db)
        db.Exec("INSERT INTO company (cname, statecode, yearfrom, yearto) VALUES ('TEST CO', 27, ?, ?)", #4/1/2025#, #3/31/2027#)
        db.Exec("INSERT INTO parameter (decimalupto, negativebilling, multidiscount, nearexpirydays, autoschemesalefrom, defaultcashcredit) VALUES (2, 0, 0, 0, 0, 0)")
        db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (1, 'CASH', 2)")
        db.Exec("UPDATE party SET statecode = 27, gstintype = '1' WHERE pcode > 10")
        db.Exec("INSERT INTO stock (pno1, batchno, quantity, mrp, salerate, entdate) VALUES (101, 'B1', 100, 25, 20, ?), (102, 'B2', 100, 40, 30, ?)", #1/1/2026#, #1/1/2026#)
        db.Exec("INSERT INTO orderin (sno, [date], pcode, calculationon, noofitem, total, gross) VALUES (1, ?, 11, 'SaleRate', 2, 380, 399), (2, ?, 12, 'traderate', 1, 380, 399)", #1/10/2026#, #1/10/2026#)
        db.Exec("INSERT INTO orderindetail (sno, autoinc, productpos, pno1, quantity, rate, amount, mrp, taxper, tax, batchno, vehicleno, factoryno, releaseqty) VALUES (1, 1, 1, 101, 12, 20, 240, 25, 'GST5', 12, '.', 7, 1, 0), (1, 2, 2, 102, 5, 28, 140, 40, 'GST5', 7, '.', 0, 2, 0), (2, 3, 1, 101, 20, 19, 380, 25, 'GST5', 19, '.', 7, 1, 0)")
    End Sub

    ' The GST tax party and its columns in the sale tax table, and a godown holding the stock.
    Private Shared Sub AddTaxPartyAndGodown(ByVal db As TestDb)
        db.Exec("INSERT INTO party (pcode, pname, accounttype, status) VALUES (61, 'G.S.T 5', 20, 'Continue')")
        db.Exec("UPDATE taxplan SET account = 61, gsttype = 'IGST'")
        db.TaxExec("ALTER TABLE Sale_TaxAc ADD COLUMN [61_NET_SALE_G@S@T5] DOUBLE")
        db.TaxExec("ALTER TABLE Sale_TaxAc ADD COLUMN [61_G@S@T5] DOUBLE")
        db.Exec("INSERT INTO stockgodown (pno1, batchno, godownname, quantity) VALUES (101, 'B1', 'MAIN', 100), (102, 'B2', 'MAIN', 100)")
    End Sub

    ' O3 (batch-aware): orders 1 and 2 become invoices A1 and A2 priced from their batches, with
    ' tax, the discount master's credit discount for SURESH's milk, the released quantity, the
    ' stock and godown taken, the tax details in the tax database, the invoice numbers accepted
    ' in the pool and the user log.
    <Fact>
    Public Sub NormalConverterMakesInvoicesFromBatches()
        Using db As New TestDb()
            AddOrders(db)
            AddTaxPartyAndGodown(db)
            db.Exec("INSERT INTO discount (partycode, prodcode, companycode, groupname, statecode, fromamt, toamt, cash, credit) VALUES (12, 101, 0, '', 0, 0, 0, 5, 10)")
            Dim result As String = New asClsConvertOrderToSale().asConvertOrderToSale_New_Normal("1,2", db.Connection(), #1/10/2026#, #1/10/2026#, "A", -1, db.Connection())
            Assert.Equal("A1, A2", result)
            Assert.Equal({"A1 11 410 19.5", "A2 12 380 20"}, TestDb.Lines(db.Table("SELECT invno, pcode, gross, prodwisetax FROM sale ORDER BY invno")))
            Assert.Equal({"A1 101 B1 12 20 12 MAIN 0 0", "A1 102 B2 5 30 7.5 MAIN 0 0", "A2 101 B1 20 20 20 MAIN 10 40"}, TestDb.Lines(db.Table("SELECT invno, pno1, batchno, quantity, rate, tax, godownname, discountper, discount FROM saledetail ORDER BY invno, pno1")))
            Assert.Equal(0, db.Table("SELECT * FROM orderindetail WHERE releaseqty <> quantity").Rows.Count)
            Assert.Equal({68.0, 68.0}, db.Table("SELECT quantity FROM stock WHERE pno1 = 101 UNION ALL SELECT quantity FROM stockgodown WHERE pno1 = 101").Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r(0))).ToArray())
            Assert.Equal({"A1 101 240 12", "A1 102 150 7.5", "A2 101 360 20"}, TestDb.Lines(db.TaxTable("SELECT InvNo, pno1, [61_NET_SALE_G@S@T5], [61_G@S@T5] FROM Sale_TaxAc ORDER BY InvNo, pno1")))
            Assert.Equal(2, db.WaitForRows(2, "SELECT * FROM USERLOG WHERE Rtype = 'Convert Sale Order To Sale Invoice'").Rows.Count)
            Assert.Equal(3, db.WaitForRows(3, "SELECT * FROM UserLogProduct").Rows.Count)
        End Using
    End Sub

    ' O3 cash bill: with cash as the default, the receipt adds the bill to the party's own credit
    ' and to the cash party's debit, and both receipt lines carry the invoice date.
    <Fact>
    Public Sub CashBillPostsItsReceipt()
        Using db As New TestDb()
            AddOrders(db)
            AddTaxPartyAndGodown(db)
            db.Exec("UPDATE parameter SET defaultcashcredit = ?", True)
            db.Exec("UPDATE party SET credit = 100 WHERE pcode = 11")
            db.Exec("UPDATE party SET debit = 1000 WHERE pcode = 1")
            Assert.Equal("A1", New asClsConvertOrderToSale().asConvertOrderToSale_New_Normal("1", db.Connection(), #1/10/2026#, #1/12/2026#, "A", -1, db.Connection()))
            Assert.Equal({"1 1410 0", "11 0 510"}, TestDb.Lines(db.Table("SELECT pcode, debit, credit FROM party WHERE pcode IN (1, 11) ORDER BY pcode")))
            Assert.Equal({"Cr 11 410 12-01-2026 00:00:00", "Dr 1 410 12-01-2026 00:00:00"}, TestDb.Lines(db.Table("SELECT acctype, pcode, cramount + dramount, mdate FROM moneydetail ORDER BY acctype")))
            ' The user log is written in the background; the test waits for it before its database goes.
            Assert.Equal(2, db.WaitForRows(2, "SELECT * FROM UserLogProduct").Rows.Count)
        End Using
    End Sub

    ' What every converter leaves: its invoices (number, party, gross), their lines (product,
    ' quantity, rate, godown), every order line released, one user-log row per invoice and a
    ' product row per line.
    Private Shared Sub AssertConverted(ByVal db As TestDb, ByVal invoices As String(), ByVal lines As String())
        Assert.Equal(invoices, TestDb.Lines(db.Table("SELECT invno, pcode, gross FROM sale ORDER BY invno")))
        Assert.Equal(lines, TestDb.Lines(db.Table("SELECT invno, pno1, quantity, rate, godownname FROM saledetail ORDER BY invno, pno1")))
        Assert.Equal(0, db.Table("SELECT * FROM orderindetail WHERE releaseqty <> quantity").Rows.Count)
        Assert.Equal(invoices.Length, db.WaitForRows(invoices.Length, "SELECT * FROM USERLOG WHERE Rtype = 'Convert Sale Order To Sale Invoice'").Rows.Count)
        Assert.Equal(lines.Length, db.WaitForRows(lines.Length, "SELECT * FROM UserLogProduct").Rows.Count)
    End Sub

    ' O3 party-wise: the party's orders of the day become one invoice at the order rates, in the
    ' party's default bill series (type 1 with a BSTNO, else type 2), with the discount of the
    ' party's state (party, district, area, state) for the product: SURESH's milk 20 x 19 = 380
    ' less 9 % (34.2), tax 5 % before the discount (19), gross 364.8 rounded to 365.
    <Fact>
    Public Sub PartyWiseConverterMakesOneInvoice()
        Using db As New TestDb()
            AddOrders(db)
            AddTaxPartyAndGodown(db)
            db.Exec("INSERT INTO billseries (billtype, invoicetype, seriesname) VALUES ('SALE', 1, 'GT'), ('SALE', 2, 'RT')")
            db.Exec("UPDATE party SET bstno = '27AAA', partydistrict = 11 WHERE pcode = 12")
            db.Exec("INSERT INTO state (stateno) VALUES (27)")
            db.Exec("INSERT INTO area (areano, stateno) VALUES (1, 27)")
            db.Exec("INSERT INTO district (districtno, areano) VALUES (11, 1)")
            db.Exec("INSERT INTO discount (prodcode, statecode, credit) VALUES (101, 27, 9)")
            Assert.Equal("RT1,GT1", New asClsConvertOrderToSale().asConvertOrderToSale("11,12", db.Connection(), #1/10/2026#))
            AssertConverted(db, {"GT1 12 365", "RT1 11 399"}, {"GT1 101 20 19 MAIN", "RT1 101 12 20 MAIN", "RT1 102 5 28 MAIN"})
            Assert.Equal({"GT1 101 9 34.2 19", "RT1 101 0 0 12", "RT1 102 0 0 7"}, TestDb.Lines(db.Table("SELECT invno, pno1, discountper, discount, tax FROM saledetail ORDER BY invno, pno1")))
        End Using
    End Sub

    ' O3 order-wise: each order becomes an invoice of series B.
    <Fact>
    Public Sub OrderWiseConverterMakesAnInvoicePerOrder()
        Using db As New TestDb()
            AddOrders(db)
            AddTaxPartyAndGodown(db)
            Assert.Equal("B1,B2", New asClsConvertOrderToSale().asConvertOrderToSale_PartyOrdWise("1,2", db.Connection(), #1/10/2026#, "B"))
            AssertConverted(db, {"B1 11 399", "B2 12 399"}, {"B1 101 12 20 MAIN", "B1 102 5 28 MAIN", "B2 101 20 19 MAIN"})
        End Using
    End Sub

    ' O3 from the number pool: each order becomes an invoice numbered by pmsEssGbNet4.Main (N1),
    ' and the pool moves on once they are accepted.
    <Fact>
    Public Sub PoolConverterTakesAndAcceptsInvoiceNumbers()
        Using db As New TestDb()
            AddOrders(db)
            AddTaxPartyAndGodown(db)
            Assert.Equal("Order No: 1 --> C1, Order No: 2 --> C2", New asClsConvertOrderToSale().asConvertOrderToSale_New("1,2", db.Connection(), #1/10/2026#, #1/10/2026#, "C", -1, db.Connection()))
            AssertConverted(db, {"C1 11 399", "C2 12 399"}, {"C1 101 12 20 MAIN", "C1 102 5 28 MAIN", "C2 101 20 19 MAIN"})
            Assert.Equal("C3", New pmsEssGbNet4.Main().pmsGenerateInvoiceNoString(db.ConStr, db.ConStr, "C", #1/10/2026#, "123456"))
        End Using
    End Sub

    ' O3 vehicle-wise: one invoice per party and vehicle.
    <Fact>
    Public Sub VehicleConverterMakesAnInvoicePerPartyAndVehicle()
        Using db As New TestDb()
            AddOrders(db)
            AddTaxPartyAndGodown(db)
            Assert.Equal("V1, V2, V3", New asClsConvertOrderToSale().asConvertOrderToSale_New_VehicleWise_280218("1,2", db.Connection(), #1/10/2026#, #1/10/2026#, "V", -1, db.Connection()))
            AssertConverted(db, {"V1 11 147", "V2 11 252", "V3 12 399"}, {"V1 102 5 28 MAIN", "V2 101 12 20 MAIN", "V3 101 20 19 MAIN"})
        End Using
    End Sub

    ' O2: the host's order-to-sale screen lists the day's orders and converts the ticked ones.
    <Fact>
    Public Sub OrderToSaleScreenConvertsTickedOrders()
        Using db As New TestDb()
            AddOrders(db)
            Call New xmlUtility().pmsShowComfed(db.ConStr, 1, db.ConStr)
            Dim f As pmsFrmOderInToSale = Application.OpenForms.OfType(Of pmsFrmOderInToSale)().Single()
            Try
                f.dtpDate.Value = #1/10/2026#
                f.dtpInvDate.Value = #1/10/2026#
                f.txtSeries.Text = "A"
                f.btnShow.PerformClick()
                Assert.Equal(2, f.dg.Rows.Count)
                f.dg.Rows(1).Cells("Convert").Value = False
                Using d As New Dialogs(DialogResult.OK)
                    f.btnConvert.PerformClick()
                    Assert.Empty(d.Seen)
                End Using
                Assert.Equal("Invoices: A1", f.lblStatus.Text)
                Assert.Equal({"A1 11"}, TestDb.Lines(db.Table("SELECT invno, pcode FROM sale")))
                Assert.Equal(1, f.dg.Rows.Count)
                Assert.Equal(2, db.WaitForRows(2, "SELECT * FROM UserLogProduct").Rows.Count)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' O4: ShowData lays out the orders for a host and reports Convert or Skip.
    <Fact>
    Public Sub ShowDataReportsConvertAndSkip()
        Dim orders As New DataTable
        For i As Integer = 0 To 7
            orders.Columns.Add("C" & i)
        Next
        orders.Rows.Add("1", "RAMESH", "", "", "", "", "", "")
        For Each button In {"btnConvert", "btnSkip"}
            Dim f As New ShowData With {.formType = "CONVERTORDERTOSALE", .dataforshow = orders}
            f.Show()
            Assert.Equal(195, CType(f.Controls.Find("dgvShowRecords", True)(0), DataGridView).Columns(1).Width)
            CType(f.Controls.Find(button, True)(0), Button).PerformClick()
            Assert.Equal(button = "btnConvert", f.IsConvert)
            f.Dispose()
        Next
    End Sub

    ' T1: the tax of 12 at 20 (MRP 25, 3 free) under a plan on the rate, on the MRP, inclusive in
    ' the MRP, tax on tax, per unit, and on the rate with the free quantity.
    <Fact>
    Public Sub TaxFollowsThePlan()
        Using db As New TestDb()
            db.Exec("INSERT INTO taxplan (taxname, orderby, taxsur, afterbefore, taxonrate, taxonfree, calculateon, percent, taxinqty) VALUES ('R', 1, 1, 0, 1, 0, 2, 5, 0), ('M', 1, 1, 0, 2, 0, 2, 5, 0), ('I', 1, 1, 0, 3, 0, 2, 5, 0), ('T', 1, 1, 0, 1, 0, 2, 10, 0), ('T', 2, 2, 0, 1, 0, 1, 10, 0), ('Q', 1, 1, 0, 1, 0, 2, 0, 2), ('F', 1, 1, 0, 1, 1, 2, 5, 0)")
            Common.ADOStrcnn = db.ConStr
            Common.tblTaxDetails = Nothing
            Assert.Equal({"R 12", "M 15", "I 14.29", "T 50.4", "Q 24", "F 15"}, {"R", "M", "I", "T", "Q", "F"}.Select(Function(p) p & " " & Math.Round(CDbl(Common.TaxCal_NET(20, 25, 12, 3, 0, p, 0, 0, 0, 0)), 2)).ToArray())
            ' A surcharge row (TaxSur 3) posted to its own account adds nothing to that account,
            ' not the tax of the row before it.
            db.Exec("INSERT INTO taxplan (taxname, orderby, taxsur, afterbefore, taxonrate, taxonfree, calculateon, percent, taxinqty, account) VALUES ('S', 1, 1, 0, 1, 0, 2, 10, 0, 21), ('S', 2, 3, 0, 1, 0, 2, 5, 0, 22)")
            Assert.Equal({24.0, 0.0}, {21, 22}.Select(Function(a) CDbl(Common.TaxCal_NET(20, 25, 12, 3, 0, "S", 0, a, 0, 0))).ToArray())
        End Using
    End Sub
End Class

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
    ' tax, the released quantity, the stock and godown taken, the tax details in the tax database,
    ' the invoice numbers accepted in the pool and the user log.
    <Fact>
    Public Sub NormalConverterMakesInvoicesFromBatches()
        Using db As New TestDb()
            AddOrders(db)
            AddTaxPartyAndGodown(db)
            Dim result As String = New asClsConvertOrderToSale().asConvertOrderToSale_New_Normal("1,2", db.Connection(), #1/10/2026#, #1/10/2026#, "A", -1, db.Connection())
            Assert.Equal("A1, A2", result)
            Assert.Equal({"A1 11 410 19.5", "A2 12 420 20"}, db.Table("SELECT invno, pcode, gross, prodwisetax FROM sale ORDER BY invno").Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray)).ToArray())
            Assert.Equal({"A1 101 B1 12 20 12 MAIN", "A1 102 B2 5 30 7.5 MAIN", "A2 101 B1 20 20 20 MAIN"}, db.Table("SELECT invno, pno1, batchno, quantity, rate, tax, godownname FROM saledetail ORDER BY invno, pno1").Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray)).ToArray())
            Assert.Equal(0, db.Table("SELECT * FROM orderindetail WHERE releaseqty <> quantity").Rows.Count)
            Assert.Equal({68.0, 68.0}, db.Table("SELECT quantity FROM stock WHERE pno1 = 101 UNION ALL SELECT quantity FROM stockgodown WHERE pno1 = 101").Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r(0))).ToArray())
            Assert.Equal({"A1 101 240 12", "A1 102 150 7.5", "A2 101 400 20"}, db.TaxTable("SELECT InvNo, pno1, [61_NET_SALE_G@S@T5], [61_G@S@T5] FROM Sale_TaxAc ORDER BY InvNo, pno1").Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray)).ToArray())
            Assert.Equal(2, db.WaitForRows(2, "SELECT * FROM USERLOG WHERE Rtype = 'Convert Sale Order To Sale Invoice'").Rows.Count)
        End Using
    End Sub
End Class

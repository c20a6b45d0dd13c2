Imports pmsCommonNet4

Public Class WebOrderTests
    ' Two parties' web orders for 10-01-2026 (W1 RAMESH: milk 10, curd 5; W2 SURESH: milk 20 at a
    ' web rate of 19, curd 4), products made in two factories, a van for the north factory and for
    ' SURESH, SURESH billed on traderate, RAMESH's own rate for curd, 5% GST.
    Friend Shared Sub AddWebOrders(ByVal db As TestDb)
        db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (11, 'RAMESH', 1)")
        db.Exec("INSERT INTO party (pcode, pname, accounttype, billingon) VALUES (12, 'SURESH', 1, 'traderate')")
        db.Exec("INSERT INTO product (pno1, pname, salerate, traderate, mrp, noofcase, saletax) VALUES (101, 'MILK', 20, 18, 25, 10, 'GST5')")
        db.Exec("INSERT INTO product (pno1, pname, salerate, traderate, mrp, noofcase, saletax) VALUES (102, 'CURD', 30, 27, 40, 10, 'GST5')")
        db.Exec("INSERT INTO taxplan (taxname, orderby, taxsur, afterbefore, taxonrate, taxonfree, calculateon, percent) VALUES ('GST5', 1, 1, 0, 1, 0, 2, 5)")
        db.Exec("INSERT INTO PartyDetailRate (pcode, product, rate) VALUES (11, 102, 28)")
        db.Exec("INSERT INTO webordercount (sno, sname) VALUES (1, 'COUNTER A')")
        db.Exec("INSERT INTO factoryMaster (sno, sname) VALUES (1, 'NORTH')")
        db.Exec("INSERT INTO factoryMaster (sno, sname) VALUES (2, 'SOUTH')")
        db.Exec("INSERT INTO FactoryProductDetails (sno, pno1) VALUES (1, 101)")
        db.Exec("INSERT INTO FactoryProductDetails (sno, pno1) VALUES (2, 102)")
        db.Exec("INSERT INTO vehiclemaster (sno, vehicleno, vehiclename) VALUES (1, 7, 'VAN7')")
        db.Exec("INSERT INTO factoryvehicledetail (sno, vehicleno, vehiclename) VALUES (1, 7, 'VAN7')")
        db.Exec("INSERT INTO VehiclePartyDetails (pcode, sno) VALUES (12, 1)")
        For Each o In {New Object() {"W1", 11, 1}, New Object() {"W2", 12, 2}}
            db.Exec("INSERT INTO weborder (custordid, pcode, sno, fordate, webordercounter, ordershift) VALUES (?, ?, ?, ?, 1, 0)", o(0), o(1), o(2), #1/10/2026#)
        Next
        db.Exec("INSERT INTO weborderdetail (custordid, pno1, qty, salerate) VALUES ('W1', 101, 10, 0), ('W1', 102, 5, 0), ('W2', 101, 20, 19), ('W2', 102, 4, 0)")
    End Sub

    ' The form for the day's web orders, shown as the host opens it.
    Friend Shared Function ShowDay(ByVal db As TestDb) As pmsCalvotix
        Call New xmlUtility().pmsShowComfed(db.ConStr, 0)
        Dim f As pmsCalvotix = Application.OpenForms.OfType(Of pmsCalvotix)().Last()
        f.dtPick.Value = #1/10/2026#
        f.btnShow.PerformClick()
        Return f
    End Function

    ' A control's own event, as a mouse click raises it.
    Friend Shared Sub Raise(ByVal control As Control, ByVal onEvent As String, ByVal e As EventArgs)
        control.GetType().GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(control, {e})
    End Sub

    Private Shared Function Cells(ByVal f As pmsCalvotix, ByVal row As Integer) As String
        Return String.Join("|", Enumerable.Range(0, f.dg.ColumnCount).Select(Function(c) CStr(f.dg.Rows(row).Cells(c).Value)))
    End Function

    ' O1: the day's web orders in the grid, a quantity edited with the totals following, a vehicle
    ' set from the right-click menu after Validate marked it missing, the estimate, the draft saved
    ' and loaded back in a new form, and Make Order writing one order per party and factory, priced
    ' from the web order, the party's own rate, the billing column or the sale rate.
    <Fact>
    Public Sub WebOrdersBecomeOrdersPerPartyAndFactory()
        Using db As New TestDb()
            AddWebOrders(db)
            Dim f As pmsCalvotix = ShowDay(db)
            Try
                Assert.Equal(5, f.dg.RowCount)
                Assert.Equal("CURD|102|9|5|SOUTH||4|SOUTH|VAN7", Cells(f, 1))
                Assert.Equal("MILK|101|30|10|NORTH|VAN7|20|NORTH|VAN7", Cells(f, 2))
                Assert.Equal("39", CStr(f.dg.Rows(4).Cells(2).Value))

                f.dg.CurrentCell = f.dg(3, 2)
                f.dg(3, 2).Value = 12
                f.dg.CurrentCell = f.dg(0, 2)
                Assert.Equal({"32", "17", "41"}, {CStr(f.dg(2, 2).Value), CStr(f.dg(3, 4).Value), CStr(f.dg(2, 4).Value)})

                Using New Dialogs(DialogResult.OK)
                    f.btnValidate.PerformClick()
                End Using
                Assert.Equal(Drawing.Color.Red, f.dg(5, 1).Style.BackColor)
                Raise(f.dg, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(5, 1, 5, 5, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)))
                Raise(f.cmsVehicle, "OnItemClicked", New ToolStripItemClickedEventArgs(f.cmsVehicle.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "VAN7")))
                Assert.Equal("VAN7", CStr(f.dg(5, 1).Value))

                f.btnUpdateWebOrder.PerformClick()
                Assert.Equal({"1,RAMESH,SOUTH,VAN7,CURD,5", "2,RAMESH,NORTH,VAN7,MILK,12", "3,SURESH,SOUTH,VAN7,CURD,4", "4,SURESH,NORTH,VAN7,MILK,20"}, f.dg3.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToArray())

                Using New Dialogs(DialogResult.OK)
                    f.btnSave.PerformClick()
                End Using
                Assert.Equal(4, db.Table("SELECT * FROM Webordersaved WHERE partycode > 0").Rows.Count)
            Finally
                f.Close()
                f.Dispose()
            End Try
            Using New Dialogs(DialogResult.Yes)
                f = ShowDay(db)
            End Using
            Try
                Assert.Equal("&Modify", f.btnSave.Text)
                Assert.Equal("MILK|101|32|12|NORTH|VAN7|20|NORTH|VAN7", Cells(f, 2))

                Using New Dialogs(DialogResult.Yes)
                    f.btnMakeOrder.PerformClick()
                End Using
                Dim lines As DataTable = db.Table("SELECT o.pcode, d.factoryno, d.pno1, d.quantity, d.rate, d.tax FROM orderin o INNER JOIN orderindetail d ON o.sno = d.sno ORDER BY o.pcode, d.pno1")
                Assert.Equal({"11 1 101 12 20 12", "11 2 102 5 28 7", "12 1 101 20 19 19", "12 2 102 4 27 5.4"}, TestDb.Lines(lines))
                Assert.Equal(4, db.Table("SELECT DISTINCT sno FROM orderin").Rows.Count)
                Assert.Equal(0, db.Table("SELECT * FROM weborder WHERE orderinno IS NULL").Rows.Count)
                Assert.Equal(4, db.Table("SELECT * FROM Webordersaved WHERE partycode > 0").Rows.Count)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' An order unticked in row 0 is left out of Make Order and stays an unconverted web order.
    <Fact>
    Public Sub UntickedOrderIsNotMade()
        Using db As New TestDb()
            AddWebOrders(db)
            Dim f As pmsCalvotix = ShowDay(db)
            Try
                f.dg(3, 0).Value = False
                Using New Dialogs(DialogResult.Yes)
                    f.btnMakeOrder.PerformClick()
                End Using
                Assert.Equal({12L, 12L}, db.Table("SELECT pcode FROM orderin").Rows.Cast(Of DataRow)().Select(Function(r) CLng(r(0))).ToArray())
                Assert.Equal("W1", CStr(db.Table("SELECT custordid FROM weborder WHERE orderinno IS NULL").Rows(0)(0)))
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' A party's order of the day that is partly invoiced (ReleaseQty) is not overwritten, even
    ' when the overwrite is confirmed.
    <Fact>
    Public Sub InvoicedOrderIsNotOverwritten()
        Using db As New TestDb()
            AddWebOrders(db)
            db.Exec("INSERT INTO orderin (sno, [date], pcode) VALUES (1, ?, 11)", #1/10/2026#)
            db.Exec("INSERT INTO orderindetail (sno, pno1, quantity, releaseqty) VALUES (1, 101, 10, 5)")
            Dim f As pmsCalvotix = ShowDay(db)
            Try
                f.dg(5, 1).Value = "VAN7"
                Using answers As New Dialogs(DialogResult.Yes)
                    f.btnMakeOrder.PerformClick()
                    Assert.Equal(3, answers.Seen.Count)
                End Using
                Assert.Equal(1, db.Table("SELECT * FROM orderin").Rows.Count)
                Assert.Equal(2, db.Table("SELECT * FROM weborder WHERE orderinno IS NULL").Rows.Count)
            Finally
                f.Close()
            End Try
        End Using
    End Sub
End Class

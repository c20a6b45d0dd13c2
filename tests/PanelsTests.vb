Imports System.Threading
Imports AxMSHierarchicalFlexGridLib
Imports pmsCommonNet4

''' <summary>
''' Each test builds its own TestDb, sets the parameter2 switch a panel reads, then runs that panel
''' through Fill or Drawn. Those hand it a fresh grid or Chart and wait for the result before the
''' assertions read it.
''' </summary>
Public Class PanelsTests
    ' Starts a panel on a grid as a host's form does (a thread with the WinForms context) and
    ' pumps the messages until the worker's completion has laid out the grid (Cols leaves 7).
    Private Shared Function Fill(ByVal start As Action(Of AxMSHFlexGrid)) As AxMSHFlexGrid
        ' The grid starts visible and 7 by 7. A False Visible afterwards therefore proves the
        ' panel hid it, and Fill's done test (Cols <> 7) only passes once the panel has reshaped
        ' the grid.
        Dim grid As New AxMSHFlexGrid With {.Rows = 7, .Cols = 7, .Visible = True}
        ' If the panel never changes Cols, Run stops at its deadline and the grid comes back as it
        ' stands, so the assertions still run and fail rather than hang.
        Run(Sub() start(grid), Function() grid.Cols <> 7)
        Return grid
    End Function

    ''' <summary>
    ''' Installing a WindowsFormsSynchronizationContext makes work that the started code posts back
    ''' arrive as window messages. The loop below then delivers those messages with DoEvents on this
    ''' same thread.
    ''' </summary>
    Private Shared Sub Run(ByVal start As Action, ByVal done As Func(Of Boolean))
        ' The current context is kept so that the Finally block can put it back even when start
        ' throws; otherwise later tests on this thread would inherit the WinForms context.
        Dim previous As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Try
            start()
            ' The ten-second deadline bounds the wait. When done never turns true, the loop simply
            ' ends and the caller's assertions report the failure.
            Dim deadline As Date = Now.AddSeconds(10)
            While Not done() AndAlso Now < deadline
                ' DoEvents runs the queued messages, including any posted completion. The 20 ms
                ' sleep keeps the loop from spinning while nothing is queued.
                Application.DoEvents()
                Thread.Sleep(20)
            End While
        Finally
            SynchronizationContext.SetSynchronizationContext(previous)
        End Try
    End Sub

    ' The chart a host hands in, as the code drives it late-bound: the label and sum of each row.
    Public Class Chart
        ''' <summary>
        ''' Visible is Object, not Boolean, so it starts as Nothing. Drawn can then tell that the
        ''' chart code has set it at all, whether to True or to False.
        ''' </summary>
        Public Property Visible As Object
        Public Property Width As Long
        Public Property ToolTipText As String
        Public Property RowCount As Integer
        Public Property ColumnCount As Integer
        Public Property Column As Integer
        Public Property Row As Integer
        ''' <summary>
        ''' Rows is keyed by the current Row. A SortedDictionary returns Values in row order
        ''' whatever order the rows were written in.
        ''' </summary>
        Public ReadOnly Rows As New SortedDictionary(Of Integer, String)
        ''' <summary>
        ''' Plot is one Style instance. Because every Style navigation member returns Me, any chain
        ''' of calls ends on this object, and the tests read LocationType and Orientation straight
        ''' off c.Plot.
        ''' </summary>
        Public ReadOnly Plot As New Style()
        Public WriteOnly Property RowLabel As String
            Set(ByVal value As String)
                ' Setting RowLabel starts the current row's text and replaces anything already
                ' stored for that Row.
                Rows(Row) = value
            End Set
        End Property
        Public WriteOnly Property Data As Double
            Set(ByVal value As Double)
                ' Data appends a space and the value to the current row, so label "4-25" followed
                ' by 1500 gives "4-25 1500". The row must already have a label, because the &=
                ' reads Rows(Row) first and a SortedDictionary throws on a missing key.
                Rows(Row) &= " " & value
            End Set
        End Property
    End Class

    ' Plot.SeriesCollection(n).DataPoints(-1).DataPointLabel(.TextLayout): one object keeps the style.
    Public Class Style
        Public Property LocationType As Integer
        Public Property Orientation As Integer
        ''' <summary>
        ''' The index is ignored, so every series and data point leads back to the same Style.
        ''' </summary>
        Public Function SeriesCollection(ByVal n As Integer) As Style
            Return Me
        End Function
        Public Function DataPoints(ByVal n As Integer) As Style
            Return Me
        End Function
        Public ReadOnly Property DataPointLabel As Style
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property TextLayout As Style
            Get
                Return Me
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Drawn mirrors Fill for charts: it hands a new Chart to start and pumps messages until
    ''' Visible has been assigned.
    ''' </summary>
    Private Shared Function Drawn(ByVal start As Action(Of Chart)) As Chart
        Dim c As New Chart()
        Run(Sub() start(c), Function() c.Visible IsNot Nothing)
        Return c
    End Function

    ' The financial year 2025-26 with the chart switched on at width 6000.
    Private Shared Sub AddYearAndChartSwitch(ByVal db As TestDb)
        ' yearfrom and yearto bound the financial year that the charts sum over.
        db.Exec("INSERT INTO company (cname, yearfrom, yearto) VALUES ('TEST CO', ?, ?)", #4/1/2025#, #3/31/2026#)
        ' fieldvalue1 1 switches the chart on, and the width comes from the text '6000' in
        ' filedvalue2; the sale chart test expects Width 6000.
        db.Exec("INSERT INTO parameter2 (fieldname1, fieldvalue1, filedvalue2) VALUES ('CPANELCHART', 1, '6000')")
    End Sub

    ' C1: the year's sales summed by month (April's two, January's one; May 2026 is next year).
    <Fact>
    Public Sub FinancialYearSaleChart()
        Using db As New TestDb()
            AddYearAndChartSwitch(db)
            ' S1 and S2 fall in April 2025 (1000 + 500 = 1500) and S3 in January 2026 (700). S4,
            ' on 10 May 2026, lies after yearto, so only two month rows appear.
            db.Exec("INSERT INTO sale (invno, invdate, gross) VALUES ('S1', ?, 1000), ('S2', ?, 500), ('S3', ?, 700), ('S4', ?, 900)", #4/15/2025#, #4/20/2025#, #1/10/2026#, #5/10/2026#)
            Dim c = Drawn(Sub(ch) Call New clsClientInformation().asShowFinYearSaleGraph(db.ConStr, ch))
            Assert.True(CBool(c.Visible))
            Assert.Equal({"4-25 1500", "1-26 700"}, c.Rows.Values.ToArray())
            ' RowCount 2 matches the two months with sales; LocationType 1 and Orientation 2 are
            ' the label layout the code sets through the Plot chain.
            Assert.Equal({6000L, 2, 1, 2}, {c.Width, c.RowCount, c.Plot.LocationType, c.Plot.Orientation})
        End Using
    End Sub

    ' C2: the year's purchases summed by month.
    <Fact>
    Public Sub FinancialYearPurchaseChart()
        Using db As New TestDb()
            AddYearAndChartSwitch(db)
            ' The 31 March 2025 purchase lies before yearfrom. The two June purchases sum to 200 +
            ' 400 = 600 under "6-25".
            db.Exec("INSERT INTO purchase (sno, sdate, gross) VALUES (1, ?, 300), (2, ?, 200), (3, ?, 400)", #3/31/2025#, #6/1/2025#, #6/30/2025#)
            Dim c = Drawn(Sub(ch) Call New clsClientInformation().asShowFinYearPurchaseGraph(db.ConStr, ch))
            Assert.Equal({"6-25 600"}, c.Rows.Values.ToArray())
            Assert.Equal("Current Financial Year Purchase Chart.", c.ToolTipText)
        End Using
    End Sub

    ' The grid's rows, each as its cells joined by "|".
    Private Shared Function Cells(ByVal grid As AxMSHFlexGrid) As String()
        ' Every cell is read through get_TextMatrix, and each row's cells are joined with "|", so
        ' a one-row, two-column grid reads e.g. "ORDER: 1|PACKING: 1".
        Return Enumerable.Range(0, grid.Rows).Select(Function(r) String.Join("|", Enumerable.Range(0, grid.Cols).Select(Function(c) grid.get_TextMatrix(r, c)))).ToArray()
    End Function

    ''' <summary>
    ''' Party 11 has a credit limit of 50000 and party 12 has 0; the credit limit test relies on
    ''' that difference.
    ''' </summary>
    Private Shared Sub AddPartyAndProducts(ByVal db As TestDb)
        db.Exec("INSERT INTO party (pcode, pname, phone1, creditlimit) VALUES (11, 'RAMESH', '9876543210', 50000), (12, 'SURESH', '9123456780', 0)")
        db.Exec("INSERT INTO product (pno1, pname) VALUES (101, 'MILK'), (102, 'CURD')")
    End Sub

    ' I1: one order line still pending (10 ordered, 4 released) and one pack line not converted;
    ' switch 3 counts both for the party, switch 1 only the orders, and party 0 means all parties.
    <Fact>
    Public Sub PendingOrdersAndChallans()
        Using db As New TestDb()
            AddPartyAndProducts(db)
            db.Exec("INSERT INTO orderin (sno, pcode, [date]) VALUES (1, 11, ?)", #1/10/2026#)
            ' The line for 101 is pending (10 ordered, 4 released) and the line for 102 is fully
            ' released. Order 1 therefore counts once as pending.
            db.Exec("INSERT INTO orderindetail (sno, pno1, quantity, releaseqty) VALUES (1, 101, 10, 4), (1, 102, 5, 5)")
            db.Exec("INSERT INTO pack (invno, pcode, invdate, entrytype) VALUES ('P1', 11, ?, ?)", #1/9/2026#, True)
            ' Pack P1 has convqty 0, so it is the one pack line not yet converted.
            db.Exec("INSERT INTO packdetail (invno, pno1, quantity, freequantity, repqty, convqty) VALUES ('P1', 101, 6, 0, 0, 0)")
            db.Exec("INSERT INTO parameter2 (fieldname1, fieldvalue1) VALUES ('SHOWPENDINGORDER', 3)")
            Dim grid = Fill(Sub(g) Call New clsSmallUtilities().asShowPendingOrderAndChallan(11, #1/15/2026#, db.ConStr, g, "SALE"))
            Assert.True(grid.Visible)
            Assert.Equal({"ORDER: 1|PACKING: 1"}, Cells(grid))
            ' With both counts shown, the width splits evenly, 1545 per column. Under switch 1
            ' below, the single column takes 3090 = 2 × 1545 and the second gets 0.
            Assert.Equal({1545, 1545}, {grid.get_ColWidth(0), grid.get_ColWidth(1)})
            db.Exec("UPDATE parameter2 SET fieldvalue1 = 1")
            ' Party 0 asks for every party, which the panel labels "ORD ALL".
            grid = Fill(Sub(g) Call New clsSmallUtilities().asShowPendingOrderAndChallan(0, #1/15/2026#, db.ConStr, g, "SALE"))
            Assert.Equal({"ORD ALL: 1|"}, Cells(grid))
            Assert.Equal({3090, 0}, {grid.get_ColWidth(0), grid.get_ColWidth(1)})
        End Using
    End Sub

    ' I2: the last three sales, newest first, as invoice and gross over party and phone; without
    ' the phone, "INV:"/"GR:" over the party.
    <Fact>
    Public Sub LastInvoicesWithGross()
        Using db As New TestDb()
            AddPartyAndProducts(db)
            For i As Integer = 1 To 5
                ' Odd i go to party 11 and even i to party 12, dated 11 to 15 January. Gross is
                ' 1000 × i + 0.6, so S5 carries 5000.6 and is shown as 5001 (or "GR: 5001.00" in
                ' the other layout).
                db.Exec("INSERT INTO sale (invno, pcode, invdate, invtime, gross) VALUES (?, ?, ?, ?, ?)", "S" & i, If(i Mod 2 = 0, 12, 11), #1/10/2026#.AddDays(i), "10:00", 1000 * i + 0.6)
            Next
            ' filedusedname '3' sets how many sales are shown; each sale takes two grid rows,
            ' giving six rows.
            db.Exec("INSERT INTO parameter2 (fieldname1, fieldvalue1, filedusedname) VALUES ('LASTINVGROSS', 1, '3')")
            Dim grid = Fill(Sub(g) Call New clsSmallUtilities().asShowLastFinishedInvoiceAndGross(db.ConStr, g, "SALE", "ADMIN"))
            Assert.True(grid.Visible)
            Assert.Equal({"S5|5001", "RAMESH|9876543210", "S4|4001", "SURESH|9123456780", "S3|3001", "RAMESH|9876543210"}, Cells(grid))
            ' The extra False argument selects the layout without the phone, which labels cells
            ' "INV:", "GR:" and "PARTY:".
            grid = Fill(Sub(g) Call New clsSmallUtilities().asShowLastFinishedInvoiceAndGross(db.ConStr, g, "SALE", "ADMIN", False))
            Assert.Equal({"INV: S5|GR: 5001.00", "PARTY: RAMESH|PARTY: RAMESH"}, Cells(grid).Take(2).ToArray())
        End Using
    End Sub

    ' I3: two credit notes of this quarter return 5 and 7 of MILK (an older one is left out):
    ' total 12, 6 a note, and the caption names the window and the product.
    <Fact>
    Public Sub PartyProductReturns()
        Using db As New TestDb()
            AddPartyAndProducts(db)
            ' Dates are taken from Now so the three-month window holds whenever the test runs. C1
            ' is today, C2 is 20 days back, and C0 is a year back, outside the window.
            db.Exec("INSERT INTO credit (creditno, pcode, creditdate) VALUES ('C1', 11, ?), ('C2', 11, ?), ('C0', 11, ?)", Now.Date, Now.Date.AddDays(-20), Now.Date.AddYears(-1))
            ' C1 and C2 count despite their different status values; 5 + 7 = 12 returned over two
            ' notes gives an average of 6.
            db.Exec("INSERT INTO creditdetail (creditno, pno1, quantity, amount, status) VALUES ('C1', 101, 5, 100, 'E'), ('C2', 101, 7, 140, 'F'), ('C0', 101, 9, 180, 'E')")
            db.Exec("INSERT INTO parameter2 (fieldname1, fieldvalue1, filedvalue2) VALUES ('SHOWCREDITPROD', 2, '3')")
            Dim grid = Fill(Sub(g) Call New clsSmallUtilities().asShowPartyProductCreditInfo(db.ConStr, g, 11, 101, "MILK"))
            Assert.True(grid.Visible)
            Assert.Equal({"RETURN INFO|12|6"}, Cells(grid))
            Assert.Equal("Last 3 Months CREDIT NOTE Return [Total Quantity and Average] of Product MILK by Party.", grid.ToolTipText)
        End Using
    End Sub

    ' I4: two of RAMESH's quotations are not yet converted (no invoice or an empty one).
    <Fact>
    Public Sub PendingQuotations()
        Using db As New TestDb()
            AddPartyAndProducts(db)
            ' Q1 (NULL) and Q2 (empty) count as pending. Q3 already has an invoice and Q4 belongs
            ' to party 12, giving 2.
            db.Exec("INSERT INTO quotation (invno, pcode, convertedinvno) VALUES ('Q1', 11, NULL), ('Q2', 11, ''), ('Q3', 11, 'S5'), ('Q4', 12, NULL)")
            db.Exec("INSERT INTO parameter2 (fieldname1, fieldvalue1) VALUES ('SHOWPENDINGQUOTATION', 1)")
            Dim grid = Fill(Sub(g) Call New clsSmallUtilities().asShowPendingQuotationInfo(db.ConStr, 11, g))
            Assert.True(grid.Visible)
            Assert.Equal({"PENDING QUOTATION: 2"}, Cells(grid))
        End Using
    End Sub

    ' I5: RAMESH's returns of MILK, newest first, with the month of return (en-IN: MM-yyyy).
    <Fact>
    Public Sub ProductReturnsOfAParty()
        Using db As New TestDb()
            AddPartyAndProducts(db)
            ' C3 belongs to party 12 and is left out. C2 (February) is listed before C1 (January)
            ' under a header row.
            db.Exec("INSERT INTO credit (creditno, pcode, creditdate) VALUES ('C1', 11, ?), ('C2', 11, ?), ('C3', 12, ?)", #1/8/2026#, #2/10/2026#, #2/11/2026#)
            db.Exec("INSERT INTO creditdetail (creditno, pno1, quantity) VALUES ('C1', 101, 3), ('C2', 101, 2), ('C3', 101, 4)")
            db.Exec("INSERT INTO parameter2 (fieldname1, fieldvalue1) VALUES ('SHOWPRODRETURNINFOSALE', 1)")
            Dim grid = Fill(Sub(g) Call New clsSmallUtilities().ProdReturnInfo(11, 101, g, db.ConStr))
            Assert.True(grid.Visible)
            Assert.Equal({"RETURN PRODUCT|QTY|RETURN DATE", "MILK|2|02-2026", "MILK|3|01-2026"}, Cells(grid))
        End Using
    End Sub

    ' I6: limit 50000, sales of 80000 of which 45000 paid: 15000 of the limit is left; a party
    ' without a limit gets the grid hidden.
    <Fact>
    Public Sub PartyCreditLimit()
        Using db As New TestDb()
            AddPartyAndProducts(db)
            ' For party 11, sales are 50000 + 30000 = 80000 with 45000 paid. The pending limit is
            ' 50000 − (80000 − 45000) = 15000, and party 12's S3 does not enter the sums.
            db.Exec("INSERT INTO sale (invno, pcode, gross, paid) VALUES ('S1', 11, 50000, 45000), ('S2', 11, 30000, 0), ('S3', 12, 700, 0)")
            db.Exec("INSERT INTO parameter2 (fieldname1, fieldvalue1) VALUES ('SHOWPARTYCREDITLIMIT', 1)")
            Dim grid = Fill(Sub(g) Call New clsSmallUtilities().asShowPartyCreditLimit(db.ConStr, g, 11, "SALE"))
            Assert.True(grid.Visible)
            Assert.Equal({"Credit Limit|50000.00", "Amount|80000.00", "Pending Limit|15000.00"}, Cells(grid))
            ' Party 12's credit limit of 0 makes the panel hide the grid.
            Assert.False(Fill(Sub(g) Call New clsSmallUtilities().asShowPartyCreditLimit(db.ConStr, g, 12, "SALE")).Visible)
        End Using
    End Sub

    ' Every panel hides the grid the host hands in while its parameter2 switch is off; so does
    ' the chart.
    <Fact>
    Public Sub PanelsAreHiddenWhileSwitchedOff()
        Using db As New TestDb()
            AddPartyAndProducts(db)
            db.Exec("INSERT INTO quotation (invno, pcode) VALUES ('Q1', 11)")
            db.Exec("INSERT INTO sale (invno, pcode, invdate, gross) VALUES ('S1', 11, ?, 500)", #1/10/2026#)
            ' SHOWPENDINGORDER is 0 and SHOWPARTYCREDITLIMIT is 2, while the other switches have
            ' no row at all. The test thus expects a missing row, 0 and 2 each to hide their panel
            ' even though data exists.
            db.Exec("INSERT INTO parameter2 (fieldname1, fieldvalue1) VALUES ('SHOWPENDINGORDER', 0), ('SHOWPARTYCREDITLIMIT', 2)")
            Dim starts As New List(Of Action(Of AxMSHFlexGrid)) From {
                Sub(g) Call New clsSmallUtilities().asShowPendingOrderAndChallan(11, #1/15/2026#, db.ConStr, g, "SALE"),
                Sub(g) Call New clsSmallUtilities().asShowLastFinishedInvoiceAndGross(db.ConStr, g, "SALE", "ADMIN"),
                Sub(g) Call New clsSmallUtilities().asShowPartyProductCreditInfo(db.ConStr, g, 11, 101, "MILK"),
                Sub(g) Call New clsSmallUtilities().asShowPendingQuotationInfo(db.ConStr, 11, g),
                Sub(g) Call New clsSmallUtilities().ProdReturnInfo(11, 101, g, db.ConStr),
                Sub(g) Call New clsSmallUtilities().asShowPartyCreditLimit(db.ConStr, g, 11, "SALE")}
            ' Each Fill call starts a new visible grid, so every False shows that panel hid the
            ' grid itself.
            Assert.Equal({False, False, False, False, False, False}, starts.Select(Function(s) Fill(s).Visible).ToArray())
            ' There is no CPANELCHART row here, and the chart code must still assign Visible (as
            ' False) for Drawn to finish.
            Assert.False(CBool(Drawn(Sub(ch) Call New clsClientInformation().asShowFinYearSaleGraph(db.ConStr, ch)).Visible))
        End Using
    End Sub
    ' X1: RAMESH's two sales of MILK, newest first, each with the packs sent against it (linked
    ' by transport = invoice), their total and the balance; purchases with their challans.
    <Fact>
    Public Sub VirtualAgainstPhysicalProducts()
        Using db As New TestDb()
            AddPartyAndProducts(db)
            ' Setting saleableno to pno1 makes each product its own saleable product.
            db.Exec("UPDATE product SET saleableno = pno1")
            db.Exec("INSERT INTO sale (invno, pcode, invdate) VALUES ('S1', 11, ?), ('S2', 11, ?)", #1/10/2026#, #1/12/2026#)
            db.Exec("INSERT INTO saledetail (invno, pno1, quantity, freequantity) VALUES ('S1', 101, 10, 2), ('S2', 101, 5, 0), ('S2', 102, 8, 0)")
            ' A pack's transport column holds the sale invoice it was sent against. Both packs
            ' point to S1, while S2 has none.
            db.Exec("INSERT INTO pack (invno, pcode, invdate, transport, lrno, lrdate) VALUES ('P1', 11, ?, 'S1', 'LR1', ?), ('P2', 11, ?, 'S1', '', NULL)", #1/11/2026#, #1/11/2026#, #1/13/2026#)
            db.Exec("INSERT INTO packdetail (invno, pno1, quantity) VALUES ('P1', 101, 4), ('P2', 101, 3)")
            db.Exec("INSERT INTO purchase (sno, pcode, sdate) VALUES (7, 11, ?)", #1/5/2026#)
            db.Exec("INSERT INTO purchasedetail (sno, pno1, qtybilled, qtyfree) VALUES (7, 101, 20, 0)")
            db.Exec("INSERT INTO challan (sno, pcode, sdate, transport) VALUES (8, 11, ?, '7')", #1/6/2026#)
            db.Exec("INSERT INTO challandetail (sno, pno1, qtybilled) VALUES (8, 101, 20)")
            Dim shown As New List(Of String)
            ' The callback records the title and every row of each pmsFrmCommonGridForm shown, so
            ' the two calls' output can be checked in order.
            Using New Dialogs(DialogResult.OK, Function(f)
                                                   Dim grid = TryCast(f, pmsFrmCommonGridForm)
                                                   If grid Is Nothing Then Return False
                                                   shown.Add(grid.lblTitle.Text)
                                                   shown.AddRange(grid.dg.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value))))
                                                   Return False
                                               End Function)
                Call New xmlUtility().asShowVirtual_Vs_PhysicalProducts(db.ConStr, "11", "101", "")
                ' The extra argument 1 produces the inward view of purchases against challans,
                ' listed after the outward view.
                Call New xmlUtility().asShowVirtual_Vs_PhysicalProducts(db.ConStr, "11", "101", "", 1)
            End Using
            ' S2 sold 5 with no packs, leaving a balance of 5. S1 sold 10 + 2 free = 12 against
            ' packs of 4 + 3 = 7, leaving 5. Purchase 7 billed 20 against challan 8 (whose
            ' transport names purchase 7) with 20, leaving 0.
            Assert.Equal({"MILK:  Physical Product Out Details ",
                          "1|SALE (A)|5|S2|12-01-2026||", "|TOTAL PACK OUT (B)|0||||", "|BALANCE QTY (A-B)|5||||", "||||||",
                          "2|SALE (A)|12|S1|10-01-2026||", "|PACK (OUT)|4|P1|11-01-2026|LR1|11-01-2026", "|PACK (OUT)|3|P2|13-01-2026||",
                          "||||||", "|TOTAL PACK OUT (B)|7||||", "|BALANCE QTY (A-B)|5||||",
                          "MILK:  Physical Product IN Details ",
                          "1|PURCHASE (A)|20|7|05-01-2026||", "|PACK (IN)|20|8|06-01-2026||", "||||||", "|TOTAL PACK IN (B)|20||||", "|BALANCE QTY (A-B)|0||||"}, shown)
        End Using
    End Sub
End Class

' Runs six independent lookups against an OleDb database on BackgroundWorker threads and shows
' each result in a late-bound grid object passed in by the caller: pending orders and packings,
' the last few invoices, a party's returns of a product, pending quotations, credit-note history
' of a product and a party's credit limit. Each lookup has a public starter that stores the grid
' and inputs in fields or a dictionary and starts its worker. The worker's DoWork opens its own
' connection, checks a parameter2 row that switches the feature on, runs its query and encodes the
' answer in e.Result. The matching RunWorkerCompleted decodes that answer and either lays out the
' grid or hides it, so the grid is touched only there, back on the starting thread's context. A
' separate helper writes text to a file beside the executable.
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms

Namespace pmsCommonNet4
''' <summary>
''' Every grid is held as Object and driven by late binding, so the file needs Option Strict Off,
''' and grid member names such as ROWS, COLS and set_TextMatrix are checked only at run time.
''' </summary>
Public Class clsSmallUtilities

#Region "Show pending"
    ''' <summary>
    ''' Set by asShowPendingOrderAndChallan on the calling thread and read by bg1_RunWorkerCompleted
    ''' to choose between the per-party labels and the ALL labels; the worker reads its own party
    ''' code from the dictionary argument instead.
    ''' </summary>
    Dim PartyCode As Long
    Dim invDate As Date
    ''' <summary>
    ''' Holds the grid of the most recent asShowPendingOrderAndChallan call; the completion handler
    ''' fills whichever grid is stored here when the result arrives.
    ''' </summary>
    Dim gObj1 As Object
    Dim asConnectionString1 As String
    ''' <summary>
    ''' Created with cancellation support in New; being WithEvents, it is wired to the Handles
    ''' methods below as soon as it is assigned.
    ''' </summary>
    Private WithEvents bg1 As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Reads party, date and connection string from the dictionary built by the starter, so it
    ''' needs no class fields; these locals shadow the fields with the same names. Produces
    ''' "orders:packings" counts, or "1" when the SHOWPENDINGORDER switch is off, and the completion
    ''' handler tells the two apart by the colon. Under On Error Resume Next a failing open or query
    ''' is skipped rather than raised.
    ''' </summary>
    Private Sub bg1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bg1.DoWork
        On Error Resume Next

        ' Ends the run marked as cancelled if CancelAsync was requested before the work began, so
        ' no connection is opened in that case.
        If bg1.CancellationPending Then
            e.Cancel = True
            If bg1.WorkerSupportsCancellation Then
                bg1.CancelAsync()
            End If
            Exit Sub
        End If

        Dim vcmd As String = ""
        Dim ocon As New OleDb.OleDbConnection

     
        Dim dct1 As New Dictionary(Of String, Object)
        dct1 = CType(e.Argument, Dictionary(Of String, Object))
        ' The starter used Val, which yields a Double; it is narrowed to Integer here, and 0
        ' stands for all parties.
        Dim asPartyCode As Integer = dct1.Item("PartyCode")
        Dim invDate As Date = dct1.Item("invDate")
        Dim asConnectionString1 As String = dct1.Item("asConnectionString1")
        ocon.ConnectionString = asConnectionString1
        ocon.Open()
        ' The first row's FIELDVALUE1 selects the mode: 1 counts pending order lines, 2 pending
        ' packing lines and 3 both. No row, or a value of 0 or below, means the feature is off.
        vcmd = "select * from parameter2 where ucase(fieldname1)='SHOWPENDINGORDER' AND FIELDVALUE1>0"
        Dim tbl1 As New DataTable
        tbl1.TableName = "tbl1"
        Dim da1 As New OleDb.OleDbDataAdapter
        da1 = New OleDb.OleDbDataAdapter
        da1 = New OleDb.OleDbDataAdapter(vcmd, ocon)
        da1.Fill(tbl1)

        If tbl1.Rows.Count > 0 Then
            Dim pcodestr As String = ""
            Dim pcodeTypeStr1 As String = ""
            Dim pcodeTypeStr2 As String = ""
            ' For party 0 the filter becomes "Pcode> 0 ", which takes in every party, and the
            ' completion handler then uses the ORD ALL and PACK ALL labels.
            If asPartyCode = 0 Then
                pcodestr = "Pcode> 0 "
                pcodeTypeStr2 = "ORD"
                pcodeTypeStr1 = "PACK"
            Else
                pcodestr = "Pcode= " & asPartyCode.ToString & " "
                pcodeTypeStr2 = "ORDER"
                pcodeTypeStr1 = "PACKING"
            End If
            ' Dates are written as #...# literals read month first, and the escaped slashes stay
            ' literal whatever the culture's date separator. Each count runs over joined detail
            ' rows, so an order with two lines whose quantity still exceeds ReleaseQty counts as
            ' 2. A packing line is pending while quantity plus free plus replacement quantity
            ' exceeds ConvQty and Entrytype is true. Mode 3 unions both counts into one table with
            ' one row per TP value.
            If tbl1.Rows(0).Item("fieldvalue1") = 1 Then
                'PENDING ORDER
                vcmd = "SELECT 'ORDER' AS TP,count(OrderIn.sno) as retVal  FROM (OrderIn INNER JOIN OrderIndetail ON OrderIn.sno = OrderIndetail.sno) " & _
                            " INNER JOIN product ON OrderIndetail.pno1 = product.pno1 " & _
                            " Where OrderIn." & pcodestr & " " & _
                            " And OrderIn.[date] <= #" & Format(invDate, "MM\/dd\/yyyy") & "# " & _
                            " And OrderIndetail.quantity > OrderIndetail.ReleaseQty"
            ElseIf tbl1.Rows(0).Item("fieldvalue1") = 2 Then
                'PENDING PACKING
                vcmd = "select 'PACKING' AS TP, count(Pack.Invno) as retVal  FROM (Pack INNER JOIN Packdetail ON Pack.Invno = Packdetail.Invno) " & _
                             " INNER JOIN product ON Packdetail.pno1 = product.pno1 " & _
                             " Where Pack." & pcodestr & " And Pack.[invdate] <= #" & Format(invDate, "MM\/dd\/yyyy") & "# " & _
                              " And (Packdetail.quantity+Packdetail.FreeQuantity+Packdetail.repqty) > Packdetail.ConvQty And Entrytype = true "
            ElseIf tbl1.Rows(0).Item("fieldvaluE1") = 3 Then
                'PENDING ORDER PACKING
                vcmd = "SELECT 'ORDER' AS TP,count(OrderIn.sno) as retVal  FROM (OrderIn INNER JOIN OrderIndetail ON OrderIn.sno = OrderIndetail.sno) " & _
                           " INNER JOIN product ON OrderIndetail.pno1 = product.pno1 " & _
                           " Where OrderIn." & pcodestr & " " & _
                           " And OrderIn.[date] <= #" & Format(invDate, "MM\/dd\/yyyy") & "# " & _
                           " And OrderIndetail.quantity > OrderIndetail.ReleaseQty UNION " & _
                             " select 'PACKING' AS TP, count(Pack.Invno) as retVal  FROM (Pack INNER JOIN Packdetail ON Pack.Invno = Packdetail.Invno) " & _
                             " INNER JOIN product ON Packdetail.pno1 = product.pno1 " & _
                             " Where Pack." & pcodestr & "  And Pack.[invdate] <= #" & Format(invDate, "MM\/dd\/yyyy") & "# " & _
                              " And (Packdetail.quantity+Packdetail.FreeQuantity+Packdetail.repqty) > Packdetail.ConvQty And Entrytype = true "
            End If
            ' A new table is needed because tbl1 still holds the parameter2 row and its columns.
            tbl1 = New DataTable
            da1 = New OleDb.OleDbDataAdapter(vcmd, ocon)
            da1.Fill(tbl1)


            ocon.Close()
            Dim sl1 As String = ""
            Dim sl2 As String = ""
            Dim resultStr As String = ""
            Dim r As Integer
            ' Rows are matched by their TP literal, not by position, so the order of the UNION
            ' output does not matter. A mode that runs only one query leaves the other side empty,
            ' for example "4:" in mode 1.
            For r = 0 To tbl1.Rows.Count - 1
                If tbl1.Rows(r).Item("TP") = "ORDER" Then
                    sl1 = tbl1.Rows(r).Item("RETVAL")
                ElseIf tbl1.Rows(r).Item("TP") = "PACKING" Then
                    sl2 = tbl1.Rows(r).Item("RETVAL")
                End If
            Next
            ' With 3 pending order lines and 2 pending packing lines the result is "3:2".
            resultStr = sl1 & ":" & sl2
            e.Result = resultStr
        Else
            ocon.Close()
            ' "1" contains no colon, which the completion handler reads as feature off, so it
            ' hides the grid.
            e.Result = "1"

        End If
        vcmd = Nothing
        ocon = Nothing
        dct1 = Nothing
        invDate = Nothing
        asPartyCode = Nothing

        asConnectionString1 = Nothing
        tbl1 = Nothing
        da1 = Nothing
    End Sub

    ''' <summary>
    ''' The party code goes through Val, so a blank or non-numeric value becomes 0 and means all
    ''' parties. The dictionary carries the inputs to the worker, while PartyCode and gObj1 are kept
    ''' for the completion handler. All of them are set before RunWorkerAsync, and a worker that is
    ''' still busy refuses a new start; On Error Resume Next swallows that error.
    ''' </summary>
    Public Sub asShowPendingOrderAndChallan(ByVal asPartyCode, ByVal asInvDate, ByVal asConnectionString, ByVal asGrd, ByVal asInvoiceType)
        On Error Resume Next

        Dim dct1 As New Dictionary(Of String, Object)
        dct1.Add("PartyCode", Val(asPartyCode))
        dct1.Add("invDate", CType(asInvDate, Date))

        dct1.Add("asConnectionString1", asConnectionString.ToString)
        PartyCode = Val(asPartyCode)
        gObj1 = asGrd

        bg1.RunWorkerAsync(dct1)
    End Sub
    ''' <summary>
    ''' A result without a colon, or with two zero counts, empties and hides the grid. Otherwise one
    ''' row of two cells is built, and a count of zero gets a zero-width column.
    ''' </summary>
    Private Sub bg1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bg1.RunWorkerCompleted
        On Error Resume Next

        ' This total width is shared by the two cells; when both counts are present, each column
        ' gets 3090 / 2 = 1545.
        Dim GridWidth As Integer = 3090
       

        If bg1.IsBusy <> True Then
            Dim resultStr As String = ""
            resultStr = e.Result
             
            If Not resultStr.Contains(":") Then
                gObj1.ROWS = 0
                gObj1.COLS() = 0
                gObj1.Visible = False
            Else
                gObj1.ROWS = 0
                gObj1.COLS() = 0
                gObj1.ROWS = 1
                gObj1.COLS() = 2
                ' "3:0" splits into "3" and "0": only column 0 is filled, r becomes 1 and c stays
                ' 0, so column 0 takes the full 3090 and column 1 shrinks to 0. A missing side
                ' such as "3:" gives an empty string, which Val reads as 0.
                Dim resultStrAry() As String = Split(resultStr, ":", , CompareMethod.Binary)
                Dim r As Integer = 0
                Dim c As Integer = 0

                If Val(resultStrAry(0)) + Val(resultStrAry(1)) > 0 Then

                    If Val(resultStrAry(0)) > 0 Then
                        gObj1.set_TextMatrix(0, 0, IIf(PartyCode > 0, "ORDER: ", "ORD ALL: ") & resultStrAry(0).ToString)
                        r = 1
                    End If
                    If Val(resultStrAry(1)) > 0 Then
                        gObj1.set_TextMatrix(0, 1, IIf(PartyCode > 0, "PACKING: ", "PACK ALL: ") & resultStrAry(1).ToString)
                        c = 1
                    End If
                    ' r and c record which of the two counts is non-zero; the three branches cover
                    ' every combination possible once the sum is positive.
                    If r = 1 And c = 0 Then
                        gObj1.set_ColWidth(0, GridWidth)
                        gObj1.set_ColWidth(1, 0)
                        gObj1.ToolTipText = "Showing Pending Order" & IIf(PartyCode > 0, "", " [ALL]") & "."

                    ElseIf r = 0 And c = 1 Then
                        gObj1.set_ColWidth(0, 0)
                        gObj1.set_ColWidth(1, GridWidth)
                        gObj1.ToolTipText = "Showing Pending Challan" & IIf(PartyCode > 0, "", " [ALL]") & "."
                    ElseIf r = 1 And c = 1 Then
                        gObj1.set_ColWidth(0, GridWidth / 2)
                        gObj1.set_ColWidth(1, GridWidth / 2)
                        gObj1.ToolTipText = "Showing Pending Order and Pending Challan" & IIf(PartyCode > 0, "", " [ALL]") & "."
                    End If


                    gObj1.FIXEDROWS = 0
                    gObj1.FIXEDCOLS = 0


                    gObj1.Visible = True
                Else
                    gObj1.ROWS = 0
                    gObj1.COLS() = 0
                    gObj1.Visible = False
                End If
            End If
        End If
        GridWidth = Nothing
    End Sub
#End Region

#Region "SHOW LAST 7 SALE/PACK/PUR/TIN/CHAL"

    ''' <summary>
    ''' These fields are the worker's only inputs. asShowLastFinishedInvoiceAndGross sets them on
    ''' the calling thread and bg2_DoWork reads them, and gObj2 and asShowPhone2 are read again by
    ''' the completion handler, so a new call made before completion changes what that handler uses.
    ''' </summary>
    Dim gObj2 As Object
    Dim asConnectionString2 As String
    Dim asInvType2 As String
    Dim asOprNo2 As String
    Dim asShowPhone2 As Boolean
    Private WithEvents bg2 As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Returns an ArrayList: "0" when the LASTINVGROSS switch is off, "-1" when the invoice query
    ''' returned no rows, and otherwise the row count followed by one
    ''' "invno|PMS|gross|PMS|pname|PMS|phone1" string per invoice.
    ''' </summary>
    Private Sub bg2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bg2.DoWork
        On Error Resume Next

        If bg2.CancellationPending Then
            e.Cancel = True
            If bg2.WorkerSupportsCancellation Then
                bg2.CancelAsync()
            End If
            Exit Sub
        End If

        Dim vcmd As String = ""
        Dim ocon As New OleDb.OleDbConnection
        ocon.ConnectionString = asConnectionString2
        ocon.Open()
        Dim tbl1 As New DataTable
        tbl1.TableName = "tbl1"
        Dim da1 As New OleDb.OleDbDataAdapter
        Dim AllwdAsPerOper As Boolean = False

        ' In the parameter row, FIELDVALUE1 sets the scope (2 limits the list to the operator's
        ' salesperson), FiledUsedName holds how many invoices to list, and FiledValue2 = 1 further
        ' limits the list to today's invoices.
        vcmd = "select *  from parameter2 where ucase(fieldname1)='LASTINVGROSS' AND fieldvalue1>0"
        da1 = New OleDb.OleDbDataAdapter(vcmd, ocon)
        da1.Fill(tbl1)
        da1.Dispose()

        Dim asShowLastNInvoice As Integer
        Dim typ As Integer = 0
        Dim addCondition As String = ""
        Dim resultArylst As New ArrayList
        If tbl1.Rows.Count > 0 Then
            typ = tbl1.Rows(0).Item("FIELDVALUE1")
            asShowLastNInvoice = IIf(IsDBNull(tbl1.Rows(0).Item("FiledUsedName")), 3, CInt(tbl1.Rows(0).Item("FiledUsedName")))
            If Not IsDBNull(tbl1.Rows(0).Item("FiledValue2")) Then
                If Val(tbl1.Rows(0).Item("FiledValue2")) = 1 Then

                    AllwdAsPerOper = True
                End If
            End If
            If typ = 2 Then
                ' The user name is bound as an OleDb parameter. OleDb parameters are positional,
                ' so the name given to AddWithValue plays no part, and Nothing is sent as an empty
                ' string.
                vcmd = "select pcode from operator where UserName=?"
                tbl1 = New DataTable
                da1 = New OleDb.OleDbDataAdapter(vcmd, ocon)
                da1.SelectCommand.Parameters.AddWithValue("UserName", If(asOprNo2, ""))
                da1.Fill(tbl1)
                da1.Dispose()
                ' When no operator matches, no salesperson filter is added and invoices of every
                ' salesperson are listed.
                If tbl1.Rows.Count > 0 Then
                    addCondition = " WHERE a.salespersonno=" & tbl1.Rows(0).Item("pcode")
                End If
            End If

            Dim datecondition As String = ""
            ' Salesperson 7 with FiledValue2 = 1 gives " WHERE a.salespersonno=7 AND
            ' a.invdate=#...#", with today's date written month first; with no salesperson filter
            ' the date test becomes the whole WHERE clause.
            If AllwdAsPerOper Then
                If addCondition = "" Then
                    addCondition = " WHERE a.invdate=#" + Format(Now.Date(), "MM\/dd\/yyyy") + "# "
                Else
                    addCondition = addCondition + " AND a.invdate=#" + Format(Now.Date(), "MM\/dd\/yyyy") + "# "
                End If
            End If
        Else
            resultArylst.Add("0")

            If ocon.State = ConnectionState.Open Then
                ocon.Close()
            End If
            e.Result = resultArylst
            Exit Sub

        End If

        ' A count of 0, including one left unset by the parameter read above, falls back to 3
        ' invoices.
        If asShowLastNInvoice = 0 Then
            asShowLastNInvoice = 3
        End If

        ' Sale, transfer-out and pack lists are ordered by date and then time, newest first.
        ' Purchase, transfer-in and challan lists are ordered by the numeric value of sno. The
        ' challan query does not include addCondition, so neither the salesperson filter nor the
        ' date filter applies to it.
        If asInvType2.ToUpper = "SALE" Then
            vcmd = "select top " & asShowLastNInvoice.ToString & " a.invno,a.gross,B.pname,b.phone1 from  sale as a left join party as b on a.pcode=b.pcode " & addCondition & " order by a.invdate desc, a.invtime desc"
        ElseIf asInvType2.ToUpper = "TOUT" Then
            vcmd = "select top " & asShowLastNInvoice.ToString & " a.invno,a.gross,B.pname,b.phone1 from  transferout as a left join party as b on a.pcode=b.pcode  " & addCondition & " order by a.invdate desc, a.invtime desc"
        ElseIf asInvType2.ToUpper = "PACK" Then
            vcmd = "select top " & asShowLastNInvoice.ToString & " a.invno,a.gross,B.pname,b.phone1 from  pack as a left join party as b on a.pcode=b.pcode " & addCondition & " order by a.invdate desc, a.invtime desc"
        ElseIf asInvType2.ToUpper = "PUR" Then

            vcmd = "select top " & asShowLastNInvoice.ToString & " a.sno as invno,a.gross,b.pname,b.phone1 from  purchase as a left join party as b on a.pcode=b.pcode   " & addCondition & " order by val(a.sno) desc"
        ElseIf asInvType2.ToUpper = "TIN" Then

            vcmd = "select top " & asShowLastNInvoice.ToString & " a.sno as invno,a.gross,b.pname,b.phone1 from  transferin as a left join party as b on a.pcode=b.pcode  " & addCondition & " order by val(a.sno) desc"
        ElseIf asInvType2.ToUpper = "CHAL" Then
            vcmd = "select top " & asShowLastNInvoice.ToString & " a.sno invno,a.gross,b.pname,b.phone1 from  challan as a left join party as b on a.pcode=b.pcode   order by val(a.sno) desc"

        End If
        da1 = New OleDb.OleDbDataAdapter
        da1 = New OleDb.OleDbDataAdapter(vcmd, ocon)
        ' Fill appends to the existing tbl1 instead of replacing it, and adds the invoice columns
        ' to its schema.
        da1.Fill(tbl1)

        If tbl1.Rows.Count > 0 Then

            Dim datastr As String = ""
            resultArylst.Add(tbl1.Rows.Count)
            Dim r As Integer = 0
            ' Row 0 is the parameter2 (or operator) row tbl1 was first filled with; the invoices
            ' follow it. So the loop starts at row 1, and the first element, N invoices + 1, is
            ' why the completion handler tests "asShowLastNInvoice - 1 > 3".
            For r = 1 To tbl1.Rows.Count - 1

                ' Gross is formatted here with no decimal places, so 1249.6 becomes "1250". The
                ' "|PMS|" marker is what the completion handler splits on.
                resultArylst.Add(tbl1.Rows(r).Item("INVNO") & "|PMS|" & Format(tbl1.Rows(r).Item("GROSS"), "#######") & "|PMS|" & tbl1.Rows(r).Item("PNAME") & "|PMS|" & tbl1.Rows(r).Item("PHONE1"))
            Next
            If ocon.State = ConnectionState.Open Then
                ocon.Close()
            End If
            e.Result = resultArylst
        Else
            If ocon.State = ConnectionState.Open Then
                ocon.Close()
            End If
            ' "-1" tells the completion handler that the feature is on but no invoices were found;
            ' it hides the grid just as it does for "0".
            resultArylst.Add("-1")
            e.Result = resultArylst
        End If
        vcmd = Nothing
        ocon = Nothing
        tbl1 = Nothing
        da1 = Nothing
        AllwdAsPerOper = Nothing

        typ = Nothing
        asShowLastNInvoice = Nothing
        addCondition = Nothing
        resultArylst = Nothing
    End Sub

    ''' <summary>
    ''' Unlike the first region, the inputs go through fields rather than a dictionary. asShowPhone
    ''' chooses between the raw layout (number, gross, name, phone) and the labelled INV/GR/PARTY
    ''' layout.
    ''' </summary>
    Public Sub asShowLastFinishedInvoiceAndGross(ByVal asConnectionString, ByVal asGrd, ByVal asInvoiceType, ByVal asOperatorNo, Optional ByVal asShowPhone = True)
        On Error Resume Next

        gObj2 = asGrd


        asConnectionString2 = asConnectionString.ToString
        asInvType2 = asInvoiceType
        asOprNo2 = asOperatorNo
        asShowPhone2 = asShowPhone
        bg2.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' Each invoice takes two grid rows: invoice number and gross on the first, party details on
    ''' the second. This handler has no On Error Resume Next, so an error raised here is not
    ''' swallowed.
    ''' </summary>
    Private Sub bg2_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bg2.RunWorkerCompleted
        If bg2.IsBusy <> True Then
            Dim resultArylst As ArrayList
            resultArylst = e.Result
            If Val(resultArylst(0)) = 0 Then

                gObj2.ROWS = 0
                gObj2.COLS() = 0
                gObj2.Visible = False
            ElseIf Val(resultArylst(0)) = -1 Then

                gObj2.ROWS = 0
                gObj2.COLS() = 0
                gObj2.Visible = False
            Else
                Dim resultStr As String
                Dim resultArylstTemp As New ArrayList
                resultArylstTemp = resultArylst
                ' Taken from the first element, so it also counts the parameter row; it is used
                ' further down to decide whether the list scrolls.
                Dim asShowLastNInvoice As Integer = Val(resultArylstTemp(0))


                ' 206 is 3090 / 15. Column widths below are given in units 15 times those of
                ' Width, which is why Width is multiplied by 15 when column 1 is sized.
                gObj2.Width = 3090 / 15


                gObj2.ScrollBars = 0

                gObj2.ROWS = 0
                gObj2.COLS() = 2

                Dim r As Integer = 0
                Dim c As Integer = 0
                Dim i As Integer

                For i = 1 To resultArylstTemp.Count - 1
                    ' Rows grow by two per invoice, so Rows - 2 and Rows - 1 address the pair just
                    ' added; for the third invoice these are rows 4 and 5.
                    gObj2.Rows += 2

                    resultStr = ""

                    resultStr = resultArylstTemp(i)

                    r = gObj2.Rows - 2

                    Dim resultStrAray1() As String
                    resultStrAray1 = Split(resultStr, "|PMS|", , CompareMethod.Binary)
                    If asShowPhone2 Then
                        gObj2.set_TextMatrix(r, 0, resultStrAray1(0))
                        gObj2.set_TextMatrix(r, 1, resultStrAray1(1))
                    Else
                        gObj2.set_TextMatrix(r, 0, "INV: " & resultStrAray1(0))
                        ' A gross of "1250" is shown as "GR: 1250.00".
                        gObj2.set_TextMatrix(r, 1, "GR: " & Format(Val(resultStrAray1(1)), "#######.00"))
                    End If


                    r = gObj2.Rows - 1

                    If asShowPhone2 Then
                        gObj2.set_TextMatrix(r, 0, resultStrAray1(2))
                        gObj2.set_TextMatrix(r, 1, resultStrAray1(3))
                    Else
                        ' Both cells get the same party text, and the row is then marked for
                        ' merging, so the two cells of this row can be joined into one.
                        gObj2.set_TextMatrix(r, 0, "PARTY: " & resultStrAray1(2))
                        gObj2.set_TextMatrix(r, 1, "PARTY: " & resultStrAray1(2))
                        gObj2.MergeCells = 2
                        gObj2.set_MergeRow(r, True)
                    End If

                    ' c flips between 0 and 1 after each invoice, so invoices 1, 3 and 5 get the
                    ' 255,224,192 colour on both rows and invoices 2 and 4 get white. Setting col
                    ' and row moves the current cell that CellBackColor paints.
                    If c = 0 Then

                        gObj2.col = 0
                        gObj2.row = gObj2.rows - 2
                        gObj2.CellBackColor = Color.FromArgb(255, 224, 192)

                        gObj2.col = 1
                        gObj2.CellBackColor = Color.FromArgb(255, 224, 192)


                        gObj2.col = 0
                        gObj2.row = gObj2.rows - 1
                        gObj2.CellBackColor = Color.FromArgb(255, 224, 192)
                        gObj2.col = 1
                        gObj2.CellBackColor = Color.FromArgb(255, 224, 192)

                    Else
                        gObj2.col = 0
                        gObj2.row = gObj2.rows - 2
                        gObj2.CellBackColor = Color.FromArgb(255, 255, 255)
                        gObj2.col = 1

                        gObj2.CellBackColor = Color.FromArgb(255, 255, 255)

                        gObj2.col = 0
                        gObj2.row = gObj2.rows - 1
                        gObj2.CellBackColor = Color.FromArgb(255, 255, 255)
                        gObj2.col = 1
                        gObj2.CellBackColor = Color.FromArgb(255, 255, 255)


                    End If

                    If c = 1 Then
                        c = 0
                    Else
                        c += 1
                    End If


                Next
                gObj2.FIXEDROWS = 0
                gObj2.FIXEDCOLS = 0

                If asShowPhone2 Then
                    gObj2.set_ColWidth(0, 1800)
                    ' With a Width of 206, the second column is 206 * 15 - 1800 = 1290.
                    gObj2.set_ColWidth(1, gObj2.Width * 15 - 1800)
                Else
                    gObj2.set_ColWidth(0, gObj2.width / 2)
                    gObj2.set_ColWidth(1, gObj2.Width / 2)
                End If

                Dim grLen As Integer
                ' The height fits at most the first six rows, which is three invoices; with two
                ' invoices all four row heights are summed. The total is divided by 15 to return
                ' to Width and Height units.
                If gObj2.Rows > 6 Then
                    Dim y As Integer = 0

                    For y = 0 To 5
                        grLen = grLen + gObj2.get_RowHeight(y)
                    Next

                Else
                    Dim y As Integer = 0
                    For y = 0 To gObj2.Rows - 1
                        grLen = grLen + gObj2.get_RowHeight(y)
                    Next
                End If
                gObj2.Height = grLen / 15
                ' More than three invoices means more rows than the six the height allows for, so
                ' the first column narrows to 1700, ScrollBars is set to 2 and the control widens
                ' by 100.
                If asShowLastNInvoice - 1 > 3 Then
                    gObj2.set_ColWidth(0, 1700)
                    gObj2.ScrollBars = 2
                    gObj2.Width = gObj2.Width + 100
                End If
                gObj2.Visible = True
                asShowLastNInvoice = Nothing
                resultArylstTemp = Nothing
                r = Nothing
                c = Nothing
                grLen = Nothing
            End If
        End If
    End Sub
#End Region

#Region "SHOW LAST 7 RETURN QTY AND AVG OF A PRODUCT FROM A PARTY"
    ''' <summary>
    ''' Worker inputs set by asShowPartyProductCreditInfo and read by bg3_DoWork; gObj3 is read
    ''' again by the completion handler.
    ''' </summary>
    Dim gObj3 As Object
    Dim asConnectionString3 As String
    Dim asPartyCode3 As Integer
    Dim asProductCode3 As Integer
    Dim asProductName3 As String
    Private WithEvents bg3 As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Returns "0" to hide the grid when the party or product is 0, the SHOWCREDITPROD switch is
    ''' off or no return rows match. Otherwise it returns "rowcount:total:average:description",
    ''' where rowcount is 1 because an aggregate without GROUP BY yields a single row.
    ''' </summary>
    Private Sub bg3_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bg3.DoWork
        On Error Resume Next

        If bg3.CancellationPending Then
            e.Cancel = True
            If bg3.WorkerSupportsCancellation Then
                bg3.CancelAsync()
            End If
            Exit Sub
        End If

        Dim vcmd As String = ""

        Dim resultArylst As New ArrayList

        ' A zero code for either party or product ends the run before any connection is opened.
        If Val(asPartyCode3) = 0 Then
            vcmd = "0"

            e.Result = vcmd
            Exit Sub
        End If
        If Val(asProductCode3) = 0 Then
            vcmd = "0"

            e.Result = vcmd
            Exit Sub
        End If


        Dim resultStr As String = ""
        Dim ocon As New OleDb.OleDbConnection
        ocon.ConnectionString = asConnectionString3
        ocon.Open()

        Dim tbl1 As New DataTable
        tbl1.TableName = "tbl1"
        Dim da1 As New OleDb.OleDbDataAdapter
        Dim AllwdAsPerOper As Boolean = False

        vcmd = "select *  from parameter2 where ucase(fieldname1)='SHOWCREDITPROD' AND fieldvalue1>0"
        da1 = New OleDb.OleDbDataAdapter(vcmd, ocon)
        da1.Fill(tbl1)
        Dim asShowLastNInvoice As Integer = 0

        Dim asShowLastNInvoiceDate_Last6Months As Date
        Dim asShowmonth As Integer = 6

        Dim asShowmonthStr As String = ""
        If tbl1.Rows.Count > 0 Then
            ' FIELDVALUE1 picks the source: 1 is sales returns against the party's sale invoices,
            ' 2 is credit notes, 3 is the sum of both, and 4 is replace-in entries. In every mode
            ' only detail rows with status E, F or B are counted.
            asShowLastNInvoice = tbl1.Rows(0).Item("FIELDVALUE1")
            If asShowLastNInvoice = 0 Then
                vcmd = "0"
                If ocon.State = ConnectionState.Open Then
                    ocon.Close()
                End If
                e.Result = vcmd
                Exit Sub
            End If


            ' FiledValue2 gives the window in months: a null gives 3, a positive value is used as
            ' it is, and 0 or below gives 6.
            asShowmonth = IIf(IsDBNull(tbl1.Rows(0).Item("FiledValue2")), 3, CInt(tbl1.Rows(0).Item("FiledValue2")))

            If asShowmonth > 0 Then
                ' The string "-" & 4 becomes -4 when it is passed to AddMonths.
                asShowLastNInvoiceDate_Last6Months = Now.Date.Date.AddMonths("-" & asShowmonth)
            Else
                asShowLastNInvoiceDate_Last6Months = Now.Date.Date.AddMonths(-6)
            End If

            ' Moves the start to the first day of that month, so with a window of 3 taken on the
            ' 20th, the start is the 1st of the month three months back. The window is therefore
            ' whole months plus the current part-month.
            asShowLastNInvoiceDate_Last6Months = CDate(asShowLastNInvoiceDate_Last6Months.Year & "-" & asShowLastNInvoiceDate_Last6Months.Month & "-01")

            Dim TranStr As String = ""

            If asShowLastNInvoice = 1 Then
                TranStr = "SALES"
            ElseIf asShowLastNInvoice = 2 Then
                TranStr = "CREDIT NOTE"
            ElseIf asShowLastNInvoice = 3 Then
                TranStr = "SALES/CREDIT NOTE"
            ElseIf asShowLastNInvoice = 4 Then
                TranStr = "REPLACE IN"

            End If
            ' With a window of 3 and mode 1 this reads "Last 3 Months SALES Return [Total Quantity
            ' and Average] of Product <name> by Party.", and it becomes the grid's tooltip.
            asShowmonthStr = "Last " + asShowmonth.ToString + " Months " + TranStr + " Return [Total Quantity and Average] of Product " + asProductName3 + " by Party."

        Else
            vcmd = "0"
            ocon.Close()
            e.Result = vcmd
            Exit Sub
        End If

        tbl1.Clear()
        tbl1.Dispose()
        tbl1 = New DataTable
        Dim selselpno As String = ""
        If asShowLastNInvoice = 1 Then
            ' Returned quantity and amount are summed from salesreturndetail rows whose creditno
            ' matches a sale invoice of this party dated inside the window.
            vcmd = "SELECT sum(salesreturndetail.quantity) as tot, sum(salesreturndetail.amount) as Amt " & _
                        "FROM sale INNER JOIN salesreturndetail ON sale.invno = salesreturndetail.creditno " & _
                        " where salesreturndetail.pno1=" + asProductCode3.ToString + " and sale.pcode=" + asPartyCode3.ToString + " and salesreturndetail.[status] in ('E','F','B')  AND SALE.INVDATE>=#" + Format(asShowLastNInvoiceDate_Last6Months, "MM\/dd\/yyyy") + "#"

            ' Lists the distinct sale invoices in the window that contain the product; their count
            ' is the divisor for the average.
            selselpno = "select distinct sale.invno from sale inner join saledetail on sale.invno=saledetail.invno where sale.invdate >= #" + Format(asShowLastNInvoiceDate_Last6Months, "MM\/dd\/yyyy") + "# " + "And sale.pcode = " + asPartyCode3.ToString + " And saledetail.pno1 = " + asProductCode3.ToString
        ElseIf asShowLastNInvoice = 2 Then
            ' Sums credit-note detail of this product for the party, counting credit notes dated
            ' inside the window.
            vcmd = "SELECT sum(creditdetail.quantity) as tot, sum(creditdetail.amount) as Amt " & _
                            "FROM credit INNER JOIN creditdetail ON credit.creditno = creditdetail.creditno " & _
                            "WHERE credit.pcode=" + asPartyCode3.ToString + " and creditdetail.pno1=" + asProductCode3.ToString + " and creditdetail.[status] in ('E','F','B') and credit.creditdate>=#" + Format(asShowLastNInvoiceDate_Last6Months, "MM\/dd\/yyyy") + "#"

            ' Lists the distinct credit notes in the window that carry the product; their count is
            ' the divisor for the average.
            selselpno = "select distinct credit.creditno from credit inner join creditdetail on credit.creditno=creditdetail.creditno where credit.creditdate >= #" + Format(asShowLastNInvoiceDate_Last6Months, "MM\/dd\/yyyy") + "# " + "And credit.pcode = " + asPartyCode3.ToString + " And creditdetail.pno1 = " + asProductCode3.ToString
        ElseIf asShowLastNInvoice = 3 Then

            ' Sums the sales-return total and the credit-note total, each computed as in modes 1
            ' and 2, to give one combined total.
            vcmd = "select sum(TotQty) as tot, sum(totAmt) as Amt from  (SELECT sum(salesreturndetail.quantity) as totQty, sum(salesreturndetail.amount) as totAmt " & _
                            "FROM sale INNER JOIN salesreturndetail ON sale.invno = salesreturndetail.creditno " & _
                            " where salesreturndetail.pno1=" + asProductCode3.ToString + " and sale.pcode=" + asPartyCode3.ToString + " " & _
                            " and salesreturndetail.[status] in ('E','F','B')  AND SALE.INVDATE>=#" + Format(asShowLastNInvoiceDate_Last6Months, "MM\/dd\/yyyy") + "# " & _
                            "union " & _
                            " SELECT sum(creditdetail.quantity) as TotQty, sum(creditdetail.amount) as TotAmt " & _
                            "FROM credit INNER JOIN creditdetail ON credit.creditno = creditdetail.creditno " & _
                            "WHERE credit.pcode=" + asPartyCode3.ToString + " and creditdetail.pno1=" + asProductCode3.ToString + " " & _
                            " and creditdetail.[status] in ('E','F','B') and credit.creditdate>=#" + Format(asShowLastNInvoiceDate_Last6Months, "MM\/dd\/yyyy") + "#)"

            ' Unions the distinct sale invoice numbers and credit note numbers, so the divisor
            ' counts documents of both kinds.
            selselpno = "select distinct sale.invno from sale inner join saledetail on sale.invno=saledetail.invno where sale.invdate >= #" + Format(asShowLastNInvoiceDate_Last6Months, "MM\/dd\/yyyy") + "# " + "And sale.pcode = " + asPartyCode3.ToString + " And saledetail.pno1 = " + asProductCode3.ToString + " union " + _
                    " select distinct credit.creditno from credit inner join creditdetail on credit.creditno=creditdetail.creditno where credit.creditdate >= #" + Format(asShowLastNInvoiceDate_Last6Months, "MM\/dd\/yyyy") + "# " + "And credit.pcode = " + asPartyCode3.ToString + " And creditdetail.pno1 = " + asProductCode3.ToString

        ElseIf asShowLastNInvoice = 4 Then
            ' Sums replace-in detail of this product for the party, over entries dated inside the
            ' window.
            vcmd = "SELECT sum(replaceindetail.quantity) as tot, sum(replaceindetail.amount) as Amt " & _
                            "FROM replacein INNER JOIN replaceindetail ON replacein.creditno = replaceindetail.creditno " & _
                            "WHERE replacein.pcode=" + asPartyCode3.ToString + " and replaceindetail.pno1=" + asProductCode3.ToString + " and replaceindetail.[status] in ('E','F','B') and replacein.creditdate>=#" + Format(asShowLastNInvoiceDate_Last6Months, "MM\/dd\/yyyy") + "#"

            ' Counts the distinct replace-in entries in the window that carry the product; that
            ' count is the divisor for the average.
            selselpno = "select distinct replacein.creditno from replacein inner join replaceindetail on replacein.creditno=replaceindetail.creditno where replacein.creditdate >= #" + Format(asShowLastNInvoiceDate_Last6Months, "MM\/dd\/yyyy") + "# " + "And replacein.pcode = " + asPartyCode3.ToString + " And replaceindetail.pno1 = " + asProductCode3.ToString

        End If

        da1 = New OleDb.OleDbDataAdapter
        da1 = New OleDb.OleDbDataAdapter(vcmd, ocon)
        da1.Fill(tbl1)

        If tbl1.Rows.Count > 0 Then

            Dim datastr As String = ""

            resultStr = ""
            resultStr = tbl1.Rows.Count.ToString
            resultArylst.Add(tbl1.Rows.Count)
            ' A null TOT means no return rows matched, and it is reported as "0" so the grid is
            ' hidden.
            If IsDBNull(tbl1.Rows(0).Item("TOT")) Then
                vcmd = "0"
                ocon.Close()
                e.Result = vcmd
                Exit Sub
            Else
                resultArylst.Add(tbl1.Rows(0).Item("TOT"))
                resultStr = resultStr & ":" & tbl1.Rows(0).Item("TOT")
            End If
            Dim tblinvdet As New DataTable
            tblinvdet.TableName = "TBL2"
            da1 = New OleDb.OleDbDataAdapter(selselpno, ocon)
            da1.Fill(tblinvdet)
            If tblinvdet.Rows.Count > 0 Then

                resultArylst.Add(tbl1.Rows(0).Item("TOT") / tblinvdet.Rows.Count)

                Dim avgQty As Double = 0
                ' A TOT of 10 over 4 invoices gives 2.5, formatted as "2.5"; 10 over 3 gives
                ' "3.33". An average that formats to 0 is shown as 1.
                avgQty = CDbl(Format(tbl1.Rows(0).Item("TOT") / tblinvdet.Rows.Count, "#####.0#"))
                If avgQty = 0 Then
                    avgQty = 1
                End If
                resultStr = resultStr & ":" & avgQty.ToString


            Else

                resultArylst.Add("NF")
                ' When no invoices are found, the average field is left empty, but the extra colon
                ' keeps the description at index 3.
                resultStr = resultStr & ":"
            End If

            resultArylst.Add(asShowmonthStr)
            resultStr = resultStr & ":" & asShowmonthStr

            If ocon.State = ConnectionState.Open Then
                ocon.Close()
            End If
            e.Result = resultStr

        Else
            If ocon.State = ConnectionState.Open Then
                ocon.Close()
            End If
            resultArylst.Add("0")
            resultStr = "0"
            e.Result = resultStr

        End If

        asShowLastNInvoice = 0
        asShowmonth = Nothing
        asShowLastNInvoiceDate_Last6Months = Nothing
        asShowmonthStr = Nothing

        selselpno = Nothing
        vcmd = Nothing

        ocon = Nothing
        tbl1 = Nothing
    End Sub

    ''' <summary>
    ''' Inputs go into fields read by bg3_DoWork; the product name is used only in the tooltip
    ''' description.
    ''' </summary>
    Public Sub asShowPartyProductCreditInfo(ByVal asConnectionString, ByVal asGrd, ByVal PartyCode, ByVal ProductCode, ByVal ProductName)
        On Error Resume Next
        gObj3 = asGrd

        asConnectionString3 = asConnectionString.ToString
        asProductCode3 = CType(ProductCode, Integer)
        asPartyCode3 = CType(PartyCode, Integer)
        asProductName3 = ProductName
        bg3.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' Only the first character of the result is tested: it is "1" for any data result and "0" in
    ''' every hide case. The single row shows a fixed label, the total and the average, and the
    ''' description becomes the tooltip. Column 0 takes half the width and columns 1 and 2 a quarter
    ''' each, that is 1545, 772.5 and 772.5 for a width of 3090.
    ''' </summary>
    Private Sub bg3_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bg3.RunWorkerCompleted
        On Error Resume Next
        Const GridWidth As Integer = 3090
        If bg3.IsBusy <> True Then
            Dim resultStr As String = ""
            resultStr = e.Result


            If Val(Left(resultStr, 1)) = 0 Then
                gObj3.ROWS = 0
                gObj3.COLS() = 0
                gObj3.Visible = False

            Else

                Dim resultStrAry() As String = Split(resultStr, ":", , CompareMethod.Binary)

                gObj3.Width = GridWidth

                gObj3.ScrollBars = 0

                gObj3.ROWS = 0
                gObj3.COLS() = 0
                gObj3.COLS() = 3

                gObj3.ROWS = 1
                gObj3.set_TextMatrix(0, 0, "RETURN INFO")
                gObj3.set_TextMatrix(0, 1, resultStrAry(1))
                gObj3.set_TextMatrix(0, 2, resultStrAry(2))
                gObj3.ToolTipText = resultStrAry(3)
                gObj3.set_ColWidth(0, gObj3.Width / 2)
                gObj3.set_ColWidth(1, (gObj3.Width / 2 / 2))
                gObj3.set_ColWidth(2, (gObj3.Width / 2 / 2))
                gObj3.FIXEDROWS = 0
                gObj3.FIXEDCOLS = 0
                gObj3.Visible = True

            End If
            resultStr = Nothing

        End If
    End Sub
#End Region


    ''' <summary>
    ''' Writes txt to a file named flname plus ".txt" in the application's startup folder, removing
    ''' any existing file first. The writer opens with append set to False, so the file holds only
    ''' txt, in StreamWriter's default UTF-8 encoding. There is no On Error here, so I/O errors
    ''' reach the caller.
    ''' </summary>
    Public Sub asCreateFile(ByVal txt As String, ByVal flname As String)
        If File.Exists(Application.StartupPath & "\" & flname & ".txt") Then File.Delete(Application.StartupPath & "\" & flname & ".txt")
        Dim strw As StreamWriter = New StreamWriter(Application.StartupPath & "\" & flname & ".txt", False)
        strw.Write(txt)
        strw.Close()
    End Sub

#Region "SHOW PENDING QUOTATION INFO"

    Dim asConnectionString4 As String
    Dim asPartyCode4 As Long
    Dim gObj4 As Object
    Private WithEvents bg4 As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Inputs reach the worker through the dictionary; only the grid is kept in a field, for the
    ''' completion handler.
    ''' </summary>
    Public Sub asShowPendingQuotationInfo(ByVal asConnectionString, ByVal PartyCode, ByVal asGRD)
        On Error Resume Next
        Dim dct1 As New Dictionary(Of String, Object)
        gObj4 = asGRD
        dct1.Add("asConnectionString4", asConnectionString.ToString)
        dct1.Add("asPartyCode4", PartyCode)
        bg4.RunWorkerAsync(dct1)

    End Sub
    ''' <summary>
    ''' Returns, as a string, the number of this party's quotations whose convertedinvno is null or
    ''' empty. It returns "0" when the SHOWPENDINGQUOTATION switch is off.
    ''' </summary>
    Private Sub bg4_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bg4.DoWork
        On Error Resume Next
        Dim dct1 As New Dictionary(Of String, Object)
        dct1 = CType(e.Argument, Dictionary(Of String, Object))
        Dim asConnectionString4 As String = dct1.Item("asConnectionString4")
        Dim asPartyCode4 As Integer = dct1.Item("asPartyCode4")


        If bg4.CancellationPending Then
            e.Cancel = True
            If bg4.WorkerSupportsCancellation Then
                bg4.CancelAsync()
            End If
            Exit Sub
        End If

        Dim vcmd As String = ""

        Dim resultArylst As New ArrayList

        If Val(asPartyCode4) = 0 Then
            vcmd = "0"
            e.Result = vcmd
        End If


        Dim resultStr As String = ""
        Dim ocon As New OleDb.OleDbConnection
        ocon.ConnectionString = asConnectionString4

        ocon.Open()

        Dim tbl1 As New DataTable
        tbl1.TableName = "tbl1"
        Dim da1 As New OleDb.OleDbDataAdapter

        Dim AllwdAsPerOper As Boolean = False

        vcmd = "select *  from parameter2 where ucase(fieldname1)='SHOWPENDINGQUOTATION' AND fieldvalue1>0"
        da1 = New OleDb.OleDbDataAdapter(vcmd, ocon)
        da1.Fill(tbl1)

        If tbl1.Rows.Count = 0 Then
            vcmd = "0"
            If ocon.State = ConnectionState.Open Then
                ocon.Close()
            End If
            e.Result = vcmd
            Return
        End If
        ' iif turns null into '', so quotations with a null convertedinvno and those with an empty
        ' one both count as not yet converted.
        vcmd = "select count(*) as tot from quotation where pcode=" + asPartyCode4.ToString + " and iif(convertedinvno  is null,'',convertedinvno)=''"
        tbl1 = New DataTable
        tbl1.Clear()
        da1 = New OleDb.OleDbDataAdapter
        da1 = New OleDb.OleDbDataAdapter(vcmd, ocon)
        da1.Fill(tbl1)

        ' count(*) returns one row even when nothing matches, so the else branch is reached only
        ' when the fill produced no rows at all.
        If tbl1.Rows.Count > 0 Then
            Dim resCnt As Integer = tbl1.Rows(0).Item("tot")
            vcmd = resCnt.ToString
            If ocon.State = ConnectionState.Open Then
                ocon.Close()
            End If
            e.Result = vcmd
        Else
            If ocon.State = ConnectionState.Open Then
                ocon.Close()
            End If
            vcmd = "0"
            e.Result = vcmd
        End If
        vcmd = Nothing

        ocon = Nothing
        tbl1 = Nothing
        da1 = Nothing

        asConnectionString4 = Nothing
        asPartyCode4 = Nothing
    End Sub

    ''' <summary>
    ''' A count of 0, or a result that is not a number, hides the grid. Otherwise one cell shows
    ''' text such as "PENDING QUOTATION: 3", with a Width of 206 (3090 / 15) and a column width of
    ''' 3090, as in the invoice list.
    ''' </summary>
    Private Sub bg4_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bg4.RunWorkerCompleted
        On Error Resume Next

        If bg4.IsBusy <> True Then
            Dim resultStr As String = ""
            resultStr = e.Result

            If Val(resultStr) = 0 Then
                gObj4.ROWS = 0
                gObj4.COLS() = 0
                gObj4.Visible = False

            Else

                Dim resultStrAry() As String = Split(resultStr, ":", , CompareMethod.Binary)

                gObj4.Width = 206
                gObj4.ScrollBars = 0
                gObj4.ROWS = 0
                gObj4.COLS() = 0
                gObj4.COLS() = 1


                gObj4.ROWS = 1

                gObj4.set_TextMatrix(0, 0, "PENDING QUOTATION: " & resultStr.ToUpper)
                gObj4.set_ColWidth(0, 3090)
                gObj4.FIXEDROWS = 0
                gObj4.FIXEDCOLS = 0

                gObj4.Visible = True

                resultStrAry = Nothing
            End If
            resultStr = Nothing

        End If
    End Sub

#End Region


#Region "SHOW PROD RETURN INFO"

    Dim SR_connectinstring As String
    Dim SR_pcode As Integer
    Dim SR_Pno As Integer
    Dim SR_Obj As Object
    Private WithEvents bgSR As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Unlike the other starters it has no On Error, so a worker that is still busy, or an input
    ''' that cannot convert to Integer on assignment, raises an error to the caller.
    ''' </summary>
    Public Sub ProdReturnInfo(ByVal pcode, ByVal pno, ByVal rjGrd, ByVal rjconnectinstring)
        SR_connectinstring = rjconnectinstring
        SR_pcode = pcode
        SR_Pno = pno
        SR_Obj = rjGrd
        bgSR.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' When the SHOWPRODRETURNINFOSALE switch is on, returns every credit-note line for this party
    ''' and product, newest first, as a DataTable with the columns Pname, Qty and Return Date. When
    ''' the switch is off, e.Result is left Nothing.
    ''' </summary>
    Private Sub bgSR_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgSR.DoWork
        On Error Resume Next

        If bgSR.CancellationPending Then
            e.Cancel = True
            If bgSR.WorkerSupportsCancellation Then
                bgSR.CancelAsync()
            End If
            Exit Sub
        End If

        Dim vcmd As String = ""

        Dim ocon As New OleDb.OleDbConnection
        ocon.ConnectionString = SR_connectinstring
        ocon.Open()
        Dim tbl1 As New DataTable
        Dim da1 As OleDb.OleDbDataAdapter
        Dim tblAllwSaleReturnInfo As New DataTable
        Dim daallow As New OleDb.OleDbDataAdapter
        vcmd = "select *  from parameter2 where ucase(fieldname1)='SHOWPRODRETURNINFOSALE' AND fieldvalue1>0"
        daallow = New OleDb.OleDbDataAdapter(vcmd, ocon)
        daallow.Fill(tblAllwSaleReturnInfo)
        If tblAllwSaleReturnInfo.Rows.Count > 0 Then

            ' Left outer joins keep credit notes that have no matching detail or product rows, but
            ' the b.pno1 filter then requires a detail row for the product.
            vcmd = "SELECT c.pname AS Pname, b.quantity AS Qty," & _
                            " a.creditdate AS [Return Date] " & _
                             "FROM  ((credit a LEFT OUTER JOIN creditdetail b ON a.creditno = b.creditno) LEFT OUTER JOIN product c ON b.pno1 = c.pno1)" & _
                                      " WHERE a.pcode =" & SR_pcode & " and b.pno1=" & SR_Pno & " order by a.creditdate desc "

            da1 = New OleDb.OleDbDataAdapter
            da1 = New OleDb.OleDbDataAdapter(vcmd, ocon)
            da1.Fill(tbl1)

            e.Result = tbl1
        End If
        If ocon.State = ConnectionState.Open Then
            ocon.Close()
        End If
        vcmd = Nothing

        ocon = Nothing
        tbl1 = Nothing
        da1 = Nothing

        tblAllwSaleReturnInfo = Nothing
        daallow = Nothing

    End Sub

    ''' <summary>
    ''' Row 0 holds the headers. Each returned record adds one row, written at r starting from 1,
    ''' and its date shows only the month and year.
    ''' </summary>
    Private Sub bgSR_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgSR.RunWorkerCompleted
        On Error Resume Next

        If bgSR.IsBusy <> True Then
            Dim rgrd As New DataTable
            rgrd = e.Result


            SR_Obj.rows = 0
            SR_Obj.cols = 0

            If rgrd.Rows.Count = 0 Then
                SR_Obj.Visible = False
                Exit Sub
            End If


            ' The row count starts below the record count before the loop adds one row per record:
            ' three records give 2 + 3 = 5 rows, and one record gives 1 + 1 = 2.
            If rgrd.Rows.Count > 1 Then
                SR_Obj.rows = rgrd.Rows.Count - 1
            Else
                SR_Obj.rows = rgrd.Rows.Count
            End If

            SR_Obj.cols = 3
            SR_Obj.set_ColWidth(0, 1800)
            SR_Obj.set_ColWidth(1, 500)
            SR_Obj.set_ColWidth(2, 1300)


            SR_Obj.Height = 1600

            SR_Obj.BackColor = Color.FromArgb(255, 224, 192)
            SR_Obj.set_ColAlignmentFixed(0, 1)
            SR_Obj.set_ColAlignmentFixed(1, 3)
            SR_Obj.set_ColAlignmentFixed(2, 3)


            SR_Obj.set_ColAlignment(0, 1)
            SR_Obj.set_ColAlignment(1, 7)
            SR_Obj.set_ColAlignment(2, 1)


            SR_Obj.set_TextMatrix(0, 0, "RETURN PRODUCT")
            SR_Obj.set_TextMatrix(0, 1, "QTY")
            SR_Obj.set_TextMatrix(0, 2, "RETURN DATE")


            Dim r As Integer = 1

            If rgrd.Rows.Count > 0 Then
                SR_Obj.Visible = True

                Dim c As Integer = 0
                Dim i As Integer = 0
                For i = 0 To rgrd.Rows.Count - 1

                    SR_Obj.rows += 1

                    SR_Obj.set_TextMatrix(r, 0, rgrd.Rows(i).Item("Pname"))
                    SR_Obj.set_TextMatrix(r, 1, rgrd.Rows(i).Item("Qty"))

                    ' Unlike the SQL date literals, this slash is not escaped, so the culture's
                    ' date separator is used.
                    SR_Obj.set_TextMatrix(r, 2, Format(rgrd.Rows(i).Item("Return Date"), "MM/yyyy"))
                    r = r + 1

                    ' The shading alternates with each record and is applied to row i.
                    If c = 0 Then
                        SR_Obj.col = 0
                        SR_Obj.row = i
                        SR_Obj.CellBackColor = Color.FromArgb(255, 224, 192)
                        SR_Obj.col = 1
                        SR_Obj.CellBackColor = Color.FromArgb(255, 224, 192)
                        SR_Obj.col = 2
                        SR_Obj.CellBackColor = Color.FromArgb(255, 224, 192)
                    Else
                        SR_Obj.col = 0
                        SR_Obj.row = i
                        SR_Obj.CellBackColor = Color.FromArgb(255, 255, 255)
                        SR_Obj.col = 1
                        SR_Obj.CellBackColor = Color.FromArgb(255, 255, 255)
                        SR_Obj.col = 2
                        SR_Obj.CellBackColor = Color.FromArgb(255, 255, 255)
                    End If
                    If c = 1 Then
                        c = 0
                    Else
                        c = c + 1
                    End If
                Next
            Else
                SR_Obj.Visible = False
                SR_Obj.rows += 1
            End If

            rgrd = Nothing
            r = Nothing
        End If

    End Sub
#End Region


#Region "SHOW PARTY CREDIT LIMIT DETAIL"

    Dim crConnectionString As String
    Dim crPcode As Long
    Dim crInvtype As String
    ''' <summary>
    ''' The completion handler reads only this field; the other inputs travel to the worker in the
    ''' dictionary.
    ''' </summary>
    Dim CrlObj As Object
    Private WithEvents bgCr As New System.ComponentModel.BackgroundWorker
 
    Public Sub asShowPartyCreditLimit(ByVal pmsConnectionString, ByVal asGrd, ByVal pcode, ByVal InvoiceType)
        Dim dct1 As New Dictionary(Of String, Object)
        CrlObj = asGrd
        dct1.Add("crConnectionString", pmsConnectionString)
        dct1.Add("crPcode", pcode)
        dct1.Add("crInvtype", InvoiceType)
        bgCr.RunWorkerAsync(dct1)
    End Sub
    ''' <summary>
    ''' When SHOWPARTYCREDITLIMIT has FieldValue1 = 1, returns a one-row table with Amount, Credit
    ''' Limit and Pending Limit; only the invoice type "SALE" builds that query. When the switch is
    ''' off, e.Result is left Nothing.
    ''' </summary>
    Private Sub bgCr_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgCr.DoWork
        On Error Resume Next
        Dim dct1 As New Dictionary(Of String, Object)
        dct1 = CType(e.Argument, Dictionary(Of String, Object))
        Dim asConnectionString12 As String = dct1.Item("crConnectionString")
        Dim asPcode2 As Integer = dct1.Item("crPcode")
        Dim asInvtypeCr As String = dct1.Item("crInvtype")

        If bgCr.CancellationPending Then
            e.Cancel = True
            If bgCr.WorkerSupportsCancellation Then
                bgCr.CancelAsync()
            End If
            Exit Sub
        End If

        Dim ccon As New OleDb.OleDbConnection
        ccon.ConnectionString = asConnectionString12
        ccon.Open()
        Dim vcmd As String


        Dim tblParameter As New DataTable
        Dim daParameter As New OleDb.OleDbDataAdapter

        vcmd = "select * from Parameter2 where FieldName1='SHOWPARTYCREDITLIMIT' and FieldValue1=1"
        daParameter = New OleDb.OleDbDataAdapter(vcmd, ccon)
        daParameter.Fill(tblParameter)

        Dim tbl1 As New DataTable
        Dim da1 As New OleDb.OleDbDataAdapter

        If tblParameter.Rows.Count > 0 Then

            If asInvtypeCr = "SALE" Then
                ' Pending Limit is the credit limit minus the amount outstanding (gross minus
                ' paid) over all the party's sales. A limit of 50000 with gross 30000 and paid
                ' 12000 gives 50000 - 18000 = 32000.
                vcmd = "select Sum(a.gross) as Amount, Max(b.creditlimit) as [Credit Limit], Max(b.creditlimit) - (Sum(a.gross) - Sum(a.paid)) as [Pending Limit] from sale as a Left join party as b on a.pcode=b.pcode where a.pcode=" & asPcode2 & ""
            End If

            da1 = New OleDb.OleDbDataAdapter
            da1 = New OleDb.OleDbDataAdapter(vcmd, ccon)
            da1.Fill(tbl1)
            e.Result = tbl1
        End If
        ccon.Close()
        asConnectionString12 = Nothing
        asPcode2 = Nothing
        asInvtypeCr = Nothing
    End Sub
    Private Sub bgCr_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgCr.RunWorkerCompleted
        On Error Resume Next

        If bgCr.IsBusy <> True Then
            Dim rgrd As New DataTable
            rgrd = e.Result


            CrlObj.rows = 0
            CrlObj.cols = 0

            ' Two rows are set here and one more is added in the data branch, which gives the rows
            ' 0 to 2 that are written below.
            CrlObj.rows = 2
            CrlObj.cols = 2

            CrlObj.Height = 70.0
            CrlObj.BackColor = Color.FromArgb(255, 224, 192)
            CrlObj.set_ColWidth(0, 1800)
            CrlObj.set_ColWidth(1, 1250)
            CrlObj.set_ColAlignmentFixed(0, 1)
            CrlObj.set_ColAlignmentFixed(1, 3)
            CrlObj.set_ColAlignment(0, 1)
            CrlObj.set_ColAlignment(1, 7)
            Dim r As Integer = 1


            If rgrd.Rows.Count > 0 Then
                CrlObj.Visible = True

                ' A credit limit that formats as empty or as 0.00 hides the grid, but the cells
                ' are still filled.
                If Format(rgrd.Rows(0).Item("Credit Limit"), "0.00") = "" Or Format(rgrd.Rows(0).Item("Credit Limit"), "0.00") = "0.00" Then
                    CrlObj.Visible = False
                End If
                Dim c As Integer = 0
                Dim i As Integer = 0
                CrlObj.rows += 1
                CrlObj.set_TextMatrix(0, 0, "Credit Limit")
                CrlObj.set_TextMatrix(1, 0, "Amount")
                CrlObj.set_TextMatrix(2, 0, "Pending Limit")
                CrlObj.set_TextMatrix(0, 1, Format(rgrd.Rows(0).Item("Credit Limit"), "0.00"))
                CrlObj.set_TextMatrix(1, 1, Format(rgrd.Rows(0).Item("Amount"), "0.00"))
                CrlObj.set_TextMatrix(2, 1, Format(rgrd.Rows(0).Item("Pending Limit"), "0.00"))


                ' All six cells, labels and values alike, get the same 255,224,192 background.
                CrlObj.col = 0
                CrlObj.row = 0
                CrlObj.CellBackColor = Color.FromArgb(255, 224, 192)
                CrlObj.col = 1
                CrlObj.CellBackColor = Color.FromArgb(255, 224, 192)

                CrlObj.col = 0
                CrlObj.row = 1
                CrlObj.CellBackColor = Color.FromArgb(255, 224, 192)
                CrlObj.col = 1
                CrlObj.CellBackColor = Color.FromArgb(255, 224, 192)

                CrlObj.col = 0
                CrlObj.row = 2
                CrlObj.CellBackColor = Color.FromArgb(255, 224, 192)
                CrlObj.col = 1
                CrlObj.CellBackColor = Color.FromArgb(255, 224, 192)

            Else

                CrlObj.Visible = False
                CrlObj.rows += 1
            End If

            rgrd = Nothing
            r = Nothing
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Creates bg1 to bg4 and turns on cancellation for each. bgSR and bgCr are created at their
    ''' declarations and keep the default settings. Assigning these WithEvents fields is what
    ''' attaches their Handles methods.
    ''' </summary>
    Public Sub New()
        On Error Resume Next
        bg1 = New System.ComponentModel.BackgroundWorker
        bg1.WorkerSupportsCancellation = True
        bg2 = New System.ComponentModel.BackgroundWorker
        bg2.WorkerSupportsCancellation = True
        bg3 = New System.ComponentModel.BackgroundWorker
        bg3.WorkerSupportsCancellation = True
        bg4 = New System.ComponentModel.BackgroundWorker
        bg4.WorkerSupportsCancellation = True

    End Sub

End Class

End Namespace

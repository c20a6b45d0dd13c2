' Turns the order grid into stored orders. Each checked group of three columns is one party's
' order, and each row with a nonzero quantity becomes an orderindetail line priced through the
' rate helpers. One orderin header and a link back in WebOrder follow each party's lines. Rates
' come from a chain: the web order detail rate, else the product's sale rate or the party's
' billing column, then any party-product rate, before tax is recalculated. The helpers filter the
' DefaultView of shared form tables, so each call leaves its filter in place for the next user of
' that view. After at least one order is saved, the grid and its party columns are cleared.
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web

Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one "|PMS|"-joined entry per saved order (party name, order number, line count,
    ''' MORNING or EVENING), an empty list when nothing was saved, or Nothing after an error.
    ''' </summary>
    Private Function asMakeOrderPartyWise() As ArrayList
        ' A failing statement shows its error and ends the run, which then returns Nothing.
        On Error GoTo MakeFailed
        Dim Cnt As Integer
        Dim gl1 As ArrayList
        gl1 = New ArrayList
        Dim lb1 As ArrayList
        lb1 = New ArrayList
        Dim gl2 As Integer
        gl2 = 0
        Dim gl3 As String
        gl3 = ""
        Dim lb2 As ArrayList
        lb2 = New ArrayList
        Dim qr1 As OleDbDataAdapter
        qr1 = New OleDbDataAdapter
        Dim qr2 As String
        qr2 = ""
        If asCon.State = ConnectionState.Closed Then
            asCon.ConnectionString = asConStr
            asCon.Open()
        End If
        ' Party columns start at index 3 and come in threes: pI holds quantities, pI+1 carries the
        ' factory number in its cell Tag, and pI+2 the vehicle number in its Tag; row 0 holds the
        ' include flag tested next.
        For pI As Integer = 3 To dg.Columns.Count - 1 Step 3
            If dg.Rows(0).Cells(pI).Value = False Then Continue For
            If dg.Columns(pI).HeaderText = "FACTORY" And dg.Columns(pI).HeaderText = "VEHICLE" Then
                Continue For
            End If
            ' The next order number is one past the highest stored sno, or 1 for an empty table;
            ' it is read per column after the previous party's header was inserted, so each saved
            ' party gets the next number.
            qr2 = "select max(sno) as tot from orderin where sno>0 "
            If asCon.State = ConnectionState.Closed Then
                asCon.ConnectionString = asConStr
                asCon.Open()
            End If
            Dim qr3 As OleDbCommand
            qr3 = New OleDbCommand
            qr3 = New OleDbCommand(qr2, asCon)
            Cnt = 1
            If (IsDBNull(qr3.ExecuteScalar) = False) Then
                Cnt = qr3.ExecuteScalar + 1
            End If

            Dim prcnt As Integer
            Dim tAmt As Double
            Dim tTax As Double
            prcnt = 0
            tAmt = 0
            tTax = 0
            Dim wbOrdNo As String
            wbOrdNo = ""

            Dim MRngvsi As Integer
            Dim tratype As Integer
            MRngvsi = 0
            tratype = 0

            ' The column Name carries "|PMS|"-separated fields: party code, web order id, web
            ' order counter and shift type (0 is reported as MORNING). The first line of the
            ' header is the party name used in the result.
            Dim sMrnglist() As String = Split(Me.dg.Columns(pI).Name, "|PMS|")
            wbOrdNo = sMrnglist(1)

            Dim pMrnglist() As String = Split(Me.dg.Columns(pI).HeaderText, vbCrLf)
            MRngvsi = Val(sMrnglist(2))
            tratype = Val(sMrnglist(3))

            gl3 = pMrnglist(0)

            ' Row 0 holds the flags and the last row is not read, so only rows 1 to Count-2 carry
            ' products.
            For I As Integer = 1 To dg.Rows.Count - 2
                Dim pc As Integer
                Dim gl4 As String
                pc = 0
                gl4 = ""
                gl2 = Val(sMrnglist(0))
                gl3 = pMrnglist(0)
                pc = Val(dg.Rows(I).Cells(pI + 1).Tag)

                gl4 = dg.Rows(I).Cells(pI + 1).Value

                Dim qr4 As DataTable
                qr4 = New DataTable
                qr4.Clear()
                Dim gl6 As Integer
                gl6 = 0
                Dim abctst As String
                abctst = "."
                Dim gl5 As Double
                gl5 = 0
                Dim gl7 As Double
                gl7 = 0
                Dim gl8 As Double
                gl8 = 0
                Dim gl9 As Integer
                gl9 = 0
                Dim gl10 As Integer
                gl10 = 0
                Dim gl11 As Double
                gl11 = 0
                Dim gl12 As Double
                gl12 = 0
                Dim gl13 As Double
                gl13 = 0
                Dim gl14 As Double
                gl14 = 0
                Dim gl15 As Double
                gl15 = 0
                Dim gl16 As Double
                gl16 = 0
                Dim gl17 As String
                gl17 = ""
                Dim gl18 As Double
                gl18 = 0
                Dim gl19 As Integer
                gl19 = 0
                Dim gl20 As Double
                gl20 = 0
                Dim ggcrtn As Integer
                ggcrtn = 0
                Dim gggstr As String
                gggstr = ""
                Dim gg1 As Double
                gg1 = 0
                Dim gg2 As Double
                gg2 = 0
                ' Cell 1 holds the product code and the party column holds the ordered quantity; a
                ' zero or non-numeric quantity skips the row.
                gl6 = Val(dg.Rows(I).Cells(1).Value)
                gl5 = Val(dg.Rows(I).Cells(pI).Value)
                ggcrtn = pc
                gggstr = gl4
                gl19 = Val(dg.Rows(I).Cells(pI + 2).Tag)


                If Val(dg.Rows(I).Cells(pI).Value) = 0 Then
                    Continue For
                End If

                Dim dv As DataView
                dv = New DataView
                dv.RowFilter = ""
                ' dv is the shared default view of dtP; asGetRateParty below refilters that same
                ' view by the same product code, so the row read at dv(0) afterwards stays the
                ' same.
                dv = dtP.DefaultView
                dv.RowFilter = "pno1=" & gl6
                If dv.Count > 0 Then


                    ' prcnt counts only products found in dtP; a code missing there is skipped and
                    ' not counted.
                    prcnt = prcnt + 1

                    gl14 = dv(0)("salerate")
                    gl10 = dv(0)("pack1")
                    gl11 = dv(0)("pack2")
                    gl20 = dv(0)("noofcase")
                    Dim phyRate As Double
                    ' Rate precedence: a rate from the loaded web order details wins; failing that
                    ' the product's sale rate, replaced by the party's billing column value when
                    ' positive; asGetRate then overrides either with a nonzero party-product rate.
                    phyRate = asGetRateAccordingToWebOrder_050517(gl2, gl6)
                    If phyRate = 0 Then
                        phyRate = dv(0)("salerate")
                        Dim PartyRate As Double
                        PartyRate = 0
                        PartyRate = Val(asGetRateParty(gl2, gl6, 0))
                        If PartyRate > 0 Then
                            phyRate = PartyRate
                        End If
                    End If
                    phyRate = asGetRate(phyRate, gl6, gl2)
                    gl14 = phyRate

                    gl15 = dv(0)("mrp")
                    gl16 = IIf(IsDBNull(dv(0)("instrate")), 0, dv(0)("instrate"))
                    gl18 = IIf(IsDBNull(dv(0)("traderate")), 0, dv(0)("traderate"))
                    gl17 = IIf(IsDBNull(dv(0)("saletax")), "STF", dv(0)("saletax"))


                    Dim t_pcode As Integer
                    t_pcode = 0

                    t_pcode = gl6

                    Dim tmpPTR As Double
                    tmpPTR = 0

                    ' Sk_RateWithoutTax_250310 works from the sale tax code and MRP; a positive
                    ' result replaces the rate, rounded to two decimals, otherwise the rate is
                    ' kept.
                    tmpPTR = Sk_RateWithoutTax_250310(gl14, gl17, gl15, Me.asCon)

                    If tmpPTR > 0 Then
                        gl14 = Val(Format(tmpPTR, "#######0.00"))
                    End If

                    Dim tmp_qty As Double
                    tmp_qty = 0

                    tmp_qty = gl5

                    tmp_qty = Val(Format(tmp_qty, "########.00"))

                    ' Tax is worked out on the rounded quantity and rate, rounded to two decimals,
                    ' and summed into tTax for the header.
                    gl13 = asCalTaxAmt(Me.asCon, gl17, tmp_qty, gl14, gl15, Nothing, Nothing, Nothing, 0, Nothing, Nothing, "")
                    gl13 = Val(Format(gl13, "#######0.00"))

                    tTax = tTax + gl13
                    Dim NetAMOUNT As Double
                    NetAMOUNT = tmp_qty * gl14
                    NetAMOUNT = Val(Format(NetAMOUNT, "########0.00"))
                    gl12 = NetAMOUNT + gl13


                    ' Net rate is the line total including tax per unit, e.g. quantity 10, rate
                    ' 12.50 and tax 7.50 give amount 125.00, net amount 132.50 and net rate 13.25.
                    Dim netrate As Double
                    netrate = gl12 / tmp_qty
                    netrate = Val(Format(netrate, "########0.00"))
                    tAmt = tAmt + NetAMOUNT

                    Dim boxPkstr As String
                    boxPkstr = ""

                    Dim vrs As Double = gl5
                    Dim tpk As Double
                    tpk = 0
                    ' Packing is the quantity in cases: with noofcase 12, a quantity of 24 gives
                    ' "2-0-0" and 25 gives 2.0833, formatted to "2.08-0-0"; a noofcase of zero or
                    ' less leaves 0 cases.
                    If gl20 > 0 Then
                        tpk = vrs / gl20
                    End If
                    If CInt(tpk) = tpk Then
                    Else
                        tpk = Val(Format(tpk, "####0.0#"))
                    End If

                    boxPkstr = Val(tpk).ToString & "-0-0"
                    ' OleDb placeholders are positional, so parameters must be added in exactly
                    ' the column order of this statement; their names are not used for matching.
                    ' batchno is always ".".
                    qr2 = "Insert into orderindetail(sno,pno1,quantity,rate,amount,mrp,taxper,tax,batchno,netrate,netamount,vehicleno,factoryno,packing)values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                    Dim qr5 As OleDbCommand
                    qr5 = New OleDbCommand
                    qr5 = New OleDbCommand(qr2, asCon)
                    qr5.Parameters.AddWithValue("@sno", Cnt)
                    qr5.Parameters.AddWithValue("@pno1", gl6)
                    qr5.Parameters.AddWithValue("@quantity", tmp_qty)
                    qr5.Parameters.AddWithValue("@rate", gl14)
                    qr5.Parameters.AddWithValue("@amount", NetAMOUNT)
                    qr5.Parameters.AddWithValue("@mrp", gl15)
                    qr5.Parameters.AddWithValue("@taxper", gl17)
                    qr5.Parameters.AddWithValue("@tax", gl13)
                    qr5.Parameters.AddWithValue("@batchno", abctst)
                    qr5.Parameters.AddWithValue("@netrate", netrate)
                    qr5.Parameters.AddWithValue("@netamount", gl12)
                    qr5.Parameters.AddWithValue("@vehicleno", gl19)
                    qr5.Parameters.AddWithValue("@factoryno", ggcrtn)
                    qr5.Parameters.AddWithValue("@packing", boxPkstr)
                    qr5.ExecuteNonQuery()
                    qr5.Dispose()

                End If

            Next
            ' A header is written only when at least one line was inserted, and it uses the same
            ' Cnt as its detail rows.
            If prcnt > 0 Then
                Dim dtnow As Date
                Dim gg1 As Double
                Dim gg2 As Double
                Dim gg3 As String
                gg3 = ""
                gg1 = 0
                gg2 = 0
                dtnow = New DateTime(dtPick.Value.Year, dtPick.Value.Month, dtPick.Value.Day)

                ' Stores the party's billing column name (default "SaleRate") as the calculation
                ' basis.
                gg3 = asGetRateParty(gl2, 0, 1)

                Dim gg4 As Double
                gg4 = 0
                gg4 = tAmt + tTax
                ' gg2 is the total rounded to a whole number and gg1 the size of the adjustment
                ' without its sign: 102.40 gives 102 and 0.40, while 102.60 gives 103 and 0.40.
                ' Math.Round rounds midpoints to the even number, so 102.50 gives 102.
                If Math.Round(gg4) > gg4 Then
                    gg1 = Math.Round(gg4) - gg4
                    gg2 = Math.Round(gg4)
                Else
                    gg1 = gg4 - Math.Round(gg4)
                    gg2 = Math.Round(gg4)
                End If
                Dim gglp As String
                gglp = ""
                Dim wbOrd As String
                wbOrd = ""
                ' Unchecked, the footer lists every custordid for the party in dtWBOrder; checked,
                ' only the id carried by this column.
                If cbOrdType.Checked = False Then
                    wbOrd = asGetOderNoAccordingToParty(gl2, Me.dtWBOrder)
                Else
                    wbOrd = wbOrdNo
                End If

                gglp = "ORDER IN FROM WEB ORDER FOR DATE: " & Format(dtPick.Value, "dd/MM/yyyy")


                ' Same positional rule as the detail insert: the thirteen parameters follow the
                ' column list order.
                qr2 = "insert into orderin(sno,[date],pcode,calculationon,noofitem,total,gross,RoundedOff,narration,prodwisetax,footer,ordershift,WebOrderCounter)values(?,?,?,?,?,?,?,?,?,?,?,?,?)"
                Dim qr6 As OleDbCommand
                qr6 = New OleDbCommand
                qr6 = New OleDbCommand(qr2, asCon)
                qr6.Parameters.AddWithValue("@sno", Cnt)
                qr6.Parameters.Add("@date", OleDbType.Date).Value = dtnow
                qr6.Parameters.AddWithValue("@pcode", gl2)
                qr6.Parameters.AddWithValue("@calculationon", gg3)
                qr6.Parameters.AddWithValue("@noofitem", prcnt)
                qr6.Parameters.AddWithValue("@total", tAmt)
                qr6.Parameters.AddWithValue("@gross", gg2)
                qr6.Parameters.AddWithValue("@RoundedOff", gg1)
                qr6.Parameters.AddWithValue("@narration", gglp)
                qr6.Parameters.AddWithValue("@prodwisetax", tTax)
                qr6.Parameters.AddWithValue("@footer", wbOrd)
                qr6.Parameters.AddWithValue("@ordershift", tratype)
                qr6.Parameters.AddWithValue("@WebOrderCounter", MRngvsi)
                qr6.ExecuteNonQuery()
                qr6.Dispose()

                ' Links the web order to the new order number; only the id from the column name is
                ' updated, even when the footer lists several.
                qr2 = "Update WebOrder set orderinno=? where custordid=?"
                qr6 = New OleDbCommand(qr2, asCon)
                qr6.Parameters.AddWithValue("@orderinno", Cnt)
                qr6.Parameters.AddWithValue("@custordid", wbOrdNo)
                qr6.ExecuteNonQuery()
                qr6.Dispose()
                lb2.Add("|PMS|" & gl3 & "|PMS|" & Cnt.ToString & "|PMS|" & prcnt.ToString & "|PMS|" & IIf(tratype = 0, "MORNING", "EVENING"))
            End If
        Next
        If (asCon Is Nothing) = False Then
            If asCon.State <> ConnectionState.Closed Then
                asCon.Close()
            End If
        End If
        ' When something was saved, JK_saveOrdeManipulation runs with 1, then rows are cleared and
        ' party columns removed from last down to index 3. Going downward keeps the indices still
        ' to be removed from shifting; the first three columns stay.
        If lb2.Count > 0 Then
            Call JK_saveOrdeManipulation(1)
            dg.Rows.Clear()
            For pI As Integer = dg.ColumnCount - 1 To 3 Step -1
                dg.Columns.RemoveAt(pI)
            Next
            dtPick.Value = Now.Date
        End If
        Return lb2
MakeFailed:
        MsgBox(Err.Description)
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the saleRate of the first dtWBOrderDetail row for this party and product, or 0 when
    ''' there is none; 0 makes the caller fall back to product and party rates. The filter stays on
    ''' the table's default view.
    ''' </summary>
    Private Function asGetRateAccordingToWebOrder_050517(Pcode As Long, ProductCode As Long) As Double
        Dim dv7 As DataView
        dv7 = New DataView
        dv7 = Me.dtWBOrderDetail.DefaultView
        dv7.RowFilter = ""
        dv7.RowFilter = "pcode=" & Pcode.ToString & " and pno1=" & ProductCode.ToString
        Dim gg6 As Double
        gg6 = 0
        If dv7.Count > 0 Then
            gg6 = dv7(0)("saleRate")
        End If
        Return gg6
    End Function

    ''' <summary>
    ''' Joins every custordid for the party in view order, e.g. "W1, W2"; returns an empty string
    ''' when the party has none. Repeated ids are kept.
    ''' </summary>
    Private Function asGetOderNoAccordingToParty(PartyCode As Long, OrdTable As DataTable) As String
        Dim dv7 As DataView
        dv7 = New DataView
        dv7.RowFilter = ""
        dv7 = OrdTable.DefaultView
        dv7.RowFilter = "pcode=" & PartyCode.ToString

        Dim gg1 As String
        gg1 = ""

        If dv7.Count > 0 Then

            For I As Integer = 0 To dv7.Count - 1
                If gg1 = "" Then
                    gg1 = dv7(I)("custordid")
                Else
                    gg1 = gg1 & ", " & dv7(I)("custordid")
                End If
            Next
        End If
        Return gg1
    End Function
    ''' <summary>
    ''' Like the two-argument form but also filtered by product, with each id followed by its
    ''' quantity, e.g. "W1 [Q:5], W2 [Q:3]"; a row is skipped when its custordid already appears
    ''' anywhere in the text built so far.
    ''' </summary>
    Private Function asGetOderNoAccordingToParty(PartyCode As Long, ProductCode As Long, OrdTable As DataTable) As String
        Dim dv7 As DataView
        dv7 = New DataView
        dv7.RowFilter = ""
        dv7 = OrdTable.DefaultView
        dv7.RowFilter = "pcode=" & PartyCode.ToString & " and pno1=" & ProductCode.ToString

        Dim gg1 As String
        gg1 = ""

        If dv7.Count > 0 Then

            For I As Integer = 0 To dv7.Count - 1
                If gg1 = "" Then
                    gg1 = dv7(I)("custordid") & " [Q:" & dv7(I)("QTY").ToString & "]"
                Else
                    If gg1.Contains(dv7(I)("custordid")) = False Then
                        gg1 = gg1 & ", " & dv7(I)("custordid") & " [Q:" & dv7(I)("QTY").ToString & "]"
                    End If
                End If
            Next
        End If
        Return gg1
    End Function
    ''' <summary>
    ''' Looks up a party-specific rate for the product in dtPRate; a missing or zero rate falls back
    ''' to ProductRate. Under On Error Resume Next, a rate that cannot convert to Double, such as
    ''' DBNull, leaves 0 and also falls back.
    ''' </summary>
    Private Function asGetRate(ProductRate As Double, PrdCode As Long, PartyCode As Long) As Double
        On Error Resume Next
        Dim rateCustomer As Double
        rateCustomer = 0
        Dim dv As DataView
        dv = New DataView
        dv.RowFilter = ""
        dv = dtPRate.DefaultView
        dv.RowFilter = "pcode=" & PartyCode.ToString & " and product=" & PrdCode.ToString
        If dv.Count > 0 Then
            rateCustomer = dv(0)("rate")
        End If
        If rateCustomer = 0 Then
            rateCustomer = ProductRate
        End If

        Return rateCustomer
    End Function
    ''' <summary>
    ''' With tp = 1, returns the party's BillingOn column name, or "SaleRate" if the party is
    ''' missing or BillingOn is null. Otherwise reads that named column from the product's dtP row,
    ''' using SaleRate when it is zero, and returns it as text, or "0" if the product is absent.
    ''' </summary>
    Private Function asGetRateParty(PartyCode As Long, ProductCode As Long, Optional tp As Integer = 0) As String
        On Error Resume Next
        Dim dv As DataView
        dv = New DataView
        Dim CustomerRate As String
        CustomerRate = "SaleRate"
        dv.RowFilter = ""
        dv = dtParty.DefaultView
        dv.RowFilter = "pcode=" & PartyCode.ToString
        If dv.Count > 0 Then
            If IsDBNull(dv(0)("BillingOn")) = True Then
            Else
                CustomerRate = dv(0)("BillingOn")
            End If
        End If
        If tp = 1 Then
            Return CustomerRate
        End If
        dv.RowFilter = ""
        dv = dtP.DefaultView
        dv.RowFilter = "pno1=" & ProductCode.ToString
        Dim rateCustomer As Double
        rateCustomer = 0
        If dv.Count > 0 Then
            ' If BillingOn names a column that dtP lacks, the error is skipped, rateCustomer stays
            ' 0, and SaleRate is used.
            rateCustomer = dv(0)(CustomerRate)
            If rateCustomer = 0 Then
                rateCustomer = dv(0)("SaleRate")
            End If
        End If
        Return rateCustomer.ToString
    End Function
End Class
End Namespace

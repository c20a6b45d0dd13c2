' Turns the quantities typed into a date's order grid into OrderIn master rows and OrderIndetail
' rows through OleDb, grouping each three-column block of the grid by the factory number kept in
' its middle cell's Tag. The single function first looks for orders already on the picked date,
' asks before overwriting them, refuses when any of their details has a released quantity, and
' then deletes them. For each factory group it takes the next serial number, prices each row from
' the product table dtP and the tax helpers, and writes the details before one master with rounded
' totals. It shares the form's connection asCon, the grid dg, dtPick and dtP, and resets the grid
' once at least one order has been made.
Imports System.Data.OleDb
Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces that day's orders with one OrderIn per distinct key in the grid's factory cell
    ''' Tags. It returns "narration|PMS|factory|PMS|sno|PMS|itemcount" strings, or Nothing if the
    ''' user declines, the day's orders are already invoiced or a statement fails.
    ''' </summary>
    Private Function asMakeOrderFactoryWise_1() As ArrayList
        ' A failing statement shows its error and ends the run, which then returns Nothing.
        On Error GoTo MakeFailed
        Dim arr As New ArrayList
        Dim narArr As New ArrayList
        Dim mycol As Integer = 0
        Dim factoryname As String = ""
        Dim arr1 As New ArrayList
        Dim da As New OleDbDataAdapter
        Dim strQ As String = ""
        ' Dates go into # delimited literals in month/day/year order; the escaped slash keeps a
        ' literal slash whatever the current culture's date separator is.
        strQ = "Select * from orderin where date=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#"
        Dim dt As New DataTable
        If asCon.State = ConnectionState.Closed Then
            asCon.ConnectionString = asConStr
            asCon.Open()
        End If

        da = New OleDbDataAdapter(strQ, asCon)
        da.Fill(dt)
        da.Dispose()
        If dt.Rows.Count > 0 Then
            'convert in order
            Dim msg As String = ""
            Dim deleteOldOrder As Boolean = False
            msg = "Web order found converted in ORDER For Date: " & Format(dtPick.Value.Date, "dd/MM/yyyy") & ". Do you want to ORVERWRITE?" & vbCrLf & "Note: If you click YES, old ORDER will be OVERWRITTEN."
            If MsgBox(msg, vbYesNo + vbQuestion, "Confirm Overwrite") = vbNo Then
                Return Nothing
            Else
                deleteOldOrder = True
                ' A positive sum of ReleaseQty over the day's details means part of the order has
                ' moved on to a sale invoice, so the overwrite is refused.
                strQ = "SELECT sum(OrderIndetail.ReleaseQty) as tot FROM OrderIn INNER JOIN OrderIndetail ON OrderIn.sno = OrderIndetail.sno where orderin.date = #" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#"
                dt.Clear()
                dt.Dispose()
                dt = New DataTable
                da = New OleDbDataAdapter(strQ, asCon)
                da.Fill(dt)
                da.Dispose()
                If dt.Rows.Count > 0 Then
                    Dim tot As Integer = 0
                    ' With no detail rows the sum comes back as DBNull, which counts as zero and
                    ' lets the overwrite go ahead.
                    If IsDBNull(dt.Rows(0).Item("tot")) = False Then
                        tot = dt.Rows(0).Item("tot")
                    End If
                    If tot > 0 Then
                        msg = "The Web Order For Date: " & Format(dtPick.Value.Date, "dd/MM/yyyy") & " you want to conert in ORDER, is exists and converted to SALE Invoice." & vbCrLf &
                              "You can not Make an Order again."
                        MsgBox(msg, MsgBoxStyle.Information + vbOKOnly, "Invalid Conversion")
                        Return Nothing
                    End If
                End If
            End If

            If deleteOldOrder = True Then
                Dim comd As New OleDbCommand
                ' Details are deleted first because their subquery finds the serial numbers
                ' through the day's OrderIn rows, and deleting the masters first would leave that
                ' subquery empty.
                strQ = "Delete from orderindetail where sno in (select sno from orderin where [date]=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#)"
                comd = New OleDbCommand(strQ, asCon)
                comd.ExecuteNonQuery()
                comd.Dispose()

                strQ = "delete from orderin where [date]=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#"
                comd = New OleDbCommand(strQ, asCon)
                comd.ExecuteNonQuery()
                comd.Dispose()
            End If
        End If

        ' Columns come in groups of three from index 3: the quantity at i, the factory cell at i+1
        ' (Tag holds the factory number and Value the narration) and the vehicle cell at i+2 (Tag
        ' holds the vehicle number).
        For i = 3 To dg.Columns.Count - 1 Step 3
            If dg.Columns(i).HeaderText <> "FACTORY" Or dg.Columns(i).HeaderText <> "VEHICLE" Then
                arr.Clear()
                narArr.Clear()
                ' The upper bound of Count - 2 leaves out the grid's last row.
                For j = 0 To dg.Rows.Count - 2
                    Dim qty As Integer = 0
                    Dim narr As String = ""
                    ' The column's Name is read as a number and is later stored as the master's
                    ' pcode.
                    mycol = Val(dg.Columns(i).Name)
                    factoryname = dg.Columns(i).HeaderText
                    ' Despite its name, qty here holds the factory number from the Tag; zero and
                    ' blank Tags are skipped.
                    qty = Val(dg.Rows(j).Cells(i + 1).Tag)
                    narr = dg.Rows(j).Cells(i + 1).Value
                    If qty > 0 Then
                        ' Only the first row with a given factory number supplies the narration,
                        ' so narArr stays index-aligned with arr.
                        If arr.Contains(qty) = False Then
                            arr.Add(qty)
                            narArr.Add(narr)
                        End If
                    End If
                Next

                If arr.Count = 0 Then
                Else
                    Dim dt1 As New DataTable
                    dt1.Clear()
                    For k = 0 To arr.Count - 1
                        ' The new serial number is one above the highest one in OrderIn, or 1 when
                        ' the table is empty and MAX returns DBNull.
                        strQ = "select max(sno) as tot from orderin where sno>0 "
                        If asCon.State = ConnectionState.Closed Then
                            asCon.ConnectionString = asConStr
                            asCon.Open()
                        End If
                        Dim comd As New OleDbCommand
                        comd = New OleDbCommand(strQ, asCon)
                        Dim new_sno As Integer = 1
                        If IsDBNull(comd.ExecuteScalar) = False Then
                            new_sno = comd.ExecuteScalar + 1
                        End If
                        Dim totItem As Integer = 0
                        Dim sum_normaltotal As Double = 0
                        Dim sum_instpertotal As Double = 0
                        For l = 0 To dg.Rows.Count - 2
                            ' Only rows whose factory Tag matches the current factory number go
                            ' into this order.
                            If Val(arr(k)) <> Val(dg.Rows(l).Cells(i + 1).Tag) Then
                                Continue For
                            End If
                            Dim pno As Integer = 0
                            Dim pcodec As String = "."
                            Dim qty As Double = 0
                            Dim mrp As Double = 0
                            Dim rate As Double = 0
                            Dim baserate As Double = 0
                            Dim taxamt As Double = 0
                            Dim packing1 As Integer = 0
                            Dim packing2 As Integer = 0
                            Dim normaltotal As Double = 0
                            Dim gsttotal As Double = 0
                            Dim salerate As Double = 0
                            Dim instprate As Double = 0
                            Dim mystax As String = ""
                            Dim taxper As Double = 0
                            Dim netrate As Double = 0
                            Dim netamount As Double = 0
                            Dim factoryno As Integer = 0
                            Dim narr As String = ""
                            Dim vehicleno As Integer = 0
                            Dim case_qty2 As Double = 0
                            Dim inst_rate As Double = 0
                            pno = Val(dg.Rows(l).Cells(1).Value)
                            qty = Val(dg.Rows(l).Cells(i).Value)
                            factoryno = Val(arr(k))
                            narr = narArr(k)
                            vehicleno = Val(dg.Rows(l).Cells(i + 2).Tag)
                            If qty = 0 Then
                                Continue For
                            End If
                            Dim dv As New DataView
                            dv.RowFilter = ""
                            ' The filter is set on dtP's shared default view, so it remains on
                            ' that view after this method returns.
                            dv = dtP.DefaultView
                            dv.RowFilter = "pno1=" & pno
                            If dv.Count > 0 Then
                                ' totItem only rises when a detail row is inserted below, so a
                                ' master is written only when it has details.
                                totItem = totItem + 1
                                baserate = dv(0).Item("salerate")
                                packing1 = dv(0).Item("pack1")
                                packing2 = dv(0).Item("pack2")
                                case_qty2 = dv(0).Item("noofcase")
                                rate = dv(0).Item("salerate")
                                mrp = dv(0).Item("mrp")
                                instprate = IIf(IsDBNull(dv(0).Item("instrate")) = True, 0, dv(0).Item("instrate"))
                                salerate = IIf(IsDBNull(dv(0).Item("traderate")) = True, 0, dv(0).Item("traderate"))
                                mystax = IIf(IsDBNull(dv(0).Item("saletax")) = True, "STF", dv(0).Item("saletax"))
                                Dim mcl As Integer = 0
                                mcl = pno
                                Dim mynetrate As Double = 0
                                ' Where the helper gives a positive rate without tax it replaces
                                ' salerate, rounded to two decimals; otherwise salerate is kept.
                                mynetrate = Sk_RateWithoutTax_250310(rate, mystax, mrp, asCon)
                                If mynetrate > 0 Then
                                    rate = Val(Format(mynetrate, "#######0.00"))
                                End If

                                Dim qty1 As Double = 0
                                qty1 = qty
                                qty1 = Val(Format(qty1, "########.00"))
                                taxamt = asCalTaxAmt(asCon, mystax, qty1, rate, mrp, 0, 0, 0, 0, 0, 0)
                                taxamt = Val(Format(taxamt, "#######0.00"))
                                sum_instpertotal = sum_instpertotal + taxamt
                                normaltotal = 0
                                normaltotal = qty1 * rate
                                normaltotal = Val(Format(normaltotal, "########0.00"))
                                gsttotal = normaltotal + taxamt
                                ' netrate is the tax-inclusive price per unit; for example qty 10,
                                ' rate 45.50 and tax 41.00 give 455.00 and 496.00, so netrate is
                                ' 49.60.
                                netrate = gsttotal / qty1
                                netrate = Val(Format(netrate, "########0.00"))
                                sum_normaltotal = sum_normaltotal + normaltotal
                                Dim qcol1 As String = ""
                                Dim mt1 As Double = 0
                                ' Quantity is turned into cases by noofcase; 24 with 12 per case
                                ' gives "2-0-0", while 30 gives 2.5 and "2.5-0-0".
                                mt1 = qty / case_qty2
                                If CInt(mt1) = mt1 Then
                                Else
                                    mt1 = Val(Format(mt1, "####0.0#"))
                                End If
                                qcol1 = mt1.ToString & "-0-0"
                                ' The single ? is an OleDb positional placeholder, filled by the
                                ' one parameter added below; taxper thus receives the saletax code
                                ' string, defaulting to "STF".
                                strQ = "Insert into orderindetail(sno,pno1,quantity,rate,amount,mrp,taxper,tax,batchno,netrate,netamount,vehicleno,factoryno,packing)values(" & new_sno & "," & pno.ToString & "," & qty1.ToString & "," & rate.ToString & "," & normaltotal.ToString & "," & mrp.ToString & ",?," & taxamt.ToString & ",'" & pcodec & "'," & netrate.ToString & "," & gsttotal.ToString & "," & vehicleno.ToString & "," & factoryno.ToString & ",'" & qcol1 & "')"
                                Dim comd1 As New OleDbCommand
                                comd1 = New OleDbCommand(strQ, asCon)
                                comd1.Parameters.AddWithValue("@taxper", mystax)
                                comd1.ExecuteNonQuery()
                                comd1.Dispose()
                            Else
                                Continue For
                            End If
                        Next

                        If totItem > 0 Then
                            'insert detail and insert in master
                            Dim mydate As New Date(dtPick.Value.Year, dtPick.Value.Month, dtPick.Value.Day)
                            Dim oRound1 As Double = 0
                            Dim oRound2 As Double = 0
                            Dim oDiff As Double = 0
                            ' The order total is the sum of line amounts plus line taxes. Gross
                            ' holds it rounded to a whole number, and RoundedOff holds the size of
                            ' the difference.
                            oDiff = sum_normaltotal + sum_instpertotal
                            ' For example 1234.56 rounds to 1235, giving 0.44, and 1234.40 gives
                            ' 1234 and 0.40; RoundedOff is non-negative either way. Math.Round's
                            ' default rounds .5 to the even number.
                            If Math.Round(oDiff) > oDiff Then
                                oRound1 = Math.Round(oDiff) - oDiff
                                oRound2 = Math.Round(oDiff)
                            Else
                                oRound1 = oDiff - Math.Round(oDiff)
                                oRound2 = Math.Round(oDiff)
                            End If
                            Dim narr1 As String = ""
                            narr1 = "ORDER IN FROM WEB ORDER FOR DATE: " & Format(dtPick.Value, "dd/MM/yyyy")
                            ' pcode comes from mycol, the numeric Name of the current quantity
                            ' column, and prodwisetax stores the summed tax.
                            strQ = "insert into orderin(sno,[date],pcode,calculationon,noofitem,total,gross,RoundedOff,narration,prodwisetax)values(" & new_sno.ToString & ",#" & Format(mydate, "MM\/dd\/yyyy") & "#," & mycol.ToString & ",'SaleRate'," & totItem.ToString & "," & sum_normaltotal.ToString & "," & oRound2.ToString & "," & oRound1.ToString & ",'" & narr1 & "'," & sum_instpertotal.ToString & ")"
                            Dim comd1 As New OleDbCommand
                            comd1 = New OleDbCommand(strQ, asCon)
                            comd1.ExecuteNonQuery()
                            comd1.Dispose()
                            ' factoryname is the quantity column's header text, read while
                            ' scanning the rows.
                            arr1.Add(narArr(k) & "|PMS|" & factoryname & "|PMS|" & new_sno.ToString & "|PMS|" & totItem.ToString)
                        End If
                    Next
                End If
            End If
        Next

        If asCon Is Nothing Then
        Else
            If asCon.State <> ConnectionState.Closed Then
                asCon.Close()
            End If
        End If

        ' The grid is cleared, its columns from index 3 onward are removed from the right, and the
        ' date is reset only when at least one order was made; otherwise the entries stay.
        If arr1.Count > 0 Then
            dg.Rows.Clear()
            For i = dg.ColumnCount - 1 To 3 Step -1
                dg.Columns.RemoveAt(i)
            Next
            dtPick.Value = Now.Date
        End If
        ' When no group yields an order the result is an empty list rather than Nothing.
        Return arr1
MakeFailed:
        ' Any runtime error in the function lands here, shows its message and returns Nothing, so
        ' callers must test for Nothing as well as for an empty list.
        MsgBox(Err.Description)
        Return Nothing
    End Function

End Class
End Namespace

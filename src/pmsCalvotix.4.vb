' Turns the quantities entered in the order grid `dg` into saved orders for the date in `dtPick`.
' It makes one orderin header and its orderindetail lines per party column and factory code. A
' first pass over the party columns collects their codes to find orders already saved for that
' date. After the user agrees, and only if none of those orders has a released quantity, they are
' deleted and rebuilt. A second pass prices each row from `dtP` and the rate helpers and inserts
' the lines and then the header. It also stamps the web order and, on success, clears the grid.
Imports System.Data.OleDb

Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one "factory|PMS|customer|PMS|sno|PMS|itemcount" string per header saved, using the
    ''' shared connection `asCon` throughout.
    ''' </summary>
    Private Function asMakeOrderFactoryWise() As ArrayList

        ' A failing statement shows its error and ends the run, which then returns Nothing.
        On Error GoTo MakeFailed

        ' Factory codes in first-seen order; `alList` holds the matching factory names at the same
        ' indexes. Both lists are declared once and never cleared, so a later party column also
        ' loops over codes gathered from earlier columns.
        Dim alCustindIdWise As New ArrayList
        Dim alList As New ArrayList
        Dim ilPCode2 As Int32 = 0
        Dim slcustname As String = ""
        ' Collects the result strings; a non-empty list at the end also triggers the grid reset.
        Dim alRowIndex As New ArrayList
        Dim odaDateAdaper As New OleDbDataAdapter
        ' Comma-separated party codes of the date's columns, placed inside SQL IN (...) clauses.
        Dim slOdrStr As String = ""
        Dim slBothStr As String = ""

        ' The connection is opened only when closed, so an already open `asCon` is reused as it
        ' is.
        If asCon.State = ConnectionState.Closed Then
            asCon.ConnectionString = asConStr
            asCon.Open()
        End If

        Dim dtchk As DataTable
        Dim slID As String
        Dim ilCol As Int32
        Dim ilPcode As Integer
        Dim slTstr() As String
        Dim reorder As Double

        'OrderId wise & coloumn wise 
        For ilCol = 3 To dg.Columns.Count - 1 Step 3
            '* check if Code is empty  *
            ilPcode = dg.Rows(0).Cells(ilCol).Value
            ' A zero in the first row of a column group means the group has no party, and it is
            ' skipped in both passes.
            If ilPcode = 0 Then
                Continue For
            End If

            '* check if heading is  factory & Vehicle 
            If dg.Columns(ilCol).HeaderText <> "FACTORY" And dg.Columns(ilCol).HeaderText <> "VEHICLE" Then

                ' Column names have the form "partycode|PMS|weborderid"; `Val` reads only the
                ' leading number, so "17|PMS|A9" gives 17.
                slTstr = Split(dg.Columns(ilCol).Name, "|PMS|")

                If slOdrStr = "" Then
                    slOdrStr = Val(slTstr(0)).ToString
                Else
                    slOdrStr = slOdrStr & "," & Val(slTstr(0)).ToString
                End If

                slTstr = Split(dg.Columns(ilCol).HeaderText, "--------")
            End If
        Next

        ' The backslash keeps the slash literal whatever the culture's date separator, giving the
        ' #MM/dd/yyyy# form the SQL date literal needs.
        slBothStr = "Select * from orderin where date=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# and pcode in (" & slOdrStr & ")"
        dtchk = New DataTable
        odaDateAdaper = New OleDb.OleDbDataAdapter(slBothStr, asCon)
        odaDateAdaper.Fill(dtchk)
        odaDateAdaper.Dispose()
        ' Any existing header for these parties on this date means the web order was converted
        ' before.
        If dtchk.Rows.Count > 0 Then

            Dim chk As Boolean = False
            Dim msg As String = ""

            msg = "Web order found converted in ORDER For Date: " & Format(dtPick.Value.Date, "dd/MM/yyyy") & ". Do you want to OVERWRITE?" & vbCrLf & "Note: If you click YES, old ORDER will be OVERWRITTEN."
            If MsgBox(msg, vbYesNo + vbQuestion, "Confirm Overwrite") = vbNo Then
                ' Nothing means the user declined, the overwrite was refused or a statement
                ' failed. An empty list means nothing was saved.
                Return Nothing
            End If

            chk = True

            ' Sums ReleaseQty over every detail line of those headers. A positive total means part
            ' of the order was released to a sale, so the old order must stay.
            slBothStr = "SELECT sum(OrderIndetail.ReleaseQty) as tot FROM OrderIn INNER JOIN OrderIndetail ON OrderIn.sno = OrderIndetail.sno where orderin.date = #" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# AND ORDERIN.PCODE IN (" & slOdrStr & ")"
            dtchk.Clear()
            dtchk.Dispose()
            dtchk = New DataTable
            odaDateAdaper = New OleDb.OleDbDataAdapter(slBothStr, asCon)
            odaDateAdaper.Fill(dtchk)
            odaDateAdaper.Dispose()
            If dtchk.Rows.Count > 0 Then
                reorder = 0

                If IsDBNull(dtchk.Rows(0)("tot")) = False Then
                    reorder = dtchk.Rows(0)("tot")
                End If

                ' A sum of NULL (no detail rows) leaves `reorder` at 0, which still allows the
                ' overwrite.
                If reorder > 0 Then
                    'Order has already being converted into Sale
                    msg = "The Web Order For Date: " & Format(dtPick.Value.Date, "dd/MM/yyyy") & " you want to conert in ORDER, is exists and converted to SALE Invoice." & vbCrLf & "You can not Make an Order again."
                    MsgBox(msg, vbInformation, "Invalid Conversion")
                    Return Nothing
                End If

            End If

            If chk = True Then
                Dim combothdel As OleDbCommand
                combothdel = New OleDbCommand
                'full bothsql in-condition than delete
                slBothStr = "Delete from orderindetail where sno in (select sno from orderin where [date]=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# AND PCODE IN (" & slOdrStr & "))"

                ' Details go first because their delete finds its rows through orderin; removing
                ' the headers first would leave the details unmatched.
                combothdel = New OleDbCommand(slBothStr, asCon)
                combothdel.ExecuteNonQuery()
                combothdel.Dispose()

                slBothStr = "delete from orderin where [date]=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# AND PCODE IN (" & slOdrStr & ")"
                combothdel = New OleDbCommand(slBothStr, asCon)
                combothdel.ExecuteNonQuery()
                combothdel.Dispose()

            End If
        End If

        slID = ""
        For ilCol = 3 To dg.Columns.Count - 1 Step 3
            '* check if Code is empty  *
            ilPcode = dg.Rows(0).Cells(ilCol).Value
            If ilPcode = 0 Then
                Continue For
            End If

            '* check if heading is  factory & Vehicle 
            If dg.Columns(ilCol).HeaderText <> "FACTORY" And dg.Columns(ilCol).HeaderText <> "VEHICLE" Then

                Dim CombOrdData As DataTable

                ' Stops at Count - 2, so the grid's last row is never read.
                For ilRow As Int32 = 0 To dg.Rows.Count - 2
                    Dim ilCustCode As Int32 = 0
                    Dim slCustInds As String = ""
                    slTstr = Split(dg.Columns(ilCol).Name, "|PMS|")
                    ilPCode2 = CInt(slTstr(0))
                    slID = slTstr(1)
                    slTstr = Split(dg.Columns(ilCol).HeaderText, "--------")
                    slcustname = slTstr(0).Trim()

                    ' The tag on the cell after the quantity holds the factory code and the cell's
                    ' value holds its name. A tag `Val` reads as 0 counts as no factory.
                    ilCustCode = CInt(Val(dg.Rows(ilRow).Cells(ilCol + 1).Tag))

                    slCustInds = dg.Rows(ilRow).Cells(ilCol + 1).Value

                    ' Each factory code is added once, so all rows of one factory end up under one
                    ' header.
                    If ilCustCode > 0 Then
                        If alCustindIdWise.Contains(ilCustCode) = False Then
                            alCustindIdWise.Add(ilCustCode)
                            alList.Add(slCustInds)
                        End If
                    Else
                        ' Rows without a factory share a single 0 group unless the checkbox is
                        ' ticked. In that case they match no group and are never saved.
                        If cbCheckFactoryVahicle.Checked = False Then

                            If alCustindIdWise.Contains(0) = False Then
                                alCustindIdWise.Add(0)
                                alList.Add("")
                            End If
                        End If
                    End If

                Next

                ' With no groups at all there is nothing to insert for this column.
                If alCustindIdWise.Count = 0 Then
                    Continue For
                End If

                CombOrdData = New DataTable
                CombOrdData.Clear()

                For ilRow As Int32 = 0 To alCustindIdWise.Count - 1

                    ' The new header number is the highest sno plus one, or 1 on an empty table.
                    ' It is read per group, so each insert below takes the next number.
                    slBothStr = "select max(sno) as tot from orderin where sno>0 "

                    If asCon.State = ConnectionState.Closed Then
                        asCon.ConnectionString = asConStr
                        asCon.Open()
                    End If

                    Dim comm1 As OleDbCommand
                    comm1 = New OleDbCommand

                    comm1 = New OleDbCommand(slBothStr, asCon)
                    Dim ilSrNo As Int32 = 1
                    If IsDBNull(comm1.ExecuteScalar) = False Then
                        ilSrNo = comm1.ExecuteScalar + 1
                    End If

                    Dim ilItemCount As Int32 = 0
                    Dim dbTotalAmt As Double = 0.0
                    Dim dbTotalTax As Double = 0.0

                    ' Only rows whose factory tag equals the current group's code feed this
                    ' header.
                    For ilRow2 As Int32 = 0 To dg.Rows.Count - 2
                        If Val(alCustindIdWise.Item(ilRow)) <> Val(dg.Rows(ilRow2).Cells(ilCol + 1).Tag) Then
                            Continue For
                        End If

                        Dim ilLastRowPcode As Int32 = 0
                        Dim silNewLot As String = "."
                        Dim dblLastRowQuan As Double = 0
                        Dim dblLastRowRate As Double = 0
                        Dim dblLastRowsaleRate As Double = 0
                        Dim ilLastRowPack1 As Int32 = 0
                        Dim ilLastRowPack2 As Int32 = 0
                        Dim dblCustiomRate As Double = 0
                        Dim dblTaxRate As Double = 0
                        Dim dblLastRowAmountPro As Double = 0
                        Dim dblInstRate As Double = 0
                        Dim dblTradeRate As Double = 0
                        Dim dblAsd As Double = 0
                        Dim slSalesTaxCode As String = ""
                        Dim dblTaxAtm As Double = 0
                        Dim dblLastRowAmount As Double = 0
                        Dim dblNewQty As Double = 0
                        Dim ilPCodeFact As Int32 = 0
                        Dim slPCodeFactName As String = ""
                        Dim ilCustCodeDg As Int32 = 0
                        Dim dblPacking As Double = 0
                        Dim dblBasicAmt As Double = 0

                        ' Column 1 holds the item code and the party column holds the quantity.
                        ' The tag of the third cell in the group is stored as vehicleno.
                        ilLastRowPcode = CInt(Val(dg.Rows(ilRow2).Cells(1).Value))
                        dblLastRowQuan = Val(dg.Rows(ilRow2).Cells(ilCol).Value)
                        ilPCodeFact = CInt(Val(alCustindIdWise.Item(ilRow)))
                        slPCodeFactName = CStr(alList.Item(ilRow))
                        ilCustCodeDg = CInt(Val(dg.Rows(ilRow2).Cells(ilCol + 2).Tag))

                        If dblLastRowQuan = 0 Then
                            Continue For
                        End If

                        Dim dvItemRatefromWebRate As DataView
                        dvItemRatefromWebRate = New DataView
                        dvItemRatefromWebRate.RowFilter = ""
                        dvItemRatefromWebRate = dtP.DefaultView
                        ' Filtering `dtP`'s shared default view leaves this filter set after the
                        ' method returns.
                        dvItemRatefromWebRate.RowFilter = "pno1=" & ilLastRowPcode
                        If dvItemRatefromWebRate.Count > 0 Then
                            ilItemCount = ilItemCount + 1
                            dblLastRowsaleRate = (dvItemRatefromWebRate(0).Item("salerate"))
                            ilLastRowPack1 = (dvItemRatefromWebRate(0).Item("pack1"))
                            ilLastRowPack2 = (dvItemRatefromWebRate(0).Item("pack2"))
                            dblPacking = (dvItemRatefromWebRate(0).Item("noofcase"))

                            'chnage for same party having same item with diff- rate
                            dblCustiomRate = asGetRateAccordingToWebOrder_050517(ilPCode2, ilLastRowPcode)

                            ' The web-order rate comes first. If it is zero, the item's salerate
                            ' is used, replaced by the party's special rate when that is positive.
                            ' `asGetRate` then gives the final rate from that value.
                            If dblCustiomRate = 0 Then
                                dblCustiomRate = dvItemRatefromWebRate(0).Item("salerate")
                                Dim dblSPRate As Double
                                'get sepaial rate
                                dblSPRate = 0
                                dblSPRate = Val(asGetRateParty(ilPCode2, ilLastRowPcode, 0))
                                If dblSPRate > 0 Then
                                    dblCustiomRate = dblSPRate
                                End If

                            End If

                            Dim dblRateNew As Double = 0
                            '--------------------function to get highest last rate

                            dblRateNew = asGetRate(dblCustiomRate, ilLastRowPcode, ilPCode2)

                            dblCustiomRate = dblRateNew
                            dblTaxRate = dvItemRatefromWebRate(0).Item("mrp")
                            dblInstRate = IIf(IsDBNull(dvItemRatefromWebRate(0).Item("instrate")) = True, 0, dvItemRatefromWebRate(0).Item("instrate"))
                            dblTradeRate = IIf(IsDBNull(dvItemRatefromWebRate(0).Item("traderate")) = True, 0, dvItemRatefromWebRate(0).Item("traderate"))
                            slSalesTaxCode = IIf(IsDBNull(dvItemRatefromWebRate(0).Item("saletax")) = True, "STF", dvItemRatefromWebRate(0).Item("saletax"))

                            Dim ilPartyCodeinAllParty As Int32
                            ilPartyCodeinAllParty = 0
                            ilPartyCodeinAllParty = ilLastRowPcode

                            dblBasicAmt = 0
                            ' A positive result replaces the rate with its tax-free value, rounded
                            ' to two decimals. Otherwise the rate stays as it is.
                            dblBasicAmt = Sk_RateWithoutTax_250310(dblCustiomRate, slSalesTaxCode, dblTaxRate, asCon)
                            If dblBasicAmt > 0 Then
                                dblCustiomRate = Val(Format(dblBasicAmt, "#######0.00"))

                            End If

                            Dim dblReleaseQty As Double = 0

                            dblReleaseQty = dblLastRowQuan

                            ' Format and `Val` round the quantity to two decimals, so 2.456
                            ' becomes 2.46.
                            dblReleaseQty = Val(Format(dblReleaseQty, "########.00"))

                            ' The tax is computed from the tax code, quantity, rate and mrp, then
                            ' rounded to two decimals and added to the header's tax total.
                            dblTaxAtm = asCalTaxAmt(asCon, slSalesTaxCode, dblReleaseQty, dblCustiomRate, dblTaxRate, 0, 0, 0, 0, 0, 0, "")

                            dblTaxAtm = Val(Format(dblTaxAtm, "#######0.00"))

                            'tot tax
                            dbTotalTax += dblTaxAtm

                            dblBasicAmt = 0
                            ' Example: 10 units at 12.50 give basic 125.00. With tax 15.00, the
                            ' amount is 140.00 and the net rate is 14.00.
                            dblBasicAmt = dblReleaseQty * dblCustiomRate
                            dblBasicAmt = Val(Format(dblBasicAmt, "########0.00"))

                            dblLastRowAmount = dblBasicAmt + dblTaxAtm

                            ' `dblReleaseQty` is never zero here, since zero quantities were
                            ' skipped above.
                            dblNewQty = dblLastRowAmount / dblReleaseQty

                            dblNewQty = Val(Format(dblNewQty, "########0.00"))
                            dbTotalAmt += dblBasicAmt
                            'dblLastRowAmount is including tax
                            Dim slPackingQty As String
                            slPackingQty = ""
                            Dim NewDecpack As Double = 0
                            ' Example: 30 units with noofcase 12 give 2.5 cases and packing
                            ' "2.5-0-0"; 24 units give "2-0-0". A zero noofcase makes the division
                            ' infinite, and the CInt check then fails into the error handler.
                            NewDecpack = dblLastRowQuan / dblPacking

                            ' CInt equals the value only for whole numbers. Fractions are cut to
                            ' at most two decimals by "0.0#".
                            If CInt(NewDecpack) = NewDecpack Then
                            Else
                                NewDecpack = Val(Format(NewDecpack, "####0.0#"))
                            End If

                            slPackingQty = NewDecpack.ToString & "-0-0"

                            'Insert Detail folder
                            slBothStr = "Insert into orderindetail(sno,pno1,quantity,rate,amount,mrp,taxper,tax,batchno,netrate,netamount,vehicleno,factoryno,packing)" & _
                                        "values(" & ilSrNo & "," & ilLastRowPcode.ToString & "," & dblReleaseQty.ToString & "," & dblCustiomRate.ToString & "," & dblBasicAmt.ToString & "," & dblTaxRate.ToString & _
                                        ",?," & dblTaxAtm.ToString & ",?," & dblNewQty.ToString & "," & dblLastRowAmount.ToString & "," & ilCustCodeDg.ToString & "," & ilPCodeFact.ToString & ",?)"

                            Dim comm As OleDbCommand
                            comm = New OleDbCommand

                            comm = New OleDbCommand(slBothStr, asCon)
                            ' OleDb binds "?" markers by position, so these three values fill
                            ' taxper, batchno and packing in that order.
                            comm.Parameters.AddWithValue("?", slSalesTaxCode)
                            comm.Parameters.AddWithValue("?", silNewLot)
                            comm.Parameters.AddWithValue("?", slPackingQty)
                            comm.ExecuteNonQuery()
                            comm.Dispose()

                        End If
                    Next

                    ' A header is written only when at least one row of this group had an item
                    ' found in `dtP`. Otherwise the reserved sno is simply reused by the next
                    ' group.
                    If ilItemCount > 0 Then
                        Dim dtOrdIn1 As Date = New Date(dtPick.Value.Year, dtPick.Value.Month, dtPick.Value.Day)
                        Dim dblLastRowDiff As Double = 0
                        Dim dblLastRowFinalTotal As Double = 0
                        Dim slCalculationOn As String = ""

                        ' The third argument 1 makes the call return the party's calculation
                        ' basis, not a rate.
                        slCalculationOn = asGetRateParty(ilPCode2, 0, 1)

                        Dim dblLastrowGrosstotal As Double = 0
                        dblLastrowGrosstotal = dbTotalAmt + dbTotalTax

                        ' Both branches store the distance to the nearest whole number, so
                        ' RoundedOff never holds a sign. Math.Round rounds halves to even: 1234.40
                        ' gives 1234 and 0.40, 1234.60 gives 1235 and 0.40, and 1234.50 gives 1234
                        ' and 0.50.
                        If Math.Round(dblLastrowGrosstotal) > dblLastrowGrosstotal Then
                            dblLastRowDiff = Format((Math.Round(dblLastrowGrosstotal) - dblLastrowGrosstotal), ".00")
                            dblLastRowFinalTotal = Math.Round(dblLastrowGrosstotal)
                        Else
                            dblLastRowDiff = Format((dblLastrowGrosstotal - Math.Round(dblLastrowGrosstotal)), ".00")
                            dblLastRowFinalTotal = Math.Round(dblLastrowGrosstotal)
                        End If

                        Dim slNarr As String = ""
                        Dim slOrderNoWise2 As String = ""

                        ' This per-party value is stored in the footer column.
                        slOrderNoWise2 = asGetOderNoAccordingToParty(ilPCode2, dtWBOrder)

                        slNarr = "ORDER IN FROM WEB ORDER FOR DATE: " & Format(dtPick.Value, "dd/MM/yyyy")
                        ' The header comes after its details, so noofitem, total and prodwisetax
                        ' hold the sums gathered from the lines just inserted.
                        slBothStr = "insert into orderin(sno,[date],pcode,calculationon,noofitem,total,gross,RoundedOff,narration,prodwisetax,footer)values(" & ilSrNo.ToString & ",#" & Format(dtOrdIn1, "MM\/dd\/yyyy") & "#," & ilPCode2.ToString & ",?," & ilItemCount.ToString & "," & dbTotalAmt.ToString & "," & dblLastRowFinalTotal.ToString & "," & dblLastRowDiff.ToString & ",'" & slNarr & "'," & dbTotalTax.ToString & ",?)"

                        Dim comm1orderin As OleDbCommand
                        comm1orderin = New OleDbCommand
                        comm1orderin = New OleDbCommand(slBothStr, asCon)
                        comm1orderin.Parameters.AddWithValue("?", slCalculationOn)
                        comm1orderin.Parameters.AddWithValue("?", slOrderNoWise2)
                        comm1orderin.ExecuteNonQuery()
                        comm1orderin.Dispose()
                        'update for converted in order 
                        slBothStr = "Update WebOrder set orderinno=" & ilSrNo.ToString & " where custordid=?"
                        ' Links the web order named by this column's ID to the header just
                        ' created.
                        comm1orderin = New OleDbCommand(slBothStr, asCon)
                        comm1orderin.Parameters.AddWithValue("?", slID)
                        comm1orderin.ExecuteNonQuery()
                        comm1orderin.Dispose()
                        ' The same factory name can appear once per party column when several
                        ' columns share it.
                        alRowIndex.Add(alList.Item(ilRow) & "|PMS|" & slcustname & "|PMS|" & ilSrNo.ToString & "|PMS|" & ilItemCount.ToString)

                    End If
                Next

            End If

        Next

        ' The connection is closed before the follow-up save and the grid reset below.
        If asCon IsNot Nothing Then
            If asCon.State <> ConnectionState.Closed Then
                asCon.Close()
            End If
        End If
        ' Nothing is cleared when no header was written, so the user's grid stays as it was.
        If alRowIndex.Count > 0 Then
            asSaveOrdeManipulation_PartyWise(1)
            dg.Rows.Clear()

            ' Removes every column from index 3 up, from right to left so the indexes still to
            ' remove stay valid.
            For i As Integer = dg.ColumnCount - 1 To 3 Step -1
                dg.Columns.RemoveAt(i)
            Next
            dtPick.Value = Now.Date
        End If
        ' Returns the list even if empty. Execution never falls through into the handler, because
        ' this Return ends the function first.
        Return alRowIndex
MakeFailed:
        ' Shows the failing statement's message. Inserts and deletes already executed stay in the
        ' database.
        MsgBox(Err.Description)
        Return Nothing

    End Function

End Class
End Namespace

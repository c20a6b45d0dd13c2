' Fills the order grid for the date in dtPick from saved web orders, with one row per product and
' a column triple per party holding quantity, assigned factory and assigned vehicle. The routine
' first confirms the date has saved data, then builds the party columns and loads the product,
' factory, vehicle and link master tables into the form-level tables. It then writes each order
' quantity under its party and resolves factory and vehicle codes to names through dtF and dtV. A
' closing TOTAL row sums each party column and all product totals, and the shared connection asCon
' is closed at the end.
Imports System.Data.OleDb


Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

#Region "complete piece Save or order"
    ''' <summary>
    ''' With Refresh set to True, each placed quantity also triggers asGetFacotryAccordingToProduct
    ''' for that product, party and row before the saved factory and vehicle are written.
    ''' </summary>
    Private Sub JK_showSaveOrdeManipulation(Optional ByVal Refresh As Boolean = False)
        Dim da As OleDbDataAdapter
        Dim currentdate As Date = Nothing
        Dim vcode, fcode As Integer
        Dim sname, vname As String

        Dim jkPartyCodeDataTable As New DataTable

        ' Opens the shared connection when it is closed or broken, taking the connection string
        ' from asConStr if none has been set yet.
        If asCon.State = ConnectionState.Closed Or asCon.State = ConnectionState.Broken Then
            If asCon.ConnectionString = "" Then
                asCon.ConnectionString = asConStr
                asCon.Open()
            Else
                asCon.Open()
            End If
        End If

        Dim alSelectedDate As Date = dtPick.Value
        Dim alTableName As String = "Webordersaved"
        Dim alConnectionName As OleDbConnection = asCon
        Dim availdate As Long = 0
        ' Leaves before anything on the form changes, so the grid and the button caption keep
        ' their earlier state when the date has no saved orders.
        If jk_CheckForDate(alSelectedDate, alTableName, alConnectionName, availdate) = False Then
            MsgBox("Data not available on the date : " & Format(dtPick.Value, "dd/MM/yyyy"), MsgBoxStyle.Exclamation, "Web Order Manipulation")
            Exit Sub
        End If
        ' The caption changes only once saved data is found; the ampersand makes Alt+M the
        ' accelerator.
        btnSave.Text = "&Modify"
        currentdate = dtPick.Value
        jkPartyCodeDataTable = jk_GetPartyCodeWithName(currentdate, asCon, False)

        Dim dgc2 As New DataGridViewColumn
        dg.Rows.Clear()
        dg.Columns.Clear()
        ' Three fixed columns, then three per party: with 4 parties the grid gets 3 + 12 = 15
        ' columns.
        dg.ColumnCount = 3 + (jkPartyCodeDataTable.Rows.Count * 3)
        Dim TotalArr() As String
        ReDim TotalArr(jkPartyCodeDataTable.Rows.Count)

        dg.Columns(0).HeaderText = "PRODUCT NAME"
        dg.Columns(1).HeaderText = "CODE"
        dg.Columns(2).HeaderText = "TOTAL"
        dg.Columns(0).ReadOnly = True
        dg.Columns(1).ReadOnly = True
        dg.Columns(2).ReadOnly = True
        dg.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight


        ' acnt is the next free column index after the three fixed ones. j alternates the shading
        ' and starts at 1, so the first party's three columns are Linen, the second's are plain,
        ' and so on.
        Dim acnt = 3
        Dim j As Integer = 1


        For i As Integer = 0 To jkPartyCodeDataTable.Rows.Count - 1
            Dim partyname = ""
            Dim tryName As Integer = 0

            ' Unless full names are requested, a non-blank print name is preferred and PNAME is
            ' the fallback for a null or blank print name.
            If cbPartyFullName.Checked = False Then
                If IsDBNull(jkPartyCodeDataTable.Rows(i)("printname")) = True Then
                    partyname = jkPartyCodeDataTable.Rows(i)("PNAME")
                ElseIf jkPartyCodeDataTable.Rows(i)("printname").ToString.Trim = "" Then
                    partyname = jkPartyCodeDataTable.Rows(i)("PNAME")
                Else
                    tryName = 1
                    partyname = jkPartyCodeDataTable.Rows(i)("printname")

                End If

            Else
                partyname = jkPartyCodeDataTable.Rows(i)("PNAME")

            End If

            dg.Columns(acnt).HeaderText = partyname
            ' The quantity column's Name holds the party code from the row's first field. Later
            ' code reads it back with Val to match order rows and to sum the TOTAL row.
            dg.Columns(acnt).Name = jkPartyCodeDataTable.Rows(i)(0)
            Dim cf As New Font("Arial", 9, FontStyle.Bold)
            dg.Columns(acnt).HeaderCell.Style.Font = cf
            dg.Columns(acnt).HeaderCell.Style.ForeColor = System.Drawing.Color.Blue
            dg.Columns(acnt).HeaderCell.Style.WrapMode = DataGridViewTriState.True
            dg.Columns(acnt).Width = 60
            dg.Columns(acnt).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Dim cc1 As New Color
            cc1 = Color.Linen
            If j = 0 Then
            Else
                dg.Columns(acnt).HeaderCell.Style.BackColor = cc1
                dg.Columns(acnt).DefaultCellStyle.BackColor = cc1
            End If
            acnt = acnt + 1
            dg.Columns(acnt).HeaderText = "FACTORY"
            ' Factory and vehicle column names are built from their own index, for example
            ' "4_FACTORY" and "5_VEHICLE", so they never collide with a numeric party-code name.
            dg.Columns(acnt).Name = acnt.ToString & "_FACTORY"
            dg.Columns(acnt).ReadOnly = True
            If j = 0 Then
            Else
                dg.Columns(acnt).HeaderCell.Style.BackColor = cc1
                dg.Columns(acnt).DefaultCellStyle.BackColor = cc1
            End If
            acnt = acnt + 1
            dg.Columns(acnt).HeaderText = "VEHICLE"
            dg.Columns(acnt).Name = acnt.ToString & "_VEHICLE"
            dg.Columns(acnt).ReadOnly = True
            If j = 0 Then
            Else
                dg.Columns(acnt).HeaderCell.Style.BackColor = cc1
                dg.Columns(acnt).DefaultCellStyle.BackColor = cc1
            End If
            ' Flips the shading flag once per party group, after all three of its columns are
            ' styled.
            If j = 0 Then : j = 1 : Else : j = 0 : End If
            acnt = acnt + 1
        Next

        dg.Columns(0).Width = 200
        dg.Columns(1).Width = 75
        dg.Columns(2).Width = 75

        ' Opens the connection again before the queries below if it is not open at this point.
        If asCon.State = ConnectionState.Closed Or asCon.State = ConnectionState.Broken Then
            If asCon.ConnectionString = "" Then
                asCon.ConnectionString = asConStr
                asCon.Open()
            Else
                asCon.Open()
            End If
        End If
        Dim productTable As New DataTable
        ' Access date literal inside # marks, month first; the escaped slashes keep a literal "/"
        ' whatever the culture's date separator is.
        Dim strFetchProduct = "SELECT DISTINCT Webordersaved.productcode as pno1, product.pname ,product.productprintname " &
        " FROM Webordersaved INNER JOIN product ON Webordersaved.productcode = product.pno1 " &
        " where Webordersaved.fordate =#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#" &
           " ORDER BY product.pname"
        da = New OleDbDataAdapter(strFetchProduct, asCon)
        da.Fill(productTable)
        lblTotalProducts.Text = "Total Products: " & productTable.Rows.Count
        da.Dispose()
        jkPartyCodeDataTable.Dispose()
        jkPartyCodeDataTable = New DataTable
        ' This reloaded party list only feeds the count label; the grid columns were already built
        ' from the earlier party table.
        Dim strFetchParty = "SELECT distinct Webordersaved.partycode AS pcode, party.pname,party.printname " &
        " FROM Webordersaved INNER JOIN party ON Webordersaved.partycode = party.pcode where Webordersaved.fordate=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# order by party.pname"
        da = New OleDbDataAdapter(strFetchParty, asCon)
        da.Fill(jkPartyCodeDataTable)
        da.Dispose()
        lblTotalParty.Text = "Total Parties: " & jkPartyCodeDataTable.Rows.Count

        ' Each form-level table is cleared before Fill, so showing the grid again replaces its
        ' rows instead of appending copies.
        dtP.Clear()
        strFetchParty = "Select * from PRODUCT order by pname"
        da = New OleDbDataAdapter(strFetchParty, asCon)
        da.Fill(dtP)
        da.Dispose()

        dtF.Clear()
        strFetchParty = "Select * from factoryMaster"
        da = New OleDbDataAdapter(strFetchParty, asCon)
        da.Fill(dtF)
        da.Dispose()

        dtFV.Clear()
        strFetchParty = "Select * from factoryvehicledetail "
        da = New OleDbDataAdapter(strFetchParty, asCon)
        da.Fill(dtFV)
        da.Dispose()

        dtFP.Clear()
        strFetchParty = "Select * from FactoryProductDetails"
        da = New OleDbDataAdapter(strFetchParty, asCon)
        da.Fill(dtFP)
        da.Dispose()

        dtV.Clear()
        strFetchParty = "Select * from vehiclemaster"
        da = New OleDbDataAdapter(strFetchParty, asCon)
        da.Fill(dtV)
        da.Dispose()

        dtVParty.Clear()
        strFetchParty = "Select * from VehiclePartyDetails"
        da = New OleDbDataAdapter(strFetchParty, asCon)
        da.Fill(dtVParty)
        da.Dispose()

        ' Only orders with a positive party code and a positive numeric quantity are fetched,
        ' ordered by product name so rows appear alphabetically.
        Dim strFetchOrder = "SELECT Webordersaved.productcode as pno1, product.pname, product.productprintname, Webordersaved.partyqty AS totQty, Webordersaved.partycode as pcode, party.pname AS PartyName, Webordersaved.sno,Webordersaved.factorycode as fcode,Webordersaved.vehiclecode as vcode " &
            " FROM (Webordersaved INNER JOIN product ON Webordersaved.productcode = product.pno1) " &
            " LEFT JOIN party ON Webordersaved.partycode = party.pcode " &
            " WHERE(((Webordersaved.partycode) > 0) And (val(Webordersaved.partyqty)>0) and ((Webordersaved.fordate) = #" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#)) " &
            " ORDER BY product.pname"
        Dim orderDataTable As New DataTable
        da = New OleDbDataAdapter(strFetchOrder, asCon)
        da.Fill(orderDataTable)
        Dim lastProduct As String = ""
        For iCount As Integer = 0 To productTable.Rows.Count - 1
            Dim productcode As Integer = 0

            productcode = productTable.Rows(iCount)("pno1")

            Dim dvfilter As New DataView
            dvfilter.RowFilter = ""
            ' The view is the table's shared DefaultView, so setting RowFilter here replaces
            ' whatever filter was left by the previous product.
            dvfilter = orderDataTable.DefaultView
            dvfilter.RowFilter = "PNO1=" & productcode.ToString
            Dim localRow As Integer = 0
            Dim dv1 As New DataView
            If dvfilter.Count > 0 Then

                ' localRow is still 0 here, so every product code starts its own grid row.
                If localRow = 0 Then
                    dg.Rows.Add()
                    localRow = dg.Rows.Count - 1
                    lastProduct = dvfilter(0)("pname")
                    If cbProductFullName.Checked = False Then
                        Dim temp1 As String = ""
                        ' A null or empty product print name falls back to pname.
                        If IsDBNull(dvfilter(0)("productprintname")) = False Then temp1 = dvfilter(0)("productprintname")
                        If temp1 = "" Then
                            lastProduct = dvfilter(0)("pname")
                        Else
                            lastProduct = temp1
                        End If

                    Else
                        lastProduct = dvfilter(0)("pname")
                    End If

                    dg.Rows(localRow).Cells(0).Value = lastProduct
                    dg.Rows(localRow).Cells(1).Value = productcode
                    dg.Rows(localRow).Cells(2).Value = "0"
                End If

                Dim total As Double = 0
                For localCount As Integer = 0 To dvfilter.Count - 1

                    ' Stepping by 3 from column 3 visits only the quantity columns (3, 6, 9, ...);
                    ' that party's factory and vehicle cells sit at column + 1 and column + 2.
                    For column = 3 To dg.Columns.Count - 1 Step 3

                        If dg.Columns(column).HeaderText.Contains("_VEHICLE") = False Or dg.Columns(column).HeaderText.Contains("_FACTORY") = False Then
                            Dim pcode As Integer = 0
                            Dim pno As Integer = 0
                            pcode = Val(dvfilter(localCount)("pcode"))
                            pno = Val(dg.Columns(column).Name)

                            ' An order row lands only in the column whose Name equals its party
                            ' code, so each row fills at most one party column.
                            If pcode = pno Then
                                ' Example: quantities 5 and 7 for two parties give this product a
                                ' total of 12.
                                total = total + dvfilter(localCount)("totQty")
                                dg.Rows(localRow).Cells(column).Value = dvfilter(localCount)("totQty")
                                If Refresh = True Then
                                    ' Receives the factory column index and the grid row. The
                                    ' saved factory and vehicle below are written afterwards, so
                                    ' they overwrite whatever this call sets when their codes
                                    ' resolve.
                                    asGetFacotryAccordingToProduct(productcode, pno, column + 1, localRow)

                                End If
                                fcode = 0
                                sname = ""
                                vcode = 0
                                vname = ""

                                ' A code of 0 means nothing assigned, and that lookup is skipped,
                                ' leaving the cell as it was.
                                fcode = dvfilter(localCount)("fcode")
                                vcode = dvfilter(localCount)("vcode")

                                If fcode > 0 Then
                                    dv1.RowFilter = ""
                                    dv1 = New DataView
                                    dv1 = dtF.DefaultView
                                    ' Finds the factory by sno. Its name is shown and the code
                                    ' goes into the cell Tag, so name and code stay paired for
                                    ' later use.
                                    dv1.RowFilter = "sno=" & fcode
                                    If dv1.Count > 0 Then
                                        If IsDBNull(dv1(0)("sname")) = False Then
                                            sname = dv1(0)("sname")
                                        Else
                                            sname = ""
                                        End If
                                        dg.Rows(localRow).Cells(column + 1).Value = sname

                                        dg.Rows(localRow).Cells(column + 1).Tag = fcode
                                    End If


                                End If
                                If vcode > 0 Then
                                    dv1.RowFilter = ""
                                    dv1 = New DataView
                                    dv1 = dtV.DefaultView
                                    ' Vehicles are looked up by sno in the vehicle master. The
                                    ' name is shown and the code is kept in the Tag the same way
                                    ' as for factories.
                                    dv1.RowFilter = "sno=" & vcode
                                    If dv1.Count > 0 Then
                                        vcode = dv1(0)("sno")
                                        If IsDBNull(dv1(0)("vehiclename")) = False Then
                                            vname = dv1(0)("vehiclename")
                                        Else
                                            vname = ""
                                        End If
                                        dg.Rows(localRow).Cells(column + 2).Value = vname

                                        dg.Rows(localRow).Cells(column + 2).Tag = vcode

                                    End If


                                End If

                            End If
                        End If



                    Next
                Next
                ' The total cell keeps its initial "0" unless some party ordered this product.
                If total > 0 Then
                    dg.Rows(localRow).Cells(2).Value = total.ToString

                    ' The grand total is kept as text: Val of an unset entry yields 0, so products
                    ' totalling 12 and then 8 leave "20".
                    TotalArr(0) = Val(TotalArr(0)) + total
                End If

            End If
        Next
        ' Adds a blank spacer row, then the TOTAL row as the grid's last row.
        If dg.Rows.Count > 0 Then
            dg.Rows.Add()
            dg.Rows.Add()
            Dim rowno As Integer = 0
            rowno = dg.Rows.Count - 1
            dg.Rows(rowno).Cells(0).Value = "TOTAL"
            dg.Rows(rowno).Cells(2).Value = TotalArr(0)
            For column = 3 To dg.ColumnCount - 1 Step 3
                Dim pcode As Long = Val(dg.Columns(column).Name)
                Dim dvfilter As New DataView
                dvfilter.RowFilter = ""
                dvfilter = orderDataTable.DefaultView
                dvfilter.RowFilter = "pcode=" & pcode
                If dvfilter.Count > 0 Then
                    Dim total As Double = 0
                    ' Sums totQty over every product for this party. For example, the party's rows
                    ' of 5 and 3 make its TOTAL cell 8.
                    total = dvfilter.ToTable.Compute("sum(totQty) ", "pcode=" & pcode)
                    dg.Rows(rowno).Cells(column).Value = total.ToString
                End If
            Next
            ' Freezing through column 2 keeps the product name, code and total visible while
            ' scrolling across many party columns.
            dg.Columns(2).Frozen = True
        End If

        ' Closes the shared connection that this routine opened or reused.
        If asCon.State = ConnectionState.Open Then asCon.Close()
        da = Nothing
        currentdate = Nothing
        jkPartyCodeDataTable = Nothing
        dgc2 = Nothing
        TotalArr = Nothing
        acnt = Nothing
        j = Nothing
        strFetchParty = Nothing
        productTable = Nothing
        orderDataTable = Nothing
        lastProduct = Nothing

    End Sub
#End Region
End Class
End Namespace

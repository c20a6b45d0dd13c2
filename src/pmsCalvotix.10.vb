' Builds a date-based order grid from the Webordersaved table: one row per product and one
' three-column block per party, each block holding quantity, factory and vehicle. The single
' routine opens the shared connection asCon, checks that saved data exists for the picked date,
' and lays out the columns from that day's parties. It then reloads the form-level master tables
' (dtP, dtF, dtFV, dtFP, dtV, dtVParty) and fills quantities, factory names and vehicle names from
' the saved rows. It ends with a TOTAL row and closes the connection, so later code that reads the
' cached tables relies on this having run.
Option Explicit On
Imports System.Data.OleDb
Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

#Region "FUNCTIONS-SAVED ORDER MANIPULATION PARTY WISE"

    ''' <summary>
    ''' Rebuilds dg from scratch for dtPick's date. Passing Refresh = True also calls
    ''' asGetFacotryAccordingToProduct for every filled quantity cell. Saved factory and vehicle
    ''' codes are still written afterwards when they are above zero.
    ''' </summary>
    Private Sub JK_showSaveOrdeManipulation_partyWise(Optional ByVal Refresh As Boolean = False)
        Dim SelectCmd As New OleDbCommand
        Dim da As OleDbDataAdapter
        Dim dtppty As New DataTable

        Dim dtimp As New DataTable
        Dim cmdStr As String = ""
        Dim dtppty2 As New DateTime

        Dim dtFday As New DataTable
        ' Opens the connection only when it is Closed or Broken, and copies asConStr into it first
        ' if no connection string is set yet. The same block repeats before the product queries.
        If asCon.State = ConnectionState.Closed Or asCon.State = ConnectionState.Broken Then
            If asCon.ConnectionString = "" Then
                asCon.ConnectionString = asConStr
                asCon.Open()
            Else
                asCon.Open()
            End If

        End If
        Dim flg As Boolean
        ' If jk_CheckForDate reports no Webordersaved data for the date, the grid is left as it
        ' was, the connection is closed and the routine stops.
        flg = jk_CheckForDate(dtPick.Value, "Webordersaved", asCon)

        If flg = False Then
            MsgBox("Data not available on the date : " & Format(dtPick.Value, "dd/MM/yyyy"), MsgBoxStyle.Exclamation, "Web Order Manipulation")
            If asCon.State = ConnectionState.Open Then
                asCon.Close()
            End If
            Exit Sub
        End If
        ' The button caption switches to Modify because the grid now shows an order that was
        ' already saved.
        btnSave.Text = "&Modify"

        dtppty2 = dtPick.Value.Date

        da = New OleDbDataAdapter

        ' Access-style SQL with # date literals. The "\/" in the format forces a literal slash
        ' whatever the culture, so day 5 of month 3 becomes #03/05/yyyy#. Ordering by partyPos
        ' fixes the left-to-right order of the party blocks.
        da = New OleDbDataAdapter("select  Webordersaved.partycode AS pcode, party.pname,party.printname, Webordersaved.headtext, Webordersaved.headname from Webordersaved inner join party on val(Webordersaved.partycode) = val(party.pcode) where Webordersaved.fordate =#" & Format(dtppty2, "MM\/dd\/yyyy") & "#  group by Webordersaved.partycode,party.pname,Webordersaved.partyPos,party.printname, Webordersaved.headtext, Webordersaved.headname order by Webordersaved.partyPos", asCon)

        da.Fill(dtFday)

        Dim dc As DataGridViewColumn = New DataGridViewColumn

        dg.Rows.Clear()
        dg.Columns.Clear()
        ' There are three fixed columns plus three per party. With 2 parties that makes 9 columns:
        ' party 1 uses 3, 4 and 5, and party 2 uses 6, 7 and 8.
        Dim totCol As Integer = 3 + dtFday.Rows.Count * 3
        dg.ColumnCount = totCol

        ' The array holds one element more than there are parties, but only element 0 is used, as
        ' the running grand total. It stays Nothing when no product has a positive quantity.
        Dim totPC(dtFday.Rows.Count) As String

        dg.Columns(0).HeaderText = "PRODUCT NAME"
        dg.Columns(1).HeaderText = "CODE"
        dg.Columns(2).HeaderText = "TOTAL"
        dg.Columns(0).ReadOnly = True
        dg.Columns(1).ReadOnly = True
        dg.Columns(2).ReadOnly = True
        dg.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        Dim colpos As Integer
        colpos = 3
        Dim mcolpos As Integer
        mcolpos = 1
        ' Each party's quantity column gets the party's headText as its caption and its headname
        ' as its Name. Later matching of saved rows to columns uses that Name.
        For i As Integer = 0 To dtFday.Rows.Count - 1
            If Not IsDBNull(dtFday.Rows(i)("headText")) Then
                dg.Columns(colpos).HeaderText = CStr(dtFday.Rows(i)("headText"))
            Else
                dg.Columns(colpos).HeaderText = ""
            End If
            If Not IsDBNull(dtFday.Rows(i)("headname")) Then
                dg.Columns(colpos).Name = CStr(dtFday.Rows(i)("headname"))
            Else
                dg.Columns(colpos).Name = ""
            End If

            Dim newFont As System.Drawing.Font = New System.Drawing.Font("Courier New", 10, FontStyle.Bold)
            dg.Columns(colpos).HeaderCell.Style.Font = newFont
            dg.Columns(colpos).HeaderCell.Style.ForeColor = Color.Blue
            dg.Columns(colpos).HeaderCell.Style.WrapMode = DataGridViewTriState.True


            If cbMode.CheckState = CheckState.Unchecked Then
                dg.Columns(colpos).Width = 60
            End If
            dg.Columns(colpos).AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dg.Columns(colpos).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            Dim showCol As New Color
            showCol = Color.Linen
            ' mcolpos starts at 1 and flips after each party. The first, third, fifth and later
            ' blocks are shaded Linen, and the blocks between them keep the default colour.
            If mcolpos = 0 Then
            Else
                dg.Columns(colpos).HeaderCell.Style.BackColor = showCol
                dg.Columns(colpos).DefaultCellStyle.BackColor = showCol
            End If

            colpos = colpos + 1
            dg.Columns(colpos).HeaderText = "FACTORY"
            ' Factory and vehicle columns are named from their own index, for example "4_FACTORY"
            ' and "5_VEHICLE". These names never equal a headname-based quantity column name
            ' unless a party's headname happens to match one.
            dg.Columns(colpos).Name = colpos.ToString & "_FACTORY"
            dg.Columns(colpos).ReadOnly = True
            If mcolpos = 0 Then
            Else
                dg.Columns(colpos).HeaderCell.Style.BackColor = showCol
                dg.Columns(colpos).DefaultCellStyle.BackColor = showCol
            End If

            colpos = colpos + 1
            dg.Columns(colpos).HeaderText = "VEHICLE"
            dg.Columns(colpos).Name = colpos.ToString & "_VEHICLE"
            dg.Columns(colpos).ReadOnly = True
            If mcolpos = 0 Then
            Else
                dg.Columns(colpos).HeaderCell.Style.BackColor = showCol
                dg.Columns(colpos).DefaultCellStyle.BackColor = showCol
            End If

            If mcolpos = 0 Then
                mcolpos = 1
            Else
                mcolpos = 0
            End If
            colpos = colpos + 1
        Next
        dg.Columns(0).Width = 200
        dg.Columns(1).Width = 75
        dg.Columns(2).Width = 75

        '************** TOTAL PRODUCT
        If asCon.State = ConnectionState.Closed Or asCon.State = ConnectionState.Broken Then
            If asCon.ConnectionString = "" Then
                asCon.ConnectionString = asConStr
                asCon.Open()
            Else
                asCon.Open()
            End If

        End If
        Dim dtPP As DataTable
        dtPP = New DataTable
        ' Distinct products ordered for the date. This list drives the product rows and the Total
        ' Products label.
        cmdStr = "SELECT DISTINCT Webordersaved.productcode as pno1, product.pname ,product.productprintname  FROM Webordersaved INNER JOIN product ON Webordersaved.productcode = product.pno1  where Webordersaved.fordate =#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# ORDER BY product.pname"
        da = New OleDbDataAdapter(cmdStr, asCon)
        da.Fill(dtPP)
        lblTotalProducts.Text = "Total Products: " & dtPP.Rows.Count
        da.Dispose()

        dtFday.Dispose()
        dtFday = New DataTable
        ' This second party query joins on the raw codes, not val(). It only feeds the Total
        ' Parties label.
        cmdStr = "SELECT distinct Webordersaved.partycode AS pcode, party.pname,party.printname " & _
                    "FROM Webordersaved INNER JOIN party ON Webordersaved.partycode = party.pcode " & _
                    "where Webordersaved.fordate=#" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "# order by party.pname"
        da = New OleDbDataAdapter(cmdStr, asCon)
        da.Fill(dtFday)
        da.Dispose()
        lblTotalParty.Text = "Total Parties: " & dtFday.Rows.Count

        ' The form-level tables are cleared and refilled on every call, so any lookup elsewhere
        ' sees the masters as of this load.
        dtP.Clear()
        cmdStr = "Select * from PRODUCT order by pname"

        da = New OleDbDataAdapter(cmdStr, asCon)
        da.Fill(dtP)
        da.Dispose()


        dtF.Clear()
        cmdStr = "Select * from factoryMaster"

        da = New OleDbDataAdapter(cmdStr, asCon)
        da.Fill(dtF)
        da.Dispose()

        dtFV.Clear()
        cmdStr = "Select * from factoryvehicledetail "

        da = New OleDbDataAdapter(cmdStr, asCon)
        da.Fill(dtFV)
        da.Dispose()

        dtFP.Clear()
        cmdStr = "Select * from FactoryProductDetails"

        da = New OleDbDataAdapter(cmdStr, asCon)
        da.Fill(dtFP)
        da.Dispose()


        dtV.Clear()
        cmdStr = "Select * from vehiclemaster"

        da = New OleDbDataAdapter(cmdStr, asCon)
        da.Fill(dtV)
        da.Dispose()


        dtVParty.Clear()
        cmdStr = "Select * from VehiclePartyDetails"

        da = New OleDbDataAdapter(cmdStr, asCon)
        da.Fill(dtVParty)
        da.Dispose()

        '************* QTY WISE
        Dim dtfR As New DataTable        ' WEBORDERSAVED WISE QTY
        ' Saved lines with a party code and a positive quantity for the date. Each line carries
        ' the product, the quantity, the factory and vehicle codes, and the headname that ties it
        ' to a grid column.
        cmdStr = "SELECT Webordersaved.productcode as pno1, product.pname, product.productprintname, Webordersaved.partyqty AS totQty, Webordersaved.partycode as pcode, party.pname AS PartyName, Webordersaved.sno,Webordersaved.factorycode as fcode,Webordersaved.vehiclecode as vcode,webordersaved.headtext, webordersaved.headname  FROM (Webordersaved INNER JOIN product ON Webordersaved.productcode = product.pno1)  LEFT JOIN party ON Webordersaved.partycode = party.pcode  WHERE(((Webordersaved.partycode) > 0) And (val(Webordersaved.partyqty)>0) and  ((Webordersaved.fordate) = #" & Format(dtPick.Value.Date, "MM\/dd\/yyyy") & "#))  ORDER BY product.pname"

        da = New OleDbDataAdapter(cmdStr, asCon)
        da.Fill(dtfR)

        Dim newProName As String
        newProName = ""
        ' Adds a leading blank row, so the grid has at least one row before the product loop
        ' starts.
        dg.Rows.Add()
        For i As Integer = 0 To dtPP.Rows.Count - 1            ' FOR PRD
            Dim ppNO As Integer = 0
            ppNO = CInt(dtPP.Rows(i)("pno1"))

            Dim dvfr As New DataView
            dvfr.RowFilter = ""
            dvfr = dtfR.DefaultView
            ' dvfr is dtfR's DefaultView, not the new DataView. Setting RowFilter therefore
            ' changes that shared view, and the next product's filter replaces it.
            dvfr.RowFilter = "PNO1=" & ppNO.ToString

            Dim addDRow As Integer = 0

            Dim dvI As New DataView
            If dvfr.Count > 0 Then
                ' A row is only added when the first matching line's pname differs from
                ' newProName. newProName can hold a print name, so the comparison is against
                ' whichever text was last displayed.
                If newProName = "" Or (newProName <> dvfr(0)("pname")) Then
                    dg.Rows.Add()
                    addDRow = dg.Rows.Count - 1
                    newProName = CStr(dvfr(0)("pname"))

                    ' With full names off, productprintname is shown when it is non-null and
                    ' non-empty, and pname otherwise. Cell 1 holds the product code, and cell 2
                    ' starts at "0" until a positive total is found.
                    If cbProductFullName.Checked = False Then
                        Dim ppPrnName As String
                        ppPrnName = ""
                        If Not IsDBNull(dvfr(0)("productprintname")) Then
                            ppPrnName = CStr(dvfr(0)("productprintname"))
                        End If
                        If ppPrnName = "" Then
                            newProName = CStr(dvfr(0)("pname"))
                        Else
                            newProName = CStr(ppPrnName)
                        End If
                    Else
                        newProName = CStr(dvfr(0)("pname"))
                    End If
                    dg.Rows(addDRow).Cells(0).Value = newProName
                    dg.Rows(addDRow).Cells(1).Value = ppNO
                    dg.Rows(addDRow).Cells(2).Value = "0"

                End If

                Dim TqtyP As Double = 0.0
                For ip As Integer = 0 To dvfr.Count - 1            ' FOR totQty
                    ' Stepping by 3 from 3 visits only the quantity column of each party block.
                    ' The factory and vehicle cells are then reached as j + 1 and j + 2.
                    For j As Integer = 3 To dg.Columns.Count - 1 Step 3
                        If Not dg.Columns(j).HeaderText.Contains("_VEHICLE") Or Not dg.Columns(j).HeaderText.Contains("_FACTORY") Then
                            Dim headTextStr As String = ""
                            Dim colHeadName As String = ""

                            If Not IsDBNull(dvfr(ip)("headname")) Then
                                headTextStr = dvfr(ip)("headname")
                            Else
                                headTextStr = ""
                            End If
                            colHeadName = dg.Columns(j).Name

                            ' A saved line lands in the column whose Name equals its headname, and
                            ' a null headname matches a column with an empty Name. When two lines
                            ' for the same product share a headname, the later one's quantity
                            ' overwrites the cell, but both are added to TqtyP.
                            If headTextStr = colHeadName Then
                                TqtyP = TqtyP + dvfr(ip)("totQty")
                                dg.Rows(addDRow).Cells(j).Value = dvfr(ip)("totQty")
                                If Refresh = True Then
                                    ' The call receives the product code, the column name, the
                                    ' factory column index and the row.
                                    asGetFacotryAccordingToProduct(ppNO, colHeadName, j + 1, addDRow)
                                End If

                                Dim fCode, vCode As Integer
                                Dim fName, vName As String
                                fCode = 0
                                fName = ""
                                vCode = 0
                                vName = ""
                                ' The factory and vehicle codes come from the saved line. When
                                ' they are above zero, the names found below replace whatever the
                                ' cells held. The code itself is kept in each cell's Tag.
                                fCode = dvfr(ip)("fcode")
                                vCode = dvfr(ip)("vcode")

                                If fCode > 0 Then
                                    dvI.RowFilter = ""
                                    dvI = New DataView
                                    ' Filtering dtF.DefaultView (and dtV.DefaultView below) leaves
                                    ' that RowFilter in place on the form-level tables after the
                                    ' routine ends.
                                    dvI = dtF.DefaultView
                                    dvI.RowFilter = "sno=" & CStr(fCode)
                                    If dvI.Count > 0 Then
                                        If Not IsDBNull(dvI(0)("sname")) Then
                                            fName = CStr(dvI(0)("sname"))
                                        Else
                                            fName = ""
                                        End If
                                        dg.Rows(addDRow).Cells(j + 1).Value = fName
                                        dg.Rows(addDRow).Cells(j + 1).Tag = fCode
                                    End If
                                End If

                                If vCode > 0 Then
                                    dvI.RowFilter = ""
                                    dvI = New DataView
                                    dvI = dtV.DefaultView
                                    dvI.RowFilter = "sno=" & CStr(vCode)
                                    If dvI.Count > 0 Then
                                        vCode = dvI(0)("sno")
                                        If Not IsDBNull(dvI(0)("vehiclename")) Then
                                            vName = CStr(dvI(0)("vehiclename"))
                                        Else
                                            vName = ""
                                        End If
                                        dg.Rows(addDRow).Cells(j + 2).Value = vName
                                        dg.Rows(addDRow).Cells(j + 2).Tag = vCode
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
                ' TqtyP is the row total. For example, lines of 5 and 7.5 give 12.5 in cell 2, and
                ' Val adds it to the grand total in totPC(0).
                If TqtyP > 0 Then
                    dg.Rows(addDRow).Cells(2).Value = TqtyP.ToString
                    totPC(0) = Val(totPC(0)) + TqtyP
                End If
            End If
        Next
        ' The count is at least one because of the blank row added earlier. So two rows are always
        ' appended, and the last one becomes TOTAL.
        If dg.Rows.Count > 0 Then
            dg.Rows.Add()
            dg.Rows.Add()
            Dim sRowTot As Integer = 0
            sRowTot = dg.Rows.Count - 1
            dg.Rows(sRowTot).Cells(0).Value = "TOTAL"
            dg.Rows(sRowTot).Cells(2).Value = totPC(0)

            For j As Integer = 3 To dg.ColumnCount - 1 Step 3
                Dim colHeadName As String = dg.Columns(j).Name

                Dim dvc As New DataView
                dvc.RowFilter = ""
                Dim total As Double = 0.0
                dvc = dtfR.DefaultView
                ' Single quotes in the column name are doubled for the filter syntax, so a
                ' headname of O'Neil is matched as 'O''Neil'.
                dvc.RowFilter = "headname='" & Replace(colHeadName, "'", "''") & "'"
                If dvc.Count > 0 Then
                    total = 0.0
                    ' The column total is the sum of totQty over all saved lines with that
                    ' headname, across every product. A column with no matching lines leaves its
                    ' TOTAL cell empty.
                    total = dvc.ToTable.Compute("sum(totQty) ", "headname='" & Replace(colHeadName, "'", "''") & "'")
                    dg.Rows(sRowTot).Cells(j).Value = total.ToString
                End If
            Next
            ' Freezing up to column 2 keeps the name, code and total visible while the party
            ' blocks scroll sideways.
            dg.Columns(2).Frozen = True
        End If

        ' The connection is closed after loading, so every call reopens it through the checks
        ' above.
        If asCon.State = ConnectionState.Open Then
            asCon.Close()
        End If

        SelectCmd = Nothing
        da = Nothing
        dtppty = Nothing
        dtimp = Nothing
        cmdStr = Nothing
        dtppty2 = Nothing
        dtFday = Nothing
        dc = Nothing
        totPC = Nothing
        colpos = 0
        mcolpos = 0
        dtPP = Nothing
        dtfR = Nothing
        newProName = Nothing
    End Sub
#End Region

End Class
End Namespace

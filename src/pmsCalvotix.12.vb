' Saves the order grid for the picked date into the Webordersaved table. Any rows already saved
' for that date are deleted first, then one row is written for each grid row and factory group
' whose quantity is above zero. The grid is read in three-column groups (quantity, factory,
' vehicle) starting at column index 3. A group is recognised by a column whose header is FACTORY,
' and the column just before it carries the party code, or a "|PMS|"-joined code string in the
' party-wise save. Lookup helpers turn factory and vehicle names into serial numbers from the
' masters, and a refresh routine reloads the factory, vehicle and party tables into in-memory
' DataTables. Other handlers toggle grid checkboxes, store a factory-checking flag in PARAMETER2,
' export the grid to Excel and place a message panel.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb

Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one Webordersaved row per grid row and FACTORY group with a positive quantity,
    ''' catching and showing each database error so the remaining rows are still attempted. A
    ''' non-zero tp skips the empty-grid check and the success message.
    ''' </summary>
    Private Sub JK_saveOrdeManipulation(Optional ByVal tp As Integer = 0)
        Dim ij As Integer = 0
        Dim ik As Integer = 0
        ' cnt is the index of the quantity cell of the current group: 3 for the first group, then
        ' 6, 9 and so on.
        Dim dcol As String = "", cnt As Integer = 3
        Dim getsno As Integer = 0


        Dim tcmd As New OleDbCommand
        If tp = 0 Then

            If dg.RowCount = 0 Then
                MsgBox("Data not available to save", MsgBoxStyle.Exclamation, "Web Order Manipulation") : Exit Sub
            End If
        End If


        ' Delete the data of same date
        If jk_CheckForDate(dtPick.Value, "Webordersaved", asCon, getsno) = True Then
            tcmd.Connection = asCon
            ' The date is written as an Access #MM/dd/yyyy# literal. The backslash makes each
            ' slash literal, so the culture's date separator cannot change the literal.
            tcmd.CommandText = "delete * from Webordersaved where fordate = #" + Format(dtPick.Value, "MM\/dd\/yyyy") + "# and sno =" & getsno
            tcmd.CommandType = CommandType.Text

            Try
                tcmd.ExecuteNonQuery()
                tcmd.Dispose()
                If asCon IsNot Nothing Then
                    If asCon.State = ConnectionState.Closed Then asCon.Close()
                End If
            Catch ex As Exception
                If asCon IsNot Nothing Then
                    If asCon.State = ConnectionState.Closed Then asCon.Close()
                End If
                MsgBox(ex.Message, MsgBoxStyle.Information)
            End Try
        Else
            getsno = jk_GetSno("Webordersaved", asCon)

        End If

        For ij = 0 To dg.Columns.Count - 1
            dcol = dg.Columns(ij).HeaderText
            If dcol.ToUpper = "FACTORY" Then
                Dim vcode As String = ""
                ' The quantity column just before the FACTORY column holds the party code in its
                ' Name. For the first group this is column 3, matching cnt.
                vcode = dg.Columns(ij - 1).Name

                ' counter is declared without an initializer inside the loop, so VB keeps its
                ' value across iterations. It numbers the FACTORY groups 1, 2, 3… and is stored as
                ' partyPos.
                Dim counter As Integer
                counter = counter + 1
                For ik = 0 To dg.Rows.Count - 1
                    tcmd = New OleDbCommand
                    Dim sql As String = ""
                    ' Formatting and converting back to Date drops the time of day, so only the
                    ' day is stored.
                    Dim sdate As Date = Format(Date.Now, "dd/MM/yyyy")
                    Dim fordate As Date = Format(dtPick.Value, "dd/MM/yyyy")
                    Dim partycode As Integer = 0
                    Dim totalqty As Integer = 0
                    Dim partyqty As Double = 0
                    Dim factorycode, vehiclecode, rowno As Integer
                    ' The party code is kept only when the row's total in cell 1 is above zero;
                    ' otherwise 0 is written.
                    If Val(dg.Rows(ik).Cells(1).Value) > 0 Then
                        partycode = CInt(vcode)
                    Else
                        partycode = 0
                    End If

                    totalqty = Val(dg.Rows(ik).Cells(1).Value)
                    partyqty = Val(dg.Rows(ik).Cells(2).Value)



                    ' The group's quantity decides whether anything is written. A blank or
                    ' non-numeric cell gives 0 through Val, and the row is skipped.
                    Dim qty As Double = Val(dg.Rows(ik).Cells(cnt).Value)
                    If qty > 0 Then
                        ' The factory and vehicle cells hold names. jk_strcode maps them to sno
                        ' values, and an unmatched name gives "" and therefore 0 through Val.
                        factorycode = Val(jk_strcode("Sname", "sno", dg.Rows(ik).Cells(cnt + 1).Value, "Factorymaster", asCon))
                        vehiclecode = Val(jk_strcode("vehiclename", "sno", dg.Rows(ik).Cells(cnt + 2).Value, "VehicleMaster", asCon))
                        rowno = ik

                        sql = "insert into Webordersaved (sno,sdate,fordate,partycode,productcode,totalqty,partyqty,factorycode,vehiclecode,rowno,partyPos)" &
                                 " values (" & getsno & ",'" & sdate & "','" & fordate & "'," & partycode & "," & totalqty & "," & partyqty & "," & qty & "," & factorycode & "," & vehiclecode & "," & rowno & "," & counter & ")"


                        ' Reopens the shared connection when a lookup or an earlier step left it
                        ' closed or broken, falling back to asConStr when it has no connection
                        ' string.
                        If asCon.State = ConnectionState.Closed Or asCon.State = ConnectionState.Broken Then
                            If asCon.ConnectionString = "" Then
                                asCon.ConnectionString = asConStr
                                asCon.Open()
                            Else
                                asCon.Open()
                            End If
                        End If
                        tcmd.Connection = asCon
                        tcmd.CommandText = sql
                        tcmd.CommandType = CommandType.Text
                        Try
                            tcmd.ExecuteNonQuery()
                            tcmd.Dispose()
                            If asCon IsNot Nothing Then
                                If asCon.State = ConnectionState.Closed Then asCon.Close()
                            End If
                        Catch ex As Exception
                            If asCon IsNot Nothing Then
                                If asCon.State = ConnectionState.Closed Then asCon.Close()
                            End If
                            MsgBox(ex.Message, MsgBoxStyle.Information)
                        End Try

                    End If

                Next

                ' cnt advances by 3 per FACTORY column found, independent of ij. Cells(cnt)
                ' matches the group's quantity column only while groups lie side by side from
                ' column 3.
                cnt = cnt + 3

            End If

        Next

        If tp = 0 Then
            MsgBox("Data saved successfully for the date : " + Format(dtPick.Value, "dd/MM/yyyy") + " .", MsgBoxStyle.Information, "Web Order Manipulation")
        End If


        ij = 0
        ik = 0
        dcol = Nothing
        cnt = 0
        getsno = 0
        tcmd = Nothing
    End Sub
    ''' <summary>
    ''' Same save as JK_saveOrdeManipulation, but each row also stores codes unpacked from the
    ''' group's column name and header. Database errors in this method are not caught here.
    ''' </summary>
    Private Sub asSaveOrdeManipulation_PartyWise(Optional ByVal tp As Integer = 0)
        Dim ij As Integer = 0
        Dim ik As Integer = 0
        Dim dcol As String = "", scol As String = ""
        Dim cnt As Integer = 3
        Dim getsno As Integer = 0


        Dim tcmd As New OleDbCommand
        If tp = 0 Then

            If dg.RowCount = 0 Then
                MsgBox("Data not available to save", MsgBoxStyle.Exclamation, "Web Order Manipulation") : Exit Sub
            End If
        End If


        ' Delete the data of same date
        If jk_CheckForDate(dtPick.Value, "Webordersaved", asCon, getsno) = True Then
            tcmd.Connection = asCon
            tcmd.CommandText = "delete * from Webordersaved where fordate = #" + Format(dtPick.Value, "MM\/dd\/yyyy") + "# and sno =" & getsno
            tcmd.CommandType = CommandType.Text

            tcmd.ExecuteNonQuery()
            tcmd.Dispose()
            If asCon IsNot Nothing Then
                If asCon.State = ConnectionState.Closed Then asCon.Close()
            End If
        Else
            getsno = jk_GetSno("Webordersaved", asCon)

        End If
        For ij = 0 To dg.Columns.Count - 1
            dcol = dg.Columns(ij).HeaderText
            If dcol.ToUpper = "FACTORY" Then
                Dim vcode As String = ""
                Dim FactoryOrderNo As Integer = 0
                Dim fvcode As String = "", fprtycode As String = ""

                Dim factorycodeF As String = ""
                Dim vat As Integer = 0

                ' The column Name packs four "|PMS|"-separated parts: party code, factory code
                ' text, a number stored as WebOrderCounter, and a factory order number. For
                ' example, "12|PMS|F7|PMS|5|PMS|3" gives vcode "12", factorycodeF "F7", vat 5 and
                ' FactoryOrderNo 3. A name with fewer than four parts throws on indexing.
                fvcode = dg.Columns(ij - 1).Name
                fprtycode = dg.Columns(ij - 1).HeaderText

                Dim ftyp() As String = Strings.Split(fvcode, "|PMS|")
                vcode = ftyp(0)
                factorycodeF = ftyp(1)
                vat = Val(ftyp(2))
                FactoryOrderNo = CInt(Val(ftyp(3)))

                Dim counter As Integer
                counter = counter + 1
                For ik = 0 To dg.Rows.Count - 1
                    tcmd = New OleDbCommand
                    Dim sql As String = ""
                    Dim sdate As Date = Format(Date.Now, "dd/MM/yyyy")
                    Dim fordate As Date = Format(dtPick.Value, "dd/MM/yyyy")
                    Dim partycode As Integer = 0
                    Dim totalqty As Integer = 0
                    Dim partyqty As Double = 0
                    Dim factorycode, vehiclecode, rowno As Integer
                    If Val(dg.Rows(ik).Cells(1).Value) > 0 Then
                        partycode = CInt(vcode)
                    Else
                        partycode = 0
                    End If

                    totalqty = Val(dg.Rows(ik).Cells(1).Value)
                    partyqty = Val(dg.Rows(ik).Cells(2).Value)


                    Dim qty As Double = Val(dg.Rows(ik).Cells(cnt).Value)
                    If qty > 0 Then
                        factorycode = Val(jk_strcode("Sname", "sno", dg.Rows(ik).Cells(cnt + 1).Value, "Factorymaster", asCon))
                        vehiclecode = Val(jk_strcode("vehiclename", "sno", dg.Rows(ik).Cells(cnt + 2).Value, "VehicleMaster", asCon))
                        rowno = ik

                        ' The three ? placeholders are OleDb positional parameters for custordid,
                        ' headName and headtext. The Parameters.AddWithValue calls below must stay
                        ' in that order.
                        sql = "insert into Webordersaved  (sno,sdate,fordate,partycode,productcode,totalqty,partyqty,factorycode,vehiclecode,rowno,partyPos, custordid,ordershift,WebOrderCounter,headName,headtext) " &
                            " values (" & getsno & ",'" & sdate & "','" & fordate & "'," & partycode & "," & totalqty & "," & partyqty & "," & qty & "," & factorycode & "," & vehiclecode & "," & rowno & "," & counter & ",?," & FactoryOrderNo.ToString & "," & vat.ToString & ",?,?)"


                        If asCon.State = ConnectionState.Closed Or asCon.State = ConnectionState.Broken Then
                            If asCon.ConnectionString = "" Then
                                asCon.ConnectionString = asConStr
                                asCon.Open()
                            Else
                                asCon.Open()
                            End If
                        End If
                        tcmd.Connection = asCon
                        tcmd.CommandText = sql
                        tcmd.CommandType = CommandType.Text
                        ' If(x, "") sends an empty string instead of Nothing, so the parameter
                        ' always has a value.
                        tcmd.Parameters.AddWithValue("?", If(factorycodeF, ""))
                        tcmd.Parameters.AddWithValue("?", If(fvcode, ""))
                        tcmd.Parameters.AddWithValue("?", If(fprtycode, ""))
                        tcmd.ExecuteNonQuery()
                        tcmd.Dispose()
                        If asCon IsNot Nothing Then
                            If asCon.State = ConnectionState.Closed Then asCon.Close()
                        End If

                    End If

                Next

                cnt = cnt + 3

            End If

        Next

        If tp = 0 Then
            MsgBox("Data saved successfully for the date : " + Format(dtPick.Value, "dd/MM/yyyy") + " .", MsgBoxStyle.Information, "Web Order Manipulation")
        End If


        ij = 0
        ik = 0
        dcol = Nothing
        scol = Nothing
        cnt = 0
        getsno = 0
        tcmd = Nothing
    End Sub

    ''' <summary>
    ''' Returns, as a string, the intfield value of the row in rtablename whose strfield equals
    ''' strval, or "" when nothing matches or an error is shown. A numeric strval is compared
    ''' against VAL(strfield) instead of the text.
    ''' </summary>
    Private Function jk_strcode(ByVal strfield As String, ByVal intfield As String, ByVal strval As String, ByVal rtablename As String, ByVal rcon As OleDbConnection)
        jk_strcode = ""

        Try
            If rcon.State = ConnectionState.Closed Or rcon.State = ConnectionState.Broken Then
                If rcon.ConnectionString = "" Then
                    rcon.ConnectionString = asConStr
                    rcon.Open()
                Else
                    rcon.Open()
                End If
            End If
            Dim tcmd As New OleDbCommand
            Dim treader As OleDbDataReader
            tcmd.Connection = rcon
            ' Text values go in as a parameter. Numeric values are matched after VAL, so stored
            ' text such as "07" still matches 7.
            If IsNumeric(strval) = False Then
                tcmd.CommandText = "select " + intfield + " from " + rtablename + " where " + strfield + " = ?"
                tcmd.Parameters.AddWithValue("?", If(strval, ""))
            Else
                tcmd.CommandText = "select " + intfield + " from " + rtablename + " where VAL(" + strfield + ") = '" & strval & "'"
            End If
            tcmd.CommandType = CommandType.Text
            treader = tcmd.ExecuteReader()
            If treader.HasRows Then
                ' When several rows match, each Read overwrites the result, so the last row read
                ' wins.
                While treader.Read()
                    jk_strcode = CStr(treader(0))
                End While
            End If
            treader.Close()
            If rcon IsNot Nothing Then
                If rcon.State = ConnectionState.Closed Then rcon.Close()
            End If
            tcmd.Dispose()
        Catch ex As Exception
            If rcon IsNot Nothing Then
                If rcon.State = ConnectionState.Closed Then rcon.Close()
            End If
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Function

    ''' <summary>
    ''' Returns the next free serial for rtablename as max(val(sno)) + 1, or 1 when the table is
    ''' empty. On an error it shows the message and returns Nothing.
    ''' </summary>
    Private Function jk_GetSno(ByVal rtablename As String, ByVal rcon As OleDbConnection)
        jk_GetSno = Nothing

        Try
            If rcon.State = ConnectionState.Closed Or rcon.State = ConnectionState.Broken Then
                If rcon.ConnectionString = "" Then
                    rcon.ConnectionString = asConStr
                    rcon.Open()
                Else
                    rcon.Open()
                End If
            End If
            Dim tcmd As New OleDbCommand

            tcmd.Connection = rcon

            tcmd.CommandText = "select max(val(sno)) as sno from " + rtablename + " "

            tcmd.CommandType = CommandType.Text


            jk_GetSno = tcmd.ExecuteScalar()

            ' Max over an empty table comes back as DBNull, so the first serial is 1. Otherwise, a
            ' max of 41 gives 42.
            If IsDBNull(jk_GetSno) Then
                jk_GetSno = 1
            Else
                jk_GetSno = Val(jk_GetSno) + 1
            End If
            If rcon IsNot Nothing Then
                If rcon.State = ConnectionState.Closed Then rcon.Close()
            End If
            tcmd.Dispose()
        Catch ex As Exception
            If rcon IsNot Nothing Then
                If rcon.State = ConnectionState.Closed Then rcon.Close()
            End If
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try

    End Function
    ''' <summary>
    ''' Replaces the button caption with "Wait..." and calls DoEvents so the new caption is painted
    ''' before the save blocks the UI thread. The original caption is restored afterwards.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim ss As String = btnSave.Text
        btnSave.Text = "Wait..."

        Application.DoEvents()


        asSaveOrdeManipulation_PartyWise()
        btnSave.Text = ss
        ss = Nothing
    End Sub

    ''' <summary>
    ''' When the order-type box is checked, clicking cell (0,0) flips its value and copies the new
    ''' value to row 0 at columns 3, 6, 9…, the first column of each group. Clicks anywhere else do
    ''' nothing.
    ''' </summary>
    Private Sub dg_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dg.CellContentClick
        If cbOrdType.Checked Then
            If e.RowIndex = 0 And e.ColumnIndex = 0 Then
                If dg.CurrentCell.Value = True Then
                    dg.CurrentCell.Value = False
                    For fa As Integer = 3 To dg.ColumnCount - 1 Step 3
                        dg.Rows(0).Cells(fa).Value = False
                    Next
                Else
                    dg.CurrentCell.Value = True
                    For fa As Integer = 3 To dg.ColumnCount - 1 Step 3
                        dg.Rows(0).Cells(fa).Value = True
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Turns off column sorting so rows stay in their loaded order. The save stores each row's grid
    ''' index as rowno.
    ''' </summary>
    Private Sub asDisableSorting()
        For LoopCounter As Integer = 0 To dg.Columns.Count - 1
            dg.Columns(LoopCounter).SortMode = DataGridViewColumnSortMode.NotSortable

        Next
    End Sub
    ''' <summary>
    ''' Copies the grid into a new visible Excel workbook: headers on sheet row 3 and data from row
    ''' 4. Excel indices are one-based, hence col + 1.
    ''' </summary>
    Private Sub ExportToExcel()
        Dim excelApp As New Microsoft.Office.Interop.Excel.Application()
        Dim excelWorkBook As Microsoft.Office.Interop.Excel.Workbook = excelApp.Workbooks.Add()
        Dim excelWorkSheet As Microsoft.Office.Interop.Excel.Worksheet = excelWorkBook.Worksheets(1)

        excelApp.Visible = True
        ' The range covers the header row plus every data row, so AutoFit sizes all exported
        ' columns. With 10 rows it spans sheet rows 3 to 13.
        Dim excelCellrange As Microsoft.Office.Interop.Excel.Range = excelWorkSheet.Range(excelWorkSheet.Cells(3, 1), excelWorkSheet.Cells(dg.Rows.Count + 3, dg.Columns.Count))

        Dim col As Integer
        For col = 0 To dg.Columns.Count - 1
            excelWorkSheet.Cells(3, col + 1).value = dg.Columns(col).HeaderText
        Next
        Dim counterrow As Integer = 4
        For row As Integer = 0 To dg.RowCount - 1
            For dgvci As Integer = 0 To dg.Columns.Count - 1
                excelWorkSheet.Cells(counterrow, dgvci + 1).value = dg.Rows(row).Cells(dgvci).Value
            Next
            counterrow = counterrow + 1
        Next
        excelCellrange.Select()
        excelCellrange.AutoFit()
        excelWorkBook.Close()
        excelApp = Nothing
        excelWorkBook = Nothing
        excelWorkSheet = Nothing
        excelCellrange = Nothing
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ExportToExcel()
    End Sub
    ''' <summary>
    ''' Refills the five cached tables (dtF, dtFV, dtFP, dtV, dtVParty) from the factory,
    ''' factory-vehicle, factory-product, vehicle and vehicle-party tables. Each table is cleared
    ''' first so rows are not appended twice.
    ''' </summary>
    Private Sub asRefreshVehicleFactories()

        Dim ijk As String = ""
        Try
            Dim dap As New OleDbDataAdapter

            ' Opens the shared connection from asConStr when it is closed. It is closed again once
            ' all five fills succeed.
            If asCon.State = ConnectionState.Closed Then
                asCon.ConnectionString = asConStr
                asCon.Open()
            End If
            'fetching data of factory master
            dtF.Clear()
            ijk = "Select * from factoryMaster"

            dap = New OleDbDataAdapter(ijk, asCon)
            dap.Fill(dtF)
            dap.Dispose()

            'fetching data of factory vehicle
            dtFV.Clear()
            ijk = "Select * from factoryvehicledetail "

            dap = New OleDbDataAdapter(ijk, asCon)
            dap.Fill(dtFV)
            dap.Dispose()
            'fetching data of factory Product
            dtFP.Clear()
            ijk = "Select * from FactoryProductDetails"

            dap = New OleDbDataAdapter(ijk, asCon)
            dap.Fill(dtFP)
            dap.Dispose()


            'fetching data of Vehicle

            dtV.Clear()
            ijk = "Select * from vehiclemaster"

            dap = New OleDbDataAdapter(ijk, asCon)
            dap.Fill(dtV)
            dap.Dispose()


            'fetching data of Vehicle parties

            dtVParty.Clear()
            ijk = "Select * from VehiclePartyDetails"

            dap = New OleDbDataAdapter(ijk, asCon)
            dap.Fill(dtVParty)
            dap.Dispose()


            If asCon.State = ConnectionState.Open Then asCon.Close()
        Catch ex As Exception
            MsgBox("Error While Refreshing Vehicle and Factory is as following: " & vbCrLf & ex.Message.ToString)
            If asCon.State = ConnectionState.Open Then
                If asCon IsNot Nothing Then
                    If asCon.State = ConnectionState.Closed Then asCon.Close()
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation before reloading. On Error Resume Next lets the confirmation message
    ''' appear even if the reload raises an error.
    ''' </summary>
    Private Sub llRefresh_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llRefresh.LinkClicked
        On Error Resume Next
        Dim ijk As String = ""
        ijk = "Do you want to Refresh Vehicle and Factory?"

        If MsgBox(ijk, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Refresh") = MsgBoxResult.Yes Then
            asRefreshVehicleFactories()
            MsgBox("Vehicle and Factory has been refreshed.", , "Refresh")

        End If
        ijk = Nothing
    End Sub
    Private Sub cbMode_CheckedChanged(sender As Object, e As EventArgs) Handles cbMode.CheckedChanged


    End Sub

    ''' <summary>
    ''' The refresh button is shown only while cbMode is checked.
    ''' </summary>
    Private Sub cbMode_Click(sender As Object, e As EventArgs) Handles cbMode.Click
        If cbMode.Checked = True Then
            btnrefresh.Visible = True
        Else
            btnrefresh.Visible = False
        End If
    End Sub

    Private Sub btnrefresh_Click(sender As Object, e As EventArgs) Handles btnrefresh.Click
        JK_RefreshSaveOrdeManipulation()
    End Sub

    ''' <summary>
    ''' Hides the message panel on each tick, so the panel disappears after the timer interval.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Panel9.Visible = True Then
            Panel9.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Closing the message by hand also stops the timer and clears its text.
    ''' </summary>
    Private Sub Label12_Click(sender As Object, e As EventArgs) Handles Label12.Click
        Timer1.Stop()
        lblMsgDetails.Text = ""
        Panel9.Visible = False
    End Sub

    Private Sub cbShowProductInformation_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowProductInformation.CheckedChanged
        If cbShowProductInformation.Checked = False Then
            Panel9.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps the message panel docked near the grid's bottom after a resize. With a parent of
    ''' 800x600, row headers 40 wide and a panel 100 high, it moves to (43, 480) with width 720.
    ''' </summary>
    Private Sub pmsCalvotix_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If Panel9.Visible = True Then

            Dim pp As New Point
            pp.X = dg.RowHeadersWidth + 3

            pp.Y = Panel9.Parent.Height - (Panel9.Height + 20)
            Panel9.Location = pp
            Panel9.Width = Panel9.Parent.Width - dg.RowHeadersWidth * 2
            pp = Nothing
        End If
    End Sub

    ''' <summary>
    ''' With tp = 0, stores the factory-checking choice in PARAMETER2: 0 when the box is checked and
    ''' 1 when it is not. Any other tp reads the stored value back into the box. In both cases the
    ''' order-type box ends up checked, disabled and visible.
    ''' </summary>
    Private Sub asCheckFactoryChecking(Optional ByVal tp As Integer = 0)
        Dim ij As String
        Dim ik As Integer = 0
        Dim asconn As New OleDb.OleDbConnection
        Dim tcmd As New OleDb.OleDbCommand

        asconn.ConnectionString = asConStr
        asconn.Open()
        If tp = 0 Then
            If cbCheckFactoryVahicle.Checked Then
                ik = 0

            Else
                ik = 1
            End If

            ' Deleting before inserting keeps a single COMFEDINCLUDEFACTORY row. The
            ' case-insensitive UCASE match removes old rows stored with other casing.
            ij = "delete from parameter2 where ucase(fieldname1)='COMFEDINCLUDEFACTORY'"
            tcmd = New OleDb.OleDbCommand(ij, asconn)
            tcmd.ExecuteNonQuery()
            ij = "INSERT INTO PARAMETER2(FIELDNAME1,FIELDVALUE1)VALUES('COMFEDINCLUDEFACTORY'," & ik & ")"
            tcmd.Dispose()
            tcmd = New OleDb.OleDbCommand
            tcmd = New OleDb.OleDbCommand(ij, asconn)
            tcmd.ExecuteNonQuery()
            tcmd.Dispose()
        Else
            Dim dap As New OleDb.OleDbDataAdapter, dt As New DataTable
            ij = "SELECT * FROM PARAMETER2 WHERE UCASE(FIELDNAME1)='COMFEDINCLUDEFACTORY'"
            dap = New OleDb.OleDbDataAdapter(ij, asconn)
            dap.Fill(dt)
            If dt.Rows.Count > 0 Then
                ' A stored 0 means checked and any other value means unchecked. With no stored row
                ' the box defaults to checked.
                If dt.Rows(0).Item("FIELDVALUE1") = 0 Then
                    cbCheckFactoryVahicle.Checked = True
                Else
                    cbCheckFactoryVahicle.Checked = False
                End If
            Else
                cbCheckFactoryVahicle.Checked = True
            End If

        End If
        cbOrdType.Checked = False
        cbOrdType.Visible = False
        cbMode.Visible = True
        cbOrdType.Checked = True
        cbOrdType.Enabled = False
        cbOrdType.Visible = True
        If asconn IsNot Nothing Then
            If asconn.State = ConnectionState.Open Then asconn.Close()
        End If
        ij = Nothing
        ik = Nothing
        asconn = Nothing
        tcmd = Nothing

    End Sub
    Private Sub cbCheckFactoryVahicle_CheckedChanged(sender As Object, e As EventArgs) Handles cbCheckFactoryVahicle.CheckedChanged

    End Sub

    Private Sub cbCheckFactoryVahicle_CheckStateChanged(sender As Object, e As EventArgs) Handles cbCheckFactoryVahicle.CheckStateChanged

    End Sub

    Private Sub cbCheckFactoryVahicle_Click(sender As Object, e As EventArgs) Handles cbCheckFactoryVahicle.Click

        asCheckFactoryChecking()
    End Sub
    ''' <summary>
    ''' Hides every column from index 3 whose header is exactly FACTORY or VEHICLE. Unlike the save
    ''' routines, this match is case-sensitive.
    ''' </summary>
    Sub HideFact()
        For ctr As Integer = 3 To dg.ColumnCount - 1
            If dg.Columns(ctr).HeaderText = "FACTORY" Or dg.Columns(ctr).HeaderText = "VEHICLE" Then
                dg.Columns(ctr).Visible = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Cancelling suppresses the grid's default error dialog for values that fail to parse or
    ''' format.
    ''' </summary>
    Private Sub dg_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dg.DataError
        e.Cancel = True
    End Sub

    Private Sub dg_KeyPress(sender As Object, e As KeyPressEventArgs) Handles dg.KeyPress
    End Sub
End Class
End Namespace

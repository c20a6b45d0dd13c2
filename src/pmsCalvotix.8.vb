' Builds order estimates from the selection grid dg into the summary grid dg3 and the panel
' pnlOrderEstimation, checks that ordered rows have party and vehicle values, and looks up whether
' a table already holds a row for a date. dg is read in groups of three columns starting at index
' 3: a quantity column, a party column whose cell Tag holds the party number and whose Value holds
' its name, and a third column read as the WB/vehicle value. Row 0 holds each group's on/off flag.
' The estimation functions clear and refill dg3 and show the panel, which Label18 hides again.
' Changing dtPick wipes dg, so the grid must be rebuilt before estimating or validating.
Imports system.Data.OleDb
Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlOrderEstimation As System.Windows.Forms.Panel
    Friend WithEvents dg3 As System.Windows.Forms.DataGridView
    Friend WithEvents btnValidate As System.Windows.Forms.Button

    ''' <summary>
    ''' Groups order lines by the party number in each selected group's party-cell Tag. The first
    ''' pass collects distinct party numbers, and the second writes one dg3 block per party: a
    ''' numbered header row, then one row for each nonzero quantity. alTripNo and alTripPartyNo are
    ''' parallel lists, so index Pi in one matches index Pi in the other. They are not cleared
    ''' between groups, so parties gathered from earlier groups are looked up again in later ones.
    ''' </summary>
    Private Function asMakeOrderFactoryWise_Estimation() As ArrayList
        On Error Resume Next
        Dim alTripNo As New ArrayList
        Dim alTripPartyNo As New ArrayList
        Dim ltpPno As Integer = 0
        Dim ltpPnm As String = ""

        dg3.Rows.Clear()
        Dim orCounter As Integer = 0
        Dim asTPH() As String
        Dim asTPNM() As String

        ' Step 3 walks the group start columns: with columns 3 to 11, ci takes 3, 6 and 9, and a
        ' group at ci reads cells ci, ci+1 and ci+2.
        For ci As Integer = 3 To dg.Columns.Count - 1 Step 3
            Dim chkFvStatus As Integer = dg.Rows(0).Cells(ci).Value

            ' Row 0 holds the group's selection flag, and zero skips the whole group.
            If chkFvStatus = 0 Then
                'DESELECTED
                Continue For
            End If


            If dg.Columns(ci).HeaderText = "FACTORY" Or dg.Columns(ci).HeaderText = "VEHICLE" Then
                ''skip
            Else

                ' This first pass starts at row 0, so the flag row's party-cell Tag also counts,
                ' while the second pass starts at row 1; Count - 2 leaves out the grid's last row.
                For crw As Integer = 0 To dg.Rows.Count - 2
                    asTPH = Split(dg.Columns.Item(ci).Name, "|PMS|")
                    asTPNM = Split(dg.Columns.Item(ci).HeaderText, vbCrLf)
                    Dim ltPno As Integer = 0
                    Dim ltPnm As String = ""

                    ltpPno = Val(dg.Columns.Item(ci).Name)
                    ltpPnm = dg.Columns.Item(ci).HeaderText

                    ltPno = Val(dg.Rows(crw).Cells(ci + 1).Tag)   'party no
                    ltPnm = dg.Rows(crw).Cells(ci + 1).Value   'party name

                    ' A row without a party number is kept as party 0 with an empty name only when
                    ' cbCheckFactoryVahicle is unchecked; when it is checked, such rows drop out
                    ' of the estimate.
                    If ltPno > 0 Then
                        If alTripNo.Contains(ltPno) = False Then
                            alTripNo.Add(ltPno)
                            alTripPartyNo.Add(ltPnm)
                        End If
                    Else
                        If cbCheckFactoryVahicle.Checked = False Then
                            If alTripNo.Contains(0) = False Then
                                alTripNo.Add(0)
                                alTripPartyNo.Add("")
                            End If
                        End If
                    End If
                Next

                If alTripNo.Count = 0 Then
                Else

                    Dim Pi As Integer = 0
                    For Pi = 0 To alTripNo.Count - 1
                        Dim ltPno As Integer = 0
                        Dim ltQty As Double = 0
                        Dim ltVan_cbm As Double = 0
                        Dim ltMakeInvComp As Integer = 0


                        For crw As Integer = 1 To dg.Rows.Count - 2

                            ' Val on both sides lets a boxed Integer in the list match a Tag
                            ' stored as text or as a number, so list value 12 matches Tag "12".
                            If Val(alTripNo(Pi)) = Val(dg.Rows(crw).Cells(ci + 1).Tag) Then
                                'SELECTED PARTY NO

                                ltPno = Val(dg.Rows(crw).Cells(1).Value)   'party no
                                ' The party number for the dtP lookup comes from column 1 of the
                                ' row, not from the Tag used for grouping.
                                ltQty = Val(dg.Rows(crw).Cells(ci).Value)   'qty 

                                If ltQty = 0 Then
                                    Continue For
                                End If

                                Dim rowIdx As Integer = 0

                                ' ltMakeInvComp marks whether this party's header row is written
                                ' yet. The first matching row gets the running order number, the
                                ' first line of the group header and the party name, and later
                                ' rows get only detail cells.
                                If ltMakeInvComp = 0 Then
                                    orCounter = orCounter + 1
                                    dg3.Rows.Add()
                                    rowIdx = dg3.Rows.Count - 1
                                    dg3.Rows(rowIdx).Cells.Item(0).Value = orCounter.ToString
                                    dg3.Rows(rowIdx).Cells.Item(1).Value = asTPNM(0)
                                    dg3.Rows(rowIdx).Cells.Item(2).Value = alTripPartyNo(Pi)
                                    ltMakeInvComp = 1
                                Else
                                    dg3.Rows.Add()
                                    rowIdx = dg3.Rows.Count - 1
                                End If

                                dg3.Rows(rowIdx).Cells.Item(3).Value = dg.Rows(crw).Cells(ci + 2).Value   'WB_NO
                                Dim dv As New DataView
                                dv.RowFilter = ""
                                ' dv is replaced by dtP's shared default view, so the pno1 filter
                                ' set next stays on dtP.DefaultView after the function ends.
                                dv = dtP.DefaultView
                                dv.RowFilter = "pno1=" & ltPno

                                ' The dg3 row is added before this lookup, so when no dtP row has
                                ' this pno1 the row keeps only its WB_NO cell.
                                If dv.Count > 0 Then   'valid party
                                    dg3.Rows(rowIdx).Cells.Item(4).Value = dg.Rows(crw).Cells(0).Value   'party name
                                    dg3.Rows(rowIdx).Cells.Item(5).Value = dg.Rows(crw).Cells(ci).Value   'total ordered qty
                                End If

                            End If
                        Next
                    Next
                End If
            End If
        Next

        ' The panel is shown at a fixed position only if at least one dg3 row was written.
        If dg3.Rows.Count > 0 Then
            pnlOrderEstimation.Left = 50
            pnlOrderEstimation.Top = 90
            pnlOrderEstimation.Visible = True
        Else
            MsgBox("Sorry! No record found!")
        End If


        alTripNo = Nothing
        alTripPartyNo = Nothing
        ltpPno = 0
        ltpPnm = Nothing
        orCounter = 0
        asTPH = Nothing
        asTPNM = Nothing
    End Function

    ''' <summary>
    ''' Lists each selected group as one order block without grouping by party. Every row with a
    ''' quantity above zero becomes a dg3 row, and the first of them carries the order number, the
    ''' header's first line, and the web order and shift values parsed from the column Name.
    ''' </summary>
    Private Function asMakeOrderPartyWise_Estimation() As ArrayList
        On Error Resume Next

        Dim alTripNo As New ArrayList
        Dim alTripPartyNo As New ArrayList
        Dim ltpPno As Integer = 0
        Dim ltpPnm As String = ""
        Dim alOrder As New ArrayList

        dg3.Rows.Clear()
        Dim orCounter As Integer = 0

        For ci As Integer = 3 To dg.Columns.Count - 1 Step 3
            If dg.Rows(0).Cells(ci).Value = False Then
                'SKIP
                Continue For
            End If

            ' The counter rises for every selected group, even one with no quantity above zero, so
            ' order numbers can skip: selected groups at 3, 6 and 9 with no quantity in 6 give
            ' orders 1 and 3.
            orCounter = orCounter + 1

            ' The column Name is split on "|PMS|". Part 1 is shown as the web order number and
            ' part 3 as the shift, where 0 reads MORNING and any other value reads EVENING.
            Dim asTPH() As String = Split(dg.Columns.Item(ci).Name, "|PMS|")
            Dim asTPNM() As String = Split(dg.Columns.Item(ci).HeaderText, vbCrLf)

            Dim iCnt As Integer = 0
            For crw As Integer = 1 To dg.Rows.Count - 2
                If Val(dg.Rows(crw).Cells(ci).Value) > 0 Then
                    dg3.Rows.Add()
                    If iCnt = 0 Then
                        dg3.Rows(dg3.RowCount - 1).Cells(0).Value = orCounter.ToString
                        dg3.Rows(dg3.RowCount - 1).Cells(1).Value = asTPNM(0)
                        dg3.Rows(dg3.RowCount - 1).Cells(2).Value = asTPH(1)
                        dg3.Rows(dg3.RowCount - 1).Cells(3).Value = IIf(Val(asTPH(3)) = 0, "MORNING", "EVENING")
                    End If
                    iCnt = iCnt + 1
                    dg3.Rows(dg3.RowCount - 1).Cells(4).Value = dg.Rows(crw).Cells(0).Value
                    dg3.Rows(dg3.RowCount - 1).Cells(5).Value = dg.Rows(crw).Cells(ci).Value
                End If
            Next
        Next
        ' These renamed headers stay in place for later fills of dg3, including the factory-wise
        ' one.
        dg3.Columns(2).HeaderText = "WEB ORDER NO"
        dg3.Columns(3).HeaderText = "SHIFT"
        dg3.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells


        If dg3.Rows.Count > 0 Then
            pnlOrderEstimation.Left = 50
            pnlOrderEstimation.Top = 90
            pnlOrderEstimation.Visible = True
        Else
            MsgBox("Sorry! No record found!")
        End If


        alTripNo = Nothing
        alTripPartyNo = Nothing
        ltpPno = 0
        ltpPnm = Nothing
        alOrder = Nothing

        orCounter = Nothing
    End Function

    Private Sub btnUpdateWebOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateWebOrder.Click
        On Error Resume Next

        Me.asMakeOrderFactoryWise_Estimation()
    End Sub

    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next

        pnlOrderEstimation.Visible = False
    End Sub

    ''' <summary>
    ''' Checks that every row with a quantity above zero in each selected group has non-blank party
    ''' and vehicle cells. Each blank cell is painted red and counted, so one row with both blank
    ''' adds 2. Returns True when nothing is blank, and a tp other than 0 hides only the success
    ''' message.
    ''' </summary>
    Private Function asMakeOrderFactoryWise_Validation(Optional ByVal tp As Integer = 0) As Boolean
        On Error Resume Next

        Dim alTripNo As New ArrayList
        Dim alTripPartyNo As New ArrayList
        Dim ltpPno As Integer = 0
        Dim ltpPnm As String = ""
        Dim alOrder As New ArrayList

        dg3.Rows.Clear()
        Dim orCounter As Integer = 0
        Dim valCnt As Integer = 0
        Dim asCellSel As String = ""

        For ci As Integer = 3 To dg.Columns.Count - 1 Step 3
            Dim chkFvStatus As Integer = dg.Rows(0).Cells(ci).Value

            If chkFvStatus = 0 Then
                'DESELECTED
                Continue For
            End If


            If dg.Columns(ci).HeaderText = "FACTORY" Or dg.Columns(ci).HeaderText = "VEHICLE" Then 'skip

            Else

                Dim Pi As Integer = 0
                For Pi = 1 To dg.RowCount - 2
                    Dim val_CQty As Double = 0
                    Dim val_VPNo As String = ""
                    Dim val_VPNm As String = ""

                    val_CQty = Val(dg.Rows(Pi).Cells(ci).Value)
                    val_VPNo = dg.Rows(Pi).Cells(ci + 1).Value.ToString.Trim
                    val_VPNm = dg.Rows(Pi).Cells(ci + 2).Value.ToString.Trim

                    If val_CQty > 0 Then

                        If val_VPNo = "" Or val_VPNm = "" Then
                            If val_VPNo = "" Then
                                valCnt = valCnt + 1
                                ' Red is set here but not reset anywhere in this method, so
                                ' corrected cells stay red until dg is repainted or rebuilt.
                                dg.Rows(Pi).Cells(ci + 1).Style.BackColor = Color.Red
                                If asCellSel = "" Then
                                    ' Only the first blank cell found is remembered, as
                                    ' "row,column,mode", where F marks the party cell (ci+1) and V
                                    ' the vehicle cell (ci+2).
                                    asCellSel = Pi.ToString & "," & (ci + 1).ToString & ",F"
                                End If
                            End If
                            If val_VPNm = "" Then
                                valCnt = valCnt + 1
                                dg.Rows(Pi).Cells(ci + 2).Style.BackColor = Color.Red
                                If asCellSel = "" Then
                                    asCellSel = Pi.ToString & "," & (ci + 2).ToString & ",V"
                                End If
                            End If
                        End If

                    End If

                Next
            End If
        Next
        Dim valInf As Boolean = True
        If valCnt > 0 Then
            MsgBox("There " & IIf(valCnt = 1, "is", "are") & " " & valCnt.ToString & " validation found! Please check RED COLORED cells." & vbCrLf & _
                   "Conversion into Order can not be proceed without valid value.", MsgBoxStyle.Critical, "Validation")
            If asCellSel <> "" Then
                Dim ary() As String = Split(asCellSel, ",")
                Dim selColVal As Integer = 0
                Dim selRowVal As Integer = 0
                Dim selMode As String = ""
                selColVal = Val(ary(1))
                selRowVal = Val(ary(0))
                selMode = ary(2)
                ' Subtracting 2 for V and 1 for F both land on the group's quantity column ci, so
                ' the selection goes to the ordered quantity rather than to the red cell itself.
                If selMode = "V" Then
                    dg.CurrentCell = dg.Rows(selRowVal).Cells(selColVal - 2)
                Else
                    dg.CurrentCell = dg.Rows(selRowVal).Cells(selColVal - 1)
                End If

                ' Scrolls dg so that the selected cell is the first one shown.
                dg.FirstDisplayedCell = dg.CurrentCell
            End If
            valInf = False
        Else
            If tp = 0 Then
                MsgBox("Validation complete." & vbCrLf & "Data/value found correct and can be exported to ORDER.", MsgBoxStyle.Information, "Validation")
            End If
        End If
        Return valInf
    End Function


    Private Sub btnValidate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnValidate.Click
        On Error Resume Next
        Dim txtOrg As String = btnValidate.Text
        btnValidate.Text = "Wait....."
        ' DoEvents lets the button repaint with the wait text before validation runs on the UI
        ' thread.
        Application.DoEvents()
        ' Validation runs only in factory/vehicle mode; otherwise the click just changes the
        ' button text and restores it.
        If cbCheckFactoryVahicle.Checked = True Then

            asMakeOrderFactoryWise_Validation()

        End If
        btnValidate.Text = txtOrg
    End Sub

    Private Sub dtPick_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPick.ValueChanged
        On Error Resume Next
        ' Clearing both rows and columns removes the grouped layout, so estimates and validation
        ' find nothing until dg is rebuilt for the new date.
        dg.Rows.Clear()
        dg.Columns.Clear()
    End Sub

    'check  for selected date in db

    Private Function jk_CheckForDate(ByVal ForDate As Date, ByVal rtablename As String, ByVal rcon As OleDb.OleDbConnection, Optional ByRef Getsno As Long = 0) As Boolean
        '
        'for checking this row have already an entry in database or not
        '
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strsql As String

        ' Returns True and sets Getsno from the first matching row's sno when the table has a row
        ' whose fordate equals the date part of ForDate. The time is dropped, so 10:30 and 18:00
        ' on the same day match alike.
        jk_CheckForDate = False
        Try
            ' The connection is opened here when it is closed or broken, using asConStr if it has
            ' no connection string, and it is left open for the caller.
            If rcon.State = ConnectionState.Closed Or rcon.State = ConnectionState.Broken Then
                If rcon.ConnectionString = "" Then
                    rcon.ConnectionString = asConStr
                    rcon.Open()
                Else
                    rcon.Open()
                End If
            End If

            cmd = New OleDbCommand
            cmd.Connection = rcon


            ' OleDb binds ? placeholders by position, so the parameter name added below is not
            ' matched against the SQL text.
            strsql = "select * from " & rtablename & " where fordate = ?"

            cmd.CommandText = strsql
            cmd.CommandType = CommandType.Text
            cmd.Parameters.Add("@fordate", OleDbType.Date).Value = ForDate.Date

            dr = cmd.ExecuteReader
            ' Only the first row is read, so when several rows share the date Getsno holds
            ' whichever sno the provider returns first.
            If dr.HasRows Then
                dr.Read()
                Getsno = Val(dr("sno"))
                jk_CheckForDate = True
            End If
            dr.Close()
            cmd.Dispose()
        Catch ex As Exception
            ' Any failure, including a failed open, is passed on to the caller, so it is not
            ' taken as "no entry for this date".
            jk_CheckForDate = False
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Runs the same date lookup as jk_CheckForDate, with the same connection opening, sno output
    ''' and rethrow on failure.
    ''' </summary>
    Private Function jk_CheckForDate_PartyWise(ByVal ForDate As Date, ByVal rtablename As String, ByVal rcon As OleDb.OleDbConnection, Optional ByRef Getsno As Long = 0) As Boolean
        '
        'for checking this row have already an entry in database or not
        '
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strsql As String

        jk_CheckForDate_PartyWise = False
        Try
            If rcon.State = ConnectionState.Closed Or rcon.State = ConnectionState.Broken Then
                If rcon.ConnectionString = "" Then
                    rcon.ConnectionString = asConStr
                    rcon.Open()
                Else
                    rcon.Open()
                End If
            End If

            cmd = New OleDbCommand
            cmd.Connection = rcon


            strsql = "select * from " & rtablename & " where fordate = ?"

            cmd.CommandText = strsql
            cmd.CommandType = CommandType.Text
            cmd.Parameters.Add("@fordate", OleDbType.Date).Value = ForDate.Date

            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                Getsno = Val(dr("sno"))
                jk_CheckForDate_PartyWise = True
            End If
            dr.Close()
            cmd.Dispose()
        Catch ex As Exception
            jk_CheckForDate_PartyWise = False
            ' The rethrow after setting False means a failed open or query reaches the caller as
            ' an exception rather than as a plain False.
            Throw
        End Try
    End Function
End Class
End Namespace

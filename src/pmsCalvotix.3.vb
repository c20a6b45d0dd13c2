' Runs an order-editing grid, dg, in which each product row holds groups of three columns from
' index 3 onward: a quantity, then FACTORY, then VEHICLE. Column 2 holds the row total and the
' last row holds the column totals. btnShow_Click builds either fresh data or the saved data for
' the picked date, using the party-wise layout when cbOrdType is checked. In that layout the cell
' and key handlers ignore row 0. Editing or leaving an order cell runs asSumTotal, double-clicking
' column 0 lists the row's groups in DG1, and entering a cell can show the web order number for
' its party and product.
Imports pmsCommonNet4v2
Imports pmsCommonNet4v2.pmsMethods
Imports pmsEssGbNet4.pmsCommonDataFunctions
Imports pmsEssGbNet4.pmsEssGbFunctions
Imports pmsEssGbNet4.pmsCommonConstants
Imports pmsEssGbNet4.pmsCommonVariables

Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlDetails As System.Windows.Forms.Panel
    Friend WithEvents lblQty As System.Windows.Forms.Label
    Friend WithEvents lblProductcode As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents DG1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnrefresh As System.Windows.Forms.Button

    ''' <summary>
    ''' Suited to a KeyPress handler: it accepts only digits and one decimal point and returns True
    ''' when the key may be typed. Any other character, control keys included, is marked handled so
    ''' it never reaches the box. The sender's Text is read late-bound.
    ''' </summary>
    Public Function pmsCheckDoubleValue(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) As Boolean
        On Error Resume Next
        Dim text As String
        Dim substr As Integer

        text = "0123456789."
        If (text.Contains(e.KeyChar) = False) Then
            e.Handled = True '---------this will not allow the user to type here
            Return False
        End If

        ' InStr is 1-based and gives 0 when there is no dot. For the text "12.5" it returns 3, so
        ' a second "." is refused.
        substr = InStr(CStr(sender.Text), ".")
        If (substr > 0) And (e.KeyChar = ".") Then
            e.Handled = True '---------this will not allow the user to type here
            Return False
        End If

        Return True

        text = Nothing
    End Function

    ''' <summary>
    ''' When Enter is pressed in the editing control, the typed text is committed to the current
    ''' cell, the cell is marked Wheat, and the totals are recounted before focus goes back to the
    ''' grid.
    ''' </summary>
    Private Sub txtBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        On Error Resume Next
        If (e.KeyCode = Keys.Return) Or (e.KeyCode = Keys.Enter) Then
            ' The editor text is copied into the cell first, so asSumTotal reads the typed value
            ' rather than the old one.
            dg.CurrentCell.Value = dg.EditingControl.Text
            dg.EditingControl.Visible = False
            Dim cell As DataGridViewCell = dg.CurrentCell
            dg.CurrentCell.Style.BackColor = Color.Wheat
            dg.CurrentCell = cell

            asSumTotal()

            dg.Focus()
            cell = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Makes three sums: the current row's group quantities, written to its column 2; the current
    ''' column over the data rows, written to the last row; and column 2 over the same rows, written
    ''' to the last row's column 2. DBNull counts as 0, and Val turns text into its leading number,
    ''' so "12abc" counts as 12.
    ''' </summary>
    Private Sub asSumTotal()
        On Error Resume Next
        Dim SumPartyWiseCount As Double = 0
        Dim SumProductWithWiseCount As Double = 0
        Dim SumGrandTotalCount As Double = 0
        Dim ColCounter As Integer
        Dim ColIndex As Integer
        ' Steps through the first column of each group. With 9 columns this visits 3 and 6.
        For ColCounter = 3 To dg.Columns.Count - 1 Step 3
            Dim Ht As String = ""


            Ht = dg.Columns(ColCounter).HeaderText
            If (Ht <> "FACTORY") Or (Ht <> "VEHICLE") Then
                SumPartyWiseCount = SumPartyWiseCount + Val(IIf(IsDBNull(dg.CurrentRow.Cells(ColCounter).Value) = True, 0, dg.CurrentRow.Cells(ColCounter).Value))
            End If

        Next
        ColIndex = 0
        ColIndex = dg.CurrentCell.ColumnIndex
        Dim StartCounter As Integer = 0
        ' In the party-wise layout, row 0 is left out of the column and grand totals, matching the
        ' handlers that skip row 0 in that mode.
        If cbOrdType.Checked = True Then
            StartCounter = 1
        Else
            StartCounter = 0
        End If
        ' The upper bound Count-3 leaves out the last two rows: the totals row and the row used
        ' for factory and vehicle picks in dg_KeyDown. With 10 rows in party-wise mode, rows 1 to
        ' 7 are summed.
        For RowCounter = StartCounter To dg.Rows.Count - 3
            SumProductWithWiseCount = SumProductWithWiseCount + Val(IIf(IsDBNull(dg.Rows(RowCounter).Cells(ColIndex).Value) = True, 0, dg.Rows(RowCounter).Cells(ColIndex).Value))
        Next
        dg.CurrentRow.Cells(2).Value = SumPartyWiseCount
        dg.Rows(dg.RowCount - 1).Cells(ColIndex).Value = SumProductWithWiseCount
        ' Runs after column 2 of the current row was updated, so the grand total includes the new
        ' row total.
        For GrandCounter = StartCounter To dg.Rows.Count - 3
            SumGrandTotalCount = SumGrandTotalCount + Val(IIf(IsDBNull(dg.Rows(GrandCounter).Cells(2).Value) = True, 0, dg.Rows(GrandCounter).Cells(2).Value))
        Next
        dg.Rows(dg.RowCount - 1).Cells(2).Value = SumGrandTotalCount
        '********reset
        SumPartyWiseCount = 0
        SumProductWithWiseCount = 0
        SumGrandTotalCount = 0
        ColIndex = 0
        StartCounter = 0
    End Sub
    ''' <summary>
    ''' With cbMode unchecked, it looks for saved data for the date. If the user accepts, cbMode is
    ''' turned on and control jumps to the saved-record path. Otherwise it builds the fresh layout
    ''' for the chosen order type. With cbMode already checked, it goes straight to the saved path.
    ''' </summary>
    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
        On Error Resume Next



        lblMsg.Text = ""
        btnSave.Text = "&Save"
        If cbMode.Checked = False Then
            If jk_CheckForDate(dtPick.Value, "Webordersaved", asCon, 0) Then
                Dim msg As String = ""
                msg = "A Saved data found  For Date : " + Format(dtPick.Value, "dd/MM/yyyy") + "." + vbNewLine + "Do you want load Saved Data?"
                If MsgBox(msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Web Order Manipulation") = MsgBoxResult.Yes Then
                    cbMode.Checked = True

                    lblMsg.Text = "Showing Saved Data."
                    If cbMode.Checked = True Then
                        ' The refresh button is offered only for the product-wise layout.
                        If cbOrdType.Checked = False Then
                            btnrefresh.Visible = True
                        End If
                    Else
                        btnrefresh.Visible = False
                    End If
                    GoTo SHOWSaveRecord
                Else
                    lblMsg.Text = "Saved Record Found but showing Fresh Data."
                End If
            End If
            If cbOrdType.Checked = False Then

                asPrepairForm()
            Else

                asPrepairForm_PartyWebOrderWise()
                asAddCheckBox()
            End If
            asDisableSorting()
            ' Leaving here keeps the fresh build from falling into the saved-record code below.
            Exit Sub
        End If
SHOWSaveRecord:
        ' Make Order prices from the day's web orders, parties and party rates, which only the
        ' fresh load reads; the saved grid is then built in place of the fresh one.
        If cbOrdType.Checked Then asPrepairForm_PartyWebOrderWise()
        ' Rows and columns are emptied, so the saved loader builds the grid from nothing.
        dg.Rows.Clear()
        dg.Columns.Clear()

        If cbOrdType.Checked = False Then
            JK_showSaveOrdeManipulation(False)
        Else
            JK_showSaveOrdeManipulation_partyWise(False)
            asAddCheckBox()
        End If

        ' The status check runs only on the saved path.
        asCheckOrderInStatus()
        asDisableSorting()
    End Sub
    ''' <summary>
    ''' In the party-wise layout, row 0 is ignored.
    ''' </summary>
    Private Sub dg_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg.CellLeave
        On Error Resume Next
        If cbOrdType.Checked = True Then
            If e.RowIndex = 0 Then
                Exit Sub
            End If
        End If
        ' The order columns, from index 3, trigger a recount when the cell is left.
        If e.ColumnIndex > 2 Then
            asSumTotal()
        End If
        ' Restores the regular 8.25 font that dg_CellEnter replaced with a bold 9.25 one.
        Dim fi As Font
        fi = New Font("Calibri", 8.25, FontStyle.Regular)
        dg.CurrentRow.DefaultCellStyle.Font = fi
        fi = Nothing
    End Sub

    ''' <summary>
    ''' Double-clicking column 0 fills the labels with the row's name, code and total. It then adds
    ''' one DG1 row per group: the group's header text and its three cell values, with DBNull shown
    ''' as empty. With 9 columns, DG1 gets two rows, from columns 3-5 and 6-8.
    ''' </summary>
    Private Sub dg_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg.CellDoubleClick
        On Error Resume Next
        If cbOrdType.Checked = True Then
            If e.RowIndex = 0 Then
                Exit Sub
            End If
        End If
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        If e.ColumnIndex = 0 Then
            lblProductName.Text = dg.CurrentCell.Value
            lblProductcode.Text = dg.CurrentRow.Cells(1).Value
            lblQty.Text = dg.CurrentRow.Cells(2).Value


            Dim Goon As Integer = 0

            DG1.Rows.Clear()

            For ColCounter As Integer = 3 To dg.Columns.Count - 1 Step 3

                If Goon = 0 Then
                    Goon = 1

                End If
                DG1.Rows.Add()
                Dim currRow As Integer = DG1.Rows.Count - 1
                DG1.Rows(currRow).Cells(0).Value = dg.Columns(ColCounter).HeaderText
                DG1.Rows(currRow).Cells(1).Value = IIf(IsDBNull(dg.CurrentRow.Cells(ColCounter).Value) = True, "", dg.CurrentRow.Cells(ColCounter).Value)
                DG1.Rows(currRow).Cells(2).Value = IIf(IsDBNull(dg.CurrentRow.Cells(ColCounter + 1).Value) = True, "", dg.CurrentRow.Cells(ColCounter + 1).Value)
                DG1.Rows(currRow).Cells(3).Value = IIf(IsDBNull(dg.CurrentRow.Cells(ColCounter + 2).Value) = True, "", dg.CurrentRow.Cells(ColCounter + 2).Value)

            Next

            ' Goon becomes 1 only when the loop ran, so the panel opens at (50, 90) only when at
            ' least one group exists.
            If Goon = 1 Then
                pnlDetails.Left = 50
                pnlDetails.Top = 90
                pnlDetails.Visible = True
            End If
        End If
    End Sub

    Private Sub Label8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        pnlDetails.Visible = False
    End Sub

    ''' <summary>
    ''' Closes asCon unless it is already closed, then closes the form.
    ''' </summary>
    Private Sub btnReject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReject.Click
        On Error Resume Next
        If Not asCon Is Nothing Then
            If asCon.State = ConnectionState.Closed Then
            Else
                asCon.Close()
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Bolds the entered row and, when product information is switched on, looks up the web order
    ''' for the cell.
    ''' </summary>
    Private Sub dg_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg.CellEnter
        On Error Resume Next
        If cbOrdType.Checked = True Then
            If e.RowIndex = 0 Then
                Exit Sub
            End If
        End If
        Dim fi As Font
        fi = New Font("Calibri", 9.25, FontStyle.Bold)

        dg.CurrentRow.DefaultCellStyle.Font = fi
        If cbShowProductInformation.Checked = True Then
            asLoadRateInfor()
        End If
        fi = Nothing
    End Sub
    ''' <summary>
    ''' Has no error handler of its own, so an error here passes to dg_CellEnter's On Error Resume
    ''' Next, which resumes at its next statement. A VEHICLE column maps back two columns and a
    ''' FACTORY column back one, to the group's first column. For example, VEHICLE at column 5 gives
    ''' column 3. That column's Name gives the party code, and Cells(1) gives the product code.
    ''' </summary>
    Private Sub asLoadRateInfor()
        Dim Col As Integer

        Dim Party As Integer = 0
        Dim Product As Integer = 0
        Dim ordnum As String = ""
        If dg.CurrentCell.ColumnIndex >= 2 Then
            If dg.Columns(dg.CurrentCell.ColumnIndex).HeaderText = "VEHICLE" Then
                Col = dg.CurrentCell.ColumnIndex - 2
            ElseIf dg.Columns(dg.CurrentCell.ColumnIndex).HeaderText = "FACTORY" Then
                Col = dg.CurrentCell.ColumnIndex - 1
            Else
                Col = dg.CurrentCell.ColumnIndex
            End If
            Party = Val(dg.Columns(Col).Name)
            Product = Val(dg.CurrentRow.Cells(1).Value)
            ordnum = asGetOderNoAccordingToParty(Party, Product, dtWBOrderDetail)
            If ordnum <> "" Then
                lblMsgDetails.Text = "Web Order No: " + ordnum


                Dim pt As New Point

                pt.X = dg.RowHeadersWidth + 3
                ' Places the panel 20 pixels above the bottom of its parent, inset by the
                ' row-header width on each side.
                pt.Y = Panel9.Parent.Height - (Panel9.Height + 20)
                Panel9.Location = pt
                Panel9.Width = Panel9.Parent.Width - (dg.RowHeadersWidth * 2)
                Panel9.Visible = True
                ' Stopping before starting restarts the countdown, so each new lookup gets the
                ' full 15 seconds.
                Timer1.Stop()
                Timer1.Interval = 15000
                Timer1.Start()
            Else
                lblMsgDetails.Text = ""
                Timer1.Stop()
                lblMsgDetails.Text = ""
                Panel9.Visible = False
            End If
        Else
            ' For columns 0 and 1 there is no party, so the message panel is hidden.
            lblMsgDetails.Text = ""
            Timer1.Stop()
            lblMsgDetails.Text = ""
            Panel9.Visible = False
        End If

        Col = 0

        Party = 0
        Product = 0
        ordnum = Nothing
    End Sub
    ''' <summary>
    ''' Writes factory and vehicle into cells c and c+1 of row r, keeping names in Value and numeric
    ''' codes in Tag. The factory comes from dtFP by product and is named from dtF. The vehicle
    ''' comes from dtFV by factory.
    ''' </summary>
    Private Sub asGetFacotryAccordingToProduct(ByVal ProductCode As Long, ByVal PartyCode As Long, ByVal c As Integer, ByVal r As Integer)
        On Error Resume Next
        Dim dv As New DataView
        Dim vno As Integer = 0
        Dim fno As Integer = 0
        Dim vehiclename As String = ""
        Dim fname As String = ""

        dv.RowFilter = ""
        ' Each RowFilter is set on the table's shared DefaultView, which is why a filter is
        ' cleared before dv moves to another table.
        dv = dtFP.DefaultView
        dv.RowFilter = "pno1=" & ProductCode.ToString
        If dv.Count > 0 Then
            fno = dv.Item(0)("SNO")
        End If
        If fno > 0 Then
            dv.RowFilter = ""
            dv = New DataView
            dv = dtF.DefaultView
            dv.RowFilter = "sno=" & fno
            If dv.Count > 0 Then
                If Not IsDBNull(dv.Item(0)("sname")) Then
                    fname = dv.Item(0)("sname")
                Else
                    fname = ""
                End If

                dg.Rows(r).Cells(c).Value = fname
                dg.Rows(r).Cells(c).Tag = fno
            End If
        End If
        If fno > 0 Then
            dv.RowFilter = ""

            dv = New DataView
            dv = dtFV.DefaultView
            dv.RowFilter = "sno=" & fno
            If dv.Count > 0 Then
                vno = dv.Item(0)("Vehicleno")
                If Not IsDBNull(dv.Item(0)("Vehiclename")) Then
                    vehiclename = dv.Item(0)("Vehiclename")
                Else
                    vehiclename = ""
                End If

                dg.Rows(r).Cells(c + 1).Value = vehiclename
                dg.Rows(r).Cells(c + 1).Tag = vno
            End If
        End If

        ' Falls back to the party's vehicle from dtVParty and dtV when the factory gave no vehicle
        ' number: no product-factory match, no factory-vehicle row, or a Vehicleno of 0.
        If vno = 0 Then

            dv.RowFilter = ""
            dv = New DataView
            dv = dtVParty.DefaultView
            dv.RowFilter = "pcode=" & PartyCode.ToString
            If dv.Count > 0 Then
                vno = dv.Item(0)("sno")
                If vno > 0 Then

                    dv.RowFilter = ""
                    dv = New DataView
                    dv = dtV.DefaultView
                    dv.RowFilter = "sno=" & vno
                    If dv.Count > 0 Then
                        If Not IsDBNull(dv.Item(0)("vehiclename")) Then
                            dg.Rows(r).Cells(c + 1).Value = dv.Item(0)("vehiclename")
                        Else
                            dg.Rows(r).Cells(c + 1).Value = ""
                        End If

                        dg.Rows(r).Cells(c + 1).Tag = dv.Item(0)("sno")
                    End If

                End If
            End If
        End If
        dv = Nothing
        vno = 0
        fno = 0
        vehiclename = Nothing
        fname = Nothing
    End Sub

    ''' <summary>
    ''' The Apps key opens the vehicle or factory context menu at MouseX, MouseY, after loading the
    ''' list for it. It acts only on order columns of the second-to-last row, and it first selects
    ''' that cell so the menu applies to it.
    ''' </summary>
    Private Sub dg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dg.KeyDown
        On Error Resume Next
        If cbOrdType.Checked = True Then
            If dg.CurrentCell.RowIndex = 0 Then
                Exit Sub
            End If
        End If
        If e.KeyCode = Keys.Apps Then
            Dim tcCol As Integer
            Dim trCol As Integer

            tcCol = dg.CurrentCell.ColumnIndex

            trCol = dg.CurrentCell.RowIndex
            If (tcCol > 2) And (trCol = dg.Rows.Count - 2) Then
                dg.ClearSelection()
                dg.CurrentCell = dg(tcCol, trCol)
                dg(tcCol, trCol).Selected = True
                If dg.Columns(tcCol).HeaderText = "VEHICLE" Then

                    asGetVehicleList()
                    cmsVehicle.Show(dg, New Point(MouseX, MouseY))
                ElseIf dg.Columns(tcCol).HeaderText = "FACTORY" Then
                    asGetFatoryList()
                    cmsFactory.Show(dg, New Point(MouseX, MouseY))
                End If
            End If

        End If
    End Sub

End Class
End Namespace

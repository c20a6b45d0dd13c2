' Builds an installment schedule in the grid Dg from the loan amount, interest figure, installment
' count, first due date and entered installment amount on the form. Each procedure clears the
' grid, then adds one row per installment. A row holds the installment number, the date, the
' amount, an interest part, a principal part and the remaining balance, in columns 0 to 5. Most
' procedures then total the columns and shift any shortfall or excess into the last row. Each ends
' by writing the interest total, amount total and row count into lblInterest, lblEMIAmount and
' lblNOItem. The procedures share no state except these controls, so any one of them can be called
' alone.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Web
Imports pmsEssGbNet4v2.digi

Namespace pmsCommonNet4
Partial Public Class asMakeEMI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read through Val by every procedure, so blank or non-numeric text counts as 0, and a count
    ''' of 0 adds no rows.
    ''' </summary>
    Public WithEvents TxtEmiNo As System.Windows.Forms.TextBox
    Public WithEvents TxtEmiAmtGen As System.Windows.Forms.TextBox
    Public WithEvents txtInterest As System.Windows.Forms.TextBox
    Public WithEvents TxtLoanAmt As System.Windows.Forms.TextBox
    Public WithEvents DtpEmiDate As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' Written by column index only, and the procedures expect at least six columns. DataSource is
    ''' cleared before Rows.Clear so rows can be added directly.
    ''' </summary>
    Public WithEvents Dg As System.Windows.Forms.DataGridView
    Public WithEvents lblNOItem As System.Windows.Forms.Label

#Region "Declaration"
#End Region
#Region "Function"

    ''' <summary>
    ''' Builds a declining-balance schedule: the first row's interest is a flat share of the total
    ''' interest, and each later row's interest comes from the previous balance at a twelfth of the
    ''' annual rate. The last row's amount is then forced to meet the expected loan-plus-interest
    ''' total.
    ''' </summary>
    Private Sub rkAddEmiAmtGenerate_back()
        ' Any failing statement is skipped and the next one runs, so with zero rows the later
        ' writes to row Dg.RowCount - 1 are silently dropped.
        On Error Resume Next
        Dim RowIndex As Integer = 0
        Dg.DataSource = Nothing
        Dg.Rows.Clear()
        Dim tQty As Integer
        tQty = Val(TxtEmiNo.Text)
        Dim tOpen = 0.0
        Dim tmpOpen = 0.0
        Dim tRate = 0.0
        If cmbCalculationOn.SelectedIndex = 0 Then tRate = Val(txtInterest.Text)
        ' The monthly rate keeps at most six decimals. When cmbCalculationOn is not at index 0 the
        ' rate stays 0, so every row after the first gets zero interest.
        tmpOpen = Format(tRate / 12, "#######0.00####")
        tOpen = Val(TxtLoanAmt.Text) * Val(tmpOpen) / 100

        Dim tTotal = 0.0
        tTotal = Val(TxtLoanAmt.Text) * Val(txtInterest.Text) / 100 + Val(TxtLoanAmt.Text)

        ' Replaces the monthly-rate value from two lines up with loan × rate / 100 / count. For
        ' example, 10000 at 12 over 12 installments gives 100.
        tOpen = Format(Val(TxtLoanAmt.Text) * Val(txtInterest.Text) / 100 / Val(TxtEmiNo.Text), "#######0.00####")

        Dim tOpenValue = 0.0
        ' First row principal is the entered amount less that interest, and the first balance is
        ' the loan less that principal. With an amount of 900 this gives 800 and 9200.
        tOpenValue = Format(Val(TxtEmiAmtGen.Text) - tOpen, "#######0")

        Dim tBalValue = 0.0
        tBalValue = Format(Val(TxtLoanAmt.Text) - tOpenValue, "#######0")

        Dim tDate As Date
        tDate = DtpEmiDate.Value.Date

        Dim tClose = 0.0
        Dim tNewOpen = 0.0
        Dim tInterestValue = 0.0
        Dim tAmt = 0.0
        Dim tProductionQty = 0.0
        Dim tEMIAmount = 0.0
        Dim tValue = 0.0

        For N As Integer = 1 To tQty
            Dg.Rows.Add()
            RowIndex = Dg.RowCount - 1

            Dg.Item(0, RowIndex).Value = N
            ' Any frequency other than daily steps by months. AddMonths clamps to the month's last
            ' day, and the clamped date is carried on, so a schedule starting on 31 January stays
            ' on the 28th or 29th after February.
            If rbDaily.Checked = True Then
                Dg.Item(1, RowIndex).Value = Format(tDate, "dd/MM/yyyy")
                tDate = tDate.AddDays(1)
            Else
                Dg.Item(1, RowIndex).Value = Format(tDate, "dd/MM/yyyy")
                tDate = tDate.AddMonths(1)
            End If
            If N = tQty Then
            End If
            Dg.Item(2, RowIndex).Value = Format(Val(TxtEmiAmtGen.Text), "#######0")

            ' These three variables are set to 0 at the end of every pass. From the second row on,
            ' each one takes the figure computed for it at the end of the previous pass. If the
            ' first row's figure is itself 0, the fallback yields 0 as well.
            If tOpen = 0 Then
                tOpen = Format(tProductionQty, "#######0")
            Else
                tOpen = Format(tOpen, "#######0")
            End If
            Dg.Item(3, RowIndex).Value = tOpen.ToString

            tInterestValue = tInterestValue + tOpen

            If tOpenValue = 0 Then
                tOpenValue = Format(tClose, "#######0")
            Else
                tOpenValue = Format(tOpenValue, "#######0")
            End If

            Dg.Item(4, RowIndex).Value = Format(Val(tOpenValue), "#######0")

            tAmt = tAmt + Val(tOpenValue)

            If tBalValue = 0 Then
                tBalValue = Format(tNewOpen, "#######0")
            Else
                tBalValue = Format(tBalValue, "#######0")
            End If

            ' The last row shows a balance of 0 whatever the running balance is.
            If N = tQty Then
                Dg.Item(5, RowIndex).Value = "0"
            Else
                Dg.Item(5, RowIndex).Value = Format(Val(tBalValue), "#######0")
            End If

            tEMIAmount = tEMIAmount + Val(TxtEmiAmtGen.Text)
            tNewOpen = Format(Val(tBalValue), "#######0")

            ' Next row's interest is the balance times the monthly rate, and its principal is this
            ' row's amount less that interest. In the example, 9200 × 1 / 100 = 92 interest, 900 -
            ' 92 = 808 principal and 9200 - 808 = 8392 balance.
            tProductionQty = Format(Val(tNewOpen * Val(tmpOpen) / 100), "#######0")
            tClose = Format(Val(Dg.Item(2, RowIndex).Value) - tProductionQty, "#######0")

            tNewOpen = Format(tNewOpen - tClose, "#######0")

            tOpen = 0
            tOpenValue = 0
            tBalValue = 0
        Next

        ' The expected total is loan plus a percentage of it when index 0 is chosen. Otherwise the
        ' interest box is treated as a flat amount added to the loan.
        If cmbCalculationOn.SelectedIndex = 0 Then
            tValue = Val(TxtLoanAmt.Text) + Val(TxtLoanAmt.Text) * Val(txtInterest.Text) / 100
        Else
            tValue = Val(TxtLoanAmt.Text) + Val(txtInterest.Text)
        End If
        Dim tOpenEmiAmount As Double = 0
        Dim tOpenInterest As Double = 0
        Dim tOpenBalance As Double = 0


        For int1 As Integer = 0 To Dg.RowCount - 1
            tOpenEmiAmount = tOpenEmiAmount + Val(Dg.Item(2, int1).Value)
            tOpenInterest = tOpenInterest + Val(Dg.Item(3, int1).Value)
            tOpenBalance = tOpenBalance + Val(Dg.Item(4, int1).Value)
        Next

        ' The gap between the summed amounts and the expected total goes into the last row's
        ' amount and interest. For example, 12 rows of 900 sum to 10800 against 11200, so the last
        ' row rises to 1300 and its interest rises by 400.
        If tOpenEmiAmount < tValue Then
            ' Assigning a Double to Int32 rounds to a whole number, so any fractional part of the
            ' gap is dropped from the adjustment.
            Dim tDiffAmt As Int32 = tValue - tOpenEmiAmount
            Dg.Item(2, Dg.RowCount - 1).Value = Val(Dg.Item(2, Dg.RowCount - 1).Value) + tDiffAmt
            Dg.Item(3, Dg.RowCount - 1).Value = Val(Dg.Item(3, Dg.RowCount - 1).Value) + tDiffAmt
        ElseIf tOpenEmiAmount > tValue Then
            Dim tDiffAmt As Int32 = tOpenEmiAmount - tValue
            Dg.Item(2, Dg.RowCount - 1).Value = Val(Dg.Item(2, Dg.RowCount - 1).Value) - tDiffAmt
            Dg.Item(3, Dg.RowCount - 1).Value = Val(Dg.Item(3, Dg.RowCount - 1).Value) - tDiffAmt
        End If

        tOpenEmiAmount = 0
        tOpenInterest = 0
        tOpenBalance = 0

        For int1 As Integer = 0 To Dg.RowCount - 1
            tOpenEmiAmount = tOpenEmiAmount + Val(Dg.Item(2, int1).Value)
            tOpenInterest = tOpenInterest + Val(Dg.Item(3, int1).Value)
            tOpenBalance = tOpenBalance + Val(Dg.Item(4, int1).Value)
        Next

        lblInterest.Text = Format(tOpenInterest, "#######0.00")
        ' Shown from the entered amount times the row count, so it leaves out the last-row
        ' adjustment, unlike the interest label.
        lblEMIAmount.Text = Format(tEMIAmount, "#######0.00")

        ' The row count goes through a string and back to an integer, which leaves its value
        ' unchanged.
        RowIndex = Dg.RowCount.ToString
        lblNOItem.Text = Val(RowIndex)

        RowIndex = 0
        tQty = 0
        tOpen = 0
        tmpOpen = 0
        tRate = 0
        tOpenValue = 0
        tBalValue = 0
        tDate = Nothing
        tClose = 0
        tNewOpen = 0
        tInterestValue = 0
        tAmt = 0
        tProductionQty = 0
        tEMIAmount = 0
        tValue = 0

        tOpenEmiAmount = 0
        tOpenInterest = 0
        tOpenBalance = 0

    End Sub


    ''' <summary>
    ''' Follows the same declining-balance rows, except the first row's interest already uses the
    ''' monthly rate. Its final step only aligns the interest column with the amount paid above the
    ''' loan.
    ''' </summary>
    Private Sub rkAddEmiAmtGenerate_G140220()
        On Error Resume Next
        Dim RowIndex As Integer = 0
        Dg.DataSource = Nothing
        Dg.Rows.Clear()
        Dim tQty As Integer
        tQty = Val(TxtEmiNo.Text)
        Dim tOpen = 0.0
        Dim tmpOpen = 0.0
        Dim tRate = 0.0
        If cmbCalculationOn.SelectedIndex = 0 Then tRate = Val(txtInterest.Text)
        tmpOpen = Format(tRate / 12, "#######0.00####")
        ' For 10000 at 12, the monthly rate is 1, so the first interest is 100. That is rounded to
        ' a whole number before the first principal (900 - 100 = 800) and the first balance (9200)
        ' are derived.
        tOpen = Val(TxtLoanAmt.Text) * Val(tmpOpen) / 100
        tOpen = Val(Format(tOpen, "#######0"))

        Dim tTotal = 0.0
        tTotal = Format(Val(TxtEmiAmtGen.Text) - tOpen, "#######0")

        Dim tOpenValue = 0.0
        tOpenValue = Format(Val(TxtLoanAmt.Text) - tTotal, "#######0")

        Dim tDate As Date
        tDate = DtpEmiDate.Value.Date

        Dim tClose = 0.0
        Dim tNewOpen = 0.0
        Dim tInterestValue = 0.0
        Dim tAmt = 0.0
        Dim tProductionQty = 0.0
        Dim tEMIAmount = 0.0
        Dim tValue = 0.0

        For N As Integer = 1 To tQty
            Dg.Rows.Add()
            RowIndex = Dg.RowCount - 1

            Dg.Item(0, RowIndex).Value = N
            If rbDaily.Checked = True Then
                Dg.Item(1, RowIndex).Value = Format(tDate, "dd/MM/yyyy")
                tDate = tDate.AddDays(1)
            Else
                Dg.Item(1, RowIndex).Value = Format(tDate, "dd/MM/yyyy")
                tDate = tDate.AddMonths(1)
            End If
            If N = tQty Then
            End If
            Dg.Item(2, RowIndex).Value = Format(Val(TxtEmiAmtGen.Text), "#######0")

            If tOpen = 0 Then
                tOpen = Format(tProductionQty, "#######0")
            Else
                tOpen = Format(tOpen, "#######0")
            End If
            Dg.Item(3, RowIndex).Value = tOpen.ToString

            tInterestValue = tInterestValue + tOpen

            ' Rows after the first take the principal and balance carried from the previous pass,
            ' as in the procedure above.
            If tTotal = 0 Then
                tTotal = Format(tClose, "#######0")
            Else
                tTotal = Format(tTotal, "#######0")
            End If

            Dg.Item(4, RowIndex).Value = Format(Val(tTotal), "#######0")

            tEMIAmount = tEMIAmount + Val(TxtEmiAmtGen.Text)


            If tOpenValue = 0 Then
                tOpenValue = Format(tNewOpen, "#######0")
            Else
                tOpenValue = Format(tOpenValue, "#######0")
            End If
 
            If N = tQty Then
                Dg.Item(5, RowIndex).Value = "0"
            Else
                Dg.Item(5, RowIndex).Value = Format(Val(tOpenValue), "#######0")
            End If

            tAmt = tAmt + Val(tTotal)
            tNewOpen = Format(Val(tOpenValue), "#######0")

            ' The interest for the next row comes from this row's balance, and the principal for
            ' the next row is this row's amount less that interest.
            tProductionQty = Format(Val(tNewOpen * Val(tmpOpen) / 100), "#######0")
            tClose = Format(Val(Dg.Item(2, RowIndex).Value) - tProductionQty, "#######0")

            tNewOpen = Format(tNewOpen - tClose, "#######0")

            tOpen = 0
            tTotal = 0
            tOpenValue = 0
        Next

        Dim tOpenEmiAmount As Double = 0
        Dim tOpenInterest As Double = 0
        Dim tOpenBalance As Double = 0
        For int1 As Integer = 0 To Dg.RowCount - 1
            tOpenEmiAmount = tOpenEmiAmount + Val(Dg.Item(2, int1).Value)
            tOpenInterest = tOpenInterest + Val(Dg.Item(3, int1).Value)
            tOpenBalance = tOpenBalance + Val(Dg.Item(4, int1).Value)
        Next

        Dim tDiffValue As Double = 0
        ' Runs only when total payments exceed the loan. The excess is treated as the true
        ' interest, and the last row's interest absorbs any difference. For example, an excess of
        ' 800 against 760 of summed interest adds 40.
        If tOpenEmiAmount > Val(TxtLoanAmt.Text) Then
            tDiffValue = tOpenEmiAmount - Val(TxtLoanAmt.Text)
            If Not tDiffValue = tOpenInterest Then
                If tDiffValue > tOpenInterest Then
                    Dg.Item(3, Dg.RowCount - 1).Value = Val(Dg.Item(3, Dg.RowCount - 1).Value) + (tDiffValue - tOpenInterest)
                ElseIf tDiffValue < tOpenInterest Then
                    Dg.Item(3, Dg.RowCount - 1).Value = Val(Dg.Item(3, Dg.RowCount - 1).Value) - (tOpenInterest - tDiffValue)
                    ' When interest is lowered, the principal of the last row rises by the same
                    ' amount, so that row's interest plus principal is unchanged. The raise branch
                    ' changes interest only.
                    Dg.Item(4, Dg.RowCount - 1).Value = Val(Dg.Item(4, Dg.RowCount - 1).Value) + (tOpenInterest - tDiffValue)
                End If
            End If
        End If

        tOpenEmiAmount = 0
        tOpenInterest = 0
        tOpenBalance = 0
        For int1 As Integer = 0 To Dg.RowCount - 1
            tOpenEmiAmount = tOpenEmiAmount + Val(Dg.Item(2, int1).Value)
            tOpenInterest = tOpenInterest + Val(Dg.Item(3, int1).Value)
            tOpenBalance = tOpenBalance + Val(Dg.Item(4, int1).Value)
        Next

        lblInterest.Text = Format(tOpenInterest, "#######0.00")
        ' tEMIAmount here is summed from the entered installment amount.
        lblEMIAmount.Text = Format(tEMIAmount, "#######0.00")

        RowIndex = Dg.RowCount.ToString
        lblNOItem.Text = Val(RowIndex)


        RowIndex = 0
        tQty = 0
        tOpen = 0
        tmpOpen = 0
        tRate = 0
        tTotal = 0
        tOpenValue = 0
        tDate = Nothing
        tClose = 0
        tNewOpen = 0
        tInterestValue = 0
        tAmt = 0
        tProductionQty = 0
        tEMIAmount = 0
        tValue = 0

        tOpenEmiAmount = 0
        tOpenInterest = 0
        tOpenBalance = 0

    End Sub

    ''' <summary>
    ''' Builds a flat schedule with no On Error handler. Total interest is the amount times the
    ''' count less the loan, and it is split evenly, so every row has the same interest and
    ''' principal.
    ''' </summary>
    Private Sub rkAddEmiAmtGenerate_current()
        Dim RowIndex As Integer = 0
        Dg.DataSource = Nothing
        Dg.Rows.Clear()
        Dim tQty As Integer
        tQty = Val(TxtEmiNo.Text)
        Dim tTotal = 0.0
        Dim tmpTotal = Val(TxtEmiAmtGen.Text)
        tTotal = tmpTotal * Val(TxtEmiNo.Text)
        Dim tOpen = 0.0
        tOpen = tTotal - Val(TxtLoanAmt.Text)
        Dim tTotalInterest = 0.0
        ' For example, 900 × 12 = 10800 less a 10000 loan leaves 800 of interest. Divided by 12
        ' that is 66.67, rounded to 67 per row, leaving 833 principal per row.
        tTotalInterest = Val(Format(tOpen / Val(TxtEmiNo.Text), "########0"))
        Dim tClose = 0.0

        tClose = tmpTotal - tTotalInterest

        Dim tIn = 0.0

        Dim tDate As Date
        tDate = DtpEmiDate.Value.Date
        Dim tOpenValue = 0.0
        Dim tOpenInterest = 0.0
        For N As Integer = 1 To tQty
            Dg.Rows.Add()
            RowIndex = Dg.RowCount - 1

            Dg.Item(0, RowIndex).Value = N
            Dg.Item(1, RowIndex).Value = Format(tDate, "dd/MM/yyyy")
            ' Any frequency other than monthly steps by days, the reverse default of the first two
            ' procedures.
            If rbMonthly.Checked = True Then
                tDate = tDate.AddMonths(1)
            Else
                tDate = tDate.AddDays(1)
            End If

            Dg.Item(3, RowIndex).Value = tTotalInterest.ToString
            tOpenInterest = tOpenInterest + tTotalInterest
            Dg.Item(4, RowIndex).Value = Format(tClose, "#######0")

            Dg.Item(2, RowIndex).Value = Format(tmpTotal, "#######0")

            ' The first row starts from the loan amount. Negative balances are shown as 0.
            If N = 1 Then
                Dg.Item(5, RowIndex).Value = Format(Val(TxtLoanAmt.Text) - tClose, "########0.00")
                tIn = Val(TxtLoanAmt.Text) - tClose
            Else
                ' The balance falls by the same principal each row. In the example it reaches
                ' 10000 - 12 × 833 = 4 at row 12, and no last-row override applies here.
                tIn = tIn - tClose
                Dg.Item(5, RowIndex).Value = Format(IIf(tIn < 0, 0, tIn), "########0.00")
            End If
        Next

        ' Shows the unrounded total interest (800 in the example), while the interest column sums
        ' to 12 × 67 = 804.
        lblInterest.Text = Format(tOpen, "#######0.00")
        lblEMIAmount.Text = Format(tTotal, "#######0.00")


        RowIndex = Dg.RowCount.ToString
        lblNOItem.Text = Val(RowIndex)

    End Sub


    ''' <summary>
    ''' Builds a schedule with constant interest and principal per row, where the interest is the
    ''' loan times the rate divided by the count. It then forces the last row to meet the expected
    ''' total, guarding against an empty grid.
    ''' </summary>
    Private Sub rkAddEmiAmtGenerate_current_080721()
        Dim RowIndex As Integer = 0
        Dg.DataSource = Nothing
        Dg.Rows.Clear()
        Dim tQty As Integer
        tQty = Val(TxtEmiNo.Text)
        Dim tTotal = 0.0
        Dim tmpOpen = 0.0
        Dim tRate = Val(txtInterest.Text)
        ' The rate is spread over the installment count rather than over twelve months. For
        ' example, 12 over 12 installments gives 1, so 10000 yields 100 interest per row, 800
        ' principal and a first balance of 9200.
        tmpOpen = Format(tRate / Val(TxtEmiNo.Text), "#######0.00####")
        tTotal = Val(TxtLoanAmt.Text) * Val(tmpOpen) / 100
        tTotal = Val(Format(tTotal, "#######0"))

        Dim tClose = 0.0
        tClose = Format(Val(TxtEmiAmtGen.Text) - tTotal, "#######0")

        Dim tIn = 0.0
        tIn = Format(Val(TxtLoanAmt.Text) - tClose, "#######0")

        Dim tDate As Date
        tDate = DtpEmiDate.Value.Date
        Dim tOpenValue = 0.0
        Dim tOpenInterest = 0.0
        Dim tInterestTotal = 0.0

        Dim tClose_venu = 0.0
        Dim tTotal_venu = 0.0

        For N As Integer = 1 To tQty
            Dg.Rows.Add()
            RowIndex = Dg.RowCount - 1

            Dg.Item(0, RowIndex).Value = N
            Dg.Item(1, RowIndex).Value = Format(tDate, "dd/MM/yyyy")
            If rbMonthly.Checked = True Then
                tDate = tDate.AddMonths(1)
            Else
                tDate = tDate.AddDays(1)
            End If

            Dg.Item(3, RowIndex).Value = tTotal.ToString
            tInterestTotal = tInterestTotal + tTotal
            ' The principal and balance are set to Nothing (0) at the end of each pass. From the
            ' second row on they come from the previous row, which keeps the principal constant.
            If tClose = 0 Then
                tClose = Format(tOpenValue, "#######0")
            Else
                tClose = Format(tClose, "#######0")
            End If
            Dg.Item(4, RowIndex).Value = Format(Val(tClose), "#######0")
            ' The amount column is rebuilt as interest plus principal, not copied from the entered
            ' amount.
            Dg.Item(2, RowIndex).Value = Format(tTotal + Val(tClose), "#######0")
            tTotal_venu = tTotal_venu + Val(TxtEmiAmtGen.Text)
            If tIn = 0 Then
                tIn = Format(tOpenInterest, "#######0")
            Else
                tIn = Format(tIn, "#######0")
            End If

            If N = tQty Then
                Dg.Item(5, RowIndex).Value = "0"
            Else
                ' A balance that runs below zero before the last row is shown as 0.00.
                If tIn >= 0 Then
                    Dg.Item(5, RowIndex).Value = Format(Val(tIn), "#######0")
                Else
                    Dg.Item(5, RowIndex).Value = "0.00"
                End If
            End If

            tOpenInterest = Format(Val(tIn), "#######0")
            tClose_venu = tTotal
            ' Recovers this row's principal from its amount, and the next line subtracts it from
            ' the balance. In the example this gives 9200 - 800 = 8400 for row 2.
            tOpenValue = Format(Val(Dg.Item(2, RowIndex).Value) - tTotal, "#######0")

            tOpenInterest = Format(tOpenInterest - tOpenValue, "#######0")
   

            tClose = Nothing
            tIn = Nothing
        Next

        Dim tOpenEmiAmount As Double = 0
        Dim tOpenInterest_this As Double = 0
        Dim tOpenBalance As Double = 0

        ' Declared Integer, so a fractional expected total is rounded on assignment.
        Dim tValue As Integer
        If cmbCalculationOn.SelectedIndex = 0 Then
            tValue = Val(TxtLoanAmt.Text) + Val(TxtLoanAmt.Text) * Val(txtInterest.Text) / 100
        Else
            tValue = Val(TxtLoanAmt.Text) + Val(txtInterest.Text)
        End If
        For int1 As Integer = 0 To Dg.RowCount - 1
            tOpenEmiAmount = tOpenEmiAmount + Val(Dg.Item(2, int1).Value)
            tOpenInterest_this = tOpenInterest_this + Val(Dg.Item(3, int1).Value)
            tOpenBalance = tOpenBalance + Val(Dg.Item(4, int1).Value)
        Next

        ' Moves the gap into the last row's amount and interest. In the example, 10800 against
        ' 11200 adds 400 to both.
        If Dg.RowCount > 0 AndAlso tOpenEmiAmount < tValue Then
            Dim tDiffAmt As Int32 = tValue - tOpenEmiAmount
            Dg.Item(2, Dg.RowCount - 1).Value = Val(Dg.Item(2, Dg.RowCount - 1).Value) + tDiffAmt
            Dg.Item(3, Dg.RowCount - 1).Value = Val(Dg.Item(3, Dg.RowCount - 1).Value) + tDiffAmt
        ElseIf Dg.RowCount > 0 AndAlso tOpenEmiAmount > tValue Then
            Dim tDiffAmt As Int32 = tOpenEmiAmount - tValue
            Dg.Item(2, Dg.RowCount - 1).Value = Val(Dg.Item(2, Dg.RowCount - 1).Value) - tDiffAmt
            Dg.Item(3, Dg.RowCount - 1).Value = Val(Dg.Item(3, Dg.RowCount - 1).Value) - tDiffAmt
        End If

        tOpenEmiAmount = 0
        tOpenInterest_this = 0
        tOpenBalance = 0

        For int1 As Integer = 0 To Dg.RowCount - 1
            tOpenEmiAmount = tOpenEmiAmount + Val(Dg.Item(2, int1).Value)
            tOpenInterest_this = tOpenInterest_this + Val(Dg.Item(3, int1).Value)
            tOpenBalance = tOpenBalance + Val(Dg.Item(4, int1).Value)
        Next

        lblInterest.Text = Format(tOpenInterest_this, "#######0.00")
        ' Both labels use the adjusted column sums, so they agree with the grid.
        lblEMIAmount.Text = Format(tOpenEmiAmount, "#######0.00")
        RowIndex = Dg.RowCount.ToString
        lblNOItem.Text = Val(RowIndex)


        RowIndex = 0
        tQty = 0
        tTotal = 0
        tmpOpen = 0
        tRate = 0
        tClose = 0
        tIn = 0
        tDate = Nothing
        tOpenValue = 0
        tOpenInterest = 0
        tInterestTotal = 0

        tClose_venu = 0
        tTotal_venu = 0

        tOpenEmiAmount = 0
        tOpenInterest_this = 0
        tOpenBalance = 0

    End Sub

#End Region

End Class
End Namespace

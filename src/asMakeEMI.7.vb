' Builds an instalment schedule in the grid Dg from the loan amount, total interest, instalment
' count, per-instalment amount and first due date, and saves or discards it from the form's
' buttons. btnGenEmi_Click chooses the builder by cmbCalculationOn and, for index 1, first writes
' the per-instalment amount into TxtEmiAmtGen, which rkAddEmiAmtGenerateManual reads back. Each
' builder fills grid columns 0 to 5 with row number, due date, instalment, interest share,
' remainder after interest and running balance. It then moves any rounding gap onto the last row
' and writes the recomputed totals to the labels. Accept and reject pass their outcome back
' through lblStatus and hide the form when lblCallingType is 1.
Imports System.Data.OleDb

Namespace pmsCommonNet4
Partial Public Class asMakeEMI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by btnGenEmi_Click to the day of month of the first due date for monthly instalments,
    ''' and blanked for daily ones.
    ''' </summary>
    Public WithEvents txtDay As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Gives every row the same interest share, which is total interest over the instalment count,
    ''' and the rest of TxtEmiAmtGen as its remainder. It then corrects the last row so the
    ''' instalment column meets a target set by cmbCalculationOn. The caller must fill TxtEmiAmtGen
    ''' first.
    ''' </summary>
    Private Sub rkAddEmiAmtGenerateManual()

        Dim CNT As Integer = 0

        ' The data source is detached first because rows can't be added by hand to a bound
        ' DataGridView. Each run rebuilds the grid from nothing.
        Dg.DataSource = Nothing
        Dg.Rows.Clear()

        Dim EMI_NO As Integer
        EMI_NO = Val(TxtEmiNo.Text)

        Dim EMIINT As Double = 0
        Dim EMIINT_PER As Double = 0
        Dim PER_EMIAMT As Double = 0
        Dim PROD_AMT As Double = 0
        Dim PREV_EMIINT As Double = 0
        Dim EMI_AMT_LESS As Double = 0
        Dim PREV_BAL As Double = 0
        Dim PREV_RES_AMT As Double = 0
        Dim EMI_DATE As Date

        Dim CUM_EMIAMT As Double = 0
        Dim CUM_EMIINT As Double = 0


        EMIINT = Val(txtInterest.Text)
        ' The interest share keeps up to six decimals: 1200 over 12 gives 100, and 1000 over 12
        ' gives 83.333333.
        EMIINT_PER = Format((EMIINT / Val(TxtEmiNo.Text)), "#######0.00####")
        PER_EMIAMT = EMIINT_PER



        ' This is the first row's remainder after interest: with TxtEmiAmtGen 933 and a share of
        ' 100 it is 833.00.
        EMI_AMT_LESS = Format((Val(TxtEmiAmtGen.Text) - PER_EMIAMT), "#######0.00")
        ' This is the balance after the first instalment, in whole units: a 10000 loan less 833
        ' gives 9167.
        PROD_AMT = Format((Val(TxtLoanAmt.Text) - EMI_AMT_LESS), "#######0")

        EMI_DATE = DtpEmiDate.Value.Date


        ' Each pass carries the remainder and balance forward through PREV_BAL and PREV_RES_AMT.
        ' EMI_AMT_LESS and PROD_AMT are zeroed at the end of each pass, so from the second row on
        ' the carried values are used.
        For ii As Integer = 1 To EMI_NO
            Dg.Rows.Add()

            CNT = Dg.RowCount - 1

            Dg.Item(0, CNT).Value = ii
            ' The date is written before it is advanced, so the first row falls on the picked
            ' date.
            Dg.Item(1, CNT).Value = Format(EMI_DATE, "dd/MM/yyyy")

            If rbMonthly.Checked Then
                ' AddMonths clamps to the last valid day, and each date builds on the previous
                ' one. A start on 31 January therefore gives 28 or 29 February and that day in
                ' every later month.
                EMI_DATE = EMI_DATE.AddMonths(1)
            Else
                EMI_DATE = EMI_DATE.AddDays(1)
            End If


            Dg.Item(3, CNT).Value = Format(PER_EMIAMT, "####0.00")
            CUM_EMIINT = CUM_EMIINT + PER_EMIAMT
            ' Only the first row keeps the value set before the loop; later rows take the previous
            ' row's remainder, so rows repeat row 1 apart from rounding.
            If EMI_AMT_LESS = 0 Then
                EMI_AMT_LESS = PREV_BAL
            Else
            End If
            Dg.Item(4, CNT).Value = Format(Val(EMI_AMT_LESS), "#######0.00")

            ' The instalment is the interest share plus the remainder, rounded to whole units: 100
            ' + 833.00 gives 933.
            Dg.Item(2, CNT).Value = Format((PER_EMIAMT + Val(EMI_AMT_LESS)), "#######0")

            CUM_EMIAMT = CUM_EMIAMT + Val(TxtEmiAmtGen.Text)

            ' The first row uses the balance worked out before the loop; later rows use the
            ' balance carried in PREV_RES_AMT.
            If PROD_AMT = 0 Then
                PROD_AMT = Format(PREV_RES_AMT, "#######0")
            Else
                PROD_AMT = Format((PROD_AMT), "#######0")
            End If

            ' The last row always shows a balance of 0, whatever balance was carried.
            If ii = EMI_NO Then
                Dg.Item(5, CNT).Value = "0"
            Else
                Dg.Item(5, CNT).Value = Format(Val(PROD_AMT), "#######0")
            End If

            PREV_RES_AMT = Format(Val(PROD_AMT), "#######0")

            PREV_EMIINT = PER_EMIAMT
            ' The next remainder is this row's rounded instalment less the interest share, and the
            ' next balance drops by it: 933 − 100 = 833, so 9167 becomes 8334.
            PREV_BAL = Format(Val(Dg.Item(2, CNT).Value) - PER_EMIAMT, "#######0.00")
            PREV_RES_AMT = Format(PREV_RES_AMT - PREV_BAL, "#######0")
            EMI_AMT_LESS = 0
            PROD_AMT = 0

        Next ii

        Dim DBL_TOTAL_PRN_TILL_NOW As Double = 0
        Dim DBL_TOTAL_INT_TILL_NOW As Double = 0
        Dim DBL_TOTAL_ADJ_TILL_NOW As Double = 0

        ' Declared Integer, so the target is rounded to whole units when it is assigned.
        Dim Int_Rounded_emi_prn_adj As Integer = 0


        ' Index 0 reads txtInterest as a percentage of the loan (10000 at 12 gives 11200); other
        ' indexes read it as an amount (10000 + 1200 gives 11200).
        If Me.cmbCalculationOn.SelectedIndex = 0 Then   '' calculation based on Prn+Int
            Int_Rounded_emi_prn_adj = Val(TxtLoanAmt.Text) + (Val(TxtLoanAmt.Text) * Val(txtInterest.Text) / 100)
        Else
            Int_Rounded_emi_prn_adj = Val(TxtLoanAmt.Text) + Val(txtInterest.Text)
        End If


        ' The amount columns are summed as built; only the instalment and interest sums feed the
        ' correction below.
        For IIII As Integer = 0 To Dg.RowCount - 1

            DBL_TOTAL_PRN_TILL_NOW = DBL_TOTAL_PRN_TILL_NOW + Val(Dg.Item(2, IIII).Value)

            DBL_TOTAL_INT_TILL_NOW = DBL_TOTAL_INT_TILL_NOW + Val(Dg.Item(3, IIII).Value)

            DBL_TOTAL_ADJ_TILL_NOW = DBL_TOTAL_ADJ_TILL_NOW + Val(Dg.Item(4, IIII).Value)

        Next

        Dim Dbl_Difference As Double = 0

        ' The comparison reads the last two rows, so it is made only with at least two instalments.
        ' With one row the correction below works on that row; with none nothing is corrected.
        ' If the last instalment already equals the one before and the instalments already sum
        ' to the target, the rows are left as built.
        If Dg.RowCount >= 2 AndAlso Val(Dg.Item(2, Dg.RowCount - 1).Value) = Dg.Item(2, Dg.RowCount - 2).Value And DBL_TOTAL_PRN_TILL_NOW = Int_Rounded_emi_prn_adj Then
            Dg.Item(2, Dg.RowCount - 1).Value = Dg.Item(2, Dg.RowCount - 2).Value
            Dg.Item(3, Dg.RowCount - 1).Value = Dg.Item(3, Dg.RowCount - 2).Value
        ElseIf Dg.RowCount > 0 Then

            ' Rounding the sums to two decimals stops floating-point residue from adding many rows
            ' from counting as a gap.
            DBL_TOTAL_INT_TILL_NOW = Val(Format(DBL_TOTAL_INT_TILL_NOW, "########0.00"))
            DBL_TOTAL_PRN_TILL_NOW = Val(Format(DBL_TOTAL_PRN_TILL_NOW, "########0.00"))

            ' The whole gap between the instalment sum and the target goes onto the last row.
            ' Twelve rows of 933 sum to 11196, so with target 11200 the last instalment becomes
            ' 937.
            If DBL_TOTAL_PRN_TILL_NOW < Int_Rounded_emi_prn_adj Then
                Dbl_Difference = Int_Rounded_emi_prn_adj - DBL_TOTAL_PRN_TILL_NOW
                Dg.Item(2, Dg.RowCount - 1).Value = Val(Dg.Item(2, Dg.RowCount - 1).Value) + Dbl_Difference
            ElseIf DBL_TOTAL_PRN_TILL_NOW > Int_Rounded_emi_prn_adj Then
                Dbl_Difference = DBL_TOTAL_PRN_TILL_NOW - Int_Rounded_emi_prn_adj
                Dg.Item(2, Dg.RowCount - 1).Value = Val(Dg.Item(2, Dg.RowCount - 1).Value) - Dbl_Difference
            End If

            Int_Rounded_emi_prn_adj = 0

            ' The target variable is reused for interest: index 0 sets it to txtInterest less the
            ' summed interest, other indexes to txtInterest itself. With 1200 entered and twelve
            ' shares of 100, nothing changes.
            If Me.cmbCalculationOn.SelectedIndex = 0 Then
                Int_Rounded_emi_prn_adj = Val(txtInterest.Text) - DBL_TOTAL_INT_TILL_NOW
            Else
                Int_Rounded_emi_prn_adj = Val(txtInterest.Text)
            End If

            ' Any gap between the summed interest and that target goes onto the last row's
            ' interest, kept to two decimals.
            If DBL_TOTAL_INT_TILL_NOW < Int_Rounded_emi_prn_adj Then
                Dbl_Difference = Int_Rounded_emi_prn_adj - DBL_TOTAL_INT_TILL_NOW
                Dg.Item(3, Dg.RowCount - 1).Value = Format(Val(Dg.Item(3, Dg.RowCount - 1).Value) + Dbl_Difference, "#########0.00")
            ElseIf DBL_TOTAL_INT_TILL_NOW > Int_Rounded_emi_prn_adj Then
                Dbl_Difference = DBL_TOTAL_INT_TILL_NOW - Int_Rounded_emi_prn_adj
                Dg.Item(3, Dg.RowCount - 1).Value = Format(Val(Dg.Item(3, Dg.RowCount - 1).Value) - Dbl_Difference, "#########0.00")
            End If
            ' The last row's remainder is rebuilt from its corrected instalment and interest, for
            ' example 937 − 100 = 837.00.
            Dg.Item(4, Dg.RowCount - 1).Value = Format(Val(Dg.Item(2, Dg.RowCount - 1).Value) - Val(Dg.Item(3, Dg.RowCount - 1).Value), "#########0.00")

        End If


        DBL_TOTAL_PRN_TILL_NOW = 0
        DBL_TOTAL_INT_TILL_NOW = 0
        DBL_TOTAL_ADJ_TILL_NOW = 0
        ' The totals are summed again so the labels reflect the corrected last row; both labels
        ' are rounded to whole units.
        For III As Integer = 0 To Dg.RowCount - 1

            DBL_TOTAL_PRN_TILL_NOW = DBL_TOTAL_PRN_TILL_NOW + Val(Dg.Item(2, III).Value)

            DBL_TOTAL_INT_TILL_NOW = DBL_TOTAL_INT_TILL_NOW + Val(Dg.Item(3, III).Value)

            DBL_TOTAL_ADJ_TILL_NOW = DBL_TOTAL_ADJ_TILL_NOW + Val(Dg.Item(4, III).Value)

        Next

        lblInterest.Text = Format(DBL_TOTAL_INT_TILL_NOW, "#######0")
        lblEMIAmount.Text = Format(DBL_TOTAL_PRN_TILL_NOW, "#######0")

        CNT = Dg.RowCount.ToString
        lblNOItem.Text = Val(CNT)

        CNT = 0
        EMI_NO = 0
        PER_EMIAMT = 0
        EMIINT_PER = 0
        EMIINT = 0
        EMI_AMT_LESS = 0
        PROD_AMT = 0
        EMI_DATE = Nothing
        PREV_RES_AMT = 0
        PREV_BAL = 0
        PREV_EMIINT = 0
        CUM_EMIINT = 0
        CUM_EMIAMT = 0
        DBL_TOTAL_PRN_TILL_NOW = 0
        DBL_TOTAL_INT_TILL_NOW = 0
        DBL_TOTAL_ADJ_TILL_NOW = 0

    End Sub

    ''' <summary>
    ''' This builds the same rows as rkAddEmiAmtGenerateManual. The sums are rounded and the last
    ''' row is corrected without the equal-last-rows test or the row-count check. Column 4 of the
    ''' last row is left as built after the correction.
    ''' </summary>
    Private Sub rkAddEmiAmtGenerateManual_____()

        Dim CNT As Integer = 0

        Dg.DataSource = Nothing
        Dg.Rows.Clear()

        Dim EMI_NO As Integer
        EMI_NO = Val(TxtEmiNo.Text)

        Dim EMIINT As Double = 0
        Dim EMIINT_PER As Double = 0
        Dim PER_EMIAMT As Double = 0
        Dim PROD_AMT As Double = 0
        Dim PREV_EMIINT As Double = 0
        Dim EMI_AMT_LESS As Double = 0
        Dim PREV_BAL As Double = 0
        Dim PREV_RES_AMT As Double = 0
        Dim EMI_DATE As Date

        Dim CUM_EMIAMT As Double = 0
        Dim CUM_EMIINT As Double = 0

        EMIINT = Val(txtInterest.Text)
        EMIINT_PER = Format((EMIINT / Val(TxtEmiNo.Text)), "#######0.00####")
        PER_EMIAMT = EMIINT_PER



        EMI_AMT_LESS = Format((Val(TxtEmiAmtGen.Text) - PER_EMIAMT), "#######0.00")
        PROD_AMT = Format((Val(TxtLoanAmt.Text) - EMI_AMT_LESS), "#######0")

        EMI_DATE = DtpEmiDate.Value.Date


        For ii As Integer = 1 To EMI_NO
            Dg.Rows.Add()

            CNT = Dg.RowCount - 1

            Dg.Item(0, CNT).Value = ii
            Dg.Item(1, CNT).Value = Format(EMI_DATE, "dd/MM/yyyy")

            If rbMonthly.Checked Then
                EMI_DATE = EMI_DATE.AddMonths(1)
            Else
                EMI_DATE = EMI_DATE.AddDays(1)
            End If


            Dg.Item(3, CNT).Value = Format(PER_EMIAMT, "####0.00")
            CUM_EMIINT = CUM_EMIINT + PER_EMIAMT
            If EMI_AMT_LESS = 0 Then
                EMI_AMT_LESS = PREV_BAL
            Else
            End If
            Dg.Item(4, CNT).Value = Format(Val(EMI_AMT_LESS), "#######0.00")

            Dg.Item(2, CNT).Value = Format((PER_EMIAMT + Val(EMI_AMT_LESS)), "#######0")

            CUM_EMIAMT = CUM_EMIAMT + Val(TxtEmiAmtGen.Text)

            If PROD_AMT = 0 Then
                PROD_AMT = Format(PREV_RES_AMT, "#######0")
            Else
                PROD_AMT = Format((PROD_AMT), "#######0")
            End If

            If ii = EMI_NO Then
                Dg.Item(5, CNT).Value = "0"
            Else
                Dg.Item(5, CNT).Value = Format(Val(PROD_AMT), "#######0")
            End If

            PREV_RES_AMT = Format(Val(PROD_AMT), "#######0")

            PREV_EMIINT = PER_EMIAMT
            PREV_BAL = Format(Val(Dg.Item(2, CNT).Value) - PER_EMIAMT, "#######0.00")
            PREV_RES_AMT = Format(PREV_RES_AMT - PREV_BAL, "#######0")
            EMI_AMT_LESS = 0
            PROD_AMT = 0

        Next ii

        Dim DBL_TOTAL_PRN_TILL_NOW As Double = 0
        Dim DBL_TOTAL_INT_TILL_NOW As Double = 0
        Dim DBL_TOTAL_ADJ_TILL_NOW As Double = 0

        Dim Int_Rounded_emi_prn_adj As Integer = 0


        If Me.cmbCalculationOn.SelectedIndex = 0 Then   '' calculation based on Prn+Int
            Int_Rounded_emi_prn_adj = Val(TxtLoanAmt.Text) + (Val(TxtLoanAmt.Text) * Val(txtInterest.Text) / 100)
        Else
            Int_Rounded_emi_prn_adj = Val(TxtLoanAmt.Text) + Val(txtInterest.Text)
        End If


        For IIII As Integer = 0 To Dg.RowCount - 1

            DBL_TOTAL_PRN_TILL_NOW = DBL_TOTAL_PRN_TILL_NOW + Val(Dg.Item(2, IIII).Value)

            DBL_TOTAL_INT_TILL_NOW = DBL_TOTAL_INT_TILL_NOW + Val(Dg.Item(3, IIII).Value)

            DBL_TOTAL_ADJ_TILL_NOW = DBL_TOTAL_ADJ_TILL_NOW + Val(Dg.Item(4, IIII).Value)

        Next

        ' Rounding the sums to two decimals stops floating-point residue from counting as a gap.
        DBL_TOTAL_PRN_TILL_NOW = Val(Format(DBL_TOTAL_PRN_TILL_NOW, "########0.00"))
        DBL_TOTAL_INT_TILL_NOW = Val(Format(DBL_TOTAL_INT_TILL_NOW, "########0.00"))

        Dim Dbl_Difference As Double = 0

        ' The gap between the instalment sum and the target from cmbCalculationOn goes wholly onto
        ' the last row's instalment.
        If DBL_TOTAL_PRN_TILL_NOW < Int_Rounded_emi_prn_adj Then
            Dbl_Difference = Int_Rounded_emi_prn_adj - DBL_TOTAL_PRN_TILL_NOW
            Dg.Item(2, Dg.RowCount - 1).Value = Val(Dg.Item(2, Dg.RowCount - 1).Value) + Dbl_Difference
        ElseIf DBL_TOTAL_PRN_TILL_NOW > Int_Rounded_emi_prn_adj Then
            Dbl_Difference = DBL_TOTAL_PRN_TILL_NOW - Int_Rounded_emi_prn_adj
            Dg.Item(2, Dg.RowCount - 1).Value = Val(Dg.Item(2, Dg.RowCount - 1).Value) - Dbl_Difference
        End If

        Int_Rounded_emi_prn_adj = 0

        ' As in rkAddEmiAmtGenerateManual, index 0 compares the summed interest with txtInterest
        ' less that sum, and other indexes with txtInterest itself.
        If Me.cmbCalculationOn.SelectedIndex = 0 Then
            Int_Rounded_emi_prn_adj = Val(txtInterest.Text) - DBL_TOTAL_INT_TILL_NOW
        Else
            Int_Rounded_emi_prn_adj = Val(txtInterest.Text)
        End If

        If DBL_TOTAL_INT_TILL_NOW < Int_Rounded_emi_prn_adj Then
            Dbl_Difference = Int_Rounded_emi_prn_adj - DBL_TOTAL_INT_TILL_NOW
            Dg.Item(3, Dg.RowCount - 1).Value = Format(Val(Dg.Item(3, Dg.RowCount - 1).Value) + Dbl_Difference, "#########0.00")
        ElseIf DBL_TOTAL_INT_TILL_NOW > Int_Rounded_emi_prn_adj Then
            Dbl_Difference = DBL_TOTAL_INT_TILL_NOW - Int_Rounded_emi_prn_adj
            Dg.Item(3, Dg.RowCount - 1).Value = Format(Val(Dg.Item(3, Dg.RowCount - 1).Value) - Dbl_Difference, "#########0.00")
        End If
        DBL_TOTAL_PRN_TILL_NOW = 0
        DBL_TOTAL_INT_TILL_NOW = 0
        DBL_TOTAL_ADJ_TILL_NOW = 0
        For III As Integer = 0 To Dg.RowCount - 1

            DBL_TOTAL_PRN_TILL_NOW = DBL_TOTAL_PRN_TILL_NOW + Val(Dg.Item(2, III).Value)

            DBL_TOTAL_INT_TILL_NOW = DBL_TOTAL_INT_TILL_NOW + Val(Dg.Item(3, III).Value)

            DBL_TOTAL_ADJ_TILL_NOW = DBL_TOTAL_ADJ_TILL_NOW + Val(Dg.Item(4, III).Value)

        Next

        lblInterest.Text = Format(DBL_TOTAL_INT_TILL_NOW, "#######0")
        lblEMIAmount.Text = Format(DBL_TOTAL_PRN_TILL_NOW, "#######0")

        CNT = Dg.RowCount.ToString
        lblNOItem.Text = Val(CNT)

        CNT = 0
        EMI_NO = 0
        PER_EMIAMT = 0
        EMIINT_PER = 0
        EMIINT = 0
        EMI_AMT_LESS = 0
        PROD_AMT = 0
        EMI_DATE = Nothing
        PREV_RES_AMT = 0
        PREV_BAL = 0
        PREV_EMIINT = 0
        CUM_EMIINT = 0
        CUM_EMIAMT = 0
        DBL_TOTAL_PRN_TILL_NOW = 0
        DBL_TOTAL_INT_TILL_NOW = 0
        DBL_TOTAL_ADJ_TILL_NOW = 0

    End Sub
    ''' <summary>
    ''' This builder rounds the interest share up to whole units and keeps every amount whole. It
    ''' then fixes the last row so the interest column sums to what is paid beyond the loan rather
    ''' than to txtInterest.
    ''' </summary>
    Private Sub rkAddEmiAmtGenerateManual_G140220()
        ' Any runtime error skips to the next statement, so a failing step leaves the grid and
        ' labels partly built with no message.
        On Error Resume Next
        Dim CNT As Integer = 0
        Dg.DataSource = Nothing
        Dg.Rows.Clear()

        Dim EMI_NO As Integer
        EMI_NO = Val(TxtEmiNo.Text)

        Dim EMIINT As Double = 0
        Dim EMIINT_PER As Double = 0
        Dim PER_EMIAMT As Double = 0
        Dim PROD_AMT As Double = 0
        Dim PREV_EMIINT As Double = 0
        Dim EMI_AMT_LESS As Double = 0
        Dim PREV_BAL As Double = 0
        Dim PREV_RES_AMT As Double = 0
        Dim EMI_DATE As Date

        Dim CUM_EMIAMT As Double = 0
        Dim CUM_EMIINT As Double = 0

        EMIINT = Val(txtInterest.Text)
        EMIINT_PER = Format((EMIINT / Val(TxtEmiNo.Text)), "#######0.00####")
        PER_EMIAMT = EMIINT_PER

        ' A fraction that CInt rounds down is pushed up: 1200/7 = 171.428571 becomes 172. When
        ' CInt already rounds up, as for 171.6, the whole-unit format on the next line gives 172.
        If Val(PER_EMIAMT) > CInt(PER_EMIAMT) Then
            PER_EMIAMT = CInt(PER_EMIAMT) + 1
        End If

        PER_EMIAMT = Val(Format(PER_EMIAMT, "#######0"))


        ' The remainder and first balance are whole units here: TxtEmiAmtGen 1600 less 172 leaves
        ' 1428, and a 10000 loan leaves 8572.
        EMI_AMT_LESS = Format((Val(TxtEmiAmtGen.Text) - PER_EMIAMT), "#######0")
        PROD_AMT = Format((Val(TxtLoanAmt.Text) - EMI_AMT_LESS), "#######0")

        EMI_DATE = DtpEmiDate.Value.Date


        For ii As Integer = 1 To EMI_NO
            Dg.Rows.Add()

            CNT = Dg.RowCount - 1

            Dg.Item(0, CNT).Value = ii
            Dg.Item(1, CNT).Value = Format(EMI_DATE, "dd/MM/yyyy")

            If rbMonthly.Checked Then
                EMI_DATE = EMI_DATE.AddMonths(1)
            Else
                EMI_DATE = EMI_DATE.AddDays(1)
            End If

            Dg.Item(3, CNT).Value = PER_EMIAMT.ToString
            CUM_EMIINT = CUM_EMIINT + PER_EMIAMT

            If EMI_AMT_LESS = 0 Then
                EMI_AMT_LESS = Format(PREV_BAL, "#######0")
            Else
                EMI_AMT_LESS = Format(EMI_AMT_LESS, "#######0")
            End If
            Dg.Item(4, CNT).Value = Format(Val(EMI_AMT_LESS), "#######0")

            Dg.Item(2, CNT).Value = Format(PER_EMIAMT + Val(EMI_AMT_LESS), "#######0")

            CUM_EMIAMT = CUM_EMIAMT + Val(TxtEmiAmtGen.Text)

            If PROD_AMT = 0 Then
                PROD_AMT = Format(PREV_RES_AMT, "#######0")
            Else
                PROD_AMT = Format((PROD_AMT), "#######0")
            End If

            If ii = EMI_NO Then
                Dg.Item(5, CNT).Value = "0"
            Else
                Dg.Item(5, CNT).Value = Format(Val(PROD_AMT), "#######0")
            End If

            PREV_RES_AMT = Format(Val(PROD_AMT), "#######0")

            PREV_EMIINT = PER_EMIAMT
            ' PREV_BAL is whole units, so every later remainder and instalment stays whole.
            PREV_BAL = Format(Val(Dg.Item(2, CNT).Value) - PER_EMIAMT, "#######0")
            PREV_RES_AMT = Format(PREV_RES_AMT - PREV_BAL, "#######0")
            EMI_AMT_LESS = 0
            PROD_AMT = 0
        Next ii

        Dim DBL_TOTAL_PRN_TILL_NOW As Double = 0
        Dim DBL_TOTAL_INT_TILL_NOW As Double = 0
        Dim DBL_TOTAL_ADJ_TILL_NOW As Double = 0

        For IIII As Integer = 0 To Dg.RowCount - 1

            DBL_TOTAL_PRN_TILL_NOW = DBL_TOTAL_PRN_TILL_NOW + Val(Dg.Item(2, IIII).Value)

            DBL_TOTAL_INT_TILL_NOW = DBL_TOTAL_INT_TILL_NOW + Val(Dg.Item(3, IIII).Value)

            DBL_TOTAL_ADJ_TILL_NOW = DBL_TOTAL_ADJ_TILL_NOW + Val(Dg.Item(4, IIII).Value)

        Next

        Dim DBL_DIFFERENCE As Double

        ' The correction runs only when the instalments exceed the loan, and the excess is what
        ' the interest column should sum to. Seven rows of 1600 on 10000 give an excess of 1200,
        ' while seven shares of 172 sum to 1204.
        If DBL_TOTAL_PRN_TILL_NOW > Val(TxtLoanAmt.Text) Then
            DBL_DIFFERENCE = DBL_TOTAL_PRN_TILL_NOW - Val(TxtLoanAmt.Text)

            If Not DBL_DIFFERENCE = DBL_TOTAL_INT_TILL_NOW Then
                ' If the excess is above the interest sum, the difference is added to the last
                ' row's interest. If it is below, the shortfall is taken off that interest and
                ' added to the remainder, so the instalment stays the same: 172 − 4 = 168 and 1428
                ' + 4 = 1432.
                If DBL_DIFFERENCE > DBL_TOTAL_INT_TILL_NOW Then

                    Dg.Item(3, Dg.RowCount - 1).Value = Val(Dg.Item(3, Dg.RowCount - 1).Value) + (DBL_DIFFERENCE - DBL_TOTAL_INT_TILL_NOW)
                Else
                    If DBL_DIFFERENCE < DBL_TOTAL_INT_TILL_NOW Then
                        Dg.Item(3, Dg.RowCount - 1).Value = Val(Dg.Item(3, Dg.RowCount - 1).Value) - (DBL_TOTAL_INT_TILL_NOW - DBL_DIFFERENCE)
                        Dg.Item(4, Dg.RowCount - 1).Value = Val(Dg.Item(4, Dg.RowCount - 1).Value) + (DBL_TOTAL_INT_TILL_NOW - DBL_DIFFERENCE)
                    End If
                End If
            End If
        End If

        DBL_TOTAL_PRN_TILL_NOW = 0
        DBL_TOTAL_INT_TILL_NOW = 0
        DBL_TOTAL_ADJ_TILL_NOW = 0

        For III As Integer = 0 To Dg.RowCount - 1

            DBL_TOTAL_PRN_TILL_NOW = DBL_TOTAL_PRN_TILL_NOW + Val(Dg.Item(2, III).Value)

            DBL_TOTAL_INT_TILL_NOW = DBL_TOTAL_INT_TILL_NOW + Val(Dg.Item(3, III).Value)

            DBL_TOTAL_ADJ_TILL_NOW = DBL_TOTAL_ADJ_TILL_NOW + Val(Dg.Item(4, III).Value)

        Next
        ' The interest label shows two decimals. The instalment label uses CUM_EMIAMT, which is
        ' TxtEmiAmtGen times the rows added, not the grid's instalment sum.
        lblInterest.Text = Format(DBL_TOTAL_INT_TILL_NOW, "#######0.00")
        lblEMIAmount.Text = Format(CUM_EMIAMT, "#######0.00")

        CNT = Dg.RowCount.ToString
        lblNOItem.Text = Val(CNT)


        CNT = 0
        EMI_NO = 0
        PER_EMIAMT = 0
        EMIINT_PER = 0
        EMIINT = 0
        EMI_AMT_LESS = 0
        PROD_AMT = 0
        EMI_DATE = Nothing
        PREV_RES_AMT = 0
        PREV_BAL = 0
        PREV_EMIINT = 0
        CUM_EMIINT = 0
        CUM_EMIAMT = 0
        DBL_TOTAL_PRN_TILL_NOW = 0
        DBL_TOTAL_INT_TILL_NOW = 0
        DBL_TOTAL_ADJ_TILL_NOW = 0
    End Sub
    ''' <summary>
    ''' When BtnAccept reads &amp;Modify the record already exists, so the user must confirm.
    ''' Answering No leaves the grid as it is and focuses the serial box.
    ''' </summary>
    Private Sub btnGenEmi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenEmi.Click
        If BtnAccept.Text = "&Modify" Then
            Dim str As String = "Current EMI No " & TxtEmiSno.Text.Trim & " Found Allready Created!" & vbNewLine & "Do You Want To Re-Generate EMI Structure?"
            If MsgBox(str, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Existing EMI") = MsgBoxResult.No Then
                TxtEmiSno.Focus()

                Exit Sub
            End If
        End If

        If rbMonthly.Checked = True Then
            txtDay.Text = DtpEmiDate.Value.Day.ToString
        Else
            txtDay.Text = ""
        End If

        ' Index 0 calls rKEmiAmtGenerate before rkAddEmiAmtGenerate_current. Index 1 must fill
        ' TxtEmiAmtGen before rkAddEmiAmtGenerateManual reads it. Any other index reaches
        ' rkAddEmiAmtGenerateManual with TxtEmiAmtGen as it stands.
        If cmbCalculationOn.SelectedIndex = 0 Then
            rKEmiAmtGenerate()

        ElseIf cmbCalculationOn.SelectedIndex = 1 Then
            Dim dbl_TotalIntAndPrn As Double = 0
            dbl_TotalIntAndPrn = Val(txtInterest.Text) + Val(TxtLoanAmt.Text)

            Dim dblPerEmiAmount As Double = 0
            dblPerEmiAmount = Format((dbl_TotalIntAndPrn / Val(TxtEmiNo.Text)), "#######0.00")

            Dim dblPerEmiInt As Double = 0
            ' Principal plus interest over the count is written as whole units: (10000 + 1200) /
            ' 12 = 933.33 gives 933. The two-decimal dblPerEmiAmount is not what gets written.
            dblPerEmiInt = dbl_TotalIntAndPrn / Val(TxtEmiNo.Text)

            TxtEmiAmtGen.Text = Format(dblPerEmiInt, "######0")
        End If

        If cmbCalculationOn.SelectedIndex = 0 Then
            rkAddEmiAmtGenerate_current()
        Else
            rkAddEmiAmtGenerateManual()
        End If

    End Sub

    ''' <summary>
    ''' Deletes the rows whose SNO is EMI followed by the serial, then leaves. With lblCallingType 1
    ''' the form is only hidden and lblStatus is set to 0 for the caller to read; otherwise it is
    ''' closed.
    ''' </summary>
    Private Sub BtnReject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReject.Click
        Dim strDelCmd As String = ""
        Dim cn As New OleDbConnection
        cn.ConnectionString = lblConStr.Text

        If cn.State = ConnectionState.Closed Then
            cn.Open()
        End If

        ' Single quotes in the serial are doubled so they stay inside the SQL string literal.
        strDelCmd = "DELETE FROM XXX WHERE SNO='EMI" & TxtEmiSno.Text.Replace("'", "''") & "'"
        KE_ExecuteNonQuery(strDelCmd, cn)

        cn.Close()

        If Val(lblCallingType.Text) = 1 Then
            lblStatus.Text = "0"
            Me.Hide()
        Else
            Me.Close()
        End If

        strDelCmd = Nothing
        cn = Nothing
    End Sub

    Private Sub BtnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAccept.Click
        ' rKEmiRecordAdd returns 0 when the save is refused or fails. Printing and hiding are then
        ' skipped, but the user log below still runs.
        On Error Resume Next
        Dim RESULT As Integer = 0

        ' The later checks treat a result of 1 as a completed save.
        RESULT = rKEmiRecordAdd()

        If RESULT = 1 Then
            Dim res As MsgBoxResult = MsgBox("Print ???" & vbCr & "Are You Sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "EMI ENTRY")
            If res = MsgBoxResult.Yes Then
                ' Prints the EMI document for this serial number, using the form's connection
                ' string.
                Common.WindowsPrintingCustomDLL("EMI", Val(TxtEmiSno.Text), "", 0, 0, 0, "", "", Me.lblConStr.Text.Trim)
            End If
        End If

        ' The log gets action code 1 when the caption, without its & accelerator, reads Accept,
        ' and 2 otherwise, for example Modify.
        Common.WriteUserlog_Thread("EMI GENERATION", TxtEmiSno.Text, "ACCOUNTS", "", "", "", "", "", Nothing, IIf(BtnAccept.Text.Replace("&", "") = "Accept", 1, 2), 0, lblConStr.Text)

        ' After a save, a caller with lblCallingType 1 gets the serial in lblStatus and the form
        ' hidden; otherwise rKEmiSerialNo is called with an empty string. This test needs the
        ' exact text 1, while BtnReject_Click compares its Val.
        If RESULT = 1 Then
            If lblCallingType.Text = "1" Then
                lblStatus.Text = TxtEmiSno.Text
                Me.Hide()
            Else
                rKEmiSerialNo("")
            End If
        End If


        RESULT = 0
    End Sub

End Class

End Namespace

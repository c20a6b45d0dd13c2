' Computes tax amounts for a line item from the rows of a named tax plan, adjusts a stock row's
' fQuantity column, and runs single queries. It also turns a chained discount string such as
' "10+5" into one effective percentage and works out a tax-exclusive rate when a plan marks the
' sale rate or MRP as tax-inclusive. No state is shared between the methods: each one takes an
' open or openable OleDbConnection from the caller and works only on its arguments and the rows it
' reads. Every method except asRunInsertUpdateQuery uses On Error Resume Next, so a failing line
' is skipped and execution carries on with whatever values are already set.
Imports pmsEssGbNet4
Imports System.Data.OleDb
Imports System.Math
Imports System.Web.HttpUtility
Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale

    ''' <summary>
    ''' Returns the total tax over all plan rows when acname is 0 or less; otherwise it returns only
    ''' the tax from rows whose account equals acname. Example: rate 100, qty 10, Dis1 5 gives a
    ''' discount of 50. A 12% row with afterbefore 1 and calculateon 2 gives (1000-50)*12/100 = 114.
    ''' A following 1% row with taxsur 2 and afterbefore 0 then gives 114*1/100 = 1.14, so the total
    ''' is 115.14.
    ''' </summary>
    Private Function TaxCal(Rate1 As Double, Mrp1 As Double, Qty1 As Double, Free1 As Double, Dis1 As Single, Taxplan1 As String, Addl As Double, acname As Short, ddd As Double, RsDis As Double, con As OleDbConnection) As Double
        On Error Resume Next
        Dim Tax0 As Double
        Dim Tax1 As Double
        Dim tGross As Double
        Dim TaxVal As Double
        Dim tsur As Double
        Dim tAmt As Double
        Dim Gross As Double
        Dim TaxCal8 As Double
        Dim Gross00 As Double
        Dim TotalTax As Double
        Dim Dt As New DataTable
        Dim Da As New OleDbDataAdapter

        Gross00 = 0
        TaxCal8 = 0
        TotalTax = 0
        ' Rows are read in orderby sequence, because later rows can build on TotalTax or Gross00,
        ' which earlier rows accumulate.
        Da = New OleDbDataAdapter("select taxplan.* from taxplan where (taxname =?) order by orderby", con)
        Da.SelectCommand.Parameters.AddWithValue("?", LTrim(RTrim(Taxplan1)))
        Da.Fill(Dt)
        Da.Dispose()
        If Dt.Rows.Count <= 0 Then
            Dt.Clear()
            Dt.Dispose()
            Return 0
        Else

        End If
        Dim I As Long = 0
        Dim TestAcName As Long = 0
        ' When an account is requested, the plan must contain at least one row for it; otherwise 0
        ' is returned without calculating anything.
        If acname > 0 Then
            TestAcName = 0
            If Dt.Rows.Count > 0 Then
                For I = 0 To Dt.Rows.Count - 1
                    If Dt.Rows(I)("account") = acname Then
                        TestAcName = TestAcName + 1
                    End If
                Next I
            End If
            If TestAcName = 0 Then
                Return 0
            End If
        Else
        End If
        Dim taxsur As Long
        Dim afterbefore As Long
        Dim taxonrate As Long
        Dim taxonfree As Long
        Dim calculateon As Long
        Dim LessPerOnAmt As Long
        Dim TmpTax As Double
        Dim Tmp1 As Double
        Dim TaxTmp1 As Double
        For I = 0 To Dt.Rows.Count - 1
            taxsur = Dt.Rows(I)("taxsur")
            afterbefore = Dt.Rows(I)("afterbefore")
            taxonrate = Dt.Rows(I)("taxonrate")
            taxonfree = Dt.Rows(I)("taxonfree")
            calculateon = Dt.Rows(I)("calculateon")
            LessPerOnAmt = Dt.Rows(I)("LessPerOnAmt")
            ' taxonrate picks the base: 1 is rate times quantity, 2 is MRP times quantity, and 3
            ' is MRP with this row's percent backed out. A nonzero taxonfree adds the free
            ' quantity to the base.
            If taxonrate = 1 Then
                If taxonfree = 0 Then
                    TaxVal = Rate1 * Qty1
                    tAmt = Rate1 * Qty1
                Else
                    TaxVal = Rate1 * (Qty1 + Free1)
                    tAmt = Rate1 * (Qty1 + Free1)
                End If
                ' A positive ddd replaces the percentage discount; RsDis is then added on top.
                ' Only the rate-based base (taxonrate 1) carries a discount.
                If ddd > 0 Then
                    TaxTmp1 = ddd
                Else
                    TaxTmp1 = Format(tAmt * Dis1 / 100, "#########0.00")
                End If
                If RsDis > 0 Then
                    TaxTmp1 = TaxTmp1 + RsDis
                End If
            ElseIf taxonrate = 2 Then
                If taxonfree = 0 Then
                    TaxVal = Mrp1 * Qty1
                Else
                    TaxVal = Mrp1 * (Qty1 + Free1)
                End If
                TaxTmp1 = 0
            ElseIf taxonrate = 3 Then
                If taxonfree = 0 Then
                    ' Example: MRP 112, percent 12, qty 1 gives 100/112*112 = 100.
                    TaxVal = 100 / (100 + Val(Dt.Rows(I)("percent"))) * Mrp1 * Qty1
                Else
                    TaxVal = 100 / (100 + Val(Dt.Rows(I)("percent"))) * Mrp1 * (Qty1 + Free1)
                End If
                TaxTmp1 = 0
            End If
            ' Unless calculateon is 2, the tax already accumulated from earlier rows is added to
            ' the base, so this row taxes on top of that tax.
            If calculateon = 2 Then
                TaxVal = TaxVal
            Else
                TaxVal = TaxVal + TotalTax
            End If
            If LessPerOnAmt <> 0 Then
                ' Example: a base of 1000 with LessPerOnAmt 30 becomes 700.
                TaxVal = TaxVal - (TaxVal * LessPerOnAmt) / 100
            End If
            If taxonrate = 1 Then
                If Addl <> 0 Then
                    TaxVal = TaxVal + (Addl * Qty1)
                End If
            End If
            If Gross > 0 Then
                TaxTmp1 = TaxTmp1 - (TaxTmp1 * Gross) / 100
            End If
            TmpTax = 0
            Tmp1 = 0
            tsur = TaxVal
            tGross = tsur
            ' Rows with a zero percent add nothing and do not change Gross00.
            If Val(Dt.Rows(I)("percent")) <> 0 Then
                ' taxsur 2 charges the percent on tax instead of on the amount: on Gross00 when
                ' calculateon is 2, otherwise on Tax0.
                If Dt.Rows(I)("taxsur") = 2 Then
                    If calculateon = 2 Then
                        tGross = Gross00
                    Else
                        tGross = Tax0
                    End If
                End If
                ' afterbefore 1 applies the percent after subtracting the discount; any other
                ' value ignores the discount.
                If Dt.Rows(I)("afterbefore") = 1 Then
                    ' taxsur 3 amounts go only into Tax1 and tsur. They never reach TotalTax or
                    ' Tmp1, so they do not affect the returned value.
                    If Dt.Rows(I)("taxsur") = 3 Then
                        TmpTax = Tax0 - TmpTax + ((tGross - TaxTmp1) * Dt.Rows(I)("percent") / 100)
                        Tax1 = Tax1 + ((tGross - TaxTmp1) * Dt.Rows(I)("percent") / 100)
                        tsur = tsur - ((tGross - TaxTmp1) * Dt.Rows(I)("percent") / 100)
                    Else
                        Tax0 = Tax0 - TmpTax + ((tGross - TaxTmp1) * Dt.Rows(I)("percent") / 100)
                        TotalTax = TotalTax + ((tGross - TaxTmp1) * Dt.Rows(I)("percent") / 100)
                        Tmp1 = (tGross - TaxTmp1) * Dt.Rows(I)("percent") / 100
                        tsur = tsur + ((tGross - TaxTmp1) * Dt.Rows(I)("percent") / 100)
                    End If
                Else
                    If Dt.Rows(I)("taxsur") = 3 Then
                        TmpTax = Tax0 - TmpTax + ((tGross - TaxTmp1) * Dt.Rows(I)("percent") / 100)
                        Tax1 = Tax1 + ((tGross - TaxTmp1) * Dt.Rows(I)("percent") / 100)
                        tsur = tsur - ((tGross - TaxTmp1) * Dt.Rows(I)("percent") / 100)
                    Else
                        Tax0 = Tax0 - TmpTax + (tGross * Dt.Rows(I)("percent") / 100)
                        TotalTax = TotalTax + (tGross * Dt.Rows(I)("percent") / 100)
                        Tmp1 = tGross * Dt.Rows(I)("percent") / 100
                        tsur = tsur + (tGross * Dt.Rows(I)("percent") / 100)
                    End If
                End If
                ' Gross00 keeps the first nonzero running total, and later taxsur 2 rows with
                ' calculateon 2 use it as their base.
                If Gross00 = 0 Then
                    Gross00 = TotalTax
                End If
                If Dt.Rows(I)("taxsur") = 1 Then
                    tGross = tsur
                Else
                    If Dt.Rows(I)("taxsur") = 3 Then
                        tGross = tsur
                    Else
                    End If
                End If
                ' Only Tmp1, the amount from this row's non-taxsur-3 branch, is credited to the
                ' matching account.
                If Dt.Rows(I)("account") = acname Then
                    TaxCal8 = TaxCal8 + Tmp1
                End If
            End If
        Next
        TaxCal = 0
        If acname > 0 Then
            TaxCal = Val(TaxCal8)
        Else
            TaxCal = TotalTax
        End If
    End Function
    ''' <summary>
    ''' WhatToDo 1 adds quantity to fQuantity on the stock row matched by product and batch; any
    ''' other value subtracts it. A failed update is silently skipped.
    ''' </summary>
    Private Sub asUpdateFakeStockQuantity(asCon As OleDbConnection, ProductCode As Long, BatchNo As String, quantity As Double, WhatToDo As Integer)
        On Error Resume Next
        Dim asQuery As String
        If WhatToDo = 1 Then
            ' Quantity and product code are written into the SQL text as numbers, while the batch
            ' number goes in as a parameter.
            asQuery = "Update stock set fQuantity=fquantity+" & Trim$(quantity) & " where pno1=" & Trim$(ProductCode) & " and batchno=?"
        Else
            asQuery = "Update stock set fQuantity=fquantity-" & Trim$(quantity) & " where pno1=" & Trim$(ProductCode) & " and batchno=?"
        End If
        Dim Cmn As New OleDbCommand
        Cmn = New OleDbCommand(asQuery, asCon)
        ' A Nothing batch number is sent as an empty string.
        Cmn.Parameters.AddWithValue("?", If(BatchNo, ""))
        Cmn.ExecuteNonQuery()
        Cmn.Dispose()
    End Sub
    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query fails, because the
    ''' assignment line is then skipped.
    ''' </summary>
    Private Function as_GetValue(strQuery As String, con As OleDbConnection) As Object
        On Error Resume Next
        as_GetValue = Nothing
        Dim cmdcheck As New OleDbCommand
        ' A closed connection is opened here and left open afterwards.
        If con.State = ConnectionState.Closed Then
            con.Open()
        End If
        cmdcheck = New OleDbCommand(strQuery, con)
        as_GetValue = cmdcheck.ExecuteScalar
        cmdcheck.Dispose()
    End Function

    ''' <summary>
    ''' Applies each "+"-separated discount to the amount left after the discounts to its right.
    ''' Example: "10+5" leaves 95 after 5%, then 85.5 after 10%, and returns "14.5".
    ''' </summary>
    Private Function MultiDisc(tar As String) As String
        On Error Resume Next
        On Error Resume Next
        Dim a1, a2, a3, a4, j4, j3 As Object
        Dim asK As Double
        Dim i As Object
        j3 = Len(tar)
        a3 = 100
        asK = 100
        Do While j3 > 0
            ' Scans backwards for the last "+". If none is found, the loop ends with i at 0, so
            ' the whole remaining string is read as the final discount.
            For i = j3 To 1 Step -1
                a4 = Mid(tar, i, 1)
                If a4 = "+" Then
                    Exit For
                End If
            Next
            a1 = Val(Right(tar, j3 - i))
            a2 = (a3 * a1) / 100
            j4 = a3 - a2
            asK = j4
            If a4 = "+" Then
                tar = Left(tar, i - 1)
                j3 = Len(tar)
                a3 = asK
            Else
                tar = ""
                Exit Do
            End If
        Loop
        ' An empty string skips the loop, so asK stays 100 and "0.0" is returned.
        Return Format(100 - asK, "#######0.0###")
    End Function
    ''' <summary>
    ''' There is no error trap here, so a failing statement raises an exception to the caller. The
    ''' connection must already be open.
    ''' </summary>
    Private Sub asRunInsertUpdateQuery(asQuery As String, asCon As OleDbConnection)
        Dim Cmn As New OleDbCommand(asQuery, asCon)
        Cmn.ExecuteNonQuery()
        Cmn.Dispose()
    End Sub
    ''' <summary>
    ''' Returns "__" when no tax-exclusive rate can be derived. Otherwise it returns the
    ''' tax-exclusive figure formatted by as_DecimalUpto24Num with decimalupto places.
    ''' </summary>
    Private Function SaleRateInclusiveRateSale(QTax As String, QRate As Double, Product As Long, batch As String, PartyAC As Long, ByVal QMrp As Double, ByVal asCon As OleDbConnection, decimalupto As Long) As String
        On Error Resume Next
        Dim Dt0 As New DataTable
        ' Any empty or zero key input returns the "__" sentinel straight away.
        If QTax = "" Then
            Return "__"
        End If
        If QRate = 0 Then
            Return "__"
        End If
        If Product = 0 Then
            Return "__"
        End If
        If batch = "" Then
            Return "__"
        End If
        If PartyAC = 0 Then
            Return "__"
        End If
        Dim BillOn000 As Object = QMrp
        Dim BillOn As String = ""
        Dim Str0 As String = ""
        Dim Dt2 As New DataTable
        Dim Da0 As New OleDbDataAdapter
        ' Rows are sorted by orderby descending, and only the first row's inclusive flags are
        ' checked.
        Str0 = "select taxplan.* from taxplan where taxname=? order by orderby desc"
        Da0 = New OleDbDataAdapter(Str0, asCon)
        Da0.SelectCommand.Parameters.AddWithValue("?", LTrim(RTrim(QTax)))
        Da0.Fill(Dt2)
        If Dt2.Rows.Count = 0 Then Return "__"
        If Dt2.Rows(0)("InclusiveInSaleRate") = True Then
            Dim Dt4 As New DataTable
            ' If the party row is missing, the failing read is skipped, BillOn stays empty and
            ' SaleRate is used.
            Str0 = "select party.billingon from party where pcode=" & PartyAC
            Da0 = New OleDbDataAdapter(Str0, asCon)
            Da0.Fill(Dt4)
            BillOn = Dt4.Rows(0)("BILLINGON")
            If BillOn = "" Then
                BillOn = "SaleRate"
            End If
            Dim Product1 As Object = 0
            Product1 = Product
            ' The party's billingon value is used as the stock column name, so it must name a real
            ' column.
            Str0 = "select stock." & LTrim(RTrim(BillOn)) & " as BillMy from stock where (pno1=" & LTrim(RTrim(Str$(Product1))) & " and batchno=?)"
            Da0 = New OleDbDataAdapter(Str0, asCon)
            Da0.SelectCommand.Parameters.AddWithValue("?", LTrim(RTrim(batch)))
            Da0.Fill(Dt0)
            If Dt0.Rows.Count > 0 Then
            Else
                Return "__"
            End If
            Dim BillMy As Object = Dt0.Rows(0)("BillMy")
            Dim BillOn1 As Object = QRate
            ' The rate is only converted when the passed rate equals the stored one. Otherwise
            ' execution falls through to the MRP check.
            If BillOn1 = BillMy Then
                Dim ss As Object = BillOn1
                Dim Tax As String = QTax
                Dim aTax As Object

                BillOn000 = Val(QMrp)
                If BillOn1 <= 0 Then
                    Return "__"
                End If
                ss = BillOn1
                ss = Sk_RateWithoutTax_250310(Val(ss), QTax, Val(BillOn000), asCon)
                aTax = Val(ss)
                Return as_DecimalUpto24Num(aTax, decimalupto)
            End If
        End If
        ' This branch compares the passed MRP with the stock Mrp column and converts through
        ' Sk_RateWithoutTax instead.
        If Dt2.Rows(0)("InclusiveInMrp") = True Then
            Dim PartyAC1 As Object = 0
            PartyAC1 = PartyAC
            BillOn = "Mrp"

            Dim Product1 As Object = 0
            Product1 = Product
            Str0 = "select stock." & LTrim(RTrim(BillOn)) & " as BillMy from stock where (pno1=" & LTrim(RTrim(Str$(Product1))) & " and batchno=?)"
            Dt0 = New DataTable
            Da0 = New OleDbDataAdapter(Str0, asCon)
            Da0.SelectCommand.Parameters.AddWithValue("?", LTrim(RTrim(batch)))
            Da0.Fill(Dt0)
            If Dt0.Rows.Count > 0 Then
            Else
                Return "__"
            End If
            Dim BillMy As Object = Dt0.Rows(0)("BillMy")
            Dim BillOn1 As Object = Val(QMrp)
            If BillOn1 = BillMy Then
                Dim ss As Object = BillOn1
                Dim Tax As String = QTax
                Dim aTax As Object
                BillOn000 = Val(QMrp)
                If BillOn1 <= 0 Then
                    Return "__"
                End If
                ss = BillOn1
                ss = Sk_RateWithoutTax(ss, QTax, asCon)
                aTax = Val(ss)
                Return as_DecimalUpto24Num(aTax, decimalupto)
            End If
        End If

        ' Reached when neither flag is set or neither stored value matches.
        Return "__"

    End Function

End Class
End Namespace

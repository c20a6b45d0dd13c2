' Helpers for converting orders to sales: one formats a number to a chosen count of decimals, two
' back tax out of a rate using the Taxplan rows of a named plan, and one works out a product's
' free quantity from the scheme table. The tax routines walk the plan rows in turn and keep a
' running tax total, so later rows can be charged on the tax already added. The scheme routine
' reads the best matching scheme row and scales it by the ordered quantity. Every method uses On
' Error Resume Next, so a failing statement is skipped and the result is built from whatever
' values were already set.
Imports pmsCommonNet4.ERPGbl
Imports pmsEssGbNet4
Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale

    ''Function To Convert Double Value to String with D.P

    Private Function as_DecimalUpto24Num(ByRef target As Object, ByVal ParamValue As Long) As String
        On Error Resume Next

        Dim Customeget, iget, nget, kget As Object


        If ParamValue = 4 Then
            Return Format(target, "########0.0000")
        ElseIf ParamValue = 3 Then
            Return Format(target, "########0.000")
        ElseIf ParamValue = 5 Then
            Return Format(target, "########0.00000")
        ElseIf ParamValue = 6 Then
            Return Format(target, "########0.000000")
        Else
            Return Format(target, "########0.00")
        End If

    End Function

    ''' <summary>
    ''' Treats P_Rate as tax-inclusive and subtracts the tax of each plan row whose TaxOnRate is
    ''' "1". For example, rate 118 with one 18% row gives a base of 118/118*100 = 100, a tax of
    ''' 18.00, and a return of "100.00".
    ''' </summary>
    Private Function Sk_RateWithoutTax(ByRef P_Rate As Object, ByRef P_TaxPlan As Object, ByVal g_con As OleDb.OleDbConnection) As Object
        On Error Resume Next
        On Error Resume Next
        Dim RateWithTax As Object
        Dim taxamt, rate_withoutS_Tax As Object
        Dim iget, nget, kget As Object
        Dim mDatarow As Object
        Dim dt As New DataTable
        Dim adp As New OleDb.OleDbDataAdapter
        Dim cmd As OleDb.OleDbCommand
        Dim bTaxAmt As Object
        Dim taxper As Object
        Dim lessamt As Object
        Dim Amount As Object
        Dim bTaxAmt1 As Object
        Dim tottax As Object

        tottax = 0
        adp = New OleDb.OleDbDataAdapter("Select * From Taxplan Where Taxname = ?", g_con)
        adp.SelectCommand.Parameters.AddWithValue("?", Convert.ToString(P_TaxPlan))
        adp.Fill(dt)
        adp.Dispose()


        ' With no rows for the plan, tottax stays 0 and the rate comes back unchanged, formatted
        ' to two decimals.
        kget = dt.Rows.Count
        If kget > 0 Then

            For mloop As Long = 0 To dt.Rows.Count - 1

                bTaxAmt = 0

                ' An empty Percent or LessPerOnAmt is taken as 0.
                If dt.Rows(mloop).Item("Percent") <> "" Then
                    taxper = CType(dt.Rows(mloop).Item("Percent"), Object)
                Else
                    taxper = 0
                End If

                If dt.Rows(mloop).Item("LessPerOnAmt") <> "" Then
                    lessamt = Format(CType(dt.Rows(mloop).Item("LessPerOnAmt"), Object), "########0.00")
                Else
                    lessamt = 0
                End If



                ' A row with CalculateOn "2" and TaxSur "1" clears the running total, so tax from
                ' earlier rows no longer counts toward the amount subtracted at the end.
                If dt.Rows(mloop).Item("CalculateOn") = "2" And dt.Rows(mloop).Item("TaxSur") = "1" Then
                    tottax = 0
                End If


                If dt.Rows(mloop).Item("TaxOnRate") = "1" Then
                    Amount = (Val(P_Rate) / (100 + Val(taxper)) * 100)

                    ' LessPerOnAmt takes that percent off the base before tax is charged. With a
                    ' base of 100 and 10, the base becomes 90, and an 18% rate then gives 16.20.
                    If Val(lessamt) > 0 Then
                        bTaxAmt = Val(Amount) * Val(lessamt) / 100
                        bTaxAmt = Format(Val(bTaxAmt), "########0.00")

                    End If


                    Amount = Val(Amount) - Val(bTaxAmt)

                    ' Adding the running total charges this row on earlier tax as well.
                    Amount = Val(Amount) + Val(tottax)
                    ' When TaxSur is 2, the base is only the tax gathered so far. For example, 18
                    ' of tax with a 10% surcharge adds 1.80, so a rate of 118 returns "98.20".
                    If dt.Rows(mloop).Item("TaxSur") = 2 Then
                        Amount = tottax
                    End If

                    bTaxAmt = Val(Amount) * Val(taxper) / 100
                    bTaxAmt = Format(Val(bTaxAmt), "########0.00")


                    ' Each row's tax is rounded to two places before it is added, so the total is
                    ' a sum of rounded amounts.
                    tottax = Val(tottax) + Val(bTaxAmt)

                End If


            Next mloop

        End If
        dt.Clear()
        dt.Dispose()

        rate_withoutS_Tax = Val(P_Rate) - Val(tottax)

        Return Format(Val(rate_withoutS_Tax), "########0.00")

    End Function


    ''' <summary>
    ''' Takes the Taxplan rows in orderby order and picks each row's base by TaxOnRate: "1" uses the
    ''' rate, "2" uses the MRP, and "3" uses the MRP with the row's percent backed out. Unlike the
    ''' routine above, it does not round each row's tax.
    ''' </summary>
    Private Function Sk_RateWithoutTax_250310(ByVal P_Rate As Double, ByVal P_TaxPlan As String, ByVal P_Mrp As Double, ByVal asCon As OleDb.OleDbConnection) As String
        On Error Resume Next
        Dim RateWithTax As Object
        Dim taxamt, rate_withoutS_Tax As Object
        Dim iget, nget, kget As Object
        Dim mDatarow As Object
        Dim dt As New DataTable
        Dim adp As New OleDb.OleDbDataAdapter
        Dim cmd As OleDb.OleDbCommand
        Dim bTaxAmt As Object
        Dim taxper As Object
        Dim lessamt As Object
        Dim Amount As Object
        Dim bTaxAmt1 As Object
        Dim tottax As Object


        Dim mSelectAmt As Object


        Dim mMrp As Object

        Dim mTotTax, mBaseAmt_With_Tax As Object
        Dim mTotTax_Without_Surcharge As Object
        tottax = 0

        Dim strQuery As String = ""

        strQuery = "Select * From Taxplan Where Taxname = ? Order By [orderby]"

        adp = New OleDb.OleDbDataAdapter(strQuery, asCon)
        ' A Nothing plan name is passed as an empty string.
        adp.SelectCommand.Parameters.AddWithValue("?", If(P_TaxPlan, ""))
        adp.Fill(dt)
        adp.SelectCommand.Dispose()
        adp.Dispose()


        kget = dt.Rows.Count
        If kget > 0 Then

            For Each dr As DataRow In dt.Rows

                bTaxAmt = 0

                If dr("Percent") <> "" Then
                    taxper = CType(dr("Percent"), Object)
                Else
                    taxper = 0
                End If


                If dr("LessPerOnAmt") <> "" Then
                    lessamt = Format(CType(dr("LessPerOnAmt"), Object), "########0.00")
                Else
                    lessamt = 0
                End If

                If dr("CalculateOn") = "2" And dr("TaxSur") = "1" Then
                    tottax = 0
                End If

                If dr("TaxOnRate") = "1" Then
                    mSelectAmt = P_Rate
                End If

                If dr("TaxOnRate") = "2" Then
                    mSelectAmt = P_Mrp
                End If


                If dr("TaxOnRate") = "3" Then
                    ' For example, an MRP of 112 with a 12% rate gives a base of 100.
                    mSelectAmt = (Val(P_Mrp) / (100 + Val(taxper)) * 100)
                End If

                If Val(lessamt) > 0 Then

                    bTaxAmt = Val(mSelectAmt) * Val(lessamt) / 100
                    bTaxAmt = Format(Val(bTaxAmt), "########0.00")
                End If

                mSelectAmt = Val(mSelectAmt) - Val(bTaxAmt)

                mSelectAmt = Val(mSelectAmt) + Val(tottax)


                ' A surcharge row with CalculateOn "1" is charged on the running total. Any other
                ' CalculateOn uses the tax saved from the orderby 1 row.
                If dr("TaxSur") = 2 Then


                    If dr("CalculateOn") = "1" Then
                        mSelectAmt = tottax
                    Else
                        mSelectAmt = bTaxAmt1
                    End If


                End If


                bTaxAmt = Val(mSelectAmt) * Val(taxper) / 100

                tottax = Val(tottax) + Val(bTaxAmt)

                ' Keeps the tax of the orderby 1 row for the surcharge rows that follow it.
                If dr("orderby") = 1 Then
                    bTaxAmt1 = Val(bTaxAmt)
                End If

                ' Tax charged on the rate is totalled apart from tax charged on the MRP, because
                ' the two are removed from the rate in different ways below.
                If dr("TaxOnRate") = "1" Then
                    mTotTax_Without_Surcharge = Val(mTotTax_Without_Surcharge) + Val(bTaxAmt)
                Else
                    mBaseAmt_With_Tax = Val(mBaseAmt_With_Tax) + Val(bTaxAmt)
                End If

            Next

        End If

        ' MRP-based tax is subtracted from the rate directly.
        If Val(mBaseAmt_With_Tax) > 0 Then
            mTotTax = P_Rate - Val(mBaseAmt_With_Tax)
        Else
            mTotTax = P_Rate
        End If


        ' Rate-based tax is removed by scaling instead. For example, rate 118 with one 18% rate
        ' row gives 21.24 of tax, and 118/(118+21.24)*118 = 100.
        If Val(mTotTax_Without_Surcharge) > 0 Then
            mTotTax = ((Val(mTotTax) / (Val(mTotTax) + Val(mTotTax_Without_Surcharge))) * Val(mTotTax))
        End If

        ' The Double result comes back as text without fixed decimals.
        Return Val(mTotTax)

    End Function

#Region "Party Product Scheme"
    ''' <summary>
    ''' Finds the free quantity for product P_PCODE/P_Pno at quantity P_Qty. Only scheme rows whose
    ''' Scheme1 threshold is at or below P_Qty are read, and the highest threshold (row 0 after
    ''' sorting DESC) wins. Scheme2 counts when pnofrom equals P_Pno, and Scheme3 counts when
    ''' pnofrom1 does. With Scheme1 10, Scheme2 1 and a quantity of 25, whole multiples give 2, a
    ''' nonzero P_Fraction gives 2.5, and P_Rtype 1 returns "10+2".
    ''' </summary>
    Private Function Sk_PartyProductScheme(ByVal asCon As OleDb.OleDbConnection,
ByVal P_PCODE As Long, ByVal P_Pno As Long, ByVal P_Qty As Double, ByVal P_Date As Date,
Optional ByVal P_Fraction As Long = 0, Optional ByVal P_Rtype As Long = 0) As String

        On Error Resume Next

        Dim RetStr As String = ""
        Dim strQuery As String
        Dim dt As New DataTable

        Dim Scheme1 As Integer = 0
        Dim Scheme2 As Integer = 0
        Dim Scheme3 As Integer = 0


        Dim mSchemeAmt As Double = 0

        ' A dated search runs first, matching rows whose [from]..[To] range holds P_Date. The
        ' dates are compared as yyyy-MM-dd text.
        If IsDate(P_Date) = True Then


            strQuery = "Select * From scheme Where " & _
                       "Pcode = (" & P_PCODE & ") And Pnoon = (" & P_Pno & ") And [from] <= '" & Format(P_Date, "yyyy-MM-dd") & "' And [To] >= '" & Format(P_Date, "yyyy-MM-dd") & "' And " & _
                       "Scheme1 <= (" & P_Qty & ") Order By Scheme1 DESC"


            dt = asFillDataTable(strQuery, asCon)

            If dt.Rows.Count > 0 Then

                ' A threshold or free amount that is zero or negative is taken as 0.
                If dt.Rows(0).Item("scheme1") > 0 Then
                    Scheme1 = dt.Rows(0).Item("Scheme1")
                Else
                    Scheme1 = 0
                End If


                If dt.Rows(0).Item("scheme2") > 0 Then
                    Scheme2 = dt.Rows(0).Item("Scheme2")
                Else
                    Scheme2 = 0
                End If


                If dt.Rows(0).Item("scheme3") > 0 Then
                    Scheme3 = dt.Rows(0).Item("Scheme3")
                Else
                    Scheme3 = 0
                End If


                If dt.Rows(0).Item("pnofrom") = Val(P_Pno) Then
                    mSchemeAmt = Val(mSchemeAmt) + Val(Scheme2)
                End If

                If dt.Rows(0).Item("pnofrom1") = Val(P_Pno) Then
                    mSchemeAmt = Val(mSchemeAmt) + Val(Scheme3)
                End If

                If P_Fraction > 0 Then


                    ' Fraction mode gives free quantity in proportion to P_Qty, rounded to one
                    ' decimal.
                    mSchemeAmt = (Val(mSchemeAmt) / Scheme1) * Val(P_Qty)

                    mSchemeAmt = Format(Val(mSchemeAmt), "########0.0")


                Else
                    Dim mQty As Double

                    mQty = Val(P_Qty) / Val(Scheme1)

                    ' Otherwise only whole multiples of the threshold count, because Fix drops the
                    ' remainder.
                    mQty = Fix(Val(mQty))

                    mSchemeAmt = Val(mSchemeAmt) * Val(mQty)
                End If

                If P_Rtype = 1 Then
                    RetStr = Val(Scheme1) & "+" & Val(mSchemeAmt)
                Else
                    RetStr = Val(mSchemeAmt)
                End If


            End If


            dt = New DataTable

            ' Undated schemes, with both [from] and [To] null, are tried only when the dated
            ' search set nothing.
            If LTrim(RTrim(RetStr)) = "" Then
                strQuery = "Select * From scheme Where " & _
                          "Pcode = (" & P_PCODE & ") And Pnoon = (" & P_Pno & ") And " & _
                          "Scheme1 <= (" & P_Qty & ") And [from] is Null And [To] is Null Order By Scheme1 DESC"


                dt = asFillDataTable(strQuery, asCon)

                If dt.Rows.Count > 0 Then

                    If dt.Rows(0).Item("scheme1") > 0 Then
                        Scheme1 = dt.Rows(0).Item("Scheme1")
                    Else
                        Scheme1 = 0
                    End If


                    If dt.Rows(0).Item("scheme2") > 0 Then
                        Scheme2 = dt.Rows(0).Item("Scheme2")
                    Else
                        Scheme2 = 0
                    End If


                    If dt.Rows(0).Item("scheme3") > 0 Then
                        Scheme3 = dt.Rows(0).Item("Scheme3")
                    Else
                        Scheme3 = 0
                    End If


                    If dt.Rows(0).Item("pnofrom") = Val(P_Pno) Then
                        mSchemeAmt = Val(mSchemeAmt) + Val(Scheme2)
                    End If

                    If dt.Rows(0).Item("pnofrom1") = Val(P_Pno) Then
                        mSchemeAmt = Val(mSchemeAmt) + Val(Scheme3)
                    End If


                    If P_Fraction > 0 Then


                        mSchemeAmt = (Val(mSchemeAmt) / Scheme1) * Val(P_Qty)

                        mSchemeAmt = Format(Val(mSchemeAmt), "########0.0")


                    Else
                        Dim mQty As Double

                        mQty = Val(P_Qty) / Val(Scheme1)

                        mQty = Fix(Val(mQty))

                        mSchemeAmt = Val(mSchemeAmt) * Val(mQty)
                    End If


                    If P_Rtype = 1 Then
                        RetStr = Val(Scheme1) & "+" & Val(mSchemeAmt)
                    Else
                        RetStr = Val(mSchemeAmt)
                    End If

                End If
            End If

            dt.Dispose()
        Else

            ' This branch leaves out any date condition, so dated and undated schemes are both
            ' considered.
            strQuery = "Select * From scheme Where " & _
                     "Pcode = (" & P_PCODE.ToString & ") And Pnoon = (" & P_Pno.ToString & ") And " & _
                     "Scheme1 <= (" & P_Qty.ToString & ") Order By Scheme1 DESC"

            dt = New DataTable

            dt = asFillDataTable(strQuery, asCon)

            If dt.Rows.Count > 0 Then

                If dt.Rows(0).Item("scheme1") > 0 Then
                    Scheme1 = dt.Rows(0).Item("Scheme1")
                Else
                    Scheme1 = 0
                End If


                If dt.Rows(0).Item("scheme2") > 0 Then
                    Scheme2 = dt.Rows(0).Item("Scheme2")
                Else
                    Scheme2 = 0
                End If


                If dt.Rows(0).Item("scheme3") > 0 Then
                    Scheme3 = dt.Rows(0).Item("Scheme3")
                Else
                    Scheme3 = 0
                End If


                If dt.Rows(0).Item("pnofrom") = Val(P_Pno) Then
                    mSchemeAmt = Val(mSchemeAmt) + Val(Scheme2)
                End If

                If dt.Rows(0).Item("pnofrom1") = Val(P_Pno) Then
                    mSchemeAmt = Val(mSchemeAmt) + Val(Scheme3)
                End If


                If P_Fraction > 0 Then


                    mSchemeAmt = (Val(mSchemeAmt) / Scheme1) * Val(P_Qty)

                    mSchemeAmt = Format(Val(mSchemeAmt), "########0.0")


                Else
                    Dim mQty As Double

                    mQty = Val(P_Qty) / Val(Scheme1)

                    mQty = Fix(Val(mQty))

                    mSchemeAmt = Val(mSchemeAmt) * Val(mQty)
                End If

                If P_Rtype = 1 Then
                    RetStr = Val(Scheme1) & "+" & Val(mSchemeAmt)
                Else
                    RetStr = Val(mSchemeAmt)
                End If

            End If
        End If

        ' When no scheme row matched, an empty string is returned.
        Return RetStr

    End Function
#End Region

End Class
End Namespace

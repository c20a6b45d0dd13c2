' Computes item tax amounts and tax-exclusive rates from the rows of a named tax plan read over an
' OleDb connection. It also lists the results of a factory-wise order import in a grid on this
' form. Both tax methods walk the plan's rows in orderby sequence, because later rows can be
' levied on tax accumulated by earlier ones. asCalTaxAmt also hands back each taxed row's base,
' percent, amount and gsttype through a ByRef string. The Make Order button fills dg2 from the
' import's "|PMS|"-separated entries and shows pnlOrderInDetails, which a click on Label16 hides
' again.
Namespace pmsCommonNet4
Partial Public Class pmsCalvotix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Panel that pops up with the import results; shown by the Make Order handler and hidden by
    ''' Label16.
    ''' </summary>
    Friend WithEvents pnlOrderInDetails As System.Windows.Forms.Panel
    ''' <summary>
    ''' Four-column grid of import results, emptied and refilled on every Make Order run.
    ''' </summary>
    Friend WithEvents dg2 As System.Windows.Forms.DataGridView
    Friend WithEvents lblImortDetails As System.Windows.Forms.Label

    ''' <summary>
    ''' Sums tax over the plan's rows. With acname = 0 the result is tmtaxsur, the running total of
    ''' tax-on-amount and surcharge rows; with acname &gt; 0 it is only the tax of rows whose
    ''' account equals acname. GSTValues receives one "base;percent;tax;gsttype" entry per row with
    ''' a nonzero percent, joined by "|PMS|". A positive ddd replaces the percentage discount from
    ''' Dis1, and RsDis is added on top.
    ''' </summary>
    Private Function asCalTaxAmt(ByVal asCon As OleDb.OleDbConnection, ByVal P_Taxper As String, ByVal Qty1 As Double, ByVal Rate1 As Double, ByVal Mrp1 As Double, ByVal Free1 As Double, ByVal Dis1 As Double, Optional ByVal Addl As Double = 0, Optional ByVal acname As Integer = 0, Optional ByVal ddd As Double = 0, Optional ByVal RsDis As Double = 0, Optional ByRef GSTValues As String = "") As Double
        ' Any runtime error, such as a missing column or DBNull in arithmetic, lets execution go
        ' on at the next statement, so a failing step leaves earlier values in place instead of
        ' raising.
        On Error Resume Next
        Dim mytaxamt, tmtaxsur, tmtaxper, maintax, tmtaxamt As Double
        Dim srule, s1, s2, s3, s4, s5, chrgs, disc, discp, schm, taxamt, taxper, surtax As Object
        Dim GSTVal As String = ""
        Dim GstAmt As Double = 0
        Dim SgstVal As Double = 0
        Dim mainGst As Double = 0
        Dim GSTText As String = ""
        Dim da As New OleDb.OleDbDataAdapter
        Dim str As String = ""
        Dim dt As New DataTable
        maintax = 0 : tmtaxamt = 0 : tmtaxsur = 0
        Dim SrNo As Integer = 0

        str = "select taxplan.* from taxplan where (taxname = ?) order by orderby"
        da = New OleDb.OleDbDataAdapter(str, asCon)
        ' The plan name is trimmed on both sides before binding; OleDb binds the ? placeholder by
        ' position, not by the @taxname name.
        da.SelectCommand.Parameters.AddWithValue("@taxname", LTrim$(RTrim$(P_Taxper)))
        da.Fill(dt)

        Dim mm As Integer
        Dim r As Integer
        ' An unknown plan yields 0 and leaves GSTValues untouched.
        If dt.Rows.Count <= 0 Then
            Return 0
        End If
        ' When an account is given, the plan must have at least one row posting to it; otherwise
        ' the function ends with 0 before any tax is computed.
        If acname > 0 Then
            SrNo = 0
            For mm = 0 To dt.Rows.Count - 1
                If dt.Rows(mm).Item("account") = acname Then
                    SrNo = SrNo + 1
                End If
            Next
            If SrNo = 0 Then
                asCalTaxAmt = 0
                Exit Function
            End If
        End If
        For r = 0 To dt.Rows.Count - 1
            srule = dt.Rows(r).Item("taxsur")
            s1 = dt.Rows(r).Item("afterbefore")
            s2 = dt.Rows(r).Item("taxonrate")
            s3 = dt.Rows(r).Item("taxonfree")
            s4 = dt.Rows(r).Item("calculateon")
            s5 = dt.Rows(r).Item("LessPerOnAmt")

            ' taxonrate picks the base: 1 uses Rate1 and is the only case with a discount, 2 uses
            ' Mrp1, 3 strips the row's own percent out of Mrp1. taxonfree adds Free1 to the
            ' quantity. Example: Rate1 100, Qty1 2, Dis1 10 gives chrgs 200 and discp 20.00.
            If s2 = 1 Then
                If s3 = False Then
                    chrgs = Rate1 * Qty1
                    disc = Rate1 * Qty1
                Else
                    chrgs = Rate1 * (Qty1 + Free1)
                    disc = Rate1 * (Qty1 + Free1)
                End If
                If ddd > 0 Then
                    discp = ddd
                Else
                    ' The percentage discount is rounded to two decimals through a formatted
                    ' string.
                    discp = Format((disc * Dis1 / 100), "#########0.00")
                End If
                If RsDis > 0 Then
                    discp = discp + RsDis
                End If
            Else
                If s2 = 2 Then
                    If s3 = False Then
                        chrgs = Mrp1 * Qty1
                    Else
                        chrgs = Mrp1 * (Qty1 + Free1)
                    End If
                    discp = 0
                Else
                    If s2 = 3 Then
                        If s3 = False Then
                            ' Back-calculates a pre-tax price from a tax-inclusive MRP: Mrp1 118,
                            ' percent 18, Qty1 1 gives 100/118*118 = 100.
                            chrgs = (100 / (100 + Val(dt.Rows(r).Item("percent")))) * Mrp1 * Qty1
                        Else
                            chrgs = (100 / (100 + Val(dt.Rows(r).Item("percent")))) * Mrp1 * (Qty1 + Free1)
                        End If
                        discp = 0
                    End If
                End If
            End If
            ' calculateon 2 taxes the plain base; any other value adds tmtaxsur, the tax so far,
            ' so the row is levied on tax too. After a 9% row gave 16.2, a later row with
            ' calculateon 1 starts from 200 + 16.2.
            If s4 = 2 Then
                chrgs = chrgs
            Else
                chrgs = chrgs + tmtaxsur
            End If
            ' LessPerOnAmt abates the base by that percentage before tax, e.g. 40 on 200 leaves
            ' 120.
            If s5 <> 0 Then
                chrgs = chrgs - (chrgs * s5 / 100)
            End If
            ' Addl is a per-unit extra for rate-based rows, scaled by Qty1 without free units.
            If s2 = 1 Then
                If Not Addl = 0 Then
                    chrgs = chrgs + (Addl * Qty1)
                End If
            End If
            If schm > 0 Then
                discp = discp - (discp * schm / 100)
            End If
            Dim PercentGst As Double
            PercentGst = 0
            taxamt = 0
            ' tmtaxper and taxper restart from this row's base on every pass.
            tmtaxper = chrgs
            taxper = tmtaxper
            ' Rows whose percent is zero or non-numeric add no tax and no GSTValues entry.
            If Not Val(dt.Rows(r).Item("percent")) = 0 Then
                ' taxsur 2 rows are surcharges: their base is maintax, the first tax total
                ' captured, when calculateon is 2, otherwise surtax, the tax accumulated so far.
                If dt.Rows(r).Item("taxsur") = 2 Then
                    If s4 = 2 Then
                        taxper = maintax
                    Else
                        taxper = surtax
                    End If
                End If
                ' afterbefore 1 deducts the discount before applying the percent: base 200, discp
                ' 20 at 9% gives 16.2, with 180 recorded as the GST base.
                If dt.Rows(r).Item("afterbefore") = 1 Then
                    ' taxsur 3 rows add to mytaxamt and lower tmtaxper instead of adding to
                    ' tmtaxsur, so they reach neither the returned total nor the account total.
                    If dt.Rows(r).Item("taxsur") = 3 Then ' Surcharge on amount
                        PercentGst = surtax - PercentGst + (((taxper - discp) * dt.Rows(r).Item("percent")) / 100)
                        GstAmt = taxper - discp
                        mytaxamt = mytaxamt + (((taxper - discp) * dt.Rows(r).Item("percent")) / 100)
                        mainGst = mytaxamt
                        tmtaxper = tmtaxper - (((taxper - discp) * dt.Rows(r).Item("percent")) / 100)
                    Else ' Surcharge on tax
                        ' PercentGst is still 0 here, so surtax, tmtaxsur and tmtaxper each grow
                        ' by this row's tax.
                        surtax = surtax - PercentGst + (((taxper - discp) * dt.Rows(r).Item("percent")) / 100)
                        GstAmt = taxper - discp
                        tmtaxsur = tmtaxsur + (((taxper - discp) * dt.Rows(r).Item("percent")) / 100)
                        taxamt = (((taxper - discp) * dt.Rows(r).Item("percent")) / 100)
                        mainGst = taxamt
                        tmtaxper = tmtaxper + (((taxper - discp) * dt.Rows(r).Item("percent")) / 100)
                    End If
                Else
                    If dt.Rows(r).Item("taxsur") = 3 Then 'surcharge on amount
                        PercentGst = surtax - PercentGst + (((taxper - discp) * dt.Rows(r).Item("percent")) / 100)
                        GstAmt = taxper - discp
                        mytaxamt = mytaxamt + (((taxper - discp) * dt.Rows(r).Item("percent")) / 100)
                        mainGst = mytaxamt
                        tmtaxper = tmtaxper - (((taxper - discp) * dt.Rows(r).Item("percent")) / 100)
                    Else 'surcharge on tax
                        surtax = surtax - PercentGst + ((taxper * dt.Rows(r).Item("percent")) / 100)
                        GstAmt = taxper
                        tmtaxsur = tmtaxsur + ((taxper * dt.Rows(r).Item("percent")) / 100)
                        taxamt = ((taxper * dt.Rows(r).Item("percent")) / 100)
                        mainGst = taxamt
                        tmtaxper = tmtaxper + ((taxper * dt.Rows(r).Item("percent")) / 100)
                    End If
                End If
                ' maintax latches the running total the first time it is nonzero, so later
                ' surcharges with calculateon 2 see only the first tax.
                If maintax = 0 Then
                    maintax = tmtaxsur
                End If
                ' For taxsur 3 rows the tax field is the cumulative mytaxamt. Two 9% rows on base
                ' 180 with calculateon 2 produce two entries of "180;9;16.2;" plus each row's
                ' gsttype.
                If GSTVal = "" Then
                    GSTVal = GstAmt.ToString & ";" & dt.Rows(r).Item("percent").ToString & ";" & mainGst.ToString & ";" & dt.Rows(r).Item("gsttype")
                Else
                    GSTVal = GSTVal & "|PMS|" & GstAmt.ToString & ";" & dt.Rows(r).Item("percent").ToString & ";" & mainGst.ToString & ";" & dt.Rows(r).Item("gsttype")
                End If
                If dt.Rows(r).Item("taxsur") = 1 Then ' surcharge on tax
                    taxper = tmtaxper
                Else
                    If dt.Rows(r).Item("taxsur") = 3 Then
                        taxper = tmtaxper
                    End If
                End If
                ' Only rows posting to acname feed tmtaxamt; taxsur 3 rows add 0 because taxamt
                ' stays 0 for them.
                If dt.Rows(r).Item("account") = acname Then
                    tmtaxamt = tmtaxamt + taxamt
                End If
            End If
        Next
        If Val(tmtaxsur) = 0 Then
            tmtaxsur = 0
        End If
        GSTValues = GSTVal
        ' In the two-row example the result is 32.4 with acname 0, or 16.2 when acname matches
        ' just one of the rows.
        If acname > 0 Then
            Return Val(tmtaxamt)
        Else
            Return tmtaxsur
        End If
ErrorClear:
        mytaxamt = 0 : tmtaxsur = 0 : tmtaxper = 0 : maintax = 0 : tmtaxamt = 0
        srule = Nothing : s1 = Nothing : s2 = Nothing : s3 = Nothing : s4 = Nothing : s5 = Nothing : chrgs = Nothing : disc = Nothing
        discp = Nothing : schm = Nothing : taxamt = Nothing : taxper = Nothing : surtax = Nothing
        GSTVal = Nothing : GstAmt = 0 : SgstVal = 0 : mainGst = 0 : GSTText = Nothing
        da = Nothing : str = Nothing : dt = Nothing : SrNo = Nothing
    End Function
    ''' <summary>
    ''' Strips tax out of a tax-inclusive sale rate, returning an untyped Double. Gives 0 when the
    ''' plan's first row is not inclusive in the sale rate, and P_Rate unchanged when the plan has
    ''' no rows. Tax on the rate itself is removed proportionally, tax on MRP-based amounts by
    ''' subtraction.
    ''' </summary>
    Private Function Sk_RateWithoutTax_250310(ByVal P_Rate As Double, ByVal P_TaxPlan As String, ByVal P_Mrp As Double, ByVal asCon As OleDb.OleDbConnection)
        On Error Resume Next
        Dim dt As New DataTable
        Dim str As String = ""
        str = "Select * From Taxplan Where Taxname = ? Order By [orderby]"

        Dim Is_AfterOrBefore As Integer = 0
        Dim da As New OleDb.OleDbDataAdapter
        da = New OleDb.OleDbDataAdapter(str, asCon)
        ' A Nothing plan name is bound as an empty string.
        da.SelectCommand.Parameters.AddWithValue("@Taxname", If(P_TaxPlan, ""))

        da.Fill(dt)
        Dim Is_RowCount As Integer = 0
        Is_RowCount = dt.Rows.Count
        If Is_RowCount > 0 Then
            ' The first row's InclusiveInSaleRate flag decides for the whole plan.
            If dt.Rows(0).Item("InclusiveInSaleRate") = False Then
                Return 0
            End If
        End If
        Dim Is_FirstMainTax As Double = 0
        Dim Is_TaxPercent As Double = 0
        Dim Is_LessOnPer As Double = 0
        Dim Is_CriticalTax As Double = 0
        Dim Is_MainTaxAmount As Double = 0
        Dim Is_PercentTaxAmount As Double = 0
        Dim Is_MainTaxAmountOnRate As Double = 0
        Dim Is_MainTaxAmountOnMrp As Double = 0
        If Is_RowCount > 0 Then
            For Each dtRow As DataRow In dt.Rows
                Is_FirstMainTax = 0
                ' Blank or DBNull Percent and LessPerOnAmt count as 0; LessPerOnAmt is rounded to
                ' two decimals.
                If Not IsDBNull(dtRow("Percent")) Then
                    If dtRow("Percent") <> "" Then
                        Is_TaxPercent = dtRow("Percent")
                    Else
                        Is_TaxPercent = 0
                    End If
                Else
                    Is_TaxPercent = 0
                End If
                If Not IsDBNull(dtRow("LessPerOnAmt")) Then
                    If dtRow("LessPerOnAmt") <> "" Then
                        Is_LessOnPer = Format(dtRow("LessPerOnAmt"), "########0.00")
                    Else
                        Is_LessOnPer = 0
                    End If
                Else
                    Is_LessOnPer = 0
                End If
                ' Is_AfterOrBefore carries tax accumulated over earlier rows and is added to each
                ' base below; a CalculateOn 2, TaxSur 1 row resets it, so that row and the
                ' accumulation after it start fresh.
                If dtRow("CalculateOn") = "2" And dtRow("TaxSur") = "1" Then
                    Is_AfterOrBefore = 0
                End If
                ' TaxOnRate 1 bases tax on the rate, 2 on the MRP, 3 on the MRP with this row's
                ' percent taken out. Any other value keeps the base left by the previous row.
                If dtRow("TaxOnRate") = "1" Then
                    Is_MainTaxAmount = P_Rate
                End If
                If dtRow("TaxOnRate") = "2" Then
                    Is_MainTaxAmount = P_Mrp
                End If
                If dtRow("TaxOnRate") = "3" Then
                    Is_MainTaxAmount = Val(P_Mrp) / (100 + Val(Is_TaxPercent)) * 100
                End If
                ' Is_FirstMainTax is zeroed per row, so a row without abatement subtracts nothing.
                If Val(Is_LessOnPer) > 0 Then
                    Is_FirstMainTax = (Val(Is_MainTaxAmount) * Val(Is_LessOnPer)) / 100
                    Is_FirstMainTax = Format(Val(Is_FirstMainTax), "########0.00")
                End If
                Is_MainTaxAmount = Val(Is_MainTaxAmount) - Val(Is_FirstMainTax)
                Is_MainTaxAmount = Val(Is_MainTaxAmount) + Val(Is_AfterOrBefore)
                ' Surcharge rows are based on the accumulated tax when CalculateOn is 1, otherwise
                ' on Is_CriticalTax.
                If dtRow("TaxSur") = 2 Then
                    If dtRow("CalculateOn") = "1" Then
                        Is_MainTaxAmount = Is_AfterOrBefore
                    Else
                        Is_MainTaxAmount = Is_CriticalTax
                    End If
                End If
                Is_PercentTaxAmount = (Val(Is_MainTaxAmount)) * Val(Is_TaxPercent) / 100
                Is_AfterOrBefore = Val(Is_AfterOrBefore) + Val(Is_PercentTaxAmount)
                ' Only the row with orderby 1 sets Is_CriticalTax; a surcharge read before it sees
                ' 0.
                If dtRow("orderby") = 1 Then
                    Is_CriticalTax = Val(Is_PercentTaxAmount)
                End If
                ' Tax from rate-based rows goes to Is_MainTaxAmountOnMrp, all other tax to
                ' Is_MainTaxAmountOnRate; the two are removed differently below.
                If dtRow("TaxOnRate") = "1" Then
                    Is_MainTaxAmountOnMrp = Val(Is_MainTaxAmountOnMrp) + Val(Is_PercentTaxAmount)
                Else
                    Is_MainTaxAmountOnRate = Val(Is_MainTaxAmountOnRate) + Val(Is_PercentTaxAmount)
                End If
            Next
        End If
        Dim Is_FinalRate As Double = 0
        ' Tax on MRP-based amounts is subtracted directly: rate 110 with 21.24 tax on MRP 118
        ' gives 88.76.
        If Val(Is_MainTaxAmountOnRate) > 0 Then
            Is_FinalRate = P_Rate - Val(Is_MainTaxAmountOnRate)
        Else
            Is_FinalRate = P_Rate
        End If
        ' Tax on the rate is removed by scaling R to R*R/(R+T): rate 118 at 18% gives T 21.24 and
        ' 118*118/139.24 = 100.
        If Val(Is_MainTaxAmountOnMrp) > 0 Then
            Is_FinalRate = Val(Is_FinalRate) / (Val(Is_FinalRate) + Val(Is_MainTaxAmountOnMrp)) * Val(Is_FinalRate)
        End If
        Return Is_FinalRate
Jump1:
        dt = Nothing : str = Nothing : Is_AfterOrBefore = Nothing : da = Nothing : Is_RowCount = Nothing : Is_FirstMainTax = Nothing
        Is_TaxPercent = Nothing : Is_LessOnPer = Nothing : Is_MainTaxAmount = Nothing : Is_CriticalTax = Nothing : Is_PercentTaxAmount = Nothing
        Is_MainTaxAmountOnMrp = Nothing : Is_MainTaxAmountOnRate = Nothing : Is_FinalRate = Nothing
    End Function

    ''' <summary>
    ''' Asks for confirmation, optionally validates the factory-vehicle case, runs the factory-wise
    ''' import and lists what it returned. A Nothing result ends silently; an empty list reports
    ''' that nothing was imported.
    ''' </summary>
    Private Sub btnMakeOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeOrder.Click
        ' An entry with fewer parts than the indexes read only skips the failing assignment, so a
        ' row may be added with some cells empty.
        On Error Resume Next
        Dim msg As String = ""
        Dim Ordate As String = ""
        Ordate = Format(dtPick.Value.Date, "dd/MM/yyyy")

        msg = "Do you want to Convert in Order?"
        If MsgBox(msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = vbNo Then
            Exit Sub
        End If

        ' Validation runs only when the factory-vehicle box is ticked; a False result stops before
        ' any import.
        If cbCheckFactoryVahicle.Checked Then
            If asMakeOrderFactoryWise_Validation(1) = False Then
                Exit Sub
            End If
        End If

        Dim aList As New ArrayList
        aList = asMakeOrderFactoryWise()
        If aList Is Nothing Then Exit Sub
        If aList.Count <= 0 Then
            MsgBox("No Import made.")
            Exit Sub
        End If
        dg2.Rows.Clear()
        For i = 0 To aList.Count - 1
            ' Parts 1, 0 (or 4), 2 and 3 of each entry fill the four grid columns; s is the index
            ' of the row just added.
            Dim sp() As String = Split(aList(i), "|PMS|")
            dg2.Rows.Add()
            Dim s As Integer = dg2.Rows.Count - 1
            dg2.Rows(s).Cells(0).Value = sp(1)
            ' With cbOrdType ticked, the second column shows part 4 and its header becomes
            ' "Shift".
            If Not cbOrdType.Checked Then
                dg2.Rows(s).Cells(1).Value = sp(0)
            Else
                dg2.Rows(s).Cells(1).Value = sp(4)
            End If
            dg2.Rows(s).Cells(2).Value = sp(2)
            dg2.Rows(s).Cells(3).Value = sp(3)
        Next

        lblImortDetails.Text = "Order Import Details For Date: " & Ordate

        ' The panel is placed at fixed coordinates inside the form before it is shown.
        pnlOrderInDetails.Left = 50
        pnlOrderInDetails.Top = 90
        If cbOrdType.Checked Then
            dg2.Columns(1).HeaderText = "Shift"
        End If
        pnlOrderInDetails.Visible = True

        msg = Nothing : Ordate = Nothing : aList = Nothing
    End Sub

    ''' <summary>
    ''' Label16 acts as the close control for the results panel.
    ''' </summary>
    Private Sub Label16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label16.Click
        On Error Resume Next
        pnlOrderInDetails.Visible = False
    End Sub
End Class
End Namespace

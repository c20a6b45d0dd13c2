' These helpers serve the order-to-sale conversion: asSaleInvoice picks a sale bill series and
' claims the next free bill number in it, and DiscountMasterDistribution_ReturnVal finds the
' discount figures for a party and product. Both run their SELECTs through asFillDataTable on the
' caller's connection and read only the first row returned. asSaleInvoice reads PARTY and
' billseries to choose a series, then the given table's max csno, then probes table xxx until a
' key is unused, and inserts a row there to claim it. The discount lookup goes from the most
' specific rule to the most general and stops at the first level that returns a row. Every method
' runs under On Error Resume Next, so a failed step is skipped and the code carries on with
' whatever values are already set.
Imports System.Data.OleDb

Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale
    ''' <summary>
    ''' Fills a new DataTable from the query and returns it; the caller owns the table. When the
    ''' query fails to run, the error is skipped and the table comes back with no rows, which
    ''' callers take as "no match" and move to their next fallback.
    ''' </summary>
    Private Function asFillDataTable(ByVal Query As String, ByVal con As OleDbConnection) As DataTable
        On Error Resume Next
        Dim DataAdapter As New OleDbDataAdapter
        Dim DataTable As New DataTable
        DataAdapter = New OleDbDataAdapter(Query, con)
        DataAdapter.Fill(DataTable)
        ' Disposing the adapter does not empty the DataTable it has already filled.
        DataAdapter.Dispose()
        Return DataTable
    End Function

    ''' <summary>
    ''' Returns "seriesNumber::series::number". Example: series "A" and max csno 41 give 42; if xxx
    ''' already holds sno TabelName+"A42", the probe moves to 43 and the result is "A43::A::43".
    ''' PCODE goes through Val, so "12x" is read as 12 and "" as 0. TabelName is both the table that
    ''' is searched and the prefix of the key that is reserved.
    ''' </summary>
    Private Function asSaleInvoice(ByVal asCon As OleDbConnection, ByVal TabelName As String, ByVal PCODE As String, Optional ByVal asSeriesName As String = "") As String
        On Error Resume Next
        Dim PRINTSERIESBILL As String = ""
        Dim asPCName As String = ""
        ' The machine name is stored in the CL column of the reservation row.
        asPCName = My.Computer.Name
        Dim TODAY_DATE As Date
        TODAY_DATE = Date.Today.Date
        Dim NOW_DATE As Date
        ' Formatting to H:m:s and converting back keeps only the time of day.
        NOW_DATE = CDate(Format(Now, "H:m:s"))
        Dim firstname1 As String = TabelName
        Dim lastname As String = ""
        Dim fullname As String = ""
        Dim asNewNo As String = ""
        Dim asSeriesNameDefault As String = ""
        Dim cmd As OleDbCommand
        Dim DataAdapter As New OleDbDataAdapter
        Dim DataTable As New DataTable
        ' A series name passed by the caller skips the party-based choice completely.
        If asSeriesName <> "" Then
            asSeriesNameDefault = asSeriesName
        Else
            Dim asITaxBillType As Boolean = False
            ' IIF turns a null BSTNO into '', so the test below compares strings and never meets
            ' DBNull.
            lastname = "SELECT IIF(BSTNO IS NULL,'',BSTNO) AS VATNO  FROM PARTY WHERE PCODE=" & Val(PCODE)
            DataTable = asFillDataTable(lastname, asCon)
            If DataTable.Rows.Count > 0 Then
                ' A party with a non-empty tax number is steered to the INVOICETYPE=1 series.
                If DataTable.Rows(0)("vatno") <> "" Then
                    asITaxBillType = True
                End If
            End If
            ' Reset here so that, for a party without a tax number, the check below finds no rows
            ' and falls through to the INVOICETYPE=2 query.
            DataTable.Clear() : DataTable.Dispose() : DataTable = New DataTable
            If asITaxBillType = True Then
                lastname = "Select * from billseries where billtype='SALE' AND INVOICETYPE=1"
                DataTable = asFillDataTable(lastname, asCon)
            End If
            asSeriesNameDefault = ""
            ' Only the first row is used; no ORDER BY is given, so when several series match, the
            ' database's row order decides which one is used.
            If DataTable.Rows.Count > 0 Then
                asSeriesNameDefault = DataTable.Rows(0)("seriesname")
            End If
            ' Fallback chain: type 1 (taxed party only), then type 2, then any SALE series. The
            ' result is "" when billseries has no SALE row.
            If asSeriesNameDefault = "" Then
                lastname = "Select * from billseries where billtype='SALE' AND INVOICETYPE=2"
                DataTable.Clear() : DataTable.Dispose() : DataTable = New DataTable
                DataTable = asFillDataTable(lastname, asCon)
                If DataTable.Rows.Count > 0 Then
                    asSeriesNameDefault = DataTable.Rows(0)("seriesname")
                Else
                    asSeriesNameDefault = ""
                End If
            End If
            ' The last resort takes any SALE series, whatever its invoice type.
            If asSeriesNameDefault = "" Then
                lastname = "Select * from billseries where billtype='SALE'"
                DataTable.Clear() : DataTable.Dispose() : DataTable = New DataTable
                DataTable = asFillDataTable(lastname, asCon)
                If DataTable.Rows.Count > 0 Then
                    asSeriesNameDefault = DataTable.Rows(0)("seriesname")
                Else
                    asSeriesNameDefault = ""
                End If
            End If
        End If
        lastname = ""
        If asSeriesNameDefault <> "" Then
            ' Numbering runs per series. Quotes are doubled so that a series name containing an
            ' apostrophe still gives valid SQL.
            lastname = "Select max(csno) from " & TabelName & " where seriesname = '" & Replace(asSeriesNameDefault, "'", "''") & "'"
        Else
            ' With no series, the maximum is taken over every row of the table.
            lastname = "Select max(csno) from " & TabelName
        End If
        Dim Co As New OleDbCommand
        Co = New OleDbCommand(lastname, asCon)
        Dim dt As Object = Co.ExecuteScalar
        ' When no rows match, MAX returns DBNull, which becomes 0, so the first number is 1.
        If IsDBNull(dt) Then dt = 0
        ' Val reads the scalar as a number; a max of 41 gives "42".
        asNewNo = Val(dt) + 1
        Co.Dispose()
        fullname = asNewNo
        Dim dr As Object
        If asSeriesNameDefault <> "" Then
            ' The xxx key is table name + series + number with no separator. Example: "SALE", "A"
            ' and 42 give 'SALEA42'.
            lastname = "Select [No] from xxx where [sno]='" + TabelName + Replace(asSeriesNameDefault, "'", "''") + fullname.ToString + "'"
        Else
            lastname = "Select [No] from xxx where [sno]='" + TabelName + fullname + "'"
        End If
        cmd = New OleDbCommand(lastname, asCon)
        dr = cmd.ExecuteReader
        ' As long as a row exists the number is taken, so it is bumped and probed again. Each
        ' reader is closed before the next command runs on the same connection.
        Do Until dr.Read = False
            fullname = (Val(fullname) + 1).ToString
            dr.Close()
            If asSeriesNameDefault <> "" Then
                lastname = "Select [No] from xxx where [sno]='" + TabelName + Replace(asSeriesNameDefault, "'", "''") + fullname.ToString + "'"
            Else
                lastname = "Select [No] from xxx where [sno]='" + TabelName + fullname + "'"
            End If
            cmd = New OleDbCommand(lastname, asCon)
            dr = cmd.ExecuteReader
        Loop
        dr.Close()
        ' The new row's Sno equals the last probed key, so later calls treat this number as taken
        ' even before csno in TabelName reaches it.
        Dim MultyFullName As String = firstname1 + asSeriesNameDefault + fullname.ToString
        Dim MultyFullName1 As String = ""
        If asSeriesNameDefault <> "" Then
            MultyFullName1 = asSeriesNameDefault + fullname.ToString
        Else
            MultyFullName1 = fullname.ToString
        End If
        lastname = ""
        ' Escaped slashes keep the date as MM/dd/yyyy whatever the culture's date separator. The
        ' time is NOW_DATE turned into text by the current culture.
        lastname = "Insert into xxx ([Sno],[Name],[No],[CL],[Date],[Time])values('" & Replace(MultyFullName, "'", "''") & "','" & TabelName & "','" & Replace(MultyFullName1, "'", "''") & "','" & asPCName & "','" & Format(TODAY_DATE, "MM\/dd\/yyyy") & "','" & NOW_DATE & "')"
        cmd = New OleDbCommand(lastname, asCon)
        cmd.ExecuteNonQuery()
        ' Only the first part is trimmed. With no series the result looks like "43::::43".
        Return asSeriesNameDefault.Trim & fullname.ToString.Trim & "::" & asSeriesNameDefault & "::" & fullname.ToString
    End Function

    ''' <summary>
    ''' Returns a ListDictionary of seven Doubles: less, dis, Dis1, dis2, dis3, RsDis and disamt.
    ''' They come from the columns lessby, cash, credit, credit2, credit3, rsdis and disamt of the
    ''' first matching discount row. All seven are 0 when the product is missing or no level
    ''' matches.
    ''' </summary>
    Private Function DiscountMasterDistribution_ReturnVal(ByVal asCon As OleDbConnection, ByVal P_PCODE As Long, ByVal P_PNo1 As Long) As System.Collections.IDictionary
        On Error Resume Next
        Dim TABLE_Disc1 As New DataTable
        Dim DRDISC1 As New OleDbDataAdapter
        Dim CMD As New OleDbCommand
        ' These zeros are what is returned when no discount row is found.
        Dim Cash, Credit, Credit2, Credit3, RsDis, less, disamt As Double
        Dim pcode As Integer, pno1 As Long
        Dim asGroupName, sql As String
        Dim company As Integer
        Cash = 0 : Credit = 0 : Credit2 = 0 : Credit3 = 0 : RsDis = 0 : less = 0 : disamt = 0
        Dim Asdisc As Integer
        Asdisc = 1
        pcode = P_PCODE
        pno1 = P_PNo1

        ' The product row supplies company and groupname for the company-level and group-level
        ' lookups. If the product is missing, the method skips to discexit and returns all zeros.
        sql = "select * from product where pno1=" & pno1
        TABLE_Disc1 = asFillDataTable(sql, asCon)
        If TABLE_Disc1.Rows.Count > 0 Then
            company = TABLE_Disc1.Rows(0)("company")
            asGroupName = TABLE_Disc1.Rows(0)("groupname")
        Else
            GoTo discexit
        End If
        'party + prod
        sql = "select discount.* from discount" & _
        " where partycode = " & LTrim(RTrim(Str(pcode))) & _
            " and prodcode=" & LTrim(RTrim(Str(pno1))) & _
            " and companycode=0" & _
            " and (LEN(LTRIM(RTRIM(groupname)))=0 or Groupname Is Null)" & _
            " And FromAmt=0 And ToAmt=0 "

        ' Each level replaces TABLE_Disc1 with a fresh table from asFillDataTable; the old one is
        ' discarded first.
        TABLE_Disc1.Dispose()
        TABLE_Disc1.Clear()
        TABLE_Disc1 = New DataTable
        TABLE_Disc1 = asFillDataTable(sql, asCon)
        ' Every level requires FromAmt=0 and ToAmt=0, so rows with an amount range never match
        ' here. Unused dimensions must be 0 or an empty or null group, so a row matches only the
        ' level it was written for.
        If TABLE_Disc1.Rows.Count > 0 Then
            ' A DBNull column fails to convert to Double; the error is skipped and that figure
            ' stays 0.
            less = TABLE_Disc1.Rows(0)("lessby")
            Cash = TABLE_Disc1.Rows(0)("cash")
            Credit = TABLE_Disc1.Rows(0)("credit")
            Credit2 = TABLE_Disc1.Rows(0)("credit2")
            Credit3 = TABLE_Disc1.Rows(0)("credit3")
            RsDis = TABLE_Disc1.Rows(0)("rsdis")
            disamt = TABLE_Disc1.Rows(0)("disamt")
        Else

            'party + group
            sql = "select discount.* from discount" & _
            " where partycode = " & LTrim(RTrim(Str(pcode))) & _
                " and groupname='" & LTrim(RTrim(Replace(asGroupName, "'", "''"))) & "'" & _
                " and prodcode=0" & _
                " and companycode=0" & _
                " And FromAmt=0 And ToAmt=0"

            TABLE_Disc1.Dispose()
            TABLE_Disc1.Clear()
            TABLE_Disc1 = New DataTable
            TABLE_Disc1 = asFillDataTable(sql, asCon)
            If TABLE_Disc1.Rows.Count > 0 Then
                less = TABLE_Disc1.Rows(0)("lessby")
                Cash = TABLE_Disc1.Rows(0)("cash")
                Credit = TABLE_Disc1.Rows(0)("credit")
                Credit2 = TABLE_Disc1.Rows(0)("credit2")
                Credit3 = TABLE_Disc1.Rows(0)("credit3")
                RsDis = TABLE_Disc1.Rows(0)("rsdis")
                disamt = TABLE_Disc1.Rows(0)("disamt")
            Else

                'party + Com
                sql = "select discount.* from discount" & _
                " where partycode = " & LTrim(RTrim(Str(pcode))) & _
                    " and companycode=" & LTrim(RTrim(Str(company))) & _
                    " and (LEN(LTRIM(RTRIM(groupname)))=0 or Groupname Is Null)" & _
                    " and prodcode=0" & _
                    " And FromAmt=0 And ToAmt=0"

                TABLE_Disc1.Dispose()
                TABLE_Disc1.Clear()
                TABLE_Disc1 = New DataTable
                TABLE_Disc1 = asFillDataTable(sql, asCon)
                If TABLE_Disc1.Rows.Count > 0 Then
                    less = TABLE_Disc1.Rows(0)("lessby")
                    Cash = TABLE_Disc1.Rows(0)("cash")
                    Credit = TABLE_Disc1.Rows(0)("credit")
                    Credit2 = TABLE_Disc1.Rows(0)("credit2")
                    Credit3 = TABLE_Disc1.Rows(0)("credit3")
                    RsDis = TABLE_Disc1.Rows(0)("rsdis")
                    disamt = TABLE_Disc1.Rows(0)("disamt")
                Else

                    'state + prod
                    sql = "select discount.* from " & _
                    "discount WHERE statecode in (select state.stateno from ((" & _
                    "state left join " & _
                    "area on state.stateno = area.stateno) left join " & _
                    "district on area.areano = district.areano) left join " & _
                    "party on district.districtno = party.partydistrict where party.pcode = " & LTrim(RTrim(Str(pcode))) & ") And partycode = 0 " & _
                    " and prodcode=" & LTrim(RTrim(Str(pno1))) & _
                    " and companycode=0" & _
                    " and (LEN(LTRIM(RTRIM(groupname)))=0 or GroupName Is Null)" & _
                    " And FromAmt=0 And ToAmt=0"

                    ' The statecode subquery goes from party.partydistrict to district, to area,
                    ' to state to find the party's state. Because partycode must be 0, these
                    ' levels pick only state-wide rules, never party rules.
                    TABLE_Disc1.Dispose()
                    TABLE_Disc1.Clear()
                    TABLE_Disc1 = New DataTable
                    TABLE_Disc1 = asFillDataTable(sql, asCon)
                    If TABLE_Disc1.Rows.Count > 0 Then
                        less = TABLE_Disc1.Rows(0)("lessby")
                        Cash = TABLE_Disc1.Rows(0)("cash")
                        Credit = TABLE_Disc1.Rows(0)("credit")
                        Credit2 = TABLE_Disc1.Rows(0)("credit2")
                        Credit3 = TABLE_Disc1.Rows(0)("credit3")
                        RsDis = TABLE_Disc1.Rows(0)("rsdis")
                        disamt = TABLE_Disc1.Rows(0)("disamt")
                    Else

                        'state + party  + group
                        Dim sqlState As String
                        ' Same state subquery, but the row's groupname must equal the product's
                        ' group, trimmed, with quotes doubled.
                        sqlState = "select discount.* from " & _
                        "discount WHERE statecode in (select state.stateno from ((" & _
                        "state left join " & _
                        "area on state.stateno = area.stateno) left join " & _
                        "district on area.areano = district.areano) left join " & _
                        "party on district.districtno = party.partydistrict where party.pcode = " & LTrim(RTrim(Str(pcode))) & ") And partycode = 0 " & _
                        " and groupname='" & LTrim(RTrim(Replace(asGroupName, "'", "''"))) & "'" & _
                        " and prodcode=0" & _
                        " and companycode=0" & _
                        " And FromAmt=0 And ToAmt=0"

                        TABLE_Disc1.Dispose()
                        TABLE_Disc1.Clear()
                        TABLE_Disc1 = New DataTable
                        TABLE_Disc1 = asFillDataTable(sqlState, asCon)
                        If TABLE_Disc1.Rows.Count > 0 Then
                            less = TABLE_Disc1.Rows(0)("lessby")
                            Cash = TABLE_Disc1.Rows(0)("cash")
                            Credit = TABLE_Disc1.Rows(0)("credit")
                            Credit2 = TABLE_Disc1.Rows(0)("credit2")
                            Credit3 = TABLE_Disc1.Rows(0)("credit3")
                            RsDis = TABLE_Disc1.Rows(0)("rsdis")
                            disamt = TABLE_Disc1.Rows(0)("disamt")
                        Else


                            'state + party  + com
                            sql = "select discount.* from " & _
                            "discount WHERE statecode in (select state.stateno from ((" & _
                            "state left join " & _
                            "area on state.stateno = area.stateno) left join " & _
                            "district on area.areano = district.areano) left join " & _
                            "party on district.districtno = party.partydistrict where party.pcode = " & LTrim(RTrim(Str(pcode))) & ") And partycode = 0 and companycode=" & LTrim(RTrim(Str(company))) & _
                            " and (LEN(LTRIM(RTRIM(groupname)))=0 or GroupName Is Null) and prodcode=0" & _
                            " And FromAmt=0 And ToAmt=0 "

                            TABLE_Disc1.Dispose()
                            TABLE_Disc1.Clear()
                            TABLE_Disc1 = New DataTable
                            TABLE_Disc1 = asFillDataTable(sql, asCon)
                            If TABLE_Disc1.Rows.Count > 0 Then
                                less = TABLE_Disc1.Rows(0)("lessby")
                                Cash = TABLE_Disc1.Rows(0)("cash")
                                Credit = TABLE_Disc1.Rows(0)("credit")
                                Credit2 = TABLE_Disc1.Rows(0)("credit2")
                                Credit3 = TABLE_Disc1.Rows(0)("credit3")
                                RsDis = TABLE_Disc1.Rows(0)("rsdis")
                                disamt = TABLE_Disc1.Rows(0)("disamt")
                            Else


                                'state + party 
                                sqlState = "select discount.* from " & _
                                "discount WHERE statecode in (select state.stateno from ((" & _
                                "state left join " & _
                                "area on state.stateno = area.stateno) left join " & _
                                "district on area.areano = district.areano) left join " & _
                                "party on district.districtno = party.partydistrict where party.pcode = " & LTrim(RTrim(Str(pcode))) & _
                                ") And partycode = 0 and companycode=0 and (LEN(LTRIM(RTRIM(groupname)))=0 or groupname is null) and prodcode=0" & _
                                " And FromAmt=0 And ToAmt=0 "

                                TABLE_Disc1.Dispose()
                                TABLE_Disc1.Clear()
                                TABLE_Disc1 = New DataTable
                                TABLE_Disc1 = asFillDataTable(sqlState, asCon)
                                If TABLE_Disc1.Rows.Count > 0 Then
                                    less = TABLE_Disc1.Rows(0)("lessby")
                                    Cash = TABLE_Disc1.Rows(0)("cash")
                                    Credit = TABLE_Disc1.Rows(0)("credit")
                                    Credit2 = TABLE_Disc1.Rows(0)("credit2")
                                    Credit3 = TABLE_Disc1.Rows(0)("credit3")
                                    RsDis = TABLE_Disc1.Rows(0)("rsdis")
                                    disamt = TABLE_Disc1.Rows(0)("disamt")
                                Else

                                    'prod
                                    sql = "select discount.* from discount where partycode = 0 and companycode=0 and (LEN(LTRIM(RTRIM(groupname)))=0 or GroupName Is Null)" & _
                                    " And Statecode =0 And FromAmt=0 And ToAmt=0 and prodcode =" & LTrim(RTrim(Str(pno1)))

                                    ' From this level on, Statecode=0 is required, so a
                                    ' state-specific row can't be chosen by these general levels.
                                    ' The party levels above do not filter on statecode at all.
                                    TABLE_Disc1.Dispose()
                                    TABLE_Disc1.Clear()
                                    TABLE_Disc1 = New DataTable
                                    TABLE_Disc1 = asFillDataTable(sql, asCon)
                                    If TABLE_Disc1.Rows.Count > 0 Then
                                        less = TABLE_Disc1.Rows(0)("lessby")
                                        Cash = TABLE_Disc1.Rows(0)("cash")
                                        Credit = TABLE_Disc1.Rows(0)("credit")
                                        Credit2 = TABLE_Disc1.Rows(0)("credit2")
                                        Credit3 = TABLE_Disc1.Rows(0)("credit3")
                                        RsDis = TABLE_Disc1.Rows(0)("rsdis")
                                        disamt = TABLE_Disc1.Rows(0)("disamt")
                                    Else

                                        'Group
                                        sql = "select discount.* from  discount where partycode = 0 and groupname ='" & LTrim(RTrim(Replace(asGroupName, "'", "''"))) & "'" & _
                                        " and prodcode=0 and companycode=0 And Statecode =0 And FromAmt=0 And ToAmt=0 "

                                        ' Group-wide rule: the product's group with no party,
                                        ' product, company or state.
                                        TABLE_Disc1.Dispose()
                                        TABLE_Disc1.Clear()
                                        TABLE_Disc1 = New DataTable
                                        TABLE_Disc1 = asFillDataTable(sql, asCon)
                                        If TABLE_Disc1.Rows.Count > 0 Then
                                            less = TABLE_Disc1.Rows(0)("lessby")
                                            Cash = TABLE_Disc1.Rows(0)("cash")
                                            Credit = TABLE_Disc1.Rows(0)("credit")
                                            Credit2 = TABLE_Disc1.Rows(0)("credit2")
                                            Credit3 = TABLE_Disc1.Rows(0)("credit3")
                                            RsDis = TABLE_Disc1.Rows(0)("rsdis")
                                            disamt = TABLE_Disc1.Rows(0)("disamt")
                                        Else
                                            'Comp
                                            sql = "select discount.* from discount" & _
                                            " where partycode = 0 and companycode =" & LTrim(RTrim(Str(company))) & " and prodcode=0" & _
                                            " and (LEN(LTRIM(RTRIM(groupname)))=0 or GroupName Is Null)" & _
                                            " And Statecode =0 And FromAmt=0 And ToAmt=0"

                                            ' Company-wide rule: the product's company code, with
                                            ' every other dimension empty.
                                            TABLE_Disc1.Dispose()
                                            TABLE_Disc1.Clear()
                                            TABLE_Disc1 = New DataTable
                                            TABLE_Disc1 = asFillDataTable(sql, asCon)
                                            If TABLE_Disc1.Rows.Count > 0 Then
                                                less = TABLE_Disc1.Rows(0)("lessby")
                                                Cash = TABLE_Disc1.Rows(0)("cash")
                                                Credit = TABLE_Disc1.Rows(0)("credit")
                                                Credit2 = TABLE_Disc1.Rows(0)("credit2")
                                                Credit3 = TABLE_Disc1.Rows(0)("credit3")
                                                RsDis = TABLE_Disc1.Rows(0)("rsdis")
                                                disamt = TABLE_Disc1.Rows(0)("disamt")
                                            Else 'party
                                                ' A party-only rule is tried after the product,
                                                ' group and company rules. So, for example, a
                                                ' product-wide row beats a rule for this party that
                                                ' has no product or group.
                                                sql = "select discount.* from discount" & _
                                                " where partycode =" & LTrim(RTrim(Str(pcode))) & " and companycode =0 and prodcode=0" & _
                                                " and (LEN(LTRIM(RTRIM(groupname)))=0 or GroupName Is Null)" & _
                                                " And Statecode =0 And FromAmt=0 And ToAmt=0 "

                                                TABLE_Disc1.Dispose()
                                                TABLE_Disc1.Clear()
                                                TABLE_Disc1 = New DataTable
                                                TABLE_Disc1 = asFillDataTable(sql, asCon)
                                                If TABLE_Disc1.Rows.Count > 0 Then
                                                    less = TABLE_Disc1.Rows(0)("lessby")
                                                    Cash = TABLE_Disc1.Rows(0)("cash")
                                                    Credit = TABLE_Disc1.Rows(0)("credit")
                                                    Credit2 = TABLE_Disc1.Rows(0)("credit2")
                                                    Credit3 = TABLE_Disc1.Rows(0)("credit3")
                                                    RsDis = TABLE_Disc1.Rows(0)("rsdis")
                                                    disamt = TABLE_Disc1.Rows(0)("disamt")
                                                Else
                                                    ' Global default: a row with every dimension zero or
                                                    ' empty applies to any party and product.
                                                    sql = "select discount.* from discount where partycode=0 and companycode=0 and prodcode=0" & _
                                                    " and (LEN(LTRIM(RTRIM(groupname)))=0 or Groupname Is Null)" & _
                                                    " And Statecode =0 And FromAmt=0 And ToAmt=0 "
                                                    TABLE_Disc1.Dispose()
                                                    TABLE_Disc1.Clear()
                                                    TABLE_Disc1 = New DataTable
                                                    TABLE_Disc1 = asFillDataTable(sql, asCon)
                                                    If TABLE_Disc1.Rows.Count > 0 Then
                                                        less = TABLE_Disc1.Rows(0)("lessby")
                                                        Cash = TABLE_Disc1.Rows(0)("cash")
                                                        Credit = TABLE_Disc1.Rows(0)("credit")
                                                        Credit2 = TABLE_Disc1.Rows(0)("credit2")
                                                        Credit3 = TABLE_Disc1.Rows(0)("credit3")
                                                        RsDis = TABLE_Disc1.Rows(0)("rsdis")
                                                        disamt = TABLE_Disc1.Rows(0)("disamt")
                                                    Else
                                                        ' Nothing matched at any level, so all seven figures
                                                        ' are still 0.
                                                        GoTo discexit
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

discexit:
        ' ListDictionary with no comparer matches keys case-sensitively, so callers must use
        ' exactly "less", "dis", "Dis1", "dis2", "dis3", "RsDis" and "disamt".
        Dim New_Array As New Collections.Specialized.ListDictionary

        New_Array.Add("less", less)
        New_Array.Add("dis", Cash)
        New_Array.Add("Dis1", Credit)
        New_Array.Add("dis2", Credit2)
        New_Array.Add("dis3", Credit3)
        New_Array.Add("RsDis", RsDis)
        New_Array.Add("disamt", disamt)

        ' Assigning to the function name sets the return value, and the function ends right after.
        DiscountMasterDistribution_ReturnVal = New_Array
    End Function


End Class
End Namespace

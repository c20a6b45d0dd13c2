' Builds the data for a set of loan reports by filling the scratch table temp1, one report per
' call. Each public function follows the same path. It settles a date range in cdt1 and cdt2 from
' the company year and Sk_CallDateDialog, then lets the user choose parties in the grid of
' SK_FrmCusparty after Sk_LoadCusparty. It empties temp1, queries the loan tables for that range
' and those party codes, and inserts a temp1 row for each result row through positional OleDb
' parameters. A finished run returns the shared crptdic holding the two range ends, and an early
' exit returns Nothing. pmsLoanPenalty and pmsLoanCloseRegister run the same closure query and
' fill temp1 the same way, and each run deletes all of temp1 first, so the table only ever holds
' the latest report's rows.
Imports pmsCommonNet4.SK_ModGlobal
Imports pmsEssGbNet4

Namespace pmsCommonNet4
''' <summary>
''' Report builder whose methods share crptdic and the cdt1/cdt2 range values; apart from these,
''' each method opens its own ADODB and OleDb connections and leaves its rows in temp1.
''' </summary>
Public Class PmsCommonNetReport
    Public retval11 As New Specialized.ListDictionary
    ''' <summary>
    ''' Result object handed back by every report method that finishes. It is cleared and refilled
    ''' on each successful run, so a caller that kept the object from an earlier report sees its
    ''' contents change. Key "1" holds the range start and key "2" the range end.
    ''' </summary>
    Public crptdic As New Specialized.ListDictionary

    ''' <summary>
    ''' Fills temp1 with one row per loan allotment dated in the range, for the chosen borrowers,
    ''' with the borrower's address and phone, the salesman's name and the district. The other
    ''' report methods repeat its range and party steps and differ in the query and the temp1
    ''' layout.
    ''' </summary>
    Public Function pmsLoanAllotmentRegister(ByVal constring As String)
        ' Any statement that raises an error is skipped and execution moves to the next statement.
        ' A failed connection, query or insert therefore does not stop the method: later steps run
        ' with whatever values are already in place, and the method can still reach Return
        ' crptdic.
        On Error Resume Next
        Dim psr, nodoc, docino, pn, phones, pAddr, pYearfrom, pYearTo
        Dim iii, xrr, ypageno, JJ, heading, a, currentprocess
        Dim sqlstring As String
        Dim cn As New clsPmsErrorLog
        Dim ConnG As New ADODB.Connection
        ' ConnG serves the company-year lookup and the party picker. The temp1 work later uses the
        ' separate OleDb connection fdc.
        ConnG.Open(constring)

        ' docino and nodoc are fresh locals that hold no value, so these assignments leave cdt1
        ' and cdt2 empty. IsDate then fails in the test below, and the range falls back to the
        ' company year before the dialog is shown.
        cdt1 = docino
        cdt2 = nodoc
        ' psr is also a fresh local with no value, and an empty value compares equal to False.
        ' This branch, which reads the company table and then shows the dialog, is the one that
        ' runs.
        If psr = False Then
            Dim rs As New ADODB.Recordset
            ' The fields are read from the current row, which right after opening is the first row
            ' the company query returns.
            Dim Sqlst As String = "SELECT yearfrom, yearto,prefix From company"
            rs.Open(Sqlst, ConnG, ADODB.CursorTypeEnum.adOpenStatic)
            ' A value that is not a date counts as no range, and so does an unset Date. An unset
            ' Date prints only its midnight time, "12:00:00 AM", because it has no real day part.
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                cdt1 = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
                cdt2 = rs.Fields("yearto").Value
                cdt1.AddDays(1)

                pYearfrom = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
            Else
                cdt1 = docino
                cdt2 = nodoc
            End If
            rs.Close()
            ' The dialog runs on every pass through this branch, even after the defaults were
            ' filled in. A return value of 5 ends the report here and gives the caller Nothing.
            If Sk_CallDateDialog(constring, 0) = 5 Then
                Exit Function
            End If
        Else
            ' In this branch the dialog is shown only when the held range is unusable by the same
            ' test as above.
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                If Sk_CallDateDialog(constring, 0) = 5 Then
                    Exit Function
                End If
            End If
        End If

        ' The backslashes make each slash literal, so the text is month/day/year with slashes
        ' whatever the system date separator is. That is the order in which Access reads the #...#
        ' date literals built into the query below.
        Dim pfr As String = Format(cdt1, "MM\/dd\/yyyy")
        Dim pto As String = Format(cdt2, "MM\/dd\/yyyy")
        docino = cdt1
        nodoc = cdt2
        Dim csql As String
        ' The picker offers only parties whose accounttype is 1, sorted by name. The two columns
        ' get the captions PARTY and PCODE and the widths given on the next lines.
        csql = "Select party.pname,party.pcode from party where party.accounttype=1 order by party.pname"
        Dim xlafield As String = "PARTY,PCODE"
        Dim xlawidth As String = "3000,800"
        Dim xladeci As String = "1,1"
        ' Shows the party picker filled from csql over ConnG. After this call returns, the code
        ' reads the user's choices from SK_FrmCusparty, so it depends on that form still being
        ' loaded.
        Call Sk_LoadCusparty(csql, 0, xlafield, xlawidth, xladeci, 1, ConnG, 0, "", "", "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, 0, 0, 0, 0, 0, 0, False, "Select The Range", "", "", False)
        ' A ticked cbCheckReject jumps to label f at the end of the method. That skips
        ' SK_FrmCusparty.Close and returns Nothing.
        If SK_FrmCusparty.cbCheckReject.Checked = True Then
            GoTo f
        End If
        ' The loops start at row 1, so row 0 is treated as the header and a one-row grid has no
        ' parties. The method returns Nothing here and leaves the form open.
        If SK_FrmCusparty.MSHFlexGrid1.Rows = 1 Then
            Exit Function
        End If
        ' wsuppstr collects the chosen names, trimmed and wrapped in single quotes. irowheader
        ' collects the chosen codes after Val, separated by commas, and that list is what the SQL
        ' IN clause filters on. uii counts the ticked rows.
        Dim wsuppstr As String = ""
        Dim irowheader As String = ""
        Dim uii As Integer = 0
        Dim i As Integer
        For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
            ' A row counts as chosen when column 1 reads 1. Column 2 supplies the name and column
            ' 3 the code. Example: ticked rows with codes "12" and " 7 " give irowheader "12,7",
            ' and wsuppstr gets both names, each in quotes.
            If SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 1) = 1 Then
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    ' Val turns a blank or non-numeric code into 0, so such a row adds a 0 to the
                    ' list and the IN clause still reads as numbers.
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
                uii = uii + 1
            End If
        Next i
        ' When no row is ticked, every listed party is used, so leaving the grid untouched reports
        ' on all parties. Example: three rows with none ticked put all three codes into
        ' irowheader, in grid order.
        If uii = 0 Then
            For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
            Next i
        End If

        ' Checks that the party list is not empty before the IN clause is built. After the message
        ' the method returns Nothing.
        If wsuppstr = "" Then
            MsgBox("SORRY, NO PARTY FOUND.!!, EXITING")
            Exit Function
        End If
        ' The picker is closed only once a party list exists; the early exits above return with it
        ' still open.
        SK_FrmCusparty.Close()
        xrr = 1000
        ypageno = ypageno + 1
        ' JJ is a fresh local, so JJ + 1 is 1, and the progress window from pmsSetProcess opens on
        ' every run that gets this far. Its result, a, is handed to pmsCloseProcess at the end.
        JJ = JJ + 1

        Dim JII
        JII = JJ
        ' The heading shows the range day first as dd/MM/yy, while the SQL literals above are
        ' month first.
        heading = "Loan Allotment Register Report From - " & Format(cdt1, "dd/MM/yy") & " To " & Format(cdt2, "dd/MM/yy")
        If Val(JII) = 1 Then
            a = pmsSetProcess("Please Wait !!! Preparing Report.....", heading)
        End If
        currentprocess = "Gathering Information....."
        'STEP.1 GATHRING INFORMATION START -----------------------------
        Dim fdc As New OleDb.OleDbConnection(constring)
        ' fdc is the single connection used for the delete and for every insert. It stays open
        ' across the loop and is closed after the last row.
        fdc.Open()
        Dim lodat As New DataTable
        Dim fildat As New DataTable

        ' temp1 is emptied before anything is added, so rows from an earlier report never mix with
        ' this one. The delete runs even when the query later finds nothing, which leaves temp1
        ' empty.
        Using fcom As OleDb.OleDbCommand = New OleDb.OleDbCommand("delete from temp1", fdc)
            fcom.ExecuteNonQuery()
        End Using
        ' Joins each allotment to its borrower (P) and separately to its salesman (S), both in
        ' PARTY, then to the borrower's district. IIf maps LoanStyle 1 to DAILY and any other
        ' value, an empty one included, to MONTHLY. LoanClosed 1 gives YES, otherwise NO. A loan
        ' without a matching borrower has a null p.pcode, which is not in the list, so it is
        ' dropped. Rows come out in LoanID order.
        sqlstring = "select ln.LoanID,ln.LoanDate,ln.LoanType,ln.pcode,ln.SalesManNo,ln.LoanAmount,ln.LoanTenure,ln.InterestType,ln.InterestRate,iif(ln.LoanStyle=1,'DAILY','MONTHLY') as lStyle, " & " iif(ln.LoanClosed=1,'YES','NO') AS Lclosed,ln.Documents,ln.Narration,p.pname,p.address1,p.phone1,s.pname as Salesman,district.districtname " & " from ((LoanAllotment as ln LEFT JOIN PARTY AS P ON ln.pcode=p.pcode) LEFT JOIN PARTY as S On ln.SalesManNo=S.pcode) " & " LEFT JOIN district On P.partydistrict=district.districtno where ln.LoanDate Between #" & pfr & "# And #" & pto & "# " & " And p.pcode in (" & irowheader & ") Order By Ln.LoanID"


        ' Built from a connection string, the adapter opens its own connection for Fill, apart
        ' from fdc, and closes it again. lodat gets one row per result row.
        Using adapt As New OleDb.OleDbDataAdapter(sqlstring, constring)
            adapt.Fill(lodat)
        End Using

        Dim rr = lodat.Rows.Count
        ' When no loan matches, the insert loop is skipped and temp1 stays empty, yet crptdic is
        ' still filled and returned.
        If rr > 0 Then
            Dim I1, I2, I3, I4 As Integer
            Dim D1, D2, D3 As String
            Dim D4, D5, D6 As Double
            Dim d7
            Dim D8 As String
            Dim D9, D10 As String
            Dim D11, D12, D13, D14, D15 As String
            Dim [REm] As String
            For Each row As DataRow In lodat.Rows
                ' Numeric columns go through ToString and Val, so a database null becomes "" and
                ' then 0. Example: a null LoanAmount is written to temp1 as 0.
                I1 = Val(row("LoanID").ToString)
                D7 = row("LoanDate")
                D1 = row("pname")
                ' Text columns read with ToString turn nulls into empty strings. pname and the IIf
                ' columns are assigned without that step.
                D10 = row("address1").ToString
                D12 = row("phone1").ToString
                D13 = row("Salesman").ToString
                D14 = row("districtname").ToString
                D8 = row("LoanType").ToString
                ' Borrower and salesman codes are converted straight to Integer, without the Val
                ' step used for the other numbers.
                I2 = row("pcode")
                I3 = row("SalesManNo")
                D4 = Val(row("LoanAmount").ToString)
                D5 = Val(row("LoanTenure").ToString)
                D2 = row("InterestType")
                D6 = Val(row("InterestRate").ToString)
                D15 = row("lStyle")
                D9 = row("Lclosed")
                D11 = row("Documents").ToString
                D3 = row("Narration").ToString
                ' Lists eighteen temp1 columns matching the eighteen ? placeholders. In order,
                ' they take the loan id, date, borrower name, address, phone, salesman name,
                ' district, loan type, borrower code, salesman code, amount, tenure, interest
                ' type, rate, style, closed flag, documents and narration.
                [REm] = "insert into temp1(dinteger,ddate1,dstring,dstring1,dstring2,dstring3,dstring4,dstring5,dinteger1,dlong,ddouble,ddouble1,dstring6,PDouble1, " & "dstring7,dstring8,dstring9,dstring10) values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                Using icom As New OleDb.OleDbCommand([REm], fdc)
                    ' OleDb binds ? placeholders by position and ignores these names. The
                    ' AddWithValue calls must therefore stay in the column order of the INSERT;
                    ' the names only mirror the column each one feeds.
                    icom.Parameters.AddWithValue("@dinteger", I1)
                    icom.Parameters.AddWithValue("@ddate1", D7)
                    ' If(D1, "") sends an empty string in place of Nothing whenever the variable
                    ' holds no string.
                    icom.Parameters.AddWithValue("@dstring", If(D1, ""))
                    icom.Parameters.AddWithValue("@dstring1", If(D10, ""))
                    icom.Parameters.AddWithValue("@dstring2", If(D12, ""))
                    icom.Parameters.AddWithValue("@dstring3", If(D13, ""))
                    icom.Parameters.AddWithValue("@dstring4", If(D14, ""))
                    icom.Parameters.AddWithValue("@dstring5", If(D8, ""))
                    icom.Parameters.AddWithValue("@dinteger1", I2)
                    icom.Parameters.AddWithValue("@dlong", I3)
                    icom.Parameters.AddWithValue("@ddouble", D4)
                    icom.Parameters.AddWithValue("@ddouble1", D5)
                    icom.Parameters.AddWithValue("@dstring6", If(D2, ""))
                    icom.Parameters.AddWithValue("@PDouble1", D6)
                    icom.Parameters.AddWithValue("@dstring7", If(D15, ""))
                    icom.Parameters.AddWithValue("@dstring8", If(D9, ""))
                    icom.Parameters.AddWithValue("@dstring9", If(D11, ""))
                    icom.Parameters.AddWithValue("@dstring10", If(D3, ""))
                    icom.ExecuteNonQuery()
                End Using
            Next
        End If
        ' Order of the wrap-up: the connection closes, then the progress window, then crptdic is
        ' refilled as the method's result.
        fdc.Close()
        SK_ModGlobal.pmsCloseProcess(a)
        crptdic.Clear()
        ' Stores the range ends as the method worked with them, so the caller receives the same
        ' range the rows were selected by.
        crptdic.Add("1", cdt1)
        crptdic.Add("2", cdt2)
        Return crptdic

' Target of the cbCheckReject jump. Reaching End Function without a Return gives the caller
' Nothing.
f:
    End Function
    ''' <summary>
    ''' Fills temp1 with one row per interest-detail line whose interest run starts in the range,
    ''' for loans of the chosen parties. The range and party steps are those of
    ''' pmsLoanAllotmentRegister.
    ''' </summary>
    Public Function pmsLoanInterestGenerateRegister(ByVal constring As String)
        On Error Resume Next
        Dim psr, nodoc, docino, pn, phones, pAddr, pYearfrom, pYearTo
        Dim iii, xrr, ypageno, JJ, heading, a, currentprocess
        Dim sqlstring As String
        Dim cn As New clsPmsErrorLog
        Dim ConnG As New ADODB.Connection
        ConnG.Open(constring)

        cdt1 = docino
        cdt2 = nodoc
        ' With psr holding no value, the company-year lookup runs and the date dialog follows it,
        ' as in the allotment report.
        If psr = False Then
            Dim rs As New ADODB.Recordset
            Dim Sqlst As String = "SELECT yearfrom, yearto,prefix From company"
            rs.Open(Sqlst, ConnG, ADODB.CursorTypeEnum.adOpenStatic)
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                cdt1 = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
                cdt2 = rs.Fields("yearto").Value
                cdt1.AddDays(1)

                pYearfrom = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
            Else
                cdt1 = docino
                cdt2 = nodoc
            End If
            rs.Close()
            ' As in the other reports, a dialog result of 5 ends the method with Nothing.
            If Sk_CallDateDialog(constring, 0) = 5 Then
                Exit Function
            End If
        Else
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                If Sk_CallDateDialog(constring, 0) = 5 Then
                    Exit Function
                End If
            End If
        End If

        ' These month-first strings become the #...# bounds on L.FromDate in the query below.
        Dim pfr As String = Format(cdt1, "MM\/dd\/yyyy")
        Dim pto As String = Format(cdt2, "MM\/dd\/yyyy")
        docino = cdt1
        nodoc = cdt2
        Dim csql As String
        csql = "Select party.pname,party.pcode from party where party.accounttype=1 order by party.pname"
        Dim xlafield As String = "PARTY,PCODE"
        Dim xlawidth As String = "3000,800"
        Dim xladeci As String = "1,1"
        Call Sk_LoadCusparty(csql, 0, xlafield, xlawidth, xladeci, 1, ConnG, 0, "", "", "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, 0, 0, 0, 0, 0, 0, False, "Select The Range", "", "", False)
        ' A ticked reject box goes straight to f, so the caller gets Nothing and temp1 keeps
        ' whatever the previous report left there.
        If SK_FrmCusparty.cbCheckReject.Checked = True Then
            GoTo f
        End If
        If SK_FrmCusparty.MSHFlexGrid1.Rows = 1 Then
            Exit Function
        End If
        Dim wsuppstr As String = ""
        Dim irowheader As String = ""
        Dim uii As Integer = 0
        Dim i As Integer
        ' Builds the code list just as the allotment report does. Here it limits Ln.pcode, the
        ' borrower code on the allotment.
        For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
            If SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 1) = 1 Then
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
                uii = uii + 1
            End If
        Next i
        If uii = 0 Then
            For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
            Next i
        End If

        If wsuppstr = "" Then
            MsgBox("SORRY, NO PARTY FOUND.!!, EXITING")
            Exit Function
        End If
        SK_FrmCusparty.Close()
        xrr = 1000
        ypageno = ypageno + 1
        JJ = JJ + 1

        Dim JII
        JII = JJ
        ' Only the heading text differs from the other methods; it is shown in the progress
        ' window.
        heading = "Generate Interest Register Report From - " & Format(cdt1, "dd/MM/yy") & " To " & Format(cdt2, "dd/MM/yy")
        If Val(JII) = 1 Then
            a = pmsSetProcess("Please Wait !!! Preparing Report.....", heading)
        End If
        currentprocess = "Gathering Information....."
        'STEP.1 GATHRING INFORMATION START -----------------------------
        Dim fdc As New OleDb.OleDbConnection(constring)
        fdc.Open()
        Dim lodat As New DataTable
        Dim fildat As New DataTable

        ' Clears the staging table before this report's interest rows are written.
        Using fcom As OleDb.OleDbCommand = New OleDb.OleDbCommand("delete from temp1", fdc)
            fcom.ExecuteNonQuery()
        End Using
        ' Starts from LOANINTEREST headers (L) filtered by FromDate and pulls in each detail line
        ' by SRNO. It reaches the borrower through LoanAllotment because the detail only carries
        ' LoanID. A header without detail lines gets a null Ln.pcode and is dropped by the IN
        ' filter, so each output row is one detail line, ordered by srno.
        sqlstring = "SELECT L.srno,L.FromDate,L.ToDate,LID.LoanID,Party.Pname,LID.InterestAmount,LID.FinalInterest," & "Ln.pcode,LID.LoanAmount,LID.PrincipalAmount" & " FROM ((LOANINTEREST AS L LEFT JOIN LOANINTERESTDETAIL AS LID ON L.SRNO = LID.SRNO) " & " LEFT JOIN LoanAllotment AS Ln On Ln.LoanID=LID.LoanID) LEFT JOIN party On Party.Pcode=ln.Pcode WHERE L.FROMDATE Between #" & pfr & "# AND #" & pto & "# AND Ln.pcode in (" & irowheader & ") Order By L.srno"


        ' Fills lodat through a separate adapter connection, while fdc stays open for the inserts.
        Using adapt As New OleDb.OleDbDataAdapter(sqlstring, constring)
            adapt.Fill(lodat)
        End Using

        Dim rr = lodat.Rows.Count
        If rr > 0 Then
            Dim I1, I5, I2, I3, I4 As Integer
            Dim D1 As String
            Dim D4, D5, D6 As Double
            Dim d9
            Dim d7
            Dim D8 As String
            Dim D10
            For Each row As DataRow In lodat.Rows
                ' Val turns a missing srno or LoanID into 0. FromDate and ToDate are kept as raw
                ' objects, so a null date reaches temp1 as a database null.
                I5 = Val(row("srno").ToString)
                d7 = row("FromDate")
                d9 = row("ToDate")
                I2 = Val(row("LoanID").ToString)
                D1 = row("pname")
                ' Interest, final interest, loan amount and principal all pass through Val, so
                ' each null becomes 0.
                D4 = Val(row("InterestAmount").ToString)
                D5 = Val(row("FinalInterest").ToString)
                I3 = row("pcode")
                D6 = Val(row("LoanAmount").ToString)
                D10 = Val(row("PrincipalAmount").ToString)
                ' Ten columns for ten placeholders, in order: srno, from date, to date, loan id,
                ' borrower name, interest amount, final interest, borrower code, loan amount,
                ' principal amount.
                D8 = "insert into temp1(dinteger,ddate1,ddate2,dinteger1,dstring,ddouble,ddouble1,dlong,PDouble1,PDouble2) values (?,?,?,?,?,?,?,?,?,?)"
                Using icom As New OleDb.OleDbCommand(D8, fdc)
                    ' Positional binding again, so this order must match the INSERT column list
                    ' exactly.
                    icom.Parameters.AddWithValue("@dinteger", I5)
                    icom.Parameters.AddWithValue("@ddate1", d7)
                    icom.Parameters.AddWithValue("@ddate2", d9)
                    icom.Parameters.AddWithValue("@dinteger1", I2)
                    icom.Parameters.AddWithValue("@dstring", If(D1, ""))
                    icom.Parameters.AddWithValue("@ddouble", D4)
                    icom.Parameters.AddWithValue("@ddouble1", D5)
                    icom.Parameters.AddWithValue("@dlong", I3)
                    icom.Parameters.AddWithValue("@PDouble1", D6)
                    icom.Parameters.AddWithValue("@PDouble2", D10)
                    icom.ExecuteNonQuery()
                End Using
            Next
        End If
        fdc.Close()
        SK_ModGlobal.pmsCloseProcess(a)
        ' The result dictionary is reused and refilled with the same two keys as in the other
        ' reports.
        crptdic.Clear()
        crptdic.Add("1", cdt1)
        crptdic.Add("2", cdt2)
        Return crptdic

' An early jump lands here and returns Nothing.
f:
    End Function
    ''' <summary>
    ''' Fills temp1 with one row per interest-club detail line whose club date falls in the range,
    ''' for loans of the chosen parties. The range and party steps are those of
    ''' pmsLoanAllotmentRegister.
    ''' </summary>
    Public Function pmsLoanaDDInterestToPrincipalRegister(ByVal constring As String)
        On Error Resume Next
        Dim psr, nodoc, docino, pn, phones, pAddr, pYearfrom, pYearTo
        Dim iii, xrr, ypageno, JJ, heading, a, currentprocess
        Dim sqlstring As String
        Dim cn As New clsPmsErrorLog
        Dim ConnG As New ADODB.Connection
        ConnG.Open(constring)

        cdt1 = docino
        cdt2 = nodoc
        If psr = False Then
            Dim rs As New ADODB.Recordset
            Dim Sqlst As String = "SELECT yearfrom, yearto,prefix From company"
            rs.Open(Sqlst, ConnG, ADODB.CursorTypeEnum.adOpenStatic)
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                cdt1 = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
                cdt2 = rs.Fields("yearto").Value
                cdt1.AddDays(1)

                pYearfrom = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
            Else
                cdt1 = docino
                cdt2 = nodoc
            End If
            rs.Close()
            ' A result of 5 from the date dialog stops this report before any picker is shown.
            If Sk_CallDateDialog(constring, 0) = 5 Then
                Exit Function
            End If
        Else
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                If Sk_CallDateDialog(constring, 0) = 5 Then
                    Exit Function
                End If
            End If
        End If

        ' The club date filter below uses these month-first literals.
        Dim pfr As String = Format(cdt1, "MM\/dd\/yyyy")
        Dim pto As String = Format(cdt2, "MM\/dd\/yyyy")
        docino = cdt1
        nodoc = cdt2
        Dim csql As String
        csql = "Select party.pname,party.pcode from party where party.accounttype=1 order by party.pname"
        Dim xlafield As String = "PARTY,PCODE"
        Dim xlawidth As String = "3000,800"
        Dim xladeci As String = "1,1"
        Call Sk_LoadCusparty(csql, 0, xlafield, xlawidth, xladeci, 1, ConnG, 0, "", "", "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, 0, 0, 0, 0, 0, 0, False, "Select The Range", "", "", False)
        If SK_FrmCusparty.cbCheckReject.Checked = True Then
            GoTo f
        End If
        If SK_FrmCusparty.MSHFlexGrid1.Rows = 1 Then
            Exit Function
        End If
        Dim wsuppstr As String = ""
        Dim irowheader As String = ""
        Dim uii As Integer = 0
        Dim i As Integer
        For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
            ' Column 1 equal to 1 marks a chosen party; codes from column 3 feed irowheader.
            If SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 1) = 1 Then
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
                uii = uii + 1
            End If
        Next i
        ' If nothing was ticked, every party in the grid is included.
        If uii = 0 Then
            For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
            Next i
        End If

        If wsuppstr = "" Then
            MsgBox("SORRY, NO PARTY FOUND.!!, EXITING")
            Exit Function
        End If
        SK_FrmCusparty.Close()
        xrr = 1000
        ypageno = ypageno + 1
        JJ = JJ + 1

        Dim JII
        JII = JJ
        ' The heading appears in the progress window, with the range written day first.
        heading = "Loan Add Interest To Principal Register Report From - " & Format(cdt1, "dd/MM/yy") & " To " & Format(cdt2, "dd/MM/yy")
        If Val(JII) = 1 Then
            a = pmsSetProcess("Please Wait !!! Preparing Report.....", heading)
        End If
        currentprocess = "Gathering Information....."
        'STEP.1 GATHRING INFORMATION START -----------------------------
        Dim fdc As New OleDb.OleDbConnection(constring)
        fdc.Open()
        Dim lodat As New DataTable
        Dim fildat As New DataTable

        ' Emptied first so that only club rows from this run are in temp1.
        Using fcom As OleDb.OleDbCommand = New OleDb.OleDbCommand("delete from temp1", fdc)
            fcom.ExecuteNonQuery()
        End Using
        ' Joins LoanInterestClub headers (LIC) filtered by clubDate to their detail lines by SRNO,
        ' then to the allotment by LoanID and to the borrower by Ln.pcode. Loan amount and tenure
        ' come from the allotment, not from the detail line, while InterestSrno comes from the
        ' detail and ends up in dlong1. Headers without detail drop out through the IN filter.
        sqlstring = "SELECT LIC.srno,LICD.LoanID,Party.Pname,LIC.clubDate,LICD.Interest,LICD.FinalInterest," & "Ln.pcode,Ln.LoanAmount,ln.LoanTenure,LICD.InterestSrno" & " FROM ((LoanInterestClub AS LIC LEFT JOIN LoanInterestClubDetail AS LICD ON LIC.SRNO = LICD.SRNO) " & " LEFT JOIN LoanAllotment AS Ln On Ln.LoanID=LICD.LoanID) LEFT JOIN party On Party.Pcode=ln.Pcode WHERE LIC.clubDate Between #" & pfr & "# AND #" & pto & "# AND Ln.pcode in (" & irowheader & ") Order By LIC.srno"


        Using adapt As New OleDb.OleDbDataAdapter(sqlstring, constring)
            adapt.Fill(lodat)
        End Using


        Dim rr = lodat.Rows.Count
        If rr > 0 Then
            Dim I5, I1, I2, I3, I4 As Integer
            Dim D1, D8 As String
            Dim D3, D4, D5, D6 As Double
            Dim d2
            Dim D7, D9 As String
            For Each row As DataRow In lodat.Rows
                ' Numeric fields go through Val, so nulls become 0; clubDate is kept raw.
                I5 = Val(row("srno").ToString)
                I1 = Val(row("LoanID").ToString)
                D1 = row("pname")
                d2 = row("clubDate")
                D3 = Val(row("Interest").ToString)
                D4 = Val(row("FinalInterest").ToString)
                ' The borrower code is converted straight to Integer.
                I2 = row("pcode")
                D5 = Val(row("LoanAmount").ToString)
                D6 = Val(row("LoanTenure").ToString)
                I3 = Val(row("InterestSrno").ToString)
                ' Ten columns in order: club srno, loan id, borrower name, club date, interest,
                ' final interest, borrower code, loan amount, tenure, interest srno.
                D8 = "insert into temp1(dinteger,dinteger1,dstring,ddate1,ddouble,ddouble1,dlong,PDouble1,PDouble2,dlong1) values (?,?,?,?,?,?,?,?,?,?)"
                Using icom As New OleDb.OleDbCommand(D8, fdc)
                    ' Positional binding: swapping two of these lines would swap the values stored
                    ' in those columns.
                    icom.Parameters.AddWithValue("@dinteger", I5)
                    icom.Parameters.AddWithValue("@dinteger1", I1)
                    icom.Parameters.AddWithValue("@dstring", If(D1, ""))
                    icom.Parameters.AddWithValue("@ddate1", d2)
                    icom.Parameters.AddWithValue("@ddouble", D3)
                    icom.Parameters.AddWithValue("@ddouble1", D4)
                    icom.Parameters.AddWithValue("@dlong", I2)
                    icom.Parameters.AddWithValue("@PDouble1", D5)
                    icom.Parameters.AddWithValue("@PDouble2", D6)
                    icom.Parameters.AddWithValue("@dlong1", I3)
                    icom.ExecuteNonQuery()
                End Using
            Next
        End If
        fdc.Close()
        SK_ModGlobal.pmsCloseProcess(a)
        crptdic.Clear()
        ' The caller reads the range from keys "1" and "2" of the returned dictionary.
        crptdic.Add("1", cdt1)
        crptdic.Add("2", cdt2)
        Return crptdic

f:
    End Function
    ''' <summary>
    ''' Fills temp1 from loan closure records (LoanCloser) dated in the range, for the chosen
    ''' parties. Its query, temp1 layout and heading text are the same as those of
    ''' pmsLoanCloseRegister.
    ''' </summary>
    Public Function pmsLoanPenalty(ByVal constring As String)
        On Error Resume Next
        Dim psr, nodoc, docino, pn, phones, pAddr, pYearfrom, pYearTo
        Dim iii, xrr, ypageno, JJ, heading, a, currentprocess
        Dim sqlstring As String
        Dim cn As New clsPmsErrorLog
        Dim ConnG As New ADODB.Connection
        ConnG.Open(constring)

        cdt1 = docino
        cdt2 = nodoc
        If psr = False Then
            Dim rs As New ADODB.Recordset
            Dim Sqlst As String = "SELECT yearfrom, yearto,prefix From company"
            rs.Open(Sqlst, ConnG, ADODB.CursorTypeEnum.adOpenStatic)
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                cdt1 = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
                cdt2 = rs.Fields("yearto").Value
                cdt1.AddDays(1)

                pYearfrom = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
            Else
                cdt1 = docino
                cdt2 = nodoc
            End If
            rs.Close()
            ' The date dialog runs after the company defaults are read; a result of 5 returns
            ' Nothing.
            If Sk_CallDateDialog(constring, 0) = 5 Then
                Exit Function
            End If
        Else
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                If Sk_CallDateDialog(constring, 0) = 5 Then
                    Exit Function
                End If
            End If
        End If

        Dim pfr As String = Format(cdt1, "MM\/dd\/yyyy")
        Dim pto As String = Format(cdt2, "MM\/dd\/yyyy")
        docino = cdt1
        nodoc = cdt2
        Dim csql As String
        csql = "Select party.pname,party.pcode from party where party.accounttype=1 order by party.pname"
        Dim xlafield As String = "PARTY,PCODE"
        Dim xlawidth As String = "3000,800"
        Dim xladeci As String = "1,1"
        Call Sk_LoadCusparty(csql, 0, xlafield, xlawidth, xladeci, 1, ConnG, 0, "", "", "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, 0, 0, 0, 0, 0, 0, False, "Select The Range", "", "", False)
        ' The reject box jumps to f, so no rows are written and Nothing is returned.
        If SK_FrmCusparty.cbCheckReject.Checked = True Then
            GoTo f
        End If
        If SK_FrmCusparty.MSHFlexGrid1.Rows = 1 Then
            Exit Function
        End If
        Dim wsuppstr As String = ""
        Dim irowheader As String = ""
        Dim uii As Integer = 0
        Dim i As Integer
        For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
            ' The chosen-party test and the code list are built the same way as in the other
            ' reports.
            If SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 1) = 1 Then
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
                uii = uii + 1
            End If
        Next i
        If uii = 0 Then
            For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
            Next i
        End If

        If wsuppstr = "" Then
            MsgBox("SORRY, NO PARTY FOUND.!!, EXITING")
            Exit Function
        End If
        SK_FrmCusparty.Close()
        xrr = 1000
        ypageno = ypageno + 1
        JJ = JJ + 1

        Dim JII
        JII = JJ
        ' The heading reads as a closed-loan register, which matches the closure query below.
        heading = "Loan Closed Register Report From - " & Format(cdt1, "dd/MM/yy") & " To " & Format(cdt2, "dd/MM/yy")
        If Val(JII) = 1 Then
            a = pmsSetProcess("Please Wait !!! Preparing Report.....", heading)
        End If
        currentprocess = "Gathering Information....."
        'STEP.1 GATHRING INFORMATION START -----------------------------
        Dim fdc As New OleDb.OleDbConnection(constring)
        fdc.Open()
        Dim lodat As New DataTable
        Dim fildat As New DataTable

        ' Clears the staging table before the closure rows go in.
        Using fcom As OleDb.OleDbCommand = New OleDb.OleDbCommand("delete from temp1", fdc)
            fcom.ExecuteNonQuery()
        End Using
        ' CloseID is matched against LoanAllotment.LoanID, so a closure row's id is the loan's id.
        ' The last LEFT JOIN adds LoanInterestClubDetail by LoanID, so a loan with several club
        ' lines appears once per line, each with its own FinalInterest. A loan with no club line
        ' gets a null there, which Val turns into 0.
        sqlstring = "SELECT Lc.CloseID,ln.LoanType,Party.Pname,Ln.pcode,Ln.LoanAmount,Lc.CloseDate," & "Lc.DocumentRemarks,Lc.Remarks,LICD.FinalInterest" & " FROM ((LoanCloser As Lc LEFT JOIN LoanAllotment AS Ln On Ln.LoanID=Lc.CloseID)" & " LEFT JOIN party On Party.Pcode=ln.Pcode) " & " LEFT JOIN  LoanInterestClubDetail AS LICD ON LICD.LoanID =Ln.LoanID " & " WHERE Lc.CloseDate Between #" & pfr & "# AND #" & pto & "# AND Ln.pcode in (" & irowheader & ") Order By Lc.CloseID"

        Using adapt As New OleDb.OleDbDataAdapter(sqlstring, constring)
            adapt.Fill(lodat)
        End Using

        Dim rr = lodat.Rows.Count
        If rr > 0 Then
            Dim I5, I1, I2, I3, I4 As Integer
            Dim D1, D8 As String
            Dim D3, D4, D5, D6 As Double
            Dim D2
            Dim D7 As String
            Dim D9

            For Each row As DataRow In lodat.Rows
                ' The closure id goes through Val, so an empty one is stored as 0.
                I5 = Val(row("CloseID").ToString)
                D8 = row("LoanType").ToString
                D1 = row("pname")
                I2 = row("pcode")
                D4 = Val(row("LoanAmount").ToString)
                D2 = row("CloseDate")
                D7 = row("DocumentRemarks").ToString
                ' Remarks is kept as a raw object and later passed without If. A null therefore
                ' stays a database null in dstring3, while DocumentRemarks becomes an empty
                ' string.
                D9 = row("Remarks")
                D6 = Val(row("FinalInterest").ToString)

                ' Nine columns, in order: closure id, loan type, borrower name, borrower code,
                ' loan amount, close date, document remarks, remarks, final interest.
                sqlstring = "insert into temp1(dinteger,dstring,dstring1,dinteger1,ddouble,ddate1,dstring2,dstring3,ddouble1) values (?,?,?,?,?,?,?,?,?)"

                Using icom As New OleDb.OleDbCommand(sqlstring, fdc)
                    ' Bound by position, matching the nine columns of the INSERT above.
                    icom.Parameters.AddWithValue("@dinteger", I5)
                    icom.Parameters.AddWithValue("@dstring", If(D8, ""))
                    icom.Parameters.AddWithValue("@dstring1", If(D1, ""))
                    icom.Parameters.AddWithValue("@dinteger1", I2)
                    icom.Parameters.AddWithValue("@ddouble", D4)
                    icom.Parameters.AddWithValue("@ddate1", D2)
                    icom.Parameters.AddWithValue("@dstring2", If(D7, ""))
                    icom.Parameters.AddWithValue("@dstring3", D9)
                    icom.Parameters.AddWithValue("@ddouble1", D6)
                    icom.ExecuteNonQuery()
                End Using
            Next
        End If
        fdc.Close()
        SK_ModGlobal.pmsCloseProcess(a)
        ' crptdic is cleared before the two keys are added again, so repeated runs do not collide
        ' on the same keys.
        crptdic.Clear()
        crptdic.Add("1", cdt1)
        crptdic.Add("2", cdt2)
        Return crptdic

f:
    End Function
    ''' <summary>
    ''' Fills temp1 with one row per loan closure dated in the range, for the chosen parties, and
    ''' returns crptdic. A closed loan with several interest-club lines produces several rows.
    ''' </summary>
    Public Function pmsLoanCloseRegister(ByVal constring As String)
        On Error Resume Next
        Dim psr, nodoc, docino, pn, phones, pAddr, pYearfrom, pYearTo
        Dim iii, xrr, ypageno, JJ, heading, a, currentprocess
        Dim sqlstring As String
        Dim cn As New clsPmsErrorLog
        Dim ConnG As New ADODB.Connection
        ConnG.Open(constring)

        cdt1 = docino
        cdt2 = nodoc
        If psr = False Then
            Dim rs As New ADODB.Recordset
            Dim Sqlst As String = "SELECT yearfrom, yearto,prefix From company"
            rs.Open(Sqlst, ConnG, ADODB.CursorTypeEnum.adOpenStatic)
            ' The company year is used when the held range is not a real date or is an unset
            ' midnight value.
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                cdt1 = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
                cdt2 = rs.Fields("yearto").Value
                cdt1.AddDays(1)

                pYearfrom = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
            Else
                cdt1 = docino
                cdt2 = nodoc
            End If
            rs.Close()
            ' The date dialog is shown; a result of 5 ends the method with Nothing.
            If Sk_CallDateDialog(constring, 0) = 5 Then
                Exit Function
            End If
        Else
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                If Sk_CallDateDialog(constring, 0) = 5 Then
                    Exit Function
                End If
            End If
        End If

        ' Month-first text for the #...# bounds on Lc.CloseDate.
        Dim pfr As String = Format(cdt1, "MM\/dd\/yyyy")
        Dim pto As String = Format(cdt2, "MM\/dd\/yyyy")
        docino = cdt1
        nodoc = cdt2
        Dim csql As String
        csql = "Select party.pname,party.pcode from party where party.accounttype=1 order by party.pname"
        Dim xlafield As String = "PARTY,PCODE"
        Dim xlawidth As String = "3000,800"
        Dim xladeci As String = "1,1"
        Call Sk_LoadCusparty(csql, 0, xlafield, xlawidth, xladeci, 1, ConnG, 0, "", "", "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, 0, 0, 0, 0, 0, 0, False, "Select The Range", "", "", False)
        ' A ticked reject box skips to f without closing the picker.
        If SK_FrmCusparty.cbCheckReject.Checked = True Then
            GoTo f
        End If
        ' A grid holding only its header row means there is nothing to report, so the method
        ' returns Nothing.
        If SK_FrmCusparty.MSHFlexGrid1.Rows = 1 Then
            Exit Function
        End If
        Dim wsuppstr As String = ""
        Dim irowheader As String = ""
        Dim uii As Integer = 0
        Dim i As Integer
        For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
            ' Ticked rows contribute their trimmed name and their Val'd code; uii records how many
            ' were ticked.
            If SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 1) = 1 Then
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
                uii = uii + 1
            End If
        Next i
        ' With zero ticks, every row is included, so an untouched grid reports all listed parties.
        If uii = 0 Then
            For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
            Next i
        End If

        If wsuppstr = "" Then
            MsgBox("SORRY, NO PARTY FOUND.!!, EXITING")
            Exit Function
        End If
        SK_FrmCusparty.Close()
        xrr = 1000
        ypageno = ypageno + 1
        JJ = JJ + 1

        Dim JII
        JII = JJ
        heading = "Loan Closed Register Report From - " & Format(cdt1, "dd/MM/yy") & " To " & Format(cdt2, "dd/MM/yy")
        ' JII is 1 on every run, so the progress window is opened here.
        If Val(JII) = 1 Then
            a = pmsSetProcess("Please Wait !!! Preparing Report.....", heading)
        End If
        currentprocess = "Gathering Information....."
        'STEP.1 GATHRING INFORMATION START -----------------------------
        Dim fdc As New OleDb.OleDbConnection(constring)
        fdc.Open()
        Dim lodat As New DataTable
        Dim fildat As New DataTable

        ' The delete and the later inserts share the open fdc connection.
        Using fcom As OleDb.OleDbCommand = New OleDb.OleDbCommand("delete from temp1", fdc)
            fcom.ExecuteNonQuery()
        End Using
        ' Joins LoanCloser to LoanAllotment on CloseID = LoanID, then to the borrower and to any
        ' club detail lines of that loan. A closure whose loan is missing has a null Ln.pcode and
        ' is dropped. Rows come out in closure id order.
        sqlstring = "SELECT Lc.CloseID,ln.LoanType,Party.Pname,Ln.pcode,Ln.LoanAmount,Lc.CloseDate," & "Lc.DocumentRemarks,Lc.Remarks,LICD.FinalInterest" & " FROM ((LoanCloser As Lc LEFT JOIN LoanAllotment AS Ln On Ln.LoanID=Lc.CloseID)" & " LEFT JOIN party On Party.Pcode=ln.Pcode) " & " LEFT JOIN  LoanInterestClubDetail AS LICD ON LICD.LoanID =Ln.LoanID " & " WHERE Lc.CloseDate Between #" & pfr & "# AND #" & pto & "# AND Ln.pcode in (" & irowheader & ") Order By Lc.CloseID"

        ' The adapter fills lodat over its own connection built from constring.
        Using adapt As New OleDb.OleDbDataAdapter(sqlstring, constring)
            adapt.Fill(lodat)
        End Using

        Dim rr = lodat.Rows.Count
        If rr > 0 Then
            Dim I5, I1, I2, I3, I4 As Integer
            Dim D1, D8 As String
            Dim D3, D4, D5, D6 As Double
            Dim D2
            Dim D7 As String
            Dim D9

            For Each row As DataRow In lodat.Rows
                I5 = Val(row("CloseID").ToString)
                D8 = row("LoanType").ToString
                D1 = row("pname")
                I2 = row("pcode")
                ' A null loan amount or final interest becomes 0 through ToString and Val.
                D4 = Val(row("LoanAmount").ToString)
                D2 = row("CloseDate")
                D7 = row("DocumentRemarks").ToString
                ' Remarks stays a raw object, so a null is written as a database null.
                D9 = row("Remarks")
                D6 = Val(row("FinalInterest").ToString)

                ' The same nine-column layout as pmsLoanPenalty uses, bound by position below.
                sqlstring = "insert into temp1(dinteger,dstring,dstring1,dinteger1,ddouble,ddate1,dstring2,dstring3,ddouble1) values (?,?,?,?,?,?,?,?,?)"

                Using icom As New OleDb.OleDbCommand(sqlstring, fdc)
                    icom.Parameters.AddWithValue("@dinteger", I5)
                    icom.Parameters.AddWithValue("@dstring", If(D8, ""))
                    icom.Parameters.AddWithValue("@dstring1", If(D1, ""))
                    icom.Parameters.AddWithValue("@dinteger1", I2)
                    icom.Parameters.AddWithValue("@ddouble", D4)
                    icom.Parameters.AddWithValue("@ddate1", D2)
                    icom.Parameters.AddWithValue("@dstring2", If(D7, ""))
                    icom.Parameters.AddWithValue("@dstring3", D9)
                    icom.Parameters.AddWithValue("@ddouble1", D6)
                    icom.ExecuteNonQuery()
                End Using
            Next
        End If
        ' Wrap-up: close fdc, close the progress window, then publish the range in crptdic.
        fdc.Close()
        SK_ModGlobal.pmsCloseProcess(a)
        crptdic.Clear()
        crptdic.Add("1", cdt1)
        crptdic.Add("2", cdt2)
        Return crptdic

' The reject jump lands here, and the caller receives Nothing.
f:
    End Function
    ''' <summary>
    ''' Fills temp1 with interest-detail rows for loans allotted in the range, for the chosen
    ''' parties. Each row also gets three figures computed from the loan amount and interest amount.
    ''' </summary>
    Public Function pmsLoanProfitReport(ByVal constring As String)
        On Error Resume Next
        Dim psr, nodoc, docino, pn, phones, pAddr, pYearfrom, pYearTo
        Dim iii, xrr, ypageno, JJ, heading, a, currentprocess
        Dim sqlstring As String
        Dim cn As New clsPmsErrorLog
        Dim ConnG As New ADODB.Connection
        ConnG.Open(constring)

        cdt1 = docino
        cdt2 = nodoc
        If psr = False Then
            Dim rs As New ADODB.Recordset
            Dim Sqlst As String = "SELECT yearfrom, yearto,prefix From company"
            rs.Open(Sqlst, ConnG, ADODB.CursorTypeEnum.adOpenStatic)
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                cdt1 = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
                cdt2 = rs.Fields("yearto").Value
                cdt1.AddDays(1)

                pYearfrom = rs.Fields("yearfrom").Value
                cdt1.AddDays(-1)
            Else
                cdt1 = docino
                cdt2 = nodoc
            End If
            rs.Close()
            ' A result of 5 from the date dialog ends the profit report before any party is
            ' chosen.
            If Sk_CallDateDialog(constring, 0) = 5 Then
                Exit Function
            End If
        Else
            If Not IsDate(cdt1) Or cdt1 = "12:00:00 AM" Or Not IsDate(cdt2) Or cdt2 = "12:00:00 AM" Then
                If Sk_CallDateDialog(constring, 0) = 5 Then
                    Exit Function
                End If
            End If
        End If

        ' These bounds apply to the loan's own LoanDate, not to any interest date.
        Dim pfr As String = Format(cdt1, "MM\/dd\/yyyy")
        Dim pto As String = Format(cdt2, "MM\/dd\/yyyy")
        docino = cdt1
        nodoc = cdt2
        Dim csql As String
        csql = "Select party.pname,party.pcode from party where party.accounttype=1 order by party.pname"
        Dim xlafield As String = "PARTY,PCODE"
        Dim xlawidth As String = "3000,800"
        Dim xladeci As String = "1,1"
        Call Sk_LoadCusparty(csql, 0, xlafield, xlawidth, xladeci, 1, ConnG, 0, "", "", "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, "", "", "", 0, Nothing, "", 0, 0, 0, 0, 0, 0, 0, False, "Select The Range", "", "", False)
        If SK_FrmCusparty.cbCheckReject.Checked = True Then
            GoTo f
        End If
        If SK_FrmCusparty.MSHFlexGrid1.Rows = 1 Then
            Exit Function
        End If
        Dim wsuppstr As String = ""
        Dim irowheader As String = ""
        Dim uii As Integer = 0
        Dim i As Integer
        For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
            ' Chosen rows are those whose first column reads 1; their codes go into the IN list.
            If SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 1) = 1 Then
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
                uii = uii + 1
            End If
        Next i
        ' With nothing ticked, every party shown is included.
        If uii = 0 Then
            For i = 1 To SK_FrmCusparty.MSHFlexGrid1.Rows - 1
                If wsuppstr = "" Then
                    wsuppstr = "'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                Else
                    wsuppstr = wsuppstr + ",'" & LTrim(RTrim(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 2))) & "'"
                End If
                If irowheader = "" Then
                    irowheader = CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                Else
                    irowheader = irowheader & "," & CStr(Val(SK_FrmCusparty.MSHFlexGrid1.get_TextMatrix(i, 3)))
                End If
                iii = iii + 1
            Next i
        End If

        If wsuppstr = "" Then
            MsgBox("SORRY, NO PARTY FOUND.!!, EXITING")
            Exit Function
        End If
        SK_FrmCusparty.Close()
        xrr = 1000
        ypageno = ypageno + 1
        JJ = JJ + 1

        Dim JII
        JII = JJ
        ' The heading carries the range day first for the progress window.
        heading = "Loan Profit Report From - " & Format(cdt1, "dd/MM/yy") & " To " & Format(cdt2, "dd/MM/yy")
        If Val(JII) = 1 Then
            a = pmsSetProcess("Please Wait !!! Preparing Report.....", heading)
        End If
        currentprocess = "Gathering Information....."
        'STEP.1 GATHRING INFORMATION START -----------------------------
        Dim fdc As New OleDb.OleDbConnection(constring)
        fdc.Open()
        Dim lodat As New DataTable
        Dim fildat As New DataTable

        ' temp1 is emptied before the profit rows are written.
        Using fcom As OleDb.OleDbCommand = New OleDb.OleDbCommand("delete from temp1", fdc)
            fcom.ExecuteNonQuery()
        End Using
        ' The query filters and sorts by the loan's LoanDate only. Every interest-detail line of a
        ' loan allotted in the range is therefore included, whatever period that interest run
        ' covers. The loan amount here comes from the allotment, and each output row is one
        ' interest-detail line.
        sqlstring = "SELECT ln.LoanDate,L.srno,Ln.LoanID,Party.Pname,LID.InterestAmount,LID.FinalInterest," & "Ln.pcode,Ln.LoanAmount,LID.PrincipalAmount" & " FROM ((LOANINTEREST AS L LEFT JOIN LOANINTERESTDETAIL AS LID ON L.SRNO = LID.SRNO) " & " LEFT JOIN LoanAllotment AS Ln On Ln.LoanID=LID.LoanID) LEFT JOIN party On Party.Pcode=ln.Pcode WHERE ln.LoanDate Between #" & pfr & "# AND #" & pto & "# AND Ln.pcode in (" & irowheader & ") Order By ln.LoanDate"


        Using adapt As New OleDb.OleDbDataAdapter(sqlstring, constring)
            adapt.Fill(lodat)
        End Using


        Dim rr = lodat.Rows.Count
        If rr > 0 Then
            Dim I1, I5, I2, I3, I4 As Integer
            Dim D1 As String
            Dim D3, D4, D5, D6, d7, d8, d9 As Double
            Dim D2
            Dim D10 As String
            For Each row As DataRow In lodat.Rows
                ' srno, LoanID and the amounts pass through Val, so nulls become 0. LoanDate is
                ' kept raw.
                I5 = Val(row("srno").ToString)
                D2 = row("LoanDate")
                I1 = Val(row("LoanID").ToString)
                D1 = row("pname")
                D3 = Val(row("InterestAmount").ToString)
                D4 = Val(row("FinalInterest").ToString)
                I2 = row("pcode")
                D5 = Val(row("LoanAmount").ToString)
                D6 = Val(row("PrincipalAmount").ToString)
                ' VB names ignore case, so d5 and D5, d3 and D3, and d7 and D7 are the same
                ' variables. d7 is the loan amount plus the interest amount, and d8 takes the loan
                ' amount back off. Example: a loan of 10000 with interest of 1500 gives d7 11500
                ' and d8 1500.
                d7 = Val(d5) + Val(d3)
                d8 = Val(d7) - Val(d5)
                ' d9 is d8 as a percentage of the loan amount. In the example above, 1500 / 10000
                ' * 100 gives 15. With a loan amount of 0, the Double division yields infinity, or
                ' NaN when the interest is also 0, and that value is what gets inserted.
                D9 = D8 / d5 * 100
                d9 = Val(d9)


                ' Twelve columns, in order: srno, loan date, loan id, borrower name, interest
                ' amount, final interest, borrower code, loan amount, principal amount, then d7,
                ' d8 and d9 in PDouble3 to PDouble5.
                D10 = "insert into temp1(dinteger,ddate1,dinteger1,dstring,ddouble,ddouble1,dlong,PDouble1,PDouble2,PDouble3,PDouble4,PDouble5) values (?,?,?,?,?,?,?,?,?,?,?,?)"


                Using icom As New OleDb.OleDbCommand(D10, fdc)
                    ' Positional binding: the three derived values must stay last to land in
                    ' PDouble3, PDouble4 and PDouble5.
                    icom.Parameters.AddWithValue("@dinteger", I5)
                    icom.Parameters.AddWithValue("@ddate1", D2)
                    icom.Parameters.AddWithValue("@dinteger1", I1)
                    icom.Parameters.AddWithValue("@dstring", If(D1, ""))
                    icom.Parameters.AddWithValue("@ddouble", D3)
                    icom.Parameters.AddWithValue("@ddouble1", D4)
                    icom.Parameters.AddWithValue("@dlong", I2)
                    icom.Parameters.AddWithValue("@PDouble1", D5)
                    icom.Parameters.AddWithValue("@PDouble2", D6)
                    icom.Parameters.AddWithValue("@PDouble3", d7)
                    icom.Parameters.AddWithValue("@PDouble4", d8)
                    icom.Parameters.AddWithValue("@PDouble5", d9)
                    icom.ExecuteNonQuery()
                End Using
            Next
        End If
        fdc.Close()
        SK_ModGlobal.pmsCloseProcess(a)
        ' The same result object as in the other reports, refilled with this run's range.
        crptdic.Clear()
        crptdic.Add("1", cdt1)
        crptdic.Add("2", cdt2)
        Return crptdic

' Early exits land here; the function then returns Nothing.
f:
    End Function

End Class
End Namespace

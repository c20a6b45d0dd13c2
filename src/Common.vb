' Shared helpers for an accounting and billing application that uses an OLE DB database whose SQL
' relies on # date literals and the Val and UCASE functions. They cover user-activity logging,
' launching an external print program, party outstanding and balance calculations, per-plan tax
' computation, and cached lookups of the parameter, tax-plan and party tables. Many routines open
' their own connection from a connection-string argument or from the module-level ADOStrcnn. The
' cached tables live in module fields and are reloaded only when empty or when a refresh is
' requested. TaxCal_NET reads settings through GetParameterDataTable and GetParameter2TrueFalse,
' and the latter depends on GetParameter2DataTable having loaded parameter2. Many routines absorb
' errors through On Error Resume Next or empty Catch blocks, so callers usually get an empty
' table, zero or Nothing rather than an exception.
Imports System.Data.OleDb
Imports ADODB
Imports DataTable = System.Data.DataTable
Imports DataTableReader = System.Data.DataTableReader
Imports DataSet = System.Data.DataSet
Imports DataColumn = System.Data.DataColumn
Imports pmsCommonNet4.SK_ModGlobal

Namespace pmsCommonNet4
''' <summary>
''' Fields of this module act as process-wide state: every caller and thread sees the same cached
''' tables and connections, and nothing here locks them.
''' </summary>
Module Common
    Public TaxAcParameter As String = String.Empty
    Public fileName As String = "pms"
    Public D_pwd As String = String.Empty
    Public fileTaxDB As String = String.Empty
    Public jkinvno As String = String.Empty
    Public G_Con5_TaxDB As New OleDbConnection
    ''' <summary>
    ''' G_OleCon and G_OleCon2 stay Nothing until OpenGlobalCon opens them from two connection
    ''' strings; CloseGlobalCon closes them.
    ''' </summary>
    Public G_OleCon As OleDbConnection
    Public G_OleCon2 As OleDbConnection
    ''' <summary>
    ''' Cache of the whole taxplan table used by TaxCal_NET. It is filled on demand when Nothing or
    ''' empty, and reloaded when a requested plan name has no rows in it.
    ''' </summary>
    Public tblTaxDetails As DataTable
    ''' <summary>
    ''' Fallback connection string used by KE_as_TableDataListInDataTable when it gets no
    ''' connection, by pmsFillDataTable when its argument is blank, and by KbPartyThreadTsk for
    ''' every party query.
    ''' </summary>
    Public ADOStrcnn As String
    ''' <summary>
    ''' Cache of parameter2 rows, with the logged-in operator's own values written over the shared
    ''' ones; GetParameter2DataTable loads it when empty or on refresh.
    ''' </summary>
    Public dtParameter2 As New DataTable
    ''' <summary>
    ''' Cache of the InTernalPara table, served by GetParameter2DataTable when useInternalPara is
    ''' True; it gets no operator overlay.
    ''' </summary>
    Public dtInTernalPara As New DataTable
    ''' <summary>
    ''' Cache of the parameter table; GetParameterDataTable reads every field from its first row
    ''' only.
    ''' </summary>
    Public dtParameter As New DataTable
    ''' <summary>
    ''' Cache of active party rows with their group, district and state names joined in;
    ''' KbPartyThreadTsk fills it once, and later calls reuse it while it has rows.
    ''' </summary>
    Public PartyTableAll As New DataTable
    ''' <summary>
    ''' A single tax-details form instance, created when the module's fields are first initialized
    ''' and shared by all callers.
    ''' </summary>
    Public pmsfrmtax As New pmsFrmTaxDetails

    ''' <summary>
    ''' Writes a user log entry on a separate thread.
    ''' </summary>
    ''' <param name="StrRectype">AC name / Screen Name</param>
    ''' <param name="StrRecno">Bill No</param>
    ''' <param name="InvType">Bill Type : Ex:Sale/Sale Return</param>
    ''' <param name="ProductsUserLog">Collection of Products insert update delete data</param>
    ''' <param name="EntryMode">1 Add 2 Modify 3 Delete</param>
    ''' <param name="RemarksStyle">0 "Type : No" 1 "No : Type"</param>
    Public Sub WriteUserlog_Thread(ByVal StrRectype As Object, ByVal StrRecno As Object, Optional ByVal InvType As String = "", Optional ByVal gross As Object = "", Optional ByVal ProdWiseTax As Object = "", Optional ByVal ProdWiseDiscount As Object = "", Optional ByVal Freight As Object = "", Optional ByVal HSNCode As Object = "", Optional ByVal ProductsUserLog As List(Of UserLogModel) = Nothing, Optional ByVal EntryMode As Integer = 1, Optional ByVal RemarksStyle As Integer = 0, Optional ByVal CONNECTIONSTRING As String = "")

        ' The lambda captures every argument, so the thread writes exactly the values passed here.
        ' The caller gets no result and no failure notice; WriteUserlog reports its own errors
        ' with a message box on the worker thread.
        Dim Thread1 As New Threading.Thread(New Threading.ThreadStart(
       Function()

           WriteUserlog(StrRectype, StrRecno, InvType, gross, ProdWiseTax, ProdWiseDiscount, Freight, HSNCode, ProductsUserLog, EntryMode, RemarksStyle, CONNECTIONSTRING)
           Return Nothing
       End Function))
        ' Start returns at once. A thread created this way is a foreground thread by default, so a
        ' pending log write keeps the process alive until it finishes.
        Thread1.Start()
        Return
    End Sub
    ''' <summary>
    ''' Records one header row in USERLOG and, optionally, one UserLogProduct row per changed
    ''' product. All of these rows are tagged with a new log number taken from the invmaxno counter
    ''' row whose IType is 'USERLOG'. It opens its own connection from CONNECTIONSTRING, so it can
    ''' run on another thread without touching the module's shared connections. The return value is
    ''' the number of USERLOG rows inserted (1 on success); product inserts are counted separately
    ''' and not returned.
    ''' </summary>
    Public Function WriteUserlog(ByVal StrRectype As Object, ByVal StrRecno As Object, Optional ByVal InvType As String = "", Optional ByVal gross As Object = "", Optional ByVal ProdWiseTax As Object = "", Optional ByVal ProdWiseDiscount As Object = "", Optional ByVal Freight As Object = "", Optional ByVal HSNCode As Object = "", Optional ByVal ProductsUserLog As List(Of UserLogModel) = Nothing, Optional ByVal EntryMode As Integer = 1, Optional ByVal RemarksStyle As Integer = 0, Optional ByVal CONNECTIONSTRING As String = "") As Object
        ' Any failing statement shows its error text, and Resume Next continues with the following
        ' statement, so the later inserts still run after an earlier failure and the connection is
        ' still closed at the end.
        On Error GoTo L0
        Dim RELID As String
        Dim RELFIELD As String, SettingString As String
        Dim n As Long, DT As Integer
        Dim LastVal As Long
        Dim CmRempc As String
        Dim USERLOGCON As New OleDbConnection()
        ' The workstation name is stored in Cname, so each entry shows which machine made the
        ' change.
        CmRempc = My.Computer.Name
        ' The connection is local to this call and closed at the end, so a logging thread never
        ' shares a connection with its caller.
        USERLOGCON.ConnectionString = CONNECTIONSTRING
        USERLOGCON.Open()

        ' sno is stored as text, so Val converts it before MAX is taken. The result is the highest
        ' log number issued so far, or Null when no counter row exists.
        RELFIELD = "select max(val(sno)) as tot from invmaxno where IType='USERLOG'"

        LastVal = 0
        Using MYCOMM2 = New OleDbCommand()
            MYCOMM2.Connection = USERLOGCON
            MYCOMM2.CommandText = RELFIELD
            MYCOMM2.CommandType = CommandType.Text
            ' When the counter row is missing, ExecuteScalar returns DBNull. Its ToString is empty
            ' and Val of that is 0, which selects the insert branch below.
            LastVal = Val(MYCOMM2.ExecuteScalar.ToString())
        End Using

        ' Counter step: with no counter row, the row is created holding '1'; otherwise it is set
        ' to the old value plus one. For example, a stored sno of '41' becomes '42', and 42 is
        ' then used as UserLogNumber for this entry and its products.
        If LastVal = 0 Then
            RELFIELD = "insert into invmaxno(itype,sno)values('USERLOG','1')"
        Else
            RELFIELD = "update invmaxno set sno='" & (LastVal + 1).ToString() & "' where itype='USERLOG'"
        End If

        Using MYCOMM2 = New OleDbCommand()
            MYCOMM2.Connection = USERLOGCON
            MYCOMM2.CommandText = RELFIELD
            MYCOMM2.CommandType = CommandType.Text
            MYCOMM2.ExecuteNonQuery()
        End Using

        ' LastVal now equals the number just written to the counter, which links the header row
        ' and the product rows by the same value.
        LastVal = LastVal + 1
        Dim Changes As String = ""
        ' ValueText holds six colon-separated fields in a fixed order: invoice type, gross,
        ' product-wise tax, product-wise discount, freight and HSN code, for instance
        ' "Sale:1500.00:270.00:0:0:3004". An empty optional argument leaves its field blank but
        ' keeps the colons, so field positions never shift.
        Changes &= InvType.ToString() & ":" & gross.ToString().Trim() & ":" & ProdWiseTax.ToString().Trim() & ":" & ProdWiseDiscount.ToString().Trim() & ":" & Freight.ToString().Trim() & ":" & HSNCode.ToString().Trim()
        ' The user name is fixed, and the date and time come from the local clock as # literals.
        ' The backslashes in the date format make the slashes literal rather than the culture's
        ' date separator. The four ? markers are filled by position.
        SettingString = "INSERT INTO USERLOG(Username , Udate , Utime , Rtype , Recno, Cname,ValueText, UserLogNumber,EntryMode,RemarksStyle)" & _
                        "VALUES('Programmer',#" & Format(Date.Now, "MM\/dd\/yyyy") & "#,#" & Format(Date.Now, "hh:mm:ss tt") & "#,?,?,?,?," & LastVal.ToString() & "," & EntryMode & "," & RemarksStyle.ToString() & " )"

        DT = 0
        Using MYCOMM = New OleDbCommand()
            MYCOMM.Connection = USERLOGCON
            MYCOMM.CommandText = SettingString
            MYCOMM.CommandType = CommandType.Text
            ' OLE DB ignores parameter names and binds by order, so these four AddWithValue calls
            ' must stay in the same order as the markers for Rtype, Recno, Cname and ValueText.
            ' Prefixing with "" turns a Nothing argument into an empty string.
            MYCOMM.Parameters.AddWithValue("@Rtype", "" & StrRectype)
            MYCOMM.Parameters.AddWithValue("@Recno", "" & StrRecno)
            MYCOMM.Parameters.AddWithValue("@Cname", CmRempc)
            MYCOMM.Parameters.AddWithValue("@ValueText", Changes)
            DT = MYCOMM.ExecuteNonQuery()
        End Using

        ' Product rows are written only when a list is supplied; each one becomes a UserLogProduct
        ' row carrying the same LastVal.
        If ProductsUserLog Is Nothing = False Then
            Dim RemarksCode = 1
            Dim DTProducts = 0, ProductAction As Integer = 1

            For Each UserLogModelx As UserLogModel In ProductsUserLog


                ' Action codes: "M" maps to 2, "D" maps to 3, and any other value, including
                ' Nothing, maps to 1.
                RemarksCode = 1
                If UserLogModelx.Action = "M" Then
                    RemarksCode = 2
                ElseIf UserLogModelx.Action = "D" Then
                    RemarksCode = 3
                End If


                ' Product code, rate, discount and position are written into the SQL text as their
                ' ToString forms, so they must be numeric text the database accepts; only BatchNo
                ' goes through a parameter.
                RELFIELD = "INSERT INTO UserLogProduct(UserLogNumber,PNo1,BatchNo,Rate,Discount,[Action],ProductPos ) values(" & LastVal.ToString() & "," & UserLogModelx.ProductCode.ToString() & ",?," & UserLogModelx.Rates.ToString() & "," & UserLogModelx.Discount & "," & RemarksCode.ToString() & "," & UserLogModelx.ProductPos & ")"

                Using MYCOMM2 = New OleDbCommand()
                    MYCOMM2.Connection = USERLOGCON
                    MYCOMM2.CommandText = RELFIELD
                    MYCOMM2.CommandType = CommandType.Text
                    ' A Nothing batch number is stored as an empty string.
                    MYCOMM2.Parameters.AddWithValue("@BatchNo", If(UserLogModelx.BatchNo, ""))
                    DTProducts += MYCOMM2.ExecuteNonQuery()
                End Using

            Next
        End If

        USERLOGCON.Close()

        ' Returning here keeps the normal path from falling into the error handler below.
        Return DT
L0:
        ' Shows the error text and resumes at the statement after the one that failed. When
        ' started through WriteUserlog_Thread, this message box appears from the logging thread.
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Launches the print program located next to the application executable and passes the whole
    ''' print request as one argument string. The string starts with FORM_PREVIEW@, the form text
    ''' and an @. It then lists, separated by |PMS|, the record name, record number, start page, end
    ''' page, copy count, printer device, extra info, the fixed tag PMS1, the logged-in operator,
    ''' the connection string and two trailing slots that stay empty. The fields are told apart only
    ''' by position. Errors are ignored, and the function returns Nothing.
    ''' </summary>
    Public Function WindowsPrintingCustomDLL(ByVal FormText As String, ByVal recno As String, Optional ByVal RecNm As String = "", Optional ByVal StPg As Integer = 0, Optional ByVal EnPg As Integer = 0, Optional ByVal N_Copies As Integer = 0, Optional ByVal PrintToDevice As String = "", Optional ByVal ExtraInfo As String = "", Optional ByVal ADOStrcnn As String = "")
        On Error Resume Next
        Dim ExtraArg1 As Object, ExtraArg2 As Object
        Dim strFileToExecute As String
        Dim strParameters As String
        strParameters = String.Empty

        Dim s1 As String = "@"
        strFileToExecute = Application.StartupPath & "\PmsPrtwnNet4v2.exe"
        strParameters = ("FORM_PREVIEW@" & FormText) & s1 & "|PMS|" & RecNm & "|PMS|" & recno & "|PMS|" & StPg & "|PMS|" & EnPg & "|PMS|" & N_Copies & "|PMS|" & PrintToDevice & "|PMS|" & ExtraInfo & "|PMS|" & "PMS1" & "|PMS|" & pmsLoanV4Global.LoginOperator & "|PMS|" & ADOStrcnn & "|PMS|" & ExtraArg1 & "|PMS|" & ExtraArg2
        Dim Proc As New Process
        Process.Start(strFileToExecute, strParameters)
        Proc.WaitForExit()
        Proc.Kill()
    End Function

    ''' <summary>
    ''' Computes a party's net outstanding amount up to currDate by gathering unpaid documents from
    ''' several tables and adding or subtracting what is still due on each. Opening 'Distribution'
    ''' balances, sales, unconverted packs and transfers out add gross minus paid; credit notes and
    ''' credit money lines subtract it; journal lines are handled as described in the loop below. A
    ''' display grid dt2 and two text-width counters are built along the way, but only the total
    ''' leaves the method. Example: opening due 500, a sale of 1000 with 400 paid, an unpaid credit
    ''' note of 200 and a money credit of 300 with 100 applied give 500 + 600 - 200 - 200 = 700.
    ''' </summary>
    Public Function AgeOutPartyForWhole(ByRef pcode As Long, ByVal currDate As String, ByVal ADOStrcnn As String, ByVal ignoreJrnl As String) As Double
        On Error Resume Next

        ' pcode arrives as a number, so its text has no spaces and idx is 0; the party code is the
        ' whole value, for example 125 gives "125" and p_Code 125.
        Dim strPcode As String = CStr(pcode)
        If strPcode = "" Then Return 0
        Dim idx = strPcode.LastIndexOf(" ") + 1
        Dim p_Code As Integer = Val(strPcode.Substring(idx))
        Dim code As Integer
        Dim RecId(), sno(), ln As Integer
        Dim DtParty As DateTime

        Dim IndDT As New DataTable
        Dim sqlstr As String = ""
        Dim ADapter As New OleDbDataAdapter()
        sqlstr = "Select * from [company]"
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(IndDT)
        ADapter.Dispose()

        ' cdt1 takes the financial-year start from the first company row, and cdt2 takes the
        ' cut-off date with any time of day dropped. cdt2 bounds every date filter below, while
        ' opening rows are taken with no date limit.
        cdt1 = CDate(IndDT.Rows(0).Item("yearfrom"))
        cdt2 = CDate(Format(CDate(currDate), "dd/MM/yyyy"))

        Dim myDtset As New DataSet
        myDtset.Tables.Clear()
        Dim mDv As DataView
        Dim dt2 As New DataTable

        Dim dt3 As New DataTable
        ' dt3 supplies the first parameter row, whose SALEREPORTWORD and toutreportword columns
        ' become the label prefixes for sale and transfer-out rows.
        sqlstr = "select * from parameter"
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dt3)


        sqlstr = "select no1 as invno, [date] as invdate, dramount as gross, paid, narration as remarks " & _
        "from openingbalance where paid < dramount and type = 'Distribution' and pcode = " & p_Code.ToString().Trim & " order by [no1],date"

        Dim dtOpening As New DataTable
        dtOpening.Clear()
        dtOpening.TableName = "dtOpening"
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dtOpening)
        myDtset.Tables.Add(dtOpening)

        sqlstr = "select invno, invdate, gross, paid, remarks " & _
"from sale where paid < gross  and pcode = " & p_Code.ToString().Trim & " order by [invdate],[invno]"
        Dim dtSale As New DataTable
        dtSale.Clear()
        dtSale.TableName = "dtSale"
        ADapter.Dispose()
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dtSale)
        myDtset.Tables.Add(dtSale)


        ' Credit notes use paid <> gross instead of paid < gross, so over-applied notes are
        ' included too. For those, gross minus paid is negative, and subtracting it raises the
        ' total.
        sqlstr = "select creditno as invno, creditdate as invdate, gross, paid, remarks " & _
"from credit where paid <> gross and pcode = " & p_Code.ToString().Trim & " order by [creditdate],[creditno]"
        Dim dtCredit As New DataTable
        dtCredit.Clear()
        dtCredit.TableName = "dtCredit"
        ADapter.Dispose()
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dtCredit)
        myDtset.Tables.Add(dtCredit)

        sqlstr = "select invno, invdate, gross, paid, remarks " & _
"from transferout where paid < gross and pcode = " & p_Code.ToString().Trim & " Order by [invdate],[invno]"

        Dim dtTout As New DataTable
        dtTout.Clear()
        dtTout.TableName = "dtTransferout"
        ADapter.Dispose()
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dtTout)
        myDtset.Tables.Add(dtTout)


        ' Only credit-side money lines (acctype 'Cr') are taken, with the credit amount exposed as
        ' gross so the loop below can read it under the same name as the other sources.
        sqlstr = "select mno as invno, mdate as invdate, cramount as gross, paid, '' as remarks " & _
"from moneydetail where paid < cramount and pcode = " & p_Code.ToString().Trim & " and acctypE='Cr' order by [mdate],[mno]"

        Dim dtMoney As New DataTable
        dtMoney.Clear()
        dtMoney.TableName = "dtMoney"
        ADapter.Dispose()
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dtMoney)
        myDtset.Tables.Add(dtMoney)

        ' Money headers are loaded in full so each money line can look up its narration by mno in
        ' memory; journal headers are handled the same way further down.
        sqlstr = "select mno, narration from [money] "
        Dim dtMoneyMain As New DataTable
        dtMoneyMain.Clear()
        dtMoneyMain.TableName = "dtMoneyMain"
        ADapter.Dispose()
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dtMoneyMain)

        ' ignoreJrnl is inserted into NOT IN(...) exactly as given, so it must be a
        ' comma-separated list of journal numbers in SQL form, such as 12,15. A blank value drops
        ' that condition.
        If ignoreJrnl.Trim <> "" Then
            ' A journal line qualifies when either its debit or its credit still has an unpaid
            ' portion; dramount is carried so the loop can compute the debit remainder.
            sqlstr = "select mno as invno, mdate as invdate, cramount as gross, paid, '' as remarks, dramount as dramount " & _
                    "from journaldetail where (paid < dramount or paid < cramount) and pcode = " & p_Code.ToString().Trim & " and mno not in(" & ignoreJrnl & ") order by [mdate],[mno]"
        Else
            sqlstr = "select mno as invno, mdate as invdate, cramount as gross, paid, '' as remarks, dramount as dramount " & _
                    "from journaldetail where (paid < dramount or paid < cramount) and pcode = " & p_Code.ToString().Trim & " order by [mdate],[mno]"
        End If


        Dim dtJournal As New DataTable
        dtJournal.Clear()
        dtJournal.TableName = "dtJournal"
        ADapter.Dispose()
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dtJournal)
        myDtset.Tables.Add(dtJournal)

        sqlstr = "select mno, narration from [journal] "
        Dim dtJournalMain As New DataTable
        dtJournalMain.Clear()
        dtJournalMain.TableName = "dtJournalMain"
        ADapter.Dispose()
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dtJournalMain)

        sqlstr = "select invno, invdate, gross, paid, remarks, 0 as dramount " & _
"from pack where convert = false and  paid < gross  and pcode = " & p_Code.ToString().Trim & " order by [invdate],[invno]"

        Dim dtPack As New DataTable
        dtPack.Clear()
        dtPack.TableName = "dtPack"
        ADapter.Dispose()
        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dtPack)
        myDtset.Tables.Add(dtPack)

        dt2.Clear()
        dt2 = New DataTable
        dt2.Columns.Add(New DataColumn("No.", GetType(String)))
        dt2.Columns.Add(New DataColumn("Bill Amt.", GetType(String)))
        dt2.Columns.Add(New DataColumn("Bill Date", GetType(String)))
        dt2.Columns.Add(New DataColumn("Due Amt.", GetType(String)))
        dt2.Columns.Add(New DataColumn("Narration", GetType(String)))

        Dim dtTemp0 As Date
        Dim dTotTemp0 As Double = 0

        Dim TempRow As DataRow
        dtTemp0 = cdt1

        dTotTemp0 = 0.0

        Dim cgToencode As Integer = 0
        Dim cgToTextbox As Integer = 0

        ' Opening rows are taken in query order with no date filter, and each adds gross minus
        ' paid to the total.
        For Each Cmrem As DataRow In dtOpening.Rows()
            TempRow = dt2.NewRow()
            dt2.Rows.Add(TempRow)

            TempRow(0) = "Opn. - " & Cmrem("invno").ToString()
            TempRow(1) = Format(Cmrem("gross"), "########0.00")
            TempRow(2) = Format(Cmrem("invdate"), "dd/MM/yyyy")
            TempRow(3) = Format(Cmrem("gross") - Cmrem("paid"), "########0.00")
            dTotTemp0 = dTotTemp0 + Cmrem("gross") - Cmrem("paid")


            TempRow(4) = Cmrem("remarks").ToString()

            ' cgToencode and cgToTextbox track the longest number label and the longest remark
            ' seen across all sources.
            If Cmrem("invno").ToString().Length > cgToencode Then
                cgToencode = CStr(Cmrem("invno").ToString()).Length
            End If

            If Cmrem("remarks").ToString().Length > cgToTextbox Then
                cgToTextbox = CStr(Cmrem("remarks").ToString()).Length
            End If

        Next

        mDv = New DataView
        mDv = dtSale.DefaultView
        ' The filter date is written MM/dd/yyyy between # marks, the literal form that DataView
        ' expressions parse independently of culture; rows dated after the cut-off are skipped.
        mDv.RowFilter = "invdate<=#" & Format((cdt2), "MM\/dd\/yyyy") & "#"
        mDv.Sort = "invdate asc"

        For i As Integer = 0 To mDv.Count - 1
            TempRow = dt2.NewRow()
            dt2.Rows.Add(TempRow)
            ' The sale label prefix comes from the SALEREPORTWORD parameter when it is set, giving
            ' for example "INV-27"; otherwise the label is "SALE-27".
            If dt3.Rows(0).Item("SALEREPORTWORD").ToString.Length > 0 Then
                TempRow(0) = dt3.Rows(0).Item("SALEREPORTWORD").ToString & "-" & mDv(i)("invno").ToString().Trim
            Else
                TempRow(0) = "SALE-" & mDv(i)("invno").ToString().Trim
            End If

            TempRow(1) = Format(Val(mDv(i)("gross").ToString()), "########0.00")
            TempRow(2) = Format(mDv(i)("invdate"), "dd/MM/yyyy")
            TempRow(3) = Format(mDv(i)("gross") - mDv(i)("paid"), "########0.00")
            dTotTemp0 = dTotTemp0 + (mDv(i)("gross") - mDv(i)("paid"))

            TempRow(4) = mDv(i)("remarks").ToString()

            If TempRow(0).ToString().Length > cgToencode Then
                cgToencode = CStr(TempRow(0).ToString()).Length
            End If

            If TempRow(4).ToString().Length > cgToTextbox Then
                cgToTextbox = CStr(TempRow(4).ToString()).Length
            End If
        Next
        mDv.Dispose()

        mDv = New DataView
        mDv = dtPack.DefaultView
        mDv.RowFilter = "invdate<=#" & Format((cdt2), "MM\/dd\/yyyy") & "#"
        mDv.Sort = "invdate asc"
        For i As Integer = 0 To mDv.Count - 1
            TempRow = dt2.NewRow()
            dt2.Rows.Add(TempRow)
            TempRow(0) = "PACK-" & mDv(i)("invno").ToString().Trim
            TempRow(1) = Format(mDv(i)("gross"), "########0.00")
            TempRow(2) = Format(mDv(i)("invdate"), "dd/MM/yyyy")
            TempRow(3) = Format(mDv(i)("gross") - mDv(i)("paid"), "########0.00")
            dTotTemp0 = dTotTemp0 + (mDv(i)("gross") - mDv(i)("paid"))

            TempRow(4) = mDv(i)("remarks")
            If TempRow(0).ToString().Length > cgToencode Then
                cgToencode = CStr(TempRow(0).ToString()).Length
            End If

            If TempRow(4).ToString().Length > cgToTextbox Then
                cgToTextbox = CStr(TempRow(4).ToString()).Length
            End If
        Next
        mDv.Dispose()

        mDv = New DataView
        mDv = dtTout.DefaultView
        mDv.RowFilter = "invdate<=#" & Format((cdt2), "MM\/dd\/yyyy") & "#"
        mDv.Sort = "invdate asc"
        For i As Integer = 0 To mDv.Count - 1
            TempRow = dt2.NewRow()
            dt2.Rows.Add(TempRow)
            ' Transfer-out labels always use the toutreportword parameter as their prefix, with no
            ' default text when it is blank.
            TempRow(0) = dt3.Rows(0).Item("toutreportword") & " - " & mDv(i)("invno").ToString().Trim
            TempRow(1) = Format(mDv(i)("gross"), "########0.00")
            TempRow(2) = Format(mDv(i)("invdate"), "dd/MM/yyyy")
            TempRow(3) = Format(mDv(i)("gross") - mDv(i)("paid"), "########0.00")
            dTotTemp0 = dTotTemp0 + (mDv(i)("gross") - mDv(i)("paid"))

            TempRow(4) = mDv(i)("remarks").ToString()

            If TempRow(0).ToString().Length > cgToencode Then
                cgToencode = CStr(TempRow(0).ToString()).Length
            End If

            If TempRow(4).ToString().Length > cgToTextbox Then
                cgToTextbox = CStr(TempRow(4).ToString()).Length
            End If
        Next
        mDv.Dispose()

        mDv = New DataView
        mDv = dtCredit.DefaultView
        mDv.RowFilter = "invdate<=#" & Format((cdt2), "MM\/dd\/yyyy") & "#"
        mDv.Sort = "invdate asc"
        For i As Integer = 0 To mDv.Count - 1
            TempRow = dt2.NewRow()
            dt2.Rows.Add(TempRow)
            ' Credit notes reduce the outstanding amount: the due column shows the remainder
            ' negated, and the total subtracts it. For gross 200 and paid 50, the row shows
            ' -150.00.
            TempRow(0) = "Credit - " & mDv(i)("invno").ToString().Trim
            TempRow(1) = Format(mDv(i)("gross"), "########0.00")
            TempRow(2) = Format(mDv(i)("invdate"), "dd/MM/yyyy")
            TempRow(3) = Format((mDv(i)("gross") - mDv(i)("paid")) * -1, "########0.00")
            dTotTemp0 = dTotTemp0 - (mDv(i)("gross") - mDv(i)("paid"))

            TempRow(4) = mDv(i)("remarks").ToString.Trim
            If TempRow(0).ToString().Length > cgToencode Then
                cgToencode = CStr(TempRow(0).ToString()).Length
            End If

            If TempRow(4).ToString().Length > cgToTextbox Then
                cgToTextbox = CStr(TempRow(4).ToString()).Length
            End If
        Next
        mDv.Dispose()

        mDv = New DataView
        mDv = dtMoney.DefaultView
        mDv.RowFilter = "invdate<=#" & Format((cdt2), "MM\/dd\/yyyy") & "#"
        mDv.Sort = "invdate asc"

        For i As Integer = 0 To mDv.Count - 1
            TempRow = dt2.NewRow()
            dt2.Rows.Add(TempRow)
            ' Money credits work like credit notes, negated in the row and subtracted from the
            ' total. The narration comes from the matching money header, or stays empty when no
            ' header matches.
            TempRow(0) = "Money - " & mDv(i)("invno").ToString()
            TempRow(1) = Format(mDv(i)("gross"), "########0.00")
            TempRow(2) = Format(mDv(i)("invdate"), "dd/MM/yyyy")
            TempRow(3) = Format((mDv(i)("gross") - mDv(i)("paid")) * -1, "########0.00")
            dTotTemp0 = dTotTemp0 - (mDv(i)("gross") - mDv(i)("paid"))

            Dim arr2() As DataRow
            arr2 = dtMoneyMain.Select("mno='" & mDv(i)("invno") & "'")

            If arr2.Length > 0 Then
                TempRow(4) = arr2(0)("narration").ToString()
            Else
                TempRow(4) = ""
            End If

            If TempRow(0).ToString().Length > cgToencode Then
                cgToencode = CStr(TempRow(0).ToString()).Length
            End If

            If TempRow(4).ToString().Length > cgToTextbox Then
                cgToTextbox = CStr(TempRow(4).ToString()).Length
            End If
        Next
        mDv.Dispose()

        mDv = New DataView
        mDv = dtJournal.DefaultView
        mDv.RowFilter = "invdate<=#" & Format((cdt2), "MM\/dd\/yyyy") & "#"
        mDv.Sort = "invdate asc"

        Dim myJBal As Double
        Dim tmp1 As Double
        Dim ctrmp As Double

        ' Journal lines: when the credit amount is above zero, the full credit is negated,
        ' ignoring paid, and shown in the amount column with a "Journal - " prefix; otherwise the
        ' debit remainder (dramount minus paid) is added. A credit of 300 lowers the total by 300,
        ' and a debit of 400 with 100 paid raises it by 300.
        For i As Integer = 0 To mDv.Count - 1
            TempRow = dt2.NewRow()
            dt2.Rows.Add(TempRow)
            TempRow(3) = Format(mDv(i)("invdate"), "dd/MM/yyyy")
            TempRow(0) = "Journal - " & mDv(i)("invno")
            If Val(mDv(i)("gross").ToString()) > 0 Then
                tmp1 = mDv(i)("gross") * -1
                TempRow(1) = "Journal - " & Format(tmp1, "########0.00")
            Else
                tmp1 = mDv(i)("dramount") - mDv(i)("paid")
                TempRow(1) = Format(tmp1, "########0.00")
            End If

            ctrmp = 0.0
            ctrmp = myJBal + tmp1


            ' The due column ends up holding the signed journal amount; the date written into it a
            ' few lines earlier is overwritten here.
            TempRow(3) = Format(tmp1, "########0.00")
            dTotTemp0 = dTotTemp0 + tmp1


            Dim arr2() As DataRow
            arr2 = dtJournalMain.Select("mno='" & mDv(i)("invno") & "'")

            If arr2.Length > 0 Then
                TempRow(4) = arr2(0)("narration").ToString()
            Else
                TempRow(4) = ""
            End If

            If TempRow(0).ToString().Length > cgToencode Then
                cgToencode = CStr(TempRow(0).ToString()).Length
            End If

            If TempRow(4).ToString().Length > cgToTextbox Then
                cgToTextbox = CStr(TempRow(4).ToString()).Length
            End If
        Next


        dtTemp0 = dtTemp0.AddDays(1)


        ' Three trailing rows follow: a blank spacer, a row carrying the formatted grand total in
        ' the due column, and another blank row.
        TempRow = dt2.NewRow()
        dt2.Rows.Add(TempRow)


        TempRow = dt2.NewRow()
        dt2.Rows.Add(TempRow)
        TempRow(3) = Format(dTotTemp0, "########0.00")


        TempRow = dt2.NewRow()
        dt2.Rows.Add(TempRow)

        dtOpening.Dispose()
        dtSale.Dispose()
        dtCredit.Dispose()
        dtTout.Dispose()
        dtMoney.Dispose()
        dtJournal.Dispose()
        dtPack.Dispose()

        ADapter.Dispose()
        myDtset.Dispose()
        ADapter = Nothing

        ' By this point dt2 holds at least the three trailing rows, so the total is what gets
        ' returned, and it is 0 when no document qualified.
        If dt2.Rows.Count > 0 Then

            Return dTotTemp0
        Else

        End If
        Return Nothing

    End Function

    Public Function getAddedPrincipalAmt(ByRef pcode As Long, ByVal currDate As String, ByVal LoanDate As String, ByVal ADOStrcnn As String) As Double
        On Error Resume Next

        Dim strPcode As String = CStr(pcode)
        If strPcode = "" Then Return 0
        Dim idx = strPcode.LastIndexOf(" ") + 1
        Dim p_Code As Integer = Val(strPcode.Substring(idx))
        Dim code As Integer
        Dim RecId(), sno(), ln As Integer
        Dim DtParty As DateTime

        Dim dtInvDetail As New DataTable

        Dim sqlstr As String = ""
        Dim ADapter As New OleDbDataAdapter()

        Dim myDtset As New DataSet
        myDtset.Tables.Clear()
        Dim mDv As DataView
        Dim dt2 As New DataTable

        Dim dt3 As New DataTable


        ' Selects the party's journal lines whose paid amount is below the debit or the credit
        ' amount, ordered by date and number.
        sqlstr = "select A.mno as invno,  A.cramount as gross, paid, '' as remarks, dramount as dramount " & _
                    "from journaldetail as A  where (paid < dramount or paid < cramount) and pcode = " & p_Code.ToString().Trim & " order by [mdate],[mno]"


        Dim dtJournal As New DataTable

        ADapter = New OleDbDataAdapter(sqlstr, ADOStrcnn)
        ADapter.Fill(dtJournal)

    End Function

    ''' <summary>
    ''' Computes the balance of account acc as at the start of cdtt. The result is the opening
    ''' balance (dropening minus cropening), plus debits, minus credits posted from the
    ''' financial-year start to the day before cdtt. It queries through its own ADODB connection,
    ''' built from the connection string of pmsLoanV4Global.G_con, while the two adjustment lookups
    ''' use G_con itself. Callers may pass ready party and company recordsets, which are cloned
    ''' rather than queried again. It returns Nothing when the party is not found, and only the
    ''' opening balance when the year starts on or after cdtt.
    ''' </summary>
    Public Function ReturnBalance(ByRef acc As Integer, ByRef cdtt As Date, Optional ByRef showsale As Object = 1, Optional ByRef showtout As Object = 1, Optional ByVal xMytablep333 As Recordset = Nothing, Optional ByVal xMytablec11000 As Recordset = Nothing)
        On Error Resume Next
        Dim xcn As ADODB.Connection
        xcn = New ADODB.Connection
        Dim constr As String = String.Empty
        constr = pmsLoanV4Global.G_con.ConnectionString
        xcn.Open(constr)

        Dim acctp As Integer
        Dim dt1, dt2 As DateTime
        Dim mysql As String = String.Empty
        Dim saleamt, purtot, pcrtot, typaid, cbspl, purbillcomm, caretot, pdtot, jbal, cpur, pdrtot, jsl, cretot, drpur, cjbal, dbspl, salebillcomm, mjtot2t, vtot, mtot, mjtott, mjtot3t, purreturn, mjtot2, vdtot, mfromtot, mjtot, mjtot3 As Double

        Dim myStockRs As Recordset = New Recordset
        Dim myCRs As Recordset = New Recordset
        Dim myDRs As Recordset = New Recordset
        Dim myPurt As Recordset = New Recordset
        Dim myPR2 As Recordset = New Recordset
        Dim myPR3 As Recordset = New Recordset
        Dim myPR4 As Recordset = New Recordset
        Dim myPur As Recordset = New Recordset
        Dim myTinRs As Recordset = New Recordset
        Dim myDebitRs As Recordset = New Recordset
        Dim myCreditRs As Recordset = New Recordset
        Dim mySaleR As Recordset = New Recordset
        Dim myToutR As Recordset = New Recordset
        Dim mpfromr As Recordset = New Recordset
        Dim mptor As Recordset = New Recordset
        Dim mvrx As Recordset = New Recordset
        Dim mvrtx As Recordset = New Recordset
        Dim mmjrx As Recordset = New Recordset
        Dim mmjrtx As Recordset = New Recordset
        Dim mvrx2 As Recordset = New Recordset
        Dim mvrtx2 As Recordset = New Recordset
        Dim mmmjrx As Recordset = New Recordset
        Dim myCSum As Recordset = New Recordset
        Dim mmmjrtx As Recordset = New Recordset
        Dim myPR As Recordset = New Recordset

        saleamt = 0
        purtot = 0
        pcrtot = 0
        typaid = 0
        cbspl = 0
        salebillcomm = 0
        dbspl = 0

        ' A supplied party recordset is cloned so its own Filter and cursor stay untouched, and
        ' the clone is then filtered to pcode = acc.
        If Not IsNothing(xMytablep333) Then
            myPR = Nothing
            myPR = New Recordset
            myPR = xMytablep333.Clone(LockTypeEnum.adLockUnspecified)
            myPR.Filter = "pcode =" & acc
        Else
            mysql = "select * from party where pcode=" & acc & " order by pname"
            myPR = Nothing
            myPR = New Recordset
            myPR.Open(mysql, xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
        End If
        If Not IsNothing(xMytablec11000) Then
            myCSum = Nothing
            myCSum = New Recordset
            myCSum = xMytablec11000.Clone(LockTypeEnum.adLockUnspecified)
        Else
            mysql = "select * from company"
            myCSum = Nothing
            myCSum = New Recordset
            myCSum.Open(mysql, xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
        End If

        ' With no matching party the method falls past every branch and returns Nothing.
        If myPR.RecordCount > 0 Then

            acctp = myPR.Fields("accounttype").Value
            ' dt2 is the day before cdtt, so documents dated cdtt itself are not part of the
            ' balance; dt1 is the year start taken from the company row.
            dt2 = cdtt.AddDays(-1)
            dt1 = myCSum.Fields("yearfrom").Value
            ' The opening balance is debit opening minus credit opening: for dropening 1000 and
            ' cropening 250 it starts at 750.
            dbspl = myPR.Fields("dropening").Value - myPR.Fields("cropening").Value

            ' Account code 4 also adds the opening stock value, summing (quantity plus free
            ' quantity) times purchase rate across prodstockopening.
            If acc = 4 Then
                myStockRs = Nothing
                myStockRs = New Recordset
                myStockRs.Open("Select sum((quantity+quantityfree) *purchaserate) As ss2 from prodstockopening ", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)

                If IsNumeric(myStockRs.Fields("ss2").Value) Then
                    dbspl += Format(myStockRs.Fields("ss2").Value, "#########0.00")
                End If
            End If


            ' When the year starts on or after cdtt there is no period to add, so only the opening
            ' balance is returned.
            If dt1 >= cdtt Then
                cbspl = dbspl
                Return cbspl
            Else


                ' Account types 1 and 2 read this party's own totals of sales, transfers out,
                ' purchases, transfers in, credit notes and debit notes. A showsale or showtout
                ' value other than 1 replaces the matching total with a query that selects 0, so
                ' that total contributes nothing.
                If myPR.Fields("accounttype").Value = 1 Or myPR.Fields("accounttype").Value = 2 Then


                    If showsale = 1 Then
                        myCRs = Nothing
                        myCRs = New Recordset
                        ' Each date is turned into MM-dd-yyyy text for the # literals by cutting
                        ' its default string form with Mid. This assumes that string reads
                        ' dd/MM/yyyy with a two-digit day and month.
                        myCRs.Open("Select sum(sale.gross) As billtot from sale where invdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# And #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# And pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                    Else
                        myCRs = Nothing
                        myCRs = New Recordset
                        myCRs.Open("Select 0 As billtot from sale where invno='0' and pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                    End If
                    If showtout = 1 Then
                        myDRs = Nothing
                        myDRs = New Recordset
                        myDRs.Open("select sum(transferout.gross) as billtot from transferout where invdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# and postinginaccount = true and pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                    Else
                        myDRs = Nothing
                        myDRs = New Recordset
                        myDRs.Open("select 0 as billtot from transferout where invno='0'  and postinginaccount = true and pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                    End If
                    myPurt = Nothing
                    myPurt = New Recordset
                    myPR2 = Nothing
                    myPR2 = New Recordset
                    myPR3 = Nothing
                    myPR3 = New Recordset
                    ' myPR4 is closed before reuse when it is still open, because an ADODB
                    ' recordset cannot be opened again while open.
                    If myPR4.State = 1 Then myPR4.Close()
                    myPurt.Open("select sum(purchase.invamt) as purtot from purchase where sdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# and pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                    myPR2.Open("select sum(transferin.invamt) as purtot from transferin where sdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# and postinginaccount = true and pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                    myPR3.Open("select sum(credit.gross) as purtot from credit where creditdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# and pcode = " & LTrim(Str(acc)) & " and postinginaccount = true", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                    myPR4.Open("select sum(debit.gross) as purtot from debit where creditdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# and postinginaccount = true and pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)

                    ' Each Null sum, meaning no matching rows, becomes 0; other values pass
                    ' through a two-decimal format string and are converted back to Double, which
                    ' rounds them.
                    If IsDBNull(myCRs.Fields("billtot").Value) Then
                        salebillcomm = 0
                    Else
                        salebillcomm = Format(myCRs.Fields("billtot").Value, "#########0.00")
                    End If
                    If IsDBNull(myPR3.Fields("purtot").Value) Then
                        drpur = 0
                    Else
                        drpur = Format(myPR3.Fields("purtot").Value, "#########0.00")
                    End If
                    If IsDBNull(myPR4.Fields("purtot").Value) Then
                        caretot = 0
                    Else
                        caretot = Format(myPR4.Fields("purtot").Value, "#########0.00")
                    End If
                    If IsDBNull(myDRs.Fields("billtot").Value) Then
                        purbillcomm = 0
                    Else
                        purbillcomm = Format(myDRs.Fields("billtot").Value, "#########0.00")
                    End If
                    If IsDBNull(myPurt.Fields("purtot").Value) Then
                        cpur = 0
                    Else
                        cpur = Format(myPurt.Fields("purtot").Value, "#########0.00")
                    End If
                    If IsDBNull(myPR2.Fields("purtot").Value) Then
                        pdrtot = 0
                    Else
                        pdrtot = Format(myPR2.Fields("purtot").Value, "#########0.00")
                    End If

                End If

                purreturn = 0
                cretot = 0
                ' Account code 2 adds, across all parties, purchase totals plus excise and kot
                ' amounts less product discount, and the same for posted transfers in.
                If acc = 2 Then
                    myPur = Nothing
                    myPur = New Recordset
                    myPur.Open("select sum(purchase.total+purchase.exciseamt+purchase.kotamt-purchase.proddis) as puractot from purchase where sdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                    If Not IsDBNull(myPur.Fields("puractot").Value) Then
                        purreturn = Format(myPur.Fields("puractot").Value, "#########0.00")
                    End If
                    myTinRs = Nothing
                    myTinRs = New Recordset
                    myTinRs.Open("select sum(transferin.total+transferin.exciseamt+transferin.kotamt-transferin.proddis) as puractot from transferin where sdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# and postinginaccount = true ", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                    If Not IsDBNull(myTinRs.Fields("puractot").Value) Then
                        pdtot = Format(myTinRs.Fields("puractot").Value, "#########0.00")
                    End If
                Else
                    ' Account code 6 collects posted debit-note amounts less discount. That figure
                    ' is then replaced by the absolute value of summed purchase other adjustments
                    ' when that sum is not Null. Either way it lands on the credit side as cjbal.
                    If acc = 6 Then
                        myDebitRs = Nothing
                        myDebitRs = New Recordset
                        myDebitRs.Open("select sum(debit.amount-debit.lessdiscount) as puractot from debit where creditdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# and postinginaccount = true ", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                        If Not IsDBNull(myDebitRs.Fields("puractot").Value) Then
                            cjbal = Format(myDebitRs.Fields("puractot").Value, "#########0.00")
                        End If

                        myDebitRs = Nothing
                        myDebitRs = New Recordset
                        myDebitRs.Open("select sum(purchase.otheradj) as puractot from purchase where sdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# ", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                        If Not IsDBNull(myDebitRs.Fields("puractot").Value) Then
                            If myDebitRs.Fields("puractot").Value > 0 Then
                                cjbal = Format(myDebitRs.Fields("puractot").Value, "#########0.00")
                            Else
                                cjbal = Format((myDebitRs.Fields("puractot").Value) * -1, "#########0.00")
                            End If

                        End If
                    Else
                        ' Account code 7 takes posted credit-note amounts less discount, across
                        ' all parties, as a debit (jbal).
                        If acc = 7 Then
                            myCreditRs = Nothing
                            myCreditRs = New Recordset
                            myCreditRs.Open("select sum(credit.amount - credit.lessdiscount) as saleactot from credit where creditdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# and postinginaccount = true", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                            If Not IsDBNull(myCreditRs.Fields("saleactot").Value) Then
                                jbal = Format(myCreditRs.Fields("saleactot").Value, "#########0.00")
                            End If
                        Else
                            ' Account code 3 takes sales totals less product-wise discount
                            ' (cretot) and posted transfer-out totals computed the same way (jsl),
                            ' both on the credit side. A showsale or showtout value of 0 swaps in
                            ' a query that selects 0.
                            If acc = 3 Then


                                If showsale = 0 Then
                                    mySaleR = Nothing
                                    mySaleR = New Recordset
                                    mySaleR.Open("select 0 as saleactot from sale where invdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                                Else
                                    mySaleR = Nothing
                                    mySaleR = New Recordset
                                    mySaleR.Open("select sum(sale.total-sale.prodwisediscount) as saleactot from sale where invdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                                End If

                                If Not IsDBNull(mySaleR.Fields("saleactot").Value) Then
                                    cretot = Format(mySaleR.Fields("saleactot").Value, "#########0.00")
                                End If

                                If showtout = 0 Then
                                    myToutR = Nothing
                                    myToutR = New Recordset
                                    myToutR.Open("select 0 as saleactot from transferout where invdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# and postinginaccount = true ", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                                Else
                                    myToutR = Nothing
                                    myToutR = New Recordset
                                    myToutR.Open("select sum(transferout.total-prodwisediscount) as saleactot from transferout where invdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "# and postinginaccount = true ", xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                                End If
                                If Not IsDBNull(myToutR.Fields("saleactot").Value) Then
                                    jsl = Format(myToutR.Fields("saleactot").Value, "#########0.00")
                                End If
                            End If

                        End If
                    End If
                End If

                Dim mySGSTRs As New Recordset

                Dim testVar1 As Object, testVar2 As Object
                ' The exclusion lists start with '0', so NOT IN(...) never receives an empty list;
                ' each loop then appends every FROMNO, quoted.
                testVar1 = "'0'"
                testVar2 = "'0'"

                mySGSTRs = Nothing
                mySGSTRs = New Recordset

                ' Collects the money numbers (fromno) adjusted against transfers out that are not
                ' posted in accounts, so those money lines are left out of the totals below. The
                ' UNION adds a 0 row whenever adjustvalue has any rows.
                mysql = "SELECT 0  AS FROMNO FROM ADJUSTVALUE " & _
                                            "UNION " & _
                                            "SELECT adjustvalue.fromno FROM adjustvalue " & _
                                            "LEFT JOIN transferout ON transferout.invno=adjustvalue.tono " & _
                                            "WHERE transferout.postinginaccount=false and UCASE(adjustvalue.totype)='TRANSFEROUT'"


                mySGSTRs.Open(mysql, pmsLoanV4Global.G_con, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)

                If mySGSTRs.RecordCount > 0 Then
                    mySGSTRs.MoveFirst()
                End If

                While Not mySGSTRs.EOF
                    If testVar1 = "" Then

                        testVar1 = "'" & mySGSTRs.Fields("FROMNO").Value & "'"
                    Else
                        testVar1 = testVar1 & ",'" & mySGSTRs.Fields("FROMNO").Value & "'"
                    End If

                    mySGSTRs.MoveNext()
                End While

                mySGSTRs = Nothing
                mySGSTRs = New Recordset

                ' The same list is built for unposted transfers in; it excludes voucher lines
                ' instead of money lines.
                mysql = " SELECT 0  AS FROMNO FROM ADJUSTVALUE " & _
                                            "UNION " & _
                                            "SELECT adjustvalue.fromno FROM adjustvalue " & _
                                            "LEFT JOIN TRANSFERIN ON TRANSFERIN.invno=adjustvalue.tono " & _
                                            "WHERE TRANSFERIN.postinginaccount=false and UCASE(adjustvalue.totype)='TRANSFERIN'"

                mySGSTRs.Open(mysql, pmsLoanV4Global.G_con, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)

                If mySGSTRs.RecordCount > 0 Then
                    mySGSTRs.MoveFirst()
                End If

                While Not mySGSTRs.EOF
                    If testVar2 = "" Then

                        testVar2 = "'" & mySGSTRs.Fields("FROMNO").Value & "'"
                    Else
                        testVar2 = testVar2 & ",'" & mySGSTRs.Fields("FROMNO").Value & "'"
                    End If

                    mySGSTRs.MoveNext()
                End While

                mpfromr = Nothing
                mpfromr = New Recordset
                mptor = Nothing
                mptor = New Recordset
                mvrx = Nothing
                mvrx = New Recordset
                mvrtx = Nothing
                mvrtx = New Recordset
                mmjrx = Nothing
                mmjrx = New Recordset
                mmjrtx = Nothing
                mmjrtx = New Recordset
                mvrx2 = Nothing
                mvrx2 = New Recordset
                mvrtx2 = Nothing
                mvrtx2 = New Recordset
                mmmjrx = Nothing
                mmmjrx = New Recordset
                mmmjrtx = Nothing
                mmmjrtx = New Recordset

                ' Ten period sums for the party: the credit and debit sides of money, voucher,
                ' journal, footerdetail and mjournal lines. Money, voucher, journal and mjournal
                ' lines take their date from the header through a left join, footer lines use
                ' their own mdate, and the exclusion lists above remove adjusted money and voucher
                ' entries.
                mpfromr.Open("select sum(moneydetail.cramount) as mfromtot from moneydetail left join [money] on moneydetail.mno = [money].mno where ([money].mdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#) and moneydetail.mno not in(" & testVar1 & ") and moneydetail.pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                mptor.Open("select sum(moneydetail.dramount) as mtotot from moneydetail left join [money] on moneydetail.mno = [money].mno  where ([money].mdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#)and moneydetail.mno not in(" & testVar1 & ") and moneydetail.pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                mvrx.Open("select sum(voucherdetail.cramount) as vfromtot from voucherdetail left join voucher on voucherdetail.mno = voucher.mno where (voucher.mdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#)AND VOUCHERDETAIL.MNO NOT IN (" & testVar2 & ") and voucherdetail.pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                mvrtx.Open("select sum(voucherdetail.dramount) as vtotot from voucherdetail left join voucher on voucherdetail.mno = voucher.mno where (voucher.mdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#) AND VOUCHERDETAIL.MNO NOT IN (" & testVar2 & ") and voucherdetail.pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                mmjrx.Open("select sum(journaldetail.cramount) as vfromtot from journaldetail left join journal on journaldetail.mno = journal.mno where (journal.mdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#) and journaldetail.pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                mmjrtx.Open("select sum(journaldetail.dramount) as vtotot from journaldetail left join journal on journaldetail.mno = journal.mno where (journal.mdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#) and journaldetail.pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                mvrx2.Open("select sum(footerdetail.cramount) as vfromtot from footerdetail where (mdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#) and footerdetail.pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                mvrtx2.Open("select sum(footerdetail.dramount) as vtotot from footerdetail where (mdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#) and footerdetail.pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                mmmjrx.Open("select sum(mjournaldetail.cramount) as vfromtot from mjournaldetail left join mjournal on mjournaldetail.mno = mjournal.mno where (mjournal.mdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#) and mjournaldetail.pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
                mmmjrtx.Open("select sum(mjournaldetail.dramount) as vtotot from mjournaldetail left join mjournal on mjournaldetail.mno = mjournal.mno where (mjournal.mdate between #" & Mid(dt1, 4, 2) & "-" & Mid(dt1, 1, 2) & "-" & Mid(dt1, 7, 4) & "# and #" & Mid(dt2, 4, 2) & "-" & Mid(dt2, 1, 2) & "-" & Mid(dt2, 7, 4) & "#) and mjournaldetail.pcode = " & LTrim(Str(acc)), xcn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)

                ' Each Null sum becomes 0. Credit sides land in mfromtot, vdtot, mjtot, mjtot2 and
                ' mjtot3, and debit sides in mtot, vtot, mjtott, mjtot2t and mjtot3t.
                If IsDBNull(mpfromr.Fields("mfromtot").Value) Then
                    mfromtot = 0
                Else
                    mfromtot = Format(mpfromr.Fields("mfromtot").Value, "#########0.00")
                End If
                If IsDBNull(mvrx.Fields("vfromtot").Value) Then
                    vdtot = 0
                Else
                    vdtot = Format(mvrx.Fields("vfromtot").Value, "#########0.00")
                End If
                If IsDBNull(mptor.Fields("mtotot").Value) Then
                    mtot = 0
                Else
                    mtot = Format(mptor.Fields("mtotot").Value, "#########0.00")
                End If
                If IsDBNull(mvrtx.Fields("vtotot").Value) Then
                    vtot = 0
                Else
                    vtot = Format(mvrtx.Fields("vtotot").Value, "#########0.00")
                End If
                If IsDBNull(mmjrx.Fields("vfromtot").Value) Then
                    mjtot = 0
                Else
                    mjtot = Format(mmjrx.Fields("vfromtot").Value, "#########0.00")
                End If
                If IsDBNull(mmjrtx.Fields("vtotot").Value) Then
                    mjtott = 0
                Else
                    mjtott = Format(mmjrtx.Fields("vtotot").Value, "#########0.00")
                End If
                If IsDBNull(mvrx2.Fields("vfromtot").Value) Then
                    mjtot2 = 0
                Else
                    mjtot2 = Format(mvrx2.Fields("vfromtot").Value, "#########0.00")
                End If
                If IsDBNull(mvrtx2.Fields("vtotot").Value) Then
                    mjtot2t = 0
                Else
                    mjtot2t = Format(mvrtx2.Fields("vtotot").Value, "##########0.00")
                End If
                If IsDBNull(mmmjrx.Fields("vfromtot").Value) Then
                    mjtot3 = 0
                Else
                    mjtot3 = Format(mmmjrx.Fields("vfromtot").Value, "#########0.00")
                End If
                If IsDBNull(mmmjrtx.Fields("vtotot").Value) Then
                    mjtot3t = 0
                Else
                    mjtot3t = Format(mmmjrtx.Fields("vtotot").Value, "##########0.00")
                End If

                ' Balance = debits minus credits. Debits are the debit sides above, sale and
                ' transfer-out bills, the opening balance, debit notes, the code 2 purchase and
                ' transfer-in totals, and the code 7 credit-note total. Credits are the credit
                ' sides above, purchases and transfers in, the code 3 sales and transfer-out
                ' totals, credit notes, and the code 6 adjustment. Each term passes through CStr
                ' and Val, so an unset term counts as 0. Example: opening 750, sales 2000,
                ' receipts 1200 and a credit note of 300 give 750 + 2000 - 1200 - 300 = 1250.
                cbspl = Val(CStr(mtot)) + Val(CStr(vtot)) + Val(CStr(mjtott)) + Val(CStr(mjtot2t)) + Val(CStr(mjtot3t)) + Val(CStr(salebillcomm)) + Val(CStr(purbillcomm)) + Val(CStr(dbspl)) + Val(CStr(caretot)) + Val(CStr(purreturn)) + Val(CStr(pdtot)) + Val(CStr(jbal)) - (Val(CStr(mfromtot)) + Val(CStr(vdtot)) + Val(CStr(mjtot)) + Val(CStr(mjtot2)) + Val(CStr(mjtot3)) + Val(CStr(cpur)) + Val(CStr(pdrtot)) + Val(CStr(jsl)) + Val(CStr(cretot)) + Val(CStr(drpur)) + Val(CStr(cjbal)))

                ' Recordsets and the connection are released before returning; each one is closed
                ' only when its State is 1 (open).
                If Not IsNothing(mpfromr) Then
                    If mpfromr.State = 1 Then
                        mpfromr.Close()
                        mpfromr = Nothing
                    End If
                End If
                If Not IsNothing(mptor) Then
                    If mptor.State = 1 Then
                        mptor.Close()
                        mptor = Nothing
                    End If
                End If
                If Not IsNothing(mvrx) Then
                    If mvrx.State = 1 Then
                        mvrx.Close()
                        mvrx = Nothing
                    End If
                End If
                If Not IsNothing(mvrtx) Then
                    If mvrtx.State = 1 Then
                        mvrtx.Close()
                        mvrtx = Nothing
                    End If
                End If
                If Not IsNothing(mmjrx) Then
                    If mmjrx.State = 1 Then
                        mmjrx.Close()
                        mmjrx = Nothing
                    End If
                End If
                If Not IsNothing(mmjrtx) Then
                    If mmjrtx.State = 1 Then
                        mmjrtx.Close()
                        mmjrtx = Nothing
                    End If
                End If
                If Not IsNothing(mvrx2) Then
                    If mvrx2.State = 1 Then
                        mvrx2.Close()
                        mvrx2 = Nothing
                    End If
                End If
                If Not IsNothing(mvrtx2) Then
                    If mvrtx2.State = 1 Then
                        mvrtx2.Close()
                        mvrtx2 = Nothing
                    End If
                End If
                If Not IsNothing(mmmjrx) Then
                    If mmmjrx.State = 1 Then
                        mmmjrx.Close()
                        mmmjrx = Nothing
                    End If
                End If
                If Not IsNothing(mmmjrtx) Then
                    If mmmjrtx.State = 1 Then
                        mmmjrtx.Close()
                        mmmjrtx = Nothing
                    End If
                End If
                If Not IsNothing(myToutR) Then
                    If myToutR.State = 1 Then
                        myToutR.Close()
                        myToutR = Nothing
                    End If
                End If
                If Not IsNothing(mySaleR) Then
                    If mySaleR.State = 1 Then
                        mySaleR.Close()
                        mySaleR = Nothing
                    End If
                End If
                If Not IsNothing(myCreditRs) Then
                    If myCreditRs.State = 1 Then
                        myCreditRs.Close()
                        myCreditRs = Nothing
                    End If
                End If
                If Not IsNothing(myDebitRs) Then
                    If myDebitRs.State = 1 Then
                        myDebitRs.Close()
                        myDebitRs = Nothing
                    End If
                End If
                If Not IsNothing(myTinRs) Then
                    If myTinRs.State = 1 Then
                        myTinRs.Close()
                        myTinRs = Nothing
                    End If
                End If
                If Not IsNothing(myPur) Then
                    If myPur.State = 1 Then
                        myPur.Close()
                        myPur = Nothing
                    End If
                End If
                If Not IsNothing(myPurt) Then
                    If myPurt.State = 1 Then
                        myPurt.Close()
                        myPurt = Nothing
                    End If
                End If
                If Not IsNothing(myPR2) Then
                    If myPR2.State = 1 Then
                        myPR2.Close()
                        myPR2 = Nothing
                    End If
                End If
                If Not IsNothing(myPR3) Then
                    If myPR3.State = 1 Then
                        myPR3.Close()
                        myPR3 = Nothing
                    End If
                End If
                If Not IsNothing(myPR4) Then
                    If myPR4.State = 1 Then
                        myPR4.Close()
                        myPR4 = Nothing
                    End If
                End If
                If Not IsNothing(myDRs) Then
                    If myDRs.State = 1 Then
                        myDRs.Close()
                        myDRs = Nothing
                    End If
                End If
                If Not IsNothing(myCRs) Then
                    If myCRs.State = 1 Then
                        myCRs.Close()
                        myCRs = Nothing
                    End If
                End If
                If Not IsNothing(myStockRs) Then
                    If myStockRs.State = 1 Then
                        myStockRs.Close()
                        myStockRs = Nothing
                    End If
                End If
                If Not IsNothing(myCSum) Then
                    If myCSum.State = 1 Then
                        myCSum.Close()
                        myCSum = Nothing
                    End If
                End If
                If Not IsNothing(myPR) Then
                    If myPR.State = 1 Then
                        myPR.Close()
                        myPR = Nothing
                    End If
                End If
                If Not IsNothing(xcn) Then
                    If xcn.State = 1 Then
                        xcn.Close()
                        xcn = Nothing
                    Else
                        xcn = Nothing
                    End If
                End If

                Return cbspl
            End If
        End If

    End Function

    ''' <summary>
    ''' Makes sure both shared connections are open. A connection that is already open is kept;
    ''' otherwise a new one is created from the matching string and opened, replacing any closed
    ''' object. Errors are ignored, so a failed open leaves that field holding an unopened
    ''' connection.
    ''' </summary>
    Public Sub OpenGlobalCon(ByVal ADOStrcnn As String, ByVal ADOStrcnn3 As String)
        On Error Resume Next
        If G_OleCon IsNot Nothing AndAlso G_OleCon.State = ConnectionState.Open Then
        Else
            G_OleCon = New OleDbConnection(ADOStrcnn)
            G_OleCon.Open()
        End If

        If G_OleCon2 IsNot Nothing AndAlso G_OleCon2.State = ConnectionState.Open Then
        Else
            G_OleCon2 = New OleDbConnection(ADOStrcnn3)
            G_OleCon2.Open()
        End If
    End Sub

    ''' <summary>
    ''' Closes both shared connections when they are open; the two string arguments are not read.
    ''' When a field is still Nothing, the resulting errors are passed over by On Error Resume Next.
    ''' </summary>
    Public Sub CloseGlobalCon(ByVal ADOStrcnn As String, ByVal ADOStrcnn3 As String)
        On Error Resume Next
        If G_OleCon.State = ConnectionState.Open Then
            G_OleCon.Close()
        End If

        If G_OleCon2.State = ConnectionState.Open Then
            G_OleCon2.Close()
        End If
    End Sub

    ''' <summary>
    ''' Supplies party lists either from the in-memory cache PartyTableAll or from the database, and
    ''' fills that cache when it is empty. With colList and a filled cache, it returns through
    ''' dttable the cached parties of account type 1, projected to the listed columns. Otherwise it
    ''' runs mySql, or a default query for account type AcType (limited to suppliers when Supp is
    ''' -1), into dttable. Finally, unless an earlier step ended the call, it loads every party with
    ''' status 'Continue' into the cache if the cache is still empty.
    ''' </summary>
    Sub KbPartyThreadTsk(Optional ByRef dttable As DataTable = Nothing, Optional ByVal mySql As String = "", Optional ByVal AcType As Integer = 1, Optional ByVal colList As String = "", Optional ByVal Supp As Integer = 0)
        On Error Resume Next

        Dim Party As String = String.Empty

        Dim TempPT As String = String.Empty
        Dim Mood As String = String.Empty

        If mySql Is Nothing Then
            mySql = String.Empty
        End If

        Dim dtParty As New DataTable("PARTY"), dv As DataView
        If colList <> "" Then

            ' Table prefixes and square brackets are removed so the list holds bare column names
            ' that match the cache. For example, "Party.Pname, [District.Districtname]" becomes
            ' PNAME and DISTRICTNAME.
            colList = colList.ToUpper.Replace("PARTY.", "")
            colList = colList.ToUpper.Replace("STATEMASTER.", "")
            colList = colList.ToUpper.Replace("GROUPACCOUNT.", "")
            colList = colList.ToUpper.Replace("SMPARTY.", "")
            colList = colList.ToUpper.Replace("DISTRICT.", "")
            colList = colList.Replace("[", "")
            colList = colList.Replace("]", "")

            Dim arrCol() As String = colList.Split(",")
            Mood = colList
            For i As Integer = 0 To arrCol.Length - 1
                arrCol(i) = arrCol(i).Trim
            Next

            For Each dc As String In arrCol
                dtParty.Columns.Add(dc.Trim)
            Next
            Dim dvParty As New DataView
            If PartyTableAll.Rows.Count > 0 Then
                dvParty = PartyTableAll.DefaultView
                ' Only cached rows of account type 1 are projected in this path.
                dvParty.RowFilter = "Accounttype = " & 1
                dtParty = dvParty.ToTable(False, arrCol)
                ' An empty projection falls through to the database path at L0.
                If dtParty.Rows.Count = 0 Then
                    GoTo L0
                End If
                ' When the caller passed a table, the projection is handed back and the method
                ' ends; without one, execution continues at L0.
                If dttable IsNot Nothing Then
                    dttable = dtParty
                    Exit Sub
                End If

            End If
        End If
L0:
        TempPT = (" statemaster.statename AS State ")

        ' Mood becomes the full party query used to fill the cache. It lists every column the
        ' cache holds, including those dropped from the per-type view further down.
        Mood = "Select Party.Pcode , Party.Pname, Party.city,Party.dlno, Party.Address1 ,  Party.Address2 , Party.Address3, District.Districtname ,statemaster.statename  ,Party.Pincode ,Party.bstno ,Party.cstno ,Party.prefby ,  Party.Phone1 ,Party.Phone2 , Party.Phone3 ,Party.faxno ,Party.email , groupaccount.groupname ,  Party.contactperson , PARTY.STATECODE, " & _
            "  PARTY.billingon, party.placeofdelivery, party.gstintype," & _
            "party.less,party.transport, " & _
            " party.creditdays, party.creditlimit, party.status, party.msrno," & _
            "party.accounttype,party.dropening, party.cropening, " & _
            " party.partydistrict, party.validupto1,party.dlno2, party.FoodLicenceNo, party.dl2valid,party.FoodLicenseExpDate, party.validupto2,party.bname,party.state,party.prodRateYesNo,party.defaultcashcredit,PARTY.StaffPerson " & _
            " FROM ((Party LEFT JOIN groupaccount ON Party.accounttype = groupaccount.groupaccno)  LEFT JOIN District ON Party.partydistrict = District.districtno)  LEFT JOIN StateMaster ON Party.statecode = StateMaster.StateCode  where status ='Continue' Order By Party.Pname"

        ' Supp = -1 limits the default query to suppliers. In both branches a non-empty mySql
        ' replaces the default query, and nothing runs when dttable is Nothing.
        If Supp = -1 Then
            If mySql IsNot String.Empty And dttable IsNot Nothing Then
                dttable = KE_as_TableDataListInDataTable(mySql, New OleDbConnection(ADOStrcnn))
            ElseIf dttable IsNot Nothing Then
                mySql = "Select Party.Pcode , Party.Pname, Party.city,Party.dlno, Party.Address1 ,  Party.Address2 , District.Districtname ,statemaster.statename  ,Party.Pincode ,Party.bstno ,Party.cstno ,Party.prefby ,  Party.Phone1 ,Party.Phone2 , Party.Phone3 ,Party.faxno ,Party.email , groupaccount.groupname ,  Party.contactperson , PARTY.STATECODE,PARTY.StaffPerson   " & _
                       "FROM ((Party LEFT JOIN groupaccount ON Party.accounttype = groupaccount.groupaccno)  LEFT JOIN District ON Party.partydistrict = District.districtno)  LEFT JOIN StateMaster ON Party.statecode = StateMaster.StateCode  where accounttype = " & AcType & " And status ='Continue' And supplier=-1 Order By Party.Pname"

                dttable = KE_as_TableDataListInDataTable(mySql, New OleDbConnection(ADOStrcnn))
            End If
        Else
            If mySql IsNot String.Empty And dttable IsNot Nothing Then
                dttable = KE_as_TableDataListInDataTable(mySql, New OleDbConnection(ADOStrcnn))
            ElseIf dttable IsNot Nothing Then
                mySql = "Select Party.Pcode , Party.Pname, Party.city,Party.dlno, Party.Address1 ,  Party.Address2 , District.Districtname ,statemaster.statename  ,Party.Pincode ,Party.bstno ,Party.cstno ,Party.prefby ,  Party.Phone1 ,Party.Phone2 , Party.Phone3 ,Party.faxno ,Party.email , groupaccount.groupname ,  Party.contactperson , PARTY.STATECODE,PARTY.StaffPerson    " & _
                        "FROM ((Party LEFT JOIN groupaccount ON Party.accounttype = groupaccount.groupaccno)  LEFT JOIN District ON Party.partydistrict = District.districtno)  LEFT JOIN StateMaster ON Party.statecode = StateMaster.StateCode  where accounttype = " & AcType & " And status ='Continue' Order By Party.Pname"

                dttable = KE_as_TableDataListInDataTable(mySql, New OleDbConnection(ADOStrcnn))
            End If
        End If

        ' When the caller's result has the same row count as the projection built above, the cache
        ' step is skipped.
        If dttable IsNot Nothing Then
            If IsNothing(dtParty) = False Then
                If dtParty.Rows.Count = dttable.Rows.Count Then
                    Exit Sub
                End If
            End If
        End If


        ' The cache is loaded only once; later calls find rows and stop here.
        If PartyTableAll.Rows.Count > 0 Then
            Exit Sub
        End If
        ' The full query runs through KE_as_TableDataListInDataTable, so it is upper-cased, and a
        ' load error leaves the cache empty for the next call to try again.
        PartyTableAll = KE_as_TableDataListInDataTable(Mood, New OleDbConnection(ADOStrcnn))
        PartyTableAll.TableName = "PARTY"

        dtParty.Clear()
        dtParty.Dispose()
        dtParty = New DataTable
        ' The remaining steps build a per-type view of the cache, sorted by name with some columns
        ' dropped; the result stays local to this method.
        dv = PartyTableAll.DefaultView
        dv.RowFilter = "accounttype=" & AcType
        dv.Sort = "pname asc"
        dtParty = dv.ToTable()

        dtParty.Columns.Remove("creditlimit")
        dtParty.Columns.Remove("creditdays")
        dtParty.Columns.Remove("transport")
        dtParty.Columns.Remove("less")
        dtParty.Columns.Remove("placeofdelivery")
        dtParty.Columns.Remove("billingon")
        dtParty.Columns.Remove("gstintype")
        dtParty.Columns.Remove("ADDRESS3")
        dtParty.Columns.Remove("STATUS")
        dtParty.Columns.Remove("msrno")
        dtParty.Columns.Remove("accounttype")
        dtParty.Columns.Remove("FoodLicenseExpDate")

    End Sub

    ''' <summary>
    ''' Returns a new table with tbl's schema, holding copies of the rows that match filterString,
    ''' in sortText order. It returns Nothing when tbl is Nothing or empty, or when the filter or
    ''' sort expression raises an error before the copy is made.
    ''' </summary>
    Public Function pmsReturnDataFromDatatable(ByVal tbl As DataTable, filterString As String, sortText As String) As DataTable
        Try
            If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then
                Dim dr() As DataRow = tbl.Select(filterString, sortText)
                pmsReturnDataFromDatatable = tbl.Clone
                For Each row As DataRow In dr
                    pmsReturnDataFromDatatable.ImportRow(row)
                Next
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Runs a query through a data adapter and returns the filled table; the adapter opens the
    ''' connection and closes it again if it was closed. The whole query is upper-cased first,
    ''' quoted literals included. A Nothing connection is replaced by one built from ADOStrcnn, and
    ''' any error yields an empty or partly filled table.
    ''' </summary>
    Function KE_as_TableDataListInDataTable(ByVal Query As String, ByVal G_con1 As OleDbConnection) As DataTable
        On Error Resume Next
        If G_con1 Is Nothing Then
            G_con1 = New OleDbConnection
            G_con1.ConnectionString = ADOStrcnn
        End If
        Dim myAdapter As OleDbDataAdapter
        Dim dtns As New DataTable
        myAdapter = New OleDbDataAdapter(UCase(Query), G_con1)
        myAdapter.Fill(dtns)
        myAdapter.Dispose()
        Return dtns
    End Function

    ''' <summary>
    ''' Opens a fresh connection, loads the query result through a data reader, and disposes of
    ''' everything afterwards. A blank or Nothing connection string falls back to ADOStrcnn. Errors
    ''' are swallowed, so a failure returns an empty or partly loaded table.
    ''' </summary>
    Public Function pmsFillDataTable(ByVal Query As String, Optional ByVal ConnectionString As String = "") As DataTable

        If ConnectionString = "" = True Or IsNothing(ConnectionString) Then

            ConnectionString = Common.ADOStrcnn

        End If

        Dim dt As New DataTable
        Try
            Using con As New OleDbConnection(ConnectionString)
                con.Open()
                Using cmd As New OleDbCommand(Query, con)
                    Using rdr As OleDbDataReader = cmd.ExecuteReader
                        dt.Load(rdr)
                    End Using
                End Using

            End Using

        Catch ex As Exception

        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Returns True only when the parameter2 row named FieldName1 exists and its FieldValue1 text
    ''' converts to a number above 0: "1" gives True, while "0" or a missing row give False. Text
    ''' that cannot convert raises an error, which the Catch turns into False. It reads the cache
    ''' without a connection, so GetParameter2DataTable must already have loaded parameter2 with
    ''' one.
    ''' </summary>
    Public Function GetParameter2TrueFalse(ByVal FieldName1 As String) As Boolean
        Try
            Dim arr() As DataRow = GetParameter2DataTable("FieldName1='" & FieldName1 & "'")
            If arr.Length > 0 Then
                If arr(0)("FieldValue1").ToString > 0 Then
                    Return True
                End If

            End If
        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns the rows of a cached settings table that match whereClause, a DataTable Select
    ''' expression such as FieldName1='X'. By default it serves parameter2, loaded in FieldName1
    ''' order when empty or when refresh is True. The logged-in operator's values from
    ''' OperatorRightsDetail are then written over FieldValue1 for the same names, so per-operator
    ''' settings win over shared ones. With useInternalPara it serves InTernalPara instead, without
    ''' that overlay. A blank whereClause or any failure gives an empty array.
    ''' </summary>
    Public Function GetParameter2DataTable(ByVal whereClause As String, Optional ByVal asCon As OleDbConnection = Nothing, Optional ByVal refresh As Boolean = False, Optional ByVal waitBeforeLoadTime_MS As Integer = Nothing, Optional ByVal useInternalPara As Boolean = False) As DataRow()

        Try
            If String.IsNullOrWhiteSpace(whereClause) Then Return New DataRow() {}


            If useInternalPara = False Then
                If dtParameter2.Rows.Count = 0 OrElse refresh Then
                    ' The cache is replaced before loading, so when asCon is Nothing or the load
                    ' fails, the cache stays empty and the next call tries again.
                    dtParameter2 = New DataTable
                    ' Optional pause before reading; the default value of 0 skips it.
                    If waitBeforeLoadTime_MS > 0 Then
                        System.Threading.Thread.Sleep(waitBeforeLoadTime_MS)
                    End If

                    Using Adptr As New OleDbDataAdapter("SELECT * FROM parameter2 ORDER BY FieldName1", asCon)
                        Adptr.Fill(dtParameter2)
                    End Using

                    ' The overlay has its own Try, so a missing rights table or operator still
                    ' leaves the base parameter2 rows loaded.
                    Try
                        Dim dtpara As New DataTable
                        Using Adptr As New OleDbDataAdapter("SELECT FieldName1, FieldValue1 
                         FROM OperatorRightsDetail 
                         INNER JOIN Operator ON OperatorRightsDetail.Sno = Operator.Sno 
                         WHERE Operator.UserName=?", asCon)
                            Adptr.SelectCommand.Parameters.AddWithValue("@UserName", "" & pmsLoanV4Global.LoginOperator)
                            Adptr.Fill(dtpara)
                        End Using

                        ' Each operator value replaces FieldValue1 in the first parameter2 row
                        ' with the same name, and names with no parameter2 row are ignored. For
                        ' example, a shared value of 0 with an operator value of 1 reads as 1.
                        For Each r As DataRow In dtpara.Rows
                            Dim matchRows() As DataRow = dtParameter2.Select("FieldName1='" & r("FieldName1") & "'")
                            If matchRows.Length > 0 Then
                                matchRows(0)("FieldValue1") = r("FieldValue1")
                            End If
                        Next

                    Catch ex As Exception

                    End Try

                End If
                ' whereClause is applied in memory as a DataTable filter; it is not sent to the
                ' database.
                Dim arr() As DataRow = dtParameter2.Select(whereClause)
                Return arr
            Else
                If dtInTernalPara.Rows.Count = 0 OrElse refresh Then
                    dtInTernalPara = New DataTable
                    If waitBeforeLoadTime_MS > 0 Then
                        System.Threading.Thread.Sleep(waitBeforeLoadTime_MS)
                    End If

                    Using Adptr As New OleDbDataAdapter("SELECT * FROM InTernalPara ORDER BY FieldName1", asCon)
                        Adptr.Fill(dtInTernalPara)
                    End Using
                End If
                Dim arr() As DataRow = dtInTernalPara.Select(whereClause)
                Return arr
            End If


        Catch ex As Exception

            Return New DataRow() {}
        End Try
    End Function

    ''' <summary>
    ''' Returns the value of column FieldName from the first row of the cached parameter table,
    ''' loading the table when it is empty or when ReFreshTable is True. A blank FieldName returns
    ''' Nothing right after a load. Errors such as an unknown column or an empty table also end in
    ''' Nothing, because On Error Resume Next skips the failing Return.
    ''' </summary>
    Public Function GetParameterDataTable(ByVal FieldName As String, Optional ByVal ADOStrcnn As OleDb.OleDbConnection = Nothing, Optional ByVal ReFreshTable As Boolean = False, Optional ByVal WaitBeforeLoadTime_MS As Integer = Nothing)
        On Error Resume Next

        If dtParameter.Rows.Count = 0 Or ReFreshTable = True Then
            If WaitBeforeLoadTime_MS > 0 Then
                System.Threading.Thread.Sleep(WaitBeforeLoadTime_MS)
            End If
            ' The adapter reads through the connection passed in; this parameter named ADOStrcnn
            ' is a connection object and hides the module string of the same name.
            Dim ADapter As New OleDbDataAdapter("select * from parameter", ADOStrcnn)
            dtParameter.Clear()
            dtParameter.Dispose()
            dtParameter = New DataTable
            ADapter.Fill(dtParameter)
            ADapter.Dispose()
            If FieldName.Trim() = "" Then Return Nothing
        End If

        Return dtParameter.Rows(0)(FieldName)

    End Function

    ''' <summary>
    ''' Calculates the tax on one line item under the rows of tax plan TaxPlan1, taken in their
    ''' orderby sequence. Each plan row chooses a base (rate, MRP, or MRP with this row's percent
    ''' taken out), applies discounts and additions, and then adds either a percentage of that base
    ''' or a fixed amount per quantity. Amounts from earlier rows carry into later ones through
    ''' digcalc, testd and ComparativeSalesAmt. With acname above 0 it returns only the tax of rows
    ''' posting to that account; otherwise it returns the sum over all rows. TaxDetails receives a
    ''' per-row breakdown.
    ''' </summary>
    Public Function TaxCal_NET(ByVal Rate1 As Double, ByVal Mrp1 As Double, ByVal Qty1 As Double, ByVal Free1 As Double, ByVal Dis1 As Single, ByVal TaxPlan1 As String, ByVal Addl As Double, ByVal acname As Integer, ByVal ddd As Double, ByVal RsDis As Double, Optional ByVal Actualrate As Double = 0.0, Optional ByVal KotAmt As Double = 0.0, Optional ByVal jkonamt As Double = 0.0, Optional ByRef TaxDetails As String = "", Optional ByVal allowReeTaxCalOn As Boolean = False)
        On Error Resume Next
        Dim slistForTax As New DataTable
        Dim salesTax As New DataTable
        Dim vatx, taxmain, testd, q1, basicAmount, basicAmount1, ExcisePercent, IntroduceAmt As Double
        Dim TaxDescript As Integer
        Dim flag As Boolean
        Dim tax As New DataTable
        Dim mSakesAmt, mPurAmt As Double
        Dim zzzDiscount As Double
        Dim taxDetailsPara As String = String.Empty
        Dim sArr As New ArrayList, augtax As Double, modes As String = String.Empty, ComparativeSalesAmt, DisPercent, DiscountAmount, InclusiveTax, ThirdTaxApplicableAmt As Double, AdTax As String = String.Empty, Pqty, smallest, basicarate, Vat, basicamt, AmtRs, kotper, allamt, digcalc, digcalcProdAmt, jkon, telTotal, totalforTax As Double, telTaxApplicable As String
        ThirdTaxApplicableAmt = 0.0
        ComparativeSalesAmt = 0.0
        InclusiveTax = 0.0
        ' Unless the caller passes allowReeTaxCalOn, the taxplan table is loaded into the shared
        ' cache when it is Nothing or has no rows.
        If Not allowReeTaxCalOn Then
            If tblTaxDetails Is Nothing Then 'Datagrid and summary difference handled through tbltaxdetails when frmtaxdetails is not created
                tblTaxDetails.Clear()
                tblTaxDetails = New DataTable
                tblTaxDetails.TableName = "pmsTaxPlan"
                tblTaxDetails = Common.pmsFillDataTable("select * from taxplan")
            End If
            If tblTaxDetails.Rows.Count = 0 Then
                tblTaxDetails.Clear()
                tblTaxDetails = New DataTable
                tblTaxDetails.TableName = "pmsTaxPlan"
                tblTaxDetails = Common.pmsFillDataTable("select * from taxplan")
            End If
        End If

        Dim tblTaxDetailsCp As New DataTable 'cp = filtered table created
        ' Plan rows are matched on the trimmed plan name and sorted by orderby, which sets the
        ' order of the compounding below.
        Dim rowCP() As DataRow = tblTaxDetails.Select("taxname='" & TaxPlan1.Trim & "'", "orderby")

        ' A plan name not found in the cache triggers one reload, so plans added after the cache
        ' was filled are still found.
        If rowCP.Length = 0 Then
            tblTaxDetails.Clear()
            tblTaxDetails = New DataTable
            tblTaxDetails.TableName = "pmsTaxPlan"
            tblTaxDetails = Common.pmsFillDataTable("select * from taxplan")
            rowCP = tblTaxDetails.Select("taxname='" & TaxPlan1.Trim & "'", "orderby")
        End If

        If rowCP.Length < 0 Then Return 0

        ' When a tax account is requested but no row of the plan posts to it, the tax for that
        ' account is 0 and the loop is skipped.
        If acname > 0 Then
            Dim CGSTFound As Double = 0
            If rowCP.Length > 0 Then
                For ii As Integer = 0 To rowCP.Length - 1
                    If rowCP(ii)("account") = acname Then

                        CGSTFound += 1

                    End If
                Next
            End If

            If CGSTFound = 0 Then
                Return 0
            End If

        End If

        ' If any plan row is scheme-wise, the actual rate replaces the billed rate for every row.
        If Actualrate > 0.0 Then

            Dim GotScheme As Boolean = False
            If rowCP.Length > 0 Then
                For iii As Integer = 0 To rowCP.Length - 1
                    If rowCP(iii)("schemewisetaxplan") > 0 Then
                        GotScheme = True
                        Exit For
                    End If
                Next
            End If

            If GotScheme = True Then 'Scheme availing tno status


                Rate1 = Actualrate

            End If
        End If

        sArr.Clear()
        modes = String.Empty
        AdTax = String.Empty
        vatx = 0.0
        For i As Integer = 0 To rowCP.Length - 1
            Vat = 0.0
            ' Row settings: a non-zero TaxInQty means a fixed amount per quantity; afterbefore 1
            ' taxes the base after discount, and other values tax it before discount. taxonrate
            ' chooses the base, taxonfree includes the free quantity, and calculateon
            ' (InclusiveTax) decides how earlier tax enters the base.
            vatx = rowCP(i)("TaxInQty")
            AdTax = rowCP(i)("taxsur")
            ExcisePercent = rowCP(i)("afterbefore")
            TaxDescript = rowCP(i)("taxonrate")
            flag = rowCP(i)("taxonfree")
            InclusiveTax = rowCP(i)("calculateon")

            DiscountAmount = rowCP(i)("LessPerOnAmt") 'Percentage on amount

            ' taxonrate 1 uses the rate. The discount is Dis1 percent of rate times quantity
            ' unless ddd is above 0, which replaces it, and RsDis is then added on top. Rate 10,
            ' quantity 5 and Dis1 10 give base 50 and discount 5.00; with RsDis 2 the discount
            ' becomes 7.
            If TaxDescript = 1 Then 'Rate Yaha per item joga Rate * qty par item 
                If flag = 0 Then
                    basicAmount = Rate1 * Qty1
                    basicAmount1 = Rate1 * Qty1
                Else
                    basicAmount = Rate1 * (Qty1 + Free1)
                    basicAmount1 = Rate1 * (Qty1 + Free1)
                End If

                If ddd > 0 Then
                    DisPercent = ddd   'Code Added In Case Of CST However No Need To Add This       
                Else
                    DisPercent = Format(((basicAmount1 * Dis1) / 100), "#########0.00")
                End If
                If RsDis > 0 Then DisPercent += RsDis
            ElseIf TaxDescript = 2 Then

                ' taxonrate 2 uses MRP times quantity, with no discount.
                If flag = 0 Then
                    basicAmount = Mrp1 * Qty1
                Else
                    basicAmount = Mrp1 * (Qty1 + Free1)
                End If

                DisPercent = 0

            ElseIf TaxDescript = 3 Then

                ' taxonrate 3 takes this row's percent out of the MRP: MRP 112 at 12 percent with
                ' quantity 1 gives 100 / 112 * 112 = 100.
                If flag = 0 Then
                    basicAmount = (100 / (100 + Val(rowCP(i).Item("percent")))) * Mrp1 * Qty1

                Else
                    basicAmount = (100 / (100 + Val(rowCP(i).Item("percent")))) * Mrp1 * (Qty1 + Free1)

                End If

                DisPercent = 0

            End If

            ' With calculateon 2 the base stays as computed, so each row is taxed on the plain
            ' amount. Otherwise the tax gathered so far is added first (digcalcProdAmt for
            ' calculateon 3 with afterbefore 1, digcalc in the other cases), so later rows are
            ' also taxed on earlier tax. Two 6 percent rows on base 50 with discount 5: the second
            ' row's base becomes 52.70 instead of 50.
            If InclusiveTax = 2 Then ' amount on  script   

                basicAmount = basicAmount


            ElseIf (InclusiveTax = 3) And (ExcisePercent = 1) Then
                basicAmount = basicAmount + digcalcProdAmt ' if inclusive tax and after

            ElseIf (InclusiveTax = 3) And (ExcisePercent = 2) Then ' if inclusive tax and before 

                basicAmount = basicAmount + digcalc

            Else

                basicAmount = basicAmount + digcalc

            End If

            ' A non-zero LessPerOnAmt takes that percentage off the base: 50 with 2 becomes 49.
            If DiscountAmount Then
                basicAmount = basicAmount - (basicAmount * (DiscountAmount / 100))
            End If

            ' For rate-based rows an additional amount per unit is added: Addl 1.5 on quantity 4
            ' adds 6.
            If TaxDescript = 1 Then
                If Not Addl = 0 Then
                    basicAmount = basicAmount + (Addl * Qty1)
                End If
            End If

            ' jkonamt reduces the discount by that percentage: a discount of 7 with jkonamt 50
            ' becomes 3.5.
            If jkonamt > 0 Then DisPercent = DisPercent - ((DisPercent * jkonamt) / 100) 'except gross test

            AmtRs = 0.0
            kotper = 0.0

            VAT = 0.0


            ' When the showkot parameter is 2, KotAmt is added into the base. In both cases
            ' digcalcProdAmt takes this base for the before-discount formulas below.
            If Val(GetParameterDataTable("showkot")) = 2 Then

                digcalcProdAmt = basicAmount + KotAmt
                basicAmount = digcalcProdAmt

            Else
                digcalcProdAmt = basicAmount

                basicAmount = digcalcProdAmt

            End If

            ' TaxSur 2 makes the row a tax on tax: the base becomes the previous taxable amount
            ' (calculateon 2), the tax gathered so far (calculateon 3), or testd otherwise.
            If rowCP(i).Item("TaxSur") = 2 Then

                If (InclusiveTax = 2) Then
                    basicAmount = ComparativeSalesAmt

                ElseIf (InclusiveTax = 3) Then

                    basicAmount = digcalc

                Else

                    basicAmount = testd

                End If

            End If

            ' afterbefore 1 taxes base minus discount. For a percent row with base 50, discount 5
            ' and 12 percent, kotper is (50 - 5) * 12 / 100 = 5.40, which is added to digcalc,
            ' recorded in sArr and added to the base. Quantity rows add Qty1 * TaxInQty instead,
            ' for example 3 * 0.50 = 1.50. TaxSur 3 instead deducts the percentage from the base
            ' and records nothing in sArr.
            If rowCP(i).Item("afterbefore") = 1 Then

                If rowCP(i).Item("TaxSur") = 3 Then
                    AmtRs = AmtRs + (((testd - AmtRs) * rowCP(i).Item("percent")) / 100)

                    digcalc = digcalc + ((basicAmount - DisPercent) * (rowCP(i).Item("percent") / 100))

                    basicAmount = basicAmount - (((basicAmount - DisPercent) * rowCP(i).Item("percent")) / 100)

                Else

                    If Val(vatx) = 0 Then

                        testd = (testd - AmtRs) + (((basicAmount - DisPercent) * rowCP(i).Item("percent")) / 100)
                        digcalc = digcalc + Format((((basicAmount - DisPercent) * rowCP(i).Item("percent")) / 100), "########0.000000")
                        kotper = ((basicAmount - DisPercent) * rowCP(i).Item("percent")) / 100

                        sArr.Add(kotper)
                        ComparativeSalesAmt = ((basicAmount - DisPercent))
                        basicAmount = basicAmount + (((basicAmount - DisPercent) * rowCP(i).Item("percent")) / 100)

                    Else

                        testd = (testd - AmtRs) + (Qty1 * rowCP(i).Item("TAXINQTY"))
                        digcalc = digcalc + (Qty1 * rowCP(i).Item("TAXINQTY"))
                        kotper = (Qty1 * rowCP(i).Item("TAXINQTY"))
                        sArr.Add(kotper)
                        basicAmount = basicAmount + (Qty1 * rowCP(i).Item("TAXINQTY"))
                    End If

                End If
            Else

                ' Other afterbefore values tax digcalcProdAmt, the base before discount, so 12
                ' percent of 50 gives 6.00. Here TaxSur 3 instead adds the percentage of base
                ' minus discount to the base.
                If rowCP(i).Item("TaxSur") = 3 Then
                    AmtRs = AmtRs + (((testd - AmtRs) * rowCP(i).Item("percent")) / 100)

                    digcalc = digcalc + (rowCP(i).Item("percent") / 100) * ((digcalcProdAmt - DisPercent))
                    basicAmount = basicAmount + (rowCP(i).Item("percent") / 100 * (basicAmount - DisPercent))

                Else
                    If Val(vatx) = 0 Then

                        testd = (testd - AmtRs) + (((digcalcProdAmt) * rowCP(i).Item("percent")) / 100)
                        digcalc = digcalc + Format((rowCP(i).Item("percent") / 100 * (digcalcProdAmt)), "########0.000000")
                        kotper = rowCP(i).Item("percent") / 100 * (digcalcProdAmt)

                        sArr.Add(kotper)
                        ComparativeSalesAmt = (digcalcProdAmt)
                        basicAmount = basicAmount + (rowCP(i).Item("percent") / 100 * (digcalcProdAmt))
                    Else
                        testd = (testd - AmtRs) + (Qty1 * rowCP(i).Item("TAXINQTY"))
                        digcalc = digcalc + (Qty1 * rowCP(i).Item("TAXINQTY"))
                        kotper = (Qty1 * rowCP(i).Item("TAXINQTY"))
                        sArr.Add(kotper)
                        basicAmount = basicAmount + (Qty1 * rowCP(i).Item("TAXINQTY"))
                    End If

                End If

            End If

            If AmtRs = 0 Then
                AmtRs = digcalc
            End If

            If Not InclusiveTax = 3 Then
                digcalcProdAmt = digcalc
            End If

            ' TaxSur 1 and 3 set the base to testd, the running tax figure. This value reaches the
            ' breakdown only when allowReeTaxCalOn is set, because the other path resets the base
            ' to rate times quantity.
            If rowCP(i).Item("TaxSur") = 1 Then 'TnO To Surcharge to solve SST problem
                basicAmount = testd
            Else
                If rowCP(i).Item("TaxSur") = 3 Then
                    basicAmount = testd
                End If
            End If

            ' taxmain totals the tax of the rows posting to acname; it becomes the result when
            ' acname is above 0.
            If rowCP(i).Item("account") = acname Then
                taxmain = taxmain + kotper
            End If


            ' The running tax is rounded to six decimals after each row, so the compounding does
            ' not carry longer fractions.
            digcalc = Val(Format(digcalc, "#########0.000000"))
            Vat = 0
            Dim BasicNoTax As Double = 0, ReeBasicAmount As Double = 0, SaleFreeRate As Double = 0, FreeAmount As Double = 0, SaleFreeRate1 As Double = 0
            ' With allowReeTaxCalOn, the breakdown uses rate times quantity as the untaxed base
            ' and values free goods separately when taxonfree is set: by rate, by MRP, or by MRP
            ' without this row's percent, according to taxonrate. SaleFreeRate is this row's
            ' percent of that value. Otherwise the base is rate times quantity and free goods
            ' count as 0.
            If allowReeTaxCalOn Then
                If TaxDescript = 1 Then

                    If flag = 0 Then
                        BasicNoTax = Rate1 * Qty1
                    Else
                        BasicNoTax = Rate1 * Qty1
                        FreeAmount = Rate1 * Free1
                    End If
                ElseIf TaxDescript = 2 Then

                    If flag = 0 Then
                        BasicNoTax = Rate1 * Qty1
                    Else
                        BasicNoTax = Rate1 * Qty1
                        FreeAmount = (Mrp1 * Free1)
                    End If
                ElseIf TaxDescript = 3 Then
                    If flag = 0 Then
                        BasicNoTax = Rate1 * Qty1
                    Else
                        BasicNoTax = (Rate1 * Qty1)
                        FreeAmount = ((100 / (100 + Val(rowCP(i).Item("percent"))) * Mrp1 * Free1))
                    End If
                End If
                ReeBasicAmount = BasicNoTax - DisPercent
                SaleFreeRate = (FreeAmount * rowCP(i).Item("percent")) / 100
            Else
                basicAmount = (Rate1 * Qty1)
                ReeBasicAmount = basicAmount - DisPercent
            End If
            ' Each row adds nine ';'-separated fields: plan, account, percent, discount, tax,
            ' base, base less discount, free value, and tax on free value. Rows are joined by
            ' |PMS|, for example GST12;23;12;5.00;5.40;50.00;45.00;0.00;0.00.
            If taxDetailsPara = String.Empty Then
                taxDetailsPara = TaxPlan1 & ";" & rowCP(i).Item("account").ToString() & ";" & rowCP(i).Item("percent").ToString() & ";" & Format(DisPercent, "########0.00") & ";" & Format(kotper, "########0.00") & ";" & Format(basicAmount, "########0.00") & ";" & Format(ReeBasicAmount, "########0.00") & ";" & Format(FreeAmount, "########0.00") & ";" & Format(SaleFreeRate, "########0.00")
            Else

                taxDetailsPara = taxDetailsPara & "|PMS|" & TaxPlan1 & ";" & rowCP(i).Item("account").ToString() & ";" & rowCP(i).Item("percent").ToString() & ";" & Format(DisPercent, "########0.00") & ";" & Format(kotper, "########0.00") & ";" & Format(basicAmount, "########0.00") & ";" & Format(ReeBasicAmount, "########0.00") & ";" & Format(FreeAmount, "########0.00") & ";" & Format(SaleFreeRate, "########0.00")
            End If
        Next
        ' TaxDetails is passed ByRef, so the caller receives the breakdown even though the return
        ' value is a single amount.
        TaxDetails = taxDetailsPara

        ' A positive acname returns taxmain, the tax of that account's rows only.
        If acname > 0 Then
            Return Val(taxmain)

        Else

            Dim amt As Double
            ' Otherwise the percent and quantity amounts in sArr are summed. With
            ' SALEPERPRODUCTEXACTTAX the sum is rounded once; without it each amount is rounded
            ' first. 2.704 + 2.704 gives 5.41 the first way and 2.70 + 2.70 = 5.40 the second.
            If GetParameter2TrueFalse("SALEPERPRODUCTEXACTTAX") Then
                For y As Integer = 0 To sArr.Count - 1
                    amt += Val(sArr(y))
                Next
                amt = Val(Format(Val(amt), "########0.00"))
            Else
                For y As Integer = 0 To sArr.Count - 1
                    amt += Val(Format(Val(sArr(y)), "########0.00"))
                Next


            End If
            Return amt
        End If

    End Function

    ''' <summary>
    ''' Returns the value stored under Key in a connection string, or an empty string when the key
    ''' is absent. DbConnectionStringBuilder matches keys without regard to case, so "data source"
    ''' finds Data Source.
    ''' </summary>
    Public Function GetDataSourceFromConnStr(ByVal connStr As String, ByVal Key As String) As String
        Dim bdr As New Data.Common.DbConnectionStringBuilder
        bdr.ConnectionString = connStr
        If bdr.ContainsKey(Key) = True Then
            Return bdr.Item(Key).ToString
        Else
            Return ""
        End If
    End Function

End Module
End Namespace

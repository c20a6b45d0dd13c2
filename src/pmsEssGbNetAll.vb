' Hands out numbers from a pool table and records each claim in the XXX table. The pool table's
' name is the bracket-stripped table name plus "invnolist"; it is reached through
' Common.G_OleCon2, and XXX through Common.G_OleCon. Main must run first to store the login
' context and open both connections. JK_NewMultiSeriesNo_All then copies one request into fields
' that the other methods read, and starts a worker that marshals onto the caller's control and
' writes the number from JK_NewMultiSeriesNoAll into it. Pool rows move between usingstatus 0, 2
' and 1 through the claim, reject, accept and delete methods, and the pool is refilled when no
' free row is left.
Imports System.Data.OleDb
Namespace pmsCommonNet4
''' <summary>
''' Holds one request at a time in its fields; the worker thread, the watcher thread and the public
''' methods all read the same fields.
''' </summary>
Public Class pmsEssGbNetAll

    ''' <summary>
    ''' Worker that runs jkoperation. JK_NewMultiSeriesNo_All and ReStartThread replace it with a
    ''' fresh Thread each time, because a Thread object can be started only once.
    ''' </summary>
    Private thr As New Threading.Thread(AddressOf jkoperation)
    ''' <summary>
    ''' Watcher that runs mpThrChk when the caller does not join. It waits for thr to end and
    ''' restarts the work if no number came back.
    ''' </summary>
    Private thrChk As New Threading.Thread(AddressOf mpThrChk)

    ''' <summary>
    ''' Table name exactly as passed in, possibly with brackets. It is used in SQL against the
    ''' invoice table and stored in the Name column of XXX rows.
    ''' </summary>
    Private tbl As String = String.Empty
    ''' <summary>
    ''' Column of tbl that holds the number. Pms_CheckUsedNo compares against it, and the fallback
    ''' in LastInvNoAndCountMaxInvListForADaySerieswiseAll takes its maximum.
    ''' </summary>
    Private fld As String = String.Empty

    ''' <summary>
    ''' Date column of tbl, grouped on to find the busiest day of each series.
    ''' </summary>
    Private datefield As String = String.Empty
    ''' <summary>
    ''' True when tbl has a SeriesName column; it selects the series-aware SQL in
    ''' LastInvNoAndCountMaxInvListForADaySerieswiseAll.
    ''' </summary>
    Private seriesexist As Boolean = False


    ''' <summary>
    ''' tbl with "[" and "]" removed. It prefixes the pool table name and the Sno keys in XXX, so
    ''' "[Sales]" gives the table salesinvnolist and keys such as "salesA58".
    ''' </summary>
    Private tbl_ As String = String.Empty
    ''' <summary>
    ''' Computer name, written to the CL column so that a reservation is tied to the machine as well
    ''' as to the window id.
    ''' </summary>
    Private P_Cmp As String = String.Empty
    ''' <summary>
    ''' Login operator from Main; it goes into loggedinuser of each XXX row written here.
    ''' </summary>
    Private LoginOperator As String = String.Empty
    Private JKLoginDate As Date
    Private JKLoginTime As Date
    Private RunFromNode As Boolean
    Private NOMISSINGINVONCLIENT As Object

    ''' <summary>
    ''' Request arguments are copied here by JK_NewMultiSeriesNo_All. Thread.Start passes only the
    ''' control to jkoperation, and ReStartThread must repeat the same request.
    ''' </summary>
    Private rBillSeries As String = String.Empty
    Private rP_Date As String = String.Empty
    Private rOldInvNo As String = String.Empty
    Private rNoOfRecord As Integer = 0
    Private raWindowID As String = String.Empty

    ''' <summary>
    ''' Last number delivered by jkoperation. mpThrChk reads it after the worker ends to choose
    ''' between stopping and restarting.
    ''' </summary>
    Private jkinvno As String = String.Empty
    ''' <summary>
    ''' Control passed as SNO, kept so ReStartThread can hand it to the new worker.
    ''' </summary>
    Private SnoObj As Object

    ''' <summary>
    ''' A value of 1 makes the caller block on the worker; any other value starts mpThrChk instead.
    ''' </summary>
    Private thrjoin As Integer = 0

    ''' <summary>
    ''' Stores the login context and opens the two global connections. It returns the second
    ''' connection string, which is pmsconstr with "pms" in the database file name changed to
    ''' "pmswt".
    ''' </summary>
    Public Function Main(ByVal pmsconstr As String, ByVal pmsvatconstr As String, ByVal JK_LoginOperator As String, ByVal JK_LoginDate As Date, ByVal JK_LoginTime As Date, ByVal JK_RunFromNode As Boolean, ByVal JK_NOMISSINGINVONCLIENT As Integer) As String
        ' Any failing statement is skipped and execution continues, so errors are not raised to
        ' the caller and pmswtconstr may come back unchanged.
        On Error Resume Next
        P_Cmp = My.Computer.Name
        LoginOperator = JK_LoginOperator
        JKLoginDate = JK_LoginDate
        JKLoginTime = JK_LoginTime
        RunFromNode = JK_RunFromNode
        NOMISSINGINVONCLIENT = JK_NOMISSINGINVONCLIENT
        Dim pmswtconstr As String = pmsconstr
        ' Example: "Data Source=C:\data\pmsA.accdb" splits into "Data Source=C:\data\pmsA" and an
        ' empty tail.
        Dim Arr() As String = Split(pmsconstr, ".accdb")
        Dim tempstr As String = Arr(0)
        ' Mid is 1-based while LastIndexOf is 0-based, hence the +2 to start right after the last
        ' backslash; the example yields "pmsA".
        tempstr = Mid(tempstr, tempstr.LastIndexOf("\") + 2, tempstr.Length)
        Dim tempstr2 As String = tempstr.Replace("pms", "pmswt")
        ' The example connection string becomes "Data Source=C:\data\pmswtA.accdb".
        pmswtconstr = pmswtconstr.Replace(tempstr, tempstr2)
        ' Both strings go to Common.OpenGlobalCon. The rest of this class uses G_OleCon for tbl
        ' and XXX, and G_OleCon2 for the pool table.
        Call Common.OpenGlobalCon(pmsconstr, pmswtconstr)
        Return pmswtconstr
    End Function

    ''' <summary>
    ''' Entry point for one number request. SNO is the control whose Text receives the number; tbl_,
    ''' fld_, datefield_ and seriesexist_ describe the invoice table; join chooses whether the
    ''' caller waits. The result appears in SNO and in jkinvno, not as a return value.
    ''' </summary>
    Public Sub JK_NewMultiSeriesNo_All(ByVal SNO As Object, ByVal BillSeries As String, ByVal P_Date As String, ByVal OldInvNo As String, ByVal tbl_ As String, ByVal fld_ As String, ByVal datefield_ As String, ByVal seriesexist_ As Boolean, Optional ByVal raNoOfRecord As Integer = 0, Optional ByVal rWindowID As String = "", Optional ByVal join As Integer = 0)

        Try
        Catch ex2 As Exception

        End Try

        Try
            ' Each connection is reopened only when it is closed or broken, because the worker
            ' runs its queries on them without checking.
            If (Common.G_OleCon.State = ConnectionState.Closed) Or (Common.G_OleCon.State = ConnectionState.Broken) Then
                Common.G_OleCon.Open()
            End If

            If (Common.G_OleCon2.State = ConnectionState.Closed) Or (Common.G_OleCon2.State = ConnectionState.Broken) Then
                Common.G_OleCon2.Open()
            End If

            rBillSeries = BillSeries

            If Not IsNothing(P_Date) Then
                rP_Date = P_Date
            Else
                ' A Nothing date falls back to today as day/month/year text, which
                ' JK_NewMultiSeriesNoAll later splits on "/".
                rP_Date = Format(Date.Now, "dd/MM/yyyy")
            End If

            rOldInvNo = OldInvNo
            rNoOfRecord = raNoOfRecord
            raWindowID = rWindowID

            tbl = tbl_

            ' Me. is needed here because the parameter tbl_ hides the field of the same name.
            Me.tbl_ = Replace(Replace(tbl_, "[", ""), "]", "")
            fld = fld_
            datefield = datefield_
            seriesexist = seriesexist_

            ' SNO and join are kept so ReStartThread can repeat this request exactly.
            SnoObj = SNO
            thrjoin = join


            Try

                If Not thr Is Nothing Then
                Else
                    thr = New Threading.Thread(AddressOf jkoperation)
                End If
                ' A new worker starts only when the current one is not running; otherwise no
                ' thread is started by this call.
                If Not (thr.ThreadState = Threading.ThreadState.Running) Then
                    thr = New Threading.Thread(AddressOf jkoperation)
                    ' The control reaches jkoperation as its obj argument.
                    thr.Start(SNO)
                    If join = 1 Then
                        ' Join blocks this caller until jkoperation returns.
                        thr.Join()
                    Else
                        ' Without a join, a watcher thread follows the worker and restarts it if
                        ' it ended without a number.
                        thrChk = New Threading.Thread(AddressOf mpThrChk)
                        thrChk.Start(SNO)
                    End If

                End If

            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Aborts the worker and the watcher and clears both references. It is also called from inside
    ''' those threads, so an Abort may target the calling thread itself.
    ''' </summary>
    Sub DisposeThread()

        Try
            If Not thr Is Nothing Then

                Try
                    Try
                        ' When thr is the current thread, Abort raises ThreadAbortException right
                        ' here. The handler cancels it with ResetAbort so the caller can go on to
                        ' ReStartThread; without it the exception would be raised again at the end
                        ' of the handler.
                        thr.Abort()
                    Catch ex As Threading.ThreadAbortException
                        Threading.Thread.ResetAbort()
                        thr = Nothing
                    Catch ex As Exception
                        thr = Nothing
                    End Try

                    thr = Nothing
                Catch ex As Exception
                    thr = Nothing

                End Try


                Try
                    Try
                        ' The watcher is aborted only when thr was not Nothing on entry.
                        thrChk.Abort()
                    Catch ex As Threading.ThreadAbortException
                        Threading.Thread.ResetAbort()
                        thrChk = Nothing
                    Catch ex As Exception
                        thrChk = Nothing
                    End Try

                    thrChk = Nothing
                Catch ex As Exception
                    thrChk = Nothing
                End Try

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Repeats the last request stored by JK_NewMultiSeriesNo_All on a fresh worker, with the same
    ''' join-or-watch choice; its errors are swallowed.
    ''' </summary>
    Public Sub ReStartThread()

        Try
            If (Common.G_OleCon.State = ConnectionState.Closed) Or (Common.G_OleCon.State = ConnectionState.Broken) Then
                Common.G_OleCon.Open()
            End If

            If (Common.G_OleCon2.State = ConnectionState.Closed) Or (Common.G_OleCon2.State = ConnectionState.Broken) Then
                Common.G_OleCon2.Open()
            End If


            If Not thr Is Nothing Then
            Else
                thr = New Threading.Thread(AddressOf jkoperation)
            End If

            ' A fresh Thread is required because an aborted or finished thread cannot be started
            ' again.
            thr = New Threading.Thread(AddressOf jkoperation)
            thr.Start(SnoObj)

            If thrjoin = 1 Then
                thr.Join()
            Else
                thrChk = New Threading.Thread(AddressOf mpThrChk)
                thrChk.Start(SnoObj)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Delegate shape used to re-enter jkoperation on the control's own thread.
    ''' </summary>
    Delegate Sub jkoperationjk(ByVal obj As Object)

    ''' <summary>
    ''' Does the work for one request: it reads the request fields, writes the number into obj and
    ''' retries on failure. obj is late-bound, so it must expose InvokeRequired, Invoke, Text,
    ''' AccessibleDescription and Tag, as a Windows Forms control does.
    ''' </summary>
    Public Sub jkoperation(ByVal obj As Object)
        ' On the worker thread InvokeRequired is true, so the same method reruns on the control's
        ' thread through Invoke, which waits. All the database work therefore runs on that thread.
        If obj.InvokeRequired Then
            obj.Invoke(New jkoperationjk(AddressOf jkoperation), New Object() {obj})

        Else


            Try


                Dim strjkinvno As String = String.Empty
                ' Text is cleared first, so during this run a non-blank box always holds a number
                ' produced by this run.
                obj.Text = ""

                strjkinvno = JK_NewMultiSeriesNoAll(rBillSeries, rP_Date, rOldInvNo, rNoOfRecord, raWindowID)
                If strjkinvno.ToString.Trim <> "" Then

                    jkinvno = strjkinvno

                    ' AccessibleDescription "1" and Tag 0 are written only together with a
                    ' delivered number.
                    obj.AccessibleDescription = "1"

                    obj.Text = strjkinvno

                    obj.Tag = 0

                    ' Success ends here, so the worker finishes and mpThrChk then sees a non-blank
                    ' jkinvno.
                    Exit Sub

                Else

                    ' A blank number aborts the thread pair and starts a new worker with the same
                    ' request; the abort of the current thread is cancelled inside DisposeThread.
                    DisposeThread()
                    ReStartThread()

                End If

                Dim ThisNoUsed As Integer = 0
                If strjkinvno.ToString.Trim <> "" Then


                    If rOldInvNo.ToString.Trim <> "" Then
                        If strjkinvno = rOldInvNo Then
                            ThisNoUsed = 1
                        Else
                            ThisNoUsed = Pms_CheckUsedNo(rBillSeries, strjkinvno, raWindowID)
                        End If
                    Else
                        ThisNoUsed = Pms_CheckUsedNo(rBillSeries, strjkinvno, raWindowID)
                    End If


                    If ThisNoUsed = 0 Then

                        If rOldInvNo <> "" Then
                            JK_RejectAll(rOldInvNo, tbl, raWindowID, 1)
                        End If


                        obj.AccessibleDescription = "1"
                        obj.Text = strjkinvno
                        obj.Tag = 0

                        jkinvno = strjkinvno


                        SnoObj = Nothing

                        DisposeThread()

                        System.Windows.Forms.Application.DoEvents()


                    Else

                        DisposeThread()
                        ReStartThread()

                    End If

                Else

                    DisposeThread()
                    ReStartThread()


                End If

            Catch ex As Exception

                ' Any exception also retries the whole request on a new worker.
                DisposeThread()
                ReStartThread()

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Waits for the worker thread to end, then restarts the request if jkinvno is still blank, or
    ''' otherwise just clears the threads.
    ''' </summary>
    Sub mpThrChk(ByVal SNO As Object)

        Try
            ' Polls IsAlive in a tight loop, so the wait ends only when the worker ends.
            Do While thr.IsAlive
            Loop
            If jkinvno.Trim = "" Then

                DisposeThread()
                ReStartThread()

            Else

                DisposeThread()

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 when InvNo is free or held by this window on this computer, and nonzero when it is
    ''' taken; any exception returns 1, so errors count as taken. The checks run in order: invoice
    ''' table, pool rows for this window, pool rows for anyone, XXX rows, then the invoice table
    ''' again.
    ''' </summary>
    Public Function Pms_CheckUsedNo(ByVal SeriesName, ByVal InvNo, ByVal raWindowID) As Integer
        Dim intMaxValue As Integer = 0
        Dim IsUsedInAnotherWindowID As Integer = 0
        Try


            Dim JK_CmdSP As New OleDbCommand
            Dim JK_CmdSP2 As New OleDbCommand

            Dim JK_CmdSP3 As New OleDbCommand

            Dim strSql2 As String = String.Empty
            Dim strSql3 As String = String.Empty


            Dim ComputerName As String
            ComputerName = My.Computer.Name


            Dim tsno As String = String.Empty
            Dim xno As Integer = 0

            ' XXX key for this number: "sales" plus "A58" gives "salesA58", which is matched
            ' upper-cased against UCase(Sno).
            tsno = tbl_.ToLower & InvNo

            ' OleDb binds ? parameters by position, so the AddTextParameter calls must follow the
            ' order of the placeholders.
            strSql3 = "select count(*) from " & tbl.ToUpper & " where " + fld + " = ?"
            JK_CmdSP3 = New OleDbCommand(strSql3, Common.G_OleCon)
            AddTextParameter(JK_CmdSP3, InvNo)

            Try
                intMaxValue = JK_CmdSP3.ExecuteScalar()
                JK_CmdSP3.Dispose()

            Catch ex As Exception
                ' If the text parameter cannot be compared with fld, for example when fld is
                ' numeric, the check is retried with Val(InvNo) written straight into the SQL.
                strSql3 = "select count(*) from " & tbl.ToUpper & " where " + fld + " =" & Val(InvNo)
                JK_CmdSP3.Dispose()
                JK_CmdSP3 = New OleDbCommand(strSql3, Common.G_OleCon)

                intMaxValue = JK_CmdSP3.ExecuteScalar()
                JK_CmdSP3.Dispose()

            End Try

            ' A saved invoice with this number returns its row count, which is nonzero.
            If intMaxValue > 0 Then
                Return intMaxValue
            End If

            intMaxValue = 0
            ' Rows with usingstatus above 0 are reserved or used; this first look is limited to
            ' the caller's window.
            strSql2 = "select count(*) from " & tbl_.ToLower & "invnolist where windowid = ? and usingstatus>0 and invno=? and SeriesName=?"

            JK_CmdSP2 = New OleDbCommand(strSql2, Common.G_OleCon2)
            AddTextParameter(JK_CmdSP2, raWindowID)
            AddTextParameter(JK_CmdSP2, InvNo)
            AddTextParameter(JK_CmdSP2, SeriesName)
            intMaxValue = JK_CmdSP2.ExecuteScalar()

            If intMaxValue > 0 Then
                JK_CmdSP.Dispose()

                ' The XXX row must also match windowid and the CL computer name before the number
                ' counts as this window's own.
                Dim XXXstrsql0_8 As String = "Select count(*) from XXX Where UCase(Sno) = ?"
                Dim XXXstrsql1_8 As String = XXXstrsql0_8 & " and windowid=? and CL=?"
                JK_CmdSP = New OleDbCommand(XXXstrsql1_8, Common.G_OleCon)
                AddTextParameter(JK_CmdSP, UCase(tsno))
                AddTextParameter(JK_CmdSP, raWindowID)
                AddTextParameter(JK_CmdSP, ComputerName)
                intMaxValue = JK_CmdSP.ExecuteScalar

                If intMaxValue > 0 Then
                    'invoice no is being edited in this window

                    IsUsedInAnotherWindowID = 0

                    JK_CmdSP.Dispose()
                    Return IsUsedInAnotherWindowID

                Else
                    'invoice no is used by someone else

                    IsUsedInAnotherWindowID = 1

                    JK_CmdSP.Dispose()
                    Return IsUsedInAnotherWindowID

                End If
            End If


            ' A number reserved or used by any window, with no ownership proof from the step
            ' above, counts as taken.
            strSql2 = "select count(*) from " & tbl_.ToLower & "invnolist where usingstatus>0 and invno=? and SeriesName=?"
            JK_CmdSP2.Dispose()
            JK_CmdSP2 = New OleDbCommand(strSql2, Common.G_OleCon2)
            AddTextParameter(JK_CmdSP2, InvNo)
            AddTextParameter(JK_CmdSP2, SeriesName)
            intMaxValue = JK_CmdSP2.ExecuteScalar()

            If intMaxValue > 0 Then
                IsUsedInAnotherWindowID = 1
                JK_CmdSP2.Dispose()
                Return IsUsedInAnotherWindowID
            End If


            ' An XXX lock row for the number, under any window or computer, also counts as taken.
            Dim XXXstrsql0_1 As String = "Select count(*) from XXX Where UCase(Sno) = ?"
            Dim XXXstrsql1_1 As String = XXXstrsql0_1

            JK_CmdSP = New OleDbCommand(XXXstrsql1_1, Common.G_OleCon)
            AddTextParameter(JK_CmdSP, UCase(tsno))
            intMaxValue = JK_CmdSP.ExecuteScalar

            If intMaxValue > 0 Then
                IsUsedInAnotherWindowID = 1
                JK_CmdSP.Dispose()
                Return IsUsedInAnotherWindowID


            End If


            JK_CmdSP3.Dispose()
            ' The last check repeats the invoice-table count with the same Val fallback; that
            ' count, 0 when the number is free, is the result.
            strSql3 = "select count(*) from " & tbl.ToUpper & " where " + fld + " = ?"


            JK_CmdSP3 = New OleDbCommand(strSql3, Common.G_OleCon)
            AddTextParameter(JK_CmdSP3, InvNo)

            Try
                intMaxValue = JK_CmdSP3.ExecuteScalar()
            Catch ex As Exception
                strSql3 = "select count(*) from " & tbl.ToUpper & " where " + fld + " =" & Val(InvNo)
                JK_CmdSP3.Dispose()
                JK_CmdSP3 = New OleDbCommand(strSql3, Common.G_OleCon)

                intMaxValue = JK_CmdSP3.ExecuteScalar()
            End Try


            JK_CmdSP3.Dispose()

            If JK_CmdSP Is Nothing Then
            Else
                Try
                    JK_CmdSP.Dispose()
                Catch ex As Exception

                End Try
            End If

            If JK_CmdSP2 Is Nothing Then
            Else
                Try
                    JK_CmdSP2.Dispose()
                Catch ex As Exception

                End Try

            End If

            Return intMaxValue
        Catch ex As Exception
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' Refills the pool. It finds each series' next number and busiest-day count, then inserts new
    ''' free rows where the pool runs low; an empty BillSeries covers all series.
    ''' </summary>
    Public Sub JK_GenerateListOfInvAutoAll(Optional ByVal BillSeries As String = "")
        ' Errors are skipped statement by statement, so a failed step still lets the next one run
        ' with whatever array it has.
        On Error Resume Next

        Dim SeriesToBeUsedNow(,) As String
        Dim lastinvnoandcountmaxinvListForaDayserieswise(,) As String

        lastinvnoandcountmaxinvListForaDayserieswise = LastInvNoAndCountMaxInvListForADaySerieswiseAll(BillSeries)
        SeriesToBeUsedNow = CreatelistOfInvoiceSerieswiseAll(lastinvnoandcountmaxinvListForaDayserieswise)

        Resume Next

    End Sub

    ''' <summary>
    ''' Builds a string array of rows by 3 columns: column 0 is the next number, column 1 the series
    ''' name, and column 2 the highest count of tbl rows on a single datefield value for that
    ''' series. The pool table is tried first and tbl is the fallback.
    ''' </summary>
    Public Function LastInvNoAndCountMaxInvListForADaySerieswiseAll(Optional ByVal SeriesName As String = "") As String(,)

        Dim CmdSP As New OleDbCommand

        Dim strsql As String = String.Empty

        Dim mResult As String(,)
        Dim tmpArr As Object
        Dim uboundMax As Integer = 0
        Dim rowinmax As Boolean = False


        If SeriesName = "" Then
            ' max(csno)+1 gives the number after the highest pooled one; for example, pooled A1 to
            ' A218 gives 219 for series A.
            strsql = "SELECT max(csno)+1 as lastinv,SeriesName FROM " & tbl_.ToLower & "invnolist GROUP BY SeriesName order by SeriesName "
        Else
            strsql = "SELECT max(csno)+1 as lastinv,SeriesName FROM " & tbl_.ToLower & "invnolist WHERE  (SeriesName = ?) GROUP BY SeriesName order by SeriesName "
        End If

        Try


            CmdSP = New OleDbCommand(strsql, Common.G_OleCon2)
            If SeriesName <> "" Then
                AddTextParameter(CmdSP, SeriesName)
            End If
            Dim readerSql As OleDbDataReader = CmdSP.ExecuteReader
            CmdSP.Dispose()

            ' Each row grows the array by one. ReDim without Preserve makes a new (n+1) by 3 array
            ' and Array.Copy moves the old cells over. Only the first dimension grows, so old
            ' cells keep their row positions: the 3 cells of a 1 by 3 array fill row 0 of the new
            ' 2 by 3.
            If readerSql.HasRows Then
                rowinmax = readerSql.HasRows
                uboundMax = 0
                While (readerSql.Read())


                    tmpArr = mResult
                    ' The queries here select two columns, so this branch is taken and the array
                    ' gets 3 columns, with column 2 left for the busiest-day count.
                    If readerSql.VisibleFieldCount > 1 Then
                        ReDim mResult((uboundMax), 2)

                        If IsArray(tmpArr) Then
                            Array.Copy((tmpArr), mResult, tmpArr.Length())
                        End If

                        mResult(uboundMax, 0) = readerSql.Item(0)
                        mResult(uboundMax, 1) = readerSql.Item(1)

                    Else
                        ReDim mResult((uboundMax), 1)

                        If IsArray(tmpArr) Then
                            Array.Copy((tmpArr), mResult, tmpArr.Length())
                        End If

                        mResult(uboundMax, 0) = readerSql.Item(0)

                    End If
                    uboundMax = uboundMax + 1

                End While


            End If

            readerSql.Close()

        Catch ex As Exception

        End Try


        ' Falls back to tbl when the pool query returned no rows or failed.
        If rowinmax = False Then
            If seriesexist = True Then
                If SeriesName = "" Then
                    ' With series, the highest csno per series comes back as series text plus
                    ' number; "A" and 57 give "A57".
                    strsql = "SELECT SeriesName + cstr(max(csno)) as lastinv,SeriesName FROM " & tbl.ToLower & " GROUP BY SeriesName order by SeriesName "
                Else
                    strsql = "SELECT SeriesName + cstr(max(csno)) as lastinv,SeriesName FROM " & tbl.ToLower & " WHERE  (SeriesName = ?) GROUP BY SeriesName order by SeriesName "
                End If
            Else
                ' Without series, the highest numeric value of fld is read and the series name is
                ' ''.
                strsql = "SELECT max(val(" & fld & ")) as lastinv,'' as SeriesName FROM " & tbl.ToLower & " "
            End If

            Try


                CmdSP = New OleDbCommand(strsql, Common.G_OleCon)
                If seriesexist = True AndAlso SeriesName <> "" Then
                    AddTextParameter(CmdSP, SeriesName)
                End If
                Dim readerSql As OleDbDataReader = CmdSP.ExecuteReader
                CmdSP.Dispose()

                If readerSql.HasRows Then

                    uboundMax = 0

                    Dim seriesint As String = String.Empty
                    Dim seriesintcpy As String = String.Empty


                    While (readerSql.Read())

                        seriesint = readerSql.Item(0).ToString()
                        If SeriesName = "" Then
                            seriesint = Val(seriesint) + 1
                        Else
                            ' The series text is stripped before adding one: "A57" becomes "57"
                            ' and then "58".
                            seriesint = Val(Replace(seriesint.ToUpper, SeriesName.ToUpper, "")) + 1
                        End If
                        seriesintcpy = seriesint

                        tmpArr = mResult
                        If readerSql.VisibleFieldCount > 1 Then
                            ReDim mResult((uboundMax), 2)

                            If IsArray(tmpArr) Then
                                Array.Copy((tmpArr), mResult, tmpArr.Length())
                            End If

                            mResult(uboundMax, 0) = seriesintcpy
                            mResult(uboundMax, 1) = readerSql.Item(1)

                        Else
                            ReDim mResult((uboundMax), 1)

                            If IsArray(tmpArr) Then
                                Array.Copy((tmpArr), mResult, tmpArr.Length())
                            End If

                            mResult(uboundMax, 0) = seriesintcpy


                        End If
                        uboundMax = uboundMax + 1

                    End While

                Else
                    ' No rows at all starts the series at 1.
                    ReDim mResult(0, 2)
                    mResult(0, 0) = "1"
                    mResult(0, 1) = SeriesName
                End If
                readerSql.Close()
            Catch ex As Exception

            End Try
        End If
        If seriesexist = True Then


            If SeriesName = "" Then
                ' The inner query counts rows per series and date, and the outer query takes the
                ' largest count per series; 10 rows on one day and 40 on another give 40.
                strsql = "SELECT MAX(maxinv) as maxinv1,SeriesName from (SELECT COUNT(*) AS maxinv, SeriesName, " & datefield & " FROM " & tbl.ToLower & " GROUP BY SeriesName, " & datefield & " ORDER BY COUNT(*) DESC) GROUP BY SeriesName order by SeriesName "
            Else
                strsql = "SELECT MAX(maxinv) as maxinv1,SeriesName from (SELECT COUNT(*) AS maxinv, max(" & fld & ") as csno, SeriesName, " & datefield & " FROM " & tbl.ToLower & " WHERE  (SeriesName = ?) GROUP BY SeriesName, " & datefield & " ORDER BY COUNT(*) DESC) GROUP BY SeriesName order by SeriesName"
            End If
        Else

            strsql = "SELECT MAX(maxinv) as maxinv1,SeriesName from (SELECT COUNT(*) AS maxinv,'' as SeriesName, " & datefield & " FROM " & tbl.ToLower & " GROUP BY  " & datefield & " ORDER BY COUNT(*) DESC) GROUP BY seriesname order by seriesname"

        End If


        Try
            CmdSP = New OleDbCommand(strsql, Common.G_OleCon)
            If seriesexist = True AndAlso SeriesName <> "" Then
                AddTextParameter(CmdSP, SeriesName)
            End If
            Dim readerSql As OleDbDataReader = CmdSP.ExecuteReader
            CmdSP.Dispose()

            If readerSql.HasRows Then

                uboundMax = 0

                ' Counts are written by position into the rows filled above. Both queries order by
                ' SeriesName, which keeps rows aligned when they return the same series.
                While (readerSql.Read())
                    If readerSql.VisibleFieldCount > 1 Then
                        mResult(uboundMax, 2) = readerSql.Item(0)
                    Else
                        mResult(uboundMax, 1) = readerSql.Item(0)
                    End If

                    uboundMax = uboundMax + 1
                End While

            Else
                ' With no rows, 200 is used as the busiest-day count.
                mResult(0, 2) = "200"
            End If
            readerSql.Close()
        Catch ex As Exception

        End Try


        Return mResult
    End Function

    ''' <summary>
    ''' For each series row, inserts a new block of free numbers into the pool when the free count
    ''' has dropped to a quarter of the busiest-day count or less. On an error, L0's Resume Next
    ''' continues after the failing statement, so one failed insert does not stop the rest.
    ''' </summary>
    Public Function CreatelistOfInvoiceSerieswiseAll(ByVal SeriesWiseLastInvAndMaxinv(,) As String)
        On Error GoTo L0

        Dim JK_CmdSP As New OleDbCommand
        Dim JK_CmdSP2 As New OleDbCommand
        Dim intMaxValue As Object = Nothing

        Dim SeriesName As String = String.Empty
        Dim intLastInv As Long = 0
        Dim imaxinvIn7Days As Long = 0

        Dim strSql As String = String.Empty
        Dim tempstrSno As String = String.Empty
        Dim intinvno As Long = 0

        Dim JKPrefixno As Boolean = False

        Dim rowsmaxinv As Long = SeriesWiseLastInvAndMaxinv.GetUpperBound(0)
        Dim vi As Long = 0
        For vi = 0 To rowsmaxinv


            JKPrefixno = False

            ' Columns come from LastInvNoAndCountMaxInvListForADaySerieswiseAll: 0 is the next
            ' number, 1 the series and 2 the busiest-day count.
            intLastInv = SeriesWiseLastInvAndMaxinv(vi, 0)
            imaxinvIn7Days = SeriesWiseLastInvAndMaxinv(vi, 2)

            SeriesName = SeriesWiseLastInvAndMaxinv(vi, 1)
            If SeriesName.Trim = "" Then
                ' Free means no invdate and usingstatus 0.
                JK_CmdSP2 = New OleDbCommand("select count(*) from " & tbl_.ToLower & "invnolist where invdate is null and usingstatus=0", Common.G_OleCon2)
            Else
                JK_CmdSP2 = New OleDbCommand("select count(*) from " & tbl_.ToLower & "invnolist where SeriesName = ? and invdate is null and usingstatus=0", Common.G_OleCon2)
                AddTextParameter(JK_CmdSP2, SeriesName)
            End If

            intMaxValue = JK_CmdSP2.ExecuteScalar

            If Not IsNothing(intMaxValue) Then
                ' A busiest day of 40 gives a threshold of 10: 8 free rows trigger a refill, 12 do
                ' not.
                If Val(intMaxValue) <= Val(imaxinvIn7Days * 25 / 100) Then
                    JKPrefixno = True
                End If
            Else
                JKPrefixno = True
            End If

            JK_CmdSP2.Dispose()

            ' The block size is four times the busiest day, so 40 becomes 160.
            imaxinvIn7Days = imaxinvIn7Days + (imaxinvIn7Days * 3)

            If JKPrefixno = True Then

                If intLastInv = 0 Then
                    intLastInv = 1
                End If

                Dim intfrom As Long = intLastInv
                Dim intto As Long = intLastInv + imaxinvIn7Days

                ' The range is inclusive, so starting at 58 with 160 inserts 58 to 218, which is
                ' 161 rows. Each invno is the series name plus the number, such as "A58", and csno
                ' holds the bare number.
                For intinvno = intfrom To intto


                    tempstrSno = SeriesName & intinvno
                    intLastInv = intinvno

                    strSql = "insert into " & tbl_.ToLower & "invnolist (invno,SeriesName,csno) values(?,?," & intLastInv & ")"

                    JK_CmdSP = New OleDbCommand(strSql, Common.G_OleCon2)
                    AddTextParameter(JK_CmdSP, tempstrSno)
                    AddTextParameter(JK_CmdSP, SeriesName)
                    JK_CmdSP.ExecuteNonQuery()

                Next

            End If

        Next

L0:

        Resume Next

    End Function

    ''' <summary>
    ''' Releases P_Sno from this window. When currSno is given, it first reserves the number shown
    ''' in currSno for the window. The release returns the pool row to usingstatus 0 and deletes its
    ''' XXX lock row.
    ''' </summary>
    Public Sub JK_RejectAll(ByVal P_Sno As String, ByVal tbl As String, ByVal rejWndId As String, Optional ByVal usewindowid As Integer = 1, Optional ByRef currSno As System.Windows.Forms.TextBox = Nothing)

        Dim JK_CmdSP As OleDbCommand

        Dim tbl_11_2 As String = Replace(Replace(tbl, "[", ""), "]", "")

        ' A blank P_Sno skips straight to L3, where only the lock row for currSno is removed.
        If P_Sno.Trim = "" Then GoTo L3


        Dim strsql_1 As String = String.Empty

        JK_CmdSP = New OleDbCommand
        If Not IsNothing(currSno) Then
            Dim jk_currsnosql As String = String.Empty
            If rBillSeries = "" Then
                ' The 0-to-2 update touches only a free row, so a number already reserved or used
                ' elsewhere changes nothing and chk_j stays 0.
                jk_currsnosql = "update " & tbl_11_2.ToLower & "invnolist set usingstatus=2 , [windowid]=?,CL=? where invno=? and usingstatus=0"
            Else
                jk_currsnosql = "update " & tbl_11_2.ToLower & "invnolist set usingstatus=2 , [windowid]=?,CL=? where  invno=? and SeriesName = ? and usingstatus=0"
            End If

            Dim tr As OleDbTransaction

            Try
                tr = Common.G_OleCon2.BeginTransaction(IsolationLevel.ReadUncommitted)
            Catch ex As Exception

            End Try

            Dim chk_j As Integer = 0
            Dim chk_jj As Integer = 0

            If currSno.Text.Trim <> "" Then
                JK_CmdSP = New OleDbCommand(jk_currsnosql, Common.G_OleCon2)
                AddTextParameter(JK_CmdSP, rejWndId)
                AddTextParameter(JK_CmdSP, P_Cmp)
                AddTextParameter(JK_CmdSP, currSno.Text.Trim)
                If rBillSeries <> "" Then
                    AddTextParameter(JK_CmdSP, rBillSeries)
                End If
                ' A command on a connection with an open local transaction must carry that
                ' transaction, or OleDb refuses to run it.
                JK_CmdSP.Transaction = tr
                chk_j = JK_CmdSP.ExecuteNonQuery()

                ' No changed row means the number was not free, so the transaction is rolled back
                ' and no lock row is written.
                If chk_j = 0 Then
                    tr.Rollback()
                    JK_CmdSP.Dispose()
                    GoTo L0
                Else
                    tr.Commit()
                End If
            End If

            If chk_j = 1 Then
                ' Dates are written as Access # literals in month/day/year form; the escaped
                ' slashes keep "/" whatever the culture's date separator is.
                Dim strsql3 As String = "insert into xxx (Sno,[No],[Name],[CL],[Date],[Time],loggedinuser,loggedindatetime,[windowid]) values(?,?,?,?,#" & Format(Date.Now, "MM\/dd\/yyyy") & "#,#" & Format(Date.Now, "hh:mm:ss tt") & "#,?,#" & Format(Now, "MM\/dd\/yyyy hh:mm:ss tt") & "#,?)"

                JK_CmdSP = New OleDbCommand(strsql3, Common.G_OleCon)
                ' The Sno key is the bracket-stripped table name plus the number, the same shape
                ' Pms_CheckUsedNo looks for.
                AddTextParameter(JK_CmdSP, tbl_11_2 & currSno.Text)
                AddTextParameter(JK_CmdSP, currSno.Text)
                AddTextParameter(JK_CmdSP, tbl)
                AddTextParameter(JK_CmdSP, P_Cmp)
                AddTextParameter(JK_CmdSP, LoginOperator)
                AddTextParameter(JK_CmdSP, rejWndId)
                Try
                    chk_jj = JK_CmdSP.ExecuteNonQuery
                    If chk_jj = 0 Then
                        JK_CmdSP.Dispose()
                        GoTo L0
                    End If
                Catch ex As Exception
                    JK_CmdSP.Dispose()
                End Try
                JK_CmdSP.Dispose()
            End If
        End If

L0:

        If Not IsNothing(currSno) Then
            ' If the number to release is the one just reserved, the method stops so that number
            ' stays reserved.
            If currSno.Text.Trim = P_Sno.Trim Then
                Exit Sub
            End If
        End If

        ' Only an undated row reserved (usingstatus 2) by this window on this computer goes back
        ' to free; usewindowid = 0 drops the window and computer match.
        strsql_1 = "update " & tbl_11_2.ToLower & "invnolist set usingstatus=0,windowid=null,CL=null where invno=? and usingstatus=2 and [windowid]=? and CL=? and invdate is null"
        If usewindowid = 0 Then
            strsql_1 = "update " & tbl_11_2.ToLower & "invnolist set usingstatus=0,windowid=null,CL=null where invno=? and usingstatus=2  and invdate is null"
        End If

        Try
            Dim tr As OleDbTransaction
            Try
                tr = Common.G_OleCon2.BeginTransaction(IsolationLevel.ReadUncommitted)
            Catch ex As Exception

            End Try

            JK_CmdSP = New OleDbCommand(strsql_1, Common.G_OleCon2)
            AddTextParameter(JK_CmdSP, P_Sno)
            If usewindowid <> 0 Then
                AddTextParameter(JK_CmdSP, rejWndId)
                AddTextParameter(JK_CmdSP, P_Cmp)
            End If
            JK_CmdSP.Transaction = tr
            JK_CmdSP.ExecuteNonQuery()
            tr.Commit()
        Catch ex As Exception
            JK_CmdSP.Dispose()
        End Try

        Dim chk As Integer = 0
        ' The XXX lock row is deleted only if one exists for this key and window, and a deleted
        ' row ends the method.
        If SK_StrSnoExistDAOAll(tbl_11_2 & P_Sno, "sno", "XXX", rejWndId, "windowid") = True Then
            If rejWndId.Trim = "" Then
                strsql_1 = "Delete * from xxx  where ucase(sno) = ? and ucase(CL) = ?"
            Else
                strsql_1 = "Delete * from xxx  where ucase(sno) = ? and ucase(CL) = ? and ucase(windowid)= ?"
            End If
            Try
                Dim tr As OleDbTransaction
                Try
                    tr = Common.G_OleCon.BeginTransaction(IsolationLevel.ReadUncommitted)
                Catch ex As Exception

                End Try

                JK_CmdSP = New OleDbCommand(strsql_1, Common.G_OleCon)
                AddTextParameter(JK_CmdSP, tbl_11_2.ToString.ToUpper & UCase(P_Sno))
                AddTextParameter(JK_CmdSP, P_Cmp.ToUpper)
                If rejWndId.Trim <> "" Then
                    AddTextParameter(JK_CmdSP, rejWndId.ToUpper)
                End If
                JK_CmdSP.Transaction = tr
                chk = JK_CmdSP.ExecuteNonQuery
                tr.Commit()
            Catch ex As Exception
                JK_CmdSP.Dispose()
            End Try

            Try
                JK_CmdSP.Dispose()
            Catch ex As Exception

            End Try


            If chk > 0 Then
                Exit Sub
            End If
        End If

L3:

        ' Reached with a blank P_Sno, or after the release when no XXX row was deleted; only the
        ' blank case deletes here, using the currSno key.
        If P_Sno.Trim = "" Then
            If rejWndId.Trim = "" Then
                strsql_1 = "Delete * from xxx  where ucase(sno) = ? and ucase(CL) = ?"
            Else
                strsql_1 = "Delete * from xxx  where ucase(sno) = ? and ucase(CL) = ? and ucase(windowid)= ?"
            End If
            Try
                Dim tr As OleDbTransaction
                Try
                    tr = Common.G_OleCon.BeginTransaction(IsolationLevel.ReadUncommitted)
                Catch ex As Exception

                End Try

                JK_CmdSP = New OleDbCommand(strsql_1, Common.G_OleCon)
                AddTextParameter(JK_CmdSP, tbl_11_2.ToString.ToUpper & UCase(currSno.Text.Trim))
                AddTextParameter(JK_CmdSP, P_Cmp.ToUpper)
                If rejWndId.Trim <> "" Then
                    AddTextParameter(JK_CmdSP, rejWndId.ToUpper)
                End If
                JK_CmdSP.Transaction = tr
                chk = JK_CmdSP.ExecuteNonQuery
                tr.Commit()
            Catch ex As Exception
                JK_CmdSP.Dispose()
            End Try

        Else


        End If

    End Sub

    ''' <summary>
    ''' Marks P_Sno as used: it sets usingstatus 1, today's invdate, the window and the computer on
    ''' every pool row with that invno, whatever its status or series. It then deletes the number's
    ''' XXX lock row under any window.
    ''' </summary>
    Public Sub JK_AcceptAll(ByVal P_Sno As String, ByVal Tbl As String, ByVal rejWndId As String)

        Dim strsql_1 As String = String.Empty
        Dim JK_CmdSP As New OleDbCommand
        Dim tr As OleDbTransaction

        Dim tbl_11 As String = Replace(Replace(Tbl, "[", ""), "]", "")


        ' The invdate set here is what JK_NewMultiSeriesNoAll later reads as the last used date.
        strsql_1 = "update " & tbl_11.ToLower & "invnolist set usingstatus=1,invdate=#" & Format(Now, "MM\/dd\/yyyy") & "#,[windowid]=?,CL=?  where invno=?"

        Try
            Try
                tr = Common.G_OleCon2.BeginTransaction(IsolationLevel.ReadUncommitted)
            Catch ex As Exception

            End Try

            JK_CmdSP = New OleDbCommand(strsql_1, Common.G_OleCon2)
            AddTextParameter(JK_CmdSP, rejWndId)
            AddTextParameter(JK_CmdSP, P_Cmp)
            AddTextParameter(JK_CmdSP, P_Sno)
            JK_CmdSP.Transaction = tr
            JK_CmdSP.ExecuteNonQuery()

            tr.Commit()
            JK_CmdSP.Dispose()

        Catch ex As Exception
            JK_CmdSP.Dispose()
        End Try

        strsql_1 = "Delete * from xxx  where ucase(sno) = ?"


        Try

            Try
                tr = Common.G_OleCon.BeginTransaction(IsolationLevel.ReadUncommitted)
            Catch ex As Exception

            End Try

            JK_CmdSP = New OleDbCommand(strsql_1, Common.G_OleCon)
            AddTextParameter(JK_CmdSP, tbl_11.ToString.ToUpper & UCase(P_Sno))
            JK_CmdSP.Transaction = tr
            JK_CmdSP.ExecuteNonQuery()

            tr.Commit()
            JK_CmdSP.Dispose()

        Catch ex As Exception
            JK_CmdSP.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Moves a used number (usingstatus 1) back to reserved, clearing invdate and tagging it with
    ''' this window and computer, then removes its XXX lock row.
    ''' </summary>
    Public Sub JK_DeleteAll(ByVal P_Sno As String, ByVal Tbl As String, ByVal rejWndId As String)

        Try


            Dim strsql_1 As String = String.Empty
            Dim JK_CmdSP As New OleDbCommand
            Dim tr As OleDbTransaction

            Tbl = Replace(Replace(Tbl, "[", ""), "]", "")


            strsql_1 = "update " & Tbl.ToLower & "invnolist set usingstatus=2,invdate=null,[windowid]=?,CL=? where invno=? and usingstatus=1"

            Try
                Try
                    tr = Common.G_OleCon2.BeginTransaction(IsolationLevel.ReadUncommitted)
                Catch ex As Exception

                End Try
                JK_CmdSP = New OleDbCommand(strsql_1, Common.G_OleCon2)
                AddTextParameter(JK_CmdSP, rejWndId)
                AddTextParameter(JK_CmdSP, P_Cmp)
                AddTextParameter(JK_CmdSP, P_Sno)
                JK_CmdSP.Transaction = tr
                JK_CmdSP.ExecuteNonQuery()
                tr.Commit()
                JK_CmdSP.Dispose()
            Catch ex As Exception
                JK_CmdSP.Dispose()
            End Try


            strsql_1 = "Delete * from xxx  where ucase(sno) = ?"

            Try

                Try
                    tr = Common.G_OleCon.BeginTransaction(IsolationLevel.ReadUncommitted)
                Catch ex As Exception

                End Try

                JK_CmdSP = New OleDbCommand(strsql_1, Common.G_OleCon)
                ' The key is built from the tbl_ field set by the last JK_NewMultiSeriesNo_All
                ' call, not from the Tbl argument, so it matches only when both name the same
                ' table.
                AddTextParameter(JK_CmdSP, tbl_.ToUpper & P_Sno.ToUpper)
                JK_CmdSP.Transaction = tr
                JK_CmdSP.ExecuteNonQuery()

                tr.Commit()
                JK_CmdSP.Dispose()

            Catch ex As Exception
                JK_CmdSP.Dispose()
            End Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns a reserved number for BillSeries on P_Date. On a new day it first deletes pool rows
    ''' up to the highest used csno, then asks JK_MissingStrSnoOnlyAll for the lowest free number,
    ''' repeating until a non-blank number comes back.
    ''' </summary>
    Public Function JK_NewMultiSeriesNoAll(ByVal BillSeries As String, ByVal P_Date As String, ByVal OldInvNo As String, Optional ByVal asNoOfRecord As Integer = 0, Optional ByVal jkWindowID As String = "")

        Dim R_Col As String = String.Empty
        Dim tmp_Pref As String = String.Empty
        Dim JK_Mst_PrefSer As Long = 0

        Dim uname As String = String.Empty
        Dim uname1 As String = String.Empty

        Dim CmdSP As New OleDbCommand

        P_Cmp = My.Computer.Name

        BillSeries = LTrim(RTrim(BillSeries))

        tmp_Pref = LTrim(RTrim(BillSeries)) & "%"

        JK_Mst_PrefSer = Len(Trim(BillSeries))

        JK_Mst_PrefSer += 1

        Dim jkinvstrsql As String = String.Empty
        Dim tbl_jk As String = String.Empty


        ' R_Col is still empty here, so tbl_jk is the lower-cased table name that later prefixes
        ' the XXX key.
        tbl_jk = tbl_.ToLower & R_Col

        Dim tran_jk As OleDbTransaction

        Dim xno_jk As Long = 0

        Dim maxinvno As String = String.Empty
        maxinvno = "invdate"

        Dim jkd As Object = Nothing
        Dim jkdlastinvdate As Date


        Dim jkdfinal As Date

        Dim arrsplitdate() As String = Split(Replace(P_Date, Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator, "/"), "/")
        ' The three parts, separated by "/" or the culture's date separator, are rejoined and converted
        ' to Date by the current culture. Fewer than three parts throws here, outside any Try.
        jkdfinal = arrsplitdate(0) & "/" & arrsplitdate(1) & "/" & arrsplitdate(2)

        Dim lrw_jk As Integer = asNoOfRecord

        jkdlastinvdate = jkdfinal

        If LTrim(RTrim(maxinvno)) = "" Then
            GoTo skipmaxinv
        End If

        If Not IsDate(jkdfinal) Then
            GoTo skipmaxinv
        End If

        Try

            If BillSeries <> "" Then
                ' Among used rows (invdate set) of this series, reads the highest csno and the
                ' latest invdate; UCase on both sides makes the series match case-insensitive.
                jkinvstrsql = "SELECT  max(CSNO) , max(invdate) FROM (select csno,invdate from " & tbl_.ToLower & "invnolist where invdate is not null and UCase(SeriesName)=?)"


                CmdSP = New OleDbCommand(jkinvstrsql, Common.G_OleCon2)
                AddTextParameter(CmdSP, UCase(BillSeries))
                Dim readerSql As OleDbDataReader = CmdSP.ExecuteReader

                If readerSql.HasRows Then
                    readerSql.Read()
                    ' Only a real date replaces jkdlastinvdate, so a series with no used rows
                    ' leaves it equal to the requested date and the clean-up below is skipped.
                    If Not IsDBNull(readerSql.Item(1)) Then
                        If IsDate(readerSql.Item(1)) = True Then
                            jkd = readerSql.Item(0)
                            jkdlastinvdate = readerSql.Item(1)

                        End If
                    End If

                End If

                readerSql.Close()
                CmdSP.Dispose()


            Else

                jkinvstrsql = "SELECT  max(CSNO) , max(invdate) FROM (select csno,invdate from " & tbl_.ToLower & "invnolist where invdate is not null )"

                CmdSP = New OleDbCommand(jkinvstrsql, Common.G_OleCon2)
                Dim readerSql As OleDbDataReader = CmdSP.ExecuteReader
                If readerSql.HasRows Then
                    readerSql.Read()
                    If Not IsDBNull(readerSql.Item(1)) Then
                        If IsDate(readerSql.Item(1)) = True Then
                            jkd = readerSql.Item(0)
                            jkdlastinvdate = readerSql.Item(1)

                        End If
                    End If
                End If
                readerSql.Close()
                CmdSP.Dispose()
            End If

        Catch ex As Exception
            ' A failed lookup also makes the two dates equal, which skips the clean-up.
            jkdlastinvdate = jkdfinal
        End Try

        Dim insertcnt As Integer = 0

        ' Example: if the series was last used the previous day with highest csno 57, every pool
        ' row of the series with csno up to 57 is deleted, free or not, before a number is chosen
        ' for the new day.
        If jkdlastinvdate < jkdfinal Then

            Try
                insertcnt = insertcnt + 1

                If BillSeries <> "" Then
                    jkinvstrsql = "delete * from " & tbl_.ToLower & "invnolist where val(csno) <=" & Val(jkd) & " And  UCase(SeriesName)=?"

                Else
                    jkinvstrsql = "delete * from " & tbl_.ToLower & "invnolist where val(csno) <=" & Val(jkd)

                End If

                ' The delete runs in its own transaction on G_OleCon2 and is attached to the
                ' command below.
                tran_jk = Common.G_OleCon2.BeginTransaction(IsolationLevel.ReadUncommitted)

                Try
                    CmdSP = New OleDbCommand(jkinvstrsql, Common.G_OleCon2)
                    If BillSeries <> "" Then
                        AddTextParameter(CmdSP, UCase(BillSeries))
                    End If
                    CmdSP.Transaction = tran_jk
                    CmdSP.ExecuteNonQuery()

5:                  tran_jk.Commit()
                    If tran_jk Is Nothing Then

                    Else
                        tran_jk.Commit()
                        GoTo 5
                    End If
                Catch ex As Exception
                    CmdSP.Dispose()
                End Try

            Catch ex As Exception

            End Try


        End If

        If IsDate(jkdlastinvdate) Then
            If jkdlastinvdate > jkdfinal Then
                jkdfinal = jkdlastinvdate
            End If
        End If

ck_jump:

        If LTrim(RTrim(R_Col)) = "" Then

            If LTrim(RTrim(R_Col)) = "" Then
                ' Claims the lowest free pool number and writes its XXX lock row; tbl_jk becomes
                ' the prefix of the lock key.
                R_Col = JK_MissingStrSnoOnlyAll(jkdlastinvdate, "invdate", BillSeries, "invno", jkWindowID, tbl_jk)

                If R_Col.Trim <> "" Then
                    JK_NewMultiSeriesNoAll = R_Col
                    Exit Function
                Else
                    R_Col = ""
                    ' A blank result loops back. JK_MissingStrSnoOnlyAll refills the pool itself
                    ' when it finds no free row.
                    GoTo ck_jump
                End If

            End If
        End If

skipmaxinv:

ck_invno_in_use:


        Try


            tbl_jk = tbl_.ToLower & R_Col
            CmdSP = New OleDbCommand("Select * from XXX Where UCase(Sno) = ?", Common.G_OleCon)
            AddTextParameter(CmdSP, UCase(tbl_jk))
            Dim reader As OleDbDataReader = CmdSP.ExecuteReader

            If reader.HasRows = False Then

                reader.Close()
                CmdSP.Dispose()
                uname = "insert into xxx (Sno,[No],[Name],[CL],[Date],[Time],loggedinuser,loggedindatetime,[windowid]) values(?,?,?,?,#" & Format(Date.Now, "MM\/dd\/yyyy") & "#,#" & Format(Date.Now, "hh:mm:ss tt") & "#,?,#" & Format(Now, "MM\/dd\/yyyy hh:mm:ss tt") & "#,?)"
                CmdSP = New OleDbCommand(uname, Common.G_OleCon)
                AddTextParameter(CmdSP, tbl_jk)
                AddTextParameter(CmdSP, R_Col)
                AddTextParameter(CmdSP, tbl)
                AddTextParameter(CmdSP, P_Cmp)
                AddTextParameter(CmdSP, LoginOperator)
                AddTextParameter(CmdSP, jkWindowID)
                uname1 = "update " & tbl_.ToLower & "invnolist set usingstatus=2 , [windowid]=?,CL=? where invno=?"
                Dim CNT As Integer


                If SK_StrSnoExistDAOAll(tbl_jk, "sno", "XXX") = False Then
                    If SK_StrSnoExistDAOAll(tbl_jk, "sno", "XXX") = False Then
                        If SK_StrSnoExistDAOAll(tbl_jk, "sno", "XXX") = False Then

                            If SK_StrSnoExistAll(R_Col, tbl) = False Then

                                Dim tr As OleDbTransaction

                                tr = Common.G_OleCon.BeginTransaction(IsolationLevel.ReadUncommitted)
                                Try
                                    CmdSP.Transaction = tr
                                    CNT = CmdSP.ExecuteNonQuery()

5510:
                                    tr.Commit()

                                    If tran_jk Is Nothing Then

                                    Else
                                        tr.Commit()
                                        GoTo 5510

                                    End If
                                Catch ex As Exception
                                    CmdSP.Dispose()
                                End Try

                                Dim CmdSP2 As OleDbCommand

                                Dim tr2 As OleDbTransaction
                                tr2 = Common.G_OleCon2.BeginTransaction(IsolationLevel.ReadUncommitted)
                                Try
                                    CmdSP2 = New OleDbCommand(uname1, Common.G_OleCon2)
                                    AddTextParameter(CmdSP2, jkWindowID)
                                    AddTextParameter(CmdSP2, P_Cmp)
                                    AddTextParameter(CmdSP2, R_Col)
                                    CmdSP2.Transaction = tr2
                                    CmdSP2.ExecuteNonQuery()

552:
                                    tr2.Commit()

                                    If tran_jk Is Nothing Then

                                    Else
                                        tr2.Commit()
                                        GoTo 552

                                    End If
                                Catch ex As Exception
                                    CmdSP2.Dispose()
                                End Try

                                JK_NewMultiSeriesNoAll = LTrim(RTrim(R_Col))


                                Exit Function

                            Else

                                R_Col = ""
                                GoTo ck_jump

                            End If
                        Else

                            R_Col = ""
                            GoTo ck_jump


                        End If
                    Else

                        R_Col = ""
                        GoTo ck_jump

                    End If
                Else

                    R_Col = ""
                    GoTo ck_jump

                End If
            Else

                R_Col = ""

            End If
            If Not reader.IsClosed Then reader.Close()

        Catch ex As Exception

            tran_jk.Commit()
            CmdSP.Dispose()

        End Try

        GoTo ck_jump

    End Function

    ''' <summary>
    ''' Claims the lowest free pool number of series P_Prf for window jkWindowID and returns series
    ''' plus number, such as "A58". The select and the 0-to-2 update share one transaction, and the
    ''' XXX lock row is inserted after the commit. Each failed step jumps back to label 5 and tries
    ''' again.
    ''' </summary>
    Public Function JK_MissingStrSnoOnlyAll(ByVal P_Date As Date, ByVal Dfd As String, ByVal P_Prf As String, Optional ByVal SeriesFd As String = "", Optional ByVal jkWindowID As String = "", Optional ByVal P_Uname As String = "") As String

        JK_MissingStrSnoOnlyAll = Nothing

        Dim CmdSP As OleDbCommand = New OleDbCommand
        Dim CmdSP2 As OleDbCommand = New OleDbCommand


        Dim dtt As OleDb.OleDbDataAdapter
        Dim dt As New DataTable

        Dim jz As Object

        Dim itsno As String = String.Empty
        Dim itsno2 As String = String.Empty

        Dim Ltsno As String = String.Empty

        Dim Ltsno2 As String = String.Empty

        Dim Pr_Prf As String = String.Empty
        Dim Pr_Lprf As String = String.Empty
        Dim mn_recpy As Long = 0
        Dim mc_recpy As Long = 0

        Dim Pr_Ltbl As String = String.Empty
        Dim CMS As String = String.Empty
        Dim Pr_Lprf2 As String = String.Empty
        Dim mx_rec As String = String.Empty

        Dim jkstr As String = String.Empty

        Dim tran_i_0 As OleDbTransaction
        Dim cmdSP_i As OleDbCommand

        Try

5:


            Pr_Prf = P_Prf

            Pr_Lprf = LTrim(RTrim(P_Prf)) & "%"
            mn_recpy = Len(Trim(P_Prf))
            mn_recpy = mn_recpy + 1

            Pr_Ltbl = LTrim(RTrim(tbl)) & "%"
            mc_recpy = Len(Trim(tbl))
            mc_recpy = mn_recpy + mc_recpy

            If Pr_Prf = "" Then
                ' min(csno) over rows with no invdate and usingstatus 0 picks the lowest free
                ' number.
                CMS = "select min(p.csno)  as start from " & tbl_.ToLower & "invnolist as p where p.invdate is null and p.usingstatus=0 "
            Else
                CMS = "select min(p.csno)  as start from " & tbl_.ToLower & "invnolist as p where p.invdate is null and p.SeriesName = ? and p.usingstatus=0 "
            End If

            ' The select and the claiming update below run in this one transaction on G_OleCon2.
            tran_i_0 = Common.G_OleCon2.BeginTransaction(IsolationLevel.ReadUncommitted)

            CmdSP = New OleDbCommand(CMS, Common.G_OleCon2)
            If Pr_Prf <> "" Then
                AddTextParameter(CmdSP, Pr_Prf)
            End If
            ' Required because the connection now has an open transaction.
            CmdSP.Transaction = tran_i_0

            Try
                jz = CmdSP.ExecuteScalar

                ' An empty result (no free rows) commits, refills the pool for this series and
                ' starts over.
                If jz.ToString = "" Then
                    tran_i_0.Commit()
                    JK_GenerateListOfInvAutoAll(Pr_Prf)
                    GoTo 5
                End If

                If Pr_Prf = "" Then
                    ' The usingstatus=0 condition claims the row only if no other client claimed
                    ' it since the select; 0 changed rows send the loop back for the next lowest
                    ' number.
                    CMS = "update " & tbl_.ToLower & "invnolist set usingstatus=2 , [windowid]=?,CL=? where csno=" & Val(jz.ToString) & " and usingstatus=0"
                Else
                    CMS = "update " & tbl_.ToLower & "invnolist set usingstatus=2 , [windowid]=?,CL=? where  csno=" & Val(jz.ToString) & " and SeriesName = ? and usingstatus=0"
                End If

                Dim chk_j As Integer = 0
                Dim chk_jj As Integer = 0

                If jz.ToString <> "" Then
                    CmdSP = New OleDbCommand(CMS, Common.G_OleCon2)
                    AddTextParameter(CmdSP, jkWindowID)
                    AddTextParameter(CmdSP, P_Cmp)
                    If Pr_Prf <> "" Then
                        AddTextParameter(CmdSP, Pr_Prf)
                    End If
                    CmdSP.Transaction = tran_i_0
                    chk_j = CmdSP.ExecuteNonQuery()

                    If chk_j = 0 Then
                        tran_i_0.Rollback()
                        GoTo 5
                    End If
                End If

                ' The commit publishes the reservation before the lock row is written on the other
                ' connection.
                tran_i_0.Commit()

                ' The lock row's Sno is P_Uname plus series plus number: "sales", "A" and "58"
                ' give "salesA58", the key that Pms_CheckUsedNo and JK_RejectAll search for.
                CMS = "insert into xxx (Sno,[No],[Name],[CL],[Date],[Time],loggedinuser,loggedindatetime,[windowid]) values(?,?,?,?,#" & Format(Date.Now, "MM\/dd\/yyyy") & "#,#" & Format(Date.Now, "hh:mm:ss tt") & "#,?,#" & Format(Now, "MM\/dd\/yyyy hh:mm:ss tt") & "#,?)"

                cmdSP_i = New OleDbCommand(CMS, Common.G_OleCon)
                AddTextParameter(cmdSP_i, P_Uname & Pr_Prf & jz.ToString)
                AddTextParameter(cmdSP_i, Pr_Prf & jz.ToString)
                AddTextParameter(cmdSP_i, tbl)
                AddTextParameter(cmdSP_i, P_Cmp)
                AddTextParameter(cmdSP_i, LoginOperator)
                AddTextParameter(cmdSP_i, jkWindowID)
                Try
                    chk_jj = cmdSP_i.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                ' If the lock row was not written, the loop starts over and picks another number,
                ' while this pool row stays at usingstatus 2.
                If chk_jj = 0 Then
                    cmdSP_i.Dispose()
                    GoTo 5
                End If

                cmdSP_i.Dispose()

                JK_MissingStrSnoOnlyAll = Pr_Prf & jz.ToString

                Exit Function

            Catch ex As Exception
                tran_i_0.Rollback()
            End Try

            GoTo 5

        Catch ex As Exception
            ' Errors outside the inner handler are shown in a message box, and the function
            ' returns Nothing.
            System.Windows.Forms.MessageBox.Show("JK_MissingStrSnoOnly  [DM] " & dt.Rows.Count & "--" & jz & " flag  " & jkstr & " exp " & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Starting at the lowest free csno, finds the first number of series P_Prf that has no
    ''' reserved or used pool row and no XXX lock row. It returns the number as series plus number
    ''' without reserving it.
    ''' </summary>
    Public Function JK_MissingStrSnoOnlyAll_G10092018(ByVal P_Date As Date, ByVal Dfd As String, ByVal P_Prf As String, Optional ByVal SeriesFd As String = "") As String

        JK_MissingStrSnoOnlyAll_G10092018 = Nothing

        Dim CmdSP As OleDbCommand = New OleDbCommand
        Dim CmdSP2 As OleDbCommand = New OleDbCommand


        Dim dtt As OleDb.OleDbDataAdapter
        Dim dt As New DataTable

        Dim jz As Object

        Dim Ltsno As String = String.Empty
        Dim itsno As String = String.Empty
        Dim strCol As String = String.Empty
        Dim itsno2 As String = String.Empty

        Dim Pr_Prf As String = String.Empty
        Dim Pr_Lprf As String = String.Empty
        Dim mn_recpy As Long = 0
        Dim mc_recpy As Long = 0

        Dim Pr_Ltbl As String = String.Empty
        Dim CMS As String = String.Empty
        Dim Pr_Lprf2 As String = String.Empty
        Dim mx_rec As String = String.Empty

        Dim tran_i_0 As OleDbTransaction

        Dim jkstr As String = String.Empty

        Try

            Dim jkctr As Integer
5:


            Pr_Prf = P_Prf

            Pr_Lprf = LTrim(RTrim(P_Prf)) & "%"
            mn_recpy = Len(Trim(P_Prf))
            mn_recpy = mn_recpy + 1

            Pr_Ltbl = LTrim(RTrim(tbl)) & "%"
            mc_recpy = Len(Trim(tbl))
            mc_recpy = mn_recpy + mc_recpy

            If Pr_Prf = "" Then
                CMS = "select min(p.csno)  as start from " & tbl_.ToLower & "invnolist as p where p.invdate is null and p.usingstatus=0 "
            Else
                CMS = "select min(p.csno)  as start from " & tbl_.ToLower & "invnolist as p where p.invdate is null and p.SeriesName = ? and p.usingstatus=0 "
            End If

            tran_i_0 = Common.G_OleCon2.BeginTransaction(IsolationLevel.ReadUncommitted)

            CmdSP = New OleDbCommand(CMS, Common.G_OleCon2)
            If Pr_Prf <> "" Then
                AddTextParameter(CmdSP, Pr_Prf)
            End If
            CmdSP.Transaction = tran_i_0

            Try
                jz = CmdSP.ExecuteScalar

                Try

L0:
                    tran_i_0.Commit()

                    If tran_i_0 Is Nothing Then

                    Else
                        tran_i_0.Commit()
                        GoTo L0

                    End If

                Catch ex As Exception
                    CmdSP.Dispose()
                End Try

            Catch ex As Exception
                GoTo 5
            End Try


            ' A DBNull minimum means there are no free rows, so the pool is refilled and the
            ' search starts over.
            If IsDBNull(jz) Then jz = Nothing

            If Not IsNothing(jz) Then
                Ltsno = jz
                itsno = jz
            Else
                jkstr = "1  "
                CmdSP.Dispose()
                jz = Nothing
                JK_GenerateListOfInvAutoAll(Pr_Prf)
                GoTo 5
            End If

            dt = Nothing
            jkctr = 0
            ' itsno moves up with Ltsno, so this test is never met; the loop ends through Exit Do
            ' at a free candidate or through an exception. Starting at 58 with "A58" and "A59"
            ' taken, it returns "A60".
            Do Until Val(Ltsno) = Val(itsno) + 1

                strCol = P_Prf & Ltsno
                ' XXX key for the candidate, matched upper-cased.
                itsno2 = tbl_ & strCol

                Dim chkChk As Long = 0
                Dim chkChk2 As Long = 0

                jkctr = jkctr + 1

                jkstr += " 2  "
                Try

                    ' A candidate is taken when the pool has it at usingstatus 1 or 2.
                    CmdSP = New OleDbCommand("Select * From " & tbl_.ToLower & "invnolist Where invno = ? and  usingstatus in(1,2)", Common.G_OleCon2)
                    AddTextParameter(CmdSP, strCol)
                    dtt = New OleDb.OleDbDataAdapter(CmdSP)
                    dt = New DataTable
                    dtt.Fill(dt)

                Catch ex As Exception

                End Try

                jkstr += " 3  "
                chkChk = dt.Rows.Count
                dt.Dispose() : dtt.Dispose() : CmdSP.Dispose()
                jkstr += " 4  "

                Try

                    CmdSP = New OleDbCommand("Select * From XXX Where ucase(Sno) = ?", Common.G_OleCon)
                    AddTextParameter(CmdSP, UCase(itsno2))
                    dtt = New OleDb.OleDbDataAdapter(CmdSP)
                    dt = New DataTable
                    dtt.Fill(dt)

                Catch ex As Exception

                End Try
                jkstr += " 5  "
                chkChk2 = dt.Rows.Count
                dt.Dispose() : dtt.Dispose() : CmdSP.Dispose()
                jkstr += " 6  "

                ' A candidate is free only when neither the pool nor XXX has a row for it.
                If chkChk = 0 And chkChk2 = 0 Then

                    JK_MissingStrSnoOnlyAll_G10092018 = strCol

                    Exit Do

                End If

                Ltsno = Ltsno + 1

                If Val(Ltsno) >= Val(itsno) Then

                    itsno = itsno + 1

                End If

            Loop



        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("JK_MissingStrSnoOnly  [DM] " & dt.Rows.Count & "--" & jz & " flag  " & jkstr & " exp " & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Returns whether Tbl has a row whose Fd equals P_No, and whose Winidfd equals Winid when
    ''' Winid is given. Both sides are upper-cased, so the match ignores case; table and column
    ''' names are concatenated into the SQL.
    ''' </summary>
    Function SK_StrSnoExistDAOAll(ByVal P_No As String, ByVal Fd As String, ByVal Tbl As String, Optional ByVal Winid As String = "", Optional ByVal Winidfd As String = "") As Boolean


        On Error Resume Next

        Dim CmdSP As OleDbCommand = New OleDbCommand


        If Winid = "" Then
            CmdSP = New OleDbCommand("Select *  from " & Tbl & " Where UCase(" & Fd & ") = ?", Common.G_OleCon)
            AddTextParameter(CmdSP, UCase(P_No))
        Else
            CmdSP = New OleDbCommand("Select *  from " & Tbl & " Where UCase(" & Fd & ") = ? and UCase(" & Winidfd & ") = ?", Common.G_OleCon)
            AddTextParameter(CmdSP, UCase(P_No))
            AddTextParameter(CmdSP, UCase(Winid))
        End If

        Dim reader_AB As OleDbDataReader = CmdSP.ExecuteReader


        If reader_AB.HasRows Then
            SK_StrSnoExistDAOAll = True

        Else

            SK_StrSnoExistDAOAll = False

        End If

        reader_AB.Close() : CmdSP.Dispose()

        Return SK_StrSnoExistDAOAll

    End Function

    ''' <summary>
    ''' Returns True when the pool has a reserved or used row (usingstatus 1 or 2) for invno P_No
    ''' with a non-blank first column. The table name comes from the tbl_ field; the tbl argument
    ''' takes no part in the query.
    ''' </summary>
    Function SK_StrSnoExistAll(ByVal P_No As String, ByVal tbl As String) As Boolean


        On Error Resume Next

        Dim r_ext As String = String.Empty
        Dim CmdSP As OleDbCommand = New OleDbCommand

        CmdSP = New OleDbCommand("Select * From " & tbl_.ToLower & "invnolist Where invno = ? and  usingstatus in(1,2)", Common.G_OleCon2)
        AddTextParameter(CmdSP, P_No)

        Dim devReader As OleDbDataReader = CmdSP.ExecuteReader

        If devReader.HasRows Then

            If devReader.Read Then
                r_ext = devReader.Item(0).ToString.Trim

                If r_ext <> "" Then
                    SK_StrSnoExistAll = True
                Else
                    SK_StrSnoExistAll = False
                End If
            Else
                SK_StrSnoExistAll = False 'assume invalid
            End If


        Else

            SK_StrSnoExistAll = False

        End If


        devReader.Close() : CmdSP.Dispose()


        Return SK_StrSnoExistAll

    End Function

    ''' <summary>
    ''' Appends one positional parameter as text; OleDb ignores the "?" name and binds by order.
    ''' Convert.ToString turns Nothing into an empty string, so a missing value is sent as "".
    ''' </summary>
    Private Shared Sub AddTextParameter(ByVal cmd As OleDbCommand, ByVal value As Object)
        cmd.Parameters.AddWithValue("?", Convert.ToString(value))
    End Sub

End Class

End Namespace

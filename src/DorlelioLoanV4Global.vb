Imports Microsoft.VisualBasic.Strings
Namespace pmsCommonNet4
''' <summary>
''' Helpers for the loan forms share this module's state. G_con and LoginOperator drive the
''' operator-rights lookups. Sk_FrmSelection and P_SelWndMForm tie the popup selection window to its
''' optional master-creation form. The serial-number routines share the reservation table XXX, whose
''' Sno values are the table name followed by the number.
''' </summary>
Module PmsLoanV4Global
    ''' <summary>
    ''' The Operator lookups in JK_DateWiseRights and JK_RightsKeyValidate use this connection, not
    ''' the connection passed in. So does the grid reload in Sk_SelWndMasterCreation. It must
    ''' therefore be open before any of those run.
    ''' </summary>
    Public G_con As New ADODB.Connection
    ''' <summary>
    ''' This name is matched against the trimmed Operator.Username column, with embedded quotes
    ''' doubled. JK_PrevMultiIntSno also passes it to JK_DateWiseRights when it checks date rights.
    ''' </summary>
    Public LoginOperator As String = "Entry"

    ''' <summary>
    ''' When the pressed character is Enter (code 13), a Tab keystroke is sent so focus moves to the
    ''' next control. The Enter key itself is not marked handled. No value is assigned, so the
    ''' function returns 0.
    ''' </summary>
    Public Function KeyF(ByVal K As KeyPressEventArgs) As Integer
        On Error Resume Next
        If Asc(K.KeyChar) = 13 Then SendKeys.Send(vbTab)
    End Function

    ''' <summary>
    ''' This is an incremental search on the grid's current column. TX is late-bound, so its Trim
    ''' and Length calls resolve at run time. A non-empty TX selects the first row whose cell begins
    ''' with TX, ignoring case. An empty TX puts the grid back at its first data row.
    ''' </summary>
    Public Function SK_Resetgridtext(ByVal Tgt As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid, ByRef TX As Object) As Object
        On Error Resume Next
        ' The grid is re-sorted with sort setting 1 before scanning. Because of that, rows are
        ' visited in sorted order, and the first prefix match is also the first one in that order.
        If TX.Trim <> "" Then
            Tgt.CellBackColor = Tgt.BackColor
            Tgt.Sort = 1
            Tgt.Refresh()
            Dim Rw, ROW, COL As Integer
            Dim Atex, TXX, scm As String
            COL = Tgt.Col
            ' The loop starts at row 1, which skips the header row 0. Exit For stops at the first
            ' match. If no row matches, the previous selection and scroll position stay as they
            ' were.
            For ROW = 1 To Tgt.Rows - 1
                Rw = TX.Length
                Atex = Tgt.get_TextMatrix(ROW, COL)
                TXX = TX
                ' Only the first Len(TX) characters of the cell are compared. For example, TX "AB"
                ' matches "ABBOT" but not "ACME". A cell shorter than TX can never match, because
                ' its prefix is the whole cell.
                scm = Left(Atex, Rw)
                If UCase(TXX) = UCase(scm) Then
                    Tgt.TopRow = ROW
                    Tgt.Row = ROW
                    Tgt.Col = COL
                    Exit For
                End If
            Next ROW
        Else
            ' For empty text, sort setting 0 is applied, then sort setting 1 again, each followed
            ' by a refresh. The grid then scrolls back to row 1 and selects it.
            Tgt.CellBackColor = Tgt.BackColor
            Tgt.Sort = 0
            Tgt.Refresh()
            Tgt.Sort = 1
            Tgt.Refresh()
            Tgt.TopRow = 1
            Tgt.Row = 1
        End If
    End Function

    ''' <summary>
    ''' This routes keystrokes for the popup selection window. Slbl holds the accumulated search
    ''' text, and each change re-runs SK_Resetgridtext on that text. Enter copies column 0 of the
    ''' selected row into Nbox and hides Container. Esc hides it without copying. The function
    ''' always returns 0.
    ''' </summary>
    Public Function Sk_Setsearchtext(ByVal P_Tgt As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid, ByVal Nbox As TextBox, ByVal Slbl As Label, ByVal KeyAscii As Integer, ByVal Container As GroupBox) As Integer

        On Error Resume Next
        Select Case KeyAscii
            Case 13
                Dim RW As Integer
                Cursor.Current = Cursors.WaitCursor
                RW = P_Tgt.Row
                ' Column 0 of the selected row is the value handed back to the textbox. For
                ' example, if row 3 holds code 17 in its first column, Nbox.Text becomes "17".
                Nbox.Text = P_Tgt.get_TextMatrix(RW, 0)
                Nbox.Focus()
                Container.Visible = False
                Cursor.Current = Cursors.Default
                Exit Function
            Case 27
                Cursor.Current = Cursors.WaitCursor
                Container.Visible = False
                Nbox.Focus()
                Cursor.Current = Cursors.Default
                Exit Function
            Case 8
                Dim Pt, Pl As Integer
                Cursor.Current = Cursors.WaitCursor
                Pt = Slbl.Text.Trim.Length
                ' When the label is empty, Pl stays 0, so Left returns an empty string and the
                ' search resets to the top of the grid. Otherwise one character is dropped: "ABC"
                ' becomes "AB". Trailing spaces are trimmed away at the same time.
                If Pt > 0 Then Pl = Pt - 1
                Slbl.Text = Microsoft.VisualBasic.Left(LTrim(RTrim(Slbl.Text)), Pl)
                Slbl.Text = UCase(Slbl.Text)
                Call SK_Resetgridtext(P_Tgt, Slbl.Text)
                Cursor.Current = Cursors.Default
                Exit Function
            Case Else
                Cursor.Current = Cursors.WaitCursor
                ' Any other key code is appended as its character and the text is uppercased. The
                ' grid comparison ignores case anyway, so the uppercasing only affects what the
                ' label shows.
                Slbl.Text = Slbl.Text & Microsoft.VisualBasic.Chr(KeyAscii)
                Slbl.Text = UCase(Slbl.Text)
                Call SK_Resetgridtext(P_Tgt, Slbl.Text)
                Cursor.Current = Cursors.Default
                Exit Function
        End Select
    End Function

    ''' <summary>
    ''' This finds the lowest free number between the smallest and largest values of Fd among rows
    ''' whose DFd falls on P_Date. A number is free when neither Tbl nor the XXX reservations use
    ''' it. The function returns 0 when there is no gap or nothing is found. Callers then fall back
    ''' to max+1.
    ''' </summary>
    Public Function SK_MissingIntSno(ByVal P_Date As DateTime, ByVal DFd As String, ByVal Fd As String, ByVal Tbl As String, ByVal P_Cnn As ADODB.Connection) As Long

        On Error Resume Next
        Dim NewSno As String
        Dim TmS As Long = 0
        Dim TmE As Long = 0
        Dim Fnd As Long = 0
        Dim Fnd1 As Long = 0
        Dim TmT As Long = 0
        Dim Ttl, TmM As Long
        Dim SLP As Long
        Dim TblCnt, SnoCnt As Long
        Dim Rst As New ADODB.Recordset

        ' DFd is formatted as dd/mm/yyyy and compared with the string form of P_Date. Rows match
        ' only when P_Date converts to text in that same day/month/year layout.
        Rst.Open("Select Min(val(" & Fd & ")) as sv," & "Max(val(" & Fd & ")) as sv1 From " & Tbl & " Where Format(" & DFd & ",'dd/mm/yyyy') = '" & P_Date & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
        ' The Else path closes the recordset and returns 0 without any searching.
        If Rst.Fields(0).Value <> "" Then
            TmS = Rst.Fields(0).Value
            TmE = Rst.Fields(1).Value
        Else
            Rst.Close()
            Exit Function
        End If
        Rst.Close()

        ' TmT is the width of the used range. For example, a minimum of 3 and a maximum of 9 give
        ' 7 slots. If exactly 7 rows fall in that range on that date, there is no gap.
        TmT = Val(TmE) - Val(TmS) + 1
        Rst.Open("Select * From " & Tbl & " Where Format(" & DFd & ",'dd/mm/yyyy') = '" & P_Date & "' And Val(" & Fd & ") Between " & TmS & " And " & TmE & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
        Fnd1 = Rst.RecordCount
        Rst.Close()

        ' When every slot is filled there is no gap, so the function returns 0.
        If Val(Fnd1) = Val(TmT) Then Exit Function

        ' Reservation Sno values are the table name followed by the number. Ttl is a LIKE pattern
        ' for those values, and SLP is where the digits start. For example, Tbl "Loan" gives the
        ' pattern "Loan%" and SLP 5, so Mid("Loan12", 5) yields 12.
        Ttl = LTrim(RTrim(Tbl)) & "%"
        SLP = Len(Trim(Tbl))
        SLP = SLP + 1

        ' This narrows the range while it spans 5 or more numbers. Each pass tests the lower part
        ' from TmS to the midpoint. If that part is full, the search moves to the upper part;
        ' otherwise it keeps the lower part. A linear scan then handles the last few numbers.
        Do While TmT >= 5
            TmM = TmS
            ' A Double assigned to a Long is rounded to the nearest whole number, with halves
            ' going to even. So 20/2 gives 10, but 9/2 = 4.5 gives 4 and 11/2 = 5.5 gives 6.
            Fnd = TmT / 2
            Fnd = Val(Fnd)
            ' Fnd becomes the inclusive upper end of the lower part. For example, with TmS 1 and
            ' TmT 20: Fnd = 1 + 10 = 11, so the part 1..11 is tested with TmT 11.
            Fnd = Val(TmS) + Val(Fnd)
            TmT = Val(Fnd) - Val(TmM) + 1
            Rst.Open("Select * From " & Tbl & " Where Format(" & DFd & ",'dd/mm/yyyy') = '" & P_Date & "' And Val(" & Fd & ") Between " & TmM & " And " & Fnd & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            TblCnt = Rst.RecordCount
            Rst.Close()
            ' Numbers that are reserved in XXX but not yet saved in Tbl count as taken. Without
            ' this, a number handed out on another computer could be offered again.
            Rst.Open("Select * From XXX Where Sno Like '" & Ttl & "' And Val(Mid(Sno," & SLP & ")) Between " & TmM & " And " & Fnd & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            SnoCnt = Rst.RecordCount
            Rst.Close()
            ' Table rows plus reservations in the part are compared with the part's width. For
            ' example, if 11 of 1..11 are counted, that part is full and the search moves on from
            ' 11.
            Fnd1 = Val(TblCnt) + Val(SnoCnt)
            If Val(Fnd1) = Val(TmT) Then
                ' The new start is the old midpoint itself, so consecutive parts overlap by one
                ' number. TmT is recomputed against the unchanged TmE.
                TmS = Fnd
                TmT = Val(TmE) - Val(TmS) + 1
            Else
                ' A gap lies in the lower part, so TmE shrinks to the midpoint and the start stays
                ' put.
                TmS = TmM
                TmE = Fnd
                TmT = Val(TmE) - Val(TmS) + 1
            End If
        Loop

        ' This walks from TmS to TmE one number at a time. It returns the first number found
        ' neither in Tbl nor as a reservation in XXX.
        Do While Val(TmS) <= Val(TmE)
            NewSno = Tbl & TmS
            Fnd = 0
            Fnd1 = 0
            ' This check has no date condition, unlike the range queries above. A number used on
            ' any date therefore counts as taken.
            Rst.Open("Select * From " & Tbl & " Where Val(" & Fd & ") = '" & TmS & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            Fnd = Rst.RecordCount
            Rst.Close()
            Rst.Open("Select * From XXX Where Sno = '" & NewSno & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            Fnd1 = Rst.RecordCount
            Rst.Close()
            If Fnd = 0 And Fnd1 = 0 Then
                SK_MissingIntSno = TmS
                Exit Function
            End If
            TmS = TmS + 1
        Loop
    End Function
    ''' <summary>
    ''' This decides whether LoginOperator may act on a record dated P_Date. Operators whose
    ''' Lastmodify flag is set only get True when P_Date equals the latest DFd date in the table.
    ''' Others always get True. An unknown operator or an empty date gives False.
    ''' </summary>
    Public Function JK_DateWiseRights(P_Operator As Object, P_Tbl As Object, P_Dfd As Object, P_Date As Object, P_Frm As Object, P_Con As ADODB.Connection) As Boolean
        On Error Resume Next

        ' The date is rewritten as dd/MM/yyyy text. CDate later parses it back using the current
        ' culture.
        P_Date = Format(CDate(P_Date), "dd/MM/yyyy")
        Dim Rst As New ADODB.Recordset, Fndrstrt As Integer
        JK_DateWiseRights = False
        Dim sqlm As String = "Select Max(" & P_Dfd & ") As Mdt From " & P_Tbl & ""
        Rst.Open(sqlm, P_Con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockUnspecified)
        Dim Mdt As String = ""
        ' Mdt stays empty when the table has no rows or the maximum is not a date. In that case
        ' CDate(Mdt) cannot succeed, so a restricted operator gets False.
        If IsDate(Rst.Fields("Mdt").Value) Then
            Mdt = Format(CDate(Rst.Fields("Mdt").Value), "dd/MM/yyyy")
        Else
            Mdt = ""
        End If
        If Rst IsNot Nothing Then
            Rst.Close()
        End If
        ' With an empty date no operator lookup happens, and the result stays False.
        If P_Date.ToString.Trim <> "" Then
            Dim sqRt As String = "Select * From Operator Where Ltrim(Rtrim(Username)) = '" & Replace(P_Operator.ToString.Trim, "'", "''") & "'"
            Rst.Open(sqRt, G_con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            Fndrstrt = Rst.RecordCount
            If Fndrstrt > 0 Then
                If Rst.Fields("Lastmodify").Value = True Then
                    ' For example, if the latest record is dated 05/03 and P_Date is 04/03, a
                    ' restricted operator gets False. A P_Date of 05/03 gives True.
                    If CDate(P_Date) = CDate(Mdt) Then
                        JK_DateWiseRights = True
                    End If
                Else
                    JK_DateWiseRights = False
                End If
                ' This second test runs independently of the first. It sets True for every
                ' operator whose Lastmodify flag is False.
                If Rst.Fields("Lastmodify").Value = False Then
                    JK_DateWiseRights = True
                End If
            End If
            If Rst IsNot Nothing Then
                Rst.Close()
            End If
        End If
    End Function
    ''' <summary>
    ''' This allocates the next number for Tbl and reserves it by adding a row to XXX. That row
    ''' holds the Sno, the number, the table name, this computer's name and the date/time. A gap on
    ''' the given date is tried first, then max+1. If the candidate is already reserved, it retries
    ''' further up. The function returns the number, or Nothing when the allocation is abandoned.
    ''' </summary>
    Public Function JK_NewMultiIntSNo(ByRef Fd As String, ByRef Tbl As String, ByRef P_Cnn As ADODB.Connection, Optional ByRef P_Date As Object = Nothing, Optional ByRef DFd As String = "") As Object
        On Error Resume Next

        Dim NewSno As String
        Dim NewNo As Integer
        Dim NN As Integer
        Dim Rst As New ADODB.Recordset
        ' The computer name stored in the reservation's CL column is what SK_CheckMultiIntSno
        ' compares before deleting a reservation.
        Dim CL As String = SystemInformation.ComputerName
        Dim Flg As Integer
        ' This expression reads as (DFd.Trim = "") = False, so the date-based gap search only runs
        ' when a date field name is given.
        If DFd.Trim = "" = False Then
            If IsDate(P_Date) Then
                Dim sqlst As String = "Select Max(" & DFd & ") as Sdate From " & Tbl & ""
                Rst.Open(sqlst, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
                Dim SMdate As Object
                If IsDBNull(Rst.Fields("Sdate").Value) = False Then
                    If Rst.Fields("Sdate").Value.ToString <> "" Then
                        SMdate = Format(Rst.Fields("Sdate").Value, "dd/MM/yyyy")
                    Else
                        SMdate = ""
                    End If
                Else
                    SMdate = ""
                End If
                If Rst IsNot Nothing Then
                    Rst.Close()
                End If
                If IsDate(SMdate) Then
                    ' When the table already holds a later date than P_Date, the gap search uses
                    ' that later day. For example, P_Date 01/04 with a latest record of 03/04
                    ' searches 03/04.
                    If CDate(SMdate) > CDate(P_Date) Then
                        P_Date = SMdate
                    End If
                End If
                ' NN is still 0 at this point, so on this path the gap search always runs.
                If Val(NN) = 0 Then
                    NN = SK_MissingIntSno(P_Date, DFd, Fd, Tbl, P_Cnn)
                End If
            End If
        End If

        ' NN is still 0 when no date field or date was given, or when no gap was found. In that
        ' case the candidate is the largest existing number plus 1. An empty table gives 1.
        If NN = 0 Then

            Dim ssql As String = "Select max(val(" & Fd & ")) as sv From " & Tbl & " " & ""
            Rst.Open(ssql, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            If IsDBNull(Rst.Fields(0).Value) = False Then
                NN = Rst.Fields(0).Value
            Else
                NN = 0
            End If
            NN = NN + 1
            If Rst IsNot Nothing Then
                Rst.Close()
            End If
            ' Flg 1 records that NN already came from max+1. At START, this makes the retry step
            ' forward instead of recomputing the maximum.
            Flg = 1
        End If

        ' For example, Tbl "Loan" and NN 7 give the reservation key "Loan7".
        NewSno = Tbl & CType(NN, String)
        Dim NewNSno As String = "Select * from XXX Where Sno = '" & NewSno & "'"
        Rst.Open(NewNSno, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)
        Dim Snocount As Integer = Rst.RecordCount
        If Snocount = 0 Then
            Rst.AddNew()
            Rst.Fields("Sno").Value = NewSno
            Rst.Fields("No").Value = NN
            Rst.Fields("Name").Value = Tbl
            Rst.Fields("CL").Value = CL
            Dim dtsn As String = ""
            ' If XXX has no Date column, this access raises an error that is skipped. dtsn then
            ' stays empty, and Date and Time are not filled.
            dtsn = Rst.Fields("Date").Name
            If dtsn.ToString.Trim <> "" Then
                ' The date is stored as dd/MM/yyyy text and the time as 12-hour text with AM/PM.
                Rst.Fields("Date").Value = Format(Today, "dd/MM/yyyy")
                Rst.Fields("Time").Value = Format(TimeOfDay, "hh:mm:ss tt")
            End If
            ' This re-checks the key with a separate query just before saving. That catches a
            ' reservation made by another computer since the recordset was opened.
            If SK_StrSnoExist(NewSno, "Sno", "XXX", P_Cnn) = False Then
                ' From here on, a failing Update jumps to L1 instead of being ignored.
                On Error GoTo L1
                Rst.Update()

                ' The caller receives only the number, not the full Sno.
                JK_NewMultiIntSNo = NN
                If Rst IsNot Nothing Then
                    Rst.Close()
                End If
                Exit Function
            Else
                Rst.CancelUpdate()
                If Rst IsNot Nothing Then
                    Rst.Close()
                End If
            End If
        Else
            If Rst IsNot Nothing Then
                Rst.Close()
            End If
        End If

' START is reached when a candidate could not be reserved. With Flg 0 (the candidate was a gap),
' it switches to max+1. With Flg 1, it steps forward until it finds a key not yet in XXX.
START:  If Val(Flg) = 0 Then
            Dim ssql As String = "Select max(val(" & Fd & ")) as sv From " & Tbl & " " & ""
            Rst.Open(ssql, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            If IsDBNull(Rst.Fields(0).Value) = False Then
                NN = Rst.Fields(0).Value
            Else
                NN = 0
            End If
            NN = NN + 1
            If Rst IsNot Nothing Then
                Rst.Close()
            End If
            Flg = 1
        Else
            ' ii is only a loop flag. For example, NN 7 with Loan8 and Loan9 reserved steps 8, 9,
            ' then stops at 10.
            Dim ii As Integer = 5
            NN = NN + 1
            Do While ii <> 0
                NewSno = Tbl & CType(NN, String)
                If SK_StrSnoExist(NewSno, "Sno", "XXX", P_Cnn) = False Then
                    ii = 0
                Else
                    NN = NN + 1
                End If
            Loop
        End If
        NewSno = Tbl & CType(NN, String)
        Dim NewNSno1 As String = "Select * from XXX Where Sno = '" & NewSno & "'"
        Rst.Open(NewNSno1, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)
        Dim Snocount1 As Integer = Rst.RecordCount
        If Snocount1 = 0 Then
            Rst.AddNew()
            Rst.Fields("Sno").Value = NewSno
            Rst.Fields("No").Value = NN
            Rst.Fields("Name").Value = Tbl
            Rst.Fields("CL").Value = CL
            Dim dtsn As String = ""
            dtsn = Rst.Fields("Date").Name
            If dtsn.ToString.Trim <> "" Then
                Rst.Fields("Date").Value = Format(Today, "dd/MM/yyyy")
                Rst.Fields("Time").Value = Format(TimeOfDay, "hh:mm:ss tt")
            End If
            If SK_StrSnoExist(NewSno, "Sno", "XXX", P_Cnn) = False Then
                On Error GoTo L1
                Rst.Update()

                JK_NewMultiIntSNo = NN
                If Rst IsNot Nothing Then
                    Rst.Close()
                End If
                Exit Function
            Else
                Rst.CancelUpdate()
                If Rst IsNot Nothing Then
                    Rst.Close()
                End If
                ' A failed second attempt loops back. Flg is now 1, so every further pass moves
                ' the number upward until a free key is reserved.
                GoTo START
            End If
        Else
            If Rst IsNot Nothing Then
                Rst.Close()
            End If
            GoTo START
        End If
' L1 retries only for this one error number: it cancels the pending row and picks a new candidate.
' Any other error resumes at L2, which cleans up and returns Nothing.
L1:     If Err.Number = Val("-2147217887") Then
            Rst.CancelUpdate()
            If Rst IsNot Nothing Then
                Rst.Close()
            End If
            If Val(Flg) = 0 Then
                Dim ssql As String = "Select max(val(" & Fd & ")) as sv From " & Tbl & " " & ""
                Rst.Open(ssql, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
                If IsDBNull(Rst.Fields(0).Value) = False Then
                    If Rst.Fields(0).Value.ToString <> "" Then
                        NN = Rst.Fields(0).Value
                    Else
                        NN = 0
                    End If
                End If
                NN = NN + 1
                If Rst IsNot Nothing Then
                    Rst.Close()
                End If
                Flg = 1
            Else
                ' Unlike the START branch, NN is not incremented first, so the current number is
                ' tested again before stepping.
                Dim ii As Integer = 5
                Do While ii <> 0
                    NewSno = Tbl & CType(NN, String)
                    If SK_StrSnoExist(NewSno, "Sno", "XXX", P_Cnn) = False Then
                        ii = 0
                    Else
                        NN = NN + 1
                    End If
                Loop
            End If
            NewSno = Tbl & CType(NN, String)
            Dim NewNSno2 As String = "Select * from XXX Where Sno = '" & NewSno & "'"
            Rst.Open(NewNSno2, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)
            Snocount = Rst.RecordCount
            If Snocount = 0 Then
                Rst.AddNew()
                Rst.Fields("Sno").Value = NewSno
                Rst.Fields("No").Value = NN
                Rst.Fields("Name").Value = Tbl
                Rst.Fields("CL").Value = CL
                Dim dtsn As String = ""
                dtsn = Rst.Fields("Date").Name
                If dtsn.ToString.Trim <> "" Then
                    Rst.Fields("Date").Value = Format(Today, "dd/MM/yyyy")
                    Rst.Fields("Time").Value = Format(TimeOfDay, "hh:mm:ss tt")
                End If
                If SK_StrSnoExist(NewSno, "Sno", "XXX", P_Cnn) = False Then
                    On Error GoTo L1
                    Rst.Update()

                    ' There is no Exit Function here. Control falls through to the Exit Function
                    ' after the If block, which returns NN.
                    JK_NewMultiIntSNo = NN
                    If Rst IsNot Nothing Then
                        Rst.Close()
                    End If
                Else
                    Rst.CancelUpdate()
                    If Rst IsNot Nothing Then
                        Rst.Close()
                    End If
                    GoTo START
                End If
            Else
                If Rst IsNot Nothing Then
                    Rst.Close()
                End If
                GoTo START
            End If
        Else
            ' Resume L2 clears the error state. Nothing has been assigned to the return value, so
            ' the function returns Nothing.
            Resume L2
        End If
        Exit Function
' This cleanup cancels any pending new row and closes the recordset. Errors from either call are
' ignored.
L2:     On Error Resume Next
        Rst.CancelUpdate()
        If Rst IsNot Nothing Then Rst.Close()
    End Function
    ''' <summary>
    ''' This filters a navigation key according to the logged-in operator's rights. The rights text
    ''' is the Tag of the first Accept, Modify or Delete button found inside a Panel or GroupBox
    ''' directly on the form. That Tag is returned through Rk_right. The key comes back unchanged,
    ''' or 0 when it is blocked.
    ''' </summary>
    Public Function JK_RightsKeyValidate(ByRef P_Frm As Form, ByRef KeyCode As Object, Optional ByRef P_LastModify As Boolean = False, Optional ByRef Rk_right As String = "")
        On Error Resume Next
        Dim ctl As Control
        Dim ctrl As Control
        Dim ControlText As Object
        ControlText = Nothing
        Dim Sqlstr As String
        For Each ctl In P_Frm.Controls
            If TypeOf ctl Is Panel Or TypeOf ctl Is GroupBox Then
                ' Only buttons one level inside a Panel or GroupBox are examined. Buttons placed
                ' directly on the form, or nested deeper, are not seen.
                For Each ctrl In ctl.Controls
                    If TypeOf ctrl Is Button Then
                        If ctrl.Text = "&Accept" Or ctrl.Text = "&Modify" Or ctrl.Text = "&Delete" _
                            Or ctrl.Text = "Accept" Or ctrl.Text = "Modify" Or ctrl.Text = "Delete" Then
                            ControlText = ctrl.Tag
                            ' Comparing with Nothing treats an empty Tag the same as a missing
                            ' one. Such a button does not stop the search, and later buttons are
                            ' still checked.
                            If ControlText <> Nothing Then
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            If ControlText <> Nothing Then
                Exit For
            End If
        Next
        Rk_right = ControlText
        ' By default the key passes through unchanged. Each rule below can only replace it with 0.
        JK_RightsKeyValidate = KeyCode
        Dim Rst As New ADODB.Recordset
        Sqlstr = "Select * From Operator Where Ltrim(Rtrim(UserName)) = '" & Replace(LoginOperator.Trim, "'", "''") & "'"
        Rst.Open(Sqlstr, G_con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
        ' Operators without view rights cannot browse on a Modify screen. PageUp, PageDown
        ' (Keys.Next), F2, Up and Down are all blocked.
        If Rst.Fields("ViewRecords").Value = False Then
            If InStr(ControlText, "Modify") > 0 Then
                If KeyCode = Keys.PageUp Then
                    JK_RightsKeyValidate = 0
                End If
                If KeyCode = Keys.Next Then
                    JK_RightsKeyValidate = 0
                End If
                If KeyCode = Keys.F2 Then
                    JK_RightsKeyValidate = 0
                End If
                If KeyCode = Keys.Up Then
                    JK_RightsKeyValidate = 0
                End If
                If KeyCode = Keys.Down Then
                    JK_RightsKeyValidate = 0
                End If
            End If
        End If

        ' Operators limited to the latest date lose F2. P_LastModify is raised for the caller.
        If Rst.Fields("Lastmodify").Value = True Then
            If KeyCode = Keys.F2 Then
                JK_RightsKeyValidate = 0
            End If
            P_LastModify = True
        End If

        ' On screens whose Tag contains "Entry", Insert is blocked. A missing Tag gives InStr 0,
        ' so nothing is blocked.
        If InStr(ControlText, "Entry") > 0 Then
            If KeyCode = Keys.Insert Then
                JK_RightsKeyValidate = 0
            End If
        End If
        If Rst IsNot Nothing Then
            Rst.Close()
        End If
    End Function
    ''' <summary>
    ''' This handles keys on a record-number textbox. Up and PageUp move to an earlier number, Down
    ''' and PageDown to a later one, and Insert allocates a new number through JK_NewMultiIntSNo.
    ''' The key is first filtered by JK_RightsKeyValidate, so a blocked key arrives as 0 and no
    ''' navigation happens. The filtered key is returned.
    ''' </summary>
    Public Function JK_PrevMultiIntSno(ByRef KeyCode As Short, ByVal P_Nbox As TextBox, ByVal Fd1 As String, ByVal Fd2 As String, ByVal Tbl As String, ByVal P_Cnn As ADODB.Connection, Optional ByVal P_Date As Date = Nothing, Optional ByVal DFd As String = "", Optional ByRef P_Insert As Integer = 0) As Object

        Dim Rst As New ADODB.Recordset
        Dim Sno As String = ""
        Dim Cvalue, Sqlstr As String

        ' Sno receives the rights Tag through Rk_right. It is not a serial number here.
        KeyCode = JK_RightsKeyValidate(P_Nbox.FindForm, KeyCode, , Sno)
        Dim Cnt As Integer
        Cvalue = P_Nbox.Text
        ' Up takes the nearest earlier record. PageUp jumps to the last of up to ten. For example,
        ' from 50 with 40..49 present, Up shows 49 and PageUp shows 40.
        If KeyCode = Keys.PageUp Or KeyCode = Keys.Up Then

            Cursor.Current = Cursors.WaitCursor
            Rst = New ADODB.Recordset
            If DFd.Trim = "" = False Then
                ' With a date field, rows are ordered by date before number. "Previous" is
                ' therefore the latest-dated record among the smaller numbers, not necessarily the
                ' next smaller number.
                Sqlstr = "Select Top 10 [" & Fd1 & "]," & DFd & " From " & Tbl & " Where [" & Fd1 & "] < (" & Val(Cvalue) & ") Order By " & DFd & " DESC,[" & Fd1 & "] DESC"
                Rst.Open(Sqlstr, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            Else
                Sqlstr = "Select Top 10 [" & Fd1 & "] From " & Tbl & " Where [" & Fd1 & "] < (" & Val(Cvalue) & ") Order By [" & Fd1 & "] DESC"
                Rst.Open(Sqlstr, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            End If
            ' BOF on a freshly opened recordset means no rows. The textbox is left alone and the
            ' key is returned.
            If Rst.BOF Then Rst.Close() : GoTo L0
            If KeyCode = Keys.PageUp Then Rst.MoveLast()

            If DFd.Trim <> "" Then
                ' In this backward branch, both outcomes of the rights check set the text. Only
                ' the forward branch below depends on the result.
                If JK_DateWiseRights(LoginOperator, Tbl, DFd, Rst.Fields(DFd).Value, P_Nbox.FindForm, P_Cnn) = True Then
                    If Rst.Fields(Fd1).Value > 0 Then
                        P_Nbox.Text = Rst.Fields(Fd1).Value
                    End If
                Else
                    If Rst.Fields(Fd1).Value > 0 Then
                        P_Nbox.Text = Rst.Fields(Fd1).Value
                    End If
                End If
            Else

                If Rst.Fields(Fd1).Value > 0 Then
                    P_Nbox.Text = Rst.Fields(Fd1).Value
                End If
                If InStr(Sno, "Modify") > 0 Then
                End If
            End If

            If Rst IsNot Nothing Then Rst.Close()
            Cursor.Current = Cursors.Default
        ElseIf KeyCode = Keys.PageDown Or KeyCode = Keys.Down Then
            Cursor.Current = Cursors.WaitCursor
            Rst = New ADODB.Recordset
            If DFd.Trim <> "" Then
                Sqlstr = "Select Top 10 [" & Fd1 & "]," & DFd & " From " & Tbl & " Where [" & Fd1 & "] > (" & Val(Cvalue) & ") Order By " & DFd & ",[" & Fd1 & "]"
                Rst.Open(Sqlstr, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            Else
                Sqlstr = "Select Top 10 [" & Fd1 & "] From " & Tbl & " Where [" & Fd1 & "] > (" & Val(Cvalue) & ") Order By [" & Fd1 & "]"
                Rst.Open(Sqlstr, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            End If

            If Rst.BOF Then Rst.Close() : GoTo L0
            If KeyCode = Keys.PageDown Then Rst.MoveLast()
            If DFd.Trim <> "" Then
                ' Moving forward only fills the textbox when the operator has date rights on the
                ' record found. Otherwise the textbox keeps its number.
                If JK_DateWiseRights(LoginOperator, Tbl, DFd, Rst.Fields(DFd).Value, P_Nbox.FindForm, P_Cnn) = True Then
                    If Rst.Fields(Fd1).Value > 0 Then
                        P_Nbox.Text = Rst.Fields(Fd1).Value
                    End If
                End If
            Else

                If Rst.Fields(Fd1).Value > 0 Then
                    P_Nbox.Text = Rst.Fields(Fd1).Value
                End If
                If InStr(Sno, "Modify") > 0 Then
                Else
                End If
            End If
            If Rst IsNot Nothing Then Rst.Close()
            Cursor.Current = Cursors.Default
        ElseIf KeyCode = Keys.Insert Then
            ' A nonzero P_Insert suppresses allocation, so a caller can keep Insert from reserving
            ' a number.
            If P_Insert = 0 Then
                ' The returned Object becomes the textbox text. When allocation is abandoned it is
                ' Nothing, which leaves the box empty.
                P_Nbox.Text = JK_NewMultiIntSNo(Fd1, Tbl, P_Cnn, P_Date, DFd)
            End If
        Else
            Rst = New ADODB.Recordset
            If DFd.Trim <> "" Then
                Sqlstr = "Select * From " & Tbl & " Where [" & Fd1 & "] = (" & Val(P_Nbox.Text) & ")"
                Rst.Open(Sqlstr, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
                Cnt = Rst.RecordCount
                If Cnt > 0 Then
                    If JK_DateWiseRights(LoginOperator, Tbl, DFd, Rst.Fields(DFd).Value, P_Nbox.FindForm, P_Cnn) = False Then
                    End If
                End If
                If Rst IsNot Nothing Then
                    Rst.Close()
                End If
            Else
                If InStr(Sno, "Modify") > 0 Then
                Else
                    If InStr(Sno, "Entry") > 0 Then
                    End If
                End If
            End If

        End If
' Every path ends here. The possibly zeroed key is handed back so the caller can cancel the
' keystroke.
L0:     JK_PrevMultiIntSno = KeyCode
        Cursor.Current = Cursors.Default
    End Function
    ''' <summary>
    ''' When the grid's Tag holds a query, this opens the master-creation form modally. After the
    ''' form closes, it refills the grid from that query on G_con. Header texts, column widths and
    ''' alignments are kept, so the list reflects any record just created.
    ''' </summary>
    Public Function Sk_SelWndMasterCreation(ByVal P_Tgt As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid) As Integer


        On Error Resume Next
        Dim tag As String = P_Tgt.Tag
        If tag.ToString.Trim <> "" Then
            P_SelWndMForm.ShowDialog()
            Dim slcol As Integer = P_Tgt.Col
            Dim cols As Integer = P_Tgt.Cols - 1

            ' The layout is saved into arrays sized to the current column count. After Clear and
            ' rebinding, the original headers and widths are restored column by column.
            Dim arColT(cols), arSW(cols), arsa(cols), arrow(cols) As Object
            For cols = 0 To P_Tgt.Cols - 1
                arColT(cols) = P_Tgt.get_TextMatrix(0, cols)
                arSW(cols) = P_Tgt.get_ColWidth(cols)
                arsa(cols) = P_Tgt.get_ColAlignment(cols)
                arrow(cols) = P_Tgt.get_ColAlignmentFixed(cols)
            Next
            P_Tgt.Clear()
            ' The grid is set to one header row and one data row before binding. An empty query
            ' result therefore still leaves a header and one blank row.
            P_Tgt.Rows = 2
            P_Tgt.FixedRows = 1
            P_Tgt.FixedCols = 0
            Dim Rst As New ADODB.Recordset
            Rst.Open(tag, G_con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockUnspecified)
            ' The recordset is only bound when it has rows. Otherwise the cleared grid is kept.
            If Rst.EOF = False Then
                P_Tgt.Recordset = Rst
            End If
            Rst.Close()
            For cols = 0 To P_Tgt.Cols - 1
                P_Tgt.Col = cols
                P_Tgt.set_TextMatrix(0, cols, arColT(cols))
                P_Tgt.set_ColWidth(cols, arSW(cols))
                P_Tgt.set_ColAlignment(cols, arsa(cols))
                P_Tgt.set_ColAlignmentFixed(cols, arrow(cols))
                P_Tgt.set_ColData(cols, 0)
            Next
            ' The previously selected column is restored and the first data row is selected, so
            ' typing into the search can continue.
            P_Tgt.Col = slcol
            P_Tgt.Row = 1
            P_Tgt.Focus()
        End If
    End Function

    ''' <summary>
    ''' This allows digits, the decimal point, backspace and Enter in a numeric textbox. Any other
    ''' character is replaced with Chr(0). More than one decimal point still passes.
    ''' </summary>
    Public Function KeyValidate(ByVal Intkeyvalue As System.Windows.Forms.KeyPressEventArgs) As Integer
        On Error Resume Next
        Dim Myst As String
        Myst = "0123456789." & Chr(8) & Chr(13)
        If InStr(Myst, Intkeyvalue.KeyChar) = 0 Then
            Intkeyvalue.KeyChar = Chr(0)
        End If
    End Function
    ''' <summary>
    ''' Sk_Selectionwindow works directly on this instance, so it must be assigned before that
    ''' routine is called.
    ''' </summary>
    Public Sk_FrmSelection As Sk_FrmSelectionJK
    Public P_MulticolParentBox As TextBox
    ''' <summary>
    ''' Sk_Selectionwindow sets this and Sk_SelWndMasterCreation shows it. It may be Nothing when no
    ''' master form was supplied.
    ''' </summary>
    Public P_SelWndMForm As Form
    ''' <summary>
    ''' This shows a popup picker at the textbox's screen position, filled from P_SQL. If the box
    ''' already has text, the picker starts with that text as the search. After the modal dialog
    ''' closes, the chosen value is copied into P_Nbox, and focus goes to P_Sbox.
    ''' </summary>
    Public Function Sk_Selectionwindow(ByVal P_Nbox As TextBox, ByVal P_SQL As String, ByVal P_Title As String, ByVal P_Con As ADODB.Connection, ByVal P_Sbox As Control, Optional ByVal P_MasterForm As Form = Nothing, Optional ByVal CW As String = "") As Integer
        On Error Resume Next
        Dim SkFrmsel As Sk_FrmSelectionJK = Sk_FrmSelection
        P_SelWndMForm = P_MasterForm
        Sk_FrmSelection.Text1.Text = ""
        Sk_FrmSelection.Text2.Text = ""
        Sk_FrmSelection.Label1.Text = P_Nbox.Text.Trim
        ' The query is kept in the grid's Tag so Sk_SelWndMasterCreation can re-run it after a new
        ' master record is added.
        Sk_FrmSelection.MSHFlexGrid1.Tag = P_SQL
        Dim P As Object
        ' PointToScreen of the origin gives the textbox's top-left corner in screen coordinates.
        ' The popup opens there.
        P = P_Nbox.PointToScreen(New System.Drawing.Point)

        Sk_FrmSelection.Top = P.Y
        Sk_FrmSelection.Left = P.X

        SkFrmsel.MSHFlexGrid1.Rows = 2
        SkFrmsel.MSHFlexGrid1.FixedRows = 1
        SkFrmsel.MSHFlexGrid1.FixedCols = 0
        Dim Rst As New ADODB.Recordset
        Rst.Open(P_SQL, P_Con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockUnspecified)
        If Rst.EOF = False Then
            SkFrmsel.MSHFlexGrid1.Recordset = Rst
        End If
        Rst.Close()
        If CW = "" Then
            SkFrmsel.MSHFlexGrid1.set_ColWidth(0, 3750)
        Else
            ' CW is a comma-separated list of column widths applied from column 0 onward. For
            ' example, "3000,1200" sets the first two columns.
            Dim arw() As String = Split(CW, ",")

            For tmpp As Integer = 0 To arw.Length - 1
                SkFrmsel.MSHFlexGrid1.set_ColWidth(tmpp, arw(tmpp))
            Next
        End If

        ' Column index -1 applies the alignment to every column at once.
        SkFrmsel.MSHFlexGrid1.set_ColAlignmentFixed(-1, 1)
        SkFrmsel.MSHFlexGrid1.set_ColAlignment(-1, 1)
        SkFrmsel.MSHFlexGrid1.set_TextMatrix(0, 0, P_Title)
        If Sk_FrmSelection.Label1.Text.Trim <> "" Then
            Call SK_Resetgridtext(Sk_FrmSelection.MSHFlexGrid1, Sk_FrmSelection.Label1.Text)
        End If
        ' The text shows how many rows exceed 13 grid rows, the header included. For example, 20
        ' rows shows "7 MORE RECORDS".
        If SkFrmsel.MSHFlexGrid1.Rows > 13 Then
            SkFrmsel.Label2.Visible = True
            SkFrmsel.Label3.Visible = True
            Dim mre As Integer = SkFrmsel.MSHFlexGrid1.Rows - 13
            SkFrmsel.Label3.Text = mre & " MORE RECORDS"
        End If
        SkFrmsel.ShowDialog()
        ' Text2 is cleared before the dialog opens. A nonzero value left in it prevents the
        ' selection in Text1 from being copied back.
        If Val(SkFrmsel.Text2.Text) = 0 Then P_Nbox.Text = SkFrmsel.Text1.Text
        P_Sbox.Focus()
        ' Only the local reference is cleared. The module-level Sk_FrmSelection keeps pointing at
        ' the closed form.
        SkFrmsel.Close()
        SkFrmsel = Nothing
    End Function

    ''' <summary>
    ''' This resolves what the user typed into a record. It tries, in order, the numeric field when
    ''' the text is numeric, then an exact match on the string field, then the optional P_OField. On
    ''' a match, P_Tbox shows the string field, P_Nbox the number, and the result is True. Empty
    ''' text returns True without a lookup.
    ''' </summary>
    Public Function SK_Strvalidate(ByVal P_Tbox As TextBox, ByVal P_Nbox As TextBox, ByVal P_Intfield As String, ByVal P_Strfield As String, ByVal P_Tbl As String, ByVal ConS As ADODB.Connection, Optional ByVal P_OField As String = "") As Boolean
        On Error Resume Next
        Dim Rec_SRec As New ADODB.Recordset
        If P_Tbox.Text.Trim <> "" Then

            Dim TmpCount As Long
            SK_Strvalidate = False
            If IsNumeric(P_Tbox.Text) Then
                ' Val of the numeric field is compared with the quoted text. For example, typing
                ' "12" finds the row whose code is 12 and replaces the text with that row's name.
                Rec_SRec.Open("Select " & P_Strfield & " , " & P_Intfield & " From " & P_Tbl & " Where val(" & P_Intfield & ") = '" & Replace(P_Tbox.Text, "'", "''") & "'", ConS, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)

                TmpCount = Rec_SRec.RecordCount
                If TmpCount > 0 Then
                    P_Tbox.Text = Rec_SRec.Fields(0).Value
                    P_Nbox.Text = Rec_SRec.Fields(1).Value
                    SK_Strvalidate = True
                    Rec_SRec.Close()
                    Exit Function
                Else
                    Rec_SRec.Close()
                End If
            End If

            ' The typed text is reached again when it was not numeric or no numeric code matched.
            ' An exact name match still resolves it.
            TmpCount = 0
            Rec_SRec.Open("Select " & P_Strfield & " , " & P_Intfield & " From " & P_Tbl & " Where " & P_Strfield & " = '" & Replace(P_Tbox.Text, "'", "''") & "'", ConS, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            TmpCount = Rec_SRec.RecordCount
            If TmpCount > 0 Then

                P_Tbox.Text = Rec_SRec.Fields(0).Value
                P_Nbox.Text = Rec_SRec.Fields(1).Value
                SK_Strvalidate = True
                Rec_SRec.Close()
            Else
                Rec_SRec.Close()
                TmpCount = 0
                ' The extra field is only searched when it was named and both earlier lookups
                ' failed. With none found, the result stays False.
                If P_OField.Trim <> "" Then
                    Rec_SRec.Open("Select " & P_Strfield & " , " & P_Intfield & " From " & P_Tbl & " Where " & P_OField & " = '" & Replace(P_Tbox.Text, "'", "''") & "'", ConS, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
                    TmpCount = Rec_SRec.RecordCount
                    If TmpCount > 0 Then
                        P_Tbox.Text = Rec_SRec.Fields(0).Value
                        P_Nbox.Text = Rec_SRec.Fields(1).Value
                        SK_Strvalidate = True
                        Rec_SRec.Close()
                    Else
                        Rec_SRec.Close()
                    End If
                End If

            End If
        Else
            SK_Strvalidate = True
        End If
    End Function

    ''' <summary>
    ''' This releases the reservation in XXX for the number shown in P_Sbox, but only when this
    ''' computer made it. It then copies Nbox's text into P_Sbox. Reservations held by other
    ''' computers stay in place.
    ''' </summary>
    Public Function SK_CheckMultiIntSno(ByVal Nbox As TextBox, ByVal P_Sbox As TextBox, ByVal Fd1 As String, ByVal Fd2 As String, ByVal Tbl As String, ByVal P_Cnn As ADODB.Connection) As Integer
        On Error Resume Next
        Dim Num As Long
        Dim Sq As String = String.Empty
        Dim Rst As New ADODB.Recordset
        Dim OldCL As String = ""
        Dim CL As String = SystemInformation.ComputerName
        Dim Sno As String = Tbl & P_Sbox.Text
        Rst = New ADODB.Recordset
        Sq = "Select * from XXX Where Sno = '" & Replace(Sno, "'", "''") & "'"
        Rst.Open(Sq, P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)
        Num = Rst.RecordCount
        If Num > 0 Then
            ' A reservation with an empty CL column leaves OldCL empty. It then never matches this
            ' computer's name and is not deleted.
            If Rst.Fields("CL").Value <> "" Then
                OldCL = Rst.Fields("CL").Value.ToString.Trim
            End If
            If OldCL.Trim = CL.Trim Then
                Rst.Delete()
            End If
        End If
        P_Sbox.Text = Nbox.Text
        Rst.Close()
    End Function
    ''' <summary>
    ''' This returns True when any row of Tbl has Val(Fd) equal to P_No, and False otherwise.
    ''' </summary>
    Public Function SK_IntSnoExist(ByVal P_No As Integer, ByVal Fd As String, ByVal Tbl As String, ByVal P_Cnn As ADODB.Connection) As Boolean
        On Error Resume Next
        Dim Rst As New ADODB.Recordset
        Rst.Open("Select *  from " & Tbl & " Where Val(" & Fd & ") = '" & P_No & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
        Dim Rcount As Long = Rst.RecordCount
        If Rcount > 0 Then
            SK_IntSnoExist = True
        Else
            SK_IntSnoExist = False
        End If
        Rst.Close()
    End Function
    ''' <summary>
    ''' This reserves the number typed in P_Nbox in XXX, unless it is already reserved or already
    ''' used in Tbl. It returns True on every path except a failed AddNew/Update, which returns
    ''' False. Unlike the allocators, it does not write Date or Time.
    ''' </summary>
    Public Function SK_SavemultiIntSno(ByVal P_Nbox As TextBox, ByVal Fd1 As String, ByVal Tbl As String, ByVal P_Cnn As ADODB.Connection) As Boolean
        On Error Resume Next
        Dim Rst As New ADODB.Recordset
        Dim CL As String = SystemInformation.ComputerName
        Dim Sno As String = Tbl & P_Nbox.Text
        Dim TCount As Long
        ' The string "0" is converted to a number for this comparison. Zero, negative or
        ' non-numeric text skips the reservation and returns True.
        If Val(P_Nbox.Text) > "0" Then
            Rst.Open("Select *  from XXX Where Sno = '" & Replace(Sno, "'", "''") & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)
            TCount = Rst.RecordCount
            If TCount = 0 Then
                ' A number already saved in Tbl needs no reservation, so it is accepted as it
                ' stands.
                If SK_IntSnoExist(P_Nbox.Text, Fd1, Tbl, P_Cnn) = False Then
                    ' Only from here on do errors jump to L0. Earlier failures are skipped by
                    ' Resume Next.
                    On Error GoTo L0
                    Rst.AddNew()
                    Rst.Fields("Sno").Value = Sno
                    Rst.Fields("No").Value = P_Nbox.Text
                    Rst.Fields("Name").Value = Tbl
                    Rst.Fields("CL").Value = CL
                    Rst.Update()
                    SK_SavemultiIntSno = True
                Else
                    SK_SavemultiIntSno = True
                End If
            Else
                SK_SavemultiIntSno = True
            End If
            Rst.Close()
        Else
            SK_SavemultiIntSno = True
        End If
        Exit Function
L0:     Rst.CancelUpdate()
        Rst.Close()
        SK_SavemultiIntSno = False
    End Function
    ''' <summary>
    ''' This is the same gap search as SK_MissingIntSno but across the whole table, with no date
    ''' filter. It returns the lowest number between the minimum and maximum of Fd that neither Tbl
    ''' nor the XXX reservations use, or 0.
    ''' </summary>
    Public Function SK_MissingIntSnoWD(ByVal Fd As String, ByVal Tbl As String, ByVal P_Cnn As ADODB.Connection) As Long
        On Error Resume Next
        Dim NewSno As String
        Dim TmS As Long = 0
        Dim TmE As Long = 0
        Dim Fnd As Long = 0
        Dim Fnd1 As Long = 0
        Dim TmT As Long = 0
        Dim Ttl, TmM As Long
        Dim SLP As Long
        Dim TblCnt, SnoCnt As Long
        Dim Rst As New ADODB.Recordset
        Rst.Open("Select Min(val(" & Fd & ")) as sv," & "Max(val(" & Fd & ")) as sv1 From " & Tbl & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
        ' An empty table makes Min return Null. The function then exits and returns 0.
        If IsDBNull(Rst.Fields(0).Value) = False Then
            TmS = Rst.Fields(0).Value
            TmE = Rst.Fields(1).Value
        Else
            Rst.Close()
            Exit Function
        End If
        Rst.Close()

        TmT = Val(TmE) - Val(TmS) + 1
        Rst.Open("Select * From " & Tbl & " Where Val(" & Fd & ") Between " & TmS & " And " & TmE & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
        Fnd1 = Rst.RecordCount
        Rst.Close()

        If Val(Fnd1) = Val(TmT) Then Exit Function

        Ttl = LTrim(RTrim(Tbl)) & "%"
        SLP = Len(Trim(Tbl))
        SLP = SLP + 1

        Do While TmT >= 5
            TmM = TmS
            ' The same rounding as in the dated search applies here. For example, a width of 9
            ' gives a lower part of TmS..TmS+4.
            Fnd = TmT / 2
            Fnd = Val(Fnd)
            Fnd = Val(TmS) + Val(Fnd)
            TmT = Val(Fnd) - Val(TmM) + 1
            Rst.Open("Select * From " & Tbl & " Where Val(" & Fd & ") Between " & TmM & " And " & Fnd & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            TblCnt = Rst.RecordCount
            Rst.Close()
            Rst.Open("Select * From XXX Where Sno Like '" & Ttl & "' And Val(Mid(Sno," & SLP & ")) Between " & TmM & " And " & Fnd & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            SnoCnt = Rst.RecordCount
            Rst.Close()
            Fnd1 = Val(TblCnt) + Val(SnoCnt)
            If Val(Fnd1) = Val(TmT) Then
                TmS = Fnd
                TmT = Val(TmE) - Val(TmS) + 1
            Else
                TmS = TmM
                TmE = Fnd
                TmT = Val(TmE) - Val(TmS) + 1
            End If
        Loop

        Do While Val(TmS) <= Val(TmE)
            NewSno = Tbl & TmS
            Fnd = 0
            Fnd1 = 0
            Rst.Open("Select * From " & Tbl & " Where Val(" & Fd & ") = '" & TmS & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            Fnd = Rst.RecordCount
            Rst.Close()
            Rst.Open("Select * From XXX Where Sno = '" & NewSno & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            Fnd1 = Rst.RecordCount
            Rst.Close()
            If Fnd = 0 And Fnd1 = 0 Then
                SK_MissingIntSnoWD = TmS
                Exit Function
            End If
            TmS = TmS + 1
        Loop
    End Function
    ''' <summary>
    ''' This works like JK_NewMultiIntSNo, with three differences. Without a date field, it fills
    ''' gaps across the whole table through SK_MissingIntSnoWD. It writes no Date or Time into the
    ''' reservation. It returns the number as a Long.
    ''' </summary>
    Public Function SK_NewMultiIntSNo(ByVal Fd As String, ByVal Tbl As String, ByVal P_Cnn As ADODB.Connection, Optional ByVal P_Date As String = "", Optional ByVal DFd As String = "")
        On Error Resume Next
        Dim NewSno As String
        Dim NewNo As Integer
        Dim NN As Long
        Dim Rst As New ADODB.Recordset
        Dim CL As String = SystemInformation.ComputerName
        Dim Flg As Long
        If LTrim(RTrim(DFd)) <> "" Then
            If IsDate(P_Date) Then
                Rst.Open("Select Max(" & DFd & ") as Sdate From " & Tbl & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
                Dim SMdate As Date
                ' The maximum is formatted as dd/MM/yyyy text, and that text is converted back
                ' when assigned to the Date variable.
                If Rst.Fields("Sdate").Value <> "" Then
                    SMdate = Format(Rst.Fields("Sdate").Value, "dd/MM/yyyy")
                End If

                Rst.Close()
                If IsDate(SMdate) Then
                    If SMdate > P_Date Then
                        P_Date = SMdate
                    End If
                End If
                ' NN is still 0 here, so the dated gap search always runs when a date field and a
                ' valid date are given.
                If Val(NN) = 0 Then
                    NN = SK_MissingIntSno(P_Date, DFd, Fd, Tbl, P_Cnn)
                End If
            End If
        Else
            If Val(NN) = 0 Then
                NN = SK_MissingIntSnoWD(Fd, Tbl, P_Cnn)
            End If
        End If

        If NN = 0 Then
            Rst.Open("Select max(val(" & Fd & ")) as sv From " & Tbl & " " & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            If IsDBNull(Rst.Fields(0).Value) = False Then
                NN = Rst.Fields(0).Value
            Else
                NN = 0
            End If
            NN = NN + 1
            Rst.Close()
            Flg = 1
        End If
        ' Appending the Long gives the reservation key. For example, "Loan" and 42 give "Loan42".
        NewSno = Tbl & NN
        Rst.Open("Select * from XXX Where Sno = '" & NewSno & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)
        Dim Snocount As Long = Rst.RecordCount
        If Snocount = 0 Then
            Rst.AddNew()
            Rst.Fields("Sno").Value = NewSno
            Rst.Fields("No").Value = NN
            Rst.Fields("Name").Value = Tbl
            Rst.Fields("CL").Value = CL
            If SK_StrSnoExist(NewSno, "Sno", "XXX", P_Cnn) = False Then
                On Error GoTo L1
                Rst.Update()

                SK_NewMultiIntSNo = NN
                Rst.Close()
                Exit Function
            Else
                Rst.CancelUpdate()
                Rst.Close()
            End If
        Else
            Rst.Close()
        End If

' START works as in JK_NewMultiIntSNo. The first retry after a gap candidate switches to max+1.
' Later retries step upward until a key is free in XXX.
START:  If Val(Flg) = 0 Then
            Rst.Open("Select max(val(" & Fd & ")) as sv From " & Tbl & " " & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
            If Rst.Fields(0).Value <> "" Then
                NN = Rst.Fields(0).Value
            Else
                NN = 0
            End If
            NN = NN + 1
            Rst.Close()
            Flg = 1
        Else
            Dim ii As Long = 5
            NN = NN + 1
            Do While ii <> 0
                NewSno = Tbl & NN
                If SK_StrSnoExist(NewSno, "Sno", "XXX", P_Cnn) = False Then
                    ii = 0
                Else
                    NN = NN + 1
                End If
            Loop
        End If
        NewSno = Tbl & NN
        Rst.Open("Select * from XXX Where Sno = '" & NewSno & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)
        Snocount = Rst.RecordCount
        If Snocount = 0 Then
            Rst.AddNew()
            Rst.Fields("Sno").Value = NewSno
            Rst.Fields("No").Value = NN
            Rst.Fields("Name").Value = Tbl
            Rst.Fields("CL").Value = CL
            If SK_StrSnoExist(NewSno, "Sno", "XXX", P_Cnn) = False Then
                On Error GoTo L1
                Rst.Update()

                SK_NewMultiIntSNo = NN
                Rst.Close()
                Exit Function
            Else
                Rst.CancelUpdate()
                Rst.Close()
                GoTo START
            End If
        Else
            Rst.Close()
            GoTo START
        End If
' Err.Number is compared with this numeric string. Only that error triggers the retry with a new
' candidate.
L1:     If Err.Number = "-2147217887" Then
            Rst.CancelUpdate()
            Rst.Close()
            If Val(Flg) = 0 Then
                Rst.Open("Select max(val(" & Fd & ")) as sv From " & Tbl & " " & "", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
                If Rst.Fields(0).Value <> "" Then
                    NN = Rst.Fields(0).Value
                Else
                    NN = 0
                End If
                NN = NN + 1
                Rst.Close()
                Flg = 1
            Else
                Dim ii As Long = 5
                Do While ii <> 0
                    NewSno = Tbl & NN
                    If SK_StrSnoExist(NewSno, "Sno", "XXX", P_Cnn) = False Then
                        ii = 0
                    Else
                        NN = NN + 1
                    End If
                Loop
            End If
            NewSno = Tbl & NN
            Rst.Open("Select * from XXX Where Sno = '" & NewSno & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)
            Snocount = Rst.RecordCount
            If Snocount = 0 Then
                Rst.AddNew()
                Rst.Fields("Sno").Value = NewSno
                Rst.Fields("No").Value = NN
                Rst.Fields("Name").Value = Tbl
                Rst.Fields("CL").Value = CL
                If SK_StrSnoExist(NewSno, "Sno", "XXX", P_Cnn) = False Then
                    On Error GoTo L1
                    Rst.Update()

                    SK_NewMultiIntSNo = NN
                    Rst.Close()
                    Exit Function
                Else
                    Rst.CancelUpdate()
                    Rst.Close()
                    GoTo START
                End If
            Else
                Rst.Close()
                GoTo START
            End If
        End If
        ' For any other error, Resume Next continues with the statement after the one that failed.
        ' After a failed Update, that statement is the assignment of the return value.
        Resume Next
    End Function
    ''' <summary>
    ''' This returns True when Fd in Tbl equals P_No exactly. Quotes in the value are doubled so an
    ''' apostrophe cannot end the literal early.
    ''' </summary>
    Public Function SK_StrSnoExist(ByVal P_No As String, ByVal Fd As String, ByVal Tbl As String, ByVal P_Cnn As ADODB.Connection) As Boolean
        On Error Resume Next
        Dim Rst As New ADODB.Recordset
        Rst.Open("Select *  from " & Tbl & " Where " & Fd & " = '" & Replace(P_No, "'", "''") & "'", P_Cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
        Dim Rcount As Long = Rst.RecordCount
        If Rcount > 0 Then
            SK_StrSnoExist = True
        Else
            SK_StrSnoExist = False
        End If
        Rst.Close()
    End Function

    ''' <summary>
    ''' This allocates the next number for TextToCheck using an OleDb connection that must already
    ''' be open. It starts from max(Val(NoField))+1, skips numbers already reserved in xxx, and
    ''' inserts the reservation row. The number is returned as text. There is no gap filling.
    ''' </summary>
    Public Function asNewNumber(ByVal TabelName As String, ByVal NoField As String, ByVal TextToCheck As String, ByVal asCon As System.Data.OleDb.OleDbConnection) As String
        Dim CL As String = ""
        CL = SystemInformation.ComputerName
        Dim asToday As Date = New Date()
        asToday = Today.Date
        Dim asTime As Date = New Date()
        ' The current time is formatted and parsed back into a Date. Its string form is what goes
        ' into the Time literal of the insert.
        asTime = Format(Now(), "h:m:s")
        Dim asNewNo As String
        Dim asSno As String
        asNewNo = TextToCheck
        Dim sqlstr1 As String = ""
        Dim Nn As String = ""
        sqlstr1 = "Select max(val(" & NoField & ")) from " & TabelName
        Dim Cmd As New System.Data.OleDb.OleDbCommand
        Cmd = New System.Data.OleDb.OleDbCommand(sqlstr1, asCon)
        Dim Dtr As System.Data.OleDb.OleDbDataReader
        Dtr = Cmd.ExecuteReader
        If Dtr.HasRows Then
            Dtr.Read()
            ' Null from max, meaning an empty table, starts numbering at 1. Otherwise numbering
            ' continues one past the largest value. For example, 41 gives 42.
            If IsDBNull(Dtr.Item(0)) = True Then
                Nn = 1
            Else
                Nn = Val(Dtr.Item(0)) + 1
            End If
        Else
            Nn = 1
        End If

        ' Closing the reader frees the connection for the adapter queries in the loop.
        Dtr.Close()
        Dim L As String = Nn

        Dim dta As DataTable
        Dim asnewsno, asNumberText As String

        ' The loop steps L upward while the key is taken. For example, with Loan42 reserved, L
        ' moves from "42" to "43", and the loop ends at the first key not found in xxx.
        Do While True
            dta = New DataTable
            sqlstr1 = "Select [No] from xxx where [sno]=?"

            Using Adapter As New System.Data.OleDb.OleDbDataAdapter(sqlstr1, asCon)
                ' The single ? placeholder is bound to the prefix followed by the candidate
                ' number.
                Adapter.SelectCommand.Parameters.AddWithValue("?", TextToCheck & L)
                Adapter.Fill(dta)
            End Using

            If dta.Rows.Count > 0 Then
                L = (Val(L) + 1).ToString
                dta.Dispose()
            Else
                Exit Do
            End If
        Loop

        asnewsno = asNewNo + L.ToString
        asNumberText = ""
        asNumberText = L.ToString
        dta.Dispose()

        sqlstr1 = ""
        ' The date is written as an MM/dd/yyyy literal. The backslashes keep '/' as the separator
        ' regardless of culture. The other four values are bound parameters.
        sqlstr1 = "Insert into xxx ([Sno],[Name],[No],[CL],[Date],[Time])" & _
               "values(?,?,?,?,'" & Format(asToday, "MM\/dd\/yyyy") & "','" & asTime & "')"
        Using com As New System.Data.OleDb.OleDbCommand
            com.Connection = asCon
            com.CommandText = sqlstr1
            com.CommandType = System.Data.CommandType.Text
            ' OleDb binds ? markers by position. These four AddWithValue calls must stay in the
            ' order Sno, Name, No, CL.
            com.Parameters.AddWithValue("?", asnewsno)
            com.Parameters.AddWithValue("?", TextToCheck)
            com.Parameters.AddWithValue("?", asNumberText)
            com.Parameters.AddWithValue("?", CL)
            com.ExecuteNonQuery()
        End Using
        ' The caller gets the bare number as trimmed text, not the full Sno.
        asNewNumber = L.ToString.Trim
        Exit Function
    End Function
    Public Scon As System.Data.OleDb.OleDbConnection
End Module
End Namespace

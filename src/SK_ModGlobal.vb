' Shared helpers for WinForms data-entry screens: key-press filters, masked date and time checks,
' dialog placement, splitting text at the last space, user-log writing, a date-range dialog, and
' starting or killing a helper process. The date routines share the module fields cdt1 and cdt2.
' Sk_MskDateValidate and both date-dialog routines overwrite them with company year bounds or the
' user's chosen range. Sk_Fulldate and the validators call Sk_IsNullMskDate first, so an untouched
' mask counts as empty and is left alone. pmsSetProcess returns an id that pmsProcessStatus and
' pmsCloseProcess then look up.
Namespace pmsCommonNet4

    Module SK_ModGlobal

        Public dclick(0 To 20) As Short
        Public newclick(0 To 40) As Short
        Public DataDate As Date

        ''' <summary>
        ''' Both date-dialog routines replace this instance with a new form before showing it and
        ''' dispose it afterwards, so callers should not keep a reference across calls.
        ''' </summary>
        Public SK_FrmDateDialog As New SK_FrmDateDialog
        ''' <summary>
        ''' Range bounds written by Sk_MskDateValidate with P_Type 1 and by the date dialogs; a
        ''' reader sees whichever ran last.
        ''' </summary>
        Public cdt1 As Date
        Public cdt2 As Date
        ''' <summary>
        ''' Setting KeyChar to Chr(0) swallows the key in a KeyPress handler. Allowed keys are
        ''' digits, '.', '-', '+', backspace, Enter and 'q'. The return value is never set, so
        ''' callers get 0 and the effect comes only through the event args.
        ''' </summary>
        Function KeyValidateOtherAdj(ByVal Intkeyvalue As KeyPressEventArgs) As Integer

            On Error Resume Next

            Dim StrOKList As String
            StrOKList = "0123456789.-+" & vbBack & Chr(Keys.Return) & "q"

            If InStr(StrOKList, Intkeyvalue.KeyChar) = 0 Then
                Intkeyvalue.KeyChar = Chr(0)
            End If

        End Function

        ''' <summary>
        ''' Same swallowing technique, allowing uppercase letters, digits, '.', ':', '/', backspace
        ''' and Enter.
        ''' </summary>
        Function KeyValidateCreteria(ByVal Intkeyvalue As KeyPressEventArgs) As Integer

            On Error Resume Next

            Dim StrOKList As String
            StrOKList = "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789.:/" & vbBack & Chr(Keys.Return)

            If InStr(StrOKList, Intkeyvalue.KeyChar) = 0 Then
                Intkeyvalue.KeyChar = Chr(0)
            End If

        End Function

        ''' <summary>
        ''' The reverse of the two filters above: only the apostrophe is swallowed, and every other
        ''' key passes through.
        ''' </summary>
        Function KeyValidateSpecialChar(ByVal Intkeyvalue As KeyPressEventArgs) As Integer

            On Error Resume Next

            Dim StrBlockList As String

            StrBlockList = "'"
            If InStr(StrBlockList, Intkeyvalue.KeyChar) > 0 Then

                Intkeyvalue.KeyChar = Chr(0)

            End If

        End Function

        ''' <summary>
        ''' Up arrow sends Shift+Tab, which moves focus to the previous control in tab order.
        ''' </summary>
        Function Keyb(ByVal K As KeyEventArgs) As Integer

            On Error Resume Next

            If K.KeyCode = Keys.Up Then
                SendKeys.Send("+" & vbTab)
            End If

        End Function
        ''' <summary>
        ''' Completes a partly typed dd/MM/yyyy mask: any day, month or year part that is blank or
        ''' zero is taken from today. For example, day 5 typed with month and year left blank
        ''' becomes day 5 of the current month and year.
        ''' </summary>
        Function Sk_Fulldate(ByVal P_Dbox As MaskedTextBox) As Integer

            On Error Resume Next
            Dim Vx1 As Long
            Dim Vx2 As Long
            Dim Vx3 As Long
            Dim Tmp1Date, TmpDate As Date

            If Not Sk_IsNullMskDate(P_Dbox) Then


                Vx1 = LTrim(RTrim(Mid(P_Dbox.Text, 1, 2)))
                Vx2 = LTrim(RTrim(Mid(P_Dbox.Text, 4, 2)))
                Vx3 = LTrim(RTrim(Mid(P_Dbox.Text, 7, 4)))
                ' Positions 1, 4 and 7 of today's text form supply the default day, month and year
                ' below.
                TmpDate = Format(Date.Now, "dd/MM/yyyy")

                If Val(Vx1) = 0 Then
                    Vx1 = Mid(TmpDate, 1, 2)
                End If
                If Val(Vx2) = 0 Then
                    Vx2 = Mid(TmpDate, 4, 2)
                End If
                If Val(Vx3) = 0 Then
                    Vx3 = Mid(TmpDate, 7, 4)
                End If

                ' DateSerial rolls overflow forward instead of failing, so day 31 with month 2
                ' lands in early March; the box is rewritten in normalised form.
                Tmp1Date = DateSerial(Vx3, Vx2, Vx1)
                P_Dbox.Text = Format(Tmp1Date, "dd/MM/yyyy")

            End If

        End Function

        ''' <summary>
        ''' Places P_Frm using only the sizes of the two forms, shows it modally, then puts back the
        ''' control's original trimmed text and refocuses the control. For example, with a master
        ''' height of 600 and a form height of 400, Top becomes 100. When the form is the taller
        ''' one, it takes the master's Top instead.
        ''' </summary>
        Function SK_MasterForm(ByVal P_Ctrl As Control, ByVal P_Frm As Form, ByVal P_MFrm As Form) As Integer

            On Error Resume Next
            Dim Vtext As Object

            Vtext = P_Ctrl.Text

            If P_MFrm.Height > P_Frm.Height Then
                P_Frm.Top = (P_MFrm.Height - P_Frm.Height) / 2
            Else
                P_Frm.Top = P_MFrm.Top
            End If


            If P_MFrm.Width > P_Frm.Width Then
                P_Frm.Left = (P_MFrm.Width - P_Frm.Width) / 2
            Else
                P_Frm.Left = P_MFrm.Left
            End If

            P_Frm.ShowDialog()

            ' If the control already had text, that text replaces whatever the dialog wrote. Only
            ' an initially blank control keeps the dialog's value.
            If (LTrim(RTrim(Vtext)) <> "") Then
                P_Ctrl.Text = LTrim(RTrim(Vtext))
            End If
            Vtext = ""
            P_Ctrl.Focus()
        End Function

        ''' <summary>
        ''' Returns the text after the last space, or "" when there is no space. For "AB CD EF" the
        ''' scan finds the space at position 6, and Right(8-6) gives "EF".
        ''' </summary>
        Function RCutting(ByVal P_Tx As String) As String

            On Error Resume Next
            RCutting = ""
            Dim Vtv As String

            Vtv = P_Tx

            Dim Vlen As Integer
            Dim Vitem As Integer
            Dim Vchar As String

            Vlen = Len(Vtv)

            For Vitem = Vlen To 1 Step -1

                Vchar = Mid(Vtv, Vitem, 1)

                If Vchar = " " Then
                    RCutting = Right(Vtv, Vlen - Vitem)
                    Exit For
                End If

            Next Vitem

        End Function
        ''' <summary>
        ''' Returns the text before the last space, or "" when there is no space. For "AB CD EF",
        ''' Left(6-1) gives "AB CD".
        ''' </summary>
        Function LCutting(ByVal P_Tx As String) As String

            On Error Resume Next

            LCutting = ""
            Dim Vtv As String

            Vtv = P_Tx

            Dim Vlen As Integer
            Dim Vitem As Integer
            Dim Vchar As String

            Vlen = Len(Vtv)

            For Vitem = Vlen To 1 Step -1

                Vchar = Mid(Vtv, Vitem, 1)

                If Vchar = " " Then
                    LCutting = Left(Vtv, Vitem - 1)
                    Exit For
                End If

            Next
        End Function
        ''' <summary>
        ''' Detects an empty masked box by comparing its text with the text a freshly applied blank
        ''' mask produces. P_Type 1 uses the time mask and any other value uses the date mask. As a
        ''' side effect, the box's mask is always replaced by that fixed mask.
        ''' </summary>
        Public Function Sk_IsNullMskDate(ByVal P_Msk As MaskedTextBox, Optional ByVal P_Type As Long = 0) As Boolean

            On Error Resume Next
            Dim OTVal As Object
            Dim VDMask As Object

            Sk_IsNullMskDate = False


            If P_Type = 1 Then
                OTVal = P_Msk.Text
                ' The mask is cleared first so Text can be emptied. Reapplying the mask then
                ' yields the mask's blank rendering, which is captured in VDMask.
                P_Msk.Mask = ""
                P_Msk.Text = ""
                P_Msk.Mask = "##:## >??"
                VDMask = P_Msk.Text
                P_Msk.Text = OTVal

                If OTVal = VDMask Then
                    Sk_IsNullMskDate = True
                End If
            Else
                OTVal = P_Msk.Text
                P_Msk.Mask = ""
                P_Msk.Text = ""
                P_Msk.Mask = "##/##/####"
                VDMask = P_Msk.Text
                P_Msk.Text = OTVal

                If OTVal = VDMask Then
                    Sk_IsNullMskDate = True
                End If

            End If

        End Function


        ''' <summary>
        ''' An empty box counts as valid and a non-date shows a message and fails. With P_Type 1 the
        ''' date must also fall between the first Company row's YearFrom and Yearto, inclusive.
        ''' Those bounds are stored in cdt1 and cdt2. When the Company table has no rows, the range
        ''' check is skipped.
        ''' </summary>
        Public Function Sk_MskDateValidate(ByVal P_Msk As MaskedTextBox, Optional ByVal P_Type As Long = 0) As Boolean

            On Error Resume Next
            Dim VFin As Object
            Sk_MskDateValidate = True

            If Not Sk_IsNullMskDate(P_Msk) Then
                If Not IsDate(P_Msk.Text) Then

                    MsgBox("Not A Valid Date ???", MsgBoxStyle.Information)
                    Sk_MskDateValidate = False

                Else
                    If P_Type = 1 Then
                        Dim Rd As New ADODB.Recordset
                        ' A static cursor is used so RecordCount returns a real row count for the
                        ' check below.
                        Rd.Open("Select * From Company", G_con, ADODB.CursorTypeEnum.adOpenStatic)
                        VFin = Rd.RecordCount
                        If VFin > 0 Then

                            cdt1 = Format(Rd.Fields("YearFrom").Value, "dd/MM/yyyy")
                            cdt2 = Format(Rd.Fields("Yearto").Value, "dd/MM/yyyy")

                            If CDate(P_Msk.Text) < cdt1 Or CDate(P_Msk.Text) > cdt2 Then
                                MsgBox("                  PLEASE !!!" & Chr(13) & "Date In Range of Financial Year.")
                                Sk_MskDateValidate = False
                            End If
                        End If
                        Rd.Close()
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Same flow as the date check but with the time mask: an empty box passes, and unparseable
        ''' text shows a message and returns False.
        ''' </summary>
        Public Function Sk_MskTimeValidate(ByVal P_Msk As MaskedTextBox) As Boolean

            On Error Resume Next

            Sk_MskTimeValidate = True
            If Not Sk_IsNullMskDate(P_Msk, 1) Then
                If Not IsDate(P_Msk.Text) Then

                    MsgBox("Not A Valid Time ???", MsgBoxStyle.Information)
                    Sk_MskTimeValidate = False
                End If
            End If

        End Function


        ''' <summary>
        ''' Writes one row to a separate log database and returns the number of rows inserted, or 0
        ''' on any exception. The date and time are inlined as # literals. The other five values are
        ''' bound in order to positional ? parameters.
        ''' </summary>
        Function WriteUserlog(ByVal StrRectype As Object, ByVal StrRecno As Object, Optional ByVal constr As String = "", Optional ByVal LoginOperator As String = "") As Object

            Dim cn1 As New OleDb.OleDbConnection
            Dim cm1 As New OleDb.OleDbCommand
            Try

                Dim cPcName As String
                cPcName = My.Computer.Name
                Dim cstring As String
                ' The string is lowercased so the ".accdb" split and the Replace below match
                ' whatever case the caller used. The connection therefore receives the whole
                ' string in lowercase.
                cstring = constr.ToLower
                Dim cs() As String
                cs = Split(cstring, ".accdb")
                ' The log file name comes from the data file name. "...\pmsabc.accdb" gives jst
                ' "pmsabc", ujs "pmsurabc.accdb", and the path "...\pmsurabc.accdb".
                Dim jst As String = cs(0).Substring(cs(0).LastIndexOf("\") + 1)
                Dim ujs As String = "pmsur" & jst.Replace("pms", "").ToString & ".accdb"
                cstring = cstring.Replace("\" & jst & ".accdb", "\" & ujs)
                cn1.ConnectionString = cstring
                cn1.Open()
                Dim atr As String
                atr = ""
                If LoginOperator.Trim = "" Then LoginOperator = "NA"

                Dim StrSql As String
                StrSql = "INSERT INTO USERLOG" & "(Username" & " , " & "Udate" & " , " & "Utime" & "  , " & "Rtype" & "," & " Recno" & ", " & "Cname" & ",ValueText" & ")" & "VALUES" & _
                         "(?" & "," & "#" & Format(DateTime.Now, "yyyy-MM-dd") & "#" & "," & "#" & Format(DateTime.Now, "hh:mm:ss tt") & "#" & ",?,?,?,?)"

                Dim wRec As Integer = 0
                cm1 = New OleDb.OleDbCommand(StrSql, cn1)
                ' OleDb ignores parameter names, so these additions must follow the ? order:
                ' Username, Rtype, Recno, Cname and ValueText.
                cm1.Parameters.AddWithValue("?", LoginOperator)
                ' Prefixing "" turns Nothing into an empty string so a value is always bound.
                cm1.Parameters.AddWithValue("?", "" & StrRectype)
                cm1.Parameters.AddWithValue("?", "" & StrRecno)
                cm1.Parameters.AddWithValue("?", cPcName)
                cm1.Parameters.AddWithValue("?", atr)
                wRec = cm1.ExecuteNonQuery()
                cm1.Dispose()
                cn1.Close()

                WriteUserlog = wRec

            Catch ex As Exception

                cm1.Dispose()
                cn1.Close()
                WriteUserlog = 0

            End Try

        End Function
        ''' <summary>
        ''' Appends a log row through an ADODB recordset on the shared connection, storing date and
        ''' time as formatted text. Any error is skipped silently.
        ''' </summary>
        Function WriteUserlog_g16092019(ByVal StrRectype, ByVal StrRecno) As Object

            On Error Resume Next

            Dim Rs1 As New ADODB.Recordset
            Rs1.Open("Select Username , Udate , Utime , Rtype , Recno From Userlog", G_con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)
            Rs1.AddNew()
            Rs1.Fields(0).Value = LoginOperator

            Rs1.Fields(1).Value = Format(Now(), "dd/MM/yyyy")
            Rs1.Fields(2).Value = Format(Now(), "hh:mm:ss tt")

            Rs1.Fields(3).Value = StrRectype
            Rs1.Fields(4).Value = StrRecno
            Rs1.Update()
            Rs1.Close()

        End Function
        ''' <summary>
        ''' Shows the date dialog on the already open shared connection. A box that does not parse
        ''' as a date falls back to the Company YearFrom or YearTo, and .Date drops any time part.
        ''' </summary>
        Sub Sk_CallDateDialog_28042018()

            On Error Resume Next
            SK_FrmDateDialog = New SK_FrmDateDialog
            SK_FrmDateDialog.ShowDialog()
            Dim Rd As New ADODB.Recordset
            Rd.Open("Select * From Company", G_con, ADODB.CursorTypeEnum.adOpenDynamic)

            If IsDate(SK_FrmDateDialog.MaskedTextBox1.Text) Then
                If (SK_FrmDateDialog.MaskedTextBox1.Text.Trim = "/  /") Then
                    cdt1 = Format(Rd.Fields("YearFrom").Value, "dd/MM/yyyy")
                Else
                    cdt1 = CDate(SK_FrmDateDialog.MaskedTextBox1.Text).Date
                End If
            Else
                cdt1 = Format(Rd.Fields("YearFrom").Value, "dd/MM/yyyy")
            End If

            If IsDate(SK_FrmDateDialog.MaskedTextBox2.Text) Then
                If (SK_FrmDateDialog.MaskedTextBox2.Text.Trim = "/  /") Then
                    cdt2 = Format(Rd.Fields("YearTo").Value, "dd/MM/yyyy")
                Else
                    cdt2 = CDate(SK_FrmDateDialog.MaskedTextBox2.Text).Date
                End If
            Else
                cdt2 = Format(Rd.Fields("YearTo").Value, "dd/MM/yyyy")
            End If

            Rd.Close()
            SK_FrmDateDialog.Dispose()

        End Sub
        ''' <summary>
        ''' Reopens the shared connection from constr and passes CheckFinYear to the form before
        ''' showing it. Each box that does not parse falls back to the first Company row's YearFrom
        ''' or YearTo. Returns 5 when the form leaves AccessibleDescription set to "1", and Nothing
        ''' otherwise.
        ''' </summary>
        Function Sk_CallDateDialog(ByVal constr As String, Optional ByVal CheckFinYear As Integer = 0) As Object

            ' State 1 is ADODB's open state. An open connection is closed before it is replaced so
            ' it does not stay open.
            If G_con IsNot Nothing AndAlso G_con.State = 1 Then
                G_con.Close()
            End If
            G_con = New ADODB.Connection
            G_con.ConnectionString = constr
            G_con.Open()
            SK_FrmDateDialog = New SK_FrmDateDialog
            SK_FrmDateDialog.CheckFinYearjk = CheckFinYear
            SK_FrmDateDialog.ShowDialog()
            Dim Rd As New ADODB.Recordset
            Rd.Open("Select yearfrom, yearto From Company", G_con, ADODB.CursorTypeEnum.adOpenStatic)

            If IsDate(SK_FrmDateDialog.MaskedTextBox1.Text) Then
                If (SK_FrmDateDialog.MaskedTextBox1.Text.Trim = "/  /") Then
                    cdt1 = Format(Rd.Fields("YearFrom").Value, "dd/MM/yyyy")
                Else
                    cdt1 = CDate(SK_FrmDateDialog.MaskedTextBox1.Text)
                End If
            Else
                cdt1 = Format(Rd.Fields("YearFrom").Value, "dd/MM/yyyy")
            End If

            If IsDate(SK_FrmDateDialog.MaskedTextBox2.Text) Then
                If (SK_FrmDateDialog.MaskedTextBox2.Text.Trim = "/  /") Then
                    cdt2 = Format(Rd.Fields("YearTo").Value, "dd/MM/yyyy")
                Else
                    cdt2 = CDate(SK_FrmDateDialog.MaskedTextBox2.Text)
                End If
            Else
                cdt2 = Format(Rd.Fields("YearTo").Value, "dd/MM/yyyy")
            End If

            Rd.Close()
            ' The shared connection is left closed, so later ADODB users of it must open it again.
            G_con.Close()

            ' The form reports its outcome through AccessibleDescription, and a Nothing value
            ' means no flag was set.
            If (Not SK_FrmDateDialog.AccessibleDescription Is Nothing) Then
                If SK_FrmDateDialog.AccessibleDescription = "1" Then
                    SK_FrmDateDialog.Dispose()
                    Return 5
                End If
            End If
            SK_FrmDateDialog.Dispose()
        End Function
        ''' <summary>
        ''' Starts the helper executable hidden and without waiting, passing "&gt;&gt;" followed by
        ''' Title|PMS|Details. Title "Import" with Details "Step 1" passes "&gt;&gt;Import|PMS|Step
        ''' 1". The id returned by Shell goes back to the caller for the two routines below.
        ''' </summary>
        Public Function pmsSetProcess(ByVal Title As String, ByVal Details As String) As Integer
            Dim exe As String = ""
            exe = Application.StartupPath & "\pmsProgressBar.exe >>" & Title & "|PMS|" & Details
            Dim procId As Integer
            procId = Shell(exe, AppWinStyle.Hide, False)
            pmsSetProcess = procId
        End Function
        ''' <summary>
        ''' Kills the process by id. There is no error handler, so an id whose process has already
        ''' exited raises an exception from GetProcessById.
        ''' </summary>
        Public Sub pmsCloseProcess(ByVal procId As Integer)
            Dim processList As New Process
            processList = Process.GetProcessById(procId)
            processList.Kill()
        End Sub
        ''' <summary>
        ''' Returns True after killing the helper once its main window title reads exactly "X".
        ''' Otherwise it returns False and the process keeps running.
        ''' </summary>
        Public Function pmsProcessStatus(ByVal procId As Integer, Optional ByVal Details As String = "") As Boolean
            Dim processList As New Process
            processList = Process.GetProcessById(procId)
            If processList.MainWindowTitle = "X" Then
                processList.Kill()
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Reads batchprintname from the first parameter row and returns "BATCH" when that field is
        ''' DBNull. With no declared return type the result is an Object, and errors are skipped by
        ''' On Error Resume Next.
        ''' </summary>
        Public Function BatchName(ByVal constring As String)
            On Error Resume Next
            Dim cn As New ADODB.Connection
            cn.Open(constring)
            Dim Rs As New ADODB.Recordset
            Dim strSql As Object
            strSql = "select * from parameter"
            Rs.Open(strSql, cn, ADODB.CursorTypeEnum.adOpenStatic)
            If IsDBNull(Rs.Fields("batchprintname").Value) Then
                BatchName = "BATCH"
            Else
                BatchName = Rs.Fields("batchprintname").Value
            End If
            Rs.Close()
            cn.Close()
        End Function

    End Module
End Namespace

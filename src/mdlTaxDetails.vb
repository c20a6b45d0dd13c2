' Turns a delimited tax string for one product into rows of a tax-details form's in-memory table,
' then saves those rows as parameterized INSERTs into the tax table for the invoice type. The
' template DataTable and the column and parameter lists for the insert are built on first need
' from the Sale_TaxAc schema and kept in module fields that both paths share. Column j of the
' form's table must line up with entry j of the parameter list, because both follow the schema's
' ordinal order. The module also wraps two User32 calls used to measure how long there has been no
' user input.
Imports pmsCommonNet4.Common

Namespace pmsCommonNet4
Module mdlTaxDetails
    ''' <summary>
    ''' Template table with four key columns (InvNo, pno1, BatchNo, ProdPos) plus one Double column
    ''' for each schema column from the fifth on. Each form gets a structure-only clone of it.
    ''' </summary>
    Public tblTaxDetails As DataTable
    '====================POS TAX AC INSERT==========================
    Public TaxAcParameter As String = String.Empty
    ''' <summary>
    ''' Matching "[col]" list. While this and TaxAcParameter are both empty, getTableTaxDetails_AC
    ''' reads the schema again.
    ''' </summary>
    Public TaxAcClm As String = String.Empty
    Public AllowNew_TaxAc As Boolean = False
    Private PartyQueryForValidate As String = String.Empty
    Dim dt_Count As Integer = 0

    ''' <summary>
    ''' Records in TaxDetails are separated by "|PMS|" and their fields by ";". Field 1 is a party
    ''' code. Fields 3 to 8 are values written to the columns named from that code and the party's
    ''' name.
    ''' </summary>
    Public Sub pmsSetTaxDetails(ByRef FRM As pmsFrmTaxDetails, InvType As String, InvoiceNo As String, PartyName As String, ProductName As String, ProductCode As Integer, BatchName As String, ProductPos As Integer, TaxDetails As String)
        On Error Resume Next
        ' A blank string returns at once, so any rows already stored for this ProductPos are kept.
        If TaxDetails.Trim = "" Then Exit Sub
        ' FRM is ByRef, so a form created here is handed back to the caller.
        If FRM Is Nothing Then FRM = New pmsFrmTaxDetails()
        If FRM.ArrProductPosjk.unAddedProduct.Count > 0 Then FRM.ArrProductPosjk.unAddedProduct.Remove(ProductPos)
        Dim tblPartyList As DataTable
        ' PartyTableAll is reloaded through KbPartyThreadTsk when it is missing or empty, before
        ' it is filtered below.
        If PartyTableAll Is Nothing Then
            KbPartyThreadTsk(Nothing, "", 1, "", 0)
        Else
            If PartyTableAll.Rows.Count = 0 Then KbPartyThreadTsk(Nothing, "", 1, "", 0)
        End If
        FRM.lblPartyName.Text = PartyName
        tblPartyList = New DataTable
        tblPartyList.Clear()
        tblPartyList = New DataTable
        ' Only parties with accounttype 20 are kept, so records whose code is not among them
        ' produce no row.
        tblPartyList = pmsReturnDataFromDatatable(PartyTableAll, "accounttype=20", "")
        ' On a form's first use, the call below makes sure tblTaxDetails exists before it is
        ' cloned. On later calls, rows for this ProdPos are deleted, so re-entering a product
        ' replaces its rows rather than duplicating them.
        If FRM.dsTax.Tables.Count = 0 Then
            Dim tblSample As String = String.Empty
            tblSample = getTableTaxDetails_AC(InvType.ToUpper)
            FRM.dsTax.Tables.Add(tblTaxDetails.Clone)
        Else
            Dim rwProductPos As DataRow()
            rwProductPos = FRM.dsTax.Tables.Item("tblTaxDetails").Select("ProdPos=" & ProductPos.ToString)
            For Each cRow As DataRow In rwProductPos
                FRM.dsTax.Tables.Item("tblTaxDetails").Rows.Remove(cRow)
            Next
        End If

        Dim Strs() As String
        ' VB's Split uses the whole "|PMS|" text as the delimiter, not each of its characters.
        Strs = Split(TaxDetails, "|PMS|")


        For i = 0 To Strs.Length - 1
            ' Blank segments, such as the one after a trailing separator, are skipped.
            If Strs(i).ToString.Trim = "" Then Continue For
            Dim TxPName As String = String.Empty
            Dim StrsChild() As String
            StrsChild = Split(Strs(i), ";")
            ' The row is added before it is filled, so it must be removed again when the party
            ' code is not found.
            Dim drw As DataRow = FRM.dsTax.Tables.Item("tblTaxDetails").NewRow
            FRM.dsTax.Tables.Item("tblTaxDetails").Rows.Add(drw)
            With FRM.dsTax.Tables.Item("tblTaxDetails")
                drw.Item(0) = InvoiceNo
                drw.Item(1) = ProductCode.ToString
                drw.Item(2) = BatchName
                drw.Item(3) = ProductPos.ToString
                Dim tblTaxIndvidual As New DataTable
                ' Field 1 goes unquoted into the filter expression, so it has to be numeric.
                tblTaxIndvidual = pmsReturnDataFromDatatable(tblPartyList, "pcode=" & StrsChild(1).ToString, "")
                If tblTaxIndvidual.Rows.Count = 0 Then
                    .Rows.Remove(drw)
                    Continue For
                End If
                ' The column suffix comes from the party name: dots become "@" and spaces are
                ' dropped. For example, code 12 with name "C.Tax A" targets columns such as
                ' "12_C@TaxA" and "12_SALE_AMT_C@TaxA".
                TxPName = Replace(tblTaxIndvidual.Rows(0)("pname"), ".", "@")
                TxPName = Replace(TxPName, " ", "")
                ' Each field is stored only if its column exists. The mapping is: field 5 to
                ' SALE_AMT, 6 to NET_SALE, 3 to ON_AMT, 7 to ON_AMT_FR, 4 to the bare code_name
                ' column, and 8 to its _FR twin.
                If .Columns.Contains(StrsChild(1).ToString & "_SALE_AMT_" & TxPName) Then drw.Item(StrsChild(1).ToString & "_SALE_AMT_" & TxPName) = StrsChild(5).ToString
                If .Columns.Contains(StrsChild(1).ToString & "_NET_SALE_" & TxPName) Then drw.Item(StrsChild(1).ToString & "_NET_SALE_" & TxPName) = StrsChild(6).ToString
                If .Columns.Contains(StrsChild(1).ToString & "_ON_AMT_" & TxPName) Then drw.Item(StrsChild(1).ToString & "_ON_AMT_" & TxPName) = StrsChild(3).ToString
                If .Columns.Contains(StrsChild(1).ToString & "_ON_AMT_FR_" & TxPName) Then drw.Item(StrsChild(1).ToString & "_ON_AMT_FR_" & TxPName) = StrsChild(7).ToString

                If .Columns.Contains(StrsChild(1).ToString & "_" & TxPName) Then drw.Item(StrsChild(1).ToString & "_" & TxPName) = StrsChild(4).ToString
                If .Columns.Contains(StrsChild(1).ToString & "_" & TxPName & "_FR") Then drw.Item(StrsChild(1).ToString & "_" & TxPName & "_FR") = StrsChild(8).ToString

                tblTaxIndvidual.Dispose()
                tblTaxIndvidual = Nothing
            End With
        Next i

        Exit Sub
Err:
        MsgBox(Err.Description, vbInformation)
        Resume Next
    End Sub
    ''' <summary>
    ''' Inserts every row of the form's first table inside one transaction and returns the total of
    ''' ExecuteNonQuery counts. It returns 0 when there is no form or the form has no rows.
    ''' </summary>
    Public Function pmsSaveModifyTaxDetails(ByVal frmTaxDetails As pmsFrmTaxDetails,
                                            Optional ByVal InvMode As String = "ACCEPT",
                                            Optional ByVal invType As String = "",
                                            Optional ByVal invoice As String = "",
                                            Optional ByVal TotalProductCount As Integer = 0) As Integer
        Dim rwDb As Object = Nothing
        Dim sqlout As String = String.Empty
        Dim sqlin As String = String.Empty
        Dim rwTmpTblName As String = String.Empty
        Dim invNo As String = String.Empty
        Dim cColumns As String = String.Empty
        Dim cParameters As String = String.Empty
        invNo = invoice.Trim
        rwTmpTblName = String.Empty
        ' Besides picking the target table, this call builds TaxAcClm and TaxAcParameter if they
        ' are still empty.
        rwTmpTblName = getTableTaxDetails_AC(invType.ToUpper)
        Dim commandtax As New OleDb.OleDbCommand
        ' The shared connection is given fileTaxDB when it has no connection string, and is opened
        ' if closed. It is left open afterwards.
        If G_Con5_TaxDB.ConnectionString = "" Then G_Con5_TaxDB.ConnectionString = rwDb : G_Con5_TaxDB.ConnectionString = fileTaxDB
        If G_Con5_TaxDB.State = ConnectionState.Closed Then G_Con5_TaxDB.Open()
        Dim rowsAffectedtax As Integer = 0
        Dim rowsAffected As Integer = 0
        Dim rowCount As Integer = 0
        Try
            If Not frmTaxDetails Is Nothing Then
                If frmTaxDetails.dsTax.Tables.Count > 0 Then rowCount = frmTaxDetails.dsTax.Tables(0).Rows.Count()
            End If
        Catch ex As Exception
            Return rowsAffected
        End Try

        Dim cColumnsPcode As String = String.Empty
        Dim cParametersPcode As String = String.Empty
        If rowCount > 0 Then
            Dim strParameter As String() = TaxAcParameter.Split(",")
            Using transtax = G_Con5_TaxDB.BeginTransaction()
                For i = 0 To frmTaxDetails.dsTax.Tables(0).Rows.Count() - 1
                    Try
                        sqlin = "INSERT INTO " & rwTmpTblName & "(" & TaxAcClm & " )values(" & TaxAcParameter & ")"
                        commandtax = New OleDb.OleDbCommand
                        commandtax.Connection = G_Con5_TaxDB
                        ' OleDb binds parameters by position, so these four are added in the same
                        ' order as the placeholders in cParametersPcode.
                        commandtax.Parameters.Add("[@InvNo]", OleDb.OleDbType.VarChar).Value = frmTaxDetails.dsTax.Tables(0).Rows(i)(0).ToString
                        commandtax.Parameters.Add("[@pno1]", OleDb.OleDbType.Integer).Value = Val(frmTaxDetails.dsTax.Tables(0).Rows(i)(1).ToString)
                        commandtax.Parameters.Add("[@BatchNo]", OleDb.OleDbType.VarChar).Value = frmTaxDetails.dsTax.Tables(0).Rows(i)(2).ToString
                        commandtax.Parameters.Add("[@ProdPos]", OleDb.OleDbType.Integer).Value = Val(frmTaxDetails.dsTax.Tables(0).Rows(i)(3).ToString)

                        cColumnsPcode = "[InvNo], [pno1], [BatchNo], [ProdPos]"
                        cParametersPcode = "[@InvNo], [@pno1], [@BatchNo], [@ProdPos]"

                        ' A value column whose Val is 0 (including empty or DBNull) is left out of
                        ' both lists, so that column takes the database default. For example, if
                        ' columns 4 to 6 hold 0, 5.5 and 0, only entry 5 of the list is inserted.
                        For j = 4 To frmTaxDetails.dsTax.Tables(0).Columns.Count - 1

                            If Val(frmTaxDetails.dsTax.Tables(0).Rows(i)(j).ToString) = 0 Then Continue For
                            If Not cParametersPcode = "" Then
                                cParametersPcode = cParametersPcode & "," & strParameter(j).Trim
                            Else
                                cParametersPcode = strParameter(j).Trim
                            End If
                            If Not cColumnsPcode = "" Then
                                ' Removing only the first "@" turns "[@col]" into "[col]".
                                cColumnsPcode = cColumnsPcode & "," & Replace(strParameter(j).Trim, "@", "", 1, 1)
                            Else
                                cColumnsPcode = Replace(strParameter(j).Trim, "@", "", 1, 1)
                            End If
                            commandtax.Parameters.Add(strParameter(j).Trim(), OleDb.OleDbType.Double).Value = frmTaxDetails.dsTax.Tables(0).Rows(i)(j)
                        Next

                        sqlin = "INSERT INTO " & rwTmpTblName & "(" & cColumnsPcode & " )values(" & cParametersPcode & ")"
                        commandtax.CommandText = sqlin
                        commandtax.Transaction = transtax

                        'Commit and update the Row Infos to the Master Table
                        Try
                            ' An error from ExecuteNonQuery is shown and the loop goes on, so the
                            ' other rows are still committed. Only exceptions elsewhere in the row
                            ' body roll back the transaction and return 0.
                            rowsAffected = rowsAffected + commandtax.ExecuteNonQuery()
                        Catch ex As Exception
                            MessageBox.Show("Error On Tax Saving Function:" & ex.Message)
                        End Try

                        commandtax.Dispose()

                    Catch ex As Exception
                        transtax.Rollback()
                        Return 0
                    End Try
                Next
                transtax.Commit()
            End Using
        End If
        Return rowsAffected
    End Function
    ''' <summary>
    ''' Maps an invoice-type code to its tax table name and returns Nothing for unknown codes. The
    ''' column lists are always built from Sale_TaxAc, whatever type is asked for.
    ''' </summary>
    Private Function getTableTaxDetails_AC(invType As String)
        If TaxAcClm = String.Empty And TaxAcParameter = String.Empty Then
            CreateCommandTaxAcjk("Sale_TaxAc")
        End If


        If invType = "SALE" Then
            Return "Sale_TaxAc"
        ElseIf invType = "TOUT" Then
            Return "Tout_TaxAc"
        ElseIf invType = "PACK" Then
            Return "Pack_TaxAc"
        ElseIf invType = "PUR" Then
            Return "Pur_TaxAc"
        ElseIf invType = "TIN" Then
            Return "Tin_TaxAc"
        ElseIf invType = "CHAL" Then
            Return "Chal_TaxAc"
        ElseIf invType = "ORDERIN" Then
            Return "Orderin_TaxAc"
        ElseIf invType = "COMPANYORDER" Then
            Return "Companyorder_TaxAc"
        ElseIf invType = "REPLACEIN" Then
            Return "Replacein_TaxAc"
        ElseIf invType = "REPLACEOUT" Then
            Return "Replaceout_TaxAc"
        ElseIf invType = "CREDIT" Then
            Return "Credit_TaxAc"
        ElseIf invType = "DEBIT" Then
            Return "Debit_TaxAc"
        ElseIf invType = "QUOTATION" Then
            Return "Quotation_TaxAc"
        ElseIf invType = "SALERET" Then
            Return "SaleReturn_TaxAc"
        ElseIf invType = "PURRET" Then
            Return "PurReturn_TaxAc"
        ElseIf invType = "TOUTRET" Then
            Return "ToutReturn_TaxAc"
        ElseIf invType = "TINRET" Then
            Return "TinReturn_TaxAc"
        End If
    End Function
    ''' <summary>
    ''' Reads the table's columns through a separate connection that uses the shared connection
    ''' string. If that fails, it returns and leaves the existing lists and template unchanged.
    ''' </summary>
    Public Sub CreateCommandTaxAcjk(ByVal TableName As String)
        Dim Columns As String = String.Empty
        Dim Parameters As String = String.Empty
        dt_Count = 0
        Dim TaxDetails_Dt As DataTable = Nothing
        Try
            Dim oConnection As OleDb.OleDbConnection = New OleDb.OleDbConnection()
            oConnection.ConnectionString = G_Con5_TaxDB.ConnectionString
            oConnection.Open()
            ' In the OleDb Columns schema, item 3 of each row is COLUMN_NAME. The restriction
            ' array filters on table name only.
            TaxDetails_Dt = oConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, TableName, Nothing})
            oConnection.Close()
        Catch e As Exception
            Return
        End Try

        Dim dv As DataView = TaxDetails_Dt.DefaultView
        ' Sorting by ORDINAL_POSITION keeps the lists and the template columns in table order,
        ' which the index pairing in the save routine depends on.
        dv.Sort = "ORDINAL_POSITION Asc"
        Try

            tblTaxDetails = New DataTable
            tblTaxDetails.TableName = "tblTaxDetails"
            tblTaxDetails.Columns.Add("InvNo", GetType(String))
            tblTaxDetails.Columns.Add("pno1", GetType(Integer))
            tblTaxDetails.Columns.Add("BatchNo", GetType(String))
            tblTaxDetails.Columns.Add("ProdPos", GetType(Integer))
            For i As Integer = 0 To dv.Count - 1
                If Columns = String.Empty Then
                    Columns = "[" & (dv(i).Item(3)).ToString.Trim & "]"
                    Parameters = "[@" & (dv(i).Item(3)).ToString.Trim & "]"
                Else
                    Columns = Columns & ", [" & (dv(i).Item(3)).ToString.Trim & "]"
                    Parameters = Parameters & ", [@" & (dv(i).Item(3)).ToString.Trim & "]"
                End If
                ' The first four schema columns are skipped here because the key columns were
                ' already added by hand. They still go into Columns and Parameters, so the indices
                ' stay aligned.
                If i > 3 Then tblTaxDetails.Columns.Add((dv(i).Item(3)).ToString.Trim, GetType(Double))
            Next
            TaxAcClm = Columns
            TaxAcParameter = Parameters
        Catch ex As Exception
        End Try

    End Sub
    Public isIdlejk As Boolean = False

    ''' <summary>
    ''' Mirrors the Win32 LASTINPUTINFO struct. cbSize must hold the struct size before the call, or
    ''' the call fails.
    ''' </summary>
    Public Structure LASTINPUTINFO
        Public cbSize As Integer
        Public dwTime As Integer
    End Structure


    Public Declare Function GetLastInputInfo Lib "User32.dll" (ByRef plii As LASTINPUTINFO) As Boolean

    ''' <summary>
    ''' Returns whole seconds since the last keyboard or mouse input, computed as TickCount minus
    ''' dwTime. Storing x / 1000 in an Integer rounds to even, so 2500 ms gives 2 and 3500 ms gives
    ''' 4. When the call fails it returns 0.
    ''' </summary>
    Public Function fnIdleTime() As Integer
        On Error Resume Next
        Dim idleTime As Integer
        Dim lastInPut As New LASTINPUTINFO
        lastInPut.cbSize = Runtime.InteropServices.Marshal.SizeOf(lastInPut)
        Dim x As Integer

        If GetLastInputInfo(lastInPut) Then
            x = (Environment.TickCount - lastInPut.dwTime)
            idleTime = x / 1000
            lastInPut = Nothing
            Return idleTime
        Else
            lastInPut = Nothing
            Return idleTime
        End If

    End Function

    ''' <summary>
    ''' The returned Short has its high bit set while the key is down.
    ''' </summary>
    Public Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short

End Module
End Namespace

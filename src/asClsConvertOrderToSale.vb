' Assigns a warehouse (godown) to a converted sale line and logs the conversion. The godown
' assignment writes the godown name onto the matching saledetail row and then deducts that
' quantity from the stockgodown row for the same product, batch and godown. The log routine reads
' the invoice's saved sale lines back from the database and passes them, with the totals, to the
' shared user-log writer.
Namespace pmsCommonNet4
Partial Public Class asClsConvertOrderToSale
    Public IsConvert As Boolean = False

    Private Sub asApplyGodownForConvertedSale(asCon As OleDb.OleDbConnection, asOrderDetail As DataRow, asInvNo As String, asProductCode As Long, asBatchNo As String, asQuantity As Double, asProductPos As Integer)
        ' Any runtime error makes execution continue at the next statement, so failed lookups or
        ' updates do not stop the conversion.
        On Error Resume Next
        If asOrderDetail Is Nothing OrElse Not asOrderDetail.Table.Columns.Contains("GodownName") Then
            Exit Sub
        End If
        Dim asGodown As String = Convert.ToString(asOrderDetail("GodownName")).Trim
        Dim asGodownForQuery As String
        Dim asBatchNoForQuery As String
        Dim asInvNoForQuery As String
        Dim asQr As String
        ' When the order line has no godown, the stockgodown lookup decides which godown is used.
        If asGodown = "" Then
            'If godown not applied to order item then take the single godown holding enough stock of that product
            Dim asProductBatch As String
            Dim asDtGD As DataTable

            asProductBatch = asBatchNo.Replace("'", "''")
            asDtGD = asFillDataTable("select godownname from stockgodown where pno1=" & asProductCode & " and batchno='" & asProductBatch & "' and quantity>=" & asQuantity, asCon)
            ' Only one matching godown is accepted; for 5 units with godowns holding 8 and 6, two
            ' rows return and nothing is assigned.
            If asDtGD Is Nothing OrElse asDtGD.Rows.Count <> 1 Then Exit Sub
            asGodown = Convert.ToString(asDtGD.Rows(0)("godownname")).Trim
            If asGodown = "" Then Exit Sub
        End If

        ' Quotes are doubled so values fit inside SQL literals, e.g. batch A'1 becomes A''1.
        asGodownForQuery = asGodown.Replace("'", "''")
        asBatchNoForQuery = asBatchNo.Replace("'", "''")
        asInvNoForQuery = asInvNo.Replace("'", "''")
        asQr = "update saledetail set godownname='" & asGodownForQuery & "' where invno='" & asInvNoForQuery & "' and pno1=" & asProductCode & " and batchno='" & asBatchNoForQuery & "' and productpos=" & asProductPos
        ' Clearing first makes the check below reflect only the saledetail update.
        Err.Clear()
        asRunInsertUpdateQuery(asQr, asCon)
        ' Stock stays untouched when the sale line could not be written.
        If Err.Number <> 0 Then Exit Sub

        asQr = "update stockgodown set quantity=quantity" & "-" & asQuantity & " where pno1=" & asProductCode & " and batchno='" & asBatchNoForQuery & "' and godownname='" & asGodownForQuery & "'"
        asRunInsertUpdateQuery(asQr, asCon)
    End Sub

    Private Sub WriteOrderToSaleUserLog(invNo As String, asCon As OleDb.OleDbConnection, gross As Double, prodWiseTax As Double, prodWiseDiscount As Double)
        Dim listOfDataLog As List(Of UserLogModel) = New List(Of UserLogModel)()

        ' Ordering by productpos keeps log entries in invoice line order.
        Dim dtDetail As DataTable = asFillDataTable("select pno1,batchno,rate,discount,productpos from saledetail where invno='" & invNo.Replace("'", "''") & "' order by productpos", asCon)
        For Each dtRow As DataRow In dtDetail.Rows
            ' Val turns non-numeric text into 0, so a bad value is logged as zero rather than
            ' failing.
            listOfDataLog.Add(New UserLogModel(CLng(Val(dtRow("pno1").ToString)), dtRow("batchno").ToString, Val(dtRow("rate").ToString), Val(dtRow("discount").ToString), "N", CInt(Val(dtRow("productpos").ToString))))
        Next

        Common.WriteUserlog_Thread("Convert Sale Order To Sale Invoice", invNo, "SALE", gross, prodWiseTax, prodWiseDiscount, 0, "", listOfDataLog, 1, 1101, asCon.ConnectionString)
    End Sub

End Class
End Namespace

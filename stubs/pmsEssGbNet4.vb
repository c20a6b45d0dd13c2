' Stand-in for the maker's invoice-number library pmsEssGbNet4 (not to be had here): Main hands
' out, accepts and rejects sale invoice numbers through this library's own number pool,
' pmsCommonNet4.pmsEssGbNetAll, on the sale table and its pool (saleinvnolist) in the pmswt*
' database that pmsEssGbNetAll.Main derives from the main connection string.
Namespace pmsEssGbNet4

    Public Class Main
        Private ReadOnly pool As New pmsCommonNet4.pmsEssGbNetAll()
        Private windowId As String = ""

        ''' <summary>A free number of the series for the date, reserved for the window: the series followed by the number.</summary>
        Public Function pmsGenerateInvoiceNoString(ByVal conStr As String, ByVal conStr2 As String, ByVal seriesName As String, ByVal invDate As Object, ByVal windowId As String) As String
            Me.windowId = windowId
            pool.Main(conStr, conStr2, pmsCommonNet4.PmsLoanV4Global.LoginOperator, Today, Now, False, 0)
            Dim box As New System.Windows.Forms.TextBox()
            pool.JK_NewMultiSeriesNo_All(box, seriesName, Format(CDate(invDate), "dd/MM/yyyy"), "", "Sale", "invno", "invdate", True, 0, windowId, 1)
            Return box.Text
        End Function

        Public Sub JK_AcceptSale(ByVal invNo As String)
            pool.JK_AcceptAll(invNo, "Sale", windowId)
        End Sub

        Public Sub JK_RejectSale(ByVal invNo As String)
            pool.JK_RejectAll(invNo, "Sale", windowId)
        End Sub
    End Class

End Namespace

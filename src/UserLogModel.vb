Namespace pmsCommonNet4
    ''' <summary>
    ''' One product line of a user-log entry, written by Common.WriteUserlog to UserLogProduct.
    ''' Action is "N" new, "M" modified or "D" deleted.
    ''' </summary>
    Public Class UserLogModel
        Public Property ProductCode As Long
        Public Property BatchNo As String
        Public Property Rates As Double
        Public Property Discount As Double
        Public Property Action As String
        Public Property ProductPos As Integer

        Public Sub New(ByVal ProductCode As Long, ByVal BatchNo As String, ByVal Rates As Double, ByVal Discount As Double, ByVal Action As String, ByVal ProductPos As Integer)
            Me.ProductCode = ProductCode
            Me.BatchNo = BatchNo
            Me.Rates = Rates
            Me.Discount = Discount
            Me.Action = Action
            Me.ProductPos = ProductPos
        End Sub
    End Class
End Namespace

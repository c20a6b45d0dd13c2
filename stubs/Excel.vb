' Stand-in for Microsoft.Office.Interop.Excel (Excel automation, not to be had here): a plain
' in-memory workbook with the members pmsCalvotix's export calls. Nothing is shown or saved.
Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks()
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Return New Workbook()
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly sheets As New List(Of Worksheet) From {New Worksheet()}

        ''' <summary>Sheets count from 1.</summary>
        Public ReadOnly Property Worksheets(ByVal index As Integer) As Worksheet
            Get
                Return sheets(index - 1)
            End Get
        End Property

        ''' <summary>
        ''' Closes nothing here, while Excel closes the workbook.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class Worksheet
        Friend ReadOnly Values As New Dictionary(Of String, Object)

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1)
            End Get
        End Property

        Public Function Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            ' Both arguments are ignored here: each call gives a range anchored at cell 1,1, while
            ' Excel returns the range they address.
            Return New Range(Me, 1, 1)
        End Function
    End Class

    Public Class Range
        Private ReadOnly sheet As Worksheet
        Private ReadOnly row, col As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal col As Integer)
            Me.sheet = sheet
            Me.row = row
            Me.col = col
        End Sub

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As Range
            Get
                Return New Range(sheet, Me.row + row - 1, Me.col + col - 1)
            End Get
        End Property

        Public Property Value As Object
            Get
                Dim v As Object = Nothing
                sheet.Values.TryGetValue(row & "," & col, v)
                Return v
            End Get
            Set(ByVal v As Object)
                sheet.Values(row & "," & col) = v
            End Set
        End Property

        Public Sub [Select]()
        End Sub

        Public Sub AutoFit()
        End Sub
    End Class

End Namespace

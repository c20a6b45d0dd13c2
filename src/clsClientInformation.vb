' Draws two charts in the background: the current financial year's sales by month, and its
' purchases by month. Each public method stores a chart object and a connection string, then
' starts its own BackgroundWorker. That worker's DoWork reads a 'cpanelchart' row from parameter2
' to decide visibility and width, then queries the monthly totals. Its RunWorkerCompleted handler,
' which runs after DoWork, hides the chart or fills it from the returned table. Both paths share
' the ChartWidth field, and every handler appends its exceptions to dll4Err.txt with its own
' numeric prefix.
Imports System.ComponentModel
Imports pmsEssGbNet4.clsPMSDBUtils

Namespace pmsCommonNet4
Public Class clsClientInformation
    ''' <summary>
    ''' Sales worker; its DoWork and RunWorkerCompleted handlers are bound through WithEvents and
    ''' Handles.
    ''' </summary>
    Private WithEvents bg As BackgroundWorker
    ''' <summary>
    ''' Declared without a type, so it holds any chart object, and its members (Visible, WIDTH,
    ''' RowCount, Plot...) are resolved late, at run time.
    ''' </summary>
    Private asChart1
    Private asConnectionString As String
    ''' <summary>
    ''' Defaults to 5200 until a parameter2 row supplies FiledValue2. Both workers write this one
    ''' field and both completion handlers read it.
    ''' </summary>
    Dim ChartWidth As Long = 5200
    ''' <summary>
    ''' Purchase worker, wired the same way as bg but with its own chart and connection string
    ''' fields.
    ''' </summary>
    Private WithEvents bg2 As BackgroundWorker
    Private asChart2
    Private asConnectionString2 As String
    Public Sub New()
        ' Any failure while creating the workers is ignored, leaving a field Nothing; a later
        ' RunWorkerAsync call on it then fails into that method's catch.
        On Error Resume Next
        bg = New BackgroundWorker
        bg.WorkerSupportsCancellation = True

        bg2 = New BackgroundWorker
        bg2.WorkerSupportsCancellation = True
    End Sub
    ''' <summary>
    ''' Runs on a worker thread and hands one of two things to bg_RunWorkerCompleted through
    ''' e.Result: the string "0" to hide the chart, or a DataTable of monthly sale totals.
    ''' </summary>
    Private Sub bg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bg.DoWork
        Dim cnLocal As New OleDb.OleDbConnection
        Try
            If bg.CancellationPending Then
                e.Cancel = True
                If bg.WorkerSupportsCancellation Then
                    bg.CancelAsync()
                End If
            Else
                Dim asSQL As String = ""
                cnLocal.ConnectionString = asConnectionString
                ' The connection is only closed on the success paths; the catch block disposes it
                ' instead.
                cnLocal.Open()
                Dim dtPMSParameter2 As New DataTable
                Dim daLocal As New OleDb.OleDbDataAdapter
                dtPMSParameter2.TableName = "tbl1"
                ' The comparison is case-insensitive on the column side, so 'CPanelChart' or
                ' 'CPANELCHART' stored in fieldname1 both match. Only the first matching row is
                ' used below.
                asSQL = "select * from parameter2 where ucase(fieldname1)='" & UCase("cpanelchart") & "'"
                daLocal = New OleDb.OleDbDataAdapter
                daLocal = New OleDb.OleDbDataAdapter(asSQL, cnLocal)
                daLocal.Fill(dtPMSParameter2)
                Dim asVisible As Integer = 0
                If dtPMSParameter2.Rows.Count = 0 Then
                    cnLocal.Close()
                    e.Result = "0"
                    Exit Sub
                Else
                    ' A null FieldValue1 counts as 0, i.e. hidden. Any other value is converted to
                    ' Integer on assignment, so non-numeric text raises an exception and lands in
                    ' the catch.
                    asVisible = IIf(IsDBNull(dtPMSParameter2.Rows(0)!FieldValue1), 0, dtPMSParameter2.Rows(0)!FieldValue1)
                    If IsDBNull(dtPMSParameter2.Rows(0)!FiledValue2) = False Then
                        ' Val reads the leading number from the stored value, so '6000px' gives
                        ' 6000 and text with no leading digits gives 0.
                        ChartWidth = Val(dtPMSParameter2.Rows(0)!FiledValue2)
                    End If
                    If asVisible = 0 Then
                        cnLocal.Close()
                        e.Result = "0"
                        Exit Sub
                    End If
                    dtPMSParameter2.Clear()
                End If
                dtPMSParameter2 = New DataTable
                ' Groups sales by month within the COMPANY table's YEARFROM–YEARTO range and
                ' orders them by two-digit year, then month. The label drops any leading zero
                ' because val() turns '03' into 3, so a March invoice gives '3-' followed by the
                ' two-digit year. Ordering by yy, then MM keeps a financial year that spans a year
                ' end in calendar order.
                asSQL = "select ltrim(rtrim(str(val(format(invdate,'MM'))))) +'-'& format(invdate,'yy') as mnth, sum(gross) as tot,val(format(invdate,'MM')) as m, val(format(invdate,'yy')) as y from sale " & _
               " where invdate >= (SELECT YEARFROM FROM COMPANY) AND INVDATE<=(SELECT YEARTO FROM COMPANY) " & _
               " group by  ltrim(rtrim(str(val(format(invdate,'MM'))))) +'-'& format(invdate,'yy'),val(format(invdate,'MM')) , val(format(invdate,'yy')) " & _
               " order by val(format(invdate,'yy')) ,val(format(invdate,'MM'))  "
                daLocal = New OleDb.OleDbDataAdapter
                daLocal = New OleDb.OleDbDataAdapter(asSQL, cnLocal)
                daLocal.Fill(dtPMSParameter2)
                cnLocal.Close()
                ' The table is handed over unclosed and unowned; the completion handler reads its
                ' mnth and tot columns.
                e.Result = dtPMSParameter2
            End If
        Catch ex As Exception
            ' Errors are appended, with a timestamp and the prefix "01.", to a text file in the
            ' application's startup folder. e.Result then stays unset.
            Dim asFileName As String = Application.StartupPath & "\dll4Err.txt"
            Dim s As New System.IO.StreamWriter(asFileName, True)
            s.Write(Format(Now, "dd/MM/yyyy hh:mm:ss tt") & ":  " & "01. " & ex.Message)
            s.WriteLine()
            s.Close()
            cnLocal.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Parameters are untyped Objects. The connection string is stored as given, and the chart is
    ''' kept for the completion handler.
    ''' </summary>
    Public Sub asShowFinYearSaleGraph(ByVal ConnectionString, ByVal ChartObj)

        Try
            asChart1 = ChartObj
            asConnectionString = ConnectionString
            ' BackgroundWorker throws if it is already running, so a second call before the first
            ' finishes is logged with prefix "02." and starts no new query.
            bg.RunWorkerAsync()
        Catch ex As Exception
            Dim asFileName As String = Application.StartupPath & "\dll4Err.txt"
            Dim s As New System.IO.StreamWriter(asFileName, True)
            s.Write(Format(Now, "dd/MM/yyyy hh:mm:ss tt") & ":  " & "02. " & ex.Message)
            s.WriteLine()
            s.Close()
        End Try
    End Sub
    Private Sub bg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bg.RunWorkerCompleted
        Try
            If bg.IsBusy = False Then
                Dim asState As Integer = 0
                ' Any non-table result is read with Val; the "0" sent by DoWork gives 0, which
                ' hides the chart.
                If TypeOf e.Result Is DataTable = False Then
                    asState = Val(e.Result)
                Else
                    asState = 1
                End If

                If asState = 0 Then
                    asChart1.Visible = False
                Else
                    Dim dtLocal As New DataTable
                    dtLocal = CType(e.Result, DataTable)
                    Dim RCNT As Integer
                    With asChart1
                        .Visible = True
                        ' Applies the width from the most recent DoWork of either worker, since
                        ' ChartWidth is shared.
                        .WIDTH = ChartWidth
                        .ToolTipText = "Current Financial Year Sale Chart."
                        ' One chart row per month returned and a single data column, so an empty
                        ' query result shows a visible chart with no rows.
                        .RowCount = dtLocal.Rows.Count
                        .ColumnCount = 1
                        For RCNT = 0 To dtLocal.Rows.Count - 1
                            .Column = 1
                            ' Chart rows are 1-based while DataTable rows are 0-based, hence RCNT
                            ' + 1. For example, the first month in the table goes to chart row 1.
                            .Row = RCNT + 1
                            .RowLabel = dtLocal.Rows(RCNT)!mnth
                            .Data = dtLocal.Rows(RCNT)!tot
                        Next
                        ' After the fill loop, .Column is 1, so this runs once and sets the label
                        ' settings for series 1 through the DataPoints(-1) index.
                        For RCNT = 1 To .Column
                            .Plot.SeriesCollection(RCNT).DataPoints(-1).DataPointLabel.LocationType = 1
                            .Plot.SeriesCollection(RCNT).DataPoints(-1).DataPointLabel.TextLayout.Orientation = 2
                        Next
                    End With
                End If
            End If
        Catch ex As Exception
            Dim asFileName As String = Application.StartupPath & "\dll4Err.txt"
            Dim s As New System.IO.StreamWriter(asFileName, True)
            s.Write(Format(Now, "dd/MM/yyyy hh:mm:ss tt") & ":  " & "03." & ex.Message)
            s.WriteLine()
            s.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as bg_DoWork, but it totals the purchase table by its sdate column and uses
    ''' asConnectionString2. Errors carry prefix "04.".
    ''' </summary>
    Private Sub bg2_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bg2.DoWork
        Dim cnLocal As New OleDb.OleDbConnection
        Try
            If bg2.CancellationPending Then
                e.Cancel = True
                If bg2.WorkerSupportsCancellation Then
                    bg2.CancelAsync()
                End If
            Else
                Dim asSQL As String = ""
                cnLocal.ConnectionString = asConnectionString2
                cnLocal.Open()
                Dim dtPMSParameter2 As New DataTable
                Dim daLocal As New OleDb.OleDbDataAdapter
                dtPMSParameter2.TableName = "tbl1"
                asSQL = "select * from parameter2 where ucase(fieldname1)='" & UCase("cpanelchart") & "'"
                daLocal = New OleDb.OleDbDataAdapter
                daLocal = New OleDb.OleDbDataAdapter(asSQL, cnLocal)
                daLocal.Fill(dtPMSParameter2)
                Dim asVisible As Integer = 0
                If dtPMSParameter2.Rows.Count = 0 Then
                    cnLocal.Close()
                    e.Result = "0"
                    Exit Sub
                Else
                    asVisible = IIf(IsDBNull(dtPMSParameter2.Rows(0)!FieldValue1), 0, dtPMSParameter2.Rows(0)!FieldValue1)
                    If IsDBNull(dtPMSParameter2.Rows(0)!FiledValue2) = False Then
                        ' Also writes the shared ChartWidth, so whichever DoWork reads parameter2
                        ' last sets the width both completion handlers apply.
                        ChartWidth = Val(dtPMSParameter2.Rows(0)!FiledValue2)
                    End If
                    If asVisible = 0 Then
                        cnLocal.Close()
                        e.Result = "0"
                        Exit Sub
                    End If
                    dtPMSParameter2.Clear()
                End If
                dtPMSParameter2 = New DataTable
                ' Same month grouping and label format as the sales query, over purchase.sdate and
                ' bounded by the same COMPANY year range.
                asSQL = "select ltrim(rtrim(str(val(format(sdate,'MM'))))) +'-'& format(sdate,'yy') as mnth, " & _
        " sum(gross) as tot,val(format(sdate,'MM')) as m, val(format(sdate,'yy')) as y from purchase " & _
        " where sdate >= (SELECT YEARFROM FROM COMPANY) AND sDATE<=(SELECT YEARTO FROM COMPANY) " & _
        " group by  ltrim(rtrim(str(val(format(sdate,'MM'))))) +'-'& format(sdate,'yy') , val(format(sdate,'MM')) , val(format(sdate,'yy')) " & _
        " order by val(format(sdate,'yy')) ,val(format(sdate,'MM'))"
                daLocal = New OleDb.OleDbDataAdapter
                daLocal = New OleDb.OleDbDataAdapter(asSQL, cnLocal)
                daLocal.Fill(dtPMSParameter2)
                cnLocal.Close()
                e.Result = dtPMSParameter2
            End If
        Catch ex As Exception
            Dim asFileName As String = Application.StartupPath & "\dll4Err.txt"
            Dim s As New System.IO.StreamWriter(asFileName, True)
            s.Write(Format(Now, "dd/MM/yyyy hh:mm:ss tt") & ":  " & "04." & ex.Message)
            s.WriteLine()
            s.Close()
            cnLocal.Dispose()
        End Try
    End Sub
    Public Sub asShowFinYearPurchaseGraph(ByVal ConnectionString, ByVal ChartObj)
        Try
            asChart2 = ChartObj
            ' Unlike the sales method, it calls ToString on the argument, so a Nothing connection
            ' string throws here and is logged with prefix "05." before the worker starts.
            asConnectionString2 = ConnectionString.ToString

            bg2.RunWorkerAsync()
        Catch ex As Exception
            Dim asFileName As String = Application.StartupPath & "\dll4Err.txt"
            Dim s As New System.IO.StreamWriter(asFileName, True)
            s.Write(Format(Now, "dd/MM/yyyy hh:mm:ss tt") & ":  " & "05." & ex.Message)
            s.WriteLine()
            s.Close()
        End Try
    End Sub
    Private Sub bg2_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bg2.RunWorkerCompleted
        Try
            ' Outcome rules match bg_RunWorkerCompleted: a non-table result that Val reads as 0
            ' hides asChart2; a DataTable shows and fills it.
            If bg2.IsBusy = False Then
                Dim asState As Integer = 0
                If TypeOf e.Result Is DataTable = False Then
                    asState = Val(e.Result)
                Else
                    asState = 1
                End If
                If asState = 0 Then
                    asChart2.Visible = False
                Else
                    Dim dtLocal As New DataTable
                    dtLocal = CType(e.Result, DataTable)
                    Dim RCNT As Integer
                    With asChart2
                        .Visible = True
                        .WIDTH = ChartWidth
                        .ToolTipText = "Current Financial Year Purchase Chart."
                        .RowCount = dtLocal.Rows.Count
                        .ColumnCount = 1
                        For RCNT = 0 To dtLocal.Rows.Count - 1
                            .Column = 1
                            .Row = RCNT + 1
                            .RowLabel = dtLocal.Rows(RCNT)!mnth
                            .Data = dtLocal.Rows(RCNT)!tot
                        Next
                        ' As in the sales handler, .Column equals 1 here, so only series 1 gets
                        ' these label settings.
                        For RCNT = 1 To .Column
                            .Plot.SeriesCollection(RCNT).DataPoints(-1).DataPointLabel.LocationType = 1
                            .Plot.SeriesCollection(RCNT).DataPoints(-1).DataPointLabel.TextLayout.Orientation = 2
                        Next
                    End With
                End If
            End If
        Catch ex As Exception
            Dim asFileName As String = Application.StartupPath & "\dll4Err.txt"
            Dim s As New System.IO.StreamWriter(asFileName, True)
            s.Write(Format(Now, "dd/MM/yyyy hh:mm:ss tt") & ":  " & "06." & ex.Message)
            s.WriteLine()
            s.Close()
        End Try
    End Sub
End Class
End Namespace

''' <summary>
''' Answers the modal message boxes and dialogs that a job opens: a WinForms timer on the test's
''' thread finds the open modal window and closes it with the answer given.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Private ReadOnly timer As New Timer() With {.Interval = 150}
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ByVal answer As DialogResult)
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If f.Modal Then
                                           Seen.Add(f.Text & ": " & String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                                           f.DialogResult = answer
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class

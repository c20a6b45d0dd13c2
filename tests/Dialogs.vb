''' <summary>
''' Answers the modal windows that a job opens (message boxes, the date dialog, the pickers): a
''' WinForms timer on the test's thread hands each newly shown modal form to the test's handler,
''' or, without one, closes it with the answer given. Seen lists the modal forms' titles and texts.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Private ReadOnly timer As New Timer() With {.Interval = 100}
    Private ReadOnly handled As New HashSet(Of Form)
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ByVal answer As DialogResult, Optional ByVal handler As Func(Of Form, Boolean) = Nothing)
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If Not f.Modal OrElse Not f.Visible OrElse handled.Contains(f) Then Continue For
                                       handled.Add(f)
                                       ' Mono's message box draws its text itself; it is in a field.
                                       Dim boxText = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       Seen.Add(f.Text & ": " & If(boxText Is Nothing, String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)), CStr(boxText.GetValue(f))))
                                       If handler Is Nothing OrElse Not handler(f) Then f.DialogResult = answer
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class

Namespace pmsCommonNet4
Public Class clsPmsErrorLog
    ''' <summary>
    ''' Writes one line to OPERATION\errorlog\&lt;fileName&gt;.txt under the startup folder,
    ''' appending or overwriting per isAppend: the last eight characters of the trace text, error
    ''' number, description and every frame's method name. Failures while logging are swallowed.
    ''' </summary>
    Public Function pmsRuntimeExceptionTracker(ByRef err As ErrObject, fileName As String, isAppend As Boolean) As Integer

        Try
            Dim aa As New StackTrace(err.GetException, True)
            Dim LN As String = Right(aa.ToString, 8)

            Dim sbStack As String = ""
            Dim stackFrames As StackFrame() = aa.GetFrames()
            For Each stack As StackFrame In stackFrames
                sbStack &= stack.GetMethod().Name & vbCrLf
            Next
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\OPERATION\errorlog\" & fileName & ".txt",
                                       "LN: -" & LN & "" & err.Number.ToString & " -Run Time Ex:(" & err.Description & ")" & " Fun:" & sbStack & vbCrLf,
                                       isAppend)


        Catch ex As Exception

        End Try
    End Function
End Class
End Namespace

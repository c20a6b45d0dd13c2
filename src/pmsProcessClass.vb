' Reports whether any process on the local machine currently has the given ID by scanning the full
' process list.
Namespace pmsCommonNet4

    Public Class pmsProcessClass

        Public Function CheckIfProcessIsRunning(ByVal ProcessId As Integer) As Boolean
            Dim thisProcess As New Process()
            Dim rCheck As Boolean = False
            ' Stops at the first matching ID and returns False if no listed process has it.
            For Each thisProcess In Process.GetProcesses
                If thisProcess.Id = ProcessId Then
                    rCheck = True
                    Exit For
                End If
            Next
            Return rCheck

        End Function
    End Class
End Namespace

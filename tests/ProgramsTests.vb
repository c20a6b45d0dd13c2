Imports System.IO
Imports pmsCommonNet4

Public Class ProgramsTests
    ' The line a stand-in program wrote to its log, once it is there (20 s at most).
    Public Shared Function WaitForLog(ByVal log As String) As String
        Dim deadline As Date = Now.AddSeconds(20)
        Dim text As String = ""
        While text = "" AndAlso Now < deadline
            Threading.Thread.Sleep(100)
            If File.Exists(log) Then text = File.ReadAllText(log)
        End While
        Return text
    End Function

    ' A4: printing starts the print program with the form, the record and the connection string.
    <Fact>
    Public Sub PrintStartsThePrintProgram()
        Dim log As String = Path.Combine(Application.StartupPath, "PmsPrtwnNet4v2.log")
        File.Delete(log)
        Common.WindowsPrintingCustomDLL("LOANCLOSER", "5", "", 0, 0, 0, "", "", "Data Source=x.accdb")
        Dim line As String = WaitForLog(log)
        Assert.StartsWith("FORM_PREVIEW@LOANCLOSER@|PMS||PMS|5|PMS|0|PMS|0|PMS|0|PMS||PMS||PMS|PMS1|PMS|Entry|PMS|Data Source=x.accdb", line)
    End Sub

    ' X7: the GST helper is started with the connection, registration and operator; without the
    ' program the call says so and returns -1.
    <Fact>
    Public Sub GstServicesStartTheGstProgram()
        Dim exe As String = Path.Combine(Application.StartupPath, "pmsGSTNet4.exe")
        Dim log As String = Path.Combine(Application.StartupPath, "pmsGSTNet4.log")
        File.Delete(log)
        Assert.Equal(1, CInt(New xmlUtility().pmsCallGSTServices("Data Source=x.accdb", "REG1", "Entry")))
        Assert.Equal(">>Data Source=x.accdb|PMS|REG1|PMS|Entry", WaitForLog(log).Trim())
        File.Move(exe, exe & ".away")
        Try
            Using d As New Dialogs(DialogResult.OK)
                Assert.Equal(-1, CInt(New xmlUtility().pmsCallGSTServices("Data Source=x.accdb", "REG1", "Entry")))
                Assert.Contains(d.Seen, Function(x) x.StartsWith("PMS:"))
            End Using
        Finally
            File.Move(exe & ".away", exe)
        End Try
    End Sub
End Class

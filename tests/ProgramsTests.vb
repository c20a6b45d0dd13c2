Imports System.IO
Imports pmsCommonNet4

Public Class ProgramsTests
    ' A4: printing starts the print program with the form, the record and the connection string.
    <Fact>
    Public Sub PrintStartsThePrintProgram()
        Dim log As String = Path.Combine(Application.StartupPath, "PmsPrtwnNet4v2.log")
        File.Delete(log)
        Common.WindowsPrintingCustomDLL("LOANCLOSER", "5", "", 0, 0, 0, "", "", "Data Source=x.accdb")
        Dim deadline As Date = Now.AddSeconds(20)
        While Not File.Exists(log) AndAlso Now < deadline
            Threading.Thread.Sleep(100)
        End While
        Dim line As String = File.ReadAllText(log)
        Assert.StartsWith("FORM_PREVIEW@LOANCLOSER@|PMS||PMS|5|PMS|0|PMS|0|PMS|0|PMS||PMS||PMS|PMS1|PMS|Entry|PMS|Data Source=x.accdb", line)
    End Sub
End Class

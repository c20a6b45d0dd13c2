Imports System.IO
Imports pmsCommonNet4

''' <summary>The stand-in web server on the port the tests' config names, with its own outbox and files folders.</summary>
Public Class ServiceServer
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "erpsrv" & Guid.NewGuid().ToString("N"))
    Private ReadOnly proc As Process

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Folder, "files"))
        proc = Process.Start(New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(Application.StartupPath, "pmsServices.exe"), "18765", Outbox, Path.Combine(Folder, "files")})) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        proc.StandardOutput.ReadLine()
    End Sub

    Public ReadOnly Property Outbox As String
        Get
            Return Path.Combine(Folder, "outbox")
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        proc.StandardInput.Close()
        proc.WaitForExit(5000)
        Directory.Delete(Folder, True)
    End Sub
End Class

Public Class ServicesTests
    ' M1: a mail with an attachment reaches the mail service (message and file in its outbox);
    ' without an address the service refuses it and the call returns False.
    <Fact>
    Public Sub SendEmailPostsMessageAndFile()
        Using srv As New ServiceServer()
            Dim attachment As String = Path.Combine(srv.Folder, "bill.pdf")
            File.WriteAllText(attachment, "PDF-BYTES")
            Assert.True(New EmailSender().SendEmailAsync("LIC1", "a@b.in", "Bill 12", "Please find the bill", attachment).Result)
            Assert.Equal("licno: LIC1|email: a@b.in|Subject: Bill 12|Content: Please find the bill|File: bill.pdf", String.Join("|", File.ReadAllLines(Path.Combine(srv.Outbox, "mail-1.txt"))))
            Assert.Equal("PDF-BYTES", File.ReadAllText(Path.Combine(srv.Outbox, "bill.pdf")))
            Assert.False(New EmailSender().SendEmailAsync("LIC1", "", "Bill 12", "x", "").Result)
        End Using
    End Sub

    ' X4 and X5: the SMS and the OTP request reach the SOAP service with their parameters.
    <Fact>
    Public Sub SmsAndOtpReachTheWebService()
        Using srv As New ServiceServer()
            Dim x As New xmlUtility()
            x.callSmsAndSend("9876543210", "Your EMI is due", "LIC1", "PMS", "E1", "T1")
            Assert.Equal("licenceNo: LIC1|mobileNo: 9876543210|smsText: Your EMI is due|senderName: ", String.Join("|", File.ReadAllLines(Path.Combine(srv.Outbox, "sms-1.txt"))))
            Assert.Equal("OK", x.asGetOTP("REG1", "123456", "LOGIN", "PC1", "Entry"))
            Assert.Contains("verificationCode: 123456", File.ReadAllLines(Path.Combine(srv.Outbox, "otp-2.txt")))
        End Using
    End Sub

    ' Z2: a database zip is fetched from the cloud file server; a missing one gives FAIL.
    <Fact>
    Public Sub DownloadFetchesZipFromCloud()
        Using srv As New ServiceServer()
            Dim dir As String = Path.Combine(srv.Folder, "files", "DB", "PMSCLOUD", "REG1")
            Directory.CreateDirectory(dir)
            File.WriteAllText(Path.Combine(dir, "pmsData.zip"), "ZIPDATA")
            Dim dest As String = Path.Combine(srv.Folder, "got")
            Directory.CreateDirectory(dest)
            Dim progress As New Label()
            Assert.Equal("OK", New clsPMSCloud().asDownLoadFiles("pmsData.zip", dest, "REG1", progress))
            Assert.Equal("ZIPDATA", File.ReadAllText(Path.Combine(dest, "pmsData.zip")))
            Assert.NotEqual("", progress.Text)
            Assert.Equal("FAIL", New clsPMSCloud().asDownLoadFiles("none.zip", dest, "REG1", progress))
        End Using
    End Sub
End Class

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
    ' without an address the service refuses it, and a missing attachment stops it before posting.
    <Fact>
    Public Sub SendEmailPostsMessageAndFile()
        Using srv As New ServiceServer()
            Dim attachment As String = Path.Combine(srv.Folder, "bill.pdf")
            File.WriteAllText(attachment, "PDF-BYTES")
            Assert.True(New EmailSender().SendEmailAsync("LIC1", "a@b.in", "Bill 12", "Please find the bill", attachment).Result)
            Assert.Equal("licno: LIC1|email: a@b.in|Subject: Bill 12|Content: Please find the bill|File: bill.pdf", String.Join("|", File.ReadAllLines(Path.Combine(srv.Outbox, "mail-1.txt"))))
            Assert.Equal("PDF-BYTES", File.ReadAllText(Path.Combine(srv.Outbox, "bill.pdf")))
            Assert.False(New EmailSender().SendEmailAsync("LIC1", "", "Bill 12", "x", "").Result)
            Assert.False(New EmailSender().SendEmailAsync("LIC1", "a@b.in", "Bill 13", "x", Path.Combine(srv.Folder, "none.pdf")).Result)
            Assert.False(File.Exists(Path.Combine(srv.Outbox, "mail-3.txt")))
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

    ' X5: a fresh OTP is six digits in the code's range, and its password is built from it.
    <Fact>
    Public Sub OtpCodeAndPassword()
        Dim code As Integer = CInt(New xmlUtility().asReturnOTP("LIC1"))
        Assert.InRange(code, 123456, 654320)
        Assert.Equal("LIC124669104", New xmlUtility().asDecryptOTP("LIC1", "123456"))
    End Sub

    ' M2: every queued file is read into one row per SMSMAIL node, typed by its file name (IEMAIL
    ' before MAIL); the optional mail children fill the mail columns.
    <Fact>
    Public Sub QueuedSmsAndMailAreRead()
        Dim dir As String = Path.Combine(Application.StartupPath, "OPERATION", "SMSMAIL")
        Directory.CreateDirectory(dir)
        Try
            File.WriteAllText(Path.Combine(dir, "SMS1.xml"), "<PMSSMS><SMSMAIL><M>9876543210</M><T>EMI due</T><D>15/12/2026</D></SMSMAIL>" &
                              "<SMSMAIL><M>a@b.in</M><T>x</T><D>15/12/2026</D><S>Bill</S><B>Body</B><F>Thanks</F><A>bill.pdf</A></SMSMAIL></PMSSMS>")
            File.WriteAllText(Path.Combine(dir, "IEMAIL1.xml"), "<PMSSMS><SMSMAIL><M>c@d.in</M><T>y</T><D>15/12/2026</D></SMSMAIL></PMSSMS>")
            Dim t As DataTable = New EmailSender().asReadXMLFileForSMS()
            Assert.Equal("IEMAIL|c@d.in", String.Join("|", t.Select("Type <> 'SMS'").Single().ItemArray.Take(2)))
            t.DefaultView.RowFilter = "Type = 'SMS'"
            t = t.DefaultView.ToTable()
            Assert.Equal(2, t.Rows.Count)
            Assert.Equal("SMS|9876543210|EMI due|", String.Join("|", t.Rows(0)("Type"), t.Rows(0)("MobileNo"), t.Rows(0)("SMSText"), t.Rows(0)("MailSubject")))
            Assert.Equal("SMS|a@b.in|Bill|bill.pdf", String.Join("|", t.Rows(1)("Type"), t.Rows(1)("MobileNo"), t.Rows(1)("MailSubject"), t.Rows(1)("AttAddress")))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' U1: the update-reminder values come from the registry, and the refresh age counts days.
    <Fact>
    Public Sub UpdateInfoFromRegistry()
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\DSTAT")
            k.SetValue("DSTAT", "1")
            k.SetValue("DSTATDT", Format(Today.AddDays(-10), "dd/MM/yyyy"))
        End Using
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\SHOWUPDATEALERT")
            k.SetValue("SHOWUPDATEALERT", "Y")
            k.SetValue("RMDCURDATE", "15/12/2026")
        End Using
        Dim info As New clsOnlineUpdateInfo()
        Assert.Equal("1," & Format(Today.AddDays(-10), "dd/MM/yyyy"), info.mpReturnDSTATValueFromRegistry())
        Assert.Equal("Y,15/12/2026", info.mpReturnShowUpdateAlertValueFromRegistry())
        Assert.Equal(10, info.asGetRefreshDays())
    End Sub
End Class

' Reads queued SMS and mail messages from XML files in the application's OPERATION\SMSMAIL folder
' and sends individual emails to a web service. The reader turns each SMSMAIL node into one row of
' an eight-column table and tags the row with a message type taken from its file name. The sender
' builds a multipart form, optionally with one attached file, and posts it through an HttpClient
' shared by all instances. Both methods log through the same xmlUtility instance.
Imports System.Data.OleDb
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms


Namespace pmsCommonNet4
Public Class EmailSender


    ''' <summary>
    ''' Used only for LogMessage calls, each passing the message, the method name and the class
    ''' name.
    ''' </summary>
    Dim obj As New pmsCommonNet4.xmlUtility

    Private taskList As List(Of Task)

    ''' <summary>
    ''' Shared, so every EmailSender reuses one client and its connections instead of opening new
    ''' ones per send.
    ''' </summary>
    Private Shared ReadOnly client As New HttpClient()

    Public Sub New()

        taskList = New List(Of Task)()

    End Sub

    Public Function asReadXMLFileForSMS() As DataTable
        ' GetFiles below throws if this folder does not exist, so the folder must be created
        ' before this method is called.
        Dim rfilefolder As New DirectoryInfo(Application.StartupPath & "\OPERATION\SMSMAIL")

        ' Column order matters because rows are filled by index 0 to 7 below.
        Dim tblUpload As New DataTable
        tblUpload.Columns.Add(New DataColumn("Type", GetType(String)))
        tblUpload.Columns.Add(New DataColumn("MobileNo", GetType(String)))
        tblUpload.Columns.Add(New DataColumn("SMSText", GetType(String)))
        tblUpload.Columns.Add(New DataColumn("DateTime", GetType(String)))
        tblUpload.Columns.Add(New DataColumn("MailSubject", GetType(String)))
        tblUpload.Columns.Add(New DataColumn("MailMatter", GetType(String)))
        tblUpload.Columns.Add(New DataColumn("MailFooter", GetType(String)))
        tblUpload.Columns.Add(New DataColumn("AttAddress", GetType(String)))
        Dim flist As FileInfo() = rfilefolder.GetFiles()

        For Each f In flist

            Dim strrxmlFilePath = f.FullName
            Dim rxml As New XmlDocument
            rxml.Load(strrxmlFilePath)
            Dim rroot As XmlElement = rxml.DocumentElement
            Dim mainXMLList As XmlNodeList = rroot.SelectNodes("/PMSSMS/SMSMAIL")
            Dim tType = ""
            ' Order matters: "IEMAIL" also contains "MAIL", so it must be tested first. A name
            ' matching none of these leaves the type empty.
            If f.Name.Contains("SMS") Then
                tType = "SMS"
            ElseIf f.Name.Contains("IEMAIL") Then
                tType = "IEMAIL"
            ElseIf f.Name.Contains("MAIL") Then
                tType = "MAIL"
            ElseIf f.Name.Contains("PROM") Then
                tType = "PROM"
            End If
            For Each rnode As XmlNode In mainXMLList
                If rnode.HasChildNodes Then

                    Dim newData As DataRow = tblUpload.NewRow()

                    ' Children are read by position, not by tag name. A node with fewer than three
                    ' children throws here, and that exception is not caught.
                    Dim strMobileNo = rnode.ChildNodes(0).InnerText
                    Dim strSMSText = rnode.ChildNodes(1).InnerText
                    Dim strDateTime = rnode.ChildNodes(2).InnerText

                    Dim strMailSubject = ""
                    Dim strMailMatter = ""
                    Dim strMailFooter = ""
                    Dim strAttAddress = ""
                    Dim msgCount = ""

                    ' The mail fields are optional. The first missing child throws, and the
                    ' remaining fields stay empty. For example, five children set the subject and
                    ' matter, but not the footer or attachment.
                    Try
                        strMailSubject = rnode.ChildNodes(3).InnerText
                        strMailMatter = rnode.ChildNodes(4).InnerText
                        strMailFooter = rnode.ChildNodes(5).InnerText
                        strAttAddress = rnode.ChildNodes(6).InnerText
                    Catch ex As Exception

                    End Try
                    newData(0) = tType
                    newData(1) = strMobileNo
                    newData(2) = strSMSText
                    newData(3) = strDateTime
                    newData(4) = strMailSubject
                    newData(5) = strMailMatter
                    newData(6) = strMailFooter
                    newData(7) = strAttAddress
                    tblUpload.Rows.Add(newData)
                End If
                ' Clears only the loaded copy. The file on disk is not saved here.
                rnode.RemoveAll()
            Next

        Next


        Return tblUpload
    End Function

    ''' <summary>
    ''' Returns True only for a success status code. Missing files, read errors, failed responses
    ''' and exceptions all log and return False. filePaths holds a single path.
    ''' </summary>
    Public Async Function SendEmailAsync(licno As String, email As String, subject As String, content As String, filePaths As String) As Task(Of Boolean)
        Try
            Using formContent As New MultipartFormDataContent()


                ' These part names, with their exact casing, are what the mail service receives.
                formContent.Add(New StringContent(licno), "licno")
                formContent.Add(New StringContent(email), "email")
                formContent.Add(New StringContent(subject), "Subject")
                formContent.Add(New StringContent(content), "Content")

                ' An empty path sends without an attachment. A path that does not exist stops the
                ' send before any request is made.
                If Not String.IsNullOrEmpty(filePaths) Then
                    If IO.File.Exists(filePaths) Then
                        Try
                            ' The stream becomes a part of formContent and is released when the
                            ' Using block disposes the form.
                            Dim fileStream = IO.File.OpenRead(filePaths)
                            Dim streamContent = New StreamContent(fileStream)
                            streamContent.Headers.ContentDisposition = New ContentDispositionHeaderValue("form-data") With {
                        .Name = "File",
                        .FileName = IO.Path.GetFileName(filePaths)
                    }
                            streamContent.Headers.ContentType = New MediaTypeHeaderValue("application/octet-stream")
                            formContent.Add(streamContent)
                        Catch ex As Exception
                            obj.LogMessage($"Error while reading file: {ex.Message}", "SendEmailAsync", "EmailSender")
                            Return False
                        End Try
                    Else
                        obj.LogMessage("Error: File not found", "SendEmailAsync", "EmailSender")
                        Return False
                    End If
                End If

                obj.LogMessage("SEND MAIL START", "SendEmailAsync", "EmailSender")
                ' The target URL comes from application settings.
                Dim response = Await client.PostAsync(My.Settings.MailServiceUrl, formContent)
                obj.LogMessage("SEND MAIL END", "SendEmailAsync", "EmailSender")

                If response.IsSuccessStatusCode Then
                    obj.LogMessage("TRUE RETURN", "SendEmailAsync", "EmailSender")
                    Return True
                Else
                    obj.LogMessage("FALSE RETURN", "SendEmailAsync", "EmailSender")
                    ' A failed response's body goes to the console, not to the log.
                    Dim responseContent = Await response.Content.ReadAsStringAsync()
                    Console.WriteLine($"Error: {responseContent}")
                    Return False
                End If
            End Using
        Catch ex As Exception
            ' This also catches network failures and timeouts from PostAsync.
            obj.LogMessage($"Exception: {ex.Message}", "SendEmailAsync", "EmailSender")
            Return False
        End Try
    End Function
End Class

End Namespace

' Collects helper routines for the host application. Launchers open loan, EMI, order and grid
' forms and hand each one a connection string plus a second string returned by
' pmsEssGbNetAll.Main. Two small text files under OPERATION\RECENTUSEDOBJECTS hold a recently used
' menu list and its settings. OTP and SMS calls go through a web service proxy. Reports compare
' sale or purchase quantities with pack or challan quantities read over OLE DB.
' asWriteMostRecentFiles creates the RECENTUSEDOBJECTS folder, and the settings file in that same
' folder can only be written once the folder exists.
Imports System
Imports System.Data.OleDb
Imports System.Text
Imports ADODB
Imports System.Threading
Imports System.IO
Imports System.Data
Imports System.Xml
Imports System.Windows.Forms

Namespace pmsCommonNet4
''' <summary>
''' Each method builds its own forms, connections and readers from its arguments; the ADODB-based
''' loan launchers also store their connection in G_con before opening a form.
''' </summary>
Public Class xmlUtility
    Private MailTimer As Timers.Timer
    Private xmlFilePath As String
    Private LicenceNo As String
    Private fileQueue As New Concurrent.ConcurrentQueue(Of String)
    Private processing As Boolean = False

    ''' <summary>
    ''' Opens the create-loan form modelessly from an open ADODB connection. It stores the
    ''' connection in G_con first, so code that reads G_con sees this one, then fills the form's two
    ''' labels with the connection string and the string from pmsEssGbNetAll.Main.
    ''' </summary>
    Sub PmsGenerateLoan(G_conx As ADODB.Connection, Optional ByVal mdiparent As Object = Nothing)
        ' With On Error Resume Next every later step still runs if one fails, so an error in Main
        ' or in setting Owner leaves that label unchanged but the form is still shown.
        On Error Resume Next
        G_con = G_conx
        Dim Obj As New frmCreateLoan
        Obj.lblConStr.Text = G_conx.ConnectionString
        Obj.lblConStrWt.Text = New pmsEssGbNetAll().Main(G_conx.ConnectionString, "", "Programmer", Date.Now.Date, Date.Now, False, 0)
        ' As an owned form the window stays above the calling form and closes with it, but it is
        ' not an MDI child, unlike the string-based launchers that set MdiParent.
        If Not IsNothing(mdiparent) Then
            Obj.Owner = mdiparent
        End If
        Obj.Show()
    End Sub

    ''' <summary>
    ''' Same sequence as PmsGenerateLoan, for the loan closer form.
    ''' </summary>
    Sub PmsLoanCloser(G_conx As ADODB.Connection, Optional ByVal mdiparent As Object = Nothing)
        On Error Resume Next
        G_con = G_conx
        Dim Obj As New frmLoanCloser
        Obj.lblConStr.Text = G_conx.ConnectionString
        Obj.lblConStrWt.Text = New pmsEssGbNetAll().Main(G_conx.ConnectionString, "", "Programmer", Date.Now.Date, Date.Now, False, 0)

        If Not IsNothing(mdiparent) Then
            Obj.Owner = mdiparent
        End If
        Obj.Show()
    End Sub

    ''' <summary>
    ''' String-based counterpart of PmsGenerateLoan: G_con is not set and errors are not suppressed,
    ''' so an exception from Main reaches the caller. When a parent is given the form becomes an MDI
    ''' child, which WinForms only allows if the parent is an MDI container.
    ''' </summary>
    Sub pmsOpenCreateLoanAllotment(ByVal asConStr As String, Optional ByVal mdiparent As Object = Nothing)
        Dim Obj As New frmCreateLoan
        Dim objAll As New pmsEssGbNetAll

        Dim lsCStr As String = String.Empty

        lsCStr = objAll.Main(asConStr, "", "Programmer", Date.Now.Date, Date.Now, False, 0)
        Obj.lblConStr.Text = asConStr
        Obj.lblConStrWt.Text = lsCStr

        If Not IsNothing(mdiparent) Then
            Obj.MdiParent = mdiparent
        End If
        Obj.Show()
    End Sub
    ''' <summary>
    ''' Opens the loan penalty form with the same steps as pmsOpenCreateLoanAllotment.
    ''' </summary>
    Sub pmsOpenLoanPanaltity(ByVal asConStr As String, Optional ByVal mdiparent As Object = Nothing)
        Dim Obj As New frmLoanPenalty
        Dim objAll As New pmsEssGbNetAll

        Dim lsCStr As String = String.Empty

        lsCStr = objAll.Main(asConStr, "", "Programmer", Date.Now.Date, Date.Now, False, 0)
        Obj.lblConStr.Text = asConStr
        Obj.lblConStrWt.Text = lsCStr

        If Not IsNothing(mdiparent) Then
            Obj.MdiParent = mdiparent
        End If
        Obj.Show()
    End Sub
    ''' <summary>
    ''' Opens the interest raiser form; the same two labels are filled as in the other string
    ''' launchers, only in a different order, which has no effect because Show comes last.
    ''' </summary>
    Sub pmsOpenLoanInterestRaiser(ByVal asConStr As String, Optional ByVal mdiparent As Object = Nothing)
        Dim Obj As New frmLoanInterestRaiser
        Dim objAll As New pmsEssGbNetAll

        Dim lsCStr As String = String.Empty

        lsCStr = objAll.Main(asConStr, "", "Programmer", Date.Now.Date, Date.Now, False, 0)
        Obj.lblConStrWt.Text = lsCStr
        If Not IsNothing(mdiparent) Then
            Obj.MdiParent = mdiparent
        End If
        Obj.lblConStr.Text = asConStr
        Obj.Show()
    End Sub
    ''' <summary>
    ''' String-based launcher for the loan closer form, the counterpart of PmsLoanCloser.
    ''' </summary>
    Sub pmsOpenLoanCloser(ByVal asConStr As String, Optional ByVal Mdiparent As Object = Nothing)
        Dim Obj As New frmLoanCloser
        Dim objAll As New pmsEssGbNetAll
        Dim lsCStr As String = String.Empty

        lsCStr = objAll.Main(asConStr, "", "Programmer", Date.Now.Date, Date.Now, False, 0)
        Obj.lblConStrWt.Text = lsCStr
        If Not IsNothing(Mdiparent) Then
            Obj.MdiParent = Mdiparent
        End If
        Obj.lblConStr.Text = asConStr
        Obj.Show()
    End Sub
    ''' <summary>
    ''' pmsLoanClub is overloaded on parameter type: a String selects this MDI-child version, an
    ''' ADODB.Connection selects the owner-based version below.
    ''' </summary>
    Sub pmsLoanClub(ByVal asConStr As String, Optional ByVal Mdiparent As Object = Nothing)
        Dim Obj As New frmLoanClub
        Dim objAll As New pmsEssGbNetAll
        Dim lsCStr As String = String.Empty

        lsCStr = objAll.Main(asConStr, "", "Programmer", Date.Now.Date, Date.Now, False, 0)
        Obj.lblConStrWt.Text = lsCStr

        If Not IsNothing(Mdiparent) Then
            Obj.MdiParent = Mdiparent
        End If

        Obj.lblConStr.Text = asConStr
        Obj.Show()
    End Sub
    ''' <summary>
    ''' Connection overload: sets G_con and suppresses errors as PmsGenerateLoan does, and sets
    ''' Owner instead of MdiParent.
    ''' </summary>
    Sub pmsLoanClub(G_conx As ADODB.Connection, Optional ByVal mdiparent As Object = Nothing)
        On Error Resume Next
        G_con = G_conx
        Dim Obj As New frmLoanClub
        Obj.lblConStr.Text = G_conx.ConnectionString
        Obj.lblConStrWt.Text = New pmsEssGbNetAll().Main(G_conx.ConnectionString, "", "Programmer", Date.Now.Date, Date.Now, False, 0)
        If Not IsNothing(mdiparent) Then
            Obj.Owner = mdiparent
        End If
        Obj.Show()
    End Sub
    ''' <summary>
    ''' Connection-based interest raiser launcher with the same steps as PmsGenerateLoan.
    ''' </summary>
    Sub PmsLoanInterestRaiser(G_conx As ADODB.Connection, Optional ByVal mdiparent As Object = Nothing)
        On Error Resume Next
        G_con = G_conx
        Dim Obj As New frmLoanInterestRaiser
        Obj.lblConStr.Text = G_conx.ConnectionString
        Obj.lblConStrWt.Text = New pmsEssGbNetAll().Main(G_conx.ConnectionString, "", "Programmer", Date.Now.Date, Date.Now, False, 0)

        If Not IsNothing(mdiparent) Then
            Obj.Owner = mdiparent
        End If
        Obj.Show()
    End Sub
    ''' <summary>
    ''' Reads the first Product element and joins seven of its child values with "|PMS|" in a fixed
    ''' order: TYPE, INVNO, BATCHSTYLE, BATCHEXPIRE, TAXTYPE, DISCTYPE, SCHEMETYPE. Splitting the
    ''' result on "|PMS|" gives those values at indexes 0 to 6. For example, TYPE "S" and INVNO "12"
    ''' start the result as "S|PMS|12|PMS|".
    ''' </summary>
    Public Function asReadXMLFileForSaleTemplate(ByVal xmlFileName As String) As String
        Dim returnString As String
        Dim Xdoc As New XmlDocument
        Dim XNode As XmlNodeList
        Xdoc.Load(xmlFileName)
        ' The XPath is absolute, so only Product elements directly under a root named asTable
        ' match; a document with any other root name yields an empty list.
        XNode = Xdoc.DocumentElement.SelectNodes("/asTable/Product")
        returnString = ""
        ' With no Product the result is an empty string, and any Product after the first is
        ' ignored. A Product missing one of the seven children makes SelectSingleNode return
        ' Nothing, and the InnerText access then throws; this function does not catch that.
        If XNode.Count > 0 Then
            returnString = XNode.Item(0).SelectSingleNode("TYPE").InnerText & "|PMS|" & XNode.Item(0).SelectSingleNode("INVNO").InnerText
            returnString = returnString & "|PMS|" & XNode.Item(0).SelectSingleNode("BATCHSTYLE").InnerText & "|PMS|" & XNode.Item(0).SelectSingleNode("BATCHEXPIRE").InnerText
            returnString = returnString & "|PMS|" & XNode.Item(0).SelectSingleNode("TAXTYPE").InnerText & "|PMS|" & XNode.Item(0).SelectSingleNode("DISCTYPE").InnerText & "|PMS|" & XNode.Item(0).SelectSingleNode("SCHEMETYPE").InnerText
        End If

        Return returnString
    End Function
    ''' <summary>
    ''' Sends one SMS through the web service proxy and logs the reply. Only licenceNo, mobileNo and
    ''' the text reach the service, with an empty fourth argument; SenderName, EntityId and
    ''' TemplateId are accepted but not passed on.
    ''' </summary>
    Public Sub callSmsAndSend(ByVal mobileNo As String, ByVal asSMSText As String, licenceNo As String, SenderName As String, EntityId As String, TemplateId As String)

        ' Any exception, whether from creating the proxy, the call or the log write, is swallowed,
        ' so the caller gets no sign of failure and nothing is logged for it.
        Try
            Dim objWS As New com.telsavia.pmsWebService

            Dim objData As String = objWS.asWSSendClientSMS_NEW(licenceNo, mobileNo, asSMSText, "")

            ' The reply is appended directly after "SendSmsResult" with no separator between them.
            LogMessage("SendSmsResult" & objData, "callSmsAndSend", "xmlUtility")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Appends one line per call to PMSWNET.txt in an OPERATION folder beside the executable,
    ''' creating the folder first if needed. Each line reads "timestamp: FormName : functionName :
    ''' message", with the timestamp in the current culture's default DateTime format.
    ''' </summary>
    Public Sub LogMessage(exceptionMessage As String, functionName As String, FormName As String)
        Dim logDirectory As String = ""

        Dim logFilePath As String = ""
        logDirectory = Application.StartupPath & "\\OPERATION"
        logFilePath = logDirectory & "\\PMSWNET.txt"
        If (Not Directory.Exists(logDirectory)) Then
            Directory.CreateDirectory(logDirectory)
        End If

        ' FileShare.None makes the open exclusive, so a second writer in this or another process
        ' fails to open the file while a line is being written and ends up in the Catch.
        Try
            ' Using statement ensures that the streams are disposed of properly
            Using fileStream As FileStream = New FileStream(logFilePath, FileMode.Append, FileAccess.Write, FileShare.None)
                Using writer As StreamWriter = New StreamWriter(fileStream)
                    Dim logMessage1 As String = $"{DateTime.Now}: {FormName} : {functionName} : {exceptionMessage}"
                    writer.WriteLine(logMessage1)
                End Using
            End Using
        Catch ex As Exception
            ' If an error occurs while writing to the log, attempt to write an error message to the same log file
            Using writer As StreamWriter = New StreamWriter(logFilePath, True)
                ' The fallback opens the same file again in append mode; if it is still locked
                ' this second open throws too, and that exception leaves LogMessage because
                ' nothing catches it.
                writer.WriteLine($"An error occurred while writing to the log file: {ex.Message}:{functionName}:{FormName}:{exceptionMessage}")
            End Using
        End Try
    End Sub
    ''' <summary>
    ''' Maintains the recent-menu list in OPERATION\RECENTUSEDOBJECTS\PMSRECENTMENU.TXT under asPath
    ''' and shows it in the given flex grid. Each line holds menu|method|timestamp|main form. With
    ''' asTp 1 the new entry goes first and the older lines follow it; with asTp 0 nothing is added,
    ''' and the file is only rewritten and redisplayed.
    ''' </summary>
    Sub asWriteMostRecentFiles(ByVal asMenuName As String, ByVal asMethodName As String, ByVal asPath As String, ByVal asObj As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid, ByVal asMainForm As String, Optional ByVal asTp As Integer = 1)
        Dim Dirname As String
        Dirname = ""
        Dim strPath As String = ""
        strPath = asPath
        ' Both folder levels are created before the file check, so the settings file, which lives
        ' in the same folder, can be written afterwards even when the menu file does not exist
        ' yet.
        Dirname = strPath & "\OPERATION"
        If Directory.Exists(Dirname) = False Then
            Directory.CreateDirectory(Dirname)
        End If
        Dirname = strPath & "\OPERATION\RECENTUSEDOBJECTS"
        If Directory.Exists(Dirname) = False Then
            Directory.CreateDirectory(Dirname)
        End If

        Dim asAl As New ArrayList
        Dim asSb As New System.Text.StringBuilder
        ' An empty menu name adds nothing whatever asTp is, so the call only rewrites the file and
        ' reloads the grid.
        If asMenuName <> "" Then
            If asTp = 1 Then
                ' The StringBuilder collects the text to write back and the ArrayList keeps the
                ' same entries for the grid, both in the same order. The timestamp is
                ' day/month/two-digit year with 12-hour time and an AM/PM marker.
                asSb.Append(asMenuName & "|" & asMethodName & "|" & Format(Now, "dd/MM/yy hh:mm:ss tt") & "|" & asMainForm)
                asAl.Add(asMenuName & "|" & asMethodName & "|" & Format(Now, "dd/MM/yy hh:mm:ss tt") & "|" & asMainForm)
            End If
        End If
        Dirname = Dirname & "\PMSRECENTMENU.TXT"
        ' The menu file must already exist; without it the method returns before writing the file
        ' or filling the grid, so the new entry is discarded.
        If File.Exists(Dirname) = False Then
            Exit Sub
        End If

        Dim asstreamreader As New StreamReader(Dirname)
        Dim asNewMenu As String
        asNewMenu = ""
        Dim asLoopCtr As Integer = 0
        Dim asStr As Integer = 0
        Dim asArr() As String
        Dim i As Integer
        While asStreamReader.Peek() >= 0
            If asLoopCtr <= 15 Then
                asNewMenu = asStreamReader.ReadLine()
                If asNewMenu.Trim <> "" Then
                    asArr = Split(asNewMenu, "|")
                    If asArr(0).ToUpper <> "" Then
                        ' A line whose method name (second field) equals asMethodName, ignoring
                        ' case, is dropped, so reopening a menu moves it to the top instead of
                        ' listing it twice. Blank lines and lines with an empty first field are
                        ' dropped too, and a non-blank line without "|" makes asArr(1) throw.
                        If asArr(1).ToUpper <> asMethodName.ToUpper Then
                            ' With asTp 1 the line break goes before each kept line so it follows
                            ' the new entry; with asTp 0 it goes after each line. For example,
                            ' asTp 1 with new entry N and old lines X and Y writes N, X, Y on
                            ' three lines with no trailing break.
                            If asTp = 1 Then
                                asSb.AppendLine()
                            End If
                            asSb.Append(asNewMenu)
                            If asTp = 0 Then
                                asSb.AppendLine()
                            End If
                            asAl.Add(asNewMenu)
                        End If
                    End If
                End If
            End If
        End While
        ' The reader has to be closed here because it keeps the file open, and the delete and
        ' rewrite that follow would fail while that handle is open.
        asstreamreader.Close()
        ' The file is rewritten with the new list once it has been read.
        File.Delete(Dirname)
        File.WriteAllText(Dirname, asSb.ToString)
        asNewMenu = Nothing
        asLoopCtr = 0
        asstreamreader = Nothing
        ' Rebuilds the grid from scratch with one header row of four captions. The method-name
        ' column gets width 0, so it stays in the grid but is not visible.
        With asObj
            .Rows = 1
            .Cols = 4
            .Row = 0
            .Col = 0
            .Text = "Recent Used Menu"
            .Col = 1
            .Text = "Date Time"
            .Col = 2
            .Text = "Method Name"
            .Col = 3
            .Text = "Origin"
            .set_ColWidth(0, 2500)
            .set_ColWidth(1, 1800)
            .set_ColWidth(2, 0)
            .set_ColWidth(3, 1000)
        End With
        ' Fields are placed in grid order menu, timestamp, method, origin, that is file fields 0,
        ' 2, 1, 3, at row i+1 because row 0 is the header. Every entry needs at least four fields,
        ' or the arr(3) read throws.
        For i = 0 To asAl.Count - 1
            Dim arr() As String
            arr = asAl(i).Split("|")
            asObj.Rows += 1
            asObj.set_TextMatrix(i + 1, 0, arr(0))
            asObj.set_TextMatrix(i + 1, 1, arr(2))
            asObj.set_TextMatrix(i + 1, 2, arr(1))
            asObj.set_TextMatrix(i + 1, 3, arr(3))
        Next
        ' When the list is empty a blank data row is added, so there is always a row below the
        ' header that FixedRows fixes.
        If asObj.Rows = 1 Then
            asObj.Rows += 1
        End If
        asObj.FixedRows = 1
    End Sub
    ''' <summary>
    ''' Writes PMSRECENTSETTING.TXT as a single "count,showDateTime" line, changing only one of the
    ''' two values per call depending on asCallFrom. The count is clamped to 6..100 first: 150
    ''' becomes 100, 3 becomes 6 and 20 stays 20.
    ''' </summary>
    Sub asWriteMostRecentFileSetting(ByVal DirName As String, ByVal asNoOfRecentFile As Integer, ByVal asShowDateTime As Integer, ByVal asCallFrom As Integer)
        Dim asNoRecentTotalFiles As Integer
        If asNoOfRecentFile > 100 Then
            asNoRecentTotalFiles = 100
        ElseIf asNoOfRecentFile < 6 Then
            asNoRecentTotalFiles = 6
        Else
            asNoRecentTotalFiles = asNoOfRecentFile
        End If
        Dim FileName As String
        FileName = ""
        FileName = DirName & "\OPERATION\RECENTUSEDOBJECTS\PMSRECENTSETTING.TXT"
        Dim asStr As String
        asStr = ""
        ' Only the last line of an existing file is kept; any earlier lines are read and
        ' discarded.
        If File.Exists(FileName) = True Then
            Dim asRecentStreamReader As New StreamReader(FileName)
            Dim asStrLine As String
            asStrLine = ""
            Dim asCntr As Integer = 0
            While asRecentStreamReader.Peek >= 0
                asStrLine = asRecentStreamReader.ReadLine
            End While
            asRecentStreamReader.Close()
            ' An existing file whose last line is empty is reset to the defaults "6,1", and the
            ' values passed in are ignored for this call.
            If asStrLine = "" Then
                asStr = "6" & "," & "1"
            Else
                Dim asArr() As String
                asArr = Split(asStrLine, ",")
                Dim asTot As String
                asTot = ""
                Dim asDateTime As String
                ' asCallFrom 0 replaces the count and keeps the stored date-time flag; any other
                ' value keeps the stored count and replaces the flag. With "20,0" stored, count 50
                ' and flag 1, asCallFrom 0 writes "50,0" and asCallFrom 1 writes "20,1". The 0
                ' case needs a comma in the stored line, or asArr(1) throws.
                If asCallFrom = 0 Then
                    asTot = asNoRecentTotalFiles.ToString
                    asDateTime = asArr(1)
                Else
                    asTot = asArr(0).ToUpper
                    asDateTime = asShowDateTime.ToString
                End If
                asStr = asTot & "," & asDateTime
                asArr = Nothing
                asTot = Nothing
                asDateTime = Nothing
            End If
            asStrLine = Nothing
            asCntr = Nothing
        Else
            ' With no file both passed values are written, the count after clamping.
            asStr = asNoRecentTotalFiles.ToString & "," & asShowDateTime.ToString
        End If
        ' Append False replaces the whole file. The folder must already exist, or the StreamWriter
        ' constructor throws DirectoryNotFoundException.
        Dim asSR As New StreamWriter(FileName, False)
        asSR.Write(asStr.ToString)
        asSR.Close()
        asNoRecentTotalFiles = Nothing
        FileName = Nothing
        asStr = Nothing
    End Sub
    ''' <summary>
    ''' Reads back one value from the file written by asWriteMostRecentFileSetting: asCallFrom 0
    ''' returns the count field, and any other value returns the date-time field. With "20,0"
    ''' stored, 0 returns "20" and 1 returns "0".
    ''' </summary>
    Function asGetMostRecentFileSetting(ByVal DirName As String, ByVal asCallFrom As Integer) As String
        Dim FileName As String
        FileName = ""
        FileName = DirName & "\OPERATION\RECENTUSEDOBJECTS\PMSRECENTSETTING.TXT"
        ' A missing file yields the defaults: 6 for the count, which the String return type turns
        ' into "6", and "1" for the flag.
        If File.Exists(FileName) = False Then
            If asCallFrom = 0 Then
                Return 6
            ElseIf asCallFrom = 1 Then
                Return "1"
            End If
        End If
        Dim asRecentStreamReader As New StreamReader(FileName)
        Dim asStrLine As String
        asStrLine = ""
        Dim asCntr As Integer = 0
        While asRecentStreamReader.Peek >= 0
            asStrLine = asRecentStreamReader.ReadLine
        End While
        asRecentStreamReader.Close()
        Dim asMenu As String
        asMenu = ""
        Dim asValue As String
        asValue = ""
        ' A file whose last line is empty gives the same defaults; for an asCallFrom other than 0
        ' or 1 the result is then an empty string.
        If asStrLine = "" Then
            If asCallFrom = 0 Then
                asValue = "6"
            End If
            If asCallFrom = 1 Then
                asValue = "1"
            End If
        Else
            Dim asArr() As String
            asArr = Split(asStrLine, ",")
            If asCallFrom = 0 Then
                asValue = asArr(0)
            Else
                asValue = asArr(1).ToUpper
            End If
        End If
        FileName = Nothing
        asStrLine = Nothing
        asCntr = Nothing
        asMenu = Nothing
        Return asValue
    End Function
    ''' <summary>
    ''' Builds a six-digit numeric code from four cryptographically random bytes; LICNO does not
    ''' take part. The unsigned value is reduced modulo 530865 and offset by 123456, so the code
    ''' lies between 123456 and 654320. For example, 1000000 mod 530865 = 469135 gives the code
    ''' 592591.
    ''' </summary>
    Function asReturnOTP(ByVal LICNO As String) As String
        Dim asCustomerOTPCode As String
        asCustomerOTPCode = ""
        Using asRandomOTPNumber As New System.Security.Cryptography.RNGCryptoServiceProvider()
            ' The upper bound 3 declares indexes 0 to 3, which is the four bytes ToUInt32 reads.
            Dim asRandomBytes(3) As Byte
            asRandomOTPNumber.GetBytes(asRandomBytes)
            asCustomerOTPCode = (123456 + CInt(BitConverter.ToUInt32(asRandomBytes, 0) Mod 530865UI)).ToString()
        End Using
        Return asCustomerOTPCode
    End Function
    ''' <summary>
    ''' Builds a password string from a licence number and a code. It is the licence number, then
    ''' the code's 2nd, 4th and 6th characters, then the product of its first four and last two
    ''' characters read as numbers. LICNO "L1" with code "123456" gives 1234 × 56 = 69104 and the
    ''' result "L124669104". Non-numeric parts count as 0 under Val, and Mid past the end of a short
    ''' code adds nothing.
    ''' </summary>
    Function asDecryptOTP(ByVal asLICNo As String, ByVal asCode As String) As String
        Dim asStr1, asStr2, asstr3 As String
        asStr1 = ""
        asStr2 = ""
        asstr3 = ""
        asStr1 = Left(asCode, 4)
        asStr2 = Right(asCode, 2)
        asstr3 = ""
        asstr3 = (Val(asStr1) * Val(asStr2)).ToString
        Dim asOTPPassword As String
        asOTPPassword = ""
        asOTPPassword = asLICNo & Mid(asCode, 2, 1) & Mid(asCode, 4, 1) & Mid(asCode, 6, 1) & asstr3
        asStr1 = Nothing
        asStr2 = Nothing
        asstr3 = Nothing
        Return asOTPPassword
    End Function
    ''' <summary>
    ''' Creates a new proxy and forwards the five values unchanged to the service's asGetOTP
    ''' operation, returning its reply as is.
    ''' </summary>
    Function asGetOTP(ByVal asPartyReg As String, ByVal asVerificationCode As String, ByVal asSituationForOTP As String, ByVal asComputerName As String, ByVal asSourceOperator As String) As String
        Dim objWS As New com.telsavia.pmsWebService
        Dim objData As String
        objData = ""
        objData = objWS.asGetOTP(asPartyReg, asVerificationCode, asSituationForOTP, asComputerName, asSourceOperator)
        Return objData
    End Function
    ''' <summary>
    ''' Sends the same five values to the same asGetOTP service operation that asGetOTP uses and
    ''' returns its reply.
    ''' </summary>
    Function asUpdateOTP(ByVal asPartyReg As String, ByVal asVerificationCode As String, ByVal asSituationForOTP As String, ByVal asComputerName As String, ByVal asSourceOperator As String) As String
        Dim objWS As New com.telsavia.pmsWebService
        Dim objData As String
        objData = ""
        objData = objWS.asGetOTP(asPartyReg, asVerificationCode, asSituationForOTP, asComputerName, asSourceOperator)
        Return objData
    End Function
    ''' <summary>
    ''' Looks up the party's name, then opens the EMI form modally with invoice, party and loan
    ''' details filled in, and with the invoice type, invoice number and party name locked. After
    ''' the dialog closes it returns the texts of lblStatus and lblIsJRL joined by ":".
    ''' </summary>
    Public Function pmsOpenEMIEntry(ByVal asConStr As String, ByVal asInvType As String, ByVal asInvNO As String, ByVal asPartyCode As String, _
                                    ByVal asPartyMobile As String, ByVal asLoanAmount As String, ByVal asRegNo As String) As String
        Dim pmsfrmEmi As New asMakeEMI
        Dim pmsCon As New System.Data.OleDb.OleDbConnection
        pmsCon.ConnectionString = asConStr
        pmsCon.Open()
        Dim pmsDr As OleDbDataReader
        Dim pmsCmd As New System.Data.OleDb.OleDbCommand

        Dim pmssql As String = ""
        ' The party code goes through Val before binding, so "0012" matches pcode 12 and
        ' non-numeric text is bound as 0.
        pmssql = "Select pname from party where pcode=?"
        pmsCmd = New System.Data.OleDb.OleDbCommand(pmssql, pmsCon)
        pmsCmd.Parameters.AddWithValue("?", Val(asPartyCode))

        pmsDr = pmsCmd.ExecuteReader

        Dim asCPName As String = ""
        ' Only the first matching row is read, and with no match the name stays empty. A Null
        ' pname would throw here, because DBNull cannot be assigned to a String.
        If pmsDr.HasRows Then
            pmsDr.Read()
            asCPName = pmsDr.Item("pname")
        End If
        pmsDr.Close()
        pmsCmd.Dispose()
        ' The connection is closed before the dialog opens, so it is not held open while the user
        ' works in the form.
        If pmsCon.State = ConnectionState.Open Then
            pmsCon.Close()
        End If

        pmsfrmEmi.lblConStr.Text = asConStr
        pmsfrmEmi.txtInvoiceType.Text = asInvType
        pmsfrmEmi.txtInvoiceType.Enabled = False
        pmsfrmEmi.txtInvNo.Text = asInvNO
        pmsfrmEmi.txtInvNo.Enabled = False
        pmsfrmEmi.txtpartyName.Text = asCPName
        pmsfrmEmi.txtpartyName.Enabled = False
        pmsfrmEmi.txtPartyNo.Text = asPartyCode
        pmsfrmEmi.txtMobile.Text = asPartyMobile
        pmsfrmEmi.TxtLoanAmt.Text = asLoanAmount
        pmsfrmEmi.BtnDelete.Enabled = False
        pmsfrmEmi.lblRegistrationNo.Tag = ""
        ' An empty registration number shows "Not Registered" and leaves Tag empty; otherwise Tag
        ' holds the bare upper-cased number and Text adds the caption in front of it.
        If asRegNo = "" Then
            pmsfrmEmi.lblRegistrationNo.Text = "License No: Not Registered"
        Else
            pmsfrmEmi.lblRegistrationNo.Text = "License No: " & asRegNo.ToUpper
            pmsfrmEmi.lblRegistrationNo.Tag = asRegNo.ToUpper
        End If
        ' Calling type 1 marks this invoice-linked call, where pmsOpenEMIEntryNormal sets 0; the
        ' integer is stored as the text "1".
        pmsfrmEmi.lblCallingType.Text = 1
        ' ShowDialog blocks until the form closes, so the labels read on the next line hold
        ' whatever the form left in them.
        pmsfrmEmi.ShowDialog()
        Return pmsfrmEmi.lblStatus.Text & ":" & pmsfrmEmi.lblIsJRL.Text
    End Function
    ''' <summary>
    ''' Opens an empty EMI form with calling type 0, modeless and optionally as an MDI child. No
    ''' return value is assigned, so callers receive Nothing.
    ''' </summary>
    Public Function pmsOpenEMIEntryNormal(ByVal asConStr As String, ByVal asRegNo As String, Optional ByVal mdiparent As Object = Nothing) As String
        Dim pmsfrmEmi As New asMakeEMI
        pmsfrmEmi.lblConStr.Text = asConStr
        pmsfrmEmi.txtInvoiceType.Text = ""
        pmsfrmEmi.txtInvNo.Text = ""
        pmsfrmEmi.txtpartyName.Text = ""
        pmsfrmEmi.txtPartyNo.Text = ""
        pmsfrmEmi.txtMobile.Text = ""
        pmsfrmEmi.TxtLoanAmt.Text = ""
        pmsfrmEmi.BtnDelete.Enabled = False
        pmsfrmEmi.lblCallingType.Text = 0
        pmsfrmEmi.lblRegistrationNo.Tag = ""
        If asRegNo = "" Then
            pmsfrmEmi.lblRegistrationNo.Text = "License No: Not Registered"
        Else
            pmsfrmEmi.lblRegistrationNo.Text = "License No: " & asRegNo.ToUpper
            pmsfrmEmi.lblRegistrationNo.Tag = asRegNo.ToUpper
        End If
        If Not IsNothing(mdiparent) Then
            pmsfrmEmi.MdiParent = mdiparent
        End If

        pmsfrmEmi.Show()

    End Function
    ''' <summary>
    ''' TP 0 opens pmsCalvotix with one connection string, and TP 1 opens pmsFrmOderInToSale with
    ''' both. Any other TP opens nothing.
    ''' </summary>
    Sub pmsShowComfed(ByVal asConnectionString As String, Optional TP As Integer = 0, Optional ByVal asConnectionString2 As String = "")
        ' Both forms are shown modeless with no owner or MDI parent, so they stay open
        ' independently of the caller.
        If TP = 0 Then
            Dim pmsCnfForm As New pmsCalvotix
            pmsCnfForm.lblConnectionString.Text = asConnectionString
            pmsCnfForm.Show()
        ElseIf TP = 1 Then
            Dim pmsCnfForm As New pmsFrmOderInToSale
            pmsCnfForm.lblConnectionString.Text = asConnectionString
            pmsCnfForm.lblConnectionString2.Text = asConnectionString2
            pmsCnfForm.Show()
        End If
    End Sub
    ''' <summary>
    ''' Shows a one-document report in a modal grid. It compares the quantity on a sale (tp 0) or
    ''' purchase (other tp) of a product to a party with the pack or challan quantities for the same
    ''' party and product dated on or after that document. The rows are the document as A, the
    ''' individual packs while they fall short of A, the pack total as B, and the balance A−B.
    ''' </summary>
    Sub asShowVirtual_Vs_PhysicalProducts_G090917(ByVal asConStr As String, ByVal asPartyCode As String, ByVal asProductCode As String, Optional tp As Integer = 0)
        Dim Objcon As New System.Data.OleDb.OleDbConnection
        Dim OBJTABLE As New DataTable
        Dim OBJTABLE2 As New DataTable
        Dim objDa As New OleDb.OleDbDataAdapter
        Objcon.ConnectionString = asConStr
        Objcon.Open()
        Dim asLastSaleDate1 As Date = New Date
        Dim asTotalSaleQty As Double = 0
        Dim asPackingNO As Integer = 0
        Dim asProductName As String = ""

        Dim sqlString As String = ""
        ' For sales, TOP 1 ordered by date descending picks the latest invoice. For purchases
        ' VAL(A.SNO) comes first in ascending order, so the lowest numeric purchase number is
        ' taken and the date only breaks ties.
        If tp = 0 Then
            ' Quantity plus free quantity is summed per document. Detail lines count when their
            ' pno1 equals the saleableno of the product whose own pno1 is asProductCode.
            sqlString = "Select TOP 1 a.invno, a.invdate,p.saleableno,P.PNAME,  SUM(b.quantity+b.freequantity) as tot " & _
                           " from ((sale a inner join saledetail b on a.invno=b.invno) " & _
                           " left join product p on b.pno1=p.saleableno) " & _
                           " where a.pcode=? and p.pno1=?" & _
                           " group by a.invno, a.invdate,p.saleableno,P.PNAME " & _
                           " ORDER BY A.INVDATE DESC"
        Else
            sqlString = "Select TOP 1 a.sno as invno, a.sdate as invdate,p.saleableno,P.PNAME,  SUM(b.qtybilled+b.qtyfree) as tot " & _
                           " from ((purchase a inner join purchasedetail b on a.sno=b.sno) " & _
                           " left join product p on b.pno1=p.saleableno) " & _
                           " where a.pcode=? and p.pno1=?" & _
                           " group by a.sno, a.sdate,p.saleableno,P.PNAME " & _
                           " ORDER BY VAL(A.SNO), A.sdate DESC"
        End If

        ' OLE DB parameters are positional, so the AddWithValue calls must follow the order of the
        ' ? markers: party code, then product code, both bound as numbers through Val.
        objDa = New OleDb.OleDbDataAdapter(sqlString, Objcon)
        objDa.SelectCommand.Parameters.AddWithValue("?", Val(asPartyCode))
        objDa.SelectCommand.Parameters.AddWithValue("?", Val(asProductCode))
        objDa.Fill(OBJTABLE)

        ' With no matching document the connection is closed and no form is shown.
        If OBJTABLE.Rows.Count = 0 Then
            If Objcon.State = ConnectionState.Open Then
                Objcon.Close()
            End If
            Exit Sub
        End If
        OBJTABLE2.Columns.Add("INVTYPE")
        OBJTABLE2.Columns.Add("QTY")
        OBJTABLE2.Columns.Add("INVNO")
        OBJTABLE2.Columns.Add("INVDATE")

        Dim orow As DataRow = OBJTABLE2.NewRow
        OBJTABLE2.Rows.Add(orow)
        If tp = 0 Then
            orow(0) = "SALE (A)"
        Else
            orow(0) = "PURCHASE (A)"
        End If

        orow(1) = OBJTABLE.Rows(0).Item("TOT")
        orow(2) = OBJTABLE.Rows(0).Item("INVNO")
        orow(3) = Format(OBJTABLE.Rows(0).Item("INVDATE"), "dd/MM/yyyy")

        ' This date becomes the lower bound of the pack query, and TOT is quantity A.
        asLastSaleDate1 = OBJTABLE.Rows(0).Item("INVDATE")

        asTotalSaleQty = OBJTABLE.Rows(0).Item("TOT")
        asPackingNO = OBJTABLE.Rows(0).Item("saleableno")
        ' A saleable number of 0 falls back to the product code itself.
        If asPackingNO = 0 Then
            asPackingNO = Val(asProductCode)
        End If

        asProductName = OBJTABLE.Rows(0).Item("PNAME")

        Dim SqlStr2 As String = ""
        If tp = 0 Then
            ' The date is embedded as an Access #MM/dd/yyyy# literal. The backslashes keep the
            ' slashes literal, so the culture's date separator cannot replace them. Pack
            ' quantities are summed without free quantity.
            SqlStr2 = "Select a.invno,a.invdate,sum(b.quantity) AS TOT from (pack a inner join packdetail b on a.invno=b.invno) " & _
                        " where a.invdate>=#" & Format(asLastSaleDate1, "MM\/dd\/yyyy") & "# and a.pcode=? and b.pno1=?" & _
                        " group by a.invno,a.invdate  " & _
                        " order by val(a.invno),a.invdate asc"
        Else
            SqlStr2 = "Select a.SNO AS invno,a.SDATE AS invdate,sum(b.qtybilled) AS TOT from (CHALLAN a inner join CHALLANdetail b on a.SNO=b.SNO) " & _
                        " where a.sdate>=#" & Format(asLastSaleDate1, "MM\/dd\/yyyy") & "# and a.pcode=? and b.pno1=?" & _
                        " group by a.sno,a.sdate  " & _
                        " order by val(a.sno),a.sdate asc"
        End If

        ' The first result's values have already been copied out, so a fresh table takes the
        ' second query's differently shaped result.
        OBJTABLE.Clear()
        OBJTABLE.Dispose()
        OBJTABLE = New DataTable
        objDa = New OleDb.OleDbDataAdapter(SqlStr2, Objcon)
        objDa.SelectCommand.Parameters.AddWithValue("?", Val(asPartyCode))
        objDa.SelectCommand.Parameters.AddWithValue("?", Val(asProductCode))
        objDa.Fill(OBJTABLE)

        objDa.Dispose()
        If Objcon.State = ConnectionState.Open Then
            Objcon.Close()
        End If

        ' Sums TOT over all packs from that date onward; a sale of 10 with packs of 4 and 3 gives
        ' B = 7.
        Dim asTotalPackOutQty As Double = 0
        For i As Integer = 0 To OBJTABLE.Rows.Count - 1
            asTotalPackOutQty = asTotalPackOutQty + OBJTABLE.Rows(i).Item("TOT")

        Next
        Dim IsSet As Boolean = False
        ' Individual pack rows are listed only while B is below A. In the example 7 < 10, so two
        ' PACK rows appear, then a blank row, a total of 7 and a balance of 3. When B reaches A no
        ' pack rows are listed and the total row shows "0", while the balance still subtracts the
        ' computed B.
        If asTotalPackOutQty < asTotalSaleQty Then
            For i As Integer = 0 To OBJTABLE.Rows.Count - 1
                If IsSet = False Then
                    IsSet = True
                End If
                orow = OBJTABLE2.NewRow
                OBJTABLE2.Rows.Add(orow)
                If tp = 0 Then
                    orow(0) = "PACK (OUT)"
                Else
                    orow(0) = "PACK (IN)"
                End If

                orow(1) = OBJTABLE.Rows(i).Item("TOT")
                orow(2) = OBJTABLE.Rows(i).Item("INVNO")
                orow(3) = Format(OBJTABLE.Rows(i).Item("INVDATE"), "dd/MM/yyyy")
            Next
        Else

        End If
        ' IsSet is true only when at least one pack row was listed, and only then does a blank
        ' spacer row precede the total.
        If IsSet = True Then
            orow = OBJTABLE2.NewRow
            OBJTABLE2.Rows.Add(orow)
            orow(0) = ""

            orow = OBJTABLE2.NewRow
            OBJTABLE2.Rows.Add(orow)
            If tp = 0 Then
                orow(0) = "TOTAL PACK OUT (B)"
            Else
                orow(0) = "TOTAL PACK IN (B)"
            End If

            orow(1) = asTotalPackOutQty.ToString
        Else

            orow = OBJTABLE2.NewRow
            OBJTABLE2.Rows.Add(orow)
            If tp = 0 Then
                orow(0) = "TOTAL PACK OUT (B)"
            Else
                orow(0) = "TOTAL PACK IN (B)"
            End If

            orow(1) = "0"
        End If


        orow = OBJTABLE2.NewRow
        OBJTABLE2.Rows.Add(orow)
        orow(0) = "BALANCE QTY (A-B)"
        orow(1) = (asTotalSaleQty - asTotalPackOutQty).ToString
        ' The grid is cleared of any earlier rows and columns before binding, so OBJTABLE2's four
        ' columns become its columns. The first cell is made current and the quantity column is
        ' right-aligned.
        Dim form As New pmsFrmCommonGridForm
        If tp = 0 Then
            form.lblTitle.Text = asProductName & ":  Physical Product Out Details "
        Else
            form.lblTitle.Text = asProductName & ":  Physical Product IN Details "
        End If

        form.dg.DataSource = Nothing
        form.dg.Rows.Clear()
        form.dg.Columns.Clear()
        form.dg.DataSource = OBJTABLE2
        form.dg.Refresh()
        form.dg.CurrentCell = form.dg(0, 0)
        form.dg.Columns(0).Width = 150
        form.dg.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        form.StartPosition = FormStartPosition.CenterScreen
        form.ShowDialog()
        Objcon = Nothing
        OBJTABLE = Nothing
        OBJTABLE2 = Nothing
        objDa = Nothing

        asLastSaleDate1 = Nothing
        asTotalSaleQty = Nothing
        asPackingNO = Nothing
        asProductName = Nothing
    End Sub
    ''' <summary>
    ''' Same report as the previous one, but limited to the sale or purchase numbered asLikedInvNO.
    ''' It counts only packs or challans whose transport field equals that number, and it adds their
    ''' LR number and date as LCNO and LCDATE.
    ''' </summary>
    Sub asShowVirtual_Vs_PhysicalProducts_G130917(ByVal asConStr As String, ByVal asPartyCode As String, ByVal asProductCode As String, ByVal asLikedInvNO As String, Optional tp As Integer = 0)
        ' Under On Error Resume Next a failing statement is skipped and the next one runs. A
        ' failed query therefore leaves OBJTABLE empty, and the method returns at the row-count
        ' check instead of raising.
        On Error Resume Next
        ' An empty document number shows a message naming sale or purchase and returns before any
        ' database work.
        If asLikedInvNO = "" Then
            If tp = 0 Then
                MsgBox("Invoice No To View Sale(Challan) Against Sale Has Not Been Provided." & vbCrLf & _
                "Please Enter Sale Inv No.", MsgBoxStyle.OkOnly)
            Else
                MsgBox("Invoice No To View Purchase(Challan) Against Purchase Has Not Been Provided." & vbCrLf & _
                "Please Enter Purchase No.", MsgBoxStyle.OkOnly)
            End If
            Exit Sub
        End If
        Dim Objcon As New System.Data.OleDb.OleDbConnection
        Dim OBJTABLE As New DataTable
        Dim OBJTABLE2 As New DataTable
        Dim objDa As New OleDb.OleDbDataAdapter
        Objcon.ConnectionString = asConStr
        Objcon.Open()
        Dim asLastSaleDate1 As Date = New Date
        Dim asTotalSaleQty As Double = 0
        Dim asPackingNO As Integer = 0
        Dim asProductName As String = ""

        Dim sqlString As String = ""
        If tp = 0 Then
            sqlString = "Select TOP 1 a.invno, a.invdate,p.saleableno,P.PNAME,  SUM(b.quantity+b.freequantity) as tot " & _
                           " from ((sale a inner join saledetail b on a.invno=b.invno) " & _
                           " left join product p on b.pno1=p.saleableno) " & _
                           " where a.pcode=? and p.pno1=?" & _
                           " and a.invno=? group by a.invno, a.invdate,p.saleableno,P.PNAME " & _
                           " ORDER BY A.INVDATE DESC"
        Else
            sqlString = "Select TOP 1 a.sno as invno, a.sdate as invdate,p.saleableno,P.PNAME,  SUM(b.qtybilled+b.qtyfree) as tot " & _
                           " from ((purchase a inner join purchasedetail b on a.sno=b.sno) " & _
                           " left join product p on b.pno1=p.saleableno) " & _
                           " where a.pcode=? and p.pno1=?" & _
                           " and a.sno=? group by a.sno, a.sdate,p.saleableno,P.PNAME " & _
                           " ORDER BY VAL(A.SNO), A.sdate DESC"
        End If

        ' There are three positional parameters, in the order of the ? markers: party code,
        ' product code, then the document number as text.
        objDa = New OleDb.OleDbDataAdapter(sqlString, Objcon)
        objDa.SelectCommand.Parameters.AddWithValue("?", Val(asPartyCode))
        objDa.SelectCommand.Parameters.AddWithValue("?", Val(asProductCode))
        objDa.SelectCommand.Parameters.AddWithValue("?", asLikedInvNO)
        objDa.Fill(OBJTABLE)

        If OBJTABLE.Rows.Count = 0 Then
            If Objcon.State = ConnectionState.Open Then
                Objcon.Close()
            End If
            Exit Sub
        End If
        OBJTABLE2.Columns.Add("INVTYPE")
        OBJTABLE2.Columns.Add("QTY")
        OBJTABLE2.Columns.Add("INVNO")
        OBJTABLE2.Columns.Add("INVDATE")
        OBJTABLE2.Columns.Add("LCNO")
        OBJTABLE2.Columns.Add("LCDATE")

        Dim orow As DataRow = OBJTABLE2.NewRow
        OBJTABLE2.Rows.Add(orow)
        If tp = 0 Then
            orow(0) = "SALE (A)"
        Else
            orow(0) = "PURCHASE (A)"
        End If

        orow(1) = OBJTABLE.Rows(0).Item("TOT")
        orow(2) = OBJTABLE.Rows(0).Item("INVNO")
        ' A Null date is shown as an empty string instead of being formatted.
        If Not IsDBNull(OBJTABLE.Rows(0).Item("INVDATE")) Then
            orow(3) = Format(OBJTABLE.Rows(0).Item("INVDATE"), "dd/MM/yyyy")
        Else
            orow(3) = ""
        End If
        orow(4) = ""
        orow(5) = ""

        If Not IsDBNull(OBJTABLE.Rows(0).Item("INVDATE")) Then
            asLastSaleDate1 = OBJTABLE.Rows(0).Item("INVDATE")
        Else
            ' CDate("") raises an error that On Error Resume Next skips, so asLastSaleDate1 keeps
            ' its initial default Date value.
            asLastSaleDate1 = CDate("")
        End If

        asTotalSaleQty = OBJTABLE.Rows(0).Item("TOT")
        asPackingNO = OBJTABLE.Rows(0).Item("saleableno")
        If asPackingNO = 0 Then
            asPackingNO = Val(asProductCode)
        End If

        asProductName = OBJTABLE.Rows(0).Item("PNAME")

        Dim SqlStr2 As String = ""
        If tp = 0 Then
            ' The pack filter also requires a.transport to equal the linked document number, which
            ' is bound as the third parameter below.
            SqlStr2 = "Select a.invno,a.invdate,sum(b.quantity) AS TOT, a.lrno, a.lrdate from (pack a inner join packdetail b on a.invno=b.invno) " & _
                        " where a.invdate>=#" & Format(asLastSaleDate1, "MM\/dd\/yyyy") & "# and a.pcode=? and b.pno1=?" & _
                        " and a.transport=? group by a.invno,a.invdate, a.lrno, a.lrdate  " & _
                        " order by val(a.invno),a.invdate asc"
        Else
            SqlStr2 = "Select a.SNO AS invno,a.SDATE AS invdate,sum(b.qtybilled) AS TOT, a.lrno, a.lrdate from (CHALLAN a inner join CHALLANdetail b on a.SNO=b.SNO) " & _
                        " where a.sdate>=#" & Format(asLastSaleDate1, "MM\/dd\/yyyy") & "# and a.pcode=? and b.pno1=?" & _
                        " and a.transport=? group by a.sno,a.sdate, a.lrno, a.lrdate  " & _
                        " order by val(a.sno),a.sdate asc"
        End If

        OBJTABLE.Clear()
        OBJTABLE.Dispose()
        OBJTABLE = New DataTable
        objDa = New OleDb.OleDbDataAdapter(SqlStr2, Objcon)
        objDa.SelectCommand.Parameters.AddWithValue("?", Val(asPartyCode))
        objDa.SelectCommand.Parameters.AddWithValue("?", Val(asProductCode))
        objDa.SelectCommand.Parameters.AddWithValue("?", asLikedInvNO)
        objDa.Fill(OBJTABLE)

        objDa.Dispose()
        If Objcon.State = ConnectionState.Open Then
            Objcon.Close()
        End If

        Dim asTotalPackOutQty As Double = 0
        For i As Integer = 0 To OBJTABLE.Rows.Count - 1
            asTotalPackOutQty = asTotalPackOutQty + OBJTABLE.Rows(i).Item("TOT")

        Next
        Dim IsSet As Boolean = False
        If asTotalPackOutQty < asTotalSaleQty Then
            For i As Integer = 0 To OBJTABLE.Rows.Count - 1
                If IsSet = False Then
                    IsSet = True
                End If
                orow = OBJTABLE2.NewRow
                OBJTABLE2.Rows.Add(orow)
                If tp = 0 Then
                    orow(0) = "PACK (OUT)"
                Else
                    orow(0) = "PACK (IN)"
                End If

                orow(1) = OBJTABLE.Rows(i).Item("TOT")
                orow(2) = OBJTABLE.Rows(i).Item("INVNO")
                If Not IsDBNull(OBJTABLE.Rows(i).Item("INVDATE")) Then
                    orow(3) = Format(OBJTABLE.Rows(i).Item("INVDATE"), "dd/MM/yyyy")
                Else
                    orow(3) = ""
                End If

                ' lrno is copied as is, and lrdate is formatted like INVDATE, with Null shown as
                ' empty.
                orow(4) = OBJTABLE.Rows(i).Item("lrno")
                If Not IsDBNull(OBJTABLE.Rows(i).Item("lrdate")) Then
                    orow(5) = Format(OBJTABLE.Rows(i).Item("lrdate"), "dd/MM/yyyy")
                Else
                    orow(5) = ""
                End If

            Next
        Else

        End If
        If IsSet = True Then
            orow = OBJTABLE2.NewRow
            OBJTABLE2.Rows.Add(orow)
            orow(0) = ""

            orow = OBJTABLE2.NewRow
            OBJTABLE2.Rows.Add(orow)
            If tp = 0 Then
                orow(0) = "TOTAL PACK OUT (B)"
            Else
                orow(0) = "TOTAL PACK IN (B)"
            End If

            orow(1) = asTotalPackOutQty.ToString
        Else

            orow = OBJTABLE2.NewRow
            OBJTABLE2.Rows.Add(orow)
            If tp = 0 Then
                orow(0) = "TOTAL PACK OUT (B)"
            Else
                orow(0) = "TOTAL PACK IN (B)"
            End If

            orow(1) = "0"
        End If


        orow = OBJTABLE2.NewRow
        OBJTABLE2.Rows.Add(orow)
        orow(0) = "BALANCE QTY (A-B)"
        orow(1) = (asTotalSaleQty - asTotalPackOutQty).ToString
        Dim form As New pmsFrmCommonGridForm
        If tp = 0 Then
            form.lblTitle.Text = asProductName & ":  Physical Product Out Details "
        Else
            form.lblTitle.Text = asProductName & ":  Physical Product IN Details "
        End If

        form.dg.DataSource = Nothing
        form.dg.Rows.Clear()
        form.dg.Columns.Clear()
        form.dg.DataSource = OBJTABLE2
        form.dg.Refresh()
        form.dg.CurrentCell = form.dg(0, 0)
        form.dg.Columns(0).Width = 150
        form.dg.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' The form is widened by 200 to fit the two extra columns.
        form.Width = form.Width + 200
        form.StartPosition = FormStartPosition.CenterScreen
        form.ShowDialog()
        Objcon = Nothing
        OBJTABLE = Nothing
        OBJTABLE2 = Nothing
        objDa = Nothing

        asLastSaleDate1 = Nothing
        asTotalSaleQty = Nothing
        asPackingNO = Nothing
        asProductName = Nothing
    End Sub
    ''' <summary>
    ''' Lists every sale (tp 0) or purchase (other tp) of the product to the party in one modal
    ''' grid. Under each document it shows the packs or challans whose transport field equals that
    ''' document's number, with a pack total and a balance. An SNO column numbers the document rows,
    ''' and a blank row separates the groups. Any error is shown in a message box with the full
    ''' exception text.
    ''' </summary>
    Sub asShowVirtual_Vs_PhysicalProducts(ByVal asConStr As String, ByVal asPartyCode As String, ByVal asProductCode As String, ByVal asLikedInvNO As String, Optional tp As Integer = 0)
        Try
            Dim Objcon As New System.Data.OleDb.OleDbConnection
            Dim OBJTABLE As New DataTable
            Dim OBJTABLE2 As New DataTable
            Dim objDa As New OleDb.OleDbDataAdapter
            Objcon.ConnectionString = asConStr
            Objcon.Open()
            Dim asLastSaleDate1 As Date = New Date
            Dim asTotalSaleQty As Double = 0
            Dim asPackingNO As Integer = 0
            Dim asProductName As String = ""

            Dim sqlString As String = ""
            ' Sales are ordered by date descending, then series name, then csno descending.
            ' Purchases select '' as seriesname and are ordered by numeric purchase number
            ' descending.
            If tp = 0 Then
                sqlString = "Select   a.invno, a.invdate,p.saleableno,P.PNAME,  SUM(b.quantity+b.freequantity) as tot,a.seriesname , a.csno " & _
                               " from ((sale a inner join saledetail b on a.invno=b.invno) " & _
                               " left join product p on b.pno1=p.saleableno) " & _
                               " where a.pcode=? and p.pno1=?" & _
                               " group by a.invno, a.invdate,p.saleableno,P.PNAME,a.seriesname , a.csno " & _
                               " ORDER BY A.INVDATE desc ,a.seriesname asc, a.csno desc"
            Else
                sqlString = "Select   a.sno as invno, a.sdate as invdate,p.saleableno,P.PNAME,  SUM(b.qtybilled+b.qtyfree) as tot,'' as seriesname , a.csno " & _
                               " from ((purchase a inner join purchasedetail b on a.sno=b.sno) " & _
                               " left join product p on b.pno1=p.saleableno) " & _
                               " where a.pcode=? and p.pno1=?" & _
                               " group by a.sno, a.sdate,p.saleableno,P.PNAME,a.seriesname , a.csno " & _
                               " ORDER BY VAL(A.SNO) desc, A.sdate DESC"
            End If

            objDa = New OleDb.OleDbDataAdapter(sqlString, Objcon)
            objDa.SelectCommand.Parameters.AddWithValue("?", Val(asPartyCode))
            objDa.SelectCommand.Parameters.AddWithValue("?", Val(asProductCode))
            objDa.Fill(OBJTABLE)

            If OBJTABLE.Rows.Count = 0 Then
                If Objcon.State = ConnectionState.Open Then
                    Objcon.Close()
                End If
                Exit Sub
            End If
            OBJTABLE2.Columns.Add("SNO")
            OBJTABLE2.Columns.Add("INVTYPE")
            OBJTABLE2.Columns.Add("QTY")
            OBJTABLE2.Columns.Add("INVNO")
            OBJTABLE2.Columns.Add("INVDATE")
            OBJTABLE2.Columns.Add("LCNO")
            OBJTABLE2.Columns.Add("LCDATE")
            For i As Integer = 0 To OBJTABLE.Rows.Count - 1
                Dim orow As DataRow
                ' From the second document on, a blank row is added first, so the groups are
                ' separated by one empty row.
                If i > 0 Then
                    orow = OBJTABLE2.NewRow
                    OBJTABLE2.Rows.Add(orow)
                End If
                orow = OBJTABLE2.NewRow
                OBJTABLE2.Rows.Add(orow)
                ' SNO numbers the documents from 1, while pack, total and balance rows leave it
                ' empty.
                orow(0) = (i + 1).ToString
                If tp = 0 Then
                    orow(1) = "SALE (A)"
                Else
                    orow(1) = "PURCHASE (A)"
                End If

                orow(2) = OBJTABLE.Rows(i).Item("TOT")
                orow(3) = OBJTABLE.Rows(i).Item("INVNO")
                If Not IsDBNull(OBJTABLE.Rows(i).Item("INVDATE")) Then
                    orow(4) = Format(OBJTABLE.Rows(i).Item("INVDATE"), "dd/MM/yyyy")
                Else
                    orow(4) = ""
                End If

                orow(5) = ""
                orow(6) = ""

                If Not IsDBNull(OBJTABLE.Rows(i).Item("INVDATE")) Then
                    asLastSaleDate1 = OBJTABLE.Rows(i).Item("INVDATE")
                Else
                    ' CDate("") throws here and the Try catches it, so one document with a Null
                    ' date ends the whole report with the error message.
                    asLastSaleDate1 = CDate("")
                End If

                asTotalSaleQty = OBJTABLE.Rows(i).Item("TOT")
                asPackingNO = OBJTABLE.Rows(i).Item("saleableno")
                If asPackingNO = 0 Then
                    asPackingNO = Val(asProductCode)
                End If
                asProductName = OBJTABLE.Rows(i).Item("PNAME")
                Dim asCurInvNo As String
                asCurInvNo = ""
                ' This document's number becomes the third parameter of the pack query, matched
                ' against a.transport, and no date bound applies here.
                asCurInvNo = OBJTABLE.Rows(i).Item("invno")
                Dim SqlStr2 As String = ""
                If tp = 0 Then
                    SqlStr2 = "Select a.invno,a.invdate,sum(b.quantity) AS TOT, a.lrno, a.lrdate from (pack a inner join packdetail b on a.invno=b.invno) " & _
                                " where  a.pcode=? and b.pno1=?" & _
                                " and a.transport=? group by a.invno,a.invdate, a.lrno, a.lrdate  " & _
                                " order by val(a.invno),a.invdate asc"
                Else
                    SqlStr2 = "Select a.SNO AS invno,a.SDATE AS invdate,sum(b.qtybilled) AS TOT, a.lrno, a.lrdate from (CHALLAN a inner join CHALLANdetail b on a.SNO=b.SNO) " & _
                                 " where a.pcode=? and b.pno1=?" & _
                                 " and a.transport=? group by a.sno,a.sdate, a.lrno, a.lrdate  " & _
                                 " order by val(a.sno),a.sdate asc"
                End If
                Dim OBJTABLE3 As New DataTable
                OBJTABLE3.Clear()
                OBJTABLE3.Dispose()
                OBJTABLE3 = New DataTable
                objDa = New OleDb.OleDbDataAdapter(SqlStr2, Objcon)
                objDa.SelectCommand.Parameters.AddWithValue("?", Val(asPartyCode))
                objDa.SelectCommand.Parameters.AddWithValue("?", Val(asProductCode))
                objDa.SelectCommand.Parameters.AddWithValue("?", asCurInvNo)
                objDa.Fill(OBJTABLE3)

                objDa.Dispose()
                ' Closing the connection inside the loop does not break later iterations, because
                ' DataAdapter.Fill opens a closed connection itself and closes it again
                ' afterwards.
                If Objcon.State = ConnectionState.Open Then
                    Objcon.Close()
                End If

                Dim asTotalPackOutQty As Double = 0
                For ab As Integer = 0 To OBJTABLE3.Rows.Count - 1
                    asTotalPackOutQty = asTotalPackOutQty + OBJTABLE3.Rows(ab).Item("TOT")

                Next
                Dim IsSet As Boolean = False
                ' Every pack row for the document is listed whatever the totals are, unlike the
                ' single-document reports.
                For ab As Integer = 0 To OBJTABLE3.Rows.Count - 1
                    If IsSet = False Then
                        IsSet = True
                    End If
                    orow = OBJTABLE2.NewRow
                    OBJTABLE2.Rows.Add(orow)
                    If tp = 0 Then
                        orow(1) = "PACK (OUT)"
                    Else
                        orow(1) = "PACK (IN)"
                    End If

                    orow(2) = OBJTABLE3.Rows(ab).Item("TOT")
                    orow(3) = OBJTABLE3.Rows(ab).Item("INVNO")
                    If Not IsDBNull(OBJTABLE3.Rows(ab).Item("INVDATE")) Then
                        orow(4) = Format(OBJTABLE3.Rows(ab).Item("INVDATE"), "dd/MM/yyyy")
                    Else
                        orow(4) = ""
                    End If

                    orow(5) = OBJTABLE3.Rows(ab).Item("lrno")
                    If Not IsDBNull(OBJTABLE3.Rows(ab).Item("lrdate")) Then
                        orow(6) = Format(OBJTABLE3.Rows(ab).Item("lrdate"), "dd/MM/yyyy")
                    Else
                        orow(6) = ""
                    End If

                Next
                ' With packs, a blank spacer row comes before the total; without packs, the total
                ' row shows "0".
                If IsSet = True Then
                    orow = OBJTABLE2.NewRow
                    OBJTABLE2.Rows.Add(orow)
                    orow(0) = ""
                    orow(1) = ""

                    orow = OBJTABLE2.NewRow
                    OBJTABLE2.Rows.Add(orow)
                    If tp = 0 Then
                        orow(1) = "TOTAL PACK OUT (B)"
                    Else
                        orow(1) = "TOTAL PACK IN (B)"
                    End If

                    orow(2) = asTotalPackOutQty.ToString
                Else

                    orow = OBJTABLE2.NewRow
                    OBJTABLE2.Rows.Add(orow)
                    If tp = 0 Then
                        orow(1) = "TOTAL PACK OUT (B)"
                    Else
                        orow(1) = "TOTAL PACK IN (B)"
                    End If

                    orow(2) = "0"
                End If


                ' Each balance is that document's own quantity minus its own pack total; a sale of
                ' 10 with packs of 6 and 4 gives a total of 10 and a balance of 0.
                orow = OBJTABLE2.NewRow
                OBJTABLE2.Rows.Add(orow)
                orow(1) = "BALANCE QTY (A-B)"
                orow(2) = (asTotalSaleQty - asTotalPackOutQty).ToString
            Next
            Dim form As New pmsFrmCommonGridForm
            If tp = 0 Then
                ' The title uses the product name from the last document processed in the loop.
                form.lblTitle.Text = asProductName & ":  Physical Product Out Details "
            Else
                form.lblTitle.Text = asProductName & ":  Physical Product IN Details "
            End If

            form.dg.DataSource = Nothing
            form.dg.Rows.Clear()
            form.dg.Columns.Clear()
            form.dg.DataSource = OBJTABLE2
            form.dg.Refresh()
            ' Column 0 is now SNO, so the first INVTYPE cell is column 1 of row 0.
            form.dg.CurrentCell = form.dg(1, 0)
            form.dg.Columns(0).Width = 50
            form.dg.Columns(1).Width = 150
            form.dg.Columns(3).Width = 100
            form.dg.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            form.dg.Columns(3).Width = 100
            ' The form is widened by 250 for the seven columns, and made 200 taller when there are
            ' more than three documents.
            form.Width = form.Width + 250
            If OBJTABLE.Rows.Count > 3 Then
                form.Height = form.Height + 200
            End If
            form.StartPosition = FormStartPosition.CenterScreen
            form.ShowDialog()
            Objcon = Nothing
            OBJTABLE = Nothing
            OBJTABLE2 = Nothing
            objDa = Nothing

            asLastSaleDate1 = Nothing
            asTotalSaleQty = Nothing
            asPackingNO = Nothing
            asProductName = Nothing
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Starts the GST service executable in the application folder and passes it one argument:
    ''' "&gt;&gt;" followed by the connection string, registration number and operator joined with
    ''' "|PMS|". It returns -1 after a message when the file is missing. Otherwise it returns 1 as
    ''' soon as the process starts, without waiting for it. With no declared return type, the result
    ''' is an Object holding an Integer.
    ''' </summary>
    Public Function pmsCallGSTServices(pmsConnectionString As String, pmsRegNo As String, pmsOperator As String)
        Dim aspmsApllicaitonData As String = ""
        aspmsApllicaitonData = Application.StartupPath & "\pmsGSTNet4.exe"
        If Not IO.File.Exists(aspmsApllicaitonData) Then
            MsgBox("GSTService File Not Found!", MsgBoxStyle.Information, "PMS")
            Return -1
        End If
        Process.Start(aspmsApllicaitonData, ">>" & pmsConnectionString & "|PMS|" & pmsRegNo & "|PMS|" & pmsOperator)
        Return 1
    End Function
End Class
End Namespace

Imports System.IO
Imports pmsCommonNet4

Public Class FilesTests
    ' Z1: a file zipped by clsZip comes back whole from UnZipFile.
    <Fact>
    Public Sub ZipAndUnzipRoundTrip()
        Using db As New TestDb()
            Dim src As String = Path.Combine(db.Folder, "data.txt")
            File.WriteAllText(src, "loan ledger")
            Dim zipPath As String = Path.Combine(db.Folder, "data.zip")
            Dim zip As New clsZip()
            Assert.True(zip.ZipFile(src, zipPath))
            Dim outDir As String = Path.Combine(db.Folder, "out")
            Directory.CreateDirectory(outDir)
            Assert.True(zip.UnZipFile(zipPath, outDir))
            Assert.Equal("loan ledger", File.ReadAllText(Path.Combine(outDir, "data.txt")))
        End Using
    End Sub

    ' X2: the recently used menus: the newest first, a reopened menu moved to the top, the list
    ' kept in the file and shown on the grid; the list's size setting saved and read back.
    <Fact>
    Public Sub RecentMenusAndTheirSetting()
        Using db As New TestDb()
            Dim folder As String = Path.Combine(db.Folder, "OPERATION", "RECENTUSEDOBJECTS")
            Directory.CreateDirectory(folder)
            File.WriteAllText(Path.Combine(folder, "PMSRECENTMENU.TXT"), "")
            Dim x As New xmlUtility()
            Using grid As New AxMSHierarchicalFlexGridLib.AxMSHFlexGrid()
                For Each m In {"mnuSale", "mnuLoan", "mnuSale"}
                    x.asWriteMostRecentFiles(m.Substring(3) & " Entry", m, db.Folder, grid, "MAIN")
                Next
                Assert.Equal({"mnuSale", "mnuLoan"}, File.ReadAllLines(Path.Combine(folder, "PMSRECENTMENU.TXT")).Select(Function(l) l.Split("|"c)(1)).ToArray())
                Assert.Equal({"Sale Entry", "Loan Entry"}, {grid.get_TextMatrix(1, 0), grid.get_TextMatrix(2, 0)})
            End Using
            Assert.Equal("6", CStr(x.asGetMostRecentFileSetting(db.Folder, 0)))
            x.asWriteMostRecentFileSetting(db.Folder, 10, 0, 0)
            Assert.Equal({"10", "0"}, {CStr(x.asGetMostRecentFileSetting(db.Folder, 0)), CStr(x.asGetMostRecentFileSetting(db.Folder, 1))})
        End Using
    End Sub

    ' X3: the sale template's first product settings, joined by |PMS|.
    <Fact>
    Public Sub SaleTemplateIsRead()
        Using db As New TestDb()
            Dim xml As String = Path.Combine(db.Folder, "template.xml")
            File.WriteAllText(xml, "<asTable><Product><TYPE>SALE</TYPE><INVNO>A</INVNO><BATCHSTYLE>1</BATCHSTYLE><BATCHEXPIRE>0</BATCHEXPIRE><TAXTYPE>GST</TAXTYPE><DISCTYPE>2</DISCTYPE><SCHEMETYPE>1</SCHEMETYPE></Product></asTable>")
            Assert.Equal("SALE|PMS|A|PMS|1|PMS|0|PMS|GST|PMS|2|PMS|1", New xmlUtility().asReadXMLFileForSaleTemplate(xml))
        End Using
    End Sub

    ' X6: the text log, the run-time error log, a text file beside the program and the process check.
    <Fact>
    Public Sub LogsFilesAndProcessCheck()
        Dim operation As String = Path.Combine(Application.StartupPath, "OPERATION")
        Directory.CreateDirectory(Path.Combine(operation, "errorlog"))
        Call New xmlUtility().LogMessage("sent", "callSmsAndSend", "xmlUtility")
        Assert.EndsWith("xmlUtility : callSmsAndSend : sent", File.ReadAllLines(Path.Combine(operation, "PMSWNET.txt")).Last())
        Try
            Err.Raise(5, , "bad call")
        Catch
            Call New clsPmsErrorLog().pmsRuntimeExceptionTracker(Err, "test", False)
        End Try
        Assert.Contains("5 -Run Time Ex:(bad call)", File.ReadAllText(Path.Combine(operation, "errorlog", "test.txt")))
        Call New clsSmallUtilities().asCreateFile("hello", "testfile")
        Assert.Equal("hello", File.ReadAllText(Path.Combine(Application.StartupPath, "testfile.txt")))
        Dim p As New pmsProcessClass()
        Assert.True(p.CheckIfProcessIsRunning(Process.GetCurrentProcess().Id))
        Assert.False(p.CheckIfProcessIsRunning(-5))
    End Sub
End Class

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
End Class

Imports System.IO
Imports System.Net
Imports Ionic
Imports Ionic.Zip

Namespace pmsCommonNet4
Public Class clsPMSCloud
    ''' <summary>
    ''' Streams the file at the configured cloud server URL plus "DB/PMSCLOUD/", the registration
    ''' number and the zip name into a same-named file in the destination folder, and returns "OK"
    ''' or "FAIL" instead of throwing. obj is late-bound and needs a Text property.
    ''' </summary>
    Public Function asDownLoadFiles(asZipFileName As String, asDestinationFolder As String, ByVal asRegNo As String, obj As Object) As String
        Application.DoEvents()
        Dim strReturn As String
        Dim dirString As String = ""

        dirString = My.Settings.CloudFileServerUrl & "DB/PMSCLOUD/" & asRegNo & "/" & asZipFileName

        Dim request As HttpWebRequest
        Dim wr As HttpWebResponse
        Dim nFileLen As Integer
        Dim fs As FileStream
        Dim IntReadFile As Int32
        Dim DataTotal As Int32 = 0

        Try
            request = HttpWebRequest.Create(dirString)

            wr = request.GetResponse()
            ' ContentLength is -1 when the server sends no length, which keeps the percentage at
            ' 0.
            nFileLen = wr.ContentLength
            fs = New FileStream(asDestinationFolder & "\" & asZipFileName, FileMode.Create, FileAccess.Write)

            Dim TimeMeasurement As New Stopwatch()
            Dim TransferRate As Double = -1
            Dim TransferRateRefreshCounter As Integer = 0
            Do
                Dim BytesBuffer As Byte() = New Byte(4095) {}
                IntReadFile = wr.GetResponseStream().Read(BytesBuffer, 0, 4096)
                DataTotal += IntReadFile
                ' Percentage is bytes so far over reported length, e.g. 2048 of 8192 gives 25.
                Dim DataTotalP As Int64 = If(nFileLen > 0, (DataTotal * 100L) / nFileLen, 0)
                obj.Text = DataTotalP & "% downloaded..."
                ' Lets the progress text repaint during the blocking read loop.
                Application.DoEvents()
                ' Zero bytes read marks end of stream; checking it after the progress update lets
                ' the last pass show 100% when the length is known.
                If IntReadFile = 0 Then
                    Exit Do
                Else
                    fs.Write(BytesBuffer, 0, IntReadFile)
                    TransferRateRefreshCounter += 1

                    '5 blocks = 20kb average how much time it took
                    If TransferRateRefreshCounter >= 5 Then
                        TransferRate = (4096 * 5) / (TimeMeasurement.ElapsedMilliseconds / 1000)

                        TransferRateRefreshCounter = 0
                    End If

                End If
            Loop
            wr.GetResponseStream().Close()
            fs.Close()
            strReturn = "OK"
        Catch err As Exception

            strReturn = "FAIL"
        Finally
            ' Closing here also releases the file and response when an exception skips the closes
            ' above.
            If fs IsNot Nothing Then fs.Close()
            If wr IsNot Nothing Then wr.Close()
        End Try

        Return strReturn
    End Function
    ''' <summary>
    ''' Extracts the zip into the target folder, overwriting existing files, and returns False on
    ''' any exception.
    ''' </summary>
    Public Function asExtractFile(asFileToExtract As String, asLocationWhereFileWillBeExtract As String) As Boolean
        Dim zipToExtract As String = asFileToExtract
        Dim extractLocation = asLocationWhereFileWillBeExtract

        Dim strReturn As Boolean
        Dim zip As ZipFile = Nothing
        Try
            zip = Ionic.Zip.ZipFile.Read(zipToExtract)
            Dim baseFolder As String = Path.GetFullPath(If(String.IsNullOrEmpty(extractLocation), ".", extractLocation))
            ' A trailing separator makes the prefix test match whole folder names, so C:\out
            ' rejects C:\outside\a.txt.
            If Not baseFolder.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                baseFolder &= Path.DirectorySeparatorChar
            End If
            Dim e As ZipEntry
            For Each e In zip
                Dim entryTarget As String = Path.GetFullPath(Path.Combine(baseFolder, e.FileName))
                ' Entries whose resolved path leaves the base folder, such as names containing
                ' ..\, are skipped; case is ignored.
                If Not entryTarget.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase) Then
                    Continue For
                End If
                e.Extract(extractLocation, ExtractExistingFileAction.OverwriteSilently)
            Next

            zip.Dispose()
            strReturn = True
        Catch ex As Exception
            strReturn = False
        Finally
            If zip IsNot Nothing Then zip.Dispose()
        End Try
        Return strReturn

    End Function
End Class
End Namespace

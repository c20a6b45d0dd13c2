Imports System.IO
Imports Mono.Data.Sqlite
Imports pmsCommonNet4

''' <summary>
''' The host ERP's part: a database file, created from the shipped schema when it is missing,
''' and one opener of the library called as the host calls it.
''' Usage: pmsHostExample.exe DATABASE.accdb OPENER, the file name starting with "pms" (the pool
''' user-log and tax databases pmswt*, pmsur* and PmsTax* are made beside it).
''' </summary>
Public Module Host

    Public ReadOnly Openers As String() = {"createloan", "interestraiser", "loanclub", "penalty", "loancloser", "emi", "eminormal", "comfed", "ordertosale", "loanregister"}

    ' The path is written with backslashes, as on the host's Windows: the library takes the
    ' folder and file name apart at "\" (MONO_IOMAP=all lets such paths work here).
    Public Function ConnectionString(ByVal path As String) As String
        Return "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & path.Replace("/", "\") & ";Persist Security Info=False;"
    End Function

    ''' <summary>Creates the main, pool, user-log and tax databases beside each other where missing; the main one's connection string.</summary>
    Public Function CreateDatabases(ByVal path As String) As String
        Dim dir As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))
        Dim name As String = IO.Path.GetFileName(path)
        Dim schemaDir As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Database")
        CreateDatabase(IO.Path.Combine(dir, name), IO.Path.Combine(schemaDir, "pms.sql"))
        CreateDatabase(IO.Path.Combine(dir, name.Replace("pms", "pmswt")), IO.Path.Combine(schemaDir, "pmswt.sql"))
        CreateDatabase(IO.Path.Combine(dir, "pmsur" & name.Replace("pms", "")), IO.Path.Combine(schemaDir, "pmsur.sql"))
        CreateDatabase(IO.Path.Combine(dir, name.Replace("pms", "PmsTax")), IO.Path.Combine(schemaDir, "PmsTax.sql"))
        Return ConnectionString(IO.Path.Combine(dir, name))
    End Function

    Public Sub CreateDatabase(ByVal path As String, ByVal schema As String)
        If File.Exists(path) Then Exit Sub
        Using con As New SqliteConnection("Data Source=" & path & ";Version=3;")
            con.Open()
            ' Write-ahead logging lets one connection read while another writes, as Access's
            ' record locking does; the mode stays with the file.
            Using cmd As New SqliteCommand("PRAGMA journal_mode=WAL;" & File.ReadAllText(schema), con)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Calls the opener named; what it returns, for the modal ones.</summary>
    Public Function Open(ByVal opener As String, ByVal conStr As String) As Object
        Dim x As New xmlUtility()
        Select Case opener
            Case "createloan" : x.pmsOpenCreateLoanAllotment(conStr)
            Case "interestraiser" : x.pmsOpenLoanInterestRaiser(conStr)
            Case "loanclub" : x.pmsLoanClub(conStr)
            Case "penalty" : x.pmsOpenLoanPanaltity(conStr)
            Case "loancloser" : x.pmsOpenLoanCloser(conStr)
            Case "emi" : Return x.pmsOpenEMIEntry(conStr, "SALE", "1", "1", "", "10000", "")
            Case "eminormal" : x.pmsOpenEMIEntryNormal(conStr, "")
            Case "comfed" : x.pmsShowComfed(conStr, 0)
            Case "ordertosale" : x.pmsShowComfed(conStr, 1, conStr)
            Case "loanregister"
                ' The register hands back the date range it filtered: entries "1" and "2".
                Dim range = New PmsCommonNetReport().pmsLoanAllotmentRegister(conStr)
                If range IsNot Nothing Then Return range("1") & " - " & range("2")
            Case Else : Throw New ArgumentException("unknown opener " & opener & "; one of " & String.Join(", ", Openers))
        End Select
        Return Nothing
    End Function

    Public Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: pmsHostExample.exe DATABASE.accdb OPENER   (OPENER: " & String.Join(", ", Openers) & ")")
            Return 2
        End If
        Dim result As Object = Open(args(1), CreateDatabases(args(0)))
        If result IsNot Nothing Then Console.WriteLine(result)
        If Application.OpenForms.Count > 0 Then Application.Run(Application.OpenForms(0))
        Return 0
    End Function
End Module

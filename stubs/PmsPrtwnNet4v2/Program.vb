' Stand-in for the print program PmsPrtwnNet4v2.exe (the maker's report printer, not to be had
' here): it prints nothing; it records what it was asked to print, one line per start, in
' PmsPrtwnNet4v2.log beside itself (the library starts it by a Windows path, which Mono reads with
' the last backslash as part of the file name). Its argument is "FORM_PREVIEW@<form>@|PMS|<name>|PMS|<record>
' |PMS|...", as Common.WindowsPrintingCustomDLL builds it.
Imports System.IO

Module Program
    Function Main(ByVal args As String()) As Integer
        Dim log As String = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, "/"c)), "PmsPrtwnNet4v2.log")
        File.AppendAllText(log, String.Join(" ", args) & Environment.NewLine)
        Return 0
    End Function
End Module

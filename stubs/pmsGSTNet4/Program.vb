' Stand-in for the GST helper program pmsGSTNet4.exe (an outside program, not to be had here): it
' does no GST work; it records the argument it was started with (">>connection|PMS|registration
' |PMS|operator", as xmlUtility.pmsCallGSTServices passes it) in pmsGSTNet4.log beside itself.
Imports System.IO

Module Program
    Function Main(ByVal args As String()) As Integer
        Dim log As String = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, "/"c)), "pmsGSTNet4.log")
        File.AppendAllText(log, String.Join(" ", args) & Environment.NewLine)
        Return 0
    End Function
End Module

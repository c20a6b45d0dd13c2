' Stand-in for the progress window pmsProgressBar.exe (an outside program, not to be had here):
' it records its argument (">>title|PMS|details", as SK_ModGlobal.pmsSetProcess passes it) in
' pmsProgressBar.log beside itself and shows the title and details in a small window until the
' library ends it (pmsCloseProcess kills the process).
Imports System.IO
Imports System.Windows.Forms

Module Program
    Sub Main(ByVal args As String())
        Dim text As String = String.Join(" ", args)
        File.AppendAllText(Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, "/"c)), "pmsProgressBar.log"), text & Environment.NewLine)
        Dim parts As String() = text.TrimStart(">"c).Split(New String() {"|PMS|"}, StringSplitOptions.None)
        Dim f As New Form With {.Text = parts(0), .Width = 420, .Height = 90, .StartPosition = FormStartPosition.CenterScreen}
        f.Controls.Add(New Label With {.Text = If(parts.Length > 1, parts(1), ""), .Dock = DockStyle.Fill})
        Application.Run(f)
    End Sub
End Module

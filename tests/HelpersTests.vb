Imports System.Drawing
Imports AxMSHierarchicalFlexGridLib
Imports pmsCommonNet4

Public Class HelpersTests
    ' R1: with FULLSCREEN 1 a 800 x 600 form with a text box and a grid grows by screen / 1366 x
    ' 786 (the screen is wider than 1366): bounds, grid columns and fonts; with 0 it stays.
    <Fact>
    Public Sub FormScalesToTheScreen()
        Using db As New TestDb()
            db.Exec("INSERT INTO parameter2 (fieldname1, fieldvalue1, filedvalue2, filedusedname) VALUES ('FULLSCREEN', 1, '0', '0')")
            Dim hostCon As String = Common.ADOStrcnn
            Common.ADOStrcnn = db.ConStr
            Try
                Dim sfx As Double = Screen.PrimaryScreen.Bounds.Width / 1366, sfy As Double = Screen.PrimaryScreen.Bounds.Height / 786
                For Each value In {1, 0}
                    db.Exec("UPDATE parameter2 SET fieldvalue1 = ?", value)
                    Dim factor As Double = If(value = 1, sfx, 1), factorY As Double = If(value = 1, sfy, 1)
                    Using f As New Form() With {.Size = New Size(800, 600)}, box As New TextBox() With {.Bounds = New Rectangle(10, 10, 100, 20)}, grid As New AxMSHFlexGrid() With {.Bounds = New Rectangle(10, 40, 300, 200)}
                        f.Controls.AddRange({box, grid})
                        Dim fontSize As Single = box.Font.Size
                        ' Each host process reads the setting once; each pass here is a new host.
                        ResizeByResolutionjk.FullScreenChk = True
                        ResizeByResolutionjk.ResizeSelectionFormjk(f)
                        Assert.Equal({CInt(800 * factor), CInt(300 * factor), CInt(200 * factorY), CInt(960 * factor)}, {f.Width, grid.Width, grid.Height, grid.get_ColWidth(1)})
                        Assert.Equal(fontSize * CSng((factor + factorY) / 2), box.Font.Size, 2)
                    End Using
                Next
            Finally
                Common.ADOStrcnn = hostCon
                ResizeByResolutionjk.PMSFullScreen = False
            End Try
        End Using
    End Sub
End Class

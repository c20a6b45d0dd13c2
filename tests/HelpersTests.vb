Imports System.Drawing
Imports AxMSHierarchicalFlexGridLib
Imports pmsCommonNet4

''' <summary>
''' Checks helpers from the shared library: resizing a form to the screen, key-press filters, masked
''' date and time checks, and the report picker's saved defaults and layout. Each test builds a
''' TestDb, and those that reach the library's own connection either swap Common.ADOStrcnn and
''' restore it, or open db.HostConnection for the test's length. Dialogs answers the message boxes
''' and drives the picker, which is shown modally.
''' </summary>
Public Class HelpersTests
    ' R1: with FULLSCREEN 1 a 800 x 600 form with a text box and a grid grows by screen / 1366 x
    ' 786 (the screen is wider than 1366): bounds, grid columns and fonts; with 0 it stays.
    <Fact>
    Public Sub FormScalesToTheScreen()
        Using db As New TestDb()
            ' The FULLSCREEN setting row that the resize helper reads through the library's
            ' connection string.
            db.Exec("INSERT INTO parameter2 (fieldname1, fieldvalue1, filedvalue2, filedusedname) VALUES ('FULLSCREEN', 1, '0', '0')")
            ' The library's shared connection string is pointed at the test database and restored
            ' in Finally.
            Dim hostCon As String = Common.ADOStrcnn
            Common.ADOStrcnn = db.ConStr
            Try
                ' On a 1920 x 1080 screen, sfx = 1920 / 1366 ≈ 1.4056, so an 800-wide form becomes
                ' CInt(1124.45) = 1124.
                Dim sfx As Double = Screen.PrimaryScreen.Bounds.Width / 1366, sfy As Double = Screen.PrimaryScreen.Bounds.Height / 786
                For Each value In {1, 0}
                    db.Exec("UPDATE parameter2 SET fieldvalue1 = ?", value)
                    ' With the setting at 0 every size is expected to stay as built.
                    Dim factor As Double = If(value = 1, sfx, 1), factorY As Double = If(value = 1, sfy, 1)
                    Using f As New Form() With {.Size = New Size(800, 600)}, box As New TextBox() With {.Bounds = New Rectangle(10, 10, 100, 20)}, grid As New AxMSHFlexGrid() With {.Bounds = New Rectangle(10, 40, 300, 200)}
                        f.Controls.AddRange({box, grid})
                        Dim fontSize As Single = box.Font.Size
                        ' Each host process reads the setting once; each pass here is a new host.
                        ResizeByResolutionjk.FullScreenChk = True
                        ResizeByResolutionjk.ResizeSelectionFormjk(f)
                        ' Widths scale by sfx, heights by sfy; grid column 1 is expected at 960
                        ' times the width factor.
                        Assert.Equal({CInt(800 * factor), CInt(300 * factor), CInt(200 * factorY), CInt(960 * factor)}, {f.Width, grid.Width, grid.Height, grid.get_ColWidth(1)})
                        ' Fonts scale by the mean of the two factors, compared to 2 decimals.
                        Assert.Equal(fontSize * CSng((factor + factorY) / 2), box.Font.Size, 2)
                    End Using
                Next
            Finally
                Common.ADOStrcnn = hostCon
                ' Cleared so that later tests start unscaled.
                ResizeByResolutionjk.PMSFullScreen = False
            End Try
        End Using
    End Sub
    ' K1 key filters: each cancels (Chr(0)) the keys it refuses and lets the others through.
    <Fact>
    Public Sub KeyFiltersCancelRefusedKeys()
        ' Runs each character through the filter and shows a refused key, one set to Chr(0), as
        ' "_"; the filter's return value is ignored.
        Dim typed = Function(filter As Func(Of KeyPressEventArgs, Integer), keys As String) New String(keys.Select(Function(k)
                                                                                                                       Dim e As New KeyPressEventArgs(k)
                                                                                                                       filter(e)
                                                                                                                       Return If(e.KeyChar = Chr(0), "_"c, e.KeyChar)
                                                                                                                   End Function).ToArray())
        ' Lowercase q passes while a and Q are refused.
        Assert.Equal("5.-+q__", typed(AddressOf SK_ModGlobal.KeyValidateOtherAdj, "5.-+qaQ"))
        ' Only the lowercase letter is refused.
        Assert.Equal("AZ9/:_", typed(AddressOf SK_ModGlobal.KeyValidateCreteria, "AZ9/:a"))
        ' The apostrophe is refused.
        Assert.Equal("a_b", typed(AddressOf SK_ModGlobal.KeyValidateSpecialChar, "a'b"))
    End Sub

    ' K1 masked dates and times: a blank box is valid, a day that does not exist is refused with a
    ' message, a date outside the financial year is refused when the year is checked; a time
    ' past 23:59 is refused; a blank month and year are filled in from today.
    <Fact>
    Public Sub MaskedDatesAndTimes()
        ' A date box and a time box with an AM/PM part.
        Using db As New TestDb(), box As New MaskedTextBox("00/00/0000"), clock As New MaskedTextBox("00:00 >LL")
            ' The financial year runs from 01-04-2025 to 31-03-2026.
            db.Exec("INSERT INTO company (cname, yearfrom, yearto) VALUES ('TEST CO', ?, ?)", #4/1/2025#, #3/31/2026#)
            Using db.HostConnection()
                Dim results As New List(Of Boolean)
                Using d As New Dialogs(DialogResult.OK)
                    ' Each date is checked without and then with the year check (second argument
                    ' 1): a blank gives True, True; 31-12-2025 gives True, True; 31-02-2026 gives
                    ' False, False; 15-06-2026 gives True, then False as past the year's end.
                    For Each entry In {"", "31/12/2025", "31/02/2026", "15/06/2026"}
                        box.Text = entry
                        results.Add(SK_ModGlobal.Sk_MskDateValidate(box))
                        results.Add(SK_ModGlobal.Sk_MskDateValidate(box, 1))
                    Next
                    ' A blank time and 10:30 AM pass; 25:99 is refused.
                    For Each entry In {"", "1030AM", "2599PM"}
                        clock.Text = entry
                        results.Add(SK_ModGlobal.Sk_MskTimeValidate(clock))
                    Next
                    ' 31-02 twice, 15-06 once with the year check and 25:99 once make 4 messages.
                    Assert.Equal(4, d.Seen.Where(Function(t) t.Contains("Not A Valid") OrElse t.Contains("Financial Year")).Count())
                End Using
                Assert.Equal({True, True, True, True, False, False, True, False, True, True, False}, results)
                box.Text = "05"
                ' "05" gets the current month and year filled in.
                SK_ModGlobal.Sk_Fulldate(box)
                Assert.Equal(New Date(Today.Year, Today.Month, 5), CDate(box.Text))
            End Using
        End Using
    End Sub

    ' K1 picker defaults: the ticks, text and check box a report saves for its picker come back
    ' when the picker is opened for that report again.
    <Fact>
    Public Sub PickerDefaultsSavedAndRead()
        Using db As New TestDb()
            ' Three parties give the picker three rows.
            db.Exec("INSERT INTO party (pcode, pname, accounttype) VALUES (11, 'RAMESH', 1), (12, 'SURESH', 1), (13, 'VIJAY', 1)")
            Using db.HostConnection()
                ' Opens the picker under Dialogs so the handler fills it in; defaults 0 ignores
                ' saved choices and 1 applies them to the grid, text and check box.
                Dim open = Sub(defaults As Integer, handler As Func(Of Form, Boolean))
                               Using New Dialogs(DialogResult.OK, handler)
                                   Sk_ModCusparty.Sk_LoadCusparty("Select pname, pcode from party order by pcode", 0, "PARTY,PCODE", "3000,800", "1,1", 1, PmsLoanV4Global.G_con,
                                                                  P_Txthead:="Remarks", P_ChkBoxCap:="Detailed", P_ReportName:="LOAN REGISTER", P_CuspartyNo:=1,
                                                                  P_GetGrid1Def:=defaults, P_GetTextDef:=defaults, P_GetCheckDef:=defaults)
                               End Using
                           End Sub
                open(0, Function(f)
                            Dim p = TryCast(f, pmsCommonNet4.Criteria.SK_FrmCusparty)
                            If p Is Nothing Then Return False
                            p.MSHFlexGrid1.Row = 2
                            ' Only row 2 (SURESH) is ticked, which later reads back as 0,1,0.
                            Sk_ModCusparty.SK_CuspartyMultiSelection(p, 32, p.MSHFlexGrid1, 0)
                            p.Text1.Text = "ALL BRANCHES"
                            p.Check1.Checked = True
                            p.BtnOk.PerformClick()
                            Return True
                        End Function)
                ' Stores the choices just made for LOAN REGISTER, picker 1.
                Sk_ModCusparty.Sk_SaveCuspartyDefault("LOAN REGISTER", 1, 1, 0, 0, 0)
                ' One row holds the report, picker number, ticks, text and check state.
                Assert.Equal({"LOAN REGISTER 1 0,1,0 ALL BRANCHES True"}, TestDb.Lines(db.Table("SELECT reportname, cuspartyno, grid1, textvalue, checkbox FROM cusparty")))
                Dim restored As String = ""
                open(1, Function(f)
                            Dim p = TryCast(f, pmsCommonNet4.Criteria.SK_FrmCusparty)
                            If p Is Nothing Then Return False
                            ' Column 1 of rows 1 to 3 holds each row's tick.
                            restored = String.Join(",", Enumerable.Range(1, 3).Select(Function(r) p.MSHFlexGrid1.get_TextMatrix(r, 1))) & " " & p.Text1.Text & " " & p.Check1.Checked
                            p.BtnOk.PerformClick()
                            Return True
                        End Function)
                Assert.Equal("0,1,0 ALL BRANCHES True", restored)
                ' Three grids with auto-resize: grid 2 takes the right column at full height, and
                ' grids 1 and 3 stay left of it.
                Dim bounds As Rectangle() = Nothing
                Using New Dialogs(DialogResult.OK, Function(f)
                                                       Dim p = TryCast(f, pmsCommonNet4.Criteria.SK_FrmCusparty)
                                                       If p Is Nothing Then Return False
                                                       bounds = {p.MSHFlexGrid1.Bounds, p.MSHFlexGrid2.Bounds, p.MSHFlexGrid3.Bounds}
                                                       p.BtnOk.PerformClick()
                                                       Return True
                                                   End Function)
                    Dim q As String = "Select pname, pcode from party order by pcode", c = PmsLoanV4Global.G_con
                    Sk_ModCusparty.Sk_LoadCusparty(q, 0, "PARTY,PCODE", "3000,800", "1,1", 1, c, P_AutoResize:=1, P_RSql2:=q, P_Header2:="PARTY,PCODE", P_ColWidth2:="3000,800", P_Align2:="1,1", P_SelType2:=1, P_Cnn2:=c,
                                                   P_RSql3:=q, P_Header3:="PARTY,PCODE", P_ColWidth3:="3000,800", P_Align3:="1,1", P_SelType3:=1, P_Cnn3:=c)
                End Using
                ' Neither left grid overlaps grid 2, which has the asserted height.
                Assert.Equal({False, False, 313}, {bounds(0).IntersectsWith(bounds(1)), bounds(2).IntersectsWith(bounds(1)), bounds(1).Height})
            End Using
        End Using
    End Sub
End Class

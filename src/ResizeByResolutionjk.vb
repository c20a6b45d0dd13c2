' Scales a WinForms form to the primary screen when a database parameter turns full-screen mode
' on. ResizeSelectionFormjk is the entry point. On its first call it reads the FULLSCREEN row
' through CheckFullScreen into the module flags. Then, on screens wider than 1366 pixels, it
' computes horizontal and vertical factors against a 1366 by 786 baseline and hands them to one of
' two walkers. Resize_For_Resolution lets the form autoscale from an enlarged font and measures
' the real factors from how its first control grew; Resize_For_ResolutionFull multiplies every
' position, size and font directly and recurses into TabControls. All four routines resume past a
' failing statement, so one bad control is skipped instead of ending the pass.
#If DEBUG Then
Imports Pmsv6
#Else

#End If

Namespace pmsCommonNet4
Module ResizeByResolutionjk
    ''' <summary>
    ''' Starts True so the first ResizeSelectionFormjk call runs the database lookup. It is cleared
    ''' right after that lookup, so later calls reuse the cached flags unless something sets it back
    ''' to True.
    ''' </summary>
    Public FullScreenChk As Boolean = True
    ''' <summary>
    ''' Set by CheckFullScreen; while False, ResizeSelectionFormjk returns without touching the
    ''' form.
    ''' </summary>
    Public PMSFullScreen As Boolean
    ''' <summary>
    ''' Only meaningful when PMSFullScreen is True. It picks Resize_For_Resolution over
    ''' Resize_For_ResolutionFull and makes the design offsets below shrink the 1366 by 786
    ''' baseline.
    ''' </summary>
    Public PMSFullScreenFill As Boolean
    ''' <summary>
    ''' Read from the FULLSCREEN parameter row; in fill mode they are subtracted from the baseline
    ''' width and height, which enlarges the scale factors.
    ''' </summary>
    Public PmsDesignX, PmsDesignY As Double
    ''' <summary>
    ''' ResizeSelectionFormjk sets this just before calling a walker. The walkers read it, together
    ''' with onlyGrid being False, to decide whether to rescale the outer control itself.
    ''' </summary>
    Public Reposition As Boolean
    ''' <summary>
    ''' Untyped, so these hold Object values: the primary screen width and height recorded by the
    ''' last resize that passed the width test.
    ''' </summary>
    Public KScreenX, KScreenY
    ''' <summary>
    ''' Loads the full-screen flags and design offsets from the first row whose FieldName1 is
    ''' FULLSCREEN. If no connection string can be found, it exits before touching the flags, so
    ''' they keep their current values (False on first use).
    ''' </summary>
    Private Sub CheckFullScreen()
        On Error Resume Next
        Dim i As Integer = 0
        Dim strSQL As String = String.Empty
        Dim rd As ADODB.Recordset
        Dim cn As ADODB.Connection
        rd = New ADODB.Recordset
        cn = New ADODB.Connection

        ' When no connection string is cached yet, this borrows the one from the global connection
        ' object and stores it in Common.ADOStrcnn, so later calls skip this step.
        If Common.ADOStrcnn = String.Empty Then
            If PmsLoanV4Global.G_con Is Nothing Then Exit Sub
            If PmsLoanV4Global.G_con.ConnectionString <> String.Empty Then
                Common.ADOStrcnn = PmsLoanV4Global.G_con.ConnectionString
            End If
            If Common.ADOStrcnn = String.Empty Then Exit Sub
        End If

        cn.Open(Common.ADOStrcnn)

        i = 0
        ' UCASE on the stored name makes the match case-insensitive. Only the first matching row
        ' is read below.
        strSQL = "select * from parameter2 where UCASE(FieldName1)='" & "FULLSCREEN" & "'"
        ' A static cursor reports a real RecordCount, while a forward-only one reports -1, which
        ' the count test below would treat as no row.
        rd.Open(strSQL, cn, ADODB.CursorTypeEnum.adOpenStatic)
        ' If the open or the query failed, reading RecordCount raises too, and Resume Next leaves
        ' i at 0. The else branch then switches full-screen off.
        i = rd.RecordCount
        If i > 0 Then
            ' FieldValue1 maps as follows: 0 turns both flags off, 2 turns on full-screen with
            ' fill, and any other value, such as 1, turns on full-screen without fill.
            If rd.Fields("FieldValue1").Value = 0 Then
                PMSFullScreen = False
                PMSFullScreenFill = False
            Else
                If rd.Fields("FieldValue1").Value = 2 Then
                    PMSFullScreen = True
                    PMSFullScreenFill = True
                Else
                    PMSFullScreen = True
                    PMSFullScreenFill = False
                End If

            End If
            ' The column names are used exactly as the table spells them. The offsets are only
            ' assigned when a row exists; otherwise they keep their previous values, 0 at start.
            PmsDesignY = rd.Fields("FiledValue2").Value
            PmsDesignX = rd.Fields("FiledUsedName").Value
        Else
            PMSFullScreen = False
            PMSFullScreenFill = False
        End If
        If Not rd Is Nothing Then
            rd.Close()
        End If
        cn.Close()

    End Sub
    ''' <summary>
    ''' Entry point for resizing a form. lessW and lessH add back width and height to the baseline
    ''' in fill mode, which lowers the factors for forms that should stay smaller. onlyGrid limits
    ''' the walkers to grid column widths.
    ''' </summary>
    Public Sub ResizeSelectionFormjk(ByRef asFrm As Form, Optional ByVal onlyGrid As Boolean = False, Optional ByVal lessW As Integer = 0, Optional ByVal lessH As Integer = 0)
        On Error Resume Next
        Dim idx As Object = 0
        ' Clearing the guard after the call means the parameter table is queried once, even when
        ' the lookup found nothing.
        If FullScreenChk = True Then
            CheckFullScreen()
            FullScreenChk = False
        End If
        If PMSFullScreen Then
            Dim Xkoef, Ykoef As Double
            Dim xL, yL As Double
            Dim usedX, usedY As Double
            Dim Widen As Boolean
            Dim TwX, TwY As Double
            ' And binds tighter than Or, so the whole test reduces to width > 1366; height is
            ' never checked. On a screen 1366 or fewer pixels wide, nothing is resized.
            If Screen.PrimaryScreen.Bounds.Width > 1366 And Screen.PrimaryScreen.Bounds.Height > 786 Or Screen.PrimaryScreen.Bounds.Width > 1366 Then
                ' Design baseline in pixels. The factors are screen size divided by this.
                usedX = 1366
                usedY = 786
                ' Example: PmsDesignX 100, PmsDesignY 50, lessW and lessH 0 give a baseline of
                ' 1266 by 736. On 1920 by 1080, that is Xkoef ≈ 1.517 and Ykoef ≈ 1.467.
                If PMSFullScreenFill Then
                    usedX -= PmsDesignX
                    usedY -= PmsDesignY
                    usedX += lessW
                    usedY += lessH
                End If

                ' Must be set before dispatch; otherwise neither walker rescales the form's own
                ' size or autoscales its font.
                Reposition = True
                Widen = False
                TwX = VB6.TwipsPerPixelX
                TwY = VB6.TwipsPerPixelY
                yL = Screen.PrimaryScreen.Bounds.Height
                xL = Screen.PrimaryScreen.Bounds.Width
                KScreenX = xL
                KScreenY = yL
                ' Without fill on a 1920 by 1080 screen: Xkoef = 1920/1366 ≈ 1.406 and Ykoef =
                ' 1080/786 ≈ 1.374.
                Xkoef = xL / usedX
                Ykoef = yL / usedY
                ' idx is 0, which tells Resize_For_ResolutionFull that it is starting at the form
                ' and must walk its children.
                If Not onlyGrid Then
                    If PMSFullScreenFill Then
                        Resize_For_Resolution(Xkoef, Ykoef, asFrm, idx)
                    Else
                        Resize_For_ResolutionFull(Xkoef, Ykoef, asFrm, idx)
                    End If
                Else
                    If PMSFullScreenFill Then
                        Resize_For_Resolution(Xkoef, Ykoef, asFrm, idx, True)
                    Else
                        Resize_For_ResolutionFull(Xkoef, Ykoef, asFrm, idx, True)
                    End If
                End If
            End If
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Fill-mode walker. It first enlarges the form font and lets WinForms autoscale the layout. It
    ''' then takes the effective factors from control 0's growth rather than from SFX and SFY. Only
    ''' fonts and grid internals are adjusted afterwards; GroupBoxes and Panels themselves are never
    ''' resized here.
    ''' </summary>
    Public Sub Resize_For_Resolution(ByVal SFX As Double, ByVal SFY As Double, ByRef myform As Form, ByRef Wctl As Object, Optional ByVal onlyGrid As Boolean = False)
        ' Any failing statement jumps to L2, which resumes at the statement after it, so a control
        ' that rejects a size or font is left as it was and the loop goes on.
        On Error GoTo L2
        Dim I, J, K, L As Integer
        ' These defaults stay in force when Reposition is off or onlyGrid is set, because the
        ' autoscale block below is then skipped.
        Dim ScH As Double = SFY, ScW As Double = SFX
        Dim SF As Single = (SFX + SFY) / 2
        Dim Hgn, Wdn As Double
        Dim frm As Form
        frm = myform
        If Reposition And onlyGrid = False Then
            If KScreenX = 1024 And KScreenY = 768 Then
                Hgn = frm.Height
                Wdn = frm.Width
            Else
                If KScreenX = 800 And KScreenY = 600 Then
                    Hgn = frm.Height
                    Wdn = frm.Width
                Else
                    Hgn = frm.Height
                    Wdn = frm.Width
                End If
            End If

            Dim DesN As Size
            ' Control 0's size is captured before the font change so it can be compared with its
            ' size after autoscaling.
            DesN = frm.Controls(0).Size
            frm.Font = New Font(frm.Font.FontFamily, frm.Font.Size * SF, frm.Font.Style) ' Font chnse size 
            ' Example: if control 0 was 200 by 100 and becomes 300 by 140, then ScW = 1.5, ScH =
            ' 1.4 and SF = 1.45. Those values, not SFX and SFY, drive the loops below.
            frm.PerformAutoScale() ' ReScale 
            ScH = frm.Controls(0).Size.Height / (DesN.Height)  ' will be > 1 if its the monitor or ReScale  height < Designtime hight 
            ScW = frm.Controls(0).Size.Width / (DesN.Width)  ' somthing like abouve
            ' A zero-sized control 0 yields NaN or 0 here. Falling back to 1 leaves that axis
            ' unscaled instead of collapsing every grid.
            If Double.IsNaN(ScH) Or ScH = 0 Then
                ScH = 1
            End If
            If Double.IsNaN(ScW) Or ScW = 0 Then
                ScW = 1
            End If
            SF = (ScW + ScH) / 2
            If Double.IsNaN(SF) Or SF = 0 Then
                SF = 1
            End If
        End If
        ' Visits the form's children, then the children of GroupBox or Panel containers, then one
        ' more nested level. Anything deeper is not reached.
        For K = 0 To frm.Controls.Count - 1 Step 1   ' Run all Controls in parent Form ( Level 1 )
            If TypeOf frm.Controls(K) Is GroupBox Or TypeOf frm.Controls(K) Is Panel Then   ' Groupbox,TapPage or  Panel
                With frm.Controls(K)
                    ' resize all controls in parent
                    For I = 0 To .Controls.Count - 1 Step 1   ' Run all Controls in GroupBox ,(TapPage ) (Level 2)
                        If TypeOf .Controls(I) Is GroupBox Or TypeOf .Controls(I) Is Panel Then
                            With .Controls(I)
                                For J = 0 To .Controls.Count - 1 Step 1   ' Run all Controls in the Group , ( level 3 )
                                    If Not onlyGrid Then
                                        ' Combo and text boxes only get a larger font here; their
                                        ' position and size come from the autoscale above.
                                        If TypeOf .Controls(J) Is ComboBox Then
                                            .Controls(J).Font = VB6.FontChangeSize(.Controls(J).Font, .Controls(J).Font.Size * SF)
                                        ElseIf TypeOf .Controls(J) Is TextBox Then
                                            .Controls(J).Font = VB6.FontChangeSize(.Controls(J).Font, .Controls(J).Font.Size * SF)
                                        ElseIf TypeOf .Controls(J) Is AxMSHierarchicalFlexGridLib.AxMSHFlexGrid Then
                                            Dim ctl As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
                                            ctl = CType(.Controls(J), AxMSHierarchicalFlexGridLib.AxMSHFlexGrid)
                                            For L = 0 To ctl.Cols - 1 Step 1
                                                ctl.set_ColWidth(L, ctl.get_ColWidth(L) * ScW)
                                            Next L
                                            For L = 0 To ctl.Rows - 1 Step 1
                                                ctl.set_RowHeight(L, ctl.get_RowHeight(L) * ScH)
                                            Next L
                                            .Controls(J).SetBounds(.Controls(J).Left * ScW, .Controls(J).Top * ScH, .Controls(J).Width * ScW, .Controls(J).Height * ScH)
                                            .Controls(J).Font = New Font(.Controls(J).Font.FontFamily, .Controls(J).Font.Size * SF, .Controls(J).Font.Style)
                                        ElseIf TypeOf .Controls(J) Is DataGridView Then
                                            Dim ctl As DataGridView
                                            ctl = .Controls(J)
                                            For L = 0 To ctl.ColumnCount - 1 Step 1
                                                ctl.Columns(L).Width = ctl.Columns(L).Width * ScW
                                            Next L
                                            ctl.ColumnHeadersHeight = ctl.ColumnHeadersHeight * ScH
                                            ctl.RowTemplate.Height = ctl.RowTemplate.Height * ScH
                                        ElseIf TypeOf .Controls(J) Is TabControl Then
                                            GoTo x3
                                        End If
                                    Else
                                        ' In grid-only mode, only flex grid column widths change.
                                        ' DataGridViews and all other controls are left untouched.
                                        If TypeOf .Controls(J) Is AxMSHierarchicalFlexGridLib.AxMSHFlexGrid Then
                                            Dim ctl As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
                                            ctl = CType(.Controls(J), AxMSHierarchicalFlexGridLib.AxMSHFlexGrid)
                                            For L = 0 To ctl.Cols - 1 Step 1
                                                ctl.set_ColWidth(L, ctl.get_ColWidth(L) * ScW)
                                            Next L
                                        ElseIf TypeOf .Controls(J) Is DataGridView Then
                                        End If

                                    End If
' Jump target for the TabControl case; reaching it simply moves on to the next control.
x3:
                                Next J
                                If Not onlyGrid Then


                                End If
                            End With
                        Else
                            If Not onlyGrid Then

                                If TypeOf .Controls(I) Is ComboBox Then
                                    .Controls(I).Font = VB6.FontChangeSize(.Controls(I).Font, .Controls(I).Font.Size * SF)
                                ElseIf TypeOf .Controls(I) Is TextBox Then
                                    .Controls(I).Font = VB6.FontChangeSize(.Controls(I).Font, .Controls(I).Font.Size * SF)
                                ElseIf TypeOf .Controls(I) Is AxMSHierarchicalFlexGridLib.AxMSHFlexGrid Then
                                    Dim ctl As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
                                    ctl = CType(.Controls(I), AxMSHierarchicalFlexGridLib.AxMSHFlexGrid)
                                    For L = 0 To ctl.Cols - 1 Step 1
                                        ctl.set_ColWidth(L, ctl.get_ColWidth(L) * ScW)
                                    Next L
                                    For L = 0 To ctl.Rows - 1 Step 1
                                        ctl.set_RowHeight(L, ctl.get_RowHeight(L) * ScH)
                                    Next L
                                    .Controls(I).Font = New Font(.Controls(I).Font.FontFamily, .Controls(I).Font.Size * SF, .Controls(I).Font.Style)
                                    .Controls(I).SetBounds(.Controls(I).Left * ScW, .Controls(I).Top * ScH, .Controls(I).Width * ScW, .Controls(I).Height * ScH)
                                ElseIf TypeOf .Controls(I) Is DataGridView Then
                                    Dim ctl As DataGridView
                                    ctl = .Controls(I)
                                    For L = 0 To ctl.ColumnCount - 1 Step 1
                                        ctl.Columns(L).Width = ctl.Columns(L).Width * ScW
                                    Next L
                                    ctl.ColumnHeadersHeight = ctl.ColumnHeadersHeight * ScH
                                    ctl.RowTemplate.Height = ctl.RowTemplate.Height * ScH
                                ElseIf TypeOf .Controls(I) Is TabControl Then
                                    GoTo x1

                                End If
                            Else
                                If TypeOf .Controls(I) Is AxMSHierarchicalFlexGridLib.AxMSHFlexGrid Then
                                    Dim ctl As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
                                    ctl = CType(.Controls(I), AxMSHierarchicalFlexGridLib.AxMSHFlexGrid)
                                    For L = 0 To ctl.Cols - 1 Step 1
                                        ctl.set_ColWidth(L, ctl.get_ColWidth(L) * ScW)
                                    Next L
                                ElseIf TypeOf .Controls(I) Is DataGridView Then
                                End If

                            End If
                        End If
x1:
                    Next I
                    If Not onlyGrid Then

                    End If
                End With
            Else
                If Not onlyGrid Then


                    If TypeOf frm.Controls(K) Is ComboBox Then
                        frm.Controls(K).Font = VB6.FontChangeSize(frm.Controls(K).Font, frm.Controls(K).Font.Size * SF)
                    ElseIf TypeOf frm.Controls(K) Is TextBox Then
                        frm.Controls(K).Font = VB6.FontChangeSize(frm.Controls(K).Font, frm.Controls(K).Font.Size * SF)
                    ElseIf TypeOf frm.Controls(K) Is AxMSHierarchicalFlexGridLib.AxMSHFlexGrid Then
                        Dim ctl As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
                        ctl = CType(frm.Controls(K), AxMSHierarchicalFlexGridLib.AxMSHFlexGrid)
                        For L = 0 To ctl.Cols - 1 Step 1
                            ctl.set_ColWidth(L, ctl.get_ColWidth(L) * ScW)
                        Next L
                        For L = 0 To ctl.Rows - 1 Step 1
                            ctl.set_RowHeight(L, ctl.get_RowHeight(L) * ScH)
                        Next L
                        frm.Controls(K).Font = New Font(frm.Controls(K).Font.FontFamily, frm.Controls(K).Font.Size * SF, frm.Controls(K).Font.Style)
                        frm.Controls(K).SetBounds(frm.Controls(K).Left * ScW, frm.Controls(K).Top * ScH, frm.Controls(K).Width * ScW, frm.Controls(K).Height * ScH)
                    ElseIf TypeOf frm.Controls(K) Is DataGridView Then
                        Dim ctl As DataGridView
                        ctl = CType(frm.Controls(K), DataGridView)
                        For L = 0 To ctl.ColumnCount - 1 Step 1
                            ctl.Columns(L).Width = ctl.Columns(L).Width * ScW
                        Next L
                        ctl.ColumnHeadersHeight = ctl.ColumnHeadersHeight * ScH
                        ctl.RowTemplate.Height = ctl.RowTemplate.Height * ScH
                    ElseIf TypeOf frm.Controls(K) Is TabControl Then
                        GoTo x2
                    End If

                End If
            End If
x2:
        Next K
        frm = Nothing

        Exit Sub
' Resume Next continues right after whichever statement failed, which can leave a control partly
' scaled, for example with columns widened but bounds unchanged.
L2:
        Resume Next

    End Sub
    ''' <summary>
    ''' Positions and sizes scale by SFX horizontally and SFY vertically, and fonts scale by the
    ''' mean of the two. The routine recurses into TabControls. When Reposition is set and onlyGrid
    ''' is not, each call also scales frm's own size from its current value, so running it twice on one form compounds
    ''' the scaling.
    ''' </summary>
    Public Sub Resize_For_ResolutionFull(ByVal SFX As Double, ByVal SFY As Double, ByRef myform As Control, ByRef Wctl As Object, Optional ByVal onlyGrid As Boolean = False)
        ' Errors resume at the next statement, as in Resize_For_Resolution. A failure inside a
        ' recursive call is handled there and does not stop the outer walk.
        On Error GoTo L0
        Dim I, J, K, L As Integer
        ' Fonts use the mean factor. With 1.406 and 1.374 that is about 1.39, so a 9-point font
        ' becomes about 12.5 points.
        Dim SF As Single = (SFX + SFY) / 2
        Dim hgn, Wdn As Double
        Dim frm As Control
        frm = myform

        ' Every call shown passes 0, so the children are always walked. A nonzero Wctl would skip
        ' straight to the final size step.
        If Wctl = 0 Then   ' In the Begining this is the Form otherwise is a Conrtol 
            For K = 0 To frm.Controls.Count - 1 Step 1   ' Run all Controls in parent Form ( Level 1 )
                ' TabPage derives from Panel, so when this routine recurses into a TabControl, its
                ' pages are handled here as level-one containers.
                If TypeOf frm.Controls(K) Is GroupBox Or TypeOf frm.Controls(K) Is Panel Then   ' Groupbox,TapPage or  Panel
                    With frm.Controls(K)
                        ' resize all controls in parent
                        For I = 0 To .Controls.Count - 1 Step 1   ' Run all Controls in GroupBox ,(TapPage ) (Level 2)
                            If TypeOf .Controls(I) Is GroupBox Or TypeOf .Controls(I) Is Panel Then
                                With .Controls(I)
                                    For J = 0 To .Controls.Count - 1 Step 1   ' Run all Controls in the Group , ( level 3 )
                                        If Not onlyGrid Then

                                            If TypeOf .Controls(J) Is ComboBox Then
                                                ' Only the ComboBox's left, top and width are
                                                ' scaled. Its height is left alone and follows from
                                                ' the font.
                                                .Controls(J).Left = .Controls(J).Left * SFX
                                                .Controls(J).Top = .Controls(J).Top * SFY
                                                .Controls(J).Width = .Controls(J).Width * SFX
                                                .Controls(J).Font = VB6.FontChangeSize(.Controls(J).Font, .Controls(J).Font.Size * SF)

                                            ElseIf TypeOf .Controls(J) Is TextBox Then
                                                .Controls(J).SetBounds(.Controls(J).Left * SFX, .Controls(J).Top * SFY, .Controls(J).Width * SFX, .Controls(J).Height * SFY)
                                                .Controls(J).Font = VB6.FontChangeSize(.Controls(J).Font, .Controls(J).Font.Size * SF)
                                            ElseIf TypeOf .Controls(J) Is AxMSHierarchicalFlexGridLib.AxMSHFlexGrid Then
                                                Dim ctl As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
                                                ctl = CType(.Controls(J), AxMSHierarchicalFlexGridLib.AxMSHFlexGrid)
                                                For L = 0 To ctl.Cols - 1 Step 1
                                                    ctl.set_ColWidth(L, ctl.get_ColWidth(L) * SFX)

                                                Next L
                                                For L = 0 To ctl.Rows - 1 Step 1
                                                    ctl.set_RowHeight(L, ctl.get_RowHeight(L) * SFY)
                                                Next L
                                                .Controls(J).SetBounds(.Controls(J).Left * SFX, .Controls(J).Top * SFY, .Controls(J).Width * SFX, .Controls(J).Height * SFY)
                                                .Controls(J).Font = VB6.FontChangeSize(.Controls(J).Font, .Controls(J).Font.Size * SF)
                                            ElseIf TypeOf .Controls(J) Is DataGridView Then
                                                Dim ctl As DataGridView
                                                ctl = CType(.Controls(J), DataGridView)
                                                For L = 0 To ctl.ColumnCount - 1 Step 1
                                                    ' Debug.Print writes the column width before
                                                    ' scaling, and only in debug builds; it has no
                                                    ' effect on the result.
                                                    Debug.Print(.Controls(J).Name & "- " & L & ": " & ctl.Columns(L).Width)
                                                    ctl.Columns(L).Width = ctl.Columns(L).Width * SFX
                                                Next L

                                                ctl.ColumnHeadersHeight = ctl.ColumnHeadersHeight * SFY
                                                ctl.RowTemplate.Height = ctl.RowTemplate.Height * SFY
                                                .Controls(J).SetBounds(.Controls(J).Left * SFX, .Controls(J).Top * SFY, .Controls(J).Width * SFX, .Controls(J).Height * SFY)

                                                .Controls(J).Font = VB6.FontChangeSize(.Controls(J).Font, .Controls(J).Font.Size * SF)

                                            ElseIf TypeOf .Controls(J) Is TabControl Then
                                                ' The recursion passes Wctl 0 and the default
                                                ' onlyGrid False. The TabControl's location is not
                                                ' scaled. Its size is scaled at the end of that call
                                                ' when Reposition is set, and its pages are walked
                                                ' as containers.
                                                Resize_For_ResolutionFull(SFX, SFY, .Controls(J), 0)
                                            Else
                                                .Controls(J).SetBounds(.Controls(J).Left * SFX, .Controls(J).Top * SFY, .Controls(J).Width * SFX, .Controls(J).Height * SFY)
                                                .Controls(J).Font = VB6.FontChangeSize(.Controls(J).Font, .Controls(J).Font.Size * SF)

                                            End If
                                        Else
                                            If TypeOf .Controls(J) Is AxMSHierarchicalFlexGridLib.AxMSHFlexGrid Then
                                                Dim ctl As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
                                                ctl = CType(.Controls(J), AxMSHierarchicalFlexGridLib.AxMSHFlexGrid)
                                                For L = 0 To ctl.Cols - 1 Step 1
                                                    Debug.Print(.Controls(J).Name & "- " & L & ": " & ctl.get_ColWidth(L))
                                                    ctl.set_ColWidth(L, ctl.get_ColWidth(L) * SFX)
                                                Next L

                                            ElseIf TypeOf .Controls(J) Is DataGridView Then
                                                Dim ctl As DataGridView
                                                ctl = CType(.Controls(J), DataGridView)
                                                For L = 0 To ctl.ColumnCount - 1 Step 1
                                                    Debug.Print(.Controls(J).Name & "- " & L & ": " & ctl.Columns(L).Width)
                                                    ctl.Columns(L).Width = ctl.Columns(L).Width * SFX
                                                Next L

                                            End If

                                        End If

                                    Next J
                                    ' The container is resized after its children. Child bounds
                                    ' are relative to the container, so scaling every level by the
                                    ' same factor keeps children in proportion. Children also get
                                    ' explicit fonts first, so the container's new font does not
                                    ' flow down onto them again.
                                    If Not onlyGrid Then
                                        .SetBounds(.Left * SFX, .Top * SFY, .Width * SFX, .Height * SFY)
                                        .Font = VB6.FontChangeSize(.Font, .Font.Size * SF)
                                    End If
                                End With
                            Else

                                ' UserControls at this level are skipped entirely, so their inner
                                ' layout and their own bounds keep their design values.
                                If TypeOf .Controls(I) Is UserControl Then
                                Else
                                    If Not onlyGrid Then

                                        If TypeOf .Controls(I) Is ComboBox Then
                                            .Controls(I).Left = .Controls(I).Left * SFX
                                            .Controls(I).Top = .Controls(I).Top * SFY
                                            .Controls(I).Width = .Controls(I).Width * SFX
                                            .Controls(I).Font = VB6.FontChangeSize(.Controls(I).Font, .Controls(I).Font.Size * SF)

                                        ElseIf TypeOf .Controls(I) Is TextBox Then
                                            .Controls(I).SetBounds(.Controls(I).Left * SFX, .Controls(I).Top * SFY, .Controls(I).Width * SFX, .Controls(I).Height * SFY)
                                            .Controls(I).Font = VB6.FontChangeSize(.Controls(I).Font, .Controls(I).Font.Size * SF)
                                        ElseIf TypeOf .Controls(I) Is AxMSHierarchicalFlexGridLib.AxMSHFlexGrid Then
                                            Dim ctl As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
                                            ctl = CType(.Controls(I), AxMSHierarchicalFlexGridLib.AxMSHFlexGrid)
                                            For L = 0 To ctl.Cols - 1 Step 1
                                                ctl.set_ColWidth(L, ctl.get_ColWidth(L) * SFX)
                                            Next L
                                            For L = 0 To ctl.Rows - 1 Step 1
                                                ctl.set_RowHeight(L, ctl.get_RowHeight(L) * SFY)
                                            Next L
                                            .Controls(I).SetBounds(.Controls(I).Left * SFX, .Controls(I).Top * SFY, .Controls(I).Width * SFX, .Controls(I).Height * SFY)
                                            .Controls(I).Font = VB6.FontChangeSize(.Controls(I).Font, .Controls(I).Font.Size * SF)

                                        ElseIf TypeOf .Controls(I) Is DataGridView Then
                                            Dim ctl As DataGridView
                                            ctl = CType(.Controls(I), DataGridView)
                                            For L = 0 To ctl.ColumnCount - 1 Step 1
                                                Debug.Print(.Controls(I).Name & "- " & L & ": " & ctl.Columns(L).Width)
                                                ctl.Columns(L).Width = ctl.Columns(L).Width * SFX
                                            Next L

                                            ctl.ColumnHeadersHeight = ctl.ColumnHeadersHeight * SFY
                                            ctl.RowTemplate.Height = ctl.RowTemplate.Height * SFY
                                            .Controls(I).SetBounds(.Controls(I).Left * SFX, .Controls(I).Top * SFY, .Controls(I).Width * SFX, .Controls(I).Height * SFY)
                                            .Controls(I).Font = VB6.FontChangeSize(.Controls(I).Font, .Controls(I).Font.Size * SF)
                                        ElseIf TypeOf .Controls(I) Is TabControl Then
                                            Resize_For_ResolutionFull(SFX, SFY, .Controls(I), 0)
                                        Else
                                            .Controls(I).SetBounds(.Controls(I).Left * SFX, .Controls(I).Top * SFY, .Controls(I).Width * SFX, .Controls(I).Height * SFY)
                                            .Controls(I).Font = VB6.FontChangeSize(.Controls(I).Font, .Controls(I).Font.Size * SF)


                                        End If


                                    Else
                                        ' In grid-only mode, only column widths scale. Row
                                        ' heights, bounds, fonts and containers stay as they are.
                                        If TypeOf .Controls(I) Is AxMSHierarchicalFlexGridLib.AxMSHFlexGrid Then
                                            Dim ctl As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
                                            ctl = CType(.Controls(I), AxMSHierarchicalFlexGridLib.AxMSHFlexGrid)
                                            For L = 0 To ctl.Cols - 1 Step 1
                                                Debug.Print(.Controls(I).Name & "- " & L & ": " & ctl.get_ColWidth(L))
                                                ctl.set_ColWidth(L, ctl.get_ColWidth(L) * SFX)
                                            Next L

                                        ElseIf TypeOf .Controls(I) Is DataGridView Then
                                            Dim ctl As DataGridView
                                            ctl = CType(.Controls(I), DataGridView)
                                            For L = 0 To ctl.ColumnCount - 1 Step 1
                                                Debug.Print(.Controls(I).Name & "- " & L & ": " & ctl.Columns(L).Width)
                                                ctl.Columns(L).Width = ctl.Columns(L).Width * SFX
                                            Next L


                                        End If

                                    End If
                                End If
                            End If
                        Next I
                        ' The level-one container is scaled last, after everything inside it.
                        If Not onlyGrid Then
                            .SetBounds(.Left * SFX, .Top * SFY, .Width * SFX, .Height * SFY)
                            .Font = VB6.FontChangeSize(.Font, .Font.Size * SF)
                        End If
                    End With
                Else
                    ' As at level two, a UserControl directly on the form is left untouched.
                    If TypeOf frm.Controls(K) Is UserControl Then
                    Else
                        If Not onlyGrid Then

                            If TypeOf frm.Controls(K) Is ComboBox Then
                                frm.Controls(K).Left = frm.Controls(K).Left * SFX
                                frm.Controls(K).Top = frm.Controls(K).Top * SFY
                                frm.Controls(K).Width = frm.Controls(K).Width * SFX
                                frm.Controls(K).Font = VB6.FontChangeSize(frm.Controls(K).Font, frm.Controls(K).Font.Size * SF)

                            ElseIf TypeOf frm.Controls(K) Is TextBox Then
                                frm.Controls(K).SetBounds(frm.Controls(K).Left * SFX, frm.Controls(K).Top * SFY, frm.Controls(K).Width * SFX, frm.Controls(K).Height * SFY)
                                frm.Controls(K).Font = VB6.FontChangeSize(frm.Controls(K).Font, frm.Controls(K).Font.Size * SF)
                            ElseIf TypeOf frm.Controls(K) Is AxMSHierarchicalFlexGridLib.AxMSHFlexGrid Then
                                Dim ctl As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
                                ctl = CType(frm.Controls(K), AxMSHierarchicalFlexGridLib.AxMSHFlexGrid)
                                For L = 0 To ctl.Cols - 1 Step 1
                                    ctl.set_ColWidth(L, ctl.get_ColWidth(L) * SFX)
                                Next L
                                For L = 0 To ctl.Rows - 1 Step 1
                                    ctl.set_RowHeight(L, ctl.get_RowHeight(L) * SFY)
                                Next L
                                frm.Controls(K).SetBounds(frm.Controls(K).Left * SFX, frm.Controls(K).Top * SFY, frm.Controls(K).Width * SFX, frm.Controls(K).Height * SFY)
                                frm.Controls(K).Font = VB6.FontChangeSize(frm.Controls(K).Font, frm.Controls(K).Font.Size * SF)

                            ElseIf TypeOf frm.Controls(K) Is DataGridView Then
                                Dim ctl As DataGridView
                                ctl = CType(frm.Controls(K), DataGridView)
                                For L = 0 To ctl.ColumnCount - 1 Step 1
                                    Debug.Print(frm.Controls(K).Name & "- " & L & ": " & ctl.Columns(L).Width)
                                    ctl.Columns(L).Width = ctl.Columns(L).Width * SFX
                                Next L

                                ctl.ColumnHeadersHeight = ctl.ColumnHeadersHeight * SFY
                                ctl.RowTemplate.Height = ctl.RowTemplate.Height * SFY
                                frm.Controls(K).SetBounds(frm.Controls(K).Left * SFX, frm.Controls(K).Top * SFY, frm.Controls(K).Width * SFX, frm.Controls(K).Height * SFY)
                                frm.Controls(K).Font = VB6.FontChangeSize(frm.Controls(K).Font, frm.Controls(K).Font.Size * SF)

                            ElseIf TypeOf frm.Controls(K) Is TabControl Then
                                Resize_For_ResolutionFull(SFX, SFY, frm.Controls(K), 0)
                            Else
                                frm.Controls(K).SetBounds(frm.Controls(K).Left * SFX, frm.Controls(K).Top * SFY, frm.Controls(K).Width * SFX, frm.Controls(K).Height * SFY)
                                frm.Controls(K).Font = VB6.FontChangeSize(frm.Controls(K).Font, frm.Controls(K).Font.Size * SF)

                            End If
                        End If
                    End If
                End If
            Next K
        End If

        ' Rescales the control passed in, which is the form on the first call and a TabControl on
        ' recursive calls. The size is computed from its current size, so the three screen-size
        ' branches all read the same values.
        If Reposition And onlyGrid = False Then
            If KScreenX = 1024 And KScreenY = 768 Then
                hgn = frm.Height
                Wdn = frm.Width
            Else
                If KScreenX = 800 And KScreenY = 600 Then
                    hgn = frm.Height
                    Wdn = frm.Width
                Else
                    hgn = frm.Height
                    Wdn = frm.Width
                End If
            End If
            ' Example: a 1000 by 600 form with factors 1.406 and 1.374 becomes about 1406 by 824.
            ' The doubles are rounded to whole pixels when converted for Size.
            frm.Size = New Size(Wdn * SFX, hgn * SFY)
        End If
        frm = Nothing
        Exit Sub
' Same statement-level resumption as L2: the walk continues past any control that throws.
L0:
        Resume Next
    End Sub
End Module
End Namespace

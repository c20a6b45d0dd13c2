' Builds and shows a modal selection dialog on one shared form with up to four flex grids, each
' filled from a database query or from a comma-separated item list. Each grid uses column 0 for a
' Wingdings glyph, a hidden column 1 for a 0/1 selection flag, and column 2 onward for data.
' Sk_LoadCusparty recreates the form, calls Sk_PrepareCuspartyGrid for each requested grid, and
' can then restore saved choices through Sk_GetCuspartyDefault before ShowDialog. Saved choices
' round-trip through the Cusparty table as comma lists of row flags, written by
' Sk_SaveCuspartyDefault. Key, search and filter helpers change those flags and rows on a given
' grid.
Option Strict Off
Option Explicit On

Imports MSHierarchicalFlexGridLib


Namespace pmsCommonNet4
Module Sk_ModCusparty
    ''' <summary>
    ''' Starts as a new form when the module loads, and Sk_LoadCusparty disposes and replaces it on
    ''' every call. The defaults, save and prepare functions reach the form through this field, so
    ''' they act on whichever instance was created last.
    ''' </summary>
    Public SK_FrmCusparty As New SK_FrmCusparty

    ''' <summary>
    ''' For each grid N, P_RSqlN is a query when P_SqlTypeN is 0 and a comma item list otherwise.
    ''' P_SelTypeN above 0 shows the grid: 1 lets rows toggle one by one, and other values make a
    ''' pick exclusive. The P_Get...Def flags choose which saved parts are restored from Cusparty
    ''' under P_ReportName and P_CuspartyNo.
    ''' </summary>
    Public Function Sk_LoadCusparty(ByVal P_RSql1 As String, ByVal P_SqlType1 As Long, _
                                    ByVal P_Header1 As String, ByVal P_ColWidth1 As String, _
                                    ByVal P_Align1 As String, ByVal P_SelType1 As Long, _
                                    ByVal P_Cnn1 As ADODB.Connection, _
                                    Optional ByVal P_AutoResize As Long = 0, Optional ByVal P_Txthead As String = "", Optional ByVal P_ChkBoxCap As String = "",
                                    Optional ByVal P_RSql2 As String = "", Optional ByVal P_SqlType2 As Long = 0, _
                                    Optional ByVal P_Header2 As String = "", Optional ByVal P_ColWidth2 As String = "", _
                                    Optional ByVal P_Align2 As String = "", Optional ByVal P_SelType2 As Long = 0, _
                                    Optional ByVal P_Cnn2 As ADODB.Connection = Nothing, _
                                    Optional ByVal P_RSql3 As String = "", Optional ByVal P_SqlType3 As Long = 0, _
                                    Optional ByVal P_Header3 As String = "", Optional ByVal P_ColWidth3 As String = "", _
                                    Optional ByVal P_Align3 As String = "", Optional ByVal P_SelType3 As Long = 0, _
                                    Optional ByVal P_Cnn3 As ADODB.Connection = Nothing, _
                                    Optional ByVal P_RSql4 As String = "", Optional ByVal P_SqlType4 As Long = 0, _
                                    Optional ByVal P_Header4 As String = "", Optional ByVal P_ColWidth4 As String = "", _
                                    Optional ByVal P_Align4 As String = "", Optional ByVal P_SelType4 As Long = 0, _
                                    Optional ByVal P_Cnn4 As ADODB.Connection = Nothing, Optional ByVal P_ReportName As String = "", _
                                    Optional ByVal P_CuspartyNo As Long = 0, _
                                    Optional ByVal P_GetGrid1Def As Long = 0, Optional ByVal P_GetGrid2Def As Long = 0, _
                                    Optional ByVal P_GetGrid3Def As Long = 0, Optional ByVal P_GetGrid4Def As Long = 0, _
                                    Optional ByVal P_GetTextDef As Long = 0, Optional ByVal P_GetCheckDef As Long = 0, _
                                    Optional CheckCheckBox1 As Boolean = False, _
                                    Optional ReportTitle As String = "Select The Range", _
                                    Optional textBoxValue As String = "", _
                                    Optional ChkBox2Cap As String = "", _
                                    Optional CheckCheckBox2 As Boolean = False) As Long

        ' Errors in this function are skipped and execution goes on with the next statement, so a
        ' failing query leaves its grid partly filled while the dialog still opens.
        On Error Resume Next

        ' Disposing and recreating gives each call a fresh form, so grid contents, captions and
        ' check states from an earlier call do not carry over.
        If SK_FrmCusparty IsNot Nothing Then
            SK_FrmCusparty.Dispose()
        End If
        SK_FrmCusparty = New SK_FrmCusparty()

        With SK_FrmCusparty
            ' A saved default can replace textBoxValue later, when P_GetTextDef is positive and
            ' the stored text is not empty.
            .Text1.Text = textBoxValue
            .Label1.Text = ReportTitle
            .cbCheckReject.Checked = False
            ' vColN receives the starting row returned for grid N, which is 0 when the grid has no
            ' |CURP| item.
            Dim vCol1 As Long, vCol2 As Long, vCol3 As Long, vCol4 As Long


            Dim vTemp1 As Object, vRSql1 As Object
            Dim vTemp2 As Object, vRSql2 As Object
            Dim vTemp3 As Object, vRSql3 As Object
            Dim vTemp4 As Object, vRSql4 As Object

            ' vRowCount counts the grids actually shown, and that count picks the layout below.
            Dim vRowCount As Object
            Dim vDefCount As Object


            vCol1 = 0
            vCol2 = 0
            vCol3 = 0
            vCol4 = 0
            .Label5.Text = ""


            ' All optional parts start hidden, and each block below shows only what its arguments
            ' ask for.
            .MSHFlexGrid1.Visible = False
            .MSHFlexGrid2.Visible = False
            .MSHFlexGrid3.Visible = False
            .MSHFlexGrid4.Visible = False

            .Label2.Visible = False
            .Text1.Visible = False
            .Check1.Visible = False
            .Check2.Visible = False


            ' Default quadrant layout: grids 1 and 2 sit on top at 193 high, grids 3 and 4 below
            ' at 117 high, the left column at x 5 and the right at x 273. The resize branch below
            ' changes this only when P_AutoResize is positive.
            .MSHFlexGrid1.Size = New System.Drawing.Size(265, 193)
            .MSHFlexGrid1.Location = New System.Drawing.Point(5, 26)

            .MSHFlexGrid2.Size = New System.Drawing.Size(265, 193)
            .MSHFlexGrid2.Location = New System.Drawing.Point(273, 26)

            .MSHFlexGrid3.Size = New System.Drawing.Size(265, 117)
            .MSHFlexGrid3.Location = New System.Drawing.Point(5, 222)

            .MSHFlexGrid4.Size = New System.Drawing.Size(265, 117)
            .MSHFlexGrid4.Location = New System.Drawing.Point(273, 222)


            ' Grids are prepared from 4 down to 1, and each block runs only when that grid's
            ' selection type is positive, so a zero or omitted P_SelTypeN leaves the grid hidden.
            If Val(P_SelType4) > 0 Then
                '1st Line Of P_RSql4 Is Grid Label Incase Sql Is From Database
                If P_SqlType4 = 0 Then
                    ' Example: "SELECT Code FROM T::Branch" splits into the query "SELECT Code
                    ' FROM T", kept in LblGrid4.Tag, and the caption "Branch". Without "::", only
                    ' the query is kept and the caption is left as it was.
                    vTemp4 = Split(P_RSql4, "::", -1)
                    vRSql4 = vTemp4(0)
                    .LblGrid4.Tag = vRSql4
                    If UBound(vTemp4) >= 1 Then
                        .LblGrid4.Text = vTemp4(1)
                    End If
                Else
                    vRSql4 = P_RSql4
                End If

                ' For a list grid the return is the row of the item marked |CURP|, and otherwise
                ' it is 0; it is used further down as the grid's starting row.
                vCol4 = Sk_PrepareCuspartyGrid(.MSHFlexGrid4, vRSql4, P_SqlType4, P_Header4, P_ColWidth4, _
                                   P_Align4, P_SelType4, P_Cnn4, 4)
                vRowCount = Val(vRowCount) + 1
                .lblCon4.Text = P_Cnn4.ConnectionString
            End If

            If Val(P_SelType3) > 0 Then
                If P_SqlType3 = 0 Then
                    vTemp3 = Split(P_RSql3, "::", -1)
                    vRSql3 = vTemp3(0)
                    .LblGrid3.Tag = vRSql3
                    If UBound(vTemp3) >= 1 Then
                        .LblGrid3.Text = vTemp3(1)
                    End If
                Else
                    vRSql3 = P_RSql3
                End If

                vCol3 = Sk_PrepareCuspartyGrid(.MSHFlexGrid3, vRSql3, P_SqlType3, P_Header3, P_ColWidth3, _
                                               P_Align3, P_SelType3, P_Cnn3, 3)

                vRowCount = Val(vRowCount) + 1
                .lblCon3.Text = P_Cnn3.ConnectionString
            End If

            If Val(P_SelType2) > 0 Then
                If P_SqlType2 = 0 Then
                    vTemp2 = Split(P_RSql2, "::", -1)
                    vRSql2 = vTemp2(0)
                    .LblGrid2.Tag = vRSql2
                    If UBound(vTemp2) >= 1 Then
                        .LblGrid2.Text = vTemp2(1)
                    End If
                Else
                    vRSql2 = P_RSql2
                End If

                vCol2 = Sk_PrepareCuspartyGrid(.MSHFlexGrid2, vRSql2, P_SqlType2, P_Header2, P_ColWidth2, _
                                               P_Align2, P_SelType2, P_Cnn2, 2)
                vRowCount = Val(vRowCount) + 1
                .lblCon2.Text = P_Cnn2.ConnectionString
            End If


            ' Grid 1 is prepared last, and P_Cnn1 is the only connection passed as a required
            ' parameter.
            If Val(P_SelType1) > 0 Then
                If P_SqlType1 = 0 Then
                    vTemp1 = Split(P_RSql1, "::", -1)
                    vRSql1 = vTemp1(0)
                    .LblGrid1.Tag = vRSql1
                    If UBound(vTemp1) >= 1 Then
                        .LblGrid1.Text = vTemp1(1)
                    End If
                Else
                    vRSql1 = P_RSql1
                End If

                vCol1 = Sk_PrepareCuspartyGrid(.MSHFlexGrid1, vRSql1, P_SqlType1, P_Header1, P_ColWidth1, _
                                    P_Align1, P_SelType1, P_Cnn1, 1)

                vRowCount = Val(vRowCount) + 1

                .lblCon1.Text = P_Cnn1.ConnectionString
            End If

            ' When exactly one grid is shown, it takes the whole 533 by 313 area at the top-left,
            ' whatever its number. Example: with only P_SelType3 positive, grid 3 moves from
            ' (5,222) up to (5,26).
            If Val(vRowCount) = 1 And P_AutoResize > 0 Then

                If Val(P_SelType1) > 0 Then
                    .MSHFlexGrid1.Size = New System.Drawing.Size(533, 313)
                    .MSHFlexGrid1.Location = New System.Drawing.Point(5, 26)
                End If

                If Val(P_SelType2) > 0 Then
                    .MSHFlexGrid2.Size = New System.Drawing.Size(533, 313)
                    .MSHFlexGrid2.Location = New System.Drawing.Point(5, 26)
                End If

                If Val(P_SelType3) > 0 Then
                    .MSHFlexGrid3.Size = New System.Drawing.Size(533, 313)
                    .MSHFlexGrid3.Location = New System.Drawing.Point(5, 26)
                End If

                If Val(P_SelType4) > 0 Then
                    .MSHFlexGrid4.Size = New System.Drawing.Size(533, 313)
                    .MSHFlexGrid4.Location = New System.Drawing.Point(5, 26)
                End If
            Else
                ' Grids 1 and 2 side by side become full height, and grids 1 and 3 stacked become
                ' full width. When grids 1, 2 and 3 are all shown, the second block runs last and
                ' keeps grids 1 and 3 in the left column beside the full-height grid 2.
                If Val(vRowCount) <= 3 And P_AutoResize > 0 Then

                    ' This branch is reached with two or three grids shown, or none. With all four
                    ' shown the count is 4, so the quadrant layout stays. Pairs not handled here,
                    ' such as grids 2 and 4 alone, also keep the quadrant sizes.
                    If Val(P_SelType1) > 0 And Val(P_SelType2) > 0 Then
                        .MSHFlexGrid1.Size = New System.Drawing.Size(265, 313)
                        .MSHFlexGrid1.Location = New System.Drawing.Point(5, 26)
                        .MSHFlexGrid2.Size = New System.Drawing.Size(265, 313)
                        .MSHFlexGrid2.Location = New System.Drawing.Point(273, 26)
                    End If

                    If Val(P_SelType1) > 0 And Val(P_SelType3) > 0 Then
                        ' Example: with grids 1 and 3 only, both get width 533 and span both
                        ' columns. If grid 2 is also shown, the width stays 265 so grid 2 keeps
                        ' the right column.
                        .MSHFlexGrid1.Size = New System.Drawing.Size(IIf(Val(P_SelType2) > 0, 265, 533), 193)
                        .MSHFlexGrid1.Location = New System.Drawing.Point(5, 26)
                        .MSHFlexGrid3.Size = New System.Drawing.Size(IIf(Val(P_SelType2) > 0, 265, 533), 117)
                        .MSHFlexGrid3.Location = New System.Drawing.Point(5, 222)
                    End If
                End If
            End If



            ' Each grid's current cell goes to column 2, the first data column after the glyph and
            ' flag columns. It lands on the |CURP| row when one was returned, and otherwise on row
            ' 1.
            If Val(P_SelType4) > 0 Then
                If Val(vCol4) > 0 Then
                    .MSHFlexGrid4.Row = Val(vCol4)
                    .MSHFlexGrid4.Col = 2
                Else
                    .MSHFlexGrid4.Row = 1
                    .MSHFlexGrid4.Col = 2
                End If
            End If


            If Val(P_SelType3) > 0 Then
                If Val(vCol3) > 0 Then
                    .MSHFlexGrid3.Row = Val(vCol3)
                    .MSHFlexGrid3.Col = 2
                Else
                    .MSHFlexGrid3.Row = 1
                    .MSHFlexGrid3.Col = 2
                End If
            End If

            If Val(P_SelType2) > 0 Then
                If Val(vCol2) > 0 Then
                    .MSHFlexGrid2.Row = Val(vCol2)
                    .MSHFlexGrid2.Col = 2
                Else
                    .MSHFlexGrid2.Row = 1
                    .MSHFlexGrid2.Col = 2
                End If
            End If

            If Val(P_SelType1) > 0 Then
                If Val(vCol1) > 0 Then
                    .MSHFlexGrid1.Row = Val(vCol1)
                    .MSHFlexGrid1.Col = 2
                Else
                    .MSHFlexGrid1.Row = 1
                    .MSHFlexGrid1.Col = 2
                End If
            End If

            '----------
            If LTrim(RTrim(P_ChkBoxCap)) <> "" Then
                ' A blank or whitespace-only caption leaves the check box hidden and
                ' CheckCheckBox1 unapplied.
                .Check1.Text = P_ChkBoxCap
                .Check1.Visible = True
                .Check1.Checked = CheckCheckBox1
            End If
            '-------------


            If LTrim(RTrim(ChkBox2Cap)) <> "" Then
                .Check2.Text = ChkBox2Cap
                .Check2.Visible = True
                .Check2.Checked = CheckCheckBox2
            End If



            If LTrim(RTrim(P_Txthead)) <> "" Then
                ' Text1 is shown only together with its heading, but textBoxValue was already
                ' written into it above even if it stays hidden.
                .Label2.Text = P_Txthead
                .Label2.Visible = True
                .Text1.Visible = True
            End If

            ' The six Def flags are summed only to see whether any is set. Each positive flag then
            ' picks what Sk_GetCuspartyDefault restores. Example: P_GetGrid2Def 1 with the rest 0
            ' sums to 1, so only grid 2's stored flags are applied.
            vDefCount = P_GetGrid1Def + P_GetGrid2Def + P_GetGrid3Def + _
                        P_GetGrid4Def + P_GetTextDef + P_GetCheckDef

            If Val(vDefCount) > 0 Then
                ' Defaults are applied after every grid is filled because Sk_GetGridCuspartyDef
                ' writes flags into rows that must already exist. When no Cusparty row matches,
                ' nothing changes.
                Sk_GetCuspartyDefault(P_ReportName, P_CuspartyNo, P_GetGrid1Def, P_GetGrid2Def, _
                                  P_GetGrid3Def, P_GetGrid4Def, P_GetTextDef, _
                                  P_GetCheckDef, P_SelType1, P_SelType2, P_SelType3, _
                                  P_SelType4)

            End If

            ' The call returns only after the dialog closes, and the choices remain in the grids'
            ' column 1 flags, Text1 and the check boxes of SK_FrmCusparty.
            .ShowDialog()
        End With

    End Function

    ''' <summary>
    ''' Reads the saved Cusparty row for P_ReportName and P_CuspartyNo over the global connection
    ''' and pushes each requested part into the current form. Only the parts whose flag is positive
    ''' are touched.
    ''' </summary>
    Public Function Sk_GetCuspartyDefault(ByVal P_ReportName As String, ByVal P_CuspartyNo As Long, ByVal P_GetGrid1Def As Long, ByVal P_GetGrid2Def As Long, _
                                    ByVal P_GetGrid3Def As Long, ByVal P_GetGrid4Def As Long, _
                                    ByVal P_GetTextDef As Long, ByVal P_GetCheckDef As Long, _
                                    ByVal P_SelType1 As Long, ByVal P_SelType2 As Long, _
                                    ByVal P_SelType3 As Long, ByVal P_SelType4 As Long) As Long

        On Error Resume Next
        With SK_FrmCusparty
            Dim vRst1 As New ADODB.Recordset
            ' A static cursor gives a usable RecordCount, which the check below relies on; a count
            ' of 0 means there are no saved defaults.
            Dim varOpt As ADODB.CursorTypeEnum = ADODB.CursorTypeEnum.adOpenStatic
            Dim vcount
            Dim vGrid1, vGrid2, vGrid3, vGrid4

            ' Single quotes in the report name are doubled so the name stays one SQL literal.
            ' P_CuspartyNo is a Long, so only a number reaches the statement.
            vRst1.Open("Select * From Cusparty Where ReportName = '" & Replace(P_ReportName, "'", "''") _
                        & "' And cuspartyno = (" & P_CuspartyNo & ")", PmsLoanV4Global.G_con, varOpt)
            vcount = vRst1.RecordCount
            ' Only the first matching row is read, and any further rows with the same key are
            ' ignored.
            If vcount > 0 Then
                ' Each grid string is reduced to "" when empty, so that Sk_GetGridCuspartyDef sees
                ' a blank value and leaves that grid unchanged.
                If vRst1.Fields("Grid1").Value <> "" Then
                    vGrid1 = vRst1.Fields("Grid1").Value
                Else
                    vGrid1 = ""
                End If
                '---------------
                If vRst1.Fields("Grid2").Value <> "" Then
                    vGrid2 = vRst1.Fields("Grid2").Value
                Else
                    vGrid2 = ""
                End If
                '---------------
                If vRst1.Fields("Grid3").Value <> "" Then
                    vGrid3 = vRst1.Fields("Grid3").Value
                Else
                    vGrid3 = ""
                End If
                '---------------
                If vRst1.Fields("Grid4").Value <> "" Then
                    vGrid4 = vRst1.Fields("Grid4").Value
                Else
                    vGrid4 = ""
                End If

                ' P_SelTypeN is passed on so that the restored glyphs match the grid's selection
                ' style, 1 or 2.
                If P_GetGrid1Def > 0 Then
                    Sk_GetGridCuspartyDef(.MSHFlexGrid1, vGrid1, P_SelType1)
                End If

                If P_GetGrid2Def > 0 Then
                    Sk_GetGridCuspartyDef(.MSHFlexGrid2, vGrid2, P_SelType2)
                End If

                If P_GetGrid3Def > 0 Then
                    Sk_GetGridCuspartyDef(.MSHFlexGrid3, vGrid3, P_SelType3)
                End If

                If P_GetGrid4Def > 0 Then
                    Sk_GetGridCuspartyDef(.MSHFlexGrid4, vGrid4, P_SelType4)
                End If

                If P_GetTextDef > 0 Then
                    ' An empty stored text does not overwrite the textBoxValue already placed in
                    ' Text1.
                    If vRst1.Fields("Textvalue").Value <> "" Then
                        .Text1.Text = vRst1.Fields("Textvalue").Value
                    End If
                End If

                If P_GetCheckDef > 0 Then
                    ' Only Check1 is restored here, so Check2 keeps the CheckCheckBox2 value it
                    ' was given.
                    If vRst1.Fields("Checkbox").Value = True Then
                        .Check1.Checked = True
                    Else
                        .Check1.Checked = False
                    End If
                End If

            End If
            vRst1.Close()
        End With

    End Function

    ''' <summary>
    ''' Applies a stored comma list of flags to a grid by position: entry i goes to row i+1, since
    ''' row 0 is the header, with the number in column 1 and the matching glyph in column 0.
    ''' Example: "1,0,1" ticks rows 1 and 3 and clears row 2. Rows past the end of the list keep
    ''' what Sk_PrepareCuspartyGrid gave them, and entries past the grid's last row fail and are
    ''' skipped by On Error Resume Next.
    ''' </summary>
    Public Function Sk_GetGridCuspartyDef(ByVal P_Tgt As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid, _
                                        ByVal P_DefVal As String, ByVal P_SelType As Long) As Long
        On Error Resume Next

        With SK_FrmCusparty
            Dim i As Integer
            Dim vArray

            ' A blank list leaves the grid untouched, including its current cell.
            If LTrim(RTrim(P_DefVal)) <> "" Then
                vArray = Split(P_DefVal, ",", -1)

                For i = LBound(vArray) To UBound(vArray)
                    ' Val turns each entry into a number, so a non-numeric entry counts as 0 and
                    ' gets the empty glyph.
                    P_Tgt.set_TextMatrix(i + 1, 1, Val(vArray(i)))
                    ' Flag 0 takes the empty glyph and any other value takes the tick glyph,
                    ' chosen by P_SelType 1 or 2.
                    If Val(vArray(i)) = 0 Then
                        ' Row and Col are set first because CellFontName, CellBackColor and the
                        ' other Cell properties act on the current cell. The width and alignment
                        ' calls repeat the layout from Sk_PrepareCuspartyGrid, where width 1 keeps
                        ' the flag column out of sight.
                        P_Tgt.Row = i + 1
                        P_Tgt.Col = 0
                        P_Tgt.CellFontName = "Wingdings"
                        P_Tgt.CellFontSize = 14
                        If P_SelType = 1 Then
                            P_Tgt.set_TextMatrix(i + 1, 0, "q")
                        End If

                        If P_SelType = 2 Then
                            P_Tgt.set_TextMatrix(i + 1, 0, "¢")
                        End If


                        P_Tgt.CellPictureAlignment = 4

                        P_Tgt.CellBackColor = P_Tgt.BackColorFixed

                        P_Tgt.set_ColWidth(0, 300)
                        P_Tgt.set_ColAlignmentFixed(0, 4)
                        P_Tgt.set_ColAlignment(0, 1)
                        P_Tgt.set_ColWidth(1, 1)

                    Else
                        P_Tgt.Row = i + 1
                        P_Tgt.Col = 0

                        P_Tgt.CellFontName = "Wingdings"
                        P_Tgt.CellFontSize = 14
                        If P_SelType = 1 Then
                            P_Tgt.set_TextMatrix(i + 1, 0, "ü")
                        End If

                        If P_SelType = 2 Then
                            P_Tgt.set_TextMatrix(i + 1, 0, "¤")
                        End If

                        P_Tgt.CellPictureAlignment = 4
                        P_Tgt.CellBackColor = P_Tgt.BackColorFixed


                        P_Tgt.set_ColWidth(0, 300)
                        P_Tgt.set_ColAlignmentFixed(0, 4)
                        P_Tgt.set_ColAlignment(0, 1)
                        P_Tgt.set_ColWidth(1, 1)
                    End If
                Next i
                ' The cursor ends on row 1, column 2, just as it does after the grid is prepared.
                P_Tgt.Row = 1
                P_Tgt.Col = 2

            End If

        End With

    End Function

    ''' <summary>
    ''' Replaces the saved defaults for one report and number by deleting the old Cusparty row and
    ''' inserting a new one in one transaction on the global connection. Check1 is always stored,
    ''' Text1 only when it is not blank, and a grid's flag string only when its P_GetGridNDef is
    ''' positive and the list is not empty. Returns the error number when the insert fails, and
    ''' otherwise 0, the default for an unassigned Long.
    ''' </summary>
    Public Function Sk_SaveCuspartyDefault(ByVal P_ReportName As String, ByVal P_CuspartyNo As Long, ByVal P_GetGrid1Def As Long, ByVal P_GetGrid2Def As Long, ByVal P_GetGrid3Def As Long, ByVal P_GetGrid4Def As Long) As Long

        On Error Resume Next
        With SK_FrmCusparty

            Dim vGrid1 As String
            Dim vGrid2 As String
            Dim vGrid3 As String
            Dim vGrid4 As String

            vGrid1 = ""
            vGrid2 = ""
            vGrid3 = ""
            vGrid4 = ""

            Dim vRst1 As New ADODB.Recordset

            ' The delete and the insert share one transaction, so the rollback below also restores
            ' the deleted row when the insert fails.
            PmsLoanV4Global.G_con.BeginTrans()

            ' Open runs the Delete as a command that returns no rows, so vRst1 stays closed and
            ' can be reopened for the select.
            vRst1.Open("Delete * From Cusparty Where ReportName = '" & Replace(P_ReportName, "'", "''") _
                        & "' And cuspartyno = (" & P_CuspartyNo & ")", PmsLoanV4Global.G_con, _
                        ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)

            ' After the delete this select matches no rows. It is opened only to get an updatable
            ' recordset with the table's columns for AddNew.
            vRst1.Open("Select * From Cusparty Where ReportName = '" & Replace(P_ReportName, "'", "''") _
                        & "' And cuspartyno = (" & P_CuspartyNo & ")", PmsLoanV4Global.G_con, _
                        ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)

            vRst1.AddNew()
            vRst1.Fields("ReportName").Value = P_ReportName
            vRst1.Fields("cuspartyno").Value = P_CuspartyNo

            ' A blank Text1 leaves Textvalue unset in the new row rather than storing spaces.
            If LTrim(RTrim(.Text1.Text)) <> "" Then
                vRst1.Fields("Textvalue").Value = .Text1.Text
            End If

            If .Check1.Checked Then
                vRst1.Fields("Checkbox").Value = True
            Else
                vRst1.Fields("Checkbox").Value = False
            End If

            ' Each grid becomes a comma list of its column 1 flags in row order, the format
            ' Sk_GetGridCuspartyDef reads back by position. Rows must therefore come back in the
            ' same order for each flag to land on the same item.
            If P_GetGrid1Def > 0 Then
                vGrid1 = Sk_GetCuspartyGridStatus(.MSHFlexGrid1)
            End If

            If P_GetGrid2Def > 0 Then
                vGrid2 = Sk_GetCuspartyGridStatus(.MSHFlexGrid2)
            End If

            If P_GetGrid3Def > 0 Then
                vGrid3 = Sk_GetCuspartyGridStatus(.MSHFlexGrid3)
            End If

            If P_GetGrid4Def > 0 Then
                vGrid4 = Sk_GetCuspartyGridStatus(.MSHFlexGrid4)
            End If

            If LTrim(RTrim(vGrid1)) <> "" Then
                vRst1.Fields("Grid1").Value = vGrid1
            End If

            If LTrim(RTrim(vGrid2)) <> "" Then
                vRst1.Fields("Grid2").Value = vGrid2
            End If

            If LTrim(RTrim(vGrid3)) <> "" Then
                vRst1.Fields("Grid3").Value = vGrid3
            End If

            If LTrim(RTrim(vGrid4)) <> "" Then
                vRst1.Fields("Grid4").Value = vGrid4
            End If

            ' Err is cleared first so that only a failure from Update decides between rollback and
            ' commit; errors skipped earlier in this function are not counted.
            Err.Clear()
            vRst1.Update()
            If Err.Number <> 0 Then
                Sk_SaveCuspartyDefault = Err.Number
                ' CancelUpdate drops the pending new row before the rollback undoes the delete.
                vRst1.CancelUpdate()
                PmsLoanV4Global.G_con.RollbackTrans()
            Else
                PmsLoanV4Global.G_con.CommitTrans()
            End If
            vRst1.Close()
        End With
    End Function

    ''' <summary>
    ''' Joins the numeric value of column 1 for each data row, top to bottom, with commas. Example:
    ''' flags 1, 0 and 1 in rows 1 to 3 give "1,0,1", and a grid with only its header row gives "".
    ''' </summary>
    Public Function Sk_GetCuspartyGridStatus(ByVal P_Tgt As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid) As String
        On Error Resume Next
        Dim vRetVal As String
        Dim Cur_Tx As String
        Dim i As Integer

        vRetVal = ""
        Cur_Tx = ""

        For i = 1 To P_Tgt.Rows - 1
            ' Val turns a blank or non-numeric flag into 0, so every entry in the list is a
            ' number.
            Cur_Tx = Val(P_Tgt.get_TextMatrix(i, 1))
            If vRetVal = "" Then
                vRetVal = Cur_Tx
            Else
                vRetVal = vRetVal & "," & Cur_Tx
            End If
        Next i

        Sk_GetCuspartyGridStatus = vRetVal
    End Function

    ''' <summary>
    ''' Fills one grid and returns a starting row. When P_SqlType is 0 it binds the query's
    ''' recordset, and otherwise P_Sql is a comma list whose items become rows. In both modes column
    ''' 0 gets the glyph and column 1 the flag, headers, widths and alignments are applied from
    ''' column 2 on, P_SelType goes into the grid's Tag, and the grid numbered P_GridNo is shown.
    ''' Returns the |CURP| row in list mode, and otherwise 0.
    ''' </summary>
    Public Function Sk_PrepareCuspartyGrid(ByVal P_Tgt As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid, _
                                         ByVal P_Sql As String, ByVal P_SqlType As Long, _
                                         ByVal P_Header As String, ByVal P_ColWidth As String, _
                                         ByVal P_Align As String, ByVal P_SelType As Long, _
                                         ByVal P_Cnn As ADODB.Connection, ByVal P_GridNo As Long)

        On Error Resume Next

        With SK_FrmCusparty
            Dim Rst As New ADODB.Recordset
            Dim Cur_Tx As String
            Dim vRetVal As Long
            Dim C As Integer, vPos As Object
            Dim vSelAll As Byte, vFound As Integer
            Dim vRows As Object
            Dim vHead
            Dim vHeadCap
            Dim vWidth
            Dim vWidthCap
            Dim vAlign
            Dim vAlignCap
            Dim vArray() As String


            vRetVal = 0
            vSelAll = 0
            vFound = 0

            ' Query mode resets the grid to 2 rows and 4 columns, two of each fixed, before
            ' binding. If the query returns no rows, the grid keeps this shape with one blank data
            ' row.
            If P_SqlType = 0 Then
                P_Tgt.Rows = 2
                P_Tgt.Cols = 4
                P_Tgt.FixedRows = 1
                P_Tgt.FixedCols = 2
                '---Set check all option for sql type = 0 
                If Split(UCase(P_Sql), "|SL|", , CompareMethod.Binary).Length > 1 Then
                    vSelAll = 1
                    Dim vtmpArr() As String = Split(UCase(P_Sql), "FROM", , CompareMethod.Binary)
                    vArray = Split(Replace(vtmpArr(0), "SELECT", "", , , CompareMethod.Binary).Trim(), ",", , CompareMethod.Binary)
                    ' Here the whole statement is upper-cased before it runs, string literals
                    ' included.
                    P_Sql = Replace(UCase(P_Sql), "|SL|", "", , , CompareMethod.Binary)
                End If
                '-------
                Rst.Open(P_Sql, P_Cnn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockUnspecified)
                ' The recordset is bound only when it has rows.
                If Not Rst.EOF Then
                    P_Tgt.Recordset = Rst
                End If
                Rst.Close()

                ' In query mode the header row is 250 high so captions show; list mode shrinks it
                ' to 1 further down.
                P_Tgt.set_RowHeight(0, 250)

                '----Insert Tick Column
                P_Tgt.Redraw = False
                ' With FillStyle set to repeat, one Text assignment fills every cell from Row and
                ' Col to RowSel and ColSel. Column 0 of all data rows gets the empty glyph, then
                ' column 1 of all rows gets flag 0. FillStyle goes back to single so that later
                ' Text writes hit only one cell.
                P_Tgt.Row = 1
                P_Tgt.Col = 0
                P_Tgt.FillStyle = FillStyleSettings.flexFillRepeat
                P_Tgt.Row = 1
                P_Tgt.Col = 0
                P_Tgt.RowSel = P_Tgt.Rows - 1
                P_Tgt.ColSel = 0
                P_Tgt.FillStyle = FillStyleSettings.flexFillRepeat
                P_Tgt.Row = 1
                P_Tgt.Col = 0
                P_Tgt.RowSel = P_Tgt.Rows - 1
                P_Tgt.ColSel = 0
                P_Tgt.CellFontName = "Wingdings"
                P_Tgt.CellFontSize = 14
                P_Tgt.Text = ""
                ' Selection type 1 uses the empty glyph of the tick style and any other type the
                ' empty glyph of the second style. Sk_GetGridCuspartyDef and
                ' SK_CuspartyMultiSelection use the same two pairs.
                If Val(P_SelType) = 1 Then
                    P_Tgt.Text = "q"
                Else
                    P_Tgt.Text = "¢"
                End If
                P_Tgt.Col = 1
                P_Tgt.Row = 1
                P_Tgt.RowSel = P_Tgt.Rows - 1
                P_Tgt.ColSel = 1
                P_Tgt.Text = 0
                P_Tgt.FillStyle = FillStyleSettings.flexFillSingle
                P_Tgt.Redraw = True
                ' Column 0 is 300 wide with centred header alignment for the glyph, and column 1
                ' is 1 wide so the flags stay in the grid without being seen.
                P_Tgt.set_ColWidth(0, 300)
                P_Tgt.set_ColAlignmentFixed(0, 4)
                P_Tgt.set_ColAlignment(0, 1)
                P_Tgt.set_ColWidth(1, 1)
                '-----------

                '-----Find vSelAll Range
                If vSelAll > 0 Then
                    '---Inner Check
                    For C = LBound(vArray) To UBound(vArray)
                        ' C counts select-list items, and row C+1 is the row that gets ticked.
                        ' Example: in "|SL|CODE, NAME" the marker on item 0 ticks row 1 and sets
                        ' its flag to 1. An item without the marker leaves its row unticked, and a
                        ' marker past the last data row fails and is skipped.
                        Cur_Tx = vArray(C).Trim()
                        vFound = 0
                        If Left(Cur_Tx, 4) = "|SL|" Then
                            vFound = 1
                        End If
                        If vFound = 1 Then
                            P_Tgt.Row = (C + 1)
                            P_Tgt.Col = 0
                            P_Tgt.set_TextMatrix((C + 1), 0, "")
                            If P_SelType = 1 Then
                                P_Tgt.CellFontName = "Wingdings"
                                P_Tgt.CellFontSize = 14
                                P_Tgt.set_TextMatrix((C + 1), 0, "ü")
                            End If
                            If P_SelType = 2 Then
                                P_Tgt.CellFontName = "Wingdings"
                                P_Tgt.CellFontSize = 14
                                P_Tgt.set_TextMatrix((C + 1), 0, "¤")
                            End If
                            P_Tgt.set_TextMatrix((C + 1), 1, 1)
                        End If
                    Next C
                End If
                P_Tgt.Row = 1
                P_Tgt.Col = 2

            Else
                '---------
                P_Tgt.Rows = 1
                ' List mode starts from the header row alone with three columns. The loop adds one
                ' data row per item and writes the item text to column 2.
                P_Tgt.Cols = 3

                ' Items are split on commas only, so an item cannot contain a comma. Example:
                ' "North,|CURP|South,|SL|East" gives North unticked, South unticked and returned
                ' as starting row 2, and East ticked with flag 1. A later |CURP| item replaces an
                ' earlier one as the returned row.
                vArray = Split(P_Sql, ",", , CompareMethod.Binary)
                For C = LBound(vArray) To UBound(vArray)
                    vRows = P_Tgt.Rows
                    P_Tgt.Rows = vRows + 1

                    ' Items are trimmed before their prefixes are checked, so " |SL|East" still
                    ' counts as marked.
                    Cur_Tx = LTrim(RTrim(vArray(C)))
                    vPos = Len(Cur_Tx)

                    vFound = 0
                    '---------
                    If Left(Cur_Tx, 4) = "|SL|" Then
                        ' Right with the length minus the prefix length strips the marker:
                        ' "|SL|East" has 8 characters and keeps the last 4, "East".
                        Cur_Tx = Right(Cur_Tx, vPos - 4)
                        vFound = 1
                    ElseIf Left(Cur_Tx, 6) = "|CURP|" Then
                        Cur_Tx = Right(Cur_Tx, vPos - 6)
                        vFound = 0
                        vRetVal = vRows
                    End If
                    '---------
                    P_Tgt.set_TextMatrix(vRows, 2, Cur_Tx)
                    P_Tgt.set_TextMatrix(vRows, 1, vFound)

                    ' Unflagged rows get the empty glyph and flagged rows the tick glyph, chosen
                    ' by P_SelType 1 or 2. With any other type, column 0 stays blank in list mode.
                    If vFound = 0 Then
                        P_Tgt.Row = vRows
                        P_Tgt.Col = 0
                        P_Tgt.set_TextMatrix(vRows, 0, "")
                        If P_SelType = 1 Then
                            P_Tgt.CellFontName = "Wingdings"
                            P_Tgt.CellFontSize = 14
                            P_Tgt.set_TextMatrix(vRows, 0, "q")
                        End If
                        If P_SelType = 2 Then
                            P_Tgt.CellFontName = "Wingdings"
                            P_Tgt.CellFontSize = 14
                            P_Tgt.set_TextMatrix(vRows, 0, "¢")
                        End If
                        P_Tgt.CellPictureAlignment = 4
                        P_Tgt.CellBackColor = P_Tgt.BackColorFixed
                        P_Tgt.set_ColWidth(0, 300)
                        P_Tgt.set_ColAlignmentFixed(0, 4)
                        P_Tgt.set_ColAlignment(0, 1)
                        P_Tgt.set_ColWidth(1, 1)
                    Else
                        P_Tgt.Row = vRows
                        P_Tgt.Col = 0
                        P_Tgt.set_TextMatrix(vRows, 0, "")
                        If P_SelType = 1 Then
                            P_Tgt.CellFontName = "Wingdings"
                            P_Tgt.CellFontSize = 14
                            P_Tgt.set_TextMatrix(vRows, 0, "ü")
                        End If
                        If P_SelType = 2 Then
                            P_Tgt.CellFontName = "Wingdings"
                            P_Tgt.CellFontSize = 14
                            P_Tgt.set_TextMatrix(vRows, 0, "¤")
                        End If
                        P_Tgt.CellPictureAlignment = 4
                        P_Tgt.CellBackColor = P_Tgt.BackColorFixed
                        P_Tgt.set_ColWidth(0, 300)
                        P_Tgt.set_ColAlignmentFixed(0, 4)
                        P_Tgt.set_ColAlignment(0, 1)
                        P_Tgt.set_ColWidth(1, 1)
                    End If
                Next C
                ' These guards keep FixedRows below Rows and FixedCols below Cols.
                If P_Tgt.Rows > 1 Then
                    P_Tgt.FixedRows = 1
                End If
                If P_Tgt.Cols > 2 Then
                    P_Tgt.FixedCols = 2
                End If
                '-----

                P_Tgt.set_RowHeight(0, 1)
            End If
            '-------
            vHead = Split(P_Header, ",", , CompareMethod.Binary)
            ' The header, width and alignment lists are positional from column 2: entry 0
            ' describes column 2, entry 1 column 3, and so on.
            vWidth = Split(P_ColWidth, ",", , CompareMethod.Binary)
            vAlign = Split(P_Align, ",", , CompareMethod.Binary)
            For C = 2 To P_Tgt.Cols - 1

                ' The three values are reset before each column because a list shorter than the
                ' grid raises an index error that On Error Resume Next skips. That column then
                ' falls back to no caption, width 1500 and alignment 1. Example: P_ColWidth
                ' "2000,,800" over three data columns gives widths 2000, 1500 and 800.
                vHeadCap = ""
                vWidthCap = ""
                vAlignCap = ""

                vHeadCap = vHead(C - 2)
                vWidthCap = vWidth(C - 2)
                vAlignCap = vAlign(C - 2)

                If LTrim(RTrim(vHeadCap)) <> "" Then
                    P_Tgt.set_TextMatrix(0, C, vHeadCap)
                End If

                If Val(vWidthCap) > 0 Then
                    P_Tgt.set_ColWidth(C, Val(vWidthCap))
                Else
                    P_Tgt.set_ColWidth(C, 1500)
                End If

                '---
                If Val(vAlignCap) > 0 Then
                    P_Tgt.set_ColAlignment(C, Val(vAlignCap))
                Else
                    P_Tgt.set_ColAlignment(C, 1)
                End If
                ' Header cells of the data columns always use alignment 1, whatever P_Align says.
                P_Tgt.set_ColAlignmentFixed(C, 1)
                '----

            Next C

            ' The selection type is kept on the grid itself, and SK_CuspartyMultiSelection reads
            ' Tag to tell multi-select (1) from exclusive selection.
            P_Tgt.Tag = P_SelType

            P_Tgt.Row = 1
            P_Tgt.Col = 2

            ' Only the grid named by P_GridNo is made visible, so that number has to match the
            ' grid passed in as P_Tgt.
            If P_GridNo = 1 Then
                .MSHFlexGrid1.Visible = True
            End If

            If P_GridNo = 2 Then
                .MSHFlexGrid2.Visible = True
            End If

            If P_GridNo = 3 Then
                .MSHFlexGrid3.Visible = True
            End If

            If P_GridNo = 4 Then
                .MSHFlexGrid4.Visible = True
            End If

            '---Fixed Rows Adjustment---
            If P_Tgt.Rows > 1 Then
                P_Tgt.FixedRows = 1
            End If
            If P_Tgt.Cols > 2 Then
                P_Tgt.FixedCols = 2
            End If
            '---Fixed Rows Adjustment---

            Return Val(vRetVal)

        End With

        Exit Function

OnErrorLine:
        MsgBox(P_Tgt.Name & vbCrLf & Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Handles a key on a selection grid. Space (32) changes the current row's selection, and F3
    ''' (114) changes every row of a multi-select grid. With Tag 1, rows toggle one by one; any
    ''' other Tag makes space an exclusive pick that clears all rows and ticks the current one.
    ''' Afterwards the cell that was current on entry is restored, painted lime and focused.
    ''' </summary>
    Public Function SK_CuspartyMultiSelection(ByVal P_Frm As System.Windows.Forms.Form, _
                                               ByVal KeyCode As Integer, _
                                               ByVal P_Tgt As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid, _
                                               ByVal Shift As Integer) As Long

        On Error Resume Next

        Dim vRow As Object
        Dim Vcol As Object
        Dim vsRow As Object
        Dim vsCol As Object
        Dim C As Integer

        ' The starting cell is kept in vsRow and vsCol because the fills below move Row and Col,
        ' and it is restored at the end.
        vRow = P_Tgt.Row
        Vcol = P_Tgt.Col
        vsRow = P_Tgt.Row
        vsCol = P_Tgt.Col

        Select Case KeyCode
            Case 32
                If P_Tgt.Tag = 1 Then
                    ' Multi-select space reads the flag in column 1: a 0 becomes the tick glyph
                    ' with flag 1, and any other value becomes the empty glyph with flag 0.
                    If Val(P_Tgt.get_TextMatrix(vRow, 1)) = 0 Then
                        P_Tgt.Row = vRow
                        P_Tgt.Col = 0

                        P_Tgt.CellFontName = "Wingdings"
                        P_Tgt.CellFontSize = 14
                        P_Tgt.set_TextMatrix(vRow, 0, "ü")

                        P_Tgt.set_TextMatrix(vRow, 1, 1)
                        P_Tgt.CellBackColor = P_Tgt.BackColorFixed
                    Else
                        P_Tgt.Row = vRow
                        P_Tgt.Col = 0
                        P_Tgt.CellFontName = "Wingdings"
                        P_Tgt.CellFontSize = 14
                        P_Tgt.set_TextMatrix(vRow, 0, "q")

                        P_Tgt.set_TextMatrix(vRow, 1, 0)
                        P_Tgt.CellBackColor = P_Tgt.BackColorFixed

                    End If
                Else
                    ' Both single-select branches do the same work, so space on a row that is
                    ' already selected keeps it selected. The repeat fill resets column 0 of every
                    ' row to the empty glyph and column 1 to 0, and then only the current row gets
                    ' the tick glyph and flag 1.
                    If Val(P_Tgt.get_TextMatrix(vRow, 1)) = 0 Then
                        P_Tgt.Row = vRow
                        P_Tgt.Col = 0
                        P_Tgt.Row = 1
                        P_Tgt.Col = 0
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 0
                        P_Tgt.FillStyle = FillStyleSettings.flexFillRepeat
                        P_Tgt.Row = 1
                        P_Tgt.Col = 0
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 0
                        P_Tgt.CellFontName = "Wingdings"
                        P_Tgt.CellFontSize = 14
                        P_Tgt.Text = "¢"
                        P_Tgt.Col = 1
                        P_Tgt.Row = 1
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 1
                        P_Tgt.Text = 0

                        P_Tgt.FillStyle = FillStyleSettings.flexFillSingle
                        P_Tgt.set_ColWidth(0, 300)
                        P_Tgt.set_ColAlignmentFixed(0, 4)
                        P_Tgt.set_ColAlignment(0, 1)
                        P_Tgt.set_ColWidth(1, 1)

                        P_Tgt.Row = vRow
                        P_Tgt.Col = 0
                        P_Tgt.RowSel = vRow
                        P_Tgt.ColSel = 0
                        P_Tgt.CellFontName = "Wingdings"
                        P_Tgt.CellFontSize = 14
                        P_Tgt.set_TextMatrix(vRow, 0, "¤")

                        P_Tgt.set_TextMatrix(vRow, 1, 1)
                        P_Tgt.CellBackColor = P_Tgt.BackColorFixed

                        P_Tgt.Row = vRow
                        P_Tgt.Col = 2

                    Else
                        P_Tgt.Row = vRow
                        P_Tgt.Col = 0
                        P_Tgt.Row = 1
                        P_Tgt.Col = 0
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 0
                        P_Tgt.FillStyle = FillStyleSettings.flexFillRepeat
                        P_Tgt.Row = 1
                        P_Tgt.Col = 0
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 0
                        P_Tgt.CellFontName = "Wingdings"
                        P_Tgt.CellFontSize = 14
                        P_Tgt.Text = "¢"
                        P_Tgt.Col = 1
                        P_Tgt.Row = 1
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 1
                        P_Tgt.Text = 0

                        P_Tgt.FillStyle = FillStyleSettings.flexFillSingle
                        P_Tgt.set_ColWidth(0, 300)
                        P_Tgt.set_ColAlignmentFixed(0, 4)
                        P_Tgt.set_ColAlignment(0, 1)
                        P_Tgt.set_ColWidth(1, 1)

                        P_Tgt.Row = vRow
                        P_Tgt.Col = 0
                        P_Tgt.RowSel = vRow
                        P_Tgt.ColSel = 0
                        P_Tgt.CellFontName = "Wingdings"
                        P_Tgt.CellFontSize = 14
                        P_Tgt.set_TextMatrix(vRow, 0, "¤")

                        P_Tgt.set_TextMatrix(vRow, 1, 1)
                        P_Tgt.CellBackColor = P_Tgt.BackColorFixed

                        P_Tgt.Row = vRow
                        P_Tgt.Col = 2
                    End If
                End If
            ' F3 acts only on multi-select grids. Shift 0 ticks every row, Shift 2 clears every
            ' row, and Shift 1 flips each row's flag; any other Shift value changes nothing.
            Case 114
                If P_Tgt.Tag = 1 Then
                    vRow = P_Tgt.Row
                    Vcol = P_Tgt.Col
                    If Shift = 0 Then
                        P_Tgt.Row = vRow
                        P_Tgt.Col = 0
                        P_Tgt.Row = 1
                        P_Tgt.Col = 0
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 0
                        P_Tgt.FillStyle = FillStyleSettings.flexFillRepeat
                        P_Tgt.Row = 1
                        P_Tgt.Col = 0
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 0
                        P_Tgt.CellFontName = "Wingdings"
                        P_Tgt.CellFontSize = 14
                        P_Tgt.Text = "ü"
                        P_Tgt.Col = 1
                        P_Tgt.Row = 1
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 1
                        P_Tgt.Text = 1

                        P_Tgt.FillStyle = FillStyleSettings.flexFillSingle
                        P_Tgt.set_ColWidth(0, 300)
                        P_Tgt.set_ColAlignmentFixed(0, 4)
                        P_Tgt.set_ColAlignment(0, 1)
                        P_Tgt.set_ColWidth(1, 1)
                    ElseIf Shift = 2 Then
                        P_Tgt.Row = vRow
                        P_Tgt.Col = 0
                        P_Tgt.Row = 1
                        P_Tgt.Col = 0
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 0
                        P_Tgt.FillStyle = FillStyleSettings.flexFillRepeat

                        P_Tgt.Row = 1
                        P_Tgt.Col = 0
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 0
                        P_Tgt.CellFontName = "Wingdings"
                        P_Tgt.CellFontSize = 14
                        P_Tgt.Text = "q"
                        P_Tgt.Col = 1
                        P_Tgt.Row = 1
                        P_Tgt.RowSel = P_Tgt.Rows - 1
                        P_Tgt.ColSel = 1
                        P_Tgt.Text = 0

                        P_Tgt.FillStyle = FillStyleSettings.flexFillSingle
                        P_Tgt.set_ColWidth(0, 300)
                        P_Tgt.set_ColAlignmentFixed(0, 4)
                        P_Tgt.set_ColAlignment(0, 1)
                        P_Tgt.set_ColWidth(1, 1)
                    ElseIf Shift = 1 Then
                        ' Example: flags 1, 0 and 0 become 0, 1 and 1, with glyphs to match.
                        For C = 1 To P_Tgt.Rows - 1
                            If Val(P_Tgt.get_TextMatrix(C, 1)) = 0 Then
                                P_Tgt.Row = C

                                P_Tgt.Col = 0
                                P_Tgt.CellFontName = "Wingdings"
                                P_Tgt.CellFontSize = 14
                                P_Tgt.set_TextMatrix(C, 0, "")
                                P_Tgt.set_TextMatrix(C, 0, "ü")

                                P_Tgt.set_TextMatrix(C, 1, "1")
                                P_Tgt.CellBackColor = P_Tgt.BackColorFixed

                            Else
                                P_Tgt.Row = C
                                P_Tgt.Col = 0
                                P_Tgt.CellFontName = "Wingdings"
                                P_Tgt.CellFontSize = 14
                                P_Tgt.set_TextMatrix(C, 0, "")
                                P_Tgt.set_TextMatrix(C, 0, "q")
                                P_Tgt.set_TextMatrix(C, 1, "0")
                                P_Tgt.CellBackColor = P_Tgt.BackColorFixed

                            End If
                        Next C
                    End If

                End If
        End Select

        ' The cell current on entry, not the one a fill left selected, gets the lime highlight
        ' that SK_ResetCuspartygridtext also uses for its cursor.
        P_Tgt.Row = vsRow
        P_Tgt.Col = vsCol
        P_Tgt.CellBackColor = System.Drawing.Color.Lime
        P_Tgt.Focus()

    End Function

    ''' <summary>
    ''' Incremental search on the current column. With text, it jumps to the first data row whose
    ''' cell starts with P_Tx, ignoring case. With empty text, it sorts the grid and returns to row
    ''' 1. In both cases the lime highlight moves with the current row.
    ''' </summary>
    Public Function SK_ResetCuspartygridtext(ByVal P_Tgt As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid, _
                                            ByVal P_Tx As String) As Long
        On Error Resume Next

        Dim c As Object
        Dim V2 As Object
        Dim v3 As Object
        Dim V4 As Object
        Dim V5 As Object
        Dim v6 As Object
        Dim i As Object

        If P_Tx <> "" Then
            ' The old highlight is cleared first, so if no row matches, nothing stays highlighted
            ' and the current row does not move.
            P_Tgt.CellBackColor = P_Tgt.BackColor
            P_Tgt.Refresh()
            c = P_Tgt.Rows
            V2 = P_Tgt.Col

            ' Example: P_Tx "ab" against "Apple", "Abacus" and "Abbey" stops at "Abacus" in row 2,
            ' because the loop exits on the first match.
            For i = 1 To (c - 1) Step 1
                v3 = Len(P_Tx)
                V4 = P_Tgt.get_TextMatrix(i, V2)
                V5 = P_Tx
                v6 = Left(V4, v3)

                If UCase(V5) = UCase(v6) Then
                    ' TopRow scrolls the match to the top of the visible area before it becomes
                    ' the current cell.
                    P_Tgt.TopRow = i
                    P_Tgt.Row = i
                    P_Tgt.Col = V2
                    P_Tgt.CellBackColor = System.Drawing.Color.Lime
                    Exit For
                End If
            Next i
        Else
            P_Tgt.CellBackColor = P_Tgt.BackColor
            P_Tgt.Refresh()
            ' Sort 1 is the grid's generic ascending sort. Afterwards row 1 is made current and
            ' highlighted.
            P_Tgt.Sort = 1
            P_Tgt.Refresh()
            P_Tgt.TopRow = 1
            P_Tgt.Row = 1
            P_Tgt.CellBackColor = System.Drawing.Color.Lime
        End If

    End Function

    ''' <summary>
    ''' Reloads target grid P_TTgt with only the rows matching the values chosen in source grid
    ''' P_STgt. P_LblCrt.Text holds two column numbers as "key=source", each offset by 2 past the
    ''' glyph and flag columns, and P_LblCrt.Tag holds the target's query. The DataField of the key
    ''' column names the field to filter on, and the source column supplies the values. The query
    ''' runs on a connection opened from the first non-empty string among asC1 to asC4.
    ''' </summary>
    Public Function SK_ResetGridFerSelection(ByVal P_STgt As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid, _
                                             ByVal P_TTgt As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid, _
                                             ByVal P_LblCrt As System.Windows.Forms.Label, _
                                             Optional ByVal asC1 As String = "", Optional ByVal asC2 As String = "", Optional ByVal asC3 As String = "", Optional ByVal asC4 As String = "") As Long
        On Error Resume Next

        Dim vStr As String
        Dim vTemp, vScount, vScolCount, vSfScolCount, vFScolCount, vVal, vKey, vSsql, vFsql As Object
        Dim vSSwap As Object
        Dim i As Integer
        Dim vSqlPortion
        Dim Rst As ADODB.Recordset
        Dim vCnn As ADODB.Connection
        Dim vSearchCol As Object
        Dim j As Integer, vSFC() As Object, vSFW() As Object, vSFA() As Object, vSFFA() As Object
        Dim vFilter As String

        ' Example: "1=0" makes target column 3 the key column and source column 2 the value
        ' column.
        vTemp = P_LblCrt.Text
        vScount = Split(vTemp, "=", -1)
        vScolCount = Val(vScount(0))
        vSfScolCount = Val(vScount(1))

        vFScolCount = P_LblCrt.Tag

        vSearchCol = P_TTgt.Cols - 1
        vStr = ""

        ' Nothing happens when the key number is 0 or the label's Tag holds no query.
        If Val(vScolCount) > 0 And LTrim(RTrim(vFScolCount)) <> "" Then
            vSSwap = vSfScolCount + 2
            vSqlPortion = 0
            vKey = vScolCount + 2
            vSsql = P_TTgt.get_DataField(0, vKey)
            ' The key column has to be a bound column with a DataField, because a blank field name
            ' leaves the target unchanged.
            If LTrim(RTrim(vSsql)) <> "" Then
                ' The first pass looks for any ticked source row. vSqlPortion 5 then means only
                ' ticked rows count, and 0 means no row is ticked, so every source row is used.
                For i = 1 To (P_STgt.Rows - 1)
                    If P_STgt.get_TextMatrix(i, 1) = 1 Then
                        vSqlPortion = 5
                        Exit For
                    End If
                Next i

                For i = 1 To (P_STgt.Rows - 1)
                    ' Example: with field "Code" and ticked values 10 and 20, vStr becomes "10#20"
                    ' and vFsql becomes "Code = (10) OR Code = (20)". An unset vFsql compares
                    ' equal to "" on the first value.
                    If vSqlPortion = 0 Or P_STgt.get_TextMatrix(i, 1) = 1 Then
                        vVal = P_STgt.get_TextMatrix(i, vSSwap)
                        If vStr = "" Then
                            vStr = vVal
                        Else
                            vStr = vStr & "#" & vVal
                        End If

                        ''--Added On 20220411
                        If vFsql = "" Then
                            vFsql = "" & vSsql & " = (" & vVal & ")"
                        Else
                            vFsql = vFsql & " OR " & vSsql & " = (" & vVal & ")"
                        End If
                        ''----------------------
                    End If
                Next i

                ' The helper puts quotes inside the parentheses when any value is not numeric, so
                ' that the filter compares text.
                vFilter = AS_Check_PCTextDataType_220411(vFsql, vStr)

                '----
                ReDim vSFC(vSearchCol)
                ' The header captions, widths and alignments of every current target column are
                ' saved before the rebind and written back by index once the new data is bound.
                ReDim vSFW(vSearchCol)
                ReDim vSFA(vSearchCol)
                ReDim vSFFA(vSearchCol)

                For j = 0 To (P_TTgt.Cols - 1) Step 1
                    vSFC(j) = P_TTgt.get_TextMatrix(0, j)
                    vSFW(j) = P_TTgt.get_ColWidth(j)
                    vSFA(j) = P_TTgt.get_ColAlignment(j)
                    vSFFA(j) = P_TTgt.get_ColAlignmentFixed(j)
                Next j
                '----
                Rst = New ADODB.Recordset
                ' The grid is cut back to the same 2 by 4 shape that Sk_PrepareCuspartyGrid uses
                ' in query mode.
                P_TTgt.Rows = 2
                P_TTgt.Cols = 4
                P_TTgt.FixedRows = 1
                P_TTgt.FixedCols = 2
                vCnn = New ADODB.Connection
                ' Only the first non-empty connection string is used, and if all four are empty
                ' the Open below fails and its error is skipped.
                If asC1 <> "" Then
                    vCnn.ConnectionString = asC1
                Else
                    If asC2 <> "" Then
                        vCnn.ConnectionString = asC2
                    Else
                        If asC3 <> "" Then
                            vCnn.ConnectionString = asC3
                        Else
                            If asC4 <> "" Then
                                vCnn.ConnectionString = asC4
                            End If
                        End If
                    End If
                End If
                vCnn.Open()

                ' The target's query is opened unchanged with a static cursor and then narrowed by
                ' the ADO Filter property to the built expression.
                Rst.Open(vFScolCount, vCnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockUnspecified)
                Rst.Filter = vFilter
                ' When rows remain, they are bound, column 0 is reset to the empty glyph and
                ' column 1 to 0 for every row, and the saved captions and formats are put back.
                ' Columns beyond those saved index past the arrays, and those writes fail and are
                ' skipped.
                If Not Rst.EOF Then
                    P_TTgt.Recordset = Rst
                    Rst.Close()

                    P_TTgt.set_RowHeight(0, 250)

                    P_TTgt.Redraw = False
                    P_TTgt.Row = 1
                    P_TTgt.Col = 0
                    P_TTgt.FillStyle = FillStyleSettings.flexFillRepeat
                    P_TTgt.Row = 1
                    P_TTgt.Col = 0
                    P_TTgt.RowSel = P_TTgt.Rows - 1
                    P_TTgt.ColSel = 0
                    P_TTgt.FillStyle = FillStyleSettings.flexFillRepeat
                    P_TTgt.Row = 1
                    P_TTgt.Col = 0
                    P_TTgt.RowSel = P_TTgt.Rows - 1
                    P_TTgt.ColSel = 0
                    P_TTgt.CellFontName = "Wingdings"
                    P_TTgt.CellFontSize = 14
                    P_TTgt.Text = ""
                    P_TTgt.Text = "q"
                    P_TTgt.Col = 1
                    P_TTgt.Row = 1
                    P_TTgt.RowSel = P_TTgt.Rows - 1
                    P_TTgt.ColSel = 1
                    P_TTgt.Text = 0
                    P_TTgt.FillStyle = FillStyleSettings.flexFillSingle
                    P_TTgt.Redraw = True
                    P_TTgt.set_ColWidth(0, 300)
                    P_TTgt.set_ColAlignmentFixed(0, 4)
                    P_TTgt.set_ColAlignment(0, 1)
                    P_TTgt.set_ColWidth(1, 1)

                    For i = 0 To (P_TTgt.Cols - 1) Step 1
                        P_TTgt.set_TextMatrix(0, i, vSFC(i))
                        P_TTgt.set_ColWidth(i, vSFW(i))
                        P_TTgt.set_ColAlignment(i, vSFA(i))
                        P_TTgt.set_ColAlignmentFixed(i, vSFFA(i))
                    Next i

                    P_TTgt.Row = 1
                    P_TTgt.Col = 2
                Else
                    ' When no row matches, the grid keeps its single blank data row. Its column 0
                    ' gets the tick glyph in red with flag 0, and column 0's ColData is set to 1.
                    Rst.Close()

                    P_TTgt.set_RowHeight(0, 250)

                    P_TTgt.FillStyle = FillStyleSettings.flexFillRepeat
                    P_TTgt.Row = 1
                    P_TTgt.Col = 0
                    P_TTgt.RowSel = P_TTgt.Rows - 1
                    P_TTgt.ColSel = 0

                    P_TTgt.Redraw = False
                    P_TTgt.FillStyle = FillStyleSettings.flexFillRepeat
                    P_TTgt.Row = 1
                    P_TTgt.Col = 0
                    P_TTgt.RowSel = P_TTgt.Rows - 1
                    P_TTgt.ColSel = 0

                    P_TTgt.CellFontName = "Wingdings"
                    P_TTgt.CellFontSize = 14
                    P_TTgt.CellForeColor = System.Drawing.Color.Red
                    P_TTgt.Text = ""
                    P_TTgt.Text = "ü"

                    P_TTgt.Col = 1
                    P_TTgt.Row = 1
                    P_TTgt.RowSel = P_TTgt.Rows - 1
                    P_TTgt.ColSel = 1
                    P_TTgt.Text = 0

                    P_TTgt.Row = 1
                    P_TTgt.Col = 2

                    P_TTgt.FillStyle = FillStyleSettings.flexFillSingle

                    P_TTgt.set_ColWidth(0, 300)
                    P_TTgt.set_ColAlignmentFixed(0, 4)
                    P_TTgt.set_ColAlignment(0, 1)
                    P_TTgt.set_ColWidth(1, 1)

                    P_TTgt.set_ColData(0, 1)
                    P_TTgt.Redraw = True
                End If
                ' The connection opened above is closed here, whichever branch ran.
                vCnn.Close()
            End If
        End If

    End Function

    ''' <summary>
    ''' Chooses number or text comparison for the filter from the values joined by "#". If any value
    ''' fails IsNumeric, every "(" becomes "('" and every ")" becomes "')" across the whole
    ''' expression, parentheses in the field name included. Example: values "A#B" turn "Code = (A)
    ''' OR Code = (B)" into "Code = ('A') OR Code = ('B')", while "10#20" leaves it unchanged.
    ''' </summary>
    Private Function AS_Check_PCTextDataType_220411(ByVal PCText As String, ByVal vToCheck As String) As String

        Dim vCheckArray() As String
        Dim i As Int32
        Dim vIsText As Boolean = False

        vCheckArray = Split(vToCheck, "#")

        For i = LBound(vCheckArray) To UBound(vCheckArray)
            ' One non-numeric value is enough to treat the whole list as text, and an empty entry
            ' also fails IsNumeric.
            If IsNumeric(vCheckArray(i)) = False Then
                vIsText = True
                Exit For
            End If
        Next

        If vIsText Then
            AS_Check_PCTextDataType_220411 = Replace(PCText, "(", "('", , , CompareMethod.Binary)
            AS_Check_PCTextDataType_220411 = Replace(AS_Check_PCTextDataType_220411, ")", "')", , , CompareMethod.Binary)
        Else
            AS_Check_PCTextDataType_220411 = PCText
        End If

    End Function

End Module
End Namespace

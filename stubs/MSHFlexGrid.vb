' Stand-in for the ActiveX grid AxMSHierarchicalFlexGridLib.AxMSHFlexGrid (Microsoft
' Hierarchical FlexGrid, through its AxImp wrapper) and MSHierarchicalFlexGridLib, which can't
' be had here: a small WinForms grid of text cells with the members this library calls, in the
' AxImp method form (get_TextMatrix, set_ColWidth ...). Bound to an ADODB Recordset, row 0
' holds the field names and the records follow. Widths and heights are in twips.
Namespace MSHierarchicalFlexGridLib
    Public Enum FillStyleSettings
        flexFillSingle = 0
        flexFillRepeat = 1
    End Enum
End Namespace

Namespace AxMSHierarchicalFlexGridLib

    Public Class AxMSHFlexGrid
        Inherits System.Windows.Forms.Control

        Private cells As New List(Of List(Of String))
        Private widths As New List(Of Integer)
        Private heights As New List(Of Integer)
        Private aligns As New List(Of Integer)
        Private fixedAligns As New List(Of Integer)
        Private datas As New List(Of Object)
        Private fields As New List(Of String)
        Private backColors As New Dictionary(Of Long, System.Drawing.Color)
        Private foreColors As New Dictionary(Of Long, System.Drawing.Color)
        Private bolds As New HashSet(Of Long)
        Private rs As ADODB.Recordset
        Private mRow, mCol, mRowSel, mColSel, mTopRow, mFixedRows, mScrollBars As Integer
        Private WithEvents vBar As New VScrollBar With {.Dock = DockStyle.Right, .Visible = False}

        Public Event ClickEvent As EventHandler
        Public Event DblClick As EventHandler
        Public Event KeyPressEvent As KeyPressEventHandler
        Public Event KeyDownEvent As KeyEventHandler

        Public Sub New()
            SetStyle(ControlStyles.Selectable Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            BackColor = System.Drawing.Color.White
            SetDimensions(2, 2)
            FixedRows = 1
            FixedCols = 1
            mRow = 1 : mCol = 1 : mRowSel = 1 : mColSel = 1 : mTopRow = 1
            mScrollBars = 3
            Controls.Add(vBar)
        End Sub

        Private Sub SetDimensions(ByVal r As Integer, ByVal c As Integer)
            While cells.Count > r
                cells.RemoveAt(cells.Count - 1)
                heights.RemoveAt(heights.Count - 1)
            End While
            While cells.Count < r
                cells.Add(New List(Of String))
                heights.Add(240)
            End While
            For Each line In cells
                While line.Count > c
                    line.RemoveAt(line.Count - 1)
                End While
                While line.Count < c
                    line.Add("")
                End While
            Next
            For Each l As IList In New IList() {widths, aligns, fixedAligns, datas, fields}
                While l.Count > c
                    l.RemoveAt(l.Count - 1)
                End While
                While l.Count < c
                    If l Is widths Then
                        l.Add(960)
                    ElseIf l Is fields Then
                        l.Add("")
                    ElseIf l Is datas Then
                        l.Add(Nothing)
                    Else
                        l.Add(0)
                    End If
                End While
            Next
            Invalidate()
        End Sub

        Public Property Rows As Integer
            Get
                Return cells.Count
            End Get
            Set(ByVal value As Integer)
                SetDimensions(value, Cols)
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return widths.Count
            End Get
            Set(ByVal value As Integer)
                SetDimensions(Rows, value)
            End Set
        End Property

        ' The first scrollable row (TopRow) follows the fixed rows, as in the ActiveX grid.
        Public Property FixedRows As Integer
            Get
                Return mFixedRows
            End Get
            Set(ByVal value As Integer)
                mFixedRows = value : mTopRow = value
                Invalidate()
            End Set
        End Property
        Public Property BackColorFixed As System.Drawing.Color = System.Drawing.SystemColors.Control
        ''' <summary>
        ''' These cell properties are only stored here, and nothing reads them when drawing, unlike
        ''' the ActiveX grid, which applies CellFontName, CellFontSize and CellPicture to the
        ''' current cell or selection.
        ''' </summary>
        Public Property CellFontName As String
        Public Property CellFontSize As Single
        Public Property CellPicture As System.Drawing.Image
        Public Property CellPictureAlignment As Short
        Public Property FixedCols As Integer
        Public Property Redraw As Boolean = True
        Public Property FillStyle As MSHierarchicalFlexGridLib.FillStyleSettings
        Public Property ToolTipText As String

        ''' <summary>0 none, 1 horizontal, 2 vertical, 3 both (the default); this grid draws the vertical bar only.</summary>
        Public Property ScrollBars As Integer
            Get
                Return mScrollBars
            End Get
            Set(ByVal value As Integer)
                mScrollBars = value
                Invalidate()
            End Set
        End Property
        Public Property MergeCells As Integer

        ''' <summary>Marks a row whose equal neighbouring cells merge; this grid draws them unmerged.</summary>
        Public Sub set_MergeRow(ByVal r As Integer, ByVal value As Boolean)
        End Sub

        Public Property Row As Integer
            Get
                Return mRow
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= Rows Then Throw New ArgumentException("Invalid Row value")
                mRow = value : mRowSel = value
                Invalidate()
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return mCol
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= Cols Then Throw New ArgumentException("Invalid Col value")
                mCol = value : mColSel = value
                Invalidate()
            End Set
        End Property

        Public Property RowSel As Integer
            Get
                Return mRowSel
            End Get
            Set(ByVal value As Integer)
                mRowSel = value
                Invalidate()
            End Set
        End Property

        Public Property ColSel As Integer
            Get
                Return mColSel
            End Get
            Set(ByVal value As Integer)
                mColSel = value
                Invalidate()
            End Set
        End Property

        Public Property TopRow As Integer
            Get
                Return mTopRow
            End Get
            Set(ByVal value As Integer)
                mTopRow = Math.Max(FixedRows, Math.Min(value, Rows - 1))
                Invalidate()
            End Set
        End Property

        ''' <summary>The text of the current cell.</summary>
        Public Overrides Property Text As String
            Get
                If cells.Count = 0 Then Return ""
                Return cells(mRow)(mCol)
            End Get
            Set(ByVal value As String)
                ForSelection(Sub(r, c) cells(r)(c) = value)
            End Set
        End Property

        Public Function get_TextMatrix(ByVal r As Integer, ByVal c As Integer) As String
            Return cells(r)(c)
        End Function

        Public Sub set_TextMatrix(ByVal r As Integer, ByVal c As Integer, ByVal value As String)
            cells(r)(c) = If(value, "")
            Invalidate()
        End Sub

        ''' <summary>
        ''' The band number is ignored here, so one list of widths serves every band, whereas the
        ''' ActiveX hierarchical grid keeps column widths for each band.
        ''' </summary>
        Public Function get_ColWidth(ByVal c As Integer, Optional ByVal number As Integer = 0) As Integer
            Return widths(c)
        End Function

        Public Sub set_ColWidth(ByVal c As Integer, ByVal value As Integer)
            widths(c) = value
            Invalidate()
        End Sub

        Public Sub set_ColWidth(ByVal c As Integer, ByVal number As Integer, ByVal value As Integer)
            set_ColWidth(c, value)
        End Sub

        Public Function get_RowHeight(ByVal r As Integer) As Integer
            Return heights(r)
        End Function

        Public Sub set_RowHeight(ByVal r As Integer, ByVal value As Integer)
            heights(r) = value
            Invalidate()
        End Sub

        Public Function get_ColAlignment(ByVal c As Integer) As Short
            Return CShort(aligns(c))
        End Function

        ''' <summary>Column -1 sets every column.</summary>
        Public Sub set_ColAlignment(ByVal c As Integer, ByVal value As Short)
            For i As Integer = If(c < 0, 0, c) To If(c < 0, Cols - 1, c)
                aligns(i) = value
            Next
            Invalidate()
        End Sub

        Public Function get_ColAlignmentFixed(ByVal c As Integer) As Short
            Return CShort(fixedAligns(c))
        End Function

        Public Sub set_ColAlignmentFixed(ByVal c As Integer, ByVal value As Short)
            For i As Integer = If(c < 0, 0, c) To If(c < 0, Cols - 1, c)
                fixedAligns(i) = value
            Next
            Invalidate()
        End Sub

        Public Function get_ColData(ByVal c As Integer) As Integer
            Return CInt(Val(datas(c)))
        End Function

        Public Sub set_ColData(ByVal c As Integer, ByVal value As Integer)
            datas(c) = value
        End Sub

        ''' <summary>The field a bound column shows.</summary>
        Public Function get_DataField(ByVal number As Integer, ByVal c As Integer) As String
            ' The band number is ignored here as well, so every band reports the same field for a
            ' column.
            Return fields(c)
        End Function

        Private Sub ForSelection(ByVal act As Action(Of Integer, Integer))
            If FillStyle = MSHierarchicalFlexGridLib.FillStyleSettings.flexFillRepeat Then
                For r As Integer = Math.Min(mRow, mRowSel) To Math.Max(mRow, mRowSel)
                    For c As Integer = Math.Min(mCol, mColSel) To Math.Max(mCol, mColSel)
                        act(r, c)
                    Next
                Next
            Else
                act(mRow, mCol)
            End If
            Invalidate()
        End Sub

        Private Function Key(ByVal r As Integer, ByVal c As Integer) As Long
            Return CLng(r) * 100000L + c
        End Function

        Public Property CellBackColor As System.Drawing.Color
            Get
                Dim v As System.Drawing.Color
                Return If(backColors.TryGetValue(Key(mRow, mCol), v), v, BackColor)
            End Get
            Set(ByVal value As System.Drawing.Color)
                ForSelection(Sub(r, c) backColors(Key(r, c)) = value)
            End Set
        End Property

        Public Property CellForeColor As System.Drawing.Color
            Get
                Dim v As System.Drawing.Color
                Return If(foreColors.TryGetValue(Key(mRow, mCol), v), v, ForeColor)
            End Get
            Set(ByVal value As System.Drawing.Color)
                ForSelection(Sub(r, c) foreColors(Key(r, c)) = value)
            End Set
        End Property

        Public Property CellFontBold As Boolean
            Get
                Return bolds.Contains(Key(mRow, mCol))
            End Get
            Set(ByVal value As Boolean)
                ForSelection(Sub(r, c)
                                 If value Then bolds.Add(Key(r, c)) Else bolds.Remove(Key(r, c))
                             End Sub)
            End Set
        End Property

        ''' <summary>Sorts the rows from Row to RowSel on column Col: 1/2 generic ascending/descending, 3/4 numeric, 5/6 text.</summary>
        Public WriteOnly Property Sort As Integer
            Set(ByVal value As Integer)
                ' Only column Col is the key here, and settings 7 and 8 sort without case like 5
                ' and 6. The ActiveX grid keys on the columns from Col to ColSel, left to right,
                ' and treats 7 and 8 as case-sensitive. A setting of 0 sorts text descending here,
                ' where the ActiveX grid sorts nothing.
                Dim a As Integer = Math.Max(FixedRows, Math.Min(mRow, mRowSel)), b As Integer = Math.Max(mRow, mRowSel)
                If a = b AndAlso a = FixedRows Then b = Rows - 1
                If b <= a Then Return
                Dim c As Integer = mCol
                Dim part = cells.GetRange(a, b - a + 1)
                Dim numeric As Boolean = value = 3 OrElse value = 4 OrElse ((value = 1 OrElse value = 2) AndAlso part.All(Function(l) IsNumeric(l(c))))
                Dim sorted As List(Of List(Of String))
                If numeric Then
                    sorted = part.OrderBy(Function(l) Val(l(c))).ToList()
                Else
                    sorted = part.OrderBy(Function(l) l(c), StringComparer.OrdinalIgnoreCase).ToList()
                End If
                If value Mod 2 = 0 Then sorted.Reverse()
                For i As Integer = 0 To sorted.Count - 1
                    cells(a + i) = sorted(i)
                Next
                Invalidate()
            End Set
        End Property

        Public Sub Clear()
            For Each line In cells
                For c As Integer = 0 To line.Count - 1
                    line(c) = ""
                Next
            Next
            backColors.Clear() : foreColors.Clear() : bolds.Clear()
            Invalidate()
        End Sub

        ''' <summary>Binding a Recordset lays out its field names in row 0 and its records below.</summary>
        Public Property Recordset As ADODB.Recordset
            Get
                Return rs
            End Get
            Set(ByVal value As ADODB.Recordset)
                rs = value
                Dim n As Integer = value.Fields.Count
                Dim records As New List(Of Object())
                If Not value.EOF Then value.MoveFirst()
                While Not value.EOF
                    Dim line(n - 1) As Object
                    For c As Integer = 0 To n - 1
                        line(c) = value.Fields(c).Value
                    Next
                    records.Add(line)
                    value.MoveNext()
                End While
                If records.Count > 0 Then value.MoveFirst()
                SetDimensions(0, 0)
                SetDimensions(Math.Max(2, records.Count + 1), n + FixedCols)
                ' A date shows as the ActiveX grid shows it: a midnight date as its date alone.
                For c As Integer = 0 To n - 1
                    fields(c + FixedCols) = value.Fields(c).Name
                    cells(0)(c + FixedCols) = value.Fields(c).Name
                    For r As Integer = 0 To records.Count - 1
                        cells(r + 1)(c + FixedCols) = If(TypeOf records(r)(c) Is Date, CStr(records(r)(c)), Convert.ToString(records(r)(c)))
                    Next
                Next
                mRow = Math.Min(1, Rows - 1) : mRowSel = mRow : mTopRow = FixedRows
                mCol = FixedCols : mColSel = mCol
            End Set
        End Property

        Private Function Px(ByVal twips As Integer) As Integer
            Return Math.Max(0, twips \ 15)
        End Function

        ' The cell under a point, or -1.
        Private Function HitTest(ByVal p As System.Drawing.Point, ByRef r As Integer, ByRef c As Integer) As Boolean
            Dim y As Integer = 0
            r = -1 : c = -1
            For i As Integer = 0 To Rows - 1
                If i >= FixedRows AndAlso i < mTopRow Then Continue For
                If p.Y >= y AndAlso p.Y < y + Px(heights(i)) Then r = i : Exit For
                y += Px(heights(i))
            Next
            Dim x As Integer = 0
            For j As Integer = 0 To Cols - 1
                If p.X >= x AndAlso p.X < x + Px(widths(j)) Then c = j : Exit For
                x += Px(widths(j))
            Next
            Return r >= 0 AndAlso c >= 0
        End Function

        ' The last scrollable row wholly shown when top is the first one (top itself at least).
        Private Function LastShownRow(ByVal top As Integer) As Integer
            Dim y As Integer = 0
            For i As Integer = 0 To Math.Min(FixedRows, Rows) - 1
                y += Px(heights(i))
            Next
            Dim r As Integer = top
            While r < Rows AndAlso y + Px(heights(r)) <= ClientSize.Height
                y += Px(heights(r)) : r += 1
            End While
            Return Math.Max(top, r - 1)
        End Function

        ' The vertical bar shows when ScrollBars asks for it and the rows overflow; it follows TopRow.
        Private Sub UpdateBar()
            Dim show As Boolean = (mScrollBars = 2 OrElse mScrollBars = 3) AndAlso Rows > FixedRows AndAlso LastShownRow(FixedRows) < Rows - 1
            If show Then
                vBar.Minimum = FixedRows
                vBar.Maximum = Rows - 1
                vBar.LargeChange = Math.Max(1, LastShownRow(mTopRow) - mTopRow + 1)
                vBar.Value = Math.Min(mTopRow, vBar.Maximum)
            End If
            vBar.Visible = show
        End Sub

        Private Sub vBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles vBar.ValueChanged
            If vBar.Visible AndAlso vBar.Value <> mTopRow Then TopRow = vBar.Value
        End Sub

        ' The bar is part of the grid: the keys stay with the grid.
        Private Sub vBar_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles vBar.GotFocus
            Focus()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            TopRow = mTopRow - Math.Sign(e.Delta) * SystemInformation.MouseWheelScrollLines
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            UpdateBar()
            If Not Redraw Then Return
            Dim g = e.Graphics
            g.Clear(BackColor)
            Dim y As Integer = 0
            For r As Integer = 0 To Rows - 1
                If r >= FixedRows AndAlso r < mTopRow Then Continue For
                Dim h As Integer = Px(heights(r))
                Dim x As Integer = 0
                For c As Integer = 0 To Cols - 1
                    Dim w As Integer = Px(widths(c))
                    If w > 0 AndAlso h > 0 Then
                        Dim rect As New System.Drawing.Rectangle(x, y, w, h)
                        Dim back As System.Drawing.Color = BackColor
                        If r < FixedRows OrElse c < FixedCols Then back = BackColorFixed
                        Dim setColor As System.Drawing.Color
                        If backColors.TryGetValue(Key(r, c), setColor) Then back = setColor
                        If r >= FixedRows AndAlso c >= FixedCols AndAlso r >= Math.Min(mRow, mRowSel) AndAlso r <= Math.Max(mRow, mRowSel) AndAlso c >= Math.Min(mCol, mColSel) AndAlso c <= Math.Max(mCol, mColSel) AndAlso Not (r = mRow AndAlso c = mCol) Then back = System.Drawing.SystemColors.Highlight
                        Using b As New System.Drawing.SolidBrush(back)
                            g.FillRectangle(b, rect)
                        End Using
                        g.DrawRectangle(System.Drawing.Pens.Gray, rect)
                        Dim fore As System.Drawing.Color = ForeColor
                        If foreColors.TryGetValue(Key(r, c), setColor) Then fore = setColor
                        Using f As New System.Drawing.Font(Font, If(bolds.Contains(Key(r, c)), System.Drawing.FontStyle.Bold, System.Drawing.FontStyle.Regular)),
                              b As New System.Drawing.SolidBrush(fore),
                              sf As New System.Drawing.StringFormat() With {.LineAlignment = System.Drawing.StringAlignment.Center, .Trimming = System.Drawing.StringTrimming.EllipsisCharacter, .FormatFlags = System.Drawing.StringFormatFlags.NoWrap}
                            Dim al As Integer = If(r < FixedRows, fixedAligns(c), aligns(c))
                            ' Only the horizontal part of the setting is used here: 0 to 2 are
                            ' left, 3 to 5 centre, and 6 and up right, and every cell is centred
                            ' vertically. The ActiveX grid also aligns top or bottom, and its
                            ' general setting 9 puts text left and numbers right.
                            sf.Alignment = If(al >= 6, System.Drawing.StringAlignment.Far, If(al >= 3, System.Drawing.StringAlignment.Center, System.Drawing.StringAlignment.Near))
                            g.DrawString(cells(r)(c), f, b, New System.Drawing.RectangleF(rect.X + 2, rect.Y, rect.Width - 4, rect.Height), sf)
                        End Using
                        If r = mRow AndAlso c = mCol AndAlso r >= FixedRows AndAlso c >= FixedCols Then ControlPaint.DrawFocusRectangle(g, System.Drawing.Rectangle.Inflate(rect, -1, -1))
                    End If
                    x += w
                Next
                y += h
                If y > Height Then Exit For
            Next
        End Sub

        ''' <summary>
        ''' Here a press picks one cell and raises ClickEvent at once, and a press on a fixed cell
        ''' leaves the selection as it was. The ActiveX grid also extends the selection by dragging
        ''' or with Shift, and raises Click when the button is released.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim r, c As Integer
            If HitTest(e.Location, r, c) AndAlso r >= FixedRows AndAlso c >= FixedCols Then
                mRow = r : mCol = c : mRowSel = r : mColSel = c
                Invalidate()
            End If
            RaiseEvent ClickEvent(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            RaiseEvent DblClick(Me, e)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Return (keyData And Keys.KeyCode) = Keys.Up OrElse (keyData And Keys.KeyCode) = Keys.Down OrElse (keyData And Keys.KeyCode) = Keys.Left OrElse (keyData And Keys.KeyCode) = Keys.Right OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' Only the four arrow keys move the current cell here, and Shift does not extend the
            ' selection. The ActiveX grid also moves it with Page Up, Page Down, Home and End.
            Select Case e.KeyCode
                Case Keys.Down : If mRow < Rows - 1 Then mRow += 1
                Case Keys.Up : If mRow > FixedRows Then mRow -= 1
                Case Keys.Right : If mCol < Cols - 1 Then mCol += 1
                Case Keys.Left : If mCol > FixedCols Then mCol -= 1
            End Select
            mRowSel = mRow : mColSel = mCol
            ' The current row stays in view: TopRow follows it.
            If mRow >= FixedRows Then
                If mRow < mTopRow Then mTopRow = mRow
                While mTopRow < mRow AndAlso LastShownRow(mTopRow) < mRow
                    mTopRow += 1
                End While
            End If
            Invalidate()
            RaiseEvent KeyDownEvent(Me, e)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            RaiseEvent KeyPressEvent(Me, e)
        End Sub
    End Class

End Namespace

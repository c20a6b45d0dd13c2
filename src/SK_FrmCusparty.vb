Namespace pmsCommonNet4.Criteria
    ''' <summary>
    ''' The report criteria picker that Sk_ModCusparty.Sk_LoadCusparty lays out: up to four lists
    ''' (MSHFlexGrid1-4, column 0 the tick, column 1 the flag, the data from column 2), a text box
    ''' and two check boxes. Space ticks the current row and F3 all rows (SK_CuspartyMultiSelection),
    ''' typing searches the current column (Label5 holds the typed text). OK closes; Cancel or Esc
    ''' sets cbCheckReject. It stands in its own namespace so that the module field of the same
    ''' name, SK_FrmCusparty, is what the reports reach.
    ''' </summary>
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Public Class SK_FrmCusparty
        Inherits System.Windows.Forms.Form

        Friend WithEvents Text1 As System.Windows.Forms.TextBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        ''' <summary>
        ''' The search text is kept upper-case, and it is cleared whenever a grid gains focus, so a
        ''' search never carries over from one grid to another.
        ''' </summary>
        Friend WithEvents Label5 As System.Windows.Forms.Label
        ''' <summary>
        ''' Stays hidden and works only as the result flag: True after Cancel or Esc, False after
        ''' OK.
        ''' </summary>
        Friend WithEvents cbCheckReject As System.Windows.Forms.CheckBox
        Friend WithEvents Check1 As System.Windows.Forms.CheckBox
        Friend WithEvents Check2 As System.Windows.Forms.CheckBox
        Friend WithEvents MSHFlexGrid1 As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
        Friend WithEvents MSHFlexGrid2 As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
        Friend WithEvents MSHFlexGrid3 As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
        Friend WithEvents MSHFlexGrid4 As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid
        Friend WithEvents LblGrid1 As System.Windows.Forms.Label
        Friend WithEvents LblGrid2 As System.Windows.Forms.Label
        Friend WithEvents LblGrid3 As System.Windows.Forms.Label
        Friend WithEvents LblGrid4 As System.Windows.Forms.Label
        Friend WithEvents lblCon1 As System.Windows.Forms.Label
        Friend WithEvents lblCon2 As System.Windows.Forms.Label
        Friend WithEvents lblCon3 As System.Windows.Forms.Label
        Friend WithEvents lblCon4 As System.Windows.Forms.Label
        Friend WithEvents BtnOk As System.Windows.Forms.Button
        Friend WithEvents BtnCancel As System.Windows.Forms.Button

        Private Sub InitializeComponent()
            Me.Text1 = New System.Windows.Forms.TextBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.Label5 = New System.Windows.Forms.Label()
            Me.cbCheckReject = New System.Windows.Forms.CheckBox()
            Me.Check1 = New System.Windows.Forms.CheckBox()
            Me.Check2 = New System.Windows.Forms.CheckBox()
            Me.MSHFlexGrid1 = New AxMSHierarchicalFlexGridLib.AxMSHFlexGrid()
            Me.MSHFlexGrid2 = New AxMSHierarchicalFlexGridLib.AxMSHFlexGrid()
            Me.MSHFlexGrid3 = New AxMSHierarchicalFlexGridLib.AxMSHFlexGrid()
            Me.MSHFlexGrid4 = New AxMSHierarchicalFlexGridLib.AxMSHFlexGrid()
            Me.LblGrid1 = New System.Windows.Forms.Label()
            Me.LblGrid2 = New System.Windows.Forms.Label()
            Me.LblGrid3 = New System.Windows.Forms.Label()
            Me.LblGrid4 = New System.Windows.Forms.Label()
            Me.lblCon1 = New System.Windows.Forms.Label()
            Me.lblCon2 = New System.Windows.Forms.Label()
            Me.lblCon3 = New System.Windows.Forms.Label()
            Me.lblCon4 = New System.Windows.Forms.Label()
            Me.BtnOk = New System.Windows.Forms.Button()
            Me.BtnCancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.Label1.Location = New System.Drawing.Point(5, 4)
            Me.Label1.Size = New System.Drawing.Size(400, 18)
            Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
            Me.Label5.Location = New System.Drawing.Point(410, 4)
            Me.Label5.Size = New System.Drawing.Size(128, 18)
            Me.Label2.Location = New System.Drawing.Point(5, 346)
            Me.Label2.Size = New System.Drawing.Size(120, 20)
            Me.Text1.Location = New System.Drawing.Point(130, 344)
            Me.Text1.Size = New System.Drawing.Size(140, 20)
            Me.Check1.Location = New System.Drawing.Point(5, 370)
            Me.Check1.Size = New System.Drawing.Size(265, 20)
            Me.Check2.Location = New System.Drawing.Point(273, 370)
            Me.Check2.Size = New System.Drawing.Size(265, 20)
            Me.cbCheckReject.Visible = False
            For Each l As System.Windows.Forms.Control In New System.Windows.Forms.Control() {Me.LblGrid1, Me.LblGrid2, Me.LblGrid3, Me.LblGrid4, Me.lblCon1, Me.lblCon2, Me.lblCon3, Me.lblCon4}
                l.Visible = False
            Next
            Me.BtnOk.Location = New System.Drawing.Point(372, 396)
            Me.BtnOk.Size = New System.Drawing.Size(80, 26)
            Me.BtnOk.Text = "&OK"
            Me.BtnCancel.Location = New System.Drawing.Point(458, 396)
            Me.BtnCancel.Size = New System.Drawing.Size(80, 26)
            Me.BtnCancel.Text = "&Cancel"
            Me.AcceptButton = Me.BtnOk
            Me.CancelButton = Me.BtnCancel
            Me.ClientSize = New System.Drawing.Size(543, 428)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label5, Me.MSHFlexGrid1, Me.MSHFlexGrid2, Me.MSHFlexGrid3, Me.MSHFlexGrid4, Me.Label2, Me.Text1, Me.Check1, Me.Check2, Me.cbCheckReject, Me.LblGrid1, Me.LblGrid2, Me.LblGrid3, Me.LblGrid4, Me.lblCon1, Me.lblCon2, Me.lblCon3, Me.lblCon4, Me.BtnOk, Me.BtnCancel})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Select The Range"
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' One handler serves all four grids: sender tells SK_CuspartyMultiSelection which grid to
        ''' act on, and the Shift state goes in as 1 or 0.
        ''' </summary>
        Private Sub Grid_KeyDownEvent(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MSHFlexGrid1.KeyDownEvent, MSHFlexGrid2.KeyDownEvent, MSHFlexGrid3.KeyDownEvent, MSHFlexGrid4.KeyDownEvent
            SK_CuspartyMultiSelection(Me, e.KeyValue, sender, If(e.Shift, 1, 0))
        End Sub

        Private Sub Grid_KeyPressEvent(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MSHFlexGrid1.KeyPressEvent, MSHFlexGrid2.KeyPressEvent, MSHFlexGrid3.KeyPressEvent, MSHFlexGrid4.KeyPressEvent
            ' Space, Enter and Esc return before the search, so they never become part of the
            ' search text or rerun it.
            Select Case Asc(e.KeyChar)
                Case 32, 13, 27
                    Exit Sub
                Case 8
                    ' Backspace drops the last character. On empty text nothing changes, but the
                    ' search below still reruns.
                    If Label5.Text <> "" Then Label5.Text = Label5.Text.Substring(0, Label5.Text.Length - 1)
                Case Else
                    ' Any other key is appended and the whole text is upper-cased, so typing a
                    ' then b gives "AB".
                    Label5.Text = UCase(Label5.Text & e.KeyChar)
            End Select
            ' The search reruns on the full text after every change, against the grid that raised
            ' the event.
            SK_ResetCuspartygridtext(sender, Label5.Text)
        End Sub

        Private Sub Grid_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles MSHFlexGrid1.Enter, MSHFlexGrid2.Enter, MSHFlexGrid3.Enter, MSHFlexGrid4.Enter
            Label5.Text = ""
        End Sub

        Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOk.Click
            ' Clearing the flag matters when the same form is shown again after a cancel. Setting
            ' DialogResult also closes the modal dialog.
            cbCheckReject.Checked = False
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
            ' Esc lands here too, because the form's CancelButton is this button.
            cbCheckReject.Checked = True
            Me.DialogResult = DialogResult.Cancel
        End Sub
    End Class
End Namespace

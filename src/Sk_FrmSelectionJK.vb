Namespace pmsCommonNet4
    ''' <summary>
    ''' The selection window of PmsLoanV4Global.Sk_Selectionwindow: MSHFlexGrid1 shows the rows of
    ''' the SQL in its Tag, typing searches the current column (Label1 holds the typed text), Enter
    ''' or a double click picks the row's first column into Text1, Esc cancels (Text2 "1"). Insert
    ''' opens the master form handed to Sk_Selectionwindow and reloads the list.
    ''' </summary>
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Public Class Sk_FrmSelectionJK
        Inherits System.Windows.Forms.Form

        Friend WithEvents Text1 As System.Windows.Forms.TextBox
        ''' <summary>
        ''' Hidden. "1" means cancelled and "0" means a row was picked.
        ''' </summary>
        Friend WithEvents Text2 As System.Windows.Forms.TextBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Label3 As System.Windows.Forms.Label
        ''' <summary>
        ''' Its visibility is the signal: once Sk_Setsearchtext leaves it hidden, the key handler
        ''' ends the dialog.
        ''' </summary>
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents MSHFlexGrid1 As AxMSHierarchicalFlexGridLib.AxMSHFlexGrid

        Private Sub InitializeComponent()
            Me.Text1 = New System.Windows.Forms.TextBox()
            Me.Text2 = New System.Windows.Forms.TextBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.GroupBox1 = New System.Windows.Forms.GroupBox()
            Me.MSHFlexGrid1 = New AxMSHierarchicalFlexGridLib.AxMSHFlexGrid()
            Me.SuspendLayout()
            Me.Text1.Visible = False
            Me.Text2.Visible = False
            Me.Label1.Location = New System.Drawing.Point(4, 4)
            Me.Label1.Size = New System.Drawing.Size(200, 18)
            Me.Label2.Location = New System.Drawing.Point(210, 4)
            Me.Label2.Size = New System.Drawing.Size(10, 18)
            Me.Label2.Visible = False
            Me.Label3.Location = New System.Drawing.Point(220, 4)
            Me.Label3.Size = New System.Drawing.Size(150, 18)
            Me.Label3.Visible = False
            Me.GroupBox1.Location = New System.Drawing.Point(2, 22)
            Me.GroupBox1.Size = New System.Drawing.Size(376, 236)
            Me.MSHFlexGrid1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.GroupBox1.Controls.Add(Me.MSHFlexGrid1)
            Me.ClientSize = New System.Drawing.Size(380, 260)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Text1, Me.Text2, Me.Label1, Me.Label2, Me.Label3, Me.GroupBox1})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Me.Text = "Selection"
            Me.ResumeLayout(False)
        End Sub

        Private Sub Sk_FrmSelectionJK_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            ' Showing the group again lets the form be reused, and focusing the grid sends typing
            ' straight to it.
            GroupBox1.Visible = True
            MSHFlexGrid1.Focus()
        End Sub

        Private Sub MSHFlexGrid1_KeyPressEvent(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MSHFlexGrid1.KeyPressEvent
            Sk_Setsearchtext(MSHFlexGrid1, Text1, Label1, Asc(e.KeyChar), GroupBox1)
            ' A hidden group after the helper means the selection is over. Key 27 (Esc) gives
            ' Cancel, and any other key gives OK.
            If Not GroupBox1.Visible Then
                Text2.Text = If(Asc(e.KeyChar) = 27, "1", "0")
                Me.DialogResult = If(Text2.Text = "1", DialogResult.Cancel, DialogResult.OK)
            End If
        End Sub

        Private Sub MSHFlexGrid1_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MSHFlexGrid1.DblClick
            ' A double click is treated as Enter (character 13), so it takes the same path as a
            ' keyboard pick.
            MSHFlexGrid1_KeyPressEvent(sender, New KeyPressEventArgs(Chr(13)))
        End Sub

        Private Sub MSHFlexGrid1_KeyDownEvent(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MSHFlexGrid1.KeyDownEvent
            ' Insert does nothing unless a master form was handed over in P_SelWndMForm.
            If e.KeyCode = Keys.Insert AndAlso P_SelWndMForm IsNot Nothing Then Sk_SelWndMasterCreation(MSHFlexGrid1)
        End Sub

        Private Sub Sk_FrmSelectionJK_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            ' Closing while the group is still shown, for example from the title bar, counts as a
            ' cancel. After a key has ended the dialog, the group is hidden and Text2 keeps its
            ' value.
            If GroupBox1.Visible Then Text2.Text = "1"
        End Sub
    End Class
End Namespace

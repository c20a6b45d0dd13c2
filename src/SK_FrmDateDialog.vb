Namespace pmsCommonNet4
    ''' <summary>
    ''' The from/to date dialog of the reports (SK_ModGlobal.Sk_CallDateDialog): two masked dates,
    ''' dd/MM/yyyy. OK closes with both dates as typed; Cancel or Esc sets AccessibleDescription to
    ''' "1". With CheckFinYearjk 1 the dates must lie in the company's financial year.
    ''' </summary>
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Public Class SK_FrmDateDialog
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Only the value 1 turns on the financial-year check. The default 0 skips it.
        ''' </summary>
        Public CheckFinYearjk As Integer
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        ''' <summary>
        ''' The mask admits digits only, and the text read later includes the slashes.
        ''' </summary>
        Friend WithEvents MaskedTextBox1 As System.Windows.Forms.MaskedTextBox
        Friend WithEvents MaskedTextBox2 As System.Windows.Forms.MaskedTextBox
        Friend WithEvents BtnOk As System.Windows.Forms.Button
        Friend WithEvents BtnCancel As System.Windows.Forms.Button

        Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.MaskedTextBox1 = New System.Windows.Forms.MaskedTextBox()
            Me.MaskedTextBox2 = New System.Windows.Forms.MaskedTextBox()
            Me.BtnOk = New System.Windows.Forms.Button()
            Me.BtnCancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.Label1.Location = New System.Drawing.Point(12, 15)
            Me.Label1.Size = New System.Drawing.Size(80, 20)
            Me.Label1.Text = "From Date"
            Me.Label2.Location = New System.Drawing.Point(12, 45)
            Me.Label2.Size = New System.Drawing.Size(80, 20)
            Me.Label2.Text = "To Date"
            Me.MaskedTextBox1.Location = New System.Drawing.Point(100, 12)
            Me.MaskedTextBox1.Mask = "00/00/0000"
            Me.MaskedTextBox1.Size = New System.Drawing.Size(100, 20)
            Me.MaskedTextBox2.Location = New System.Drawing.Point(100, 42)
            Me.MaskedTextBox2.Mask = "00/00/0000"
            Me.MaskedTextBox2.Size = New System.Drawing.Size(100, 20)
            Me.BtnOk.Location = New System.Drawing.Point(30, 78)
            Me.BtnOk.Size = New System.Drawing.Size(75, 25)
            Me.BtnOk.Text = "&OK"
            Me.BtnCancel.Location = New System.Drawing.Point(115, 78)
            Me.BtnCancel.Size = New System.Drawing.Size(75, 25)
            Me.BtnCancel.Text = "&Cancel"
            Me.AcceptButton = Me.BtnOk
            Me.CancelButton = Me.BtnCancel
            Me.ClientSize = New System.Drawing.Size(220, 115)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label2, Me.MaskedTextBox1, Me.MaskedTextBox2, Me.BtnOk, Me.BtnCancel})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.KeyPreview = True
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Select The Date Range"
            Me.ResumeLayout(False)
        End Sub

        ' Both boxes start with the range last chosen (cdt1, cdt2) where one was set.
        Private Sub SK_FrmDateDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            If cdt1 <> Date.MinValue Then MaskedTextBox1.Text = Format(cdt1, "dd/MM/yyyy")
            If cdt2 <> Date.MinValue Then MaskedTextBox2.Text = Format(cdt2, "dd/MM/yyyy")
        End Sub

        Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOk.Click
            ' Both checks run only when both boxes parse as dates. Otherwise the dialog still
            ' closes with OK and the text as typed.
            If IsDate(MaskedTextBox1.Text) AndAlso IsDate(MaskedTextBox2.Text) Then
                ' Equal dates pass, so a one-day range is allowed.
                If CDate(MaskedTextBox1.Text) > CDate(MaskedTextBox2.Text) Then
                    MsgBox("From date is after the to date", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                ' State 1 is an open ADO connection. When the connection is closed, the
                ' financial-year check is skipped.
                If CheckFinYearjk = 1 AndAlso G_con.State = 1 Then
                    Dim Rd As New ADODB.Recordset
                    ' A static cursor is opened so that RecordCount gives the real row count
                    ' rather than -1.
                    Rd.Open("Select yearfrom, yearto From Company", G_con, ADODB.CursorTypeEnum.adOpenStatic)
                    ' Only the first Company row is compared, and a date equal to yearfrom or
                    ' yearto passes.
                    If Rd.RecordCount > 0 AndAlso (CDate(MaskedTextBox1.Text) < Rd.Fields("yearfrom").Value OrElse CDate(MaskedTextBox2.Text) > Rd.Fields("yearto").Value) Then
                        Rd.Close()
                        MsgBox("The dates must lie in the financial year", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                    Rd.Close()
                End If
            End If
            ' "0" replaces any "1" left by an earlier cancel when the same form is reused.
            AccessibleDescription = "0"
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
            ' Esc also lands here, since the form's CancelButton is this button.
            AccessibleDescription = "1"
            Me.DialogResult = DialogResult.Cancel
        End Sub
    End Class
End Namespace

Namespace pmsCommonNet4
    ''' <summary>A titled grid that shows a table handed in by its caller.</summary>
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Public Class pmsFrmCommonGridForm
        Inherits System.Windows.Forms.Form

        Friend WithEvents lblTitle As System.Windows.Forms.Label
        ''' <summary>
        ''' The label docks at the top and the grid fills the rest. The grid is read-only with no
        ''' new-row line.
        ''' </summary>
        Friend WithEvents dg As System.Windows.Forms.DataGridView

        Private Sub InitializeComponent()
            Me.lblTitle = New System.Windows.Forms.Label()
            Me.dg = New System.Windows.Forms.DataGridView()
            CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
            Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            Me.lblTitle.Height = 28
            Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.dg.Dock = System.Windows.Forms.DockStyle.Fill
            Me.dg.AllowUserToAddRows = False
            Me.dg.ReadOnly = True
            Me.ClientSize = New System.Drawing.Size(520, 340)
            Me.Controls.Add(Me.dg)
            Me.Controls.Add(Me.lblTitle)
            Me.Text = "Details"
            CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace

Namespace pmsCommonNet4
    ''' <summary>
    ''' The tax breakdown of an invoice: mdlTaxDetails.pmsSetTaxDetails fills dsTax (table
    ''' tblTaxDetails, a row per tax entry of a product position) and pmsSaveModifyTaxDetails saves
    ''' it. ArrProductPosjk.unAddedProduct lists the product positions still without tax rows.
    ''' </summary>
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Public Class pmsFrmTaxDetails
        Inherits System.Windows.Forms.Form

        Public Class ProductPositions
            ''' <summary>
            ''' The list starts empty, and the caller fills it with product positions that have no
            ''' tax rows yet.
            ''' </summary>
            Public unAddedProduct As New List(Of Integer)
        End Class

        ''' <summary>
        ''' The caller fills this before the form loads.
        ''' </summary>
        Public dsTax As New DataSet()
        Public ArrProductPosjk As New ProductPositions()
        Friend WithEvents lblPartyName As System.Windows.Forms.Label
        Friend WithEvents dgTax As System.Windows.Forms.DataGridView

        Private Sub InitializeComponent()
            Me.lblPartyName = New System.Windows.Forms.Label()
            Me.dgTax = New System.Windows.Forms.DataGridView()
            CType(Me.dgTax, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            Me.lblPartyName.Dock = System.Windows.Forms.DockStyle.Top
            Me.lblPartyName.Height = 24
            Me.dgTax.Dock = System.Windows.Forms.DockStyle.Fill
            Me.dgTax.AllowUserToAddRows = False
            Me.dgTax.ReadOnly = True
            Me.ClientSize = New System.Drawing.Size(640, 300)
            Me.Controls.Add(Me.dgTax)
            Me.Controls.Add(Me.lblPartyName)
            Me.Text = "Tax Details"
            CType(Me.dgTax, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
        End Sub

        Private Sub pmsFrmTaxDetails_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' The grid is bound only at load time and only if tblTaxDetails exists. A table added
            ' later is not shown.
            If dsTax.Tables.Contains("tblTaxDetails") Then dgTax.DataSource = dsTax.Tables("tblTaxDetails")
        End Sub
    End Class
End Namespace

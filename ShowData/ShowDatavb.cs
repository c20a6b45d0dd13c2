/*
 * A confirmation dialog: the caller sets formType and dataforshow before showing it. On load, only
 * formType "CONVERTORDERTOSALE" binds the table and sizes its columns. Convert sets IsConvert and
 * hides the form, while Skip closes it and leaves IsConvert false.
 */
using System;
using System.Data;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace pmsCommonNet4
{
	public partial class ShowData
	{
		public ShowData()
		{
			Load += new System.EventHandler(ShowDatavb_Load);
			formType = "";
			objOrderToSale = new asClsConvertOrderToSale();
			IsConvert = false;
			InitializeComponent();
		}

		public string formType;
		public DataTable dataforshow;
		private asClsConvertOrderToSale objOrderToSale;

		private void ShowDatavb_Load(object sender, EventArgs e)
		{
			if (Operators.CompareString(formType, "CONVERTORDERTOSALE", false) == 0)
			{
				dgvShowRecords.DataSource = dataforshow;
				dgvShowRecords.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
				// The table needs at least eight columns, or these indexes throw.
				dgvShowRecords.Columns[0].Width = 55;
				dgvShowRecords.Columns[1].Width = 195;
				dgvShowRecords.Columns[2].Width = 70;
				dgvShowRecords.Columns[3].Width = 100;
				dgvShowRecords.Columns[4].Width = 100;
				dgvShowRecords.Columns[5].Width = 70;
				dgvShowRecords.Columns[6].Width = 70;
				dgvShowRecords.Columns[7].Width = 70;
				dgvShowRecords.Width = 670;
				this.Width = 680;
			}
		}

		public bool IsConvert;

		private void btnConvert_Click(object sender, EventArgs e)
		{
			IsConvert = true;
			// The form is hidden rather than closed, so the caller can still read IsConvert.
			this.Hide();
		}

		private void btnSkip_Click(object sender, EventArgs e)
		{
			Close();
		}
	}
}

using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace pmsCommonNet4
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class ShowData : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		[System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
		[System.Runtime.CompilerServices.AccessedThroughProperty("dgvShowRecords")]
		private System.Windows.Forms.DataGridView _dgvShowRecords;
		[System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
		[System.Runtime.CompilerServices.AccessedThroughProperty("Label1")]
		private System.Windows.Forms.Label _Label1;
		[System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
		[System.Runtime.CompilerServices.AccessedThroughProperty("btnConvert")]
		private System.Windows.Forms.Button _btnConvert;
		[System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
		[System.Runtime.CompilerServices.AccessedThroughProperty("btnSkip")]
		private System.Windows.Forms.Button _btnSkip;

		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.dgvShowRecords = new System.Windows.Forms.DataGridView();
			this.Label1 = new System.Windows.Forms.Label();
			this.btnConvert = new System.Windows.Forms.Button();
			this.btnSkip = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)this.dgvShowRecords).BeginInit();
			this.SuspendLayout();
			//
			//dgvShowRecords
			//
			this.dgvShowRecords.AllowUserToAddRows = false;
			this.dgvShowRecords.AllowUserToDeleteRows = false;
			this.dgvShowRecords.AllowUserToResizeColumns = false;
			this.dgvShowRecords.AllowUserToResizeRows = false;
			this.dgvShowRecords.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvShowRecords.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
			this.dgvShowRecords.Location = new System.Drawing.Point(1, 1);
			this.dgvShowRecords.Name = "dgvShowRecords";
			this.dgvShowRecords.ReadOnly = true;
			this.dgvShowRecords.RowHeadersWidth = 4;
			this.dgvShowRecords.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
			this.dgvShowRecords.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
			this.dgvShowRecords.Size = new System.Drawing.Size(557, 160);
			this.dgvShowRecords.TabIndex = 0;
			//
			//Label1
			//
			this.Label1.AutoSize = true;
			this.Label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.Label1.Location = new System.Drawing.Point(170, 164);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(220, 16);
			this.Label1.TabIndex = 1;
			this.Label1.Text = "Are you sure want To convert ?";
			//
			//btnConvert
			//
			this.btnConvert.BackColor = System.Drawing.Color.FromArgb(100, 192, 0);
			this.btnConvert.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(66, 124, 4);
			this.btnConvert.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnConvert.Font = new System.Drawing.Font("Arial", 9.75f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.btnConvert.ForeColor = System.Drawing.Color.White;
			this.btnConvert.Location = new System.Drawing.Point(34, 191);
			this.btnConvert.Name = "btnConvert";
			this.btnConvert.Size = new System.Drawing.Size(95, 27);
			this.btnConvert.TabIndex = 176;
			this.btnConvert.Text = "&Convert";
			this.btnConvert.UseVisualStyleBackColor = false;
			//
			//btnSkip
			//
			this.btnSkip.BackColor = System.Drawing.Color.FromArgb(100, 192, 0);
			this.btnSkip.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(66, 124, 4);
			this.btnSkip.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btnSkip.Font = new System.Drawing.Font("Arial", 9.75f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			this.btnSkip.ForeColor = System.Drawing.Color.White;
			this.btnSkip.Location = new System.Drawing.Point(427, 189);
			this.btnSkip.Name = "btnSkip";
			this.btnSkip.Size = new System.Drawing.Size(95, 27);
			this.btnSkip.TabIndex = 177;
			this.btnSkip.Text = "&Skip";
			this.btnSkip.UseVisualStyleBackColor = false;
			//
			//ShowData
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(255, 255, 192);
			this.ClientSize = new System.Drawing.Size(558, 228);
			this.Controls.Add(this.btnSkip);
			this.Controls.Add(this.btnConvert);
			this.Controls.Add(this.Label1);
			this.Controls.Add(this.dgvShowRecords);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ShowData";
			this.Text = "Show Data";
			((System.ComponentModel.ISupportInitialize)this.dgvShowRecords).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		internal virtual System.Windows.Forms.DataGridView dgvShowRecords {
			get => _dgvShowRecords;
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set => _dgvShowRecords = value;
		}

		internal virtual System.Windows.Forms.Label Label1 {
			get => _Label1;
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set => _Label1 = value;
		}

		internal virtual System.Windows.Forms.Button btnConvert {
			get => _btnConvert;
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = btnConvert_Click;
				var obj = _btnConvert;
				if (obj != null)
				{
					obj.Click -= value2;
				}

				_btnConvert = value;
				obj = _btnConvert;
				if (obj != null)
				{
					obj.Click += value2;
				}
			}
		}

		internal virtual System.Windows.Forms.Button btnSkip {
			get => _btnSkip;
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = btnSkip_Click;
				var obj = _btnSkip;
				if (obj != null)
				{
					obj.Click -= value2;
				}

				_btnSkip = value;
				obj = _btnSkip;
				if (obj != null)
				{
					obj.Click += value2;
				}
			}
		}
	}
}

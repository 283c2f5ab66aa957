using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace CanCommon
{
	partial class CopySignalsForm
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private ListView CopySignalslistView;
		private ColumnHeader ui_signalNameHeader;
		private ColumnHeader ui_messageHeader;
		private ColumnHeader ui_databaseHeader;
		private Button ui_btnCopy;
		private Button ui_btnCopyAll;
		private Button ui_btnCancel;
	    /// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		
		/// <summary>
		/// This method is required for Windows Forms designer support.
		/// Do not change the method contents inside the source code editor. The Forms designer might
		/// not be able to load this method if it was changed manually.
		/// </summary>
		private void InitializeComponent()
		{
			this.CopySignalslistView = new System.Windows.Forms.ListView();
			this.ui_signalNameHeader = new System.Windows.Forms.ColumnHeader();
			this.ui_messageHeader = new System.Windows.Forms.ColumnHeader();
			this.ui_databaseHeader = new System.Windows.Forms.ColumnHeader();
			this.ui_btnCopy = new System.Windows.Forms.Button();
			this.ui_btnCopyAll = new System.Windows.Forms.Button();
			this.ui_btnCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// CopySignalslistView
			// 
			this.CopySignalslistView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.ui_signalNameHeader,
			this.ui_messageHeader,
			this.ui_databaseHeader});
			this.CopySignalslistView.FullRowSelect = true;
			this.CopySignalslistView.HideSelection = false;
			this.CopySignalslistView.Location = new System.Drawing.Point(10, 10);
			this.CopySignalslistView.Name = "CopySignalslistView";
			this.CopySignalslistView.Size = new System.Drawing.Size(422, 250);
			this.CopySignalslistView.TabIndex = 1;
			this.CopySignalslistView.UseCompatibleStateImageBehavior = false;
			this.CopySignalslistView.View = System.Windows.Forms.View.Details;
			// 
			// ui_signalNameHeader
			// 
			this.ui_signalNameHeader.Text = "Signal name";
			this.ui_signalNameHeader.Width = 200;
			// 
			// ui_messageHeader
			// 
			this.ui_messageHeader.Text = "Message name";
			this.ui_messageHeader.Width = 100;
			// 
			// ui_databaseHeader
			// 
			this.ui_databaseHeader.Text = "Database";
			this.ui_databaseHeader.Width = 100;
			// 
			// ui_btnCopy
			// 
			this.ui_btnCopy.BackColor = System.Drawing.SystemColors.Control;
			this.ui_btnCopy.Location = new System.Drawing.Point(198, 265);
			this.ui_btnCopy.Name = "ui_btnCopy";
			this.ui_btnCopy.Size = new System.Drawing.Size(75, 25);
			this.ui_btnCopy.TabIndex = 2;
			this.ui_btnCopy.Text = "Add";
			this.ui_btnCopy.UseVisualStyleBackColor = false;
			this.ui_btnCopy.Click += new System.EventHandler(this.ui_btnCopy_Click);
			// 
			// ui_btnCopyAll
			// 
			this.ui_btnCopyAll.BackColor = System.Drawing.SystemColors.Control;
			this.ui_btnCopyAll.Location = new System.Drawing.Point(278, 265);
			this.ui_btnCopyAll.Name = "ui_btnCopyAll";
			this.ui_btnCopyAll.Size = new System.Drawing.Size(75, 25);
			this.ui_btnCopyAll.TabIndex = 3;
			this.ui_btnCopyAll.Text = "Add all";
			this.ui_btnCopyAll.UseVisualStyleBackColor = false;
			this.ui_btnCopyAll.Click += new System.EventHandler(this.ui_btnCopyAll_Click);
			// 
			// ui_btnCancel
			// 
			this.ui_btnCancel.BackColor = System.Drawing.SystemColors.Control;
			this.ui_btnCancel.Location = new System.Drawing.Point(358, 265);
			this.ui_btnCancel.Name = "ui_btnCancel";
			this.ui_btnCancel.Size = new System.Drawing.Size(75, 25);
			this.ui_btnCancel.TabIndex = 4;
			this.ui_btnCancel.Text = "Close";
			this.ui_btnCancel.UseVisualStyleBackColor = false;
			this.ui_btnCancel.Click += new System.EventHandler(this.ui_btnCancel_Click);
			// 
			// CopySignalsForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Window;
			this.ClientSize = new System.Drawing.Size(441, 297);
			this.Controls.Add(this.ui_btnCancel);
			this.Controls.Add(this.ui_btnCopyAll);
			this.Controls.Add(this.ui_btnCopy);
			this.Controls.Add(this.CopySignalslistView);
			this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "CopySignalsForm";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Copy Signals";
			this.ResumeLayout(false);
		}
	}
}

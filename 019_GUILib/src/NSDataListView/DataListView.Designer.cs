using JALVAVEL.Windows;
using System.Timers;

namespace GUILib.NSDataListView
{
    public partial class DataListView
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.headerSectionName = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionPhysicalValue = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionRawValue = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionChannel = new JALVAVEL.Windows.HeaderSection();
            this.SuspendLayout();
            // 
            // vScrollBar1
            // 
            this.vScrollBar1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)));
            this.vScrollBar1.Dock = System.Windows.Forms.DockStyle.Right;
            this.vScrollBar1.Location = new System.Drawing.Point(652, 0);
            this.vScrollBar1.Size = new System.Drawing.Size(15, 308);
            //            
            // hScrollBar1
            //             
            this.hScrollBar1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)));
            this.hScrollBar1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.hScrollBar1.Size = new System.Drawing.Size(652, 15);
            // 
            // header
            // 
            this.header.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.header.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.header.Location = new System.Drawing.Point(0, 0);
            this.header.Name = "header";
            this.header.Sections.Add(this.headerSectionName);
            this.header.Sections.Add(this.headerSectionPhysicalValue);
            this.header.Sections.Add(this.headerSectionRawValue);
            this.header.Sections.Add(this.headerSectionChannel);
            this.header.Size = new System.Drawing.Size(667, 22);
            this.header.TabIndex = 2;
            // 
            // headerSectionName
            // 
            this.headerSectionName.Bitmap = null;
            this.headerSectionName.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionName.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionName.MaxWidth = 0;
            this.headerSectionName.MinWidth = 40;
            this.headerSectionName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionName.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.None;
            this.headerSectionName.Tag = null;
            this.headerSectionName.Text = "Name";
            this.headerSectionName.Width = 243;
            // 
            // headerSectionPhysicalValue
            // 
            this.headerSectionPhysicalValue.Bitmap = null;
            this.headerSectionPhysicalValue.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionPhysicalValue.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionPhysicalValue.MaxWidth = 0;
            this.headerSectionPhysicalValue.MinWidth = 80;
            this.headerSectionPhysicalValue.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionPhysicalValue.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.None;
            this.headerSectionPhysicalValue.Tag = null;
            this.headerSectionPhysicalValue.Text = "Physical value";
            this.headerSectionPhysicalValue.Width = 184;
            // 
            // headerSectionRawValue
            // 
            this.headerSectionRawValue.Bitmap = null;
            this.headerSectionRawValue.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionRawValue.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionRawValue.MaxWidth = 0;
            this.headerSectionRawValue.MinWidth = 70;
            this.headerSectionRawValue.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionRawValue.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.None;
            this.headerSectionRawValue.Tag = null;
            this.headerSectionRawValue.Text = "Raw value";
            this.headerSectionRawValue.Width = 80;
            // 
            // headerSectionChannel
            // 
            this.headerSectionChannel.Bitmap = null;
            this.headerSectionChannel.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionChannel.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionChannel.MaxWidth = 0;
            this.headerSectionChannel.MinWidth = 51;
            this.headerSectionChannel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionChannel.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.None;
            this.headerSectionChannel.Tag = null;
            this.headerSectionChannel.Text = "Channel";
            this.headerSectionChannel.Width = 51;
            // 
            // DataListView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "DataListView";
            this.ResumeLayout(false);

        }
        #endregion

        private JALVAVEL.Windows.HeaderSection headerSectionName;
        private JALVAVEL.Windows.HeaderSection headerSectionPhysicalValue;
        private JALVAVEL.Windows.HeaderSection headerSectionRawValue;
        private JALVAVEL.Windows.HeaderSection headerSectionChannel;
    }
}

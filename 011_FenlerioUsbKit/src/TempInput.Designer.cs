namespace Fenlerio.UsbKit
{
    partial class TempInput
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
            this.TempUnits = new System.Windows.Forms.Label();
            this.TempLbl = new System.Windows.Forms.Label();
            this.VoltageUnits = new System.Windows.Forms.Label();
            this.TempTxt = new System.Windows.Forms.TextBox();
            this.VoltageTxt = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // TempUnits
            // 
            this.TempUnits.AutoSize = true;
            this.TempUnits.Location = new System.Drawing.Point(181, 3);
            this.TempUnits.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.TempUnits.Name = "TempUnits";
            this.TempUnits.Size = new System.Drawing.Size(18, 13);
            this.TempUnits.TabIndex = 16;
            this.TempUnits.Text = "°C";
            // 
            // TempLbl
            // 
            this.TempLbl.AutoSize = true;
            this.TempLbl.Location = new System.Drawing.Point(88, 3);
            this.TempLbl.Name = "TempLbl";
            this.TempLbl.Size = new System.Drawing.Size(19, 13);
            this.TempLbl.TabIndex = 15;
            this.TempLbl.Text = "=>";
            // 
            // VoltageUnits
            // 
            this.VoltageUnits.AutoSize = true;
            this.VoltageUnits.Location = new System.Drawing.Point(68, 3);
            this.VoltageUnits.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.VoltageUnits.Name = "VoltageUnits";
            this.VoltageUnits.Size = new System.Drawing.Size(14, 13);
            this.VoltageUnits.TabIndex = 14;
            this.VoltageUnits.Text = "V";
            // 
            // TempTxt
            // 
            this.TempTxt.Location = new System.Drawing.Point(113, 0);
            this.TempTxt.Name = "TempTxt";
            this.TempTxt.Size = new System.Drawing.Size(65, 20);
            this.TempTxt.TabIndex = 13;
            this.TempTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.TempTxt.Leave += new System.EventHandler(this.TempTxt_Leave);
            this.TempTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TempTxt_KeyPress);
            this.TempTxt.KeyDown += new System.Windows.Forms.KeyEventHandler(this.TempTxt_KeyDown);
            // 
            // VoltageTxt
            // 
            this.VoltageTxt.Location = new System.Drawing.Point(0, 0);
            this.VoltageTxt.Name = "VoltageTxt";
            this.VoltageTxt.Size = new System.Drawing.Size(65, 20);
            this.VoltageTxt.TabIndex = 12;
            this.VoltageTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.VoltageTxt.Leave += new System.EventHandler(this.VoltageTxt_Leave);
            this.VoltageTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.VoltageTxt_KeyPress);
            this.VoltageTxt.KeyDown += new System.Windows.Forms.KeyEventHandler(this.VoltageTxt_KeyDown);
            // 
            // TempInput
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.TempUnits);
            this.Controls.Add(this.TempLbl);
            this.Controls.Add(this.VoltageUnits);
            this.Controls.Add(this.TempTxt);
            this.Controls.Add(this.VoltageTxt);
            this.Name = "TempInput";
            this.Size = new System.Drawing.Size(208, 20);
            this.Load += new System.EventHandler(this.TempInput_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label TempUnits;
        private System.Windows.Forms.Label TempLbl;
        private System.Windows.Forms.Label VoltageUnits;
        private System.Windows.Forms.TextBox TempTxt;
        private System.Windows.Forms.TextBox VoltageTxt;

    }
}

namespace CanCommon
{
    partial class DataSignalSettingsCtrl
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
            this.ui_lblTimeToLive = new System.Windows.Forms.Label();
            this.ui_txtTimeToLive = new System.Windows.Forms.NumericUpDown();
            this.ui_lblMilliseconds = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.ui_txtTimeToLive)).BeginInit();
            this.SuspendLayout();
            // 
            // ui_lblTimeToLive
            // 
            this.ui_lblTimeToLive.Location = new System.Drawing.Point(3, 6);
            this.ui_lblTimeToLive.Name = "ui_lblTimeToLive";
            this.ui_lblTimeToLive.Size = new System.Drawing.Size(72, 14);
            this.ui_lblTimeToLive.TabIndex = 23;
            this.ui_lblTimeToLive.Text = "Time to live:";
            // 
            // ui_txtTimeToLive
            // 
            this.ui_txtTimeToLive.Increment = new decimal(new int[] {
            100,
            0,
            0,
            0});
            this.ui_txtTimeToLive.Location = new System.Drawing.Point(89, 4);
            this.ui_txtTimeToLive.Maximum = new decimal(new int[] {
            1000000,
            0,
            0,
            0});
            this.ui_txtTimeToLive.Name = "ui_txtTimeToLive";
            this.ui_txtTimeToLive.Size = new System.Drawing.Size(120, 20);
            this.ui_txtTimeToLive.TabIndex = 24;
            // 
            // ui_lblMilliseconds
            // 
            this.ui_lblMilliseconds.Location = new System.Drawing.Point(210, 6);
            this.ui_lblMilliseconds.Name = "ui_lblMilliseconds";
            this.ui_lblMilliseconds.Size = new System.Drawing.Size(76, 16);
            this.ui_lblMilliseconds.TabIndex = 25;
            this.ui_lblMilliseconds.Text = "milliseconds";
            // 
            // DataSignalSettingsCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ui_lblMilliseconds);
            this.Controls.Add(this.ui_txtTimeToLive);
            this.Controls.Add(this.ui_lblTimeToLive);
            this.Name = "DataSignalSettingsCtrl";
            this.Size = new System.Drawing.Size(292, 28);
            ((System.ComponentModel.ISupportInitialize)(this.ui_txtTimeToLive)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Label ui_lblTimeToLive;
        private System.Windows.Forms.NumericUpDown ui_txtTimeToLive;
        private System.Windows.Forms.Label ui_lblMilliseconds;
    }
}

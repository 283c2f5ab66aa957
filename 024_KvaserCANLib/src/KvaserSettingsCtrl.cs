/*
 * A settings panel with two check boxes, exclusive and no init access, whose states are read and
 * written through the bool properties EXCLUSIVE and NoInitAccess. Those properties go straight to
 * each box's Checked value, so code and user edits see the same state. ACKNOWLEDGE and
 * SAMPLINGPOINT are only held in fields and have no control on the panel. The constructor must
 * finish before any property is touched.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace KvaserCANLib
{
    public class KvaserSettingsCtrl : UserControl
    {
        /// <summary>
        /// Created in InitializeComponent, so both boxes are null until the constructor has run.
        /// </summary>
        private System.Windows.Forms.CheckBox ExclusivecheckBox;
        private System.Windows.Forms.CheckBox chkNoInitAccess;
        private System.ComponentModel.Container components;

        //Constructor.
        public KvaserSettingsCtrl()
        {
            // Must come first, because EXCLUSIVE and NoInitAccess dereference the check boxes it
            // creates.
            InitializeComponent();
        }

        //Dispose components
        protected override void Dispose(bool disposing)
        {
            // The container is released only on an explicit dispose, and only when one was
            // assigned.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Control Code

        //----------------------------------------------------------------------------
        //Lay out the settings control
        //----------------------------------------------------------------------------
        private void InitializeComponent()
        {
            this.ExclusivecheckBox = new System.Windows.Forms.CheckBox();
            this.chkNoInitAccess = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // ExclusivecheckBox
            // 
            this.ExclusivecheckBox.AutoSize = true;
            this.ExclusivecheckBox.Location = new System.Drawing.Point(3, 3);
            this.ExclusivecheckBox.Name = "ExclusivecheckBox";
            this.ExclusivecheckBox.Size = new System.Drawing.Size(71, 17);
            this.ExclusivecheckBox.TabIndex = 11;
            this.ExclusivecheckBox.Text = "Exclusive";
            // 
            // chkNoInitAccess
            // 
            this.chkNoInitAccess.Location = new System.Drawing.Point(3, 25);
            this.chkNoInitAccess.Name = "chkNoInitAccess";
            this.chkNoInitAccess.Size = new System.Drawing.Size(224, 16);
            this.chkNoInitAccess.TabIndex = 72;
            this.chkNoInitAccess.Text = "No init access";
            // 
            // KvaserSettingsCtrl
            // 
            this.Controls.Add(this.chkNoInitAccess);
            this.Controls.Add(this.ExclusivecheckBox);
            this.Name = "KvaserSettingsCtrl";
            this.Size = new System.Drawing.Size(242, 81);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        #region "ExclusiveMode EXCLUSIVE"
        //----------------------------------------------------------------------------
        //Get the state of the ExclusivecheckBox (EXCLUSIVE).
        public bool EXCLUSIVE
        {
            get
            {
                return ExclusivecheckBox.Checked;
            }
            set
            {
                ExclusivecheckBox.Checked = value;
            }
        }
        #endregion

        #region "ACKNOWLEDGE"
        //Gets/sets the acknowledge state.
        private CheckState m_backnowledge;
        /// <summary>
        /// Kept in a field with no check box behind it, so it starts as Unchecked, the enum's
        /// default value.
        /// </summary>
        public CheckState ACKNOWLEDGE
        {
            get
            {
                return m_backnowledge;
            }
            set
            {
                m_backnowledge = value;
            }
        }
        #endregion

        #region "Set/Get Sampling point"
        //Get/set the sampling point.
        private string m_samplingPoint;
        /// <summary>
        /// Stored as given with no parsing or range check, and null until a value is set.
        /// </summary>
        public string SAMPLINGPOINT
        {
            get
            {
                return m_samplingPoint;
            }
            set
            {
                m_samplingPoint = value;
            }
        }
        #endregion

        #region "# Set No Init Access flag"
        //Sets "no init access" flag
        public bool NoInitAccess
        {
            // Reads and writes the check box itself, so a value set here shows at once and a
            // user's click is seen on the next read.
            get { return chkNoInitAccess.Checked; }
            set { chkNoInitAccess.Checked = value; }
        }
        #endregion
    }
}

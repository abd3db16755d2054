/*
 * The about window: the application name, the version, the IRC edition, the copyright text and
 * the logo.
 */
using System.Reflection;
using System.Windows.Forms;

namespace bribeLio.DesignCalculator.WallBracing.Views.About
{
    public class AboutForm : Form
    {
        public AboutForm()
        {
            InitializeComponent();
            // The version is the executing assembly's version, written after the edition text. It
            // is set after InitializeComponent, which leaves this label empty.
            _VersionLabel.Text = Properties.Resources.IRC2006VersionString + " " + Assembly.GetExecutingAssembly().GetName().Version;
        }

        /// <summary>
        /// The button is also the form's AcceptButton, so Enter closes the dialog too.
        /// </summary>
        protected void OkButton_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        #region DesignerCode

        private PictureBox _Logo;
        private Label _ApplicationNameLabel;
        private Label _VersionLabel;
        private Label _CopyrightLabel;
        private Button _OkButton;

        private void InitializeComponent()
        {
            this._Logo = new System.Windows.Forms.PictureBox();
            this._ApplicationNameLabel = new System.Windows.Forms.Label();
            this._VersionLabel = new System.Windows.Forms.Label();
            this._CopyrightLabel = new System.Windows.Forms.Label();
            this._OkButton = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // _Logo
            // 
            this._Logo.Image = Properties.Resources.IBW_Logo;
            this._Logo.Location = new System.Drawing.Point(12, 12);
            this._Logo.Name = "_Logo";
            this._Logo.Size = new System.Drawing.Size(120, 120);
            this._Logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            // 
            // _ApplicationNameLabel
            // 
            this._ApplicationNameLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold);
            this._ApplicationNameLabel.Location = new System.Drawing.Point(144, 12);
            this._ApplicationNameLabel.Name = "_ApplicationNameLabel";
            this._ApplicationNameLabel.Size = new System.Drawing.Size(280, 24);
            this._ApplicationNameLabel.Text = Properties.Resources.ApplicationNameString;
            // 
            // _VersionLabel
            // 
            this._VersionLabel.Location = new System.Drawing.Point(144, 42);
            this._VersionLabel.Name = "_VersionLabel";
            this._VersionLabel.Size = new System.Drawing.Size(280, 20);
            // 
            // _CopyrightLabel
            // 
            this._CopyrightLabel.Location = new System.Drawing.Point(144, 68);
            this._CopyrightLabel.Name = "_CopyrightLabel";
            this._CopyrightLabel.Size = new System.Drawing.Size(280, 64);
            this._CopyrightLabel.Text = Properties.Resources.AboutCopyrightString;
            // 
            // _OkButton
            // 
            this._OkButton.Location = new System.Drawing.Point(349, 140);
            this._OkButton.Name = "_OkButton";
            this._OkButton.Size = new System.Drawing.Size(75, 25);
            this._OkButton.Text = "OK";
            this._OkButton.Click += new System.EventHandler(this.OkButton_Click);
            // 
            // AboutForm
            // 
            this.AcceptButton = this._OkButton;
            this.ClientSize = new System.Drawing.Size(436, 177);
            this.Controls.Add(this._Logo);
            this.Controls.Add(this._ApplicationNameLabel);
            this.Controls.Add(this._VersionLabel);
            this.Controls.Add(this._CopyrightLabel);
            this.Controls.Add(this._OkButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AboutForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = Properties.Resources.ShowAboutString;
            this.ResumeLayout(false);
        }

        #endregion
    }
}

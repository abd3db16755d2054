/*
 * The splash screen shown while the shell is built: the splash picture with the copyright text,
 * in a borderless window at the centre of the screen.
 */
using System.Windows.Forms;

namespace bribeLio.DesignCalculator.Infrastructure.Shell
{
    public class SplashScreen : Form
    {
        public SplashScreen()
        {
            InitializeComponent();
        }

        #region DesignerCode

        private Label _CopyrightLabel;

        /// <summary>
        /// The 480 pixel window width matches the label's width.
        /// </summary>
        private void InitializeComponent()
        {
            this._CopyrightLabel = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // _CopyrightLabel
            // 
            this._CopyrightLabel.BackColor = System.Drawing.Color.Transparent;
            this._CopyrightLabel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this._CopyrightLabel.Name = "_CopyrightLabel";
            this._CopyrightLabel.Size = new System.Drawing.Size(480, 24);
            this._CopyrightLabel.Text = Properties.Resources.CopyrightString;
            this._CopyrightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // SplashScreen
            // 
            this.BackgroundImage = Properties.Resources.Bracing_Splash_Screen;
            this.ClientSize = new System.Drawing.Size(480, 300);
            this.Controls.Add(this._CopyrightLabel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "SplashScreen";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        #endregion
    }
}

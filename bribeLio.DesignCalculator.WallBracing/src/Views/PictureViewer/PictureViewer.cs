/*
 * A window that shows the picture it is given, such as a bracing method's drawing; for a name
 * without a picture it says so.
 */
using System.Drawing;
using System.Windows.Forms;

namespace bribeLio.DesignCalculator.WallBracing.Views.PictureViewer
{
    public class PictureViewer : Form
    {
        public PictureViewer()
        {
            InitializeComponent();
        }

        /// <summary>
        /// A null image leaves the picture empty and shows the "no picture" text.
        /// </summary>
        public void SetImage(Bitmap image)
        {
            _Picture.Image = image;
            _NoPictureLabel.Visible = image == null;
            if (image != null)
            {
                this.ClientSize = image.Size;
            }
        }

        #region DesignerCode

        private PictureBox _Picture;
        private Label _NoPictureLabel;

        private void InitializeComponent()
        {
            this._Picture = new System.Windows.Forms.PictureBox();
            this._NoPictureLabel = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // _Picture
            // 
            this._Picture.Dock = System.Windows.Forms.DockStyle.Fill;
            this._Picture.Name = "_Picture";
            this._Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            // 
            // _NoPictureLabel
            // 
            this._NoPictureLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._NoPictureLabel.Name = "_NoPictureLabel";
            this._NoPictureLabel.Text = "No picture is available.";
            this._NoPictureLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this._NoPictureLabel.Visible = false;
            // 
            // PictureViewer
            // 
            this.ClientSize = new System.Drawing.Size(400, 300);
            this.Controls.Add(this._NoPictureLabel);
            this.Controls.Add(this._Picture);
            this.Name = "PictureViewer";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = Properties.Resources.ApplicationNameString;
            this.ResumeLayout(false);
        }

        #endregion
    }
}

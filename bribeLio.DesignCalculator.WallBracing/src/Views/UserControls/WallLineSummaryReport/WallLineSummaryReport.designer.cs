namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineSummaryReport
{
    using System.Drawing;
    using System.Windows.Forms;
    using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

    partial class WallLineSummaryReport
    {
        #region "Fields/Variables/Events"

        private System.Windows.Forms.BindingSource _ProblemBindingSource;
        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.Panel Panel2;
        internal System.Windows.Forms.Label Label1;
        internal System.Windows.Forms.Button btnPrint;
        internal System.Windows.Forms.Label lblJobInformation;
        internal System.Windows.Forms.DataGridView dgvWallLineSummary;
        internal System.Windows.Forms.Label lblBracedWall;
        internal System.Windows.Forms.Panel Panel1;
        internal System.Windows.Forms.Label lblIRCVersionText;
        internal System.Windows.Forms.Label txtState;
        internal System.Windows.Forms.Label txtCounty;
        internal System.Windows.Forms.Label txtCity;
        internal System.Windows.Forms.Label txtJob;
        internal System.Windows.Forms.Label txtBuilder;
        internal System.Windows.Forms.Label lblseismic;
        internal System.Windows.Forms.Label lblIRCVersion;
        internal System.Windows.Forms.Label Label10;
        internal System.Windows.Forms.Label Label6;
        internal System.Windows.Forms.Label Label9;
        internal System.Windows.Forms.Label Label8;
        private System.Windows.Forms.BindingSource WallLineSummaryBindingSource;
        private DataGridViewTextBoxColumn WallLineName;
        private DataGridViewTextBoxColumn TotalWallLength;
        private DataGridViewTextBoxColumn WallLocation;
        private DataGridViewTextBoxColumn ConditionStory;
        private DataGridViewTextBoxColumn BracedWallRequired;
        private DataGridViewTextBoxColumn BracedWallSupplied;
        private DataGridViewTextBoxColumn Description;

        #endregion

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            this.Panel2 = new System.Windows.Forms.Panel();
            this.Label1 = new System.Windows.Forms.Label();
            this.btnPrint = new System.Windows.Forms.Button();
            this.lblJobInformation = new System.Windows.Forms.Label();
            this.dgvWallLineSummary = new System.Windows.Forms.DataGridView();
            this.lblBracedWall = new System.Windows.Forms.Label();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.lblIRCVersionText = new System.Windows.Forms.Label();
            this.txtState = new System.Windows.Forms.Label();
            this.txtCounty = new System.Windows.Forms.Label();
            this.txtCity = new System.Windows.Forms.Label();
            this.txtJob = new System.Windows.Forms.Label();
            this.txtBuilder = new System.Windows.Forms.Label();
            this.lblseismic = new System.Windows.Forms.Label();
            this.lblIRCVersion = new System.Windows.Forms.Label();
            this.Label10 = new System.Windows.Forms.Label();
            this.Label6 = new System.Windows.Forms.Label();
            this.Label9 = new System.Windows.Forms.Label();
            this.Label8 = new System.Windows.Forms.Label();
            this._ProblemBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.WallLineSummaryBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.WallLineName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.TotalWallLength = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.WallLocation = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ConditionStory = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.BracedWallRequired = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.BracedWallSupplied = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Description = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvWallLineSummary)).BeginInit();
            this.Panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._ProblemBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.WallLineSummaryBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // Panel2
            // 
            this.Panel2.BackgroundImage = global::bribeLio.DesignCalculator.WallBracing.Properties.Resources.DRAVARIX_Logo;
            this.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.Panel2.Location = new System.Drawing.Point(171, 26);
            this.Panel2.Margin = new System.Windows.Forms.Padding(2, 3, 2, 3);
            this.Panel2.Name = "Panel2";
            this.Panel2.Size = new System.Drawing.Size(364, 39);
            this.Panel2.TabIndex = 16;
            // 
            // Label1
            // 
            this.Label1.AutoSize = true;
            this.Label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label1.Location = new System.Drawing.Point(14, 208);
            this.Label1.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(131, 15);
            this.Label1.TabIndex = 15;
            this.Label1.Text = "Wall Line Summary";
            // 
            // btnPrint
            // 
            this.btnPrint.Location = new System.Drawing.Point(633, 30);
            this.btnPrint.Margin = new System.Windows.Forms.Padding(2, 3, 2, 3);
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new System.Drawing.Size(74, 23);
            this.btnPrint.TabIndex = 14;
            this.btnPrint.Text = "&Print";
            this.btnPrint.UseVisualStyleBackColor = true;
            // 
            // lblJobInformation
            // 
            this.lblJobInformation.AutoSize = true;
            this.lblJobInformation.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblJobInformation.Location = new System.Drawing.Point(14, 102);
            this.lblJobInformation.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.lblJobInformation.Name = "lblJobInformation";
            this.lblJobInformation.Size = new System.Drawing.Size(123, 15);
            this.lblJobInformation.TabIndex = 12;
            this.lblJobInformation.Text = "Job Information    ";
            // 
            // dgvWallLineSummary
            // 
            this.dgvWallLineSummary.AllowUserToAddRows = false;
            this.dgvWallLineSummary.AllowUserToDeleteRows = false;
            this.dgvWallLineSummary.AutoGenerateColumns = false;
            this.dgvWallLineSummary.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells;
            this.dgvWallLineSummary.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvWallLineSummary.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single;
            this.dgvWallLineSummary.ColumnHeadersHeight = 50;
            this.dgvWallLineSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvWallLineSummary.Columns.AddRange(new DataGridViewColumn[] {
            this.WallLineName,
            this.TotalWallLength,
            this.WallLocation,
            this.ConditionStory,
            this.BracedWallRequired,
            this.BracedWallSupplied,
            this.Description});
            this.dgvWallLineSummary.DataSource = this.WallLineSummaryBindingSource;
            this.dgvWallLineSummary.GridColor = System.Drawing.SystemColors.WindowText;
            this.dgvWallLineSummary.Location = new System.Drawing.Point(14, 227);
            this.dgvWallLineSummary.Margin = new System.Windows.Forms.Padding(0);
            this.dgvWallLineSummary.MultiSelect = false;
            this.dgvWallLineSummary.Name = "dgvWallLineSummary";
            this.dgvWallLineSummary.ReadOnly = true;
            this.dgvWallLineSummary.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single;
            this.dgvWallLineSummary.RowHeadersVisible = false;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvWallLineSummary.RowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvWallLineSummary.RowTemplate.ReadOnly = true;
            this.dgvWallLineSummary.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvWallLineSummary.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.dgvWallLineSummary.Size = new System.Drawing.Size(721, 574);
            this.dgvWallLineSummary.TabIndex = 10;
            this.dgvWallLineSummary.TabStop = false;
            // 
            // lblBracedWall
            // 
            this.lblBracedWall.AutoSize = true;
            this.lblBracedWall.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.lblBracedWall.Location = new System.Drawing.Point(67, 67);
            this.lblBracedWall.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.lblBracedWall.Name = "lblBracedWall";
            this.lblBracedWall.Size = new System.Drawing.Size(589, 20);
            this.lblBracedWall.TabIndex = 11;
            this.lblBracedWall.Text = "Braced Wall Panel And Braced Wall Line Analysis Per 2006 IRC R602.10";
            // 
            // Panel1
            // 
            this.Panel1.BackColor = System.Drawing.Color.DarkSeaGreen;
            this.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Panel1.Controls.Add(this.lblIRCVersionText);
            this.Panel1.Controls.Add(this.txtState);
            this.Panel1.Controls.Add(this.txtCounty);
            this.Panel1.Controls.Add(this.txtCity);
            this.Panel1.Controls.Add(this.txtJob);
            this.Panel1.Controls.Add(this.txtBuilder);
            this.Panel1.Controls.Add(this.lblseismic);
            this.Panel1.Controls.Add(this.lblIRCVersion);
            this.Panel1.Controls.Add(this.Label10);
            this.Panel1.Controls.Add(this.Label6);
            this.Panel1.Controls.Add(this.Label9);
            this.Panel1.Controls.Add(this.Label8);
            this.Panel1.Location = new System.Drawing.Point(16, 122);
            this.Panel1.Margin = new System.Windows.Forms.Padding(2, 3, 2, 3);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(720, 76);
            this.Panel1.TabIndex = 13;
            // 
            // lblIRCVersionText
            // 
            this.lblIRCVersionText.AutoSize = true;
            this.lblIRCVersionText.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblIRCVersionText.Location = new System.Drawing.Point(168, 29);
            this.lblIRCVersionText.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.lblIRCVersionText.Name = "lblIRCVersionText";
            this.lblIRCVersionText.Size = new System.Drawing.Size(41, 13);
            this.lblIRCVersionText.TabIndex = 30;
            this.lblIRCVersionText.Text = "space";
            // 
            // txtState
            // 
            this.txtState.BackColor = System.Drawing.SystemColors.Control;
            this.txtState.DataBindings.Add(new System.Windows.Forms.Binding("Text", this._ProblemBindingSource, "State", true));
            this.txtState.Location = new System.Drawing.Point(690, 51);
            this.txtState.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.txtState.Name = "txtState";
            this.txtState.Size = new System.Drawing.Size(26, 21);
            this.txtState.TabIndex = 9;
            this.txtState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtCounty
            // 
            this.txtCounty.BackColor = System.Drawing.SystemColors.Control;
            this.txtCounty.DataBindings.Add(new System.Windows.Forms.Binding("Text", this._ProblemBindingSource, "County", true));
            this.txtCounty.Location = new System.Drawing.Point(549, 51);
            this.txtCounty.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.txtCounty.Name = "txtCounty";
            this.txtCounty.Size = new System.Drawing.Size(139, 21);
            this.txtCounty.TabIndex = 9;
            this.txtCounty.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtCity
            // 
            this.txtCity.BackColor = System.Drawing.SystemColors.Control;
            this.txtCity.DataBindings.Add(new System.Windows.Forms.Binding("Text", this._ProblemBindingSource, "City", true));
            this.txtCity.Location = new System.Drawing.Point(409, 51);
            this.txtCity.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.txtCity.Name = "txtCity";
            this.txtCity.Size = new System.Drawing.Size(138, 21);
            this.txtCity.TabIndex = 9;
            this.txtCity.Text = " ";
            this.txtCity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtJob
            // 
            this.txtJob.BackColor = System.Drawing.SystemColors.Control;
            this.txtJob.DataBindings.Add(new System.Windows.Forms.Binding("Text", this._ProblemBindingSource, "Project", true));
            this.txtJob.Location = new System.Drawing.Point(409, 27);
            this.txtJob.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.txtJob.Name = "txtJob";
            this.txtJob.Size = new System.Drawing.Size(307, 21);
            this.txtJob.TabIndex = 29;
            this.txtJob.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtBuilder
            // 
            this.txtBuilder.BackColor = System.Drawing.SystemColors.Control;
            this.txtBuilder.DataBindings.Add(new System.Windows.Forms.Binding("Text", this._ProblemBindingSource, "Customer", true));
            this.txtBuilder.Location = new System.Drawing.Point(409, 3);
            this.txtBuilder.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.txtBuilder.Name = "txtBuilder";
            this.txtBuilder.Size = new System.Drawing.Size(307, 21);
            this.txtBuilder.TabIndex = 9;
            this.txtBuilder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblseismic
            // 
            this.lblseismic.BackColor = System.Drawing.SystemColors.Control;
            this.lblseismic.Location = new System.Drawing.Point(186, 4);
            this.lblseismic.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.lblseismic.Name = "lblseismic";
            this.lblseismic.Size = new System.Drawing.Size(142, 21);
            this.lblseismic.TabIndex = 9;
            this.lblseismic.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblIRCVersion
            // 
            this.lblIRCVersion.AutoSize = true;
            this.lblIRCVersion.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblIRCVersion.Location = new System.Drawing.Point(98, 29);
            this.lblIRCVersion.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.lblIRCVersion.Name = "lblIRCVersion";
            this.lblIRCVersion.Size = new System.Drawing.Size(74, 13);
            this.lblIRCVersion.TabIndex = 23;
            this.lblIRCVersion.Text = "IRC Version";
            // 
            // Label10
            // 
            this.Label10.AutoSize = true;
            this.Label10.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label10.Location = new System.Drawing.Point(299, 53);
            this.Label10.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.Label10.Name = "Label10";
            this.Label10.Size = new System.Drawing.Size(109, 13);
            this.Label10.TabIndex = 27;
            this.Label10.Text = "City/County/State";
            // 
            // Label6
            // 
            this.Label6.AutoSize = true;
            this.Label6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label6.Location = new System.Drawing.Point(0, 4);
            this.Label6.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.Label6.Name = "Label6";
            this.Label6.Size = new System.Drawing.Size(182, 13);
            this.Label6.TabIndex = 24;
            this.Label6.Text = "Seismic/Wind Design Category";
            // 
            // Label9
            // 
            this.Label9.AutoSize = true;
            this.Label9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label9.Location = new System.Drawing.Point(361, 29);
            this.Label9.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.Label9.Name = "Label9";
            this.Label9.Size = new System.Drawing.Size(47, 13);
            this.Label9.TabIndex = 26;
            this.Label9.Text = "Project";
            // 
            // Label8
            // 
            this.Label8.AutoSize = true;
            this.Label8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label8.Location = new System.Drawing.Point(349, 4);
            this.Label8.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.Label8.Name = "Label8";
            this.Label8.Size = new System.Drawing.Size(59, 13);
            this.Label8.TabIndex = 25;
            this.Label8.Text = "Customer";
            // 
            // _ProblemBindingSource
            // 
            this._ProblemBindingSource.DataSource = typeof(WallBracingProblem);
            // 
            // WallLineSummaryBindingSource
            // 
            this.WallLineSummaryBindingSource.DataSource = typeof(BracedWallLineSummaryCollection);
            // 
            // WallLineName
            // 
            this.WallLineName.DataPropertyName = "Name";
            this.WallLineName.HeaderText = "Wall Line Name";
            this.WallLineName.Name = "WallLineName";
            this.WallLineName.ReadOnly = true;
            this.WallLineName.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.WallLineName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // TotalWallLength
            // 
            this.TotalWallLength.DataPropertyName = "Length";
            this.TotalWallLength.HeaderText = "Total Wall Length";
            this.TotalWallLength.Name = "TotalWallLength";
            this.TotalWallLength.ReadOnly = true;
            this.TotalWallLength.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.TotalWallLength.Width = 45;
            // 
            // WallLocation
            // 
            this.WallLocation.DataPropertyName = "Location";
            this.WallLocation.HeaderText = "Wall Location";
            this.WallLocation.Name = "WallLocation";
            this.WallLocation.ReadOnly = true;
            this.WallLocation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.WallLocation.Width = 50;
            // 
            // ConditionStory
            // 
            this.ConditionStory.DataPropertyName = "ConditionStory";
            this.ConditionStory.HeaderText = "Condition / Story";
            this.ConditionStory.Name = "ConditionStory";
            this.ConditionStory.ReadOnly = true;
            this.ConditionStory.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.ConditionStory.Width = 130;
            // 
            // BracedWallRequired
            // 
            this.BracedWallRequired.DataPropertyName = "BracingRequired";
            this.BracedWallRequired.HeaderText = "Braced Wall Required";
            this.BracedWallRequired.Name = "BracedWallRequired";
            this.BracedWallRequired.ReadOnly = true;
            this.BracedWallRequired.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.BracedWallRequired.Width = 55;
            // 
            // BracedWallSupplied
            // 
            this.BracedWallSupplied.DataPropertyName = "BracingSupplied";
            this.BracedWallSupplied.HeaderText = "Braced Wall Supplied";
            this.BracedWallSupplied.Name = "BracedWallSupplied";
            this.BracedWallSupplied.ReadOnly = true;
            this.BracedWallSupplied.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.BracedWallSupplied.Width = 55;
            // 
            // Description
            // 
            this.Description.DataPropertyName = "BracingDescription";
            this.Description.HeaderText = "Bracing Description                                                        (see individual wall line report for full description)";
            this.Description.Name = "Description";
            this.Description.ReadOnly = true;
            this.Description.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.Description.Width = 270;
            // 
            // WallLineSummaryReport
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.Panel2);
            this.Controls.Add(this.Label1);
            this.Controls.Add(this.btnPrint);
            this.Controls.Add(this.lblJobInformation);
            this.Controls.Add(this.dgvWallLineSummary);
            this.Controls.Add(this.lblBracedWall);
            this.Controls.Add(this.Panel1);
            this.Name = "WallLineSummaryReport";
            this.Size = new System.Drawing.Size(750, 812);
            ((System.ComponentModel.ISupportInitialize)(this.dgvWallLineSummary)).EndInit();
            this.Panel1.ResumeLayout(false);
            this.Panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._ProblemBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.WallLineSummaryBindingSource)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}

/*
 * The problem editor: the job (customer, project, city, county, state, seismic/wind category),
 * the list of wall lines with Add and Remove, and the active wall line with its openings. Every
 * edit is written into the bindable problem, announced through the presenter, and handed to the
 * presenter's UpdateProblem, so the work item's "Main Problem" follows the view. Lengths are
 * checked and formatted by the presenter; text that is not a length is refused and the old value
 * comes back.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.Practices.CompositeUI.SmartParts;
using Microsoft.Practices.ObjectBuilder;

using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingProblemEditor
{
    [SmartPart()]
    public class WallBracingProblemEditor : UserControl, IWallBracingProblemEditor
    {
        #region Member Variables

        /// <summary>
        /// Set once through the Presenter setter. Only the Load handler and Dispose test it for
        /// null; every other member assumes the presenter was injected before any event runs.
        /// </summary>
        private WallBracingProblemEditorPresenter _presenter;
        /// <summary>
        /// Null until the first Refresh. ActiveWallLine, Bind and JobText_Validated test for that,
        /// so option lists can arrive before any problem is shown.
        /// </summary>
        private BindableWallBracingProblem _WallBracingProblem;
        /// <summary>
        /// Set while the controls are filled from the problem, so their change events write
        /// nothing back.
        /// </summary>
        private bool _showing;

        #endregion

        public WallBracingProblemEditor()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The [CreateNew] attribute has a fresh presenter built for this view. The setter links it
        /// back, so the presenter can push the problem and the option lists into the control.
        /// </summary>
        [CreateNew]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public WallBracingProblemEditorPresenter Presenter
        {
            set
            {
                _presenter = value;
                // Without this back-link the presenter has no view to call Refresh or the list
                // setters on.
                _presenter.View = this;
            }
        }

        #region IWallBracingProblemEditor

        public BindableWallBracingProblem WallBracingProblem
        {
            get { return _WallBracingProblem; }
        }

        /// <summary>
        /// The wall line at the list's selected index, read straight from the problem's WallLines
        /// because the list is bound to that same collection. It is null when no problem has been
        /// shown yet, when nothing is selected (index -1), or when the index is past the end; for
        /// example, a selection of 3 with three lines gives null.
        /// </summary>
        public BindableWallLine ActiveWallLine
        {
            get
            {
                int index = lstWallLines.SelectedIndex;
                if (_WallBracingProblem == null || index < 0 || index >= _WallBracingProblem.WallLines.Count)
                {
                    return null;
                }
                return _WallBracingProblem.WallLines[index];
            }
        }

        /// <summary>
        /// Shows a whole problem. The job fields, the category and the wall line list are filled
        /// with _showing set, so no change handler writes back. The requested line is then
        /// selected, with negative indexes taken as 0, and the problem is passed to UpdateProblem.
        /// </summary>
        public void Refresh(BindableWallBracingProblem wallBracingProblem, int currentActiveWallLineIndex)
        {
            _WallBracingProblem = wallBracingProblem;
            _showing = true;
            txtCustomer.Text = wallBracingProblem.Job.Customer;
            txtProject.Text = wallBracingProblem.Job.Project;
            txtCity.Text = wallBracingProblem.Job.City;
            txtCounty.Text = wallBracingProblem.Job.County;
            txtState.Text = wallBracingProblem.Job.State;
            cboSeismicWindDesignCategory.SelectedItem = wallBracingProblem.SeismicWindDesignCategory;
            // Clearing DataSource first makes the list rebind even when the same collection is
            // passed again, so added or removed lines appear.
            lstWallLines.DataSource = null;
            lstWallLines.DataSource = wallBracingProblem.WallLines;
            lstWallLines.DisplayMember = "Name";
            _showing = false;
            // A change of the selection shows the line through its handler.
            int index = Math.Max(0, currentActiveWallLineIndex);
            // When the wanted index is already selected, no change event follows, so the line is
            // shown directly. For example, an index of -1 becomes 0, and the first line is usually
            // already selected after the rebind, so this branch runs and ActiveWallLineChanged is
            // not called.
            if (lstWallLines.SelectedIndex == index)
            {
                ShowActiveWallLine();
            }
            else
            {
                lstWallLines.SelectedIndex = index;
            }
            _presenter.UpdateProblem(_WallBracingProblem);
        }

        public SeismicWindDesignCategoryCollection SeismicWindDesignCategories
        {
            set { Bind(cboSeismicWindDesignCategory, value); }
        }

        public WallLineDimensionCollection WallLineDimensions
        {
            set { Bind(cboDimension, value); }
        }

        public WallHeightCollection WallHeights
        {
            set { Bind(cboHeight, value); }
        }

        public WallLocationCollection WallLocations
        {
            set { Bind(cboLocation, value); }
        }

        public ConditionSlashStoryCollection Conditions
        {
            set { Bind(cboCondition, value); }
        }

        public AlternateBracingCollection AlternateBracingOptions
        {
            set { Bind(cboAlternateBracing, value); }
        }

        public BooleanYesOrNoCollection SheathingOptions
        {
            set { Bind(cboSheathing, value); }
        }

        public BooleanYesOrNoCollection VeneerOptions
        {
            set { Bind(cboVeneer, value); }
        }

        /// <summary>
        /// The solution is stored only on the active line. With no active line the call does
        /// nothing and the presenter hears nothing. Only UpdateProblem runs here, not
        /// OnProblemChanged as in ProblemEdited.
        /// </summary>
        public void SetSelectedSolution(WallBracingSolution selectedSolution)
        {
            if (ActiveWallLine != null)
            {
                ActiveWallLine.SelectedSolution = selectedSolution;
                _presenter.UpdateProblem(_WallBracingProblem);
            }
        }

        /// <summary>
        /// The editor shows no saved or changed state of its own.
        /// </summary>
        public void SetProblemState_Saved()
        {
        }

        #endregion

        #region Methods

        /// <summary>
        /// A list that arrives after the problem shows the active line's value at once.
        /// </summary>
        protected void Bind(ComboBox comboBox, IBindingList options)
        {
            _showing = true;
            comboBox.DataSource = options;
            comboBox.DisplayMember = "Value";
            _showing = false;
            // Before the first Refresh there is nothing to show. ShowActiveWallLine also returns
            // when no line is selected.
            if (_WallBracingProblem != null)
            {
                ShowActiveWallLine();
            }
        }

        /// <summary>
        /// Copies the active line into the wall line fields and rebuilds the openings grid with one
        /// row per opening. _showing stays set throughout, so no control event turns the fill into
        /// an edit. With no active line it returns at once and leaves the previous values in the
        /// fields.
        /// </summary>
        protected void ShowActiveWallLine()
        {
            BindableWallLine wallLine = ActiveWallLine;
            if (wallLine == null)
            {
                return;
            }
            _showing = true;
            // The category is shown again here so that a category list bound after Refresh gets
            // its selection back.
            cboSeismicWindDesignCategory.SelectedItem = _WallBracingProblem.SeismicWindDesignCategory;
            txtName.Text = wallLine.Name;
            txtLength.Text = wallLine.Length;
            // A combo selects by the item's equality, so the line's value must equal one of the
            // bound items to be shown.
            cboHeight.SelectedItem = wallLine.Height;
            txtMaxOpeningHeight.Text = wallLine.MaxOpeningHeight;
            cboLocation.SelectedItem = wallLine.Location;
            cboCondition.SelectedItem = wallLine.ConditionSlashStory;
            cboAlternateBracing.SelectedItem = wallLine.AlternateBracing;
            cboSheathing.SelectedItem = wallLine.IsContinuouslySheathed;
            cboVeneer.SelectedItem = wallLine.HasStoneSlashMasonryVeneer;
            cboDimension.SelectedItem = wallLine.Dimension;
            // Clearing the rows raises RowsRemoved. With _showing set, ProblemEdited returns
            // instead of saving an empty openings list over the line.
            grdOpenings.Rows.Clear();
            foreach (BindableWallOpening opening in wallLine.Openings)
            {
                grdOpenings.Rows.Add(opening.Distance, opening.Length);
            }
            _showing = false;
        }

        /// <summary>
        /// The edit is in the bindable problem; the openings take the line's dimension kind.
        /// </summary>
        protected void ProblemEdited()
        {
            // Returns while controls are being filled. It also returns when no line is active, and
            // then even job edits already written to the problem are not announced.
            if (_showing || ActiveWallLine == null)
            {
                return;
            }
            // The openings are rebuilt from the grid on every edit, not patched, so the line
            // always mirrors the rows. For example, two filled rows plus the new-row placeholder
            // give two openings.
            BindableWallOpeningCollection openings = new BindableWallOpeningCollection();
            foreach (DataGridViewRow row in grdOpenings.Rows)
            {
                if (!row.IsNewRow)
                {
                    BindableWallOpening opening = new BindableWallOpening();
                    opening.Distance = FormattedCell(row.Cells[0]);
                    opening.Length = FormattedCell(row.Cells[1]);
                    // Each opening takes the line's current dimension, so a dimension change
                    // reaches all openings at the next edit.
                    opening.Dimension = ActiveWallLine.Dimension;
                    openings.Add(opening);
                }
            }
            ActiveWallLine.Openings = openings;
            _presenter.OnProblemChanged(_WallBracingProblem);
            _presenter.UpdateProblem(_WallBracingProblem);
        }

        /// <summary>
        /// The cell's length in the presenter's feet format, written back to the cell; null when
        /// empty.
        /// </summary>
        protected string FormattedCell(DataGridViewCell cell)
        {
            // Convert.ToString turns an empty cell's null into an empty string before formatting.
            // The cell is rewritten only when the presenter's text differs from what it holds, so
            // the grid shows the formatted form.
            string text = _presenter.GetFormattedFeet(Convert.ToString(cell.Value));
            if (!Equals(cell.Value, text))
            {
                cell.Value = text;
            }
            return text;
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// The presenter starts its work when the control loads, but only if it was injected by
        /// then.
        /// </summary>
        protected void WallBracingProblemEditor_OnLoad(object sender, EventArgs e)
        {
            if (_presenter != null)
            {
                _presenter.OnViewReady();
            }
        }

        protected void JobText_Validated(object sender, EventArgs e)
        {
            // All five job boxes share this handler. It compares every field, so tabbing through a
            // box without typing ends at the return and raises no edit.
            Job job = _WallBracingProblem == null ? null : _WallBracingProblem.Job;
            if (job == null || (job.Customer == txtCustomer.Text && job.Project == txtProject.Text && job.City == txtCity.Text
                && job.County == txtCounty.Text && job.State == txtState.Text))
            {
                return;
            }
            _WallBracingProblem.Job.Customer = txtCustomer.Text;
            _WallBracingProblem.Job.Project = txtProject.Text;
            _WallBracingProblem.Job.City = txtCity.Text;
            _WallBracingProblem.Job.County = txtCounty.Text;
            _WallBracingProblem.Job.State = txtState.Text;
            ProblemEdited();
        }

        protected void cboSeismicWindDesignCategory_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // SelectionChangeCommitted fires only for a user's choice, so Refresh setting
            // SelectedItem never comes here.
            SeismicWindDesignCategory category = (SeismicWindDesignCategory)cboSeismicWindDesignCategory.SelectedItem;
            _WallBracingProblem.SeismicWindDesignCategory = category;
            // The presenter rebuilds the condition list for the new category. When that leaves no
            // condition selected, the first one is chosen and stored on the active line before the
            // edit is announced.
            _presenter.PopulateConditionSlashStoryDatasource(category);
            if (cboCondition.SelectedIndex < 0)
            {
                cboCondition.SelectedIndex = 0;
                ActiveWallLine.ConditionSlashStory = (ConditionSlashStory)cboCondition.SelectedItem;
            }
            ProblemEdited();
        }

        protected void lstWallLines_SelectedIndexChanged(object sender, EventArgs e)
        {
            // _showing blocks this during Refresh's rebind and during the quiet reselect in
            // txtName_Validated, so only a real selection change tells the presenter the active
            // line changed.
            if (_showing || ActiveWallLine == null)
            {
                return;
            }
            ShowActiveWallLine();
            _presenter.ActiveWallLineChanged(ActiveWallLine);
        }

        protected void btnAddWallLine_Click(object sender, EventArgs e)
        {
            // UpdateProblem runs first, so the add starts from the problem as edited here.
            _presenter.UpdateProblem(_WallBracingProblem);
            _presenter.AddNewWallLine();
        }

        protected void btnRemoveWallLine_Click(object sender, EventArgs e)
        {
            _presenter.UpdateProblem(_WallBracingProblem);
            // The active line is passed as it is, including null when nothing is selected.
            _presenter.RemoveWallLine(ActiveWallLine);
        }

        protected void txtName_Validated(object sender, EventArgs e)
        {
            // Comparing with the stored name means leaving the box without typing does nothing.
            if (ActiveWallLine != null && ActiveWallLine.Name != txtName.Text)
            {
                int index = lstWallLines.SelectedIndex;
                ActiveWallLine.Name = txtName.Text;
                // The list shows the new name; the refresh drops its selection, which comes back quietly.
                _showing = true;
                ((CurrencyManager)lstWallLines.BindingContext[_WallBracingProblem.WallLines]).Refresh();
                lstWallLines.SelectedIndex = index;
                _showing = false;
                ProblemEdited();
            }
        }

        protected void txtLength_Validated(object sender, EventArgs e)
        {
            if (ActiveWallLine == null)
            {
                return;
            }
            // Text the presenter cannot parse keeps the stored length; parsable text is formatted
            // as feet. A refused entry therefore equals the old value, raises no edit, and the box
            // is reset below.
            string length = _presenter.CanParse(txtLength.Text) ? _presenter.GetWallLengthFormattedFeet(txtLength.Text) : ActiveWallLine.Length;
            if (length != ActiveWallLine.Length)
            {
                ActiveWallLine.Length = length;
                ProblemEdited();
            }
            // This runs in both cases, so a refused entry is replaced by the old value and an
            // accepted one shows its formatted form.
            txtLength.Text = ActiveWallLine.Length;
        }

        protected void txtMaxOpeningHeight_Validated(object sender, EventArgs e)
        {
            if (ActiveWallLine == null)
            {
                return;
            }
            // The line's height value goes to the presenter along with the text. Unparsable text
            // keeps the stored maximum.
            string height = _presenter.CanParse(txtMaxOpeningHeight.Text)
                ? _presenter.GetMaxWallOpeningHeightFormattedFeet(txtMaxOpeningHeight.Text, ActiveWallLine.Height.Value) : ActiveWallLine.MaxOpeningHeight;
            if (height != ActiveWallLine.MaxOpeningHeight)
            {
                ActiveWallLine.MaxOpeningHeight = height;
                ProblemEdited();
            }
            txtMaxOpeningHeight.Text = ActiveWallLine.MaxOpeningHeight;
        }

        /// <summary>
        /// All seven wall line combos share this handler, so every choice is copied back whichever
        /// one changed. A combo with no selection stores null.
        /// </summary>
        protected void WallLineOption_SelectionChangeCommitted(object sender, EventArgs e)
        {
            if (_showing || ActiveWallLine == null)
            {
                return;
            }
            ActiveWallLine.Height = (WallHeight)cboHeight.SelectedItem;
            ActiveWallLine.Location = (WallLocation)cboLocation.SelectedItem;
            ActiveWallLine.ConditionSlashStory = (ConditionSlashStory)cboCondition.SelectedItem;
            ActiveWallLine.AlternateBracing = (AlternateBracing)cboAlternateBracing.SelectedItem;
            ActiveWallLine.IsContinuouslySheathed = (BooleanYesOrNo)cboSheathing.SelectedItem;
            ActiveWallLine.HasStoneSlashMasonryVeneer = (BooleanYesOrNo)cboVeneer.SelectedItem;
            ActiveWallLine.Dimension = (WallLineDimension)cboDimension.SelectedItem;
            // Only a new height reformats the maximum opening height against that height, and the
            // box shows the result at once.
            if (sender == cboHeight)
            {
                ActiveWallLine.MaxOpeningHeight = _presenter.GetMaxWallOpeningHeightFormattedFeet(ActiveWallLine.MaxOpeningHeight, ActiveWallLine.Height.Value);
                txtMaxOpeningHeight.Text = ActiveWallLine.MaxOpeningHeight;
            }
            // With a new dimension chosen, ProblemEdited gives every opening that dimension.
            ProblemEdited();
        }

        protected void lnkAlternateBracingPicture_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            _presenter.ShowImage((AlternateBracing)cboAlternateBracing.SelectedItem);
        }

        protected void lnkDimensionPicture_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            _presenter.ShowImage((WallLineDimension)cboDimension.SelectedItem);
        }

        /// <summary>
        /// The openings grid holds text cells, read back into the wall line after each edit. A cell
        /// that is not a length is refused; an empty cell is allowed.
        /// </summary>
        protected void grdOpenings_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // FormattedValue is the text being committed. Cancelling keeps the cell in edit, so
            // CellEndEdit, and with it ProblemEdited, runs only for an empty cell or text that
            // CanParse accepts.
            string text = Convert.ToString(e.FormattedValue);
            e.Cancel = text.Length > 0 && !_presenter.CanParse(text);
        }

        protected void grdOpenings_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            ProblemEdited();
        }

        protected void grdOpenings_RowsRemoved(object sender, DataGridViewRowsRemovedEventArgs e)
        {
            // Deleting rows rebuilds the openings from the rows left. When ShowActiveWallLine
            // clears the grid, _showing makes this a no-op.
            ProblemEdited();
        }

        #endregion

        /// <summary>
        /// The presenter is disposed with the control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The presenter and the components are released only on an explicit Dispose; the
            // finalizer path goes straight to the base.
            if (disposing)
            {
                if (_presenter != null)
                {
                    _presenter.Dispose();
                }
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region DesignerCode

        private System.ComponentModel.IContainer components = null;
        private GroupBox grpJob;
        private TextBox txtCustomer;
        private TextBox txtProject;
        private TextBox txtCity;
        private TextBox txtCounty;
        private TextBox txtState;
        private ComboBox cboSeismicWindDesignCategory;
        private ListBox lstWallLines;
        private Button btnAddWallLine;
        private Button btnRemoveWallLine;
        private GroupBox grpWallLine;
        private TextBox txtName;
        private TextBox txtLength;
        private ComboBox cboHeight;
        private TextBox txtMaxOpeningHeight;
        private ComboBox cboLocation;
        private ComboBox cboCondition;
        private ComboBox cboAlternateBracing;
        private LinkLabel lnkAlternateBracingPicture;
        private ComboBox cboSheathing;
        private ComboBox cboVeneer;
        private ComboBox cboDimension;
        private LinkLabel lnkDimensionPicture;
        private DataGridView grdOpenings;
        /// <summary>
        /// The first column, read back as the opening's Distance.
        /// </summary>
        private DataGridViewTextBoxColumn colDistance;
        /// <summary>
        /// The second column, read back as the opening's Length.
        /// </summary>
        private DataGridViewTextBoxColumn colWidth;

        /// <summary>
        /// The job on the left with the wall line list below it; the active wall line on the
        /// right with its openings.
        /// </summary>
        private void InitializeComponent()
        {
            this.grpJob = new System.Windows.Forms.GroupBox();
            this.grpWallLine = new System.Windows.Forms.GroupBox();
            this.txtCustomer = new System.Windows.Forms.TextBox();
            this.txtProject = new System.Windows.Forms.TextBox();
            this.txtCity = new System.Windows.Forms.TextBox();
            this.txtCounty = new System.Windows.Forms.TextBox();
            this.txtState = new System.Windows.Forms.TextBox();
            this.cboSeismicWindDesignCategory = new System.Windows.Forms.ComboBox();
            this.lstWallLines = new System.Windows.Forms.ListBox();
            this.btnAddWallLine = new System.Windows.Forms.Button();
            this.btnRemoveWallLine = new System.Windows.Forms.Button();
            this.txtName = new System.Windows.Forms.TextBox();
            this.txtLength = new System.Windows.Forms.TextBox();
            this.cboHeight = new System.Windows.Forms.ComboBox();
            this.txtMaxOpeningHeight = new System.Windows.Forms.TextBox();
            this.cboLocation = new System.Windows.Forms.ComboBox();
            this.cboCondition = new System.Windows.Forms.ComboBox();
            this.cboAlternateBracing = new System.Windows.Forms.ComboBox();
            this.lnkAlternateBracingPicture = new System.Windows.Forms.LinkLabel();
            this.cboSheathing = new System.Windows.Forms.ComboBox();
            this.cboVeneer = new System.Windows.Forms.ComboBox();
            this.cboDimension = new System.Windows.Forms.ComboBox();
            this.lnkDimensionPicture = new System.Windows.Forms.LinkLabel();
            this.grdOpenings = new System.Windows.Forms.DataGridView();
            this.colDistance = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colWidth = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.SuspendLayout();
            // 
            // grpJob
            // 
            this.grpJob.Location = new System.Drawing.Point(3, 3);
            this.grpJob.Name = "grpJob";
            this.grpJob.Size = new System.Drawing.Size(260, 306);
            this.grpJob.Text = "Job";
            AddField(this.grpJob, "Customer:", this.txtCustomer, "txtCustomer", 0, new System.EventHandler(this.JobText_Validated));
            AddField(this.grpJob, "Project:", this.txtProject, "txtProject", 1, new System.EventHandler(this.JobText_Validated));
            AddField(this.grpJob, "City:", this.txtCity, "txtCity", 2, new System.EventHandler(this.JobText_Validated));
            AddField(this.grpJob, "County:", this.txtCounty, "txtCounty", 3, new System.EventHandler(this.JobText_Validated));
            AddField(this.grpJob, "State:", this.txtState, "txtState", 4, new System.EventHandler(this.JobText_Validated));
            AddField(this.grpJob, "Seismic/Wind:", this.cboSeismicWindDesignCategory, "cboSeismicWindDesignCategory", 5, null);
            this.cboSeismicWindDesignCategory.SelectionChangeCommitted += new System.EventHandler(this.cboSeismicWindDesignCategory_SelectionChangeCommitted);
            // 
            // lstWallLines
            // 
            this.lstWallLines.Location = new System.Drawing.Point(10, 150);
            this.lstWallLines.Name = "lstWallLines";
            this.lstWallLines.Size = new System.Drawing.Size(240, 108);
            this.lstWallLines.SelectedIndexChanged += new System.EventHandler(this.lstWallLines_SelectedIndexChanged);
            this.grpJob.Controls.Add(this.lstWallLines);
            // 
            // btnAddWallLine
            // 
            this.btnAddWallLine.Location = new System.Drawing.Point(10, 270);
            this.btnAddWallLine.Name = "btnAddWallLine";
            this.btnAddWallLine.Size = new System.Drawing.Size(115, 25);
            this.btnAddWallLine.Text = "Add Wall Line";
            this.btnAddWallLine.Click += new System.EventHandler(this.btnAddWallLine_Click);
            this.grpJob.Controls.Add(this.btnAddWallLine);
            // 
            // btnRemoveWallLine
            // 
            this.btnRemoveWallLine.Location = new System.Drawing.Point(135, 270);
            this.btnRemoveWallLine.Name = "btnRemoveWallLine";
            this.btnRemoveWallLine.Size = new System.Drawing.Size(115, 25);
            this.btnRemoveWallLine.Text = "Remove Wall Line";
            this.btnRemoveWallLine.Click += new System.EventHandler(this.btnRemoveWallLine_Click);
            this.grpJob.Controls.Add(this.btnRemoveWallLine);
            // 
            // grpWallLine
            // 
            this.grpWallLine.Location = new System.Drawing.Point(268, 3);
            this.grpWallLine.Name = "grpWallLine";
            this.grpWallLine.Size = new System.Drawing.Size(420, 306);
            this.grpWallLine.Text = "Wall Line";
            AddField(this.grpWallLine, "Name:", this.txtName, "txtName", 0, new System.EventHandler(this.txtName_Validated));
            AddField(this.grpWallLine, "Length:", this.txtLength, "txtLength", 1, new System.EventHandler(this.txtLength_Validated));
            AddField(this.grpWallLine, "Height:", this.cboHeight, "cboHeight", 2, null);
            AddField(this.grpWallLine, "Max. Opening Height:", this.txtMaxOpeningHeight, "txtMaxOpeningHeight", 3, new System.EventHandler(this.txtMaxOpeningHeight_Validated));
            AddField(this.grpWallLine, "Location:", this.cboLocation, "cboLocation", 4, null);
            AddField(this.grpWallLine, "Condition/Story:", this.cboCondition, "cboCondition", 5, null);
            AddField(this.grpWallLine, "Alternate Bracing:", this.cboAlternateBracing, "cboAlternateBracing", 6, null);
            AddField(this.grpWallLine, "Continuous Sheathing:", this.cboSheathing, "cboSheathing", 7, null);
            AddField(this.grpWallLine, "Stone/Masonry Veneer:", this.cboVeneer, "cboVeneer", 8, null);
            AddField(this.grpWallLine, "Dimensions:", this.cboDimension, "cboDimension", 9, null);
            foreach (ComboBox option in new ComboBox[] { this.cboHeight, this.cboLocation, this.cboCondition, this.cboAlternateBracing, this.cboSheathing, this.cboVeneer, this.cboDimension })
            {
                option.SelectionChangeCommitted += new System.EventHandler(this.WallLineOption_SelectionChangeCommitted);
            }
            // 
            // lnkAlternateBracingPicture
            // 
            this.lnkAlternateBracingPicture.Location = new System.Drawing.Point(325, 151);
            this.lnkAlternateBracingPicture.Name = "lnkAlternateBracingPicture";
            this.lnkAlternateBracingPicture.Size = new System.Drawing.Size(85, 20);
            this.lnkAlternateBracingPicture.Text = "Picture";
            this.lnkAlternateBracingPicture.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkAlternateBracingPicture_LinkClicked);
            this.grpWallLine.Controls.Add(this.lnkAlternateBracingPicture);
            // 
            // lnkDimensionPicture
            // 
            this.lnkDimensionPicture.Location = new System.Drawing.Point(325, 217);
            this.lnkDimensionPicture.Name = "lnkDimensionPicture";
            this.lnkDimensionPicture.Size = new System.Drawing.Size(85, 20);
            this.lnkDimensionPicture.Text = "Picture";
            this.lnkDimensionPicture.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkDimensionPicture_LinkClicked);
            this.grpWallLine.Controls.Add(this.lnkDimensionPicture);
            // 
            // colDistance
            // 
            this.colDistance.HeaderText = "Distance";
            this.colDistance.Name = "colDistance";
            // 
            // colWidth
            // 
            this.colWidth.HeaderText = "Width";
            this.colWidth.Name = "colWidth";
            // 
            // grdOpenings
            // 
            this.grdOpenings.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.colDistance, this.colWidth });
            this.grdOpenings.Location = new System.Drawing.Point(10, 238);
            this.grdOpenings.Name = "grdOpenings";
            this.grdOpenings.RowHeadersWidth = 24;
            this.grdOpenings.Size = new System.Drawing.Size(400, 62);
            this.grdOpenings.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.grdOpenings_CellValidating);
            this.grdOpenings.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.grdOpenings_CellEndEdit);
            this.grdOpenings.RowsRemoved += new System.Windows.Forms.DataGridViewRowsRemovedEventHandler(this.grdOpenings_RowsRemoved);
            this.grpWallLine.Controls.Add(this.grdOpenings);
            // 
            // WallBracingProblemEditor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpWallLine);
            this.Controls.Add(this.grpJob);
            this.Name = "WallBracingProblemEditor";
            this.Size = new System.Drawing.Size(798, 360);
            this.Load += new System.EventHandler(this.WallBracingProblemEditor_OnLoad);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// A label and its field, named <paramref name="name"/>, on row <paramref name="row"/> of a group; a text field reports its
        /// edit when validated, a list is fixed to its items.
        /// </summary>
        private static void AddField(GroupBox group, string caption, Control field, string name, int row, EventHandler validated)
        {
            // Rows are 22 pixels apart starting at 16. For example, row 5 gives a top of 126, and
            // its label sits 3 pixels lower at 129.
            int top = 16 + row * 22;
            Label label = new Label();
            label.Location = new System.Drawing.Point(8, top + 3);
            // Groups wider than 400 get wider labels and fields. The wall line group (420) places
            // fields at x 140 with width 180; the job group (260) places them at x 110 with width
            // 140.
            label.Size = new System.Drawing.Size(group.Width > 400 ? 130 : 100, 20);
            label.Text = caption;
            field.Location = new System.Drawing.Point(group.Width > 400 ? 140 : 110, top);
            field.Name = name;
            field.Size = new System.Drawing.Size(group.Width > 400 ? 180 : 140, 21);
            ComboBox list = field as ComboBox;
            if (list != null)
            {
                // DropDownList refuses typed text, so each combo value is one of its bound items.
                list.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            }
            if (validated != null)
            {
                // Combos pass null here and report through SelectionChangeCommitted instead.
                field.Validated += validated;
            }
            group.Controls.Add(label);
            group.Controls.Add(field);
        }

        #endregion
    }
}

/*
 * Displays the bracing solutions for one wall line and lets the user move through them. Refresh
 * takes the whole solution set, binds its supported methods to the list box and asks the presenter
 * for a default solution. Picking a method narrows the set to that method's solutions, and the
 * first/previous/next/last buttons move a cursor through that smaller list. Every selection change
 * goes through the SelectedSolution setter, which keeps the method, the per-method list, the wall
 * line panel, the notes, the labels and the IsSelected flags in step, then reports the choice to
 * the presenter. The presenter must be injected before Refresh or the paging buttons run, since
 * only OnLoad and the analyze button check it for null.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Practices.CompositeUI.SmartParts;
using Microsoft.Practices.ObjectBuilder;

using bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineView;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingSolutionViewer {
    [SmartPart()]
    public class WallBracingSolutionViewer : System.Windows.Forms.UserControl, IWallBracingSolutionViewer {

        #region Constructors

        public WallBracingSolutionViewer() {

            InitializeComponent();

            gbAdditionalNotes.Controls.Add(txtMethodMessage);
        }

        #endregion

        #region [Protected Members]

        /// <summary>
        /// _SolutionSet holds every solution for the wall line, while _SelectedMethodsSolutions is
        /// the subset for the current method that the paging buttons and the cursor text index
        /// into; both are refreshed whenever the selected solution or method changes.
        /// </summary>
        protected WallBracingSolutionCollection _SolutionSet;
        protected BracingMethod _SelectedBracingMethod;
        protected WallBracingSolution _SelectedSolution;
        protected WallBracingSolutionCollection _SelectedMethodsSolutions;

        #endregion

        #region [Private Properties]

        private WallBracingSolutionViewerPresenter _presenter;

        #endregion

        #region [Public Properties]

        /// <summary>
        /// ObjectBuilder injects a new presenter here, and the setter wires the presenter back to
        /// this view so it can call SetSelectedSolution and Refresh.
        /// </summary>
        [CreateNew()]
        public WallBracingSolutionViewerPresenter Presenter {
            set {
                _presenter = value;
                _presenter.View = this;
            }
        }

        public void Refresh(WallBracingSolutionCollection solutionSet) {

            // This is stored before the list box selection is changed below, because the list's
            // SelectedIndexChanged handler reads _SolutionSet.
            _SolutionSet = solutionSet;

            if (solutionSet != null) {
                visibleItems(true);

                BracingMethodCollectionBindingSource.Clear();
                BracingMethodCollectionBindingSource.DataSource = solutionSet.SupportedMethods;

                // Running the SelectedSolution setter first sets _SelectedBracingMethod, so the
                // next line can select the matching list item.
                SelectedSolution = DefaultSolution;
                // If this changes the list's selection, the handler rebuilds the method's solution
                // list and places the cursor through SetNewSolutionCursorPosition.
                lstBracingMethods.SelectedItem = SelectedBracingMethod;

                _presenter.SetSelectedSolution (SelectedSolution);


                _SelectedMethodsSolutions = _SolutionSet.GetSolutionsByMethod(SelectedBracingMethod);

                UpdateCursorText();

            } else {
                // With no set, the result controls and notes are hidden and the wall line panel is
                // cleared, but the fields keep their last values.
                visibleItems(false);
                visibleNotes(false);
                _WallLinePanel.Solution = null;
            }
        }

        protected virtual void visibleItems(bool visible) {
            lblBracedWallRequired.Visible = visible;
            lblBracedWallRequiredlabel.Visible = visible;
            lblBracedWallSupplied.Visible = visible;
            lblBracedWallSuppliedLabel.Visible = visible;
            llblBracingMethods.Visible = visible;
            lstBracingMethods.Visible = visible;
            FirstMethodSolutionButton.Visible = visible;
            PreviousMethodSolutionButton.Visible = visible;
            SolutionCursorTextBox.Visible = visible;
            NextMethodSolutionButton.Visible = visible;
            LastMethodSolutionButton.Visible = visible;
        }


        public WallBracingSolutionCollection BracingSolutions {
            get { return _SolutionSet; }
        }

        /// <summary>
        /// Lets the presenter push a selection into the view; the list box is then moved to that
        /// solution's method.
        /// </summary>
        public void SetSelectedSolution(WallBracingSolution selectedSolution) {

            SelectedSolution = selectedSolution;
            lstBracingMethods.SelectedItem = SelectedBracingMethod;
        }

        #endregion

        #region [Protected Properties]

        /// <summary>
        /// The value must not be null, because SolutionBracingMethod and SelectMethodsSolution both
        /// dereference it.
        /// </summary>
        protected virtual WallBracingSolution SelectedSolution {

            get { return _SelectedSolution; }

            set {

                _SelectedSolution = value;
                // The field is assigned first because SolutionBracingMethod reads
                // _SelectedSolution rather than its argument.
                _SelectedBracingMethod = SolutionBracingMethod(_SelectedSolution);

                if (_SolutionSet != null) {
                    _SelectedMethodsSolutions = _SolutionSet.GetSolutionsByMethod(_SelectedBracingMethod);

                    _WallLinePanel.Solution = _SelectedSolution;

                    UpdateNotes();

                } else {

                    // With no set loaded, a one-item set is built around the solution, so paging
                    // and the cursor text still work and show "1 of 1".
                    _SolutionSet = new WallBracingSolutionCollection();
                    _SolutionSet.Add(_SelectedSolution);

                    _SelectedMethodsSolutions = _SolutionSet;
                    _WallLinePanel.Solution = null;

                    visibleItems(false);
                    visibleNotes(false);
                }

                SelectMethodsSolution(_SelectedSolution);

                UpdateCursorText();
                UpdatePercentageLabels();

                // The presenter is told last, after the view state is consistent.
                _presenter.SetSelectedSolution(_SelectedSolution);
            }
        }

        protected virtual WallBracingSolution DefaultSolution {
            get { return _presenter.GetDefaultSolution (BracingSolutions); }
        }

        protected virtual BracingMethod SelectedBracingMethod {

            get { return _SelectedBracingMethod; }

            set {
                _SelectedBracingMethod = value;
            }
        }

        protected virtual void UpdatePercentageLabels() {

            lblBracedWallRequired.Text = SelectedSolution.BracedWallRequired;
            lblBracedWallSupplied.Text = SelectedSolution.BracedWallSupplied;
        }

        /// <summary>
        /// visibleNotes clears the text box first, so notes from an earlier solution never pile up;
        /// for notes "A" and "B" the box reads "A B " on a yellow background.
        /// </summary>
        protected virtual void UpdateNotes() {

            visibleNotes(SelectedSolution.AdditionalNotes.Count > 0);

            if (SelectedSolution.AdditionalNotes.Count > 0) {
                txtMethodMessage.BackColor = Color.Yellow;
            } else {
                txtMethodMessage.BackColor = SystemColors.Window;
            }

            foreach (WallBracingSolutionNote note in _SelectedSolution.AdditionalNotes) {
                txtMethodMessage.Text = txtMethodMessage.Text + note.Note + " ";
            }

        }

        protected virtual void InitializeSelectedSolutionCursor() { 

            // A solution from another method gives -1, so switching methods always starts at that
            // method's first solution.
            int intPosition = _SelectedMethodsSolutions.IndexOf(_SelectedSolution);

            if (intPosition < 0)
                intPosition = 0;

            SetNewSolutionCursorPosition(intPosition);

        }

        /// <summary>
        /// The position is not range-checked; callers keep it between 0 and Count - 1, and an empty
        /// list would throw here.
        /// </summary>
        protected virtual void SetNewSolutionCursorPosition(int NewCursorPosition) { 

                SelectedSolution = _SelectedMethodsSolutions[NewCursorPosition];

                UpdateCursorText();

                _presenter.OnProblemChanged();
        }


        protected virtual void UpdateCursorText() {

            // IndexOf is 0-based, so the third of five solutions shows "3 of 5"; a solution
            // missing from the list shows "0 of 5".
            int position = _SelectedMethodsSolutions.IndexOf(SelectedSolution) + 1;
            int count = _SelectedMethodsSolutions.Count;

            SolutionCursorTextBox.Text = position + " of " + count;
        }

        /// <summary>
        /// Matching by Key returns the list box's own instance, so setting SelectedItem finds it
        /// even when the solution carries a different object for the same method.
        /// </summary>
        protected virtual BracingMethod SolutionBracingMethod(WallBracingSolution solution) { 

            foreach(BracingMethod method in  lstBracingMethods.Items) {

                if (method.Key == _SelectedSolution.Method.Key) {
                    return method;
                }
            }

            // Used when the list has no method with that key, such as before the list is bound.
            return solution.Method;
        }

        protected virtual void SelectMethodsSolution(WallBracingSolution SolutionToSelect) { 

            // Find returns the first flagged solution in the current method's list, so clearing it
            // and flagging the new one keeps at most one selected solution per method.
            WallBracingSolution CurrentlySelectedSolution = _SelectedMethodsSolutions.Find(MethodsSelectedSolution);

            if (CurrentlySelectedSolution != null)
                CurrentlySelectedSolution.IsSelected = false;

            SolutionToSelect.IsSelected = true;

        }

        /// <summary>
        /// Returns true when none of the method's solutions in the full set has IsSelected set.
        /// </summary>
        protected virtual bool NoSolutionSelectedForMethod(BracingMethod MethodInQuestion) {

            WallBracingSolutionCollection Solutions = _SolutionSet.GetSolutionsByMethod(MethodInQuestion);

            foreach (WallBracingSolution Solution in Solutions) {

                if (Solution.IsSelected) {
                    return false;
                }
            }

            return true;
        }
        #endregion

        #region [Event Handlers]

        protected override void OnLoad(EventArgs e) {
            base.OnLoad(e);
            if (_presenter != null)
                _presenter.OnViewReady();
        }

        protected virtual void btnAnalyze_Click (object sender, EventArgs e) {

            if (_presenter != null)
                _presenter.GetSolutions();

        }

        /// <summary>
        /// Setting DataSource or SelectedItem in code can also raise this handler, not only a user
        /// click.
        /// </summary>
        protected virtual void lstBracingMethods_SelectedIndexChanged(object sender, EventArgs e) {

            SelectedBracingMethod = (BracingMethod)((ListBox)sender).SelectedItem;

            if (SelectedBracingMethod != null) {

                _SelectedMethodsSolutions = _SolutionSet.GetSolutionsByMethod(SelectedBracingMethod);
                
                InitializeSelectedSolutionCursor();

            }
        }

        protected virtual void llblBracingMethods_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {

            // For the alternate bracing only method, the image comes from the wall line's
            // alternate bracing instead of the selected method.
            if (_SelectedSolution.Method.Key == BracingMethodKey.AlternateBracingOnly) {
                _presenter.ShowImage(_SelectedSolution.BracedWallLine.AlternateBracing);
            }
            else {
                _presenter.ShowImage(SelectedBracingMethod);
            }

        }

        protected virtual void FirstMethodSolutionButton_Click(object sender, EventArgs e) {

            int intNewPosition = 0;

            SetNewSolutionCursorPosition(intNewPosition);
        }

        protected virtual void PreviousMethodSolutionButton_Click(object sender, EventArgs e) {

            // The check compares by reference against the first item, so Previous does nothing on
            // the first solution and the index never reaches -1.
            if (_SelectedSolution != _SelectedMethodsSolutions[0]) {

                int intNewPosition = _SelectedMethodsSolutions.IndexOf(_SelectedSolution) - 1;
                SetNewSolutionCursorPosition(intNewPosition);
            }
        }

        protected virtual void NextMethodSolutionButton_Click(object sender, EventArgs e) {

            // Next does nothing on the last solution in the same way.
            if (_SelectedSolution != _SelectedMethodsSolutions[_SelectedMethodsSolutions.Count - 1]) {
                int intNewPosition = _SelectedMethodsSolutions.IndexOf(_SelectedSolution) + 1;
                SetNewSolutionCursorPosition(intNewPosition);
            }
        }

        /// <summary>
        /// An empty list gives -1 here.
        /// </summary>
        protected virtual void LastMethodSolutionButton_Click(object sender, EventArgs e) {

            int intNewPosition = _SelectedMethodsSolutions.Count - 1;
            SetNewSolutionCursorPosition(intNewPosition);
        }
        #endregion

        /// <summary>
        /// Compares Method objects by reference, unlike SolutionBracingMethod, which matches by
        /// Key.
        /// </summary>
        protected virtual bool SolutionForBracingMethod(WallBracingSolution Solution) {
            return Solution.Method == SelectedBracingMethod;
        }

        /// <summary>
        /// Predicate for Find in SelectMethodsSolution.
        /// </summary>
        protected virtual bool MethodsSelectedSolution(WallBracingSolution SolutionToCheck) {
            bool IsMethodsSelectedSolution = SolutionToCheck.IsSelected;
            return IsMethodsSelectedSolution;
        }

        /// <summary>
        /// The text is cleared whether the notes are shown or hidden.
        /// </summary>
        protected void visibleNotes(bool visible) {

                txtMethodMessage.Text = string.Empty;
                gbAdditionalNotes.Visible = visible;

        }

        /// <summary>
        /// The presenter was created for this view by injection, so the view disposes it along with
        /// the designer components.
        /// </summary>
        protected override void Dispose(bool disposing) {
            
            if (disposing) {
                if (_presenter != null)
                    _presenter.Dispose();

                if (components != null)
                    components.Dispose();
            }

            base.Dispose(disposing);

        }

        #region [Windows Form Designer generated code]

        private System.ComponentModel.IContainer components;

        internal System.Windows.Forms.GroupBox gbAdditionalNotes;
        internal System.Windows.Forms.Button btnAnalyze;
        internal System.Windows.Forms.LinkLabel llblBracingMethods;
        internal System.Windows.Forms.ComboBox cboDesignMethod;
        internal System.Windows.Forms.Label lblBracedWallRequiredlabel;
        internal System.Windows.Forms.Label lblBracedWallSuppliedLabel;
        internal System.Windows.Forms.ListBox lstBracingMethods;
        private BindingSource BracingMethodCollectionBindingSource;
        internal System.Windows.Forms.Label lblBracedWallRequired;
        internal System.Windows.Forms.Label lblBracedWallSupplied;
        internal System.Windows.Forms.TextBox txtMethodMessage;
        private WallLinePanel _WallLinePanel;
        internal System.Windows.Forms.GroupBox GroupBox1;
        private TextBox SolutionCursorTextBox;
        private Button NextMethodSolutionButton;
        private Button LastMethodSolutionButton;
        private Button PreviousMethodSolutionButton;
        private Button FirstMethodSolutionButton;
        private BindingSource SelectedMethodsSolutionsBindingSource;
        private WallLinePanel wallLinePanel1;

        /// <summary>
        /// The method list box binds to BracingMethodCollectionBindingSource, shows each method's
        /// Value and uses Key as its value; the result controls start hidden until Refresh calls
        /// visibleItems(true).
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            this.gbAdditionalNotes = new System.Windows.Forms.GroupBox();
            this.txtMethodMessage = new System.Windows.Forms.TextBox();
            this.btnAnalyze = new System.Windows.Forms.Button();
            this.llblBracingMethods = new System.Windows.Forms.LinkLabel();
            this.cboDesignMethod = new System.Windows.Forms.ComboBox();
            this.lblBracedWallRequiredlabel = new System.Windows.Forms.Label();
            this.lblBracedWallSuppliedLabel = new System.Windows.Forms.Label();
            this.lstBracingMethods = new System.Windows.Forms.ListBox();
            this.BracingMethodCollectionBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.lblBracedWallRequired = new System.Windows.Forms.Label();
            this.lblBracedWallSupplied = new System.Windows.Forms.Label();
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.SolutionCursorTextBox = new System.Windows.Forms.TextBox();
            this.NextMethodSolutionButton = new System.Windows.Forms.Button();
            this.LastMethodSolutionButton = new System.Windows.Forms.Button();
            this.PreviousMethodSolutionButton = new System.Windows.Forms.Button();
            this.FirstMethodSolutionButton = new System.Windows.Forms.Button();
            this.wallLinePanel1 = new bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineView.WallLinePanel();
            this._WallLinePanel = new bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineView.WallLinePanel();
            this.SelectedMethodsSolutionsBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.gbAdditionalNotes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.BracingMethodCollectionBindingSource)).BeginInit();
            this.GroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SelectedMethodsSolutionsBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // gbAdditionalNotes
            // 
            this.gbAdditionalNotes.Controls.Add(this.txtMethodMessage);
            this.gbAdditionalNotes.Location = new System.Drawing.Point(509, 13);
            this.gbAdditionalNotes.Name = "gbAdditionalNotes";
            this.gbAdditionalNotes.Size = new System.Drawing.Size(273, 90);
            this.gbAdditionalNotes.TabIndex = 54;
            this.gbAdditionalNotes.TabStop = false;
            this.gbAdditionalNotes.Text = "Additional Notes:";
            this.gbAdditionalNotes.Visible = false;
            // 
            // txtMethodMessage
            // 
            this.txtMethodMessage.BackColor = System.Drawing.SystemColors.Window;
            this.txtMethodMessage.Location = new System.Drawing.Point(6, 12);
            this.txtMethodMessage.Multiline = true;
            this.txtMethodMessage.Name = "txtMethodMessage";
            this.txtMethodMessage.ReadOnly = true;
            this.txtMethodMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtMethodMessage.Size = new System.Drawing.Size(261, 75);
            this.txtMethodMessage.TabIndex = 53;
            this.txtMethodMessage.TabStop = false;
            // 
            // btnAnalyze
            // 
            this.btnAnalyze.Location = new System.Drawing.Point(14, 20);
            this.btnAnalyze.Name = "btnAnalyze";
            this.btnAnalyze.Size = new System.Drawing.Size(160, 23);
            this.btnAnalyze.TabIndex = 0;
            this.btnAnalyze.Text = "&Show All Available Methods";
            this.btnAnalyze.UseVisualStyleBackColor = true;
            this.btnAnalyze.Click += new System.EventHandler(this.btnAnalyze_Click);
            // 
            // llblBracingMethods
            // 
            this.llblBracingMethods.AutoSize = true;
            this.llblBracingMethods.Location = new System.Drawing.Point(187, 18);
            this.llblBracingMethods.Name = "llblBracingMethods";
            this.llblBracingMethods.Size = new System.Drawing.Size(51, 13);
            this.llblBracingMethods.TabIndex = 1;
            this.llblBracingMethods.TabStop = true;
            this.llblBracingMethods.Text = "Methods:";
            this.llblBracingMethods.Visible = false;
            this.llblBracingMethods.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.llblBracingMethods_LinkClicked);
            // 
            // cboDesignMethod
            // 
            this.cboDesignMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboDesignMethod.FormattingEnabled = true;
            this.cboDesignMethod.Location = new System.Drawing.Point(292, 72);
            this.cboDesignMethod.Name = "cboDesignMethod";
            this.cboDesignMethod.Size = new System.Drawing.Size(213, 21);
            this.cboDesignMethod.TabIndex = 44;
            this.cboDesignMethod.Visible = false;
            // 
            // lblBracedWallRequiredlabel
            // 
            this.lblBracedWallRequiredlabel.AutoSize = true;
            this.lblBracedWallRequiredlabel.Location = new System.Drawing.Point(12, 72);
            this.lblBracedWallRequiredlabel.Name = "lblBracedWallRequiredlabel";
            this.lblBracedWallRequiredlabel.Size = new System.Drawing.Size(114, 13);
            this.lblBracedWallRequiredlabel.TabIndex = 0;
            this.lblBracedWallRequiredlabel.Text = "Braced Wall Required:";
            this.lblBracedWallRequiredlabel.TextAlign = System.Drawing.ContentAlignment.BottomRight;
            this.lblBracedWallRequiredlabel.Visible = false;
            // 
            // lblBracedWallSuppliedLabel
            // 
            this.lblBracedWallSuppliedLabel.AllowDrop = true;
            this.lblBracedWallSuppliedLabel.AutoSize = true;
            this.lblBracedWallSuppliedLabel.Location = new System.Drawing.Point(11, 89);
            this.lblBracedWallSuppliedLabel.Name = "lblBracedWallSuppliedLabel";
            this.lblBracedWallSuppliedLabel.Size = new System.Drawing.Size(112, 13);
            this.lblBracedWallSuppliedLabel.TabIndex = 0;
            this.lblBracedWallSuppliedLabel.Text = "Braced Wall Supplied:";
            this.lblBracedWallSuppliedLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight;
            this.lblBracedWallSuppliedLabel.Visible = false;
            // 
            // lstBracingMethods
            // 
            this.lstBracingMethods.DataSource = this.BracingMethodCollectionBindingSource;
            this.lstBracingMethods.DisplayMember = "Value";
            this.lstBracingMethods.FormattingEnabled = true;
            this.lstBracingMethods.Location = new System.Drawing.Point(239, 18);
            this.lstBracingMethods.Name = "lstBracingMethods";
            this.lstBracingMethods.Size = new System.Drawing.Size(266, 82);
            this.lstBracingMethods.TabIndex = 2;
            this.lstBracingMethods.ValueMember = "Key";
            this.lstBracingMethods.Visible = false;
            this.lstBracingMethods.SelectedIndexChanged += new System.EventHandler(this.lstBracingMethods_SelectedIndexChanged);
            // 
            // BracingMethodCollectionBindingSource
            // 
            this.BracingMethodCollectionBindingSource.DataSource = typeof(bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.BracingMethodCollection);
            // 
            // lblBracedWallRequired
            // 
            this.lblBracedWallRequired.AutoSize = true;
            this.lblBracedWallRequired.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBracedWallRequired.ForeColor = System.Drawing.Color.Black;
            this.lblBracedWallRequired.Location = new System.Drawing.Point(130, 76);
            this.lblBracedWallRequired.Name = "lblBracedWallRequired";
            this.lblBracedWallRequired.Size = new System.Drawing.Size(23, 13);
            this.lblBracedWallRequired.TabIndex = 51;
            this.lblBracedWallRequired.Text = "XX";
            this.lblBracedWallRequired.Visible = false;
            // 
            // lblBracedWallSupplied
            // 
            this.lblBracedWallSupplied.AutoSize = true;
            this.lblBracedWallSupplied.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBracedWallSupplied.ForeColor = System.Drawing.Color.Black;
            this.lblBracedWallSupplied.Location = new System.Drawing.Point(130, 93);
            this.lblBracedWallSupplied.Name = "lblBracedWallSupplied";
            this.lblBracedWallSupplied.Size = new System.Drawing.Size(23, 13);
            this.lblBracedWallSupplied.TabIndex = 52;
            this.lblBracedWallSupplied.Text = "XX";
            this.lblBracedWallSupplied.Visible = false;
            // 
            // GroupBox1
            // 
            this.GroupBox1.BackColor = System.Drawing.Color.Transparent;
            this.GroupBox1.Controls.Add(this.SolutionCursorTextBox);
            this.GroupBox1.Controls.Add(this.NextMethodSolutionButton);
            this.GroupBox1.Controls.Add(this.LastMethodSolutionButton);
            this.GroupBox1.Controls.Add(this.PreviousMethodSolutionButton);
            this.GroupBox1.Controls.Add(this.FirstMethodSolutionButton);
            this.GroupBox1.Controls.Add(this.lblBracedWallSupplied);
            this.GroupBox1.Controls.Add(this.lblBracedWallRequired);
            this.GroupBox1.Controls.Add(this.lstBracingMethods);
            this.GroupBox1.Controls.Add(this.lblBracedWallSuppliedLabel);
            this.GroupBox1.Controls.Add(this.lblBracedWallRequiredlabel);
            this.GroupBox1.Controls.Add(this.cboDesignMethod);
            this.GroupBox1.Controls.Add(this.llblBracingMethods);
            this.GroupBox1.Controls.Add(this.btnAnalyze);
            this.GroupBox1.Controls.Add(this.gbAdditionalNotes);
            this.GroupBox1.Location = new System.Drawing.Point(5, 0);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(789, 115);
            this.GroupBox1.TabIndex = 20;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "Results";
            // 
            // SolutionCursorTextBox
            // 
            this.SolutionCursorTextBox.Location = new System.Drawing.Point(65, 46);
            this.SolutionCursorTextBox.Name = "SolutionCursorTextBox";
            this.SolutionCursorTextBox.ReadOnly = true;
            this.SolutionCursorTextBox.Size = new System.Drawing.Size(59, 20);
            this.SolutionCursorTextBox.TabIndex = 5;
            this.SolutionCursorTextBox.TabStop = false;
            this.SolutionCursorTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // NextMethodSolutionButton
            // 
            this.NextMethodSolutionButton.Location = new System.Drawing.Point(124, 45);
            this.NextMethodSolutionButton.Name = "NextMethodSolutionButton";
            this.NextMethodSolutionButton.Size = new System.Drawing.Size(25, 23);
            this.NextMethodSolutionButton.TabIndex = 6;
            this.NextMethodSolutionButton.Text = ">";
            this.NextMethodSolutionButton.UseVisualStyleBackColor = true;
            this.NextMethodSolutionButton.Click += new System.EventHandler(this.NextMethodSolutionButton_Click);
            // 
            // LastMethodSolutionButton
            // 
            this.LastMethodSolutionButton.Location = new System.Drawing.Point(149, 45);
            this.LastMethodSolutionButton.Name = "LastMethodSolutionButton";
            this.LastMethodSolutionButton.Size = new System.Drawing.Size(25, 23);
            this.LastMethodSolutionButton.TabIndex = 7;
            this.LastMethodSolutionButton.Text = ">|";
            this.LastMethodSolutionButton.UseVisualStyleBackColor = true;
            this.LastMethodSolutionButton.Click += new System.EventHandler(this.LastMethodSolutionButton_Click);
            // 
            // PreviousMethodSolutionButton
            // 
            this.PreviousMethodSolutionButton.Location = new System.Drawing.Point(40, 45);
            this.PreviousMethodSolutionButton.Name = "PreviousMethodSolutionButton";
            this.PreviousMethodSolutionButton.Size = new System.Drawing.Size(25, 23);
            this.PreviousMethodSolutionButton.TabIndex = 4;
            this.PreviousMethodSolutionButton.Text = "<";
            this.PreviousMethodSolutionButton.UseVisualStyleBackColor = true;
            this.PreviousMethodSolutionButton.Click += new System.EventHandler(this.PreviousMethodSolutionButton_Click);
            // 
            // FirstMethodSolutionButton
            // 
            this.FirstMethodSolutionButton.Location = new System.Drawing.Point(15, 45);
            this.FirstMethodSolutionButton.Name = "FirstMethodSolutionButton";
            this.FirstMethodSolutionButton.Size = new System.Drawing.Size(25, 23);
            this.FirstMethodSolutionButton.TabIndex = 3;
            this.FirstMethodSolutionButton.Text = "|<";
            this.FirstMethodSolutionButton.UseVisualStyleBackColor = true;
            this.FirstMethodSolutionButton.Click += new System.EventHandler(this.FirstMethodSolutionButton_Click);
            // 
            // wallLinePanel1
            // 
            this.wallLinePanel1.Location = new System.Drawing.Point(12, 120);
            this.wallLinePanel1.Name = "wallLinePanel1";
            this.wallLinePanel1.Size = new System.Drawing.Size(774, 133);
            this.wallLinePanel1.Solution = null;
            this.wallLinePanel1.TabIndex = 21;
            // 
            // _WallLinePanel
            // 
            this._WallLinePanel.Location = new System.Drawing.Point(5, 121);
            this._WallLinePanel.Name = "_WallLinePanel";
            this._WallLinePanel.Size = new System.Drawing.Size(789, 132);
            this._WallLinePanel.Solution = null;
            this._WallLinePanel.TabIndex = 22;
            // 
            // SelectedMethodsSolutionsBindingSource
            // 
            this.SelectedMethodsSolutionsBindingSource.DataSource = typeof(bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.WallBracingSolutionCollection);
            // 
            // WallBracingSolutionViewer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._WallLinePanel);
            this.Controls.Add(this.wallLinePanel1);
            this.Controls.Add(this.GroupBox1);
            this.Name = "WallBracingSolutionViewer";
            this.Size = new System.Drawing.Size(798, 256);
            this.gbAdditionalNotes.ResumeLayout(false);
            this.gbAdditionalNotes.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.BracingMethodCollectionBindingSource)).EndInit();
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SelectedMethodsSolutionsBindingSource)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}

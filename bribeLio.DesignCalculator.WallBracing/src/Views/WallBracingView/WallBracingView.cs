/*
 * A Windows Forms control that stacks a bracing-problem editor above a solution viewer and exposes
 * their data through IWallBracingView. ObjectBuilder supplies a fresh presenter through the
 * write-only Presenter property, which links that presenter back to this view. When the control
 * loads, the presenter is told the view is ready. The three interface properties keep no state of
 * their own and read the child controls each time they are called.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Practices.CompositeUI.SmartParts;
using Microsoft.Practices.ObjectBuilder;

using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingProblemEditor;
using bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingSolutionViewer;


namespace bribeLio.DesignCalculator.WallBracing.Views.WallBracingView
{
    [SmartPart()]
    public class WallBracingView : UserControl, IWallBracingView
    {
        #region Member Variables

        private WallBracingViewPresenter _presenter;

        #endregion

        #region Constructors

        public WallBracingView()
        {
            InitializeComponent();
        } // WallBracingView()

        #endregion

        #region Properties

        /// <summary>
        /// The setter assigns View on the new presenter, so the presenter can read the properties
        /// below; a null value would throw there.
        /// </summary>
        [CreateNew]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public WallBracingViewPresenter Presenter
        {
            set
            {
                _presenter = value;
                _presenter.View = this;
            } // set
        } // Presenter

        #endregion

        #region IWallBracingView

        /// <summary>
        /// whole problem holding all walls.
        /// </summary>
        public BindableWallBracingProblem WallBracingProblem
        {
            // Each read returns whatever the editor currently holds.
            get
            {
                return _WallBracingProblemEditor.WallBracingProblem;
            } // get
        } // WallBracingProblem

        /// <summary>
        /// wall line that is active in the Problem Viewer
        /// </summary>
        public BindableWallLine ActiveWallLineProblem
        {
            get
            {
                return _WallBracingProblemEditor.ActiveWallLine;
            } // get
        } // ActiveWallLineProblem

         /// <summary>
        /// bracing solutions shown in the Solution Viewer
        /// </summary>
        public WallBracingSolutionCollection ActiveWallLineSolutions
        {
            get
            {
                return _WallBracingSolutionViewer.BracingSolutions;
            } // get
        } // ActiveWallLineSolutions

        #endregion

        #region Methods

        /// <summary>
        /// This runs only because InitializeComponent wires it to Load; the check skips the call
        /// when Presenter was never set.
        /// </summary>
        protected void WallBracingView_OnLoad(object sender, EventArgs e)
        {
            if (_presenter != null)
            {
                _presenter.OnViewReady();
            }
        } // WallBracingView_OnLoad()

        /// <summary>
        /// The presenter is disposed only on an explicit Dispose, before the designer components
        /// and the base control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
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
        } // Dispose()

        #endregion

        #region DesignerCode

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private WallBracingProblemEditor _WallBracingProblemEditor;
        private WallBracingSolutionViewer _WallBracingSolutionViewer;

        /// <summary>
        /// The children are added while layout is suspended, and the Load handler is attached here.
        /// </summary>
        private void InitializeComponent()
        {
            this._WallBracingSolutionViewer = new bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingSolutionViewer.WallBracingSolutionViewer();
            this._WallBracingProblemEditor = new bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingProblemEditor.WallBracingProblemEditor();
            this.SuspendLayout();
            // 
            // _WallBracingSolutionViewer
            // 
            this._WallBracingSolutionViewer.Location = new System.Drawing.Point(6, 361);
            this._WallBracingSolutionViewer.Name = "_WallBracingSolutionViewer";
            this._WallBracingSolutionViewer.Size = new System.Drawing.Size(798, 256);
            this._WallBracingSolutionViewer.TabIndex = 1;
            // 
            // _WallBracingProblemEditor
            // 
            this._WallBracingProblemEditor.Location = new System.Drawing.Point(6, 3);
            this._WallBracingProblemEditor.Name = "_WallBracingProblemEditor";
            this._WallBracingProblemEditor.Size = new System.Drawing.Size(798, 360);
            this._WallBracingProblemEditor.TabIndex = 0;
            // 
            // WallBracingView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._WallBracingSolutionViewer);
            this.Controls.Add(this._WallBracingProblemEditor);
            this.Name = "WallBracingView";
            this.Size = new System.Drawing.Size(810, 620);
            this.Load += new System.EventHandler(this.WallBracingView_OnLoad);
            this.ResumeLayout(false);

        }

        #endregion

    } // WallBracingView
} // namespace bribeLio.DesignCalculator.WallBracing.Views.WallBracingView

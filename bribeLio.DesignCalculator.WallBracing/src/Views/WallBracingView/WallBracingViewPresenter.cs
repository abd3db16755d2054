/*
 * Runs the main job screen. It keeps the current bracing problem in the WorkItem under "Main
 * Problem", loads jobs from native or legacy files and saves them through the translator and file
 * service. It broadcasts problem, solution, active-wall-line and saved events through the event
 * broker. The problemChanged flag is set by ProblemChanged events and by successful solution
 * requests, and is cleared after new, open and save. New, open and form closing read that flag to
 * offer a save first. _ProblemFullyQualifiedFilePath ties the job to a file, and the shell title
 * follows it.
 */
using System;
using System.Collections.Generic;
using bribeLio.DesignCalculator.Infrastructure.Interface;
using bribeLio.DesignCalculator.WallBracing.Interface;
using bribeLio.DesignCalculator.WallBracing.Interface.Services;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.Commands;
using Microsoft.Practices.CompositeUI.EventBroker;
using bribeLio.DesignCalculator.WallBracing.Views.PictureViewer;
using System.IO;
using  bribeLio.DesignCalculator.Infrastructure.Interface.ApplicationExceptions;
using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
using Microsoft.Practices.CompositeUI.Collections;
using System.Windows.Forms;

namespace bribeLio.DesignCalculator.WallBracing.Views.WallBracingView
{
    public class WallBracingViewPresenter : Presenter<IWallBracingView>
    {
        protected IWallBracingCalculatorService _CalculatorService;
        protected IFileService _FileService;
        protected ILegacyFileTransformationService _LegacyFileService;
        protected IEntityTranslatorService _Translator;

        /// <summary>
        /// Empty means the job has no file yet, so SaveProblemToFile falls through to the save
        /// dialog.
        /// </summary>
        protected string _ProblemFullyQualifiedFilePath = string.Empty;
        /// <summary>
        /// Dirty flag read by promptToSaveUnsavedProblem; while false, no save prompt is ever
        /// shown.
        /// </summary>
        protected bool problemChanged = false;
        protected bool _WallBracingProblemState_Modified;

        [ServiceDependency]
        public IWallBracingCalculatorService CalculatorService
        {
            set
            {
                _CalculatorService = value;
            }
        }

        [ServiceDependency]
        public IFileService FileService
        {
            set
            {
                _FileService = value;
            }
        }

        [ServiceDependency]
        public ILegacyFileTransformationService LegacyFileTransformationService
        {
            set
            {
                _LegacyFileService = value;
            }
        }

        [ServiceDependency]
        public IEntityTranslatorService Translator
        {
            set
            {
                _Translator = value;
            }
        }

        #region Events

        /// <summary>
        /// These publications use WorkItem scope, so only subscribers in this presenter's WorkItem
        /// receive them.
        /// </summary>
        [EventPublication("WallBracingProblemChanged", PublicationScope.WorkItem)]
        public event EventHandler<Interface.EventArgs.WallBracingProblemEventArgs> WallBracingProblemChanged;

        [EventPublication("WallBracingSolutionsChanged", PublicationScope.WorkItem)]
        public event EventHandler<Interface.EventArgs.SolutionsChangedEventArgs> WallBracingSolutionsChanged;

        [EventPublication("topic://WallBracing/SelectedWallLineChanged", PublicationScope.WorkItem)]
        public event EventHandler<Interface.EventArgs.WallLineEventArgs> OnActiveWallLineChanged;

        [EventPublication("WallBracingProblemSaved", PublicationScope.WorkItem)]
        public event EventHandler<System.EventArgs> WallBracingProblemSaved;

        #endregion

        /// <summary>
        /// A new problem is created first, so the WorkItem always holds a "Main Problem" and one
        /// wall line even when no start-up file exists; problemChanged is still false here, so no
        /// save prompt appears. The root WorkItem must already hold a bool under
        /// "LoadingStartupFile", because the unboxing cast needs it.
        /// </summary>
        public override void OnViewReady()
        {
            base.OnViewReady();

            // always create a new problem on load
            this.CreateNewProblem(new object(), new EventArgs());

            // load start-up file
            bool loadingStartupFile = (bool)(this.WorkItem.RootWorkItem.Items["LoadingStartupFile"]);
            if (loadingStartupFile == true)
            {
                string startupFile = (string)this.WorkItem.RootWorkItem.Items["StartupFile"];
                this.OpenFileFromArguments(new object(), new Interface.EventArgs.FileArgumentEventArgs(startupFile));
                _ProblemFullyQualifiedFilePath = startupFile;

                SetShellTitleWithFileName(startupFile);
            }

        }

        public void OnCloseView()
        {
            base.CloseView();
        }

        /// <summary>
        /// Adapter with an event-handler signature; it only forwards the path.
        /// </summary>
        public void OpenFileFromArguments(object sender, Interface.EventArgs.FileArgumentEventArgs e)
        {
            PopulateFromFile(e.FilePath);
        }

        public void PopulateFromFile(string problemFullyQualifiedFilePath)
        {
            WallBracingProblem problem;
            try
            {
                problem = _FileService.OpenFile<WallBracingProblem>(problemFullyQualifiedFilePath);
            }
            catch (InvalidFileFormatException)
            {
                problem = _LegacyFileService.OpenLegacyFile(problemFullyQualifiedFilePath);
            }

            wallBracingProblemChanged(problem);
            wallBracingSolutionsChanged(problem.WallLines[0].Solutions);
            wallBracingActiveWallLineChanged(problem.WallLines[0]);
        }

        #region UI Helper Methods
        /// <summary>
        /// The title is rebuilt from scratch each time: "C:\jobs\garage.job" gives the application
        /// name + " - garage.job", and an empty path gives the application name alone. The "Shell"
        /// root item must be a Form.
        /// </summary>
        protected virtual void SetShellTitleWithFileName(string FullyQualifiedFileName)
        {
            Form shell = (Form)this.WorkItem.RootWorkItem.Items["Shell"];
            shell.Text = string.Empty;
            shell.Text += Properties.Resources.ApplicationNameString;
            if (FullyQualifiedFileName != String.Empty)
            {
                shell.Text += " - ";
                shell.Text += Path.GetFileName(FullyQualifiedFileName);
            }
        }

        /// <summary>
        /// An empty string signals a cancelled dialog; both save commands test for it.
        /// </summary>
        protected virtual string PromptForProblemFullyQualifiedFilePath()
        {
            // show dialog and get path from user
            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.Filter = Properties.Resources.FileOpenSaveFilter;
            if (saveFileDialog.ShowDialog() == DialogResult.OK)
            {
                return saveFileDialog.FileName;
            }
            return string.Empty;
        }

        /// <summary>
        /// The bindable problem from the view is translated into a plain WallBracingProblem before
        /// the file service writes it; callers clear the dirty flag afterwards.
        /// </summary>
        protected virtual void SaveProblemFile(string ProblemFullyQualifiedFilePath)
        {
            _ProblemFullyQualifiedFilePath = ProblemFullyQualifiedFilePath;
            _FileService.SaveFile(
                _Translator.Translate<WallBracingProblem>(this.View.WallBracingProblem),
                _ProblemFullyQualifiedFilePath);
            this.SetShellTitleWithFileName(_ProblemFullyQualifiedFilePath);
        }
        #endregion

        #region Helper Method

        /// <summary>
        /// The three helpers below wrap one value in its event-args type and raise it through the
        /// matching On… method.
        /// </summary>
        protected virtual void wallBracingProblemChanged(Interface.BusinessEntities.WallBracingProblem problem)
        {
            Interface.EventArgs.WallBracingProblemEventArgs eventargs = new Interface.EventArgs.WallBracingProblemEventArgs();
            eventargs.Problem = problem;
            this.OnWallBracingProblemChanged(eventargs);
        }

        protected virtual void wallBracingSolutionsChanged(WallBracingSolutionCollection solutions)
        {
            Interface.EventArgs.SolutionsChangedEventArgs eventargs = new Interface.EventArgs.SolutionsChangedEventArgs();
            eventargs.Solutions = solutions;
            this.OnWallBracingSolutionsChanged(eventargs);
        }

        protected virtual void wallBracingActiveWallLineChanged(Interface.BusinessEntities.WallLine wallLine)
        {
            Interface.EventArgs.WallLineEventArgs eventargs = new Interface.EventArgs.WallLineEventArgs();
            eventargs.WallLine = wallLine;
            this.OnWallBracingActiveWallLineChanged(eventargs);
        }
        #endregion

        #region Command Handlers
        /// <summary>
        /// The old "Main Problem" and every WallLine item are removed first, so FindByType no
        /// longer returns the previous job's lines. The new problem reuses the "Main Problem" key,
        /// and its single wall line is keyed by a fresh GUID, so keys never collide. Null solutions
        /// are published to clear solution displays. No active-wall-line event is raised here.
        /// </summary>
        [CommandHandler("CreateNewProblem")]
        public void CreateNewProblem(object sender, EventArgs e)
        {
            if (isItOkToChangeTheProblem())
            {
                WallBracingProblem oldProblem = this.WorkItem.Items.Get<WallBracingProblem>(Constants.EntityNames.MainProblem);
                this.WorkItem.Items.Remove(oldProblem);

                // remove all wall lines of the previous problem
                ICollection<WallLine> wallLines = this.WorkItem.Items.FindByType<WallLine>();
                foreach (WallLine line in wallLines)
                {
                    this.WorkItem.Items.Remove(line);
                }

                WallBracingProblem newProblem = this.WorkItem.Items.AddNew<WallBracingProblem>(Constants.EntityNames.MainProblem);
                WallLine mainWallLine = this.WorkItem.Items.AddNew<WallLine>(Guid.NewGuid().ToString());

                newProblem.WallLines.Add(mainWallLine);

                wallBracingProblemChanged(newProblem);
                wallBracingSolutionsChanged(null);

                _ProblemFullyQualifiedFilePath = String.Empty;
                SetShellTitleWithFileName(_ProblemFullyQualifiedFilePath);
                problemChanged = false;
                WallBracingProblemSaved(null, new EventArgs());
            }
        }

        [CommandHandler("OpenProblemFromFile")]
        public void OpenProblemFromFile(object sender, EventArgs e)
        {
            // The save prompt comes before the file dialog, so a job may already be saved even
            // when the open dialog is then cancelled.
            if (isItOkToChangeTheProblem())
            {
                // show dialog and get path from user
                OpenFileDialog openFileDialog = new OpenFileDialog();
                openFileDialog.Filter = Properties.Resources.FileOpenSaveFilter;
                if (openFileDialog.ShowDialog() == DialogResult.OK)
                {
                    _ProblemFullyQualifiedFilePath = openFileDialog.FileName;
                    PopulateFromFile(_ProblemFullyQualifiedFilePath);
                    SetShellTitleWithFileName(_ProblemFullyQualifiedFilePath);
                    problemChanged = false;
                    WallBracingProblemSaved(null, new EventArgs());
                }
            }
        }

        /// <summary>
        /// A job with a path saves straight away; with no path, the dialog runs, and cancelling
        /// returns before anything is written, so the flag stays set.
        /// </summary>
        [CommandHandler("SaveProblem")]
        public void SaveProblemToFile(object sender, EventArgs e)
        {
            // if we don't already have a source file associated with this problem, first ask for one
            if (_ProblemFullyQualifiedFilePath.Equals(String.Empty))
            {
                string path = PromptForProblemFullyQualifiedFilePath();
                if (path.Equals(string.Empty))
                {
                    return;
                }
                _ProblemFullyQualifiedFilePath = path;
            }

            SaveProblemFile(_ProblemFullyQualifiedFilePath);
            problemChanged = false;
            WallBracingProblemSaved(null, new EventArgs());
        }

        /// <summary>
        /// Always asks for a path; cancelling leaves the current path, the title and the dirty flag
        /// unchanged.
        /// </summary>
        [CommandHandler("SaveProblemAs")]
        public void SaveProblemToFileAs(object sender, EventArgs e)
        {
            string path = PromptForProblemFullyQualifiedFilePath();
            if (!path.Equals(String.Empty))
            {
                _ProblemFullyQualifiedFilePath = path;
                SaveProblemFile(_ProblemFullyQualifiedFilePath);
                problemChanged = false;
                WallBracingProblemSaved(null, new EventArgs());
            }
        }
        #endregion

        #region EventBot Handling Methods

        /// <summary>
        /// The null checks mean a publication with no subscribers is skipped rather than invoked.
        /// </summary>
        protected virtual void OnWallBracingProblemChanged(bribeLio.DesignCalculator.WallBracing.Interface.EventArgs.WallBracingProblemEventArgs eventArgs)
        {
            if (WallBracingProblemChanged != null)
            {
                WallBracingProblemChanged(this, eventArgs);
            }
        }

        protected virtual void OnWallBracingSolutionsChanged(bribeLio.DesignCalculator.WallBracing.Interface.EventArgs.SolutionsChangedEventArgs eventArgs)
        {
            if (WallBracingSolutionsChanged != null)
            {
                WallBracingSolutionsChanged(this, eventArgs);
            }
        }

        public void OnWallBracingActiveWallLineChanged(bribeLio.DesignCalculator.WallBracing.Interface.EventArgs.WallLineEventArgs eventArgs)
        {
            if (OnActiveWallLineChanged != null)
            {
                OnActiveWallLineChanged(this, eventArgs);
            }
        }

        protected virtual void OnWallBracingProblemSaved(System.EventArgs eventArgs)
        {
            if (WallBracingProblemSaved != null)
            {
                WallBracingProblemSaved(this, eventArgs);
            }
        }
        #endregion


        #region Event Handlers

        /// <summary>
        /// Runs on the UI thread because it updates the view and shows message boxes. The active
        /// bindable line is translated to a WallLine for the calculator, and the returned solutions
        /// are stored back on the bindable line before they are broadcast and the job is marked
        /// dirty. If the calculator throws, none of these three steps runs.
        /// </summary>
        [EventSubscription("SolutionRequest", ThreadOption.UserInterface)]
        public void OnSolutionRequest(object sender,
            bribeLio.DesignCalculator.WallBracing.Interface.EventArgs.SolutionRequestEventArgs eventArgs)
        {

            BindableWallLine wallLine = this.View.ActiveWallLineProblem;

            try
            {
                WallBracingSolutionCollection solutions =
                    _CalculatorService.GetMultipleSolutions(_Translator.Translate<WallLine>(wallLine));

                wallLine.Solutions = solutions;
                wallBracingSolutionsChanged(solutions);
                this.SetProblemChanged(this, new Interface.EventArgs.ProblemChangedEventArgs());
            }
            catch (IRCWallBracingCalculator.IRCProblemMessage err)
            {
                MessageBox.Show(
                    err.Message,
                    Properties.Resources.ApplicationNameString,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(
                    "Error in Analysis - " + ex.Message,
                    Properties.Resources.ApplicationNameString,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
        }

        [EventSubscription("topic//WallBracing//ShowPicture", ThreadOption.UserInterface)]
        public void ShowPicture(object sender, bribeLio.DesignCalculator.WallBracing.Interface.EventArgs.EnumValueEventArgs eventArgs)
        {
            // EnumValue is used as a resource name; ResourceManager.GetObject returns null when no
            // resource has that name.
            System.Drawing.Bitmap image = (System.Drawing.Bitmap)Properties.Resources.ResourceManager.GetObject(eventArgs.EnumValue);
            PictureViewer.PictureViewer picViewer = new PictureViewer.PictureViewer();
            picViewer.SetImage(image);
            // Show is non-modal, so each request opens another independent viewer window.
            picViewer.Show();
        }

        [EventSubscription("ProblemChanged", ThreadOption.UserInterface)]
        public void SetProblemChanged(object sender,
            bribeLio.DesignCalculator.WallBracing.Interface.EventArgs.ProblemChangedEventArgs eventArgs)
        {
            problemChanged = true;
        }

        /// <summary>
        /// Yes saves through the normal save path, and a cancelled save dialog keeps the form open as
        /// Cancel does; No or Ignore lets it close.
        /// </summary>
        [EventSubscription("FormClosing")]
        public void FormClosing(object sender, FormClosingEventArgs e)
        {
            DialogResult result = promptToSaveUnsavedProblem(MessageBoxButtons.YesNoCancel);

            if (result == DialogResult.Yes)
            {
                SaveProblemToFile(sender, e);
                e.Cancel = problemChanged;
            }
            else if (result == DialogResult.Cancel)
            {
                e.Cancel = true;
            }
        }
        #endregion

        #region Helper Methods
        /// <summary>
        /// Returns Ignore without showing a box when nothing changed, so callers go on without
        /// asking.
        /// </summary>
        protected DialogResult promptToSaveUnsavedProblem(MessageBoxButtons buttons)
        {
            if (problemChanged)
            {
                return MessageBox.Show(
                   "Save this job?",
                   Properties.Resources.ApplicationNameString,
                   buttons);
            }
            return DialogResult.Ignore;
        }

        /// <summary>
        /// Yes saves and then allows the change unless the save dialog was cancelled, Cancel blocks
        /// it, and No or Ignore allow it without saving.
        /// </summary>
        protected bool isItOkToChangeTheProblem()
        {
            DialogResult response = promptToSaveUnsavedProblem(MessageBoxButtons.YesNoCancel);

            if (response == DialogResult.Yes)
            {
                this.SaveProblemToFile(this, EventArgs.Empty);
                return !problemChanged;
            }
            else if (response == DialogResult.Cancel)
            {
                return false;
            }
            return true;
        }
        #endregion
    }
}

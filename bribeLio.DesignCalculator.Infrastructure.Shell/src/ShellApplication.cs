/*
 * Starts the desktop shell. Main loads the style library, then blocks the start if the licence has
 * expired. Otherwise it hooks a fatal-error handler and calls RunApplication. RunApplication
 * records any command-line file, shows the splash screen and calls Run, which builds the ShellForm
 * and calls AfterShellCreated. That method registers the shell, the report workspace, the
 * extension sites and the close command, closes the splash screen, and publishes the startup-file
 * items. The splash screen must be shown and the file set before Run, because AfterShellCreated
 * reads both.
 */
using System;
using System.Windows.Forms;
using Infragistics.Win.AppStyling;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.WinForms;
using bribeLio.DesignCalculator.Infrastructure.Interface.Constants;
using bribeLio.DesignCalculator.Infrastructure.Library;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using WallBracerBinaryFileHandler;

namespace bribeLio.DesignCalculator.Infrastructure.Shell
{
    class ShellApplication : SmartClientApplication<WorkItem, ShellForm>
    {
        /// <summary>
        /// Created by showSplashScreen and closed in AfterShellCreated; CloseSplashScreen throws if
        /// showSplashScreen was not called first.
        /// </summary>
        protected SplashScreen splash;
        protected string loadingFilePath = "";
        /// <summary>
        /// Set together with loadingFilePath by SetFileToOpen and cleared once the path is
        /// published.
        /// </summary>
        protected bool loadingFile = false;

        [STAThread]
        static void Main(string[] args)
        {
            try
            {
                // A missing or bad style file is ignored, so the application still starts with the
                // default appearance.
                StyleManager.Load("bribeLio.isl");
            }
            catch { }

            // Only the first argument is used; with none, an empty string means no file to open.
            if (args.GetLength(0) > 0)
                RunInReleaseMode(args[0]);
            else
                RunInReleaseMode(string.Empty);
        }

        protected override void AfterShellCreated()
        {
            base.AfterShellCreated();

            //	Register the shell
            RootWorkItem.Items.Add(Shell, "Shell");

            //	Add Workspaces
            AddWorkSpaces();
            AddUIExtensionSites();

            //	Add handler to close all modules when the Shell form closes
            RootWorkItem.Commands["CloseModules"].AddInvoker(Shell,
                "FormClosing");

            // Closing here keeps the splash screen visible while the shell is being built.
            CloseSplashScreen();

            //	Tell the primary SmartPart the file to open, if any 
            if (loadingFile)
            {
                this.loadingFile = false;
                // The LoadingStartupFile flag is always added, true or false, so a reader can
                // fetch it unconditionally; StartupFile exists only when the flag is true.
                RootWorkItem.Items.Add(true, "LoadingStartupFile");
                RootWorkItem.Items.Add(loadingFilePath, "StartupFile");
            }
            else
                RootWorkItem.Items.Add(false, "LoadingStartupFile");
        }

        protected void AddWorkSpaces(){
			AddReportWorkSpace();
        }

		protected void AddReportWorkSpace()
		{
			// The workspace is owned by the shell form.
			WindowWorkspace reportWorkSpace = new WindowWorkspace(Shell);
			RootWorkItem.Workspaces.Add(reportWorkSpace, "ReportViewer");
			AddReportWorkspaceInfo();
		}

		protected void AddReportWorkspaceInfo(){
			// Display settings for the report window, stored for whoever shows the report: no
			// minimise or maximise buttons, but a close box.
			WindowSmartPartInfo reportWorkSpaceInfo = new WindowSmartPartInfo();
			reportWorkSpaceInfo.Title = Properties.Resources.ApplicationNameString;
			reportWorkSpaceInfo.Icon = Properties.Resources.Bracing48px;
			reportWorkSpaceInfo.MaximizeBox = false;
			reportWorkSpaceInfo.MinimizeBox = false;
			reportWorkSpaceInfo.ControlBox = true;
			RootWorkItem.Items.Add(reportWorkSpaceInfo, "ReportViewerInfo");
		}

        protected void AddUIExtensionSites()
        {
            // Stored under the key spelled "ToolBarManger"; lookups must use this exact spelling.
            RootWorkItem.Items.Add(Shell.ToolbarManager, "ToolBarManger");
            RootWorkItem.UIExtensionSites.RegisterSite("MainMenu", Shell.MainMenu);
            RootWorkItem.UIExtensionSites.RegisterSite("MainToolbar", Shell.MainToolbar);
            RootWorkItem.UIExtensionSites.RegisterSite("MainStatus", Shell.MainStatusBar);
        }

        protected void showSplashScreen()
        {
            splash = new SplashScreen();
            splash.ShowInTaskbar = false;
            splash.Show();
            // Update paints the splash screen at once, because the message loop has not started
            // yet.
            splash.Update();
        }

        protected void CloseSplashScreen()
        {
            splash.Close();
        }

        protected void SetFileToOpen(string path)
        {
            loadingFile = true;
            loadingFilePath = path;
        }

        /// <summary>
        /// Runs without the expiry check or the unhandled-exception handler.
        /// </summary>
        static void RunInDebugMode(string fileToOpen)
        {
			RunApplication(fileToOpen);
        }

        static void RunInReleaseMode(string fileToOpen)
        {
            if (!ApplicationIsExpired())
            {
                // Registered before Run, so an exception on any thread reaches HandleException.
                AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(AppDomainUnhandledException);
                try
                {
					RunApplication(fileToOpen);
                }
                catch (Exception ex)
                {
                    HandleException(ex);
                }
            }
        }

		static void RunApplication(string fileToOpen)
		{
			//	Run Application
			Application.SetCompatibleTextRenderingDefault(false);

			ShellApplication app = new ShellApplication();

			// Relative paths resolve to the executable's folder from here on; the style file in
			// Main was loaded before this change.
			Environment.CurrentDirectory = Application.StartupPath;

			if (fileToOpen != string.Empty)
				app.SetFileToOpen(fileToOpen);

			app.showSplashScreen();

			app.Run();
		}

		static void AppDomainUnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            // Assume that unhandled exceptions should be treated as fatal errors.
            HandleException(e.ExceptionObject as Exception);
        }

        static void HandleException(Exception ex) 
        {
            // ExceptionObject may not be an Exception, in which case nothing is logged or shown.
            if (ex == null)
                return;
            // log the exception
            ExceptionPolicy.HandleException(ex, "Default Policy");
            MessageBox.Show("An unhandled exception occurred, and the application is terminating. For more information, see your Application event log.");
            // Kill the app.
            Application.Exit();
        } 

        /// <summary>
        /// Determines whether or not the software license has expired
        /// </summary>
        protected static bool ApplicationIsExpired()
        {
			string contactSupportMessage = Properties.Resources.SupportContactNumber;

			IWallBracerBinaryFile binary = new WBBinaryFileHandler();
			// TimeSpan.Days truncates: expiry in 10 days gives 10 (warning), today gives 0
			// (warning), yesterday gives -1 (blocked).
			TimeSpan daysLeft = binary.ReadExpDate().Subtract(DateTime.Today);
            
            if (daysLeft.Days < 0)
            {
                string outputMessage = Properties.Resources.ExpiredMessage;
                // The support resource is the format string, and the expired message is its first
                // argument.
                MessageBox.Show(String.Format(contactSupportMessage, outputMessage), "bribeLio® Wall Bracing Software", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                return true;
            }
            else if (daysLeft.Days < 30)
            {
                string expirationWarningMessage = Properties.Resources.ExpirationWarningMessage;
				// The day count is formatted into the warning first, and the result is then
				// inserted into the support format.
				expirationWarningMessage = string.Format(expirationWarningMessage, daysLeft.Days);
                MessageBox.Show(String.Format(contactSupportMessage, expirationWarningMessage), "bribeLio® Wall Bracing Software", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

            // Returns false with no message when 30 or more days remain.
            return false;
        }
    }
}

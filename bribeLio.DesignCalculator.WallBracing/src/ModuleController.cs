/*
 * Sets up the wall-bracing module and answers its menu commands. Run registers the entity
 * translators, the calculator and legacy file services and the problem life cycle, adds the File,
 * Report and Help menu entries, and shows the main view in the shell's tab workspace. Each menu
 * entry carries a command name, and the handler with the matching CommandHandler attribute runs
 * when that entry is chosen. The reports read either the shell window or the main view's problem,
 * and the help commands open the help file.
 */
using System;
using System.Windows.Forms;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.Commands;
using Microsoft.Practices.CompositeUI.WinForms;
using System.Drawing.Printing;
using Microsoft.VisualBasic.PowerPacks.Printing;

using bribeLio.DesignCalculator.Infrastructure.Interface;
using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Constants;
using bribeLio.DesignCalculator.WallBracing.Views.WallBracingView;
using bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineSummaryReport;

using bribeLio.DesignCalculator.WallBracing.Service;
using bribeLio.DesignCalculator.WallBracing.Interface.Services;
using bribeLio.DesignCalculator.WallBracing.EntityTranslators;
using bribeLio.DesignCalculator.WallBracing.LifeCycles;
using bribeLio.DesignCalculator.WallBracing.Properties;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Views.About;

namespace bribeLio.DesignCalculator.WallBracing
{
   /// <summary>
   /// Run must be called once after construction, because the command handlers rely on the main
   /// view it creates.
   /// </summary>
   public class ModuleController : WorkItemController
   {

      /// <summary>
      /// Main view, created once by AddViews; the summary report reads its problem.
      /// </summary>
      protected WallBracingView _WallBracingView;
      protected IMenuBarService _MenuBarService;
      /// <summary>
      /// Hidden form created on the first help request and reused as the owner of the help window.
      /// </summary>
      protected Form helpForm;

      protected IMenuBarService MenuBarService
      {
         get
         {
            if (_MenuBarService == null)
            {
               _MenuBarService = WorkItem.Services.Get<IMenuBarService>();
            }

            return _MenuBarService;
         }
      }

      #region Public Methods

      public override void Run()
      {
         // Services go in before views and life cycles, so they are already in the work item when
         // those objects are built and when commands later ask for translators.
         AddServices();
         ExtendMenu();
         ExtendToolStrip();
         AddViews();
         AddLifeCycles();
      }

      #endregion Public Methods

      #region Protected Methods

      protected void AddServices()
      {
         RegisterEntityTranslators();
         RegisterWallBracingCalculatorService();
         RegisterLegacyFileTransformationService();
      }

      protected void ExtendMenu()
      {
         AddFileMenu();
         AddReportMenu();
         AddHelpMenu();
      }

      protected void ExtendToolStrip()
      {

      }

      protected void AddViews()
      {
         if (_WallBracingView == null)
         {
            _WallBracingView = WorkItem.SmartParts.AddNew<WallBracingView>(SmartPartNames.MainView);
            WorkItem.Workspaces["MainTabWorkspace"].Show(_WallBracingView);
         }
      }

      protected void AddLifeCycles()
      {
         ILifeCycleManager lifeCycleManager = WorkItem.Services.Get<ILifeCycleManager>();
         // The life cycle is created inside the work item and then handed to the shared life-cycle
         // manager.
         lifeCycleManager.RegisterLifeCycle(WorkItem.Items.AddNew<WallBracingProblemLifeCycle>());
      }

      protected virtual void RegisterEntityTranslators()
      {
         // Each translator is built as an item of the work item and then registered, so Translate
         // calls such as the one in the summary report can find it.
         IEntityTranslatorService entityService = WorkItem.Services.Get<IEntityTranslatorService>();
         entityService.RegisterEntityTranslator(WorkItem.Items.AddNew<WallLineTranslator>());
         entityService.RegisterEntityTranslator(WorkItem.Items.AddNew<WallLineCollectionTranslator>());
         entityService.RegisterEntityTranslator(WorkItem.Items.AddNew<WallBracingProblemTranslator>());
         entityService.RegisterEntityTranslator(WorkItem.Items.AddNew<WallHeightTranslator>());
         entityService.RegisterEntityTranslator(WorkItem.Items.AddNew<CalculatorOpeningsTranslator>());
         entityService.RegisterEntityTranslator(WorkItem.Items.AddNew<WallOpeningCollectionTranslator>());
      }

      protected virtual void RegisterWallBracingCalculatorService()
      {
         // Registered under IWallBracingCalculatorService, so consumers asking for that interface
         // get this adapter; the method is virtual, so a derived controller can register another
         // implementation.
         WorkItem.Services.AddNew<IRCWallBracingCalculatorAdapter, IWallBracingCalculatorService>();
      }

      protected virtual void RegisterLegacyFileTransformationService()
      {
         WorkItem.Services.AddNew<LegacyFileTransformationService, ILegacyFileTransformationService>();
      }

      protected void AddFileMenu()
      {
         // Resulting File order is New, Open, a separator, Save, Save As, then the existing Exit;
         // New is placed before Exit and each later item after the previous one, so these calls
         // must stay in this order.
         MenuItemInfo newMenu = new MenuItemInfo("MainMenu.File.New", Resources.CreateNewString, "MainMenu.File", CommandNames.CreateNewProblem);
         newMenu.BeforeItem = "MainMenu.File.Exit";
         MenuBarService.AddMenuItem(newMenu, WorkItem);

         MenuItemInfo openMenu = new MenuItemInfo("MainMenu.File.Open", Resources.OpenProblemString, "MainMenu.File", CommandNames.OpenProblemFromFile);
         openMenu.AfterItem = "MainMenu.File.New";
         // Open and Save get the Ctrl+O and Ctrl+S shortcuts and an icon; New and Save As have
         // neither.
         openMenu.ShortcutKey = Shortcut.CtrlO;
         openMenu.MenuItemImage = Resources.OpenProblemImage;
         MenuBarService.AddMenuItem(openMenu, WorkItem);


         MenuItemInfo saveMenu = new MenuItemInfo("MainMenu.File.Save", Resources.SaveProblemString, "MainMenu.File", CommandNames.SaveProblemToFile);
         saveMenu.AfterItem = "MainMenu.File.Open";
         saveMenu.SeparatorBefore = true;        
         saveMenu.ShortcutKey = Shortcut.CtrlS;
         saveMenu.MenuItemImage = Resources.SaveProblemImage;
         MenuBarService.AddMenuItem(saveMenu, WorkItem);

         MenuItemInfo saveAsMenu = new MenuItemInfo("MainMenu.File.SaveAs", Resources.SaveProblemAsString, "MainMenu.File", CommandNames.SaveProblemToFileAs);
         saveAsMenu.AfterItem = "MainMenu.File.Save";
         MenuBarService.AddMenuItem(saveAsMenu, WorkItem);
      }

      protected void AddReportMenu()
      {
         // The Report parent menu must be added before its items, because they name it as their
         // parent.
         ParentMenuItemInfo reportMenu = new ParentMenuItemInfo("MainMenu.Report", Resources.ReportMenuString, "MainMenu");
         MenuBarService.AddParentMenuItem(reportMenu, WorkItem);

         MenuItemInfo wallLineReport = new MenuItemInfo("MainMenu.Report.WallLine", Resources.WallLineMenuString, "MainMenu.Report", CommandNames.ShowWallLineReport);
         MenuBarService.AddMenuItem(wallLineReport, WorkItem);

         MenuItemInfo wallLineSumReport = new MenuItemInfo("MainMenu.Report.WallLineSummary", Resources.WallLineSummaryMenuString, "MainMenu.Report", CommandNames.ShowWallLineSummaryReport);
         MenuBarService.AddMenuItem(wallLineSumReport, WorkItem);
      }

      protected void AddHelpMenu()
      {
         ParentMenuItemInfo helpMenu = new ParentMenuItemInfo("MainMenu.Help", Resources.HelpMenuString, "MainMenu");
         MenuBarService.AddParentMenuItem(helpMenu, WorkItem);

         MenuItemInfo showHelp = new MenuItemInfo("MainMenu.Help.Help", Resources.ShowHelpString, "MainMenu.Help", CommandNames.ShowHelp);
         MenuBarService.AddMenuItem(showHelp, WorkItem);

         MenuItemInfo showRegistration = new MenuItemInfo("MainMenu.Help.Resistration", Resources.ShowRegistrationString, "MainMenu.Help", CommandNames.ShowRegistrationHelp);
         MenuBarService.AddMenuItem(showRegistration, WorkItem);

         MenuItemInfo showAbout = new MenuItemInfo("MainMenu.Help.About", Resources.ShowAboutString, "MainMenu.Help", CommandNames.ShowAbout);
         MenuBarService.AddMenuItem(showAbout, WorkItem);
      }

      protected virtual Control getParentForm()
      {
         if (helpForm == null)
            helpForm = new Form();
         return helpForm;
      }

      protected virtual PrinterSettings getPrinterSettings()
      {
         // Fresh settings come back on every call, so the landscape change made by the wall-line
         // report does not carry over; margins are in hundredths of an inch, so 50 gives half an
         // inch at top and bottom.
         PrinterSettings printSettings = new PrinterSettings();
         printSettings.DefaultPageSettings.Margins.Bottom = 50;
         printSettings.DefaultPageSettings.Margins.Top = 50;
         return printSettings;

      } // getPrinterSettings()

      #endregion Protected Methods

      #region Command Handlers
      [CommandHandler(CommandNames.ShowAbout)]
      public void ShowAbout(object sender, EventArgs e)
      {
         AboutForm aboutForm = new AboutForm();
         aboutForm.Show();
      }

      [CommandHandler(CommandNames.ShowWallLineReport)]
      public void ShowWallLineReport(object sender, EventArgs e)
      {

         try
         {
            // Lets pending window messages run so the shell is repainted before PrintForm captures
            // it.
            Application.DoEvents();

            // The shell form is taken from the root work item under the key Shell, and the whole
            // shell window, not just this module's view, is what gets printed.
            Form shell = (Form)WorkItem.RootWorkItem.Items.Get("Shell");

            PrintForm printDocument = new PrintForm(shell);
            PrinterSettings printSettings = getPrinterSettings();
            printSettings.DefaultPageSettings.Landscape = true;
            printDocument.PrinterSettings = printSettings;

            // PrintToPreview shows a preview window instead of sending the page to a printer.
            printDocument.PrintAction = PrintAction.PrintToPreview;
            printDocument.Print(shell, PrintForm.PrintOption.FullWindow);
            printDocument.Dispose();
         }
         catch (InvalidPrinterException)
         {
            MessageBox.Show("Unable to display report. Please install printer and try again.");

         }

      }

      [CommandHandler(CommandNames.ShowWallLineSummaryReport)]
      public void ShowWallLineSummaryReport(object sender, EventArgs e)
      {
         // A new summary report smart part is made on each call and filled with the main view's
         // problem, translated to a WallBracingProblem by the registered translators.
         IWallLineSummaryReport summaryReport = WorkItem.SmartParts.AddNew<WallLineSummaryReport>();
         summaryReport.WallBracingProblem = WorkItem.Services.Get<IEntityTranslatorService>().Translate<WallBracingProblem>(_WallBracingView.WallBracingProblem);

         WindowSmartPartInfo reportInfo = (WindowSmartPartInfo)WorkItem.RootWorkItem.Items.Get("ReportViewerInfo");
         reportInfo.Location = WorkItem.RootWorkItem.Items.Get<Form>("Shell").Location;

         WorkItem.Workspaces["ReportViewer"].Show(summaryReport, reportInfo);
         // Removed from the work item's smart parts once Show returns, so reports do not pile up
         // there.
         WorkItem.SmartParts.Remove(summaryReport);
      }

      [CommandHandler(CommandNames.ShowHelp)] 
      public void ShowHelp(object sender, EventArgs e)
      {
         // The help file path is the application's start-up folder joined with the help file name
         // from resources; this call passes no topic.
         Help.ShowHelp(getParentForm(), Application.StartupPath + "\\" + Resources.HelpFileName, HelpNavigator.Topic);
      }

      [CommandHandler(CommandNames.ShowRegistrationHelp)]
      public void ShowRegistrationHelp(object sender, EventArgs e)
      {
         // Opens the same help file at the registration topic named by its resource id.
         Help.ShowHelp(getParentForm(), Application.StartupPath + "\\" + Resources.HelpFileName, HelpNavigator.TopicId, Resources.RegistrationTopicID);
      }
      #endregion Command Handlers
   }
}

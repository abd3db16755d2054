/*
 * The shell window: a main menu that already holds File with Exit, a toolbar and a status bar (the
 * toolbar manager holds menu and toolbar), and the tab workspace where modules show their views.
 * Its closing goes to the modules as the "FormClosing" topic, with the form's own arguments, so a
 * module can cancel it.
 */
using System;
using System.Windows.Forms;
using Microsoft.Practices.CompositeUI.Commands;
using Microsoft.Practices.CompositeUI.EventBroker;
using Microsoft.Practices.CompositeUI.WinForms;

namespace bribeLio.DesignCalculator.Infrastructure.Shell
{
    public class ShellForm : Form
    {
        public ShellForm()
        {
            InitializeComponent();
            this.Text = Properties.Resources.ApplicationNameString;
            this.Icon = Properties.Resources.walls;
        }

        public Panel ToolbarManager
        {
            get { return _ToolbarManager; }
        }

        public MenuStrip MainMenu
        {
            get { return _MainMenu; }
        }

        public ToolStrip MainToolbar
        {
            get { return _MainToolbar; }
        }

        public StatusStrip MainStatusBar
        {
            get { return _MainStatusBar; }
        }

        /// <summary>
        /// Published to every work item, so the module in its own work item hears it.
        /// </summary>
        [EventPublication("FormClosing", PublicationScope.Global)]
        public event EventHandler<FormClosingEventArgs> ModulesClosing;

        /// <summary>
        /// The form's FormClosing event invokes this command; its arguments are the form's own.
        /// </summary>
        [CommandHandler("CloseModules")]
        public void OnCloseModules(object sender, EventArgs e)
        {
            ModulesClosing(this, (FormClosingEventArgs)e);
        }

        protected void ExitMenuItem_Click(object sender, EventArgs e)
        {
            Close();
        }

        #region DesignerCode

        private Panel _ToolbarManager;
        private MenuStrip _MainMenu;
        private ToolStripMenuItem _FileMenuItem;
        private ToolStripMenuItem _ExitMenuItem;
        private ToolStrip _MainToolbar;
        private StatusStrip _MainStatusBar;
        private TabWorkspace _MainTabWorkspace;

        private void InitializeComponent()
        {
            this._ToolbarManager = new System.Windows.Forms.Panel();
            this._MainMenu = new System.Windows.Forms.MenuStrip();
            this._FileMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._ExitMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._MainToolbar = new System.Windows.Forms.ToolStrip();
            this._MainStatusBar = new System.Windows.Forms.StatusStrip();
            this._MainTabWorkspace = new Microsoft.Practices.CompositeUI.WinForms.TabWorkspace();
            this.SuspendLayout();
            // 
            // _ExitMenuItem
            // 
            this._ExitMenuItem.Name = "MainMenu.File.Exit";
            this._ExitMenuItem.Text = "E&xit";
            this._ExitMenuItem.Click += new System.EventHandler(this.ExitMenuItem_Click);
            // 
            // _FileMenuItem
            // 
            this._FileMenuItem.DropDownItems.Add(this._ExitMenuItem);
            this._FileMenuItem.Name = "MainMenu.File";
            this._FileMenuItem.Text = "&File";
            // 
            // _MainMenu
            // 
            this._MainMenu.Items.Add(this._FileMenuItem);
            this._MainMenu.Name = "_MainMenu";
            // 
            // _MainToolbar
            // 
            this._MainToolbar.Name = "_MainToolbar";
            // 
            // _ToolbarManager
            // 
            this._ToolbarManager.AutoSize = true;
            this._ToolbarManager.Controls.Add(this._MainToolbar);
            this._ToolbarManager.Controls.Add(this._MainMenu);
            this._ToolbarManager.Dock = System.Windows.Forms.DockStyle.Top;
            this._ToolbarManager.Name = "_ToolbarManager";
            // 
            // _MainStatusBar
            // 
            this._MainStatusBar.Name = "_MainStatusBar";
            // 
            // _MainTabWorkspace
            // 
            this._MainTabWorkspace.Dock = System.Windows.Forms.DockStyle.Fill;
            this._MainTabWorkspace.Name = "MainTabWorkspace";
            // 
            // ShellForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(830, 720);
            this.Controls.Add(this._MainTabWorkspace);
            this.Controls.Add(this._MainStatusBar);
            this.Controls.Add(this._ToolbarManager);
            this.MainMenuStrip = this._MainMenu;
            this.Name = "ShellForm";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}

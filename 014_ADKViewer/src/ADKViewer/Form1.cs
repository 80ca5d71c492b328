/*
 * A Windows Forms viewer that opens drawing documents through an ADK `Session`, lists each
 * document's windows and saved views in a tree, shows one saved view at a time in the viewer
 * control, and prints it. Every way of opening a file (the dialog, drag and drop, the recent-files
 * menu, the command line) goes through `DocOpen`. `DocOpen` builds document, window and view
 * nodes, and selecting any node walks down to a `VueNode`, which calls `Draw`. Several fields are
 * shared across handlers. `curVue` is the view on screen, `printStage` follows the `PrintDocument`
 * events so `DoFilePrint` can tell whether printing finished, and `ErrorMessages` drives the
 * status bar icon. `DoingExit`, set while the form closes, makes nearly every handler return at
 * once.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;

using Dravarel.Adk;
using Dravarel.Adk.UI;
using Dravarel.Adk.UI.Controls;
using Path = System.IO.Path;

namespace ADKViewer {

public class Form1 : System.Windows.Forms.Form {
    private System.Windows.Forms.OpenFileDialog openFileDialog1;
    private System.Windows.Forms.PrintDialog printDialog1;
    private System.Windows.Forms.TreeView docView1;
    private System.Windows.Forms.MainMenu mainMenu1;
    private System.Windows.Forms.MenuItem FileMenu;
    private System.Windows.Forms.MenuItem FileOpen;
    private System.Windows.Forms.MenuItem FileClose;
    private System.Windows.Forms.MenuItem FileExit;
    private System.Drawing.Printing.PrintDocument printDocument1;
    private System.Windows.Forms.MenuItem HelpMenu;
    private System.Windows.Forms.MenuItem HelpHelp;
    private System.Windows.Forms.MenuItem HelpAbout;
    private AboutBox MyAboutBox;
    private System.Windows.Forms.Panel panel2;
    private System.Windows.Forms.MenuItem ViewMenu;
    private ZoomExtentMenuItem Shreddie;
    private ZoomRectangleMenuItem Lollipop;
    private ExpandViewMenuItem ExpandView;
    private NextViewMenuItem NextView;
    private PreviousViewMenuItem PrevView;
    private System.Windows.Forms.Panel panel1;
    private System.Windows.Forms.StatusBar statusBar1;
    private System.Windows.Forms.StatusBarPanel statusBarErrorIcon;
    private System.Windows.Forms.StatusBarPanel statusBarText;
    /// <summary>
    /// Created on the first `DoShowErrors` call and reused afterwards, so it always shows the same
    /// `ErrorMessages` list.
    /// </summary>
    private ShowMessages ErrorMessagesDialog;
    /// <summary>
    /// Captured after `InitializeComponent` has applied the resource title; `SetTitle` always
    /// starts again from this text, so names never pile up in the caption.
    /// </summary>
    private string baseFormText = "";
    private string[] commandArgs;
    /// <summary>
    /// Empty until help has been shown once; `showHelpPath` then stores the file it used, so later
    /// requests skip the search in `DoHelp`.
    /// </summary>
    private string HelpFilePath = "";
    /// <summary>
    /// Both icons are taken from the designer's status bar panels in the constructor and then
    /// swapped into the error panel by `UpdateErrors`.
    /// </summary>
    private System.Drawing.Icon ErrorIcon;
    private System.Drawing.Icon InfoIcon;
    /// <summary>
    /// Holds every non-status message passed to `NoteMessage`, including ADK session warnings and
    /// information.
    /// </summary>
    private MessageList ErrorMessages = new MessageList();
    private ViewerSettings Prefs = new ViewerSettings();
    private RecentFilesList MRUFiles;
    internal IntlStrings MyIntlStrings = new IntlStrings();
      private System.Windows.Forms.ImageList DocIcons;
      private System.Windows.Forms.ImageList ToolIcons;
      private System.Windows.Forms.ToolBar toolBar1;
      private System.Windows.Forms.ToolBarButton toolBarOpen;
      private System.Windows.Forms.ToolBarButton toolBarClose;
      private System.Windows.Forms.MenuItem FilePrintColour;
      private System.Windows.Forms.MenuItem FilePrintBlack;
      private System.Windows.Forms.ToolBarButton toolBarSep1;
      private System.Windows.Forms.ToolBarButton toolBarPrint;
      private AColorMode PrintColorMode;
      private System.Windows.Forms.MenuItem menuFile1;
      private System.Windows.Forms.MenuItem menuSep1;
      private System.Windows.Forms.MenuItem menuSep2;
      private System.Windows.Forms.MenuItem menuSep3;
      private System.Windows.Forms.MenuItem menuFile2;
      private System.Windows.Forms.MenuItem menuFile3;
      private System.Windows.Forms.MenuItem menuFile4;
      private System.Windows.Forms.MenuItem menuFile5;
      private System.Windows.Forms.MenuItem menuFile6;
      private System.Windows.Forms.MenuItem menuFile7;
      private System.Windows.Forms.MenuItem menuFile8;
      private System.Windows.Forms.MenuItem menuFile9;
    private System.Windows.Forms.Panel panel3;
    private System.Windows.Forms.Splitter splitter1;
    /// <summary>
    /// The view node whose saved view is in `viewer1`, or null when nothing is shown; `Draw`
    /// compares against it to skip redundant redraws.
    /// </summary>
    private VueNode curVue;
    /// <summary>
    /// Set by `OnClosing` and `OnClosed`; once true, opening, drawing, printing and help all return
    /// without acting, and print events are cancelled.
    /// </summary>
    internal bool DoingExit = false;
    private ViewerWithControls viewer1;
    private Session sessionServices;
      /// <summary>
      /// Moves `WantPrint` -&gt; `BeginPrint` -&gt; `DoPrint` -&gt; `EndPrint` as the print events
      /// fire; `DoFilePrint` warns about an incomplete print unless it ends at `EndPrint`.
      /// </summary>
      private PrintStage printStage;
    private System.Windows.Forms.ImageList DecorIcons;
    /// <summary>
    /// Tolerance of 1 mm in hundredths of an inch (1 / 25.4 * 100 ≈ 3.94), used when matching
    /// drawing paper to printer paper sizes.
    /// </summary>
    private double PrintPaperTol = ToPaper100ths(1);
    private System.ComponentModel.IContainer components;

    public Form1(string[] args)
    {
      this.commandArgs = args;
      // Set before any tree node exists, because `DocNode.Close` reports through this static
      // reference.
      DocOrWndNode.mainForm = this;
      // Preferences are read before controls are built, because the values copied below and
      // `SetupApplicationHandling` depend on them.
      Prefs.Read();
      InitializeComponent();
      // allow the decoration buttons to use icons too
      this.viewer1.DecorationButtons.ImageList = this.DecorIcons;
      // Must follow `InitializeComponent`, which sets `Text` from resources.
      this.baseFormText = this.Text;
      // The error panel keeps its designer icon as the error icon, and the text panel's icon
      // becomes the info icon and is then removed from that panel.
      this.ErrorIcon = this.statusBarErrorIcon.Icon;
      this.InfoIcon = this.statusBarText.Icon;
      this.statusBarText.Icon = null;
      // No node is selected yet, so Close and the print commands start disabled.
      SetControlEnables();
      // Must run after `InitializeComponent`, since `sessionServices` is only created there.
      SetupApplicationHandling();
      // The nine `menuFile` items are the recent-file slots; `menuSep3` is passed along with them,
      // and the list is seeded from the saved preferences.
      this.MRUFiles = new RecentFilesList(this, this.Prefs.MRUFiles,
        this.Prefs.RecentFiles,
        new System.Windows.Forms.MenuItem[] { this.menuFile1, this.menuFile2, this.menuFile3, this.menuFile4, this.menuFile5,
      this.menuFile6, this.menuFile7, this.menuFile8, this.menuFile9 },
        this.menuSep3);
      // Screen rendering options come from the viewer preferences; printing uses the separate
      // printer preferences in `printDocument1_PrintPage`.
      this.viewer1.Settings.TextAsFormulas = this.Prefs.TextAsFormulas;
      this.viewer1.Settings.Greeking = this.Prefs.Viewer.Greeking;
      this.viewer1.Settings.RasterStretchOptimise = this.Prefs.Viewer.RasterStretchOptimise;
      this.viewer1.Settings.RasterParallelogramOptimise = this.Prefs.Viewer.RasterParallelogramOptimise;
      this.viewer1.Settings.RasterStretchDIBits = this.Prefs.Viewer.RasterStretchDIBits;
      this.viewer1.Settings.RasterGdiPlusOptimise = this.Prefs.Viewer.RasterGdiPlusOptimise;
      this.viewer1.Settings.AntiAliasText = this.Prefs.Viewer.AntiAliasText;

      // `StandardPrintController` prints without the progress dialog that `PrintDocument` shows by
      // default.
      this.printDocument1.PrintController = new StandardPrintController();

      // The designer leaves `ViewHistory` null; the navigation items are connected to the viewer's
      // history and command processor only once `viewer1` exists.
      this.Lollipop.CommandProcessor = this.viewer1.CommandProcessor;
      this.PrevView.ViewHistory = this.viewer1.ViewHistory;
      this.NextView.ViewHistory = this.viewer1.ViewHistory;
    }

    protected override void Dispose( bool disposing ) {
      if( disposing ) {
        if (components != null) {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }
    #region Windows Form Designer generated code
    /// <summary>
    /// Designer-built layout. All nine recent-file items share `menuFile1_Click`, and the form and
    /// the tree share the same drag handlers. Session `Warning` events go to `AppMessage_Error` and
    /// `Information` events to `AppMessage_Warning`. The tree is sorted and uses `DocIcons`, whose
    /// indices match `TreeViewImages`.
    /// </summary>
    private void InitializeComponent() {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
      this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
      this.printDialog1 = new System.Windows.Forms.PrintDialog();
      this.printDocument1 = new System.Drawing.Printing.PrintDocument();
      this.DocIcons = new System.Windows.Forms.ImageList(this.components);
      this.ToolIcons = new System.Windows.Forms.ImageList(this.components);
      this.mainMenu1 = new System.Windows.Forms.MainMenu(this.components);
      this.FileMenu = new System.Windows.Forms.MenuItem();
      this.FileOpen = new System.Windows.Forms.MenuItem();
      this.FileClose = new System.Windows.Forms.MenuItem();
      this.menuSep1 = new System.Windows.Forms.MenuItem();
      this.FilePrintBlack = new System.Windows.Forms.MenuItem();
      this.FilePrintColour = new System.Windows.Forms.MenuItem();
      this.menuSep2 = new System.Windows.Forms.MenuItem();
      this.menuFile1 = new System.Windows.Forms.MenuItem();
      this.menuFile2 = new System.Windows.Forms.MenuItem();
      this.menuFile3 = new System.Windows.Forms.MenuItem();
      this.menuFile4 = new System.Windows.Forms.MenuItem();
      this.menuFile5 = new System.Windows.Forms.MenuItem();
      this.menuFile6 = new System.Windows.Forms.MenuItem();
      this.menuFile7 = new System.Windows.Forms.MenuItem();
      this.menuFile8 = new System.Windows.Forms.MenuItem();
      this.menuFile9 = new System.Windows.Forms.MenuItem();
      this.menuSep3 = new System.Windows.Forms.MenuItem();
      this.FileExit = new System.Windows.Forms.MenuItem();
      this.ViewMenu = new System.Windows.Forms.MenuItem();
      this.Shreddie = new Dravarel.Adk.UI.Controls.ZoomExtentMenuItem();
      this.viewer1 = new Dravarel.Adk.UI.Controls.ViewerWithControls();
      this.Lollipop = new Dravarel.Adk.UI.Controls.ZoomRectangleMenuItem();
      this.ExpandView = new Dravarel.Adk.UI.Controls.ExpandViewMenuItem();
      this.PrevView = new Dravarel.Adk.UI.Controls.PreviousViewMenuItem();
      this.NextView = new Dravarel.Adk.UI.Controls.NextViewMenuItem();
      this.HelpMenu = new System.Windows.Forms.MenuItem();
      this.HelpHelp = new System.Windows.Forms.MenuItem();
      this.HelpAbout = new System.Windows.Forms.MenuItem();
      this.panel2 = new System.Windows.Forms.Panel();
      this.panel1 = new System.Windows.Forms.Panel();
      this.docView1 = new System.Windows.Forms.TreeView();
      this.toolBar1 = new System.Windows.Forms.ToolBar();
      this.toolBarOpen = new System.Windows.Forms.ToolBarButton();
      this.toolBarClose = new System.Windows.Forms.ToolBarButton();
      this.toolBarSep1 = new System.Windows.Forms.ToolBarButton();
      this.toolBarPrint = new System.Windows.Forms.ToolBarButton();
      this.statusBar1 = new System.Windows.Forms.StatusBar();
      this.statusBarErrorIcon = new System.Windows.Forms.StatusBarPanel();
      this.statusBarText = new System.Windows.Forms.StatusBarPanel();
      this.panel3 = new System.Windows.Forms.Panel();
      this.splitter1 = new System.Windows.Forms.Splitter();
      this.sessionServices = new Dravarel.Adk.UI.Session();
      this.DecorIcons = new System.Windows.Forms.ImageList(this.components);
      this.panel2.SuspendLayout();
      this.panel1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.statusBarErrorIcon)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.statusBarText)).BeginInit();
      this.panel3.SuspendLayout();
      this.SuspendLayout();
      //
      // openFileDialog1
      //
      this.openFileDialog1.DefaultExt = "MAN";
      resources.ApplyResources(this.openFileDialog1, "openFileDialog1");
      this.openFileDialog1.Multiselect = true;
      this.openFileDialog1.ReadOnlyChecked = true;
      //
      // printDialog1
      //
      this.printDialog1.Document = this.printDocument1;
      this.printDialog1.ShowHelp = true;
      this.printDialog1.UseEXDialog = true;
      this.printDialog1.HelpRequest += new System.EventHandler(this.printDialog1_HelpRequest);
      //
      // printDocument1
      //
      this.printDocument1.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(this.printDocument1_PrintPage);
      this.printDocument1.QueryPageSettings += new System.Drawing.Printing.QueryPageSettingsEventHandler(this.printDocument1_QueryPageSettings);
      this.printDocument1.EndPrint += new System.Drawing.Printing.PrintEventHandler(this.printDocument1_EndPrint);
      this.printDocument1.BeginPrint += new System.Drawing.Printing.PrintEventHandler(this.printDocument1_BeginPrint);
      //
      // DocIcons
      //
      this.DocIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("DocIcons.ImageStream")));
      this.DocIcons.TransparentColor = System.Drawing.Color.Magenta;
      this.DocIcons.Images.SetKeyName(0, "Blank.ico");
      this.DocIcons.Images.SetKeyName(1, "Single.ico");
      this.DocIcons.Images.SetKeyName(2, "Sel-Single.ico");
      this.DocIcons.Images.SetKeyName(3, "WindowEmpty.bmp");
      this.DocIcons.Images.SetKeyName(4, "WindowEmptySel.bmp");
      this.DocIcons.Images.SetKeyName(5, "Window2DColour.bmp");
      this.DocIcons.Images.SetKeyName(6, "Window2DColourSel.bmp");
      this.DocIcons.Images.SetKeyName(7, "Window2DMono.bmp");
      this.DocIcons.Images.SetKeyName(8, "Window2DMonoSel.bmp");
      this.DocIcons.Images.SetKeyName(9, "Window3DColour.bmp");
      this.DocIcons.Images.SetKeyName(10, "Window3DColourSel.bmp");
      this.DocIcons.Images.SetKeyName(11, "Window3DMono.bmp");
      this.DocIcons.Images.SetKeyName(12, "Window3DMonoSel.bmp");
      this.DocIcons.Images.SetKeyName(13, "WindowPLColour.bmp");
      this.DocIcons.Images.SetKeyName(14, "WindowPLColourSel.bmp");
      this.DocIcons.Images.SetKeyName(15, "WindowPLMono.bmp");
      this.DocIcons.Images.SetKeyName(16, "WindowPLMonoSel.bmp");
      this.DocIcons.Images.SetKeyName(17, "ViewEmpty.bmp");
      this.DocIcons.Images.SetKeyName(18, "ViewEmptySel.bmp");
      this.DocIcons.Images.SetKeyName(19, "View2DColour.bmp");
      this.DocIcons.Images.SetKeyName(20, "View2DColourSel.bmp");
      this.DocIcons.Images.SetKeyName(21, "View2DMono.bmp");
      this.DocIcons.Images.SetKeyName(22, "View2DMonoSel.bmp");
      this.DocIcons.Images.SetKeyName(23, "View3DColour.bmp");
      this.DocIcons.Images.SetKeyName(24, "View3DColourSel.bmp");
      this.DocIcons.Images.SetKeyName(25, "View3DMono.bmp");
      this.DocIcons.Images.SetKeyName(26, "View3DMonoSel.bmp");
      this.DocIcons.Images.SetKeyName(27, "ViewPLColour.bmp");
      this.DocIcons.Images.SetKeyName(28, "ViewPLColourSel.bmp");
      this.DocIcons.Images.SetKeyName(29, "ViewPLMono.bmp");
      this.DocIcons.Images.SetKeyName(30, "ViewPLMonoSel.bmp");
      //
      // ToolIcons
      //
      this.ToolIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ToolIcons.ImageStream")));
      this.ToolIcons.TransparentColor = System.Drawing.Color.Magenta;
      this.ToolIcons.Images.SetKeyName(0, "FileOpen.bmp");
      this.ToolIcons.Images.SetKeyName(1, "FileClose.bmp");
      this.ToolIcons.Images.SetKeyName(2, "PrintBlack.bmp");
      this.ToolIcons.Images.SetKeyName(3, "PrintColour.bmp");
      //
      // mainMenu1
      //
      this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
      this.FileMenu,
      this.ViewMenu,
      this.HelpMenu});
      //
      // FileMenu
      //
      this.FileMenu.Index = 0;
      this.FileMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
      this.FileOpen,
      this.FileClose,
      this.menuSep1,
      this.FilePrintBlack,
      this.FilePrintColour,
      this.menuSep2,
      this.menuFile1,
      this.menuFile2,
      this.menuFile3,
      this.menuFile4,
      this.menuFile5,
      this.menuFile6,
      this.menuFile7,
      this.menuFile8,
      this.menuFile9,
      this.menuSep3,
      this.FileExit});
      resources.ApplyResources(this.FileMenu, "FileMenu");
      //
      // FileOpen
      //
      this.FileOpen.Index = 0;
      resources.ApplyResources(this.FileOpen, "FileOpen");
      this.FileOpen.Click += new System.EventHandler(this.FileOpen_Click);
      //
      // FileClose
      //
      this.FileClose.Index = 1;
      resources.ApplyResources(this.FileClose, "FileClose");
      this.FileClose.Click += new System.EventHandler(this.FileClose_Click);
      //
      // menuSep1
      //
      this.menuSep1.Index = 2;
      resources.ApplyResources(this.menuSep1, "menuSep1");
      //
      // FilePrintBlack
      //
      this.FilePrintBlack.Index = 3;
      resources.ApplyResources(this.FilePrintBlack, "FilePrintBlack");
      this.FilePrintBlack.Click += new System.EventHandler(this.FilePrintBlack_Click);
      //
      // FilePrintColour
      //
      this.FilePrintColour.Index = 4;
      resources.ApplyResources(this.FilePrintColour, "FilePrintColour");
      this.FilePrintColour.Click += new System.EventHandler(this.FilePrintColour_Click);
      //
      // menuSep2
      //
      this.menuSep2.Index = 5;
      resources.ApplyResources(this.menuSep2, "menuSep2");
      //
      // menuFile1
      //
      this.menuFile1.Index = 6;
      resources.ApplyResources(this.menuFile1, "menuFile1");
      this.menuFile1.Click += new System.EventHandler(this.menuFile1_Click);
      //
      // menuFile2
      //
      this.menuFile2.Index = 7;
      resources.ApplyResources(this.menuFile2, "menuFile2");
      this.menuFile2.Click += new System.EventHandler(this.menuFile1_Click);
      //
      // menuFile3
      //
      this.menuFile3.Index = 8;
      resources.ApplyResources(this.menuFile3, "menuFile3");
      this.menuFile3.Click += new System.EventHandler(this.menuFile1_Click);
      //
      // menuFile4
      //
      this.menuFile4.Index = 9;
      resources.ApplyResources(this.menuFile4, "menuFile4");
      this.menuFile4.Click += new System.EventHandler(this.menuFile1_Click);
      //
      // menuFile5
      //
      this.menuFile5.Index = 10;
      resources.ApplyResources(this.menuFile5, "menuFile5");
      this.menuFile5.Click += new System.EventHandler(this.menuFile1_Click);
      //
      // menuFile6
      //
      this.menuFile6.Index = 11;
      resources.ApplyResources(this.menuFile6, "menuFile6");
      this.menuFile6.Click += new System.EventHandler(this.menuFile1_Click);
      //
      // menuFile7
      //
      this.menuFile7.Index = 12;
      resources.ApplyResources(this.menuFile7, "menuFile7");
      this.menuFile7.Click += new System.EventHandler(this.menuFile1_Click);
      //
      // menuFile8
      //
      this.menuFile8.Index = 13;
      resources.ApplyResources(this.menuFile8, "menuFile8");
      this.menuFile8.Click += new System.EventHandler(this.menuFile1_Click);
      //
      // menuFile9
      //
      this.menuFile9.Index = 14;
      resources.ApplyResources(this.menuFile9, "menuFile9");
      this.menuFile9.Click += new System.EventHandler(this.menuFile1_Click);
      //
      // menuSep3
      //
      this.menuSep3.Index = 15;
      resources.ApplyResources(this.menuSep3, "menuSep3");
      //
      // FileExit
      //
      this.FileExit.Index = 16;
      resources.ApplyResources(this.FileExit, "FileExit");
      this.FileExit.Click += new System.EventHandler(this.FileExit_Click);
      //
      // ViewMenu
      //
      this.ViewMenu.Index = 1;
      this.ViewMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
      this.Shreddie,
      this.Lollipop,
      this.ExpandView,
      this.PrevView,
      this.NextView});
      resources.ApplyResources(this.ViewMenu, "ViewMenu");
      //
      // Shreddie
      //
      resources.ApplyResources(this.Shreddie, "Shreddie");
      this.Shreddie.Index = 0;
      this.Shreddie.Viewer = this.viewer1;
      //
      // viewer1
      //
      resources.ApplyResources(this.viewer1, "viewer1");
      this.viewer1.Name = "viewer1";
      //
      // Lollipop
      //
      resources.ApplyResources(this.Lollipop, "Lollipop");
      this.Lollipop.Index = 1;
      this.Lollipop.Viewer = this.viewer1;
      //
      // ExpandView
      //
      resources.ApplyResources(this.ExpandView, "ExpandView");
      this.ExpandView.Index = 2;
      this.ExpandView.Viewer = this.viewer1;
      //
      // PrevView
      //
      resources.ApplyResources(this.PrevView, "PrevView");
      this.PrevView.Index = 3;
      this.PrevView.ViewHistory = null;
      //
      // NextView
      //
      resources.ApplyResources(this.NextView, "NextView");
      this.NextView.Index = 4;
      this.NextView.ViewHistory = null;
      //
      // HelpMenu
      //
      this.HelpMenu.Index = 2;
      this.HelpMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
      this.HelpHelp,
      this.HelpAbout});
      resources.ApplyResources(this.HelpMenu, "HelpMenu");
      //
      // HelpHelp
      //
      this.HelpHelp.Index = 0;
      resources.ApplyResources(this.HelpHelp, "HelpHelp");
      this.HelpHelp.Click += new System.EventHandler(this.HelpHelp_Click);
      //
      // HelpAbout
      //
      this.HelpAbout.Index = 1;
      resources.ApplyResources(this.HelpAbout, "HelpAbout");
      this.HelpAbout.Click += new System.EventHandler(this.HelpAbout_Click);
      //
      // panel2
      //
      this.panel2.Controls.Add(this.viewer1);
      resources.ApplyResources(this.panel2, "panel2");
      this.panel2.Name = "panel2";
      //
      // panel1
      //
      this.panel1.AllowDrop = true;
      this.panel1.Controls.Add(this.docView1);
      this.panel1.Controls.Add(this.toolBar1);
      resources.ApplyResources(this.panel1, "panel1");
      this.panel1.Name = "panel1";
      //
      // docView1
      //
      this.docView1.AllowDrop = true;
      resources.ApplyResources(this.docView1, "docView1");
      this.docView1.HideSelection = false;
      this.docView1.ImageList = this.DocIcons;
      this.docView1.ItemHeight = 16;
      this.docView1.Name = "docView1";
      this.docView1.PathSeparator = "|";
      this.docView1.Sorted = true;
      this.docView1.DragDrop += new System.Windows.Forms.DragEventHandler(this.docView1_DragDrop);
      this.docView1.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.docView1_AfterSelect);
      this.docView1.DragEnter += new System.Windows.Forms.DragEventHandler(this.docView1_DragEnter);
      //
      // toolBar1
      //
      resources.ApplyResources(this.toolBar1, "toolBar1");
      this.toolBar1.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
      this.toolBarOpen,
      this.toolBarClose,
      this.toolBarSep1,
      this.toolBarPrint});
      this.toolBar1.ImageList = this.ToolIcons;
      this.toolBar1.Name = "toolBar1";
      this.toolBar1.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.toolBar1_ButtonClick);
      //
      // toolBarOpen
      //
      resources.ApplyResources(this.toolBarOpen, "toolBarOpen");
      this.toolBarOpen.Name = "toolBarOpen";
      //
      // toolBarClose
      //
      resources.ApplyResources(this.toolBarClose, "toolBarClose");
      this.toolBarClose.Name = "toolBarClose";
      //
      // toolBarSep1
      //
      this.toolBarSep1.Name = "toolBarSep1";
      this.toolBarSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
      //
      // toolBarPrint
      //
      resources.ApplyResources(this.toolBarPrint, "toolBarPrint");
      this.toolBarPrint.Name = "toolBarPrint";
      //
      // statusBar1
      //
      resources.ApplyResources(this.statusBar1, "statusBar1");
      this.statusBar1.Name = "statusBar1";
      this.statusBar1.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
      this.statusBarErrorIcon,
      this.statusBarText});
      this.statusBar1.ShowPanels = true;
      this.statusBar1.PanelClick += new System.Windows.Forms.StatusBarPanelClickEventHandler(this.statusBar1_PanelClick);
      //
      // statusBarErrorIcon
      //
      resources.ApplyResources(this.statusBarErrorIcon, "statusBarErrorIcon");
      //
      // statusBarText
      //
      this.statusBarText.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring;
      resources.ApplyResources(this.statusBarText, "statusBarText");
      //
      // panel3
      //
      this.panel3.Controls.Add(this.panel2);
      this.panel3.Controls.Add(this.splitter1);
      this.panel3.Controls.Add(this.panel1);
      resources.ApplyResources(this.panel3, "panel3");
      this.panel3.Name = "panel3";
      //
      // splitter1
      //
      resources.ApplyResources(this.splitter1, "splitter1");
      this.splitter1.Name = "splitter1";
      this.splitter1.TabStop = false;
      //
      // sessionServices
      //
      this.sessionServices.ShowDiagnostics = true;
      this.sessionServices.Warning += new Dravarel.Adk.UI.Session.WarningEventHandler(this.AppMessage_Error);
      this.sessionServices.Information += new Dravarel.Adk.UI.Session.InformationEventHandler(this.AppMessage_Warning);
      //
      // DecorIcons
      //
      this.DecorIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("DecorIcons.ImageStream")));
      this.DecorIcons.TransparentColor = System.Drawing.Color.Magenta;
      this.DecorIcons.Images.SetKeyName(0, "ZoomRect.bmp");
      this.DecorIcons.Images.SetKeyName(1, "DrawExtents.bmp");
      this.DecorIcons.Images.SetKeyName(2, "ExpandView.bmp");
      this.DecorIcons.Images.SetKeyName(3, "NavBack.bmp");
      this.DecorIcons.Images.SetKeyName(4, "NavForward.bmp");
      //
      // Form1
      //
      this.AllowDrop = true;
      resources.ApplyResources(this, "$this");
      this.Controls.Add(this.panel3);
      this.Controls.Add(this.statusBar1);
      this.Menu = this.mainMenu1;
      this.Name = "Form1";
      this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
      this.DragDrop += new System.Windows.Forms.DragEventHandler(this.docView1_DragDrop);
      this.DragEnter += new System.Windows.Forms.DragEventHandler(this.docView1_DragEnter);
      this.panel2.ResumeLayout(false);
      this.panel1.ResumeLayout(false);
      this.panel1.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.statusBarErrorIcon)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.statusBarText)).EndInit();
      this.panel3.ResumeLayout(false);
      this.ResumeLayout(false);

    }
    #endregion
    
    private void SetupApplicationHandling() {
      sessionServices.CheckFilesOnOpen = Prefs.CheckFilesOnOpen;
      // Overrides the `ShowDiagnostics = true` set in `InitializeComponent`.
      this.sessionServices.ShowDiagnostics = false;
      sessionServices.RasterCache = Prefs.RasterCache;
    }
    /// <summary>
    /// The main entry point for the application.
    /// </summary>
    [STAThread]
    static void Main(string[] args)
    {
      // Any exception escaping the message loop is handed to `Application.OnThreadException`
      // rather than propagating out of `Main`.
      try {
      	Application.Run(new Form1(args));
      } catch( Exception e ) {
        Application.OnThreadException( e );
	  }
    }

    /// <summary>
    /// Opens each name in turn through `DocOpen1` and collects the failures, then shows one message
    /// box listing at most ten of them. For example, 13 failures list the first ten names followed
    /// by a line of "...".
    /// </summary>
    private void DocOpen( string[] docNames ) {
      ArrayList nonOpens = new ArrayList( docNames.Length );
      foreach( string docName in docNames ) {
        if( !DocOpen1( docName ) ) {
          nonOpens.Add( docName );
        }
      }
      if( nonOpens.Count > 0 ) {
        string docText = "";
        int displayedCount = Math.Min( 10, nonOpens.Count );
        for( int i = 0; i < displayedCount; i++ ) {
          docText += "\n";
          docText += nonOpens[ i ];
        }
        if( nonOpens.Count != displayedCount ) {
          docText += "\n...";
        }
        MessageBox.Show( this, 
            string.Format(MyIntlStrings.FileOpenErrorFormat, docText),
            MyIntlStrings.FileOpenError,
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
      }
    }
    /// <summary>
    /// Double document opening would generate an exception. Thus only
    /// call open on non-opened files. Also, we must be cautious in case
    /// a corrupt drawing is provided.
    /// </summary>
    private bool DocOpen1( string docName ) {
      // Reported as success during shutdown, so nothing is added to the failure list.
      if( DoingExit ) {
        return true;
      }
      // A `Status` note is not stored in `ErrorMessages`; it only refreshes the status icon.
      NoteMessage( Noted.Status, MyIntlStrings.FileOpening, docName );
      // Every top-level node is a `DocNode` (only `DrawNew` adds them). A case-insensitive text
      // match selects the existing node and refreshes its recent-file entry instead of opening the
      // document a second time.
      foreach( DocNode docNode in this.docView1.Nodes ) {
        if( System.Object.Equals( docNode.Text.ToLower(), docName.ToLower()) ) {
          docNode.Select( this );
          MRUFiles.Add( docName );
          return true;
        }
      }
      // A failure in either opening or building the tree is recorded, and the name is dropped from
      // the recent-file list so a broken entry is not offered again.
      try {
        Document doc = Document.Open( this.sessionServices, docName );
        DrawNew( doc );
        MRUFiles.Add( docName );
      } catch( Exception e ) {
        NoteMessage( Noted.Error, MyIntlStrings.FileOpenError, e.Message );
        MRUFiles.Remove( docName );
        return false;
      }
      return true;
    }

    private void DrawNew( Document doc ) {
      // Document display properties are overridden before the nodes are built, so the first
      // drawing already uses them.
      if( Prefs.Document.OverrideDocumentProperties ) {
        doc.ShowTrailingZeros = Prefs.Document.ShowTrailingZeroes;
        doc.ShowThousandsSeparator = Prefs.Document.ShowThousandsSeparator;
        doc.UseObjectScale = Prefs.Document.UseObjectScale;
      }
      // Builds a three-level tree of document, windows and saved views, remembering the principal
      // window and each window's default saved view so that `Select` and `Open` know where to
      // descend.
      DocNode docNode = new DocNode( doc );
      foreach( Dravarel.Adk.Window wind in doc.Windows ) {
        WndNode wndNode = new WndNode( wind );
        docNode.Nodes.Add( wndNode );
        if( wind.Equals( doc.PrincipalWindow ) ) {
          docNode.myWnd = wndNode;
        }
        foreach( SavedView vue in wind.SavedViews ) {
          VueNode vueNode = new VueNode( vue );
          wndNode.Nodes.Add( vueNode );
          if( vue.Equals( wind.DefaultSavedView ) ) {
            wndNode.myVue = vueNode;
          }
        }
      }
      docView1.Nodes.Add( docNode );
      // Selecting the new document opens its principal window's default saved view, which draws
      // it.
      docNode.Select( this );
    }

    private void Draw( VueNode vueNode ) {
      if( DoingExit ) {
        return;
      }
      // Calling again with the node already shown does nothing, so re-selecting a node does not
      // reset the viewer.
      if( curVue != vueNode ) {
        curVue = vueNode;
        if( curVue != null ) {
          // Setting `tagOpen` on the view also marks its window and document drawn, through the
          // `tagOpen` setters.
          vueNode.tagOpen = true;
          WndNode wndNode = (WndNode)vueNode.Parent;
          // Remembering this view on its window makes a later selection of the window return to
          // it.
          wndNode.myVue = vueNode;
          viewer1.Window = wndNode.wnd;
          Dravarel.Adk.View view = vueNode.vue.View;
          // The view's colour mode is forced to colour for screen display before it is handed to
          // the viewer.
          view.ColorMode = ColorMode.Color;
          viewer1.SetView( view );
          SetTitle( vueNode.vue.Document.Name, vueNode.vue.Window.Name, vueNode.vue.Name );
        }
        else {
          // With null, the viewer is emptied and the title goes back to the base text.
          viewer1.Window = null;
          SetTitle( "", "", "" );
        }
        SetControlEnables();
      }
    }

    private void SetTitle( string docName, string wndName, string vueName ) {
      this.Text = this.baseFormText;
      // When all three names are empty the caption is just the base text; otherwise `TitleFormat`
      // receives the base text and then the document, window and view names.
      if( docName != "" || wndName != "" || vueName != "" ) {
        this.Text = string.Format( MyIntlStrings.TitleFormat, this.Text, docName, wndName, vueName );
      }
    }

    private void SetControlEnables() {
      // Close needs only a selected node. Printing is enabled if either a window is loaded in the
      // viewer or a current saved view and viewer view exist. Everything is disabled once
      // `DoingExit` is set.
      bool useEnable = !DoingExit && (this.docView1.SelectedNode != null);
      bool printEnable = !DoingExit && useEnable && this.viewer1.Window != null;
      bool printSelEnable = !DoingExit && useEnable && this.curVue != null && this.curVue.vue != null && this.viewer1.View != null;
      this.FileClose.Enabled = this.toolBarClose.Enabled = useEnable;
      this.FilePrintBlack.Enabled = this.FilePrintColour.Enabled = this.toolBarPrint.Enabled = printEnable | printSelEnable;
      UpdateErrors();
    }

	private void docView1_DragEnter( object sender, System.Windows.Forms.DragEventArgs e ) {
      // The drop is refused unless a dropped name qualifies below.
      e.Effect = DragDropEffects.None;
      if( DoingExit ) {
        return;
      }
      // Tries the `FileDrop`, `FileName` and `FileNameW` formats in that order and uses the first
      // one present.
      string[] filenames = e.Data.GetDataPresent( "FileDrop", true )
        ? (string[])e.Data.GetData( "FileDrop", true )
        : e.Data.GetDataPresent( "FileName", true )
        ? (string[])e.Data.GetData( "FileName", true )
        : e.Data.GetDataPresent( "FileNameW", true )
        ? (string[])e.Data.GetData( "FileNameW", true )
        : null;
      if( DoingExit ) {
        return;
      }
      if( filenames != null ) {
        foreach( string name in filenames ) {
          string ext = Path.GetExtension( name ).ToLower();
          // One `.man` or `.cv7` name (any case) is enough to accept the whole drop as a copy.
          if( ext == ".man" || ext == ".cv7" ) {
            e.Effect = DragDropEffects.Copy;
            return;
          }
        }
      }
    }

    /// <summary>
    /// Unlike `DragEnter`, this does not filter by extension: every dropped name goes to `DocOpen`,
    /// and failures are reported there.
    /// </summary>
    private void docView1_DragDrop(object sender, System.Windows.Forms.DragEventArgs e) {
      if( DoingExit ) {
        return;
      }
      string[] filenames = e.Data.GetDataPresent( "FileDrop", true )
        ? (string[])e.Data.GetData( "FileDrop", true )
        : e.Data.GetDataPresent( "FileName", true )
        ? (string[])e.Data.GetData( "FileName", true )
        : e.Data.GetDataPresent( "FileNameW", true )
        ? (string[])e.Data.GetData( "FileNameW", true )
        : null;
      if( filenames != null ) {
        // The form is activated first because `DocOpen` may show a message box owned by it.
        this.Activate();
        DocOpen( filenames );
      }
    }

    private void DoFilePrint( AColorMode colMode ) {
      // The stage is reset before the early returns. Those returns skip the `finally` below, so
      // they produce no "not complete" warning.
      printStage = PrintStage.WantPrint;
      if( DoingExit || curVue == null || viewer1.Window == null ) {
          return;
      }
      if( PrinterSettings.InstalledPrinters.Count == 0 ) {
        NoteMessage( Noted.Error, MyIntlStrings.PrinterError, MyIntlStrings.PrinterErrorNoPrinters );
        MessageBox.Show( this,
            MyIntlStrings.PrinterErrorNoPrinters,
            MyIntlStrings.PrinterError,
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
        return;
      }
      // The sequence is: keep the default paper to a supported kind, save the size and
      // orientation, let `EnsurePrintPrinter` choose paper for layout views, show the dialog, then
      // print.
      Cursor.Current = Cursors.WaitCursor;
      this.PrintColorMode = colMode;
      try {
          BodgeSupportedPaper();
          PaperSize savePaperSize = printDocument1.DefaultPageSettings.PaperSize;
          bool saveOrientationLandscape = printDocument1.DefaultPageSettings.Landscape;
          // For layout views the result always carries the `PrintLayout` bit, so it is never `No`
          // and the saved paper settings are restored afterwards. For other views it is `No`, and
          // the dialog's choices are kept.
          PaperFit fit = EnsurePrintPrinter();
          try {
              if( printDialog1.ShowDialog( this ) == DialogResult.OK ) {
                  printDocument1.Print();
              }
              else {
                  // Cancelling the dialog counts as a completed print, so no warning follows.
                  printStage = PrintStage.EndPrint;
              }
          }
          finally {
              if( fit != PaperFit.No ) {
                  printDocument1.DefaultPageSettings.PaperSize = savePaperSize;
                  printDocument1.DefaultPageSettings.Landscape = saveOrientationLandscape;
              }
          }
      } catch( Exception e ) {
          NoteMessage( Noted.Error, MyIntlStrings.PrinterError, e.Message );
      } finally {
          // Reached after an exception or after print events that never reached `EndPrint`.
          if( printStage != PrintStage.EndPrint ) {
              NoteMessage( Noted.Error, MyIntlStrings.PrinterError, MyIntlStrings.PrinterErrorNotComplete );
              MessageBox.Show( this,
                  MyIntlStrings.PrinterErrorNotComplete,
                  MyIntlStrings.PrinterError,
                  MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
          }
          printStage = PrintStage.WantPrint;
          Cursor.Current = Cursors.Default;
      }
    }

    private void printDocument1_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e) {
	  // Only moves forward; a stage already at `EndPrint` is left there.
	  if (printStage != PrintStage.EndPrint) {
		  printStage = PrintStage.DoPrint;
	  }
      if( DoingExit ) {
        e.Cancel = true;
      }
      if (e.Cancel) {
          return;
      }
      Cursor.Current = Cursors.WaitCursor;

      // This modifies the viewer's live view object; its colour mode and, for layout views, its
      // size and centre are changed for printing.
      Dravarel.Adk.View view = this.viewer1.View;
      switch( PrintColorMode ) {

        case AColorMode.AsIs:
          // `AsIs` takes the colour mode stored in the current saved view.
          view.ColorMode = curVue.vue.View.ColorMode;
          break;

        case AColorMode.ForceBlack:
          view.ColorMode = ColorMode.Mono;
          break;

        case AColorMode.ForceGrey:
          view.ColorMode = ColorMode.Grey;
          break;

        case AColorMode.ForceColor:
          view.ColorMode = ColorMode.Color;
          break;
      }

      // A fresh plotter is built for each page, using the printer preferences rather than the
      // viewer preferences.
      Dravarel.Adk.UI.Plotter plotter = new Dravarel.Adk.UI.Plotter();
      plotter.Window = curVue.vue.Window;
      plotter.View = curVue.vue.View;

      plotter.Settings.Greeking = Prefs.Printer.Greeking;
      plotter.Settings.RasterStretchOptimise = Prefs.Printer.RasterStretchOptimise;
      plotter.Settings.RasterParallelogramOptimise = Prefs.Printer.RasterParallelogramOptimise;
      plotter.Settings.RasterStretchDIBits = Prefs.Printer.RasterStretchDIBits;
      plotter.Settings.RasterGdiPlusOptimise = Prefs.Printer.RasterGdiPlusOptimise;
      plotter.Settings.TextAsFormulas = Prefs.TextAsFormulas;
      plotter.Settings.AntiAliasText = Prefs.Printer.AntiAliasText;
      // Mono prints use a separate line width preference from colour prints.
      plotter.Settings.LineWidth = view.ColorMode == ColorMode.Mono ? Prefs.Printer.LineWidthMono : Prefs.Printer.LineWidthColour;
      // With millimetre units, the printable area, the page bounds and the view size below are all
      // compared in millimetres.
      e.Graphics.PageUnit = System.Drawing.GraphicsUnit.Millimeter;
      RectangleF area = e.Graphics.VisibleClipBounds;
      RectangleF pageBounds = Plotter.PaperPage( e.Graphics );
      // A layout view is printed against the whole sheet. The view is resized to the drawing's
      // paper and centred on the origin, so the paper fills the page.
      if (view.ViewType == Dravarel.Adk.View.ProjectionType.LayoutZoomIn) {
          area = pageBounds;
          Dravarel.Adk.Paper paper = plotter.Window.Paper;
          view.Width = paper.Width;
          view.Height = paper.Height;
          view.Center = new Dravarel.Adk.Point(0, 0, 0);
      }
      plotter.View = view;
      double width = view.Width;
      double height = view.Height;
      // Scales down to fit, keeping the aspect ratio. For example, a 420 x 297 view in a 190 x 277
      // area becomes 190 wide and 297 * 190 / 420 ≈ 134.4 high; the second check then leaves it
      // alone.
      if( width > area.Width ) {
        height = height * area.Width / width;
        width = area.Width;
      }
      if( height > area.Height ) {
        width = width * area.Height / height;
        height = area.Height;
      }
      // The result is centred on the physical page, not on the printable area, and then clamped so
      // it stays inside the area.
      RectangleF pixBounds = new RectangleF(
        (float)(pageBounds.Right + pageBounds.Left - width) / 2,
        (float)(pageBounds.Bottom + pageBounds.Top - height) / 2,
        (float)width, (float)height );
      // For example, a 190 mm wide result on a 210 mm page starts at x = 10; if the printable area
      // begins at 12, it is moved to x = 12.
      if( pixBounds.Left < area.Left ) {
        pixBounds.X = area.X;
      } else if( pixBounds.Right > area.Right ) {
        pixBounds.X = area.Right - pixBounds.Width;
      }
      if( pixBounds.Top < area.Top ) {
        pixBounds.Y = area.Y;
      } else if( pixBounds.Bottom > area.Bottom ) {
        pixBounds.Y = area.Bottom - pixBounds.Height;
      }
      plotter.Draw( e.Graphics, pixBounds );
    }

    private void printDocument1_BeginPrint(object sender, System.Drawing.Printing.PrintEventArgs e) {
      // Only the first print event of a run advances the stage.
      if (printStage == PrintStage.WantPrint) {
        printStage = PrintStage.BeginPrint;
      }
      // Cancelled during shutdown, or when the user refuses an oversized layout print in
      // `CheckPrintLayoutPaper`.
      e.Cancel = DoingExit || !CheckPrintLayoutPaper();
    }

    private void printDocument1_EndPrint(object sender, System.Drawing.Printing.PrintEventArgs e) {
      // This is the marker `DoFilePrint` checks to decide the print finished.
      this.printStage = PrintStage.EndPrint;
      e.Cancel = DoingExit;
    }

    private void printDocument1_QueryPageSettings(object sender, System.Drawing.Printing.QueryPageSettingsEventArgs e) {
      e.Cancel = DoingExit;
    }

    private void FilePrintBlack_Click(object sender, System.EventArgs e) {
      // The menu items force black or colour, while the toolbar button prints with the saved
      // view's own colour mode.
      DoFilePrint( AColorMode.ForceBlack );
    }

    private void FilePrintColour_Click(object sender, System.EventArgs e) {
      DoFilePrint( AColorMode.ForceColor );
    }
    /// <summary>
    /// On termination (and possibly other occasions) the printer choice would
    /// lose its custom sheet size and remove the 'custom size' entry from the
    /// list. Thus making the default page size one of the supported paper sizes
    /// stops that disappointment.
    /// </summary>
    private void BodgeSupportedPaper() {
      // Matching is by paper `Kind` only. If the printer does not list the current kind, the first
      // listed paper size becomes the default.
      PaperSize paper = printDocument1.DefaultPageSettings.PaperSize;
      bool found = false;
      foreach( PaperSize ps in printDocument1.PrinterSettings.PaperSizes ) {
        if( paper.Kind == ps.Kind ) {
          found = true;
          break;
        }
      }
      if( !found ) {
        printDocument1.DefaultPageSettings.PaperSize = printDocument1.PrinterSettings.PaperSizes[0];
      }
    }

    private PaperFit FitPrinterPaper( PaperSize ps, double width, double height, double tol ) {
      // A square drawing counts as portrait.
      bool portrait = height >= width;
      PaperFit preferredOrientation = portrait ? PaperFit.Portrait : PaperFit.Landscape;
      // The drawing's short side is compared with the paper width and its long side with the paper
      // height. For example, a landscape 1169 x 827 drawing is checked as 827 x 1169.
      double w = portrait ? width : height;
      double h = portrait ? height : width;
      // Both sides within `tol` gives an exact fit, for example an A4 drawing (826.8 x 1169.3)
      // against an 827 x 1169 paper size. Returns `ExactFit` plus `Portrait`, which is 14.
      if( Math.Abs( ps.Width - w ) <= tol && Math.Abs( ps.Height - h ) <= tol ) {
        return PaperFit.ExactFit | preferredOrientation;
      }
      // Paper at least as large as the drawing, less `tol` on each side, merely fits. For example,
      // Letter (850 x 1100) fails for A4 because 1100 < 1169.3 - 3.94.
      if( ps.Width >= w - tol && ps.Height >= h - tol ) {
        return PaperFit.Fit | preferredOrientation;
      }
      return PaperFit.No;
    }
    /// <summary>
    /// Convert from mm to 100ths of an inch as used in the printer
    /// settings dialog.
    /// </summary>
    private static double ToPaper100ths( double mm ) {
      // For example, 25.4 mm gives 100 and 210 mm gives about 826.8.
      return mm / 25.4 * 100;
    }
    /// <param name="paperSize">The suggested printer page size</param>
    /// <param name="landscape">The suggested printer page orientation</param>
    /// <returns>How well the paper fits; if PrintLayout is set, the selection is only for this case.</returns>
    private PaperFit EnsurePrintPrinter( out PaperSize paperSize, out bool landscape ) {
      // The outputs start as the current defaults, so non-layout views leave the page settings
      // unchanged.
      Dravarel.Adk.View view = this.viewer1.View;
      paperSize = printDocument1.DefaultPageSettings.PaperSize;
      landscape = printDocument1.DefaultPageSettings.Landscape;
      if( view.ViewType != Dravarel.Adk.View.ProjectionType.LayoutZoomIn ) {
        return PaperFit.No;
      }
      Dravarel.Adk.Paper paper = this.viewer1.Window.Paper;
      double height_in_100ths = ToPaper100ths( paper.Height );
      double width_in_100ths = ToPaper100ths( paper.Width );
      PaperSize defaultPaperSize = printDocument1.DefaultPageSettings.PaperSize;
      PaperFit fit = FitPrinterPaper( defaultPaperSize, width_in_100ths, height_in_100ths, PrintPaperTol );
      // If the default paper is not an exact fit, the printer's sizes are scanned. The first exact
      // fit wins; otherwise the fitting size with the smallest area is kept. A merely fitting
      // default is discarded unless it is found again in the list.
      if( ( fit & PaperFit.ExactFit ) != PaperFit.ExactFit ) {
        fit = PaperFit.No;
        double minSize = 0;
        foreach( PaperSize ps in printDocument1.PrinterSettings.PaperSizes ) {
          PaperFit f = FitPrinterPaper( ps, width_in_100ths, height_in_100ths, PrintPaperTol );
          if( ( f & PaperFit.ExactFit ) == PaperFit.ExactFit ) {
            fit = f;
            defaultPaperSize = ps;
            break;
          }
          if( ( f & PaperFit.Fit ) == PaperFit.Fit ) {
            double size = ps.Width * ps.Height;
            if( fit == PaperFit.No || size < minSize ) {
              fit = f;
              minSize = size;
              defaultPaperSize = ps;
            }
          }
        }
      }
      if( fit != PaperFit.No ) {
        paperSize = defaultPaperSize;
        // `Landscape` is zero, so the orientation can only be read from whether the `Portrait` bit
        // is set.
        landscape = !( ( fit & PaperFit.Portrait ) == PaperFit.Portrait );
      }
      // `PrintLayout` is added even when no paper fits, giving 1 rather than `No` for every layout
      // view.
      return fit | PaperFit.PrintLayout;
    }
    /// <summary>
    /// Having chosen paper, set the paper possibilities into the print setup.
    /// </summary>
    /// <returns>Returns the fitness of the chosen paper size.</returns>
    private PaperFit EnsurePrintPrinter() {
      PaperSize defaultPaperSize;
      bool landscape;
      PaperFit fit = EnsurePrintPrinter( out defaultPaperSize, out landscape );
      // Writes the chosen orientation and size into the document's default page settings before
      // the print dialog is shown.
      printDocument1.DefaultPageSettings.Landscape = landscape;
      printDocument1.DefaultPageSettings.PaperSize = defaultPaperSize;
      return fit;
    }

    private void FitBounds( 
        Dravarel.Adk.Extent ext,
        System.Drawing.RectangleF pageBounds,
        System.Drawing.RectangleF pixBounds,
        out System.Drawing.Rectangle clippedBounds ) {
      // The extent is compared with `pageBounds` directly, so both are taken to be in the same
      // units.
      Dravarel.Adk.Point lo = ext.Lo, hi = ext.Hi;
      double drawingWidth = hi.X - lo.X;
      double drawingHeight = hi.Y - lo.Y;
      // An extent smaller than the page is scaled by the page-to-`pixBounds` ratio and centred in
      // `pixBounds`. For example, 100 x 50 on a 200 x 100 page mapped to 400 x 200 gives a 200 x
      // 100 rectangle centred in it. A larger extent gets all of `pixBounds`.
      if( drawingWidth <= pageBounds.Width && drawingHeight <= pageBounds.Height ) {
        // Fit in page
        double topixWidth = drawingWidth * pixBounds.Width / pageBounds.Width;
        double topixHeight = drawingHeight * pixBounds.Height / pageBounds.Height;
        double midx = ( pixBounds.Right + pixBounds.Left ) / 2;
        double midy = ( pixBounds.Bottom + pixBounds.Top ) / 2;
        clippedBounds = new Rectangle(
            (int)( midx - topixWidth / 2 ),
            (int)( midy - topixHeight / 2 ),
            (int)topixWidth,
            (int)topixHeight );
      } else {
        // Spills off page, so standard window
        clippedBounds = new Rectangle((int)pixBounds.Left, (int)pixBounds.Top, (int)pixBounds.Width, (int)pixBounds.Height );
      }
    }

    private bool CheckPrintLayoutPaper() {
      bool printokay = true;
      if( this.viewer1.View.ViewType == Dravarel.Adk.View.ProjectionType.LayoutZoomIn ) {
        // For layout views, the drawing paper in hundredths of an inch is compared with the
        // printer page in its chosen orientation. For example, A3 landscape (1653.5 wide) exceeds
        // A4 landscape (1169 wide) plus the tolerance.
        PaperSize paper = this.printDocument1.DefaultPageSettings.PaperSize;
        bool portrait = !this.printDocument1.DefaultPageSettings.Landscape;
        Dravarel.Adk.Paper drawingPaper = curVue.vue.Window.Paper;
        PaperFit fit = FitPrinterPaper( paper, drawingPaper.Width, drawingPaper.Height, PrintPaperTol );
        double paperWidth = portrait ? paper.Width : paper.Height;
        double paperHeight = portrait ? paper.Height : paper.Width;
        double drawingWidth = ToPaper100ths( drawingPaper.Width );
        double drawingHeight = ToPaper100ths( drawingPaper.Height );
        // An oversized drawing triggers a Yes/No question that defaults to No; only Yes continues.
        if( ( ( drawingWidth > paperWidth + PrintPaperTol ) || 
            ( drawingHeight > paperHeight + PrintPaperTol ) ) && 
            MessageBox.Show( this, MyIntlStrings.OversizePrintText,
            MyIntlStrings.OversizePrintCaption,
            MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
            MessageBoxDefaultButton.Button2 ) != DialogResult.Yes ) {
          // Marking the stage `EndPrint` keeps `DoFilePrint` from also reporting an incomplete
          // print after the user declined.
          printStage = PrintStage.EndPrint;
          printokay = false;
        }
      }
      return printokay;
    }

    private void printDialog1_HelpRequest(object sender, System.EventArgs e) {
      DoHelp( MyIntlStrings.PrintHelpKeyword );
    }

    private enum Noted {
      /// <summary>
      /// `Status` notes only refresh the status icon; the other three are stored as error messages.
      /// </summary>
      ADKError, ADKWarning, Error, Status
    }

    private void NoteMessage( Noted state, string reason, string message ) {
      // For example, reason "Printer error" and message "X" give "Printer error - X"; an empty
      // reason, as used for ADK session events, keeps the message alone.
      string combined = reason == "" ? message : reason + " - " + message;
      if( state != Noted.Status ) {
        ErrorMessages.Add( combined );
      }
      UpdateErrors();
    }

    private void DoShowErrors() {
      if( DoingExit ) {
        return;
      }
      if( ErrorMessagesDialog == null ) {
        ErrorMessagesDialog = new ShowMessages( ErrorMessages, this.ErrorIcon, this.InfoIcon );
      }
      ErrorMessagesDialog.ShowDialog( this );
      // The icon is refreshed after the dialog closes, since viewing the list may change its seen
      // state.
      UpdateErrors();
    }

    private void UpdateErrors() {
      // The error icon stays shown until the list reports its messages as seen; after that the
      // info icon is shown.
      if( !ErrorMessages.SeenMessages ) {
        statusBarErrorIcon.Icon = ErrorIcon;
      }
      else {
        if( ErrorMessages.Count > 0 ) {
          statusBarErrorIcon.Icon = InfoIcon;
        } else {
          statusBarErrorIcon.Icon = InfoIcon;
        }
      }
    }

    private void DoFileClose() {
      if( DoingExit ) {
        return;
      }
      // Closes the document of the view on screen, found through the view's parent window, which
      // may differ from the selected node.
      if( curVue != null ) {
        DocNode doc = (DocNode)((WndNode)curVue.Parent).Parent;
        // The viewer is emptied first so it no longer holds a window of the document being removed
        // and closed.
        Draw( null );
        this.docView1.Nodes.Remove( doc );
        doc.Close();
        doc = null;
      }
    }

    private void DoFileOpenDialog() {
      if( DoingExit ) {
        return;
      }
      if( openFileDialog1.ShowDialog( this ) == DialogResult.OK ) {
        DocOpen( openFileDialog1.FileNames );
      }
    }

    private void showHelpPath( string url, string keyword ) {
      if( keyword == null ) {
        // With no keyword the help file is simply opened; otherwise it opens at the keyword index
        // entry.
        System.Windows.Forms.Help.ShowHelp( this, url );
      } else {
        System.Windows.Forms.Help.ShowHelp( this, url, System.Windows.Forms.HelpNavigator.KeywordIndex, keyword );
      }
      // Whatever path was used is stored, including the fallback path, and `DoHelp` then reuses it
      // without searching again.
      HelpFilePath = url;
    }

    private void DoHelp( string keyword ) {
      if( DoingExit ) {
        return;
      }
      if( HelpFilePath != "" ) {
        showHelpPath( HelpFilePath, keyword );
        return;
      }
      // Attempt active
      string basePath = Path.GetDirectoryName( Application.ExecutablePath );
      CultureInfo curCulture = System.Globalization.CultureInfo.CurrentCulture;
      string curName = curCulture.Name;
      string curTwoLetterName = curCulture.TwoLetterISOLanguageName;
      // Looks first in a folder named for the full culture, then for the two-letter language (for
      // example `en-GB`, then `en`) under the executable's folder.
      string[] pathsToTry = new string[] { 
          Path.Combine( Path.Combine( basePath, curName ), "MGDSViewer.chm" ),
          Path.Combine( Path.Combine( basePath, curTwoLetterName ), "MGDSViewer.chm" ) };
      foreach( string basetry in pathsToTry ) {
        // Any exception while probing a candidate moves on to the next one.
        try {
          if( System.IO.File.Exists( basetry ) ) {
            showHelpPath( basetry, keyword );
            return;
          }
        }
        catch( System.Exception ) {
        }
      }
      // Fallback default
      showHelpPath( Path.Combine( basePath, "MGDSViewer.chm" ), keyword );
    }

    private void FileOpen_Click(object sender, System.EventArgs e) {
      DoFileOpenDialog();
    }

    private void FileClose_Click(object sender, System.EventArgs e) {
      DoFileClose();
    }

    private void FileExit_Click(object sender, System.EventArgs e) {
      Close();
    }

    private void toolBar1_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e) {
      // The toolbar's print button keeps the saved view's colour mode (`AsIs`).
      if( e.Button == this.toolBarPrint ) {
        DoFilePrint( AColorMode.AsIs );
      } else if( e.Button == this.toolBarOpen ) {
        DoFileOpenDialog();
      } else if( e.Button == this.toolBarClose ) {
          DoFileClose();
      }
    }

    private void HelpAbout_Click(object sender, System.EventArgs e) {
      if( DoingExit ) {
        return;
      }
      // Created on first use and reused for later requests.
      if( MyAboutBox == null ) {
        MyAboutBox = new AboutBox( this.MyIntlStrings );
      }
      MyAboutBox.ShowDialog( this );
    }

    private void HelpHelp_Click(object sender, System.EventArgs e) {
      DoHelp( null );
    }

    private void statusBar1_PanelClick(object sender, System.Windows.Forms.StatusBarPanelClickEventArgs e) {
      // Only the icon panel opens the message list; clicks on the text panel are ignored.
      if( e.StatusBarPanel == this.statusBarErrorIcon ) {
        DoShowErrors();
      }
    }

    private void menuFile1_Click(object sender, System.EventArgs e) {
      // All nine recent-file items share this handler; `MRUFiles` maps the clicked item to its
      // file, and an empty string means the slot has no file.
      string filename = this.MRUFiles.File( (MenuItem)sender );
      if( filename != "" ) {
        string[] files = { filename };
        DocOpen( files );
      }
    }

    /// <summary>
    /// Session `Warning` events are noted as `ADKError` and `Information` events as `ADKWarning`,
    /// both with no reason prefix.
    /// </summary>
    private void AppMessage_Error( object sender, Session.WarningEventArgs e ) {
      NoteMessage( Noted.ADKError, "", e.Message );
    }

    private void AppMessage_Warning( object sender, Session.InformationEventArgs e ) {
      NoteMessage( Noted.ADKWarning, "", e.Message );
    }

    protected override void OnLoad( EventArgs e ) {
      // Files named on the command line are opened once the form is loading, through the same path
      // as the Open dialog.
      if( commandArgs.Length != 0 )
	  {
        DocOpen( commandArgs );
      }
    }

    protected override void OnClosing( System.ComponentModel.CancelEventArgs e ) {
      // Set first so that the control update below disables everything and any later events do
      // nothing; the recent files are then saved into the preferences, which are written out.
      DoingExit = true;
      SetControlEnables();
      Prefs.SetRecentFiles( this.MRUFiles.GetFiles() );
      Prefs.Write();
    }

    protected override void OnClosed(EventArgs e) {
      DoingExit = true;
      // The view reference is dropped and the tree emptied after the form has closed.
      curVue = null;
      this.docView1.Nodes.Clear();
    }

    private void docView1_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e) {
      // Enables are updated before the node acts. A document or window `Action` ends with its view
      // being drawn. When that view is newly drawn, selection moves onto the view node, which
      // raises this event once more and then finds it already current.
      SetControlEnables();
      if( ((TreeView)sender).SelectedNode != null ) {
        ((DocOrWndNode)((TreeView)sender).SelectedNode).Action( this );
      }
    }
    /// <summary>
    /// Each of these lookups is a linear search that compares node fields by reference and returns
    /// null when nothing matches.
    /// </summary>
    private DocNode findDoc( TreeNodeCollection Nodes, Document doc ) {
      foreach( DocNode docNode in Nodes ) {
        if( docNode.doc == doc ) {
          return docNode;
        }
      }
      return null;
    }
    private WndNode findWnd( TreeNodeCollection Nodes, Dravarel.Adk.Window wnd ) {
      foreach( DocNode docNode in Nodes ) {
        foreach( WndNode wndNode in docNode.Nodes ) {
          if( wndNode.wnd == wnd ) {
            return wndNode;
          }
        }
      }
      return null;
    }
    private VueNode findVue( TreeNodeCollection Nodes, SavedView vue ) {
      foreach( DocNode docNode in Nodes ) {
        foreach( WndNode wndNode in docNode.Nodes ) {
          foreach( VueNode vueNode in wndNode.Nodes ) {
            if( vueNode.vue == vue ) {
              return vueNode;
            }
          }
        }
      }
      return null;
    }

    /// <summary>
    /// Base for every tree node. The tree calls `Action` on selection, and the base version does
    /// nothing.
    /// </summary>
    private abstract class DocOrWndNode : TreeNode {
      public static Form1 mainForm = null;
      /// <summary>
      /// The `TreeViewImages` values are cast to indices into `DocIcons`.
      /// </summary>
      protected DocOrWndNode( string name, TreeViewImages i, TreeViewImages isel ) : base( name, (int)i, (int)isel ) {
      }
      public virtual void Action( Form1 form ) {
      }
    }
    private class DocNode : DocOrWndNode {
      public readonly Document doc;
      /// <summary>
      /// Set by `DrawNew` to the node of the document's principal window.
      /// </summary>
      public WndNode myWnd;
      public DocNode( Document d ) : base( d.Name, TreeViewImages.DocIsDrawn, TreeViewImages.DocIsSelected ) {
        this.doc = d;
        this.myWnd = null;
      }
      public void Close() {
        // Notes a status message through the shared form reference before closing the document.
        if( this.doc != null ) {
          mainForm.NoteMessage( Noted.Status, mainForm.MyIntlStrings.FileClosing, doc.Name );
          doc.Close();
        }
      }
      public override void Action( Form1 form ) {
        this.Select( form );
      }
      public void Select( Form1 form ) {
        if( form.DoingExit ) {
          return;
        }
        if( form.docView1.SelectedNode != this ) {
          // The selection is left alone when it is this node or one of its window nodes; otherwise
          // it moves here. The principal window is then opened in either case.
          if( ((form.docView1.SelectedNode is WndNode) ? form.docView1.SelectedNode.Parent : form.docView1.SelectedNode) != this ) {
            form.docView1.SelectedNode = this;
          }
        }
        this.myWnd.Open( form );
      }
      /// <summary>
      /// Clears the drawn icons of all windows (and, through them, of their views) and shows the
      /// document as not drawn.
      /// </summary>
      public void tagClosed() {
        foreach( WndNode wndNode in this.Nodes ) {
          wndNode.tagOpen = false;
        }
        this.ImageIndex = (int)TreeViewImages.DocIsNotDrawn;
      }
      public void tagOpen() {
        this.ImageIndex = (int)TreeViewImages.DocIsDrawn;
      }
      public WndNode PrincipalWindowNode {
        get {
          DocNode docNode = (DocNode)this.Parent;
          foreach( WndNode node in docNode.Nodes ) {
            if( node.wnd.Equals( docNode.doc.PrincipalWindow ) ) {
              return node;
            }
          }
          return (WndNode)docNode.Nodes[0];
        }
      }
    }
    private class WndNode : DocOrWndNode {
      public Dravarel.Adk.Window wnd;
      public VueNode myVue;
      public WndNode( Dravarel.Adk.Window w ) : base( w.Name, TreeViewImages.Wnd2DIsDrawn, TreeViewImages.Wnd2DIsSelected ) {
        this.wnd = w;
      }
      public bool tagOpen {
        get {
          // A window counts as drawn when its icon is any of the drawn variants.
          switch( (TreeViewImages)this.ImageIndex ) {
            case TreeViewImages.Wnd2DIsDrawn:
            case TreeViewImages.Wnd2DMonoIsDrawn:
            case TreeViewImages.Wnd3DIsDrawn:
            case TreeViewImages.Wnd3DMonoIsDrawn:
            case TreeViewImages.WndPLIsDrawn:
            case TreeViewImages.WndPLMonoIsDrawn:
              return true;
            default:
              return false;
          }
        }
        set {
          // Marking a window drawn marks its document drawn too; unmarking it clears all of its
          // view nodes.
          if( value ) {
            ((DocNode)this.Parent).tagOpen();
            this.ImageIndex = (int)TreeViewImages.Wnd2DIsDrawn;
          } else {
            // Clear all my Views.
            foreach( VueNode vueNode in this.Nodes ) {
              vueNode.tagOpen = false;
            }
            this.ImageIndex = (int)TreeViewImages.WndIsNotDrawn;
          }
        }
      }
      public override void Action( Form1 form ) {
        this.Select( form );
      }
      public void Select( Form1 form ) {
        if( form.DoingExit ) {
          return;
        }
        // Same rule as `DocNode.Select`, one level down: the selection stays if it is this window
        // or one of its views. Then the remembered view is opened.
        if( form.docView1.SelectedNode != this ) {
          if( ((form.docView1.SelectedNode is VueNode) ? form.docView1.SelectedNode.Parent : form.docView1.SelectedNode) != this ) {
            form.docView1.SelectedNode = this;
          }
        }
        this.myVue.Open( form );
      }
      /// <summary>
      /// Opens the remembered view without changing the selection.
      /// </summary>
      public void Open( Form1 form ) {
        if( form.DoingExit ) {
          return;
        }
        this.myVue.Open( form );
      }
      public VueNode PrincipalViewNode {
        get {
          WndNode wndNode = (WndNode)this.Parent;
          foreach( VueNode node in wndNode.Nodes ) {
            if( node.vue.Equals( wndNode.wnd.DefaultSavedView ) ) {
              return node;
            }
          }
          return (VueNode)wndNode.Nodes[0];
        }
      }
    }
    private class VueNode : DocOrWndNode {
      public Dravarel.Adk.SavedView vue;
      /// <summary>
      /// New view nodes start with the drawn 2D icon until `Open` clears the icons in the tree.
      /// </summary>
      public VueNode( Dravarel.Adk.SavedView v ) : base( v.Name, TreeViewImages.Vue2DIsDrawn, TreeViewImages.Vue2DIsSelected ) {
        this.vue = v;
      }
      public bool tagOpen {
        get {
          switch( (TreeViewImages)this.ImageIndex ) {
            case TreeViewImages.Vue2DIsDrawn:
            case TreeViewImages.Vue2DMonoIsDrawn:
            case TreeViewImages.Vue3DIsDrawn:
            case TreeViewImages.Vue3DMonoIsDrawn:
            case TreeViewImages.VuePLIsDrawn:
            case TreeViewImages.VuePLMonoIsDrawn:
              return true;
            default:
              return false;
          }
        }
        set {
          // Marking a view drawn marks its window, and through the window its document, drawn as
          // well.
          if( value ) {
            ((WndNode)this.Parent).tagOpen = true;
            this.ImageIndex = (int)TreeViewImages.Vue2DIsDrawn;
          } else {
            this.ImageIndex = (int)TreeViewImages.VueIsNotDrawn;
          }
        }
      }
      public override void Action( Form1 form ) {
        this.Open( form );
      }
      public void Open( Form1 form ) {
        if( form.DoingExit ) {
          return;
        }
        // Nothing happens if this view is already on screen.
        if( form.curVue != this ) {
          this.EnsureVisible();
          // All drawn icons in the whole tree are cleared first, so that only this view's chain is
          // shown as drawn after `Draw` sets them again.
          foreach( DocNode docNode in this.TreeView.Nodes ) {
            foreach( WndNode wndNode in docNode.Nodes ) {
              wndNode.tagOpen = false;
            }
            docNode.tagClosed();
          }
          form.Draw( this );
          // The selection moves to this view unless it already is this view, or its parent window
          // is the selection.
          if( form.docView1.SelectedNode != this ) {
            if( ((form.docView1.SelectedNode is WndNode) ? form.docView1.SelectedNode.Parent : form.docView1.SelectedNode) != this.Parent ) {
              form.docView1.SelectedNode = this;
            }
          }
        }
      }
    }
	/// <summary>
	/// Stages in the order the print events advance them; `EndPrint` also marks a cancelled dialog
	/// or a declined oversized print.
	/// </summary>
	private enum PrintStage {
		WantPrint,
		BeginPrint,
		DoPrint,
		EndPrint,
	}
	/// <summary>
	/// `ForceGrey` maps to grey in `printDocument1_PrintPage`; the shown menu and toolbar handlers
	/// pass `ForceBlack`, `ForceColor` or `AsIs`.
	/// </summary>
	private enum AColorMode {
        AsIs,
		ForceBlack,
		ForceGrey,
		ForceColor
    }
    /// <summary>
    /// Both `No` and `Landscape` are zero, so orientation is read only from the `Portrait` bit.
    /// `ExactFit` includes `Fit`, so an exact fit also passes the `Fit` test. `FitnessMask` (6)
    /// covers `Fit` and `Exact`, and `OrientMask` (8) covers `Portrait`.
    /// </summary>
    [Flags]
    private enum PaperFit {
        PrintLayout = 1,
        No = 0,
        Fit = 2,
        Exact = 4,
        ExactFit = Exact | Fit,
        Portrait = 8,
        Landscape = 0,

        FitnessMask = 6,
        OrientMask = 8,
    }

    /// <summary>
    /// Values match the `DocIcons` key indices set in `InitializeComponent`; apart from the first
    /// three, each even value is the selected variant of the value just before it.
    /// </summary>
    public enum TreeViewImages {
        DocIsNotDrawn = 0,
        DocIsDrawn = 1,
        DocIsSelected = 2,
        WndIsNotDrawn = 3,
        WndIsSelNotDrawn = 4,
        Wnd2DIsDrawn = 5,
        Wnd2DIsSelected = 6,
        Wnd2DMonoIsDrawn = 7,
        Wnd2DMonoIsSelected = 8,
        Wnd3DIsDrawn = 9,
        Wnd3DIsSelected = 10,
        Wnd3DMonoIsDrawn = 11,
        Wnd3DMonoIsSelected = 12,
        WndPLIsDrawn = 13,
        WndPLIsSelected = 14,
        WndPLMonoIsDrawn = 15,
        WndPLMonoIsSelected = 16,
        VueIsNotDrawn = 17,
        VueIsSelNotDrawn = 18,
        Vue2DIsDrawn = 19,
        Vue2DIsSelected = 20,
        Vue2DMonoIsDrawn = 21,
        Vue2DMonoIsSelected = 22,
        Vue3DIsDrawn = 23,
        Vue3DIsSelected = 24,
        Vue3DMonoIsDrawn = 25,
        Vue3DMonoIsSelected = 26,
        VuePLIsDrawn = 27,
        VuePLIsSelected = 28,
        VuePLMonoIsDrawn = 29,
        VuePLMonoIsSelected = 30,
    }
}
}

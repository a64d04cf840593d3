/*
 * Builds the main window's menus, toolbar, data and script tabs and print dialogs, holding layout
 * suspended until every control is added.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Diagnostics;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;
using System.Xml.Xsl;

namespace XMLConverter
{
    public partial class frmMain : System.Windows.Forms.Form
    {
        /// <summary>
        /// Debugger stepping passes over this method instead of entering it.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
            this.MainMenu1 = new System.Windows.Forms.MenuStrip();
            this.ToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem7 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem30 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem8 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem9 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem10 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem19 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem11 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem12 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsmnConvertXML = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem22 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripMenuItem23 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem24 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem25 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem13 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripMenuItem14 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem16 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem17 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripMenuItem20 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem21 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripMenuItem18 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem36 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem26 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem3 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem4 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem5 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripMenuItem28 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem27 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem6 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem15 = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItemOracleView = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuCreateTable = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDeleteTable = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem37 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuCreateView = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDeleteView = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem40 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuCreateProc = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDeleteProc = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem39 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuCreateFunction = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDeleteFunction = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem43 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuCreatePackage = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDeletePackage = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem46 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuCreateTrigger = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDeleteTrigger = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlLeft = new System.Windows.Forms.Panel();
            this.lblOpenTable = new System.Windows.Forms.Label();
            this.TabControl1 = new System.Windows.Forms.TabControl();
            this.TabPage1 = new System.Windows.Forms.TabPage();
            this.BindingNavigator1 = new System.Windows.Forms.BindingNavigator(this.components);
            this.BindingNavigatorAddNewItem = new System.Windows.Forms.ToolStripButton();
            this.BindingNavigatorCountItem = new System.Windows.Forms.ToolStripLabel();
            this.BindingNavigatorDeleteItem = new System.Windows.Forms.ToolStripButton();
            this.BindingNavigatorMoveFirstItem = new System.Windows.Forms.ToolStripButton();
            this.BindingNavigatorMovePreviousItem = new System.Windows.Forms.ToolStripButton();
            this.BindingNavigatorSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.BindingNavigatorPositionItem = new System.Windows.Forms.ToolStripTextBox();
            this.BindingNavigatorSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.BindingNavigatorMoveNextItem = new System.Windows.Forms.ToolStripButton();
            this.BindingNavigatorMoveLastItem = new System.Windows.Forms.ToolStripButton();
            this.BindingNavigatorSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.btnOptions = new System.Windows.Forms.ToolStripButton();
            this.btnPrint = new System.Windows.Forms.ToolStripButton();
            this.btnFilter = new System.Windows.Forms.ToolStripButton();
            this.lblDGVTitle = new System.Windows.Forms.ToolStripLabel();
            this.DataGridView1 = new System.Windows.Forms.DataGridView();
            this.DataGrid1 = new System.Windows.Forms.DataGrid();
            this.TabPage2 = new System.Windows.Forms.TabPage();
            this.pnlScript = new System.Windows.Forms.Panel();
            this.btnScript = new XPButton();
            this.lblScript = new System.Windows.Forms.Label();
            this.rchScript = new System.Windows.Forms.RichTextBox();
            this.Splitter1 = new System.Windows.Forms.Splitter();
            this.tvwData = new System.Windows.Forms.TreeView();
            this.imgTreeList = new System.Windows.Forms.ImageList(this.components);
            this.pnlRight = new System.Windows.Forms.Panel();
            this.imgList = new System.Windows.Forms.ImageList(this.components);
            this.pnlTop = new System.Windows.Forms.Panel();
            this.tlBtnXML2 = new XPButton();
            this.tlBtnIE = new XPButton();
            this.tlBtnXML = new XPButton();
            this.tlBtnXSD = new XPButton();
            this.tlBtnDTD = new XPButton();
            this.tlBtnSave = new XPButton();
            this.tlBtnDBOpen = new XPButton();
            this.tlBtnFileOpen = new XPButton();
            this.prgrBar = new System.Windows.Forms.ProgressBar();
            this.dlgOpen = new System.Windows.Forms.OpenFileDialog();
            this.dlgSave = new System.Windows.Forms.SaveFileDialog();
            this.lblSource = new System.Windows.Forms.Label();
            this.lblTarget = new System.Windows.Forms.Label();
            this.spltrCenter = new System.Windows.Forms.PictureBox();
            this.lblPrg = new System.Windows.Forms.Label();
            this.PrintDocument1 = new System.Drawing.Printing.PrintDocument();
            this.PrintPreviewDialog1 = new System.Windows.Forms.PrintPreviewDialog();
            this.PrintDialog1 = new System.Windows.Forms.PrintDialog();
            this.PageSetupDialog1 = new System.Windows.Forms.PageSetupDialog();
            this.StatusStrip1 = new System.Windows.Forms.StatusStrip();
            this.lblStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.BindingSource1 = new System.Windows.Forms.BindingSource(this.components);
            this.PrintDocument2 = new System.Drawing.Printing.PrintDocument();
            this.btnSourceTarget = new XPButton();
            this.btnLeft = new XPButton();
            this.btnRght = new XPButton();
            this.MainMenu1.SuspendLayout();
            this.pnlLeft.SuspendLayout();
            this.TabControl1.SuspendLayout();
            this.TabPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.BindingNavigator1)).BeginInit();
            this.BindingNavigator1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DataGridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DataGrid1)).BeginInit();
            this.TabPage2.SuspendLayout();
            this.pnlScript.SuspendLayout();
            this.pnlTop.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.spltrCenter)).BeginInit();
            this.StatusStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.BindingSource1)).BeginInit();
            this.SuspendLayout();
            //
            //MainMenu1
            //
            this.MainMenu1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem1,
            this.ToolStripMenuItem2,
            this.ToolStripMenuItem36,
            this.ToolStripMenuItem3,
            this.ToolStripMenuItem15,
            this.ToolStripMenuItemOracleView});
            this.MainMenu1.Location = new System.Drawing.Point(0, 0);
            this.MainMenu1.Name = "MainMenu1";
            this.MainMenu1.Size = new System.Drawing.Size(884, 24);
            this.MainMenu1.TabIndex = 0;
            //
            //ToolStripMenuItem1
            //
            this.ToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem7,
            this.ToolStripMenuItem30,
            this.ToolStripMenuItem8,
            this.ToolStripMenuItem9,
            this.ToolStripMenuItem10,
            this.ToolStripMenuItem19,
            this.ToolStripMenuItem11,
            this.ToolStripMenuItem12,
            this.ToolStripSeparator2,
            this.tsmnConvertXML,
            this.ToolStripMenuItem22,
            this.ToolStripMenuItem23,
            this.ToolStripMenuItem24,
            this.ToolStripMenuItem25,
            this.ToolStripMenuItem13,
            this.ToolStripMenuItem14});
            this.ToolStripMenuItem1.MergeIndex = 0;
            this.ToolStripMenuItem1.Name = "ToolStripMenuItem1";
            this.ToolStripMenuItem1.Size = new System.Drawing.Size(35, 20);
            this.ToolStripMenuItem1.Text = "File";
            //
            //ToolStripMenuItem7
            //
            this.ToolStripMenuItem7.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem7.Image")));
            this.ToolStripMenuItem7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.ToolStripMenuItem7.MergeIndex = 0;
            this.ToolStripMenuItem7.Name = "ToolStripMenuItem7";
            this.ToolStripMenuItem7.ShortcutKeys = System.Windows.Forms.Keys.F2;
            this.ToolStripMenuItem7.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem7.Text = "Open Data Source";
            //
            //ToolStripMenuItem30
            //
            this.ToolStripMenuItem30.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem30.Image")));
            this.ToolStripMenuItem30.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.ToolStripMenuItem30.MergeIndex = 1;
            this.ToolStripMenuItem30.Name = "ToolStripMenuItem30";
            this.ToolStripMenuItem30.ShortcutKeys = System.Windows.Forms.Keys.F3;
            this.ToolStripMenuItem30.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem30.Text = "Connect to Database";
            //
            //ToolStripMenuItem8
            //
            this.ToolStripMenuItem8.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem8.Image")));
            this.ToolStripMenuItem8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.ToolStripMenuItem8.MergeIndex = 2;
            this.ToolStripMenuItem8.Name = "ToolStripMenuItem8";
            this.ToolStripMenuItem8.ShortcutKeys = System.Windows.Forms.Keys.S | System.Windows.Forms.Keys.Control;
            this.ToolStripMenuItem8.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem8.Text = "Save Output";
            //
            //ToolStripMenuItem9
            //
            this.ToolStripMenuItem9.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem9.Image")));
            this.ToolStripMenuItem9.MergeIndex = 3;
            this.ToolStripMenuItem9.Name = "ToolStripMenuItem9";
            this.ToolStripMenuItem9.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem9.Text = "Create DTD";
            //
            //ToolStripMenuItem10
            //
            this.ToolStripMenuItem10.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem10.Image")));
            this.ToolStripMenuItem10.MergeIndex = 4;
            this.ToolStripMenuItem10.Name = "ToolStripMenuItem10";
            this.ToolStripMenuItem10.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem10.Text = "Create XSD";
            //
            //ToolStripMenuItem19
            //
            this.ToolStripMenuItem19.MergeIndex = 5;
            this.ToolStripMenuItem19.Name = "ToolStripMenuItem19";
            this.ToolStripMenuItem19.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem19.Text = "Create TransX Schema";
            //
            //ToolStripMenuItem11
            //
            this.ToolStripMenuItem11.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem11.Image")));
            this.ToolStripMenuItem11.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.ToolStripMenuItem11.MergeIndex = 6;
            this.ToolStripMenuItem11.Name = "ToolStripMenuItem11";
            this.ToolStripMenuItem11.ShortcutKeys = System.Windows.Forms.Keys.F5;
            this.ToolStripMenuItem11.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem11.Text = "Create XML";
            //
            //ToolStripMenuItem12
            //
            this.ToolStripMenuItem12.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem12.Image")));
            this.ToolStripMenuItem12.MergeIndex = 7;
            this.ToolStripMenuItem12.Name = "ToolStripMenuItem12";
            this.ToolStripMenuItem12.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem12.Text = "IE XML view";
            //
            //ToolStripSeparator2
            //
            this.ToolStripSeparator2.Name = "ToolStripSeparator2";
            this.ToolStripSeparator2.Size = new System.Drawing.Size(199, 6);
            //
            //tsmnConvertXML
            //
            this.tsmnConvertXML.Name = "tsmnConvertXML";
            this.tsmnConvertXML.Size = new System.Drawing.Size(202, 28);
            this.tsmnConvertXML.Text = "Convert XML to ...";
            //
            //ToolStripMenuItem22
            //
            this.ToolStripMenuItem22.MergeIndex = 8;
            this.ToolStripMenuItem22.Name = "ToolStripMenuItem22";
            this.ToolStripMenuItem22.Size = new System.Drawing.Size(199, 6);
            //
            //ToolStripMenuItem23
            //
            this.ToolStripMenuItem23.MergeIndex = 9;
            this.ToolStripMenuItem23.Name = "ToolStripMenuItem23";
            this.ToolStripMenuItem23.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem23.Text = "Page Setup";
            //
            //ToolStripMenuItem24
            //
            this.ToolStripMenuItem24.MergeIndex = 10;
            this.ToolStripMenuItem24.Name = "ToolStripMenuItem24";
            this.ToolStripMenuItem24.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem24.Text = "Print Preview";
            //
            //ToolStripMenuItem25
            //
            this.ToolStripMenuItem25.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem25.Image")));
            this.ToolStripMenuItem25.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.ToolStripMenuItem25.MergeIndex = 11;
            this.ToolStripMenuItem25.Name = "ToolStripMenuItem25";
            this.ToolStripMenuItem25.ShortcutKeys = System.Windows.Forms.Keys.P | System.Windows.Forms.Keys.Control;
            this.ToolStripMenuItem25.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem25.Text = "Print Target";
            //
            //ToolStripMenuItem13
            //
            this.ToolStripMenuItem13.MergeIndex = 12;
            this.ToolStripMenuItem13.Name = "ToolStripMenuItem13";
            this.ToolStripMenuItem13.Size = new System.Drawing.Size(199, 6);
            //
            //ToolStripMenuItem14
            //
            this.ToolStripMenuItem14.MergeIndex = 13;
            this.ToolStripMenuItem14.Name = "ToolStripMenuItem14";
            this.ToolStripMenuItem14.ShortcutKeys = System.Windows.Forms.Keys.F4 | System.Windows.Forms.Keys.Alt;
            this.ToolStripMenuItem14.Size = new System.Drawing.Size(202, 28);
            this.ToolStripMenuItem14.Text = "Exit";
            //
            //ToolStripMenuItem2
            //
            this.ToolStripMenuItem2.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem16,
            this.ToolStripMenuItem17,
            this.ToolStripMenuItem20,
            this.ToolStripMenuItem21,
            this.ToolStripMenuItem18});
            this.ToolStripMenuItem2.MergeIndex = 1;
            this.ToolStripMenuItem2.Name = "ToolStripMenuItem2";
            this.ToolStripMenuItem2.Size = new System.Drawing.Size(44, 20);
            this.ToolStripMenuItem2.Text = "Tools";
            //
            //ToolStripMenuItem16
            //
            this.ToolStripMenuItem16.MergeIndex = 0;
            this.ToolStripMenuItem16.Name = "ToolStripMenuItem16";
            this.ToolStripMenuItem16.Size = new System.Drawing.Size(155, 28);
            this.ToolStripMenuItem16.Text = "XML tags Setup";
            //
            //ToolStripMenuItem17
            //
            this.ToolStripMenuItem17.MergeIndex = 1;
            this.ToolStripMenuItem17.Name = "ToolStripMenuItem17";
            this.ToolStripMenuItem17.Size = new System.Drawing.Size(152, 6);
            //
            //ToolStripMenuItem20
            //
            this.ToolStripMenuItem20.MergeIndex = 2;
            this.ToolStripMenuItem20.Name = "ToolStripMenuItem20";
            this.ToolStripMenuItem20.Size = new System.Drawing.Size(155, 28);
            this.ToolStripMenuItem20.Text = "Micros";
            //
            //ToolStripMenuItem21
            //
            this.ToolStripMenuItem21.MergeIndex = 3;
            this.ToolStripMenuItem21.Name = "ToolStripMenuItem21";
            this.ToolStripMenuItem21.Size = new System.Drawing.Size(152, 6);
            //
            //ToolStripMenuItem18
            //
            this.ToolStripMenuItem18.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem18.Image")));
            this.ToolStripMenuItem18.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.ToolStripMenuItem18.MergeIndex = 4;
            this.ToolStripMenuItem18.Name = "ToolStripMenuItem18";
            this.ToolStripMenuItem18.Size = new System.Drawing.Size(155, 28);
            this.ToolStripMenuItem18.Text = "Options";
            //
            //ToolStripMenuItem36
            //
            this.ToolStripMenuItem36.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.ToolStripMenuItem26 });
            this.ToolStripMenuItem36.MergeIndex = 2;
            this.ToolStripMenuItem36.Name = "ToolStripMenuItem36";
            this.ToolStripMenuItem36.Size = new System.Drawing.Size(57, 20);
            this.ToolStripMenuItem36.Text = "Add-Ins";
            //
            //ToolStripMenuItem26
            //
            this.ToolStripMenuItem26.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem26.Image")));
            this.ToolStripMenuItem26.MergeIndex = 0;
            this.ToolStripMenuItem26.Name = "ToolStripMenuItem26";
            this.ToolStripMenuItem26.Size = new System.Drawing.Size(111, 22);
            this.ToolStripMenuItem26.Text = "XMLFox";
            //
            //ToolStripMenuItem3
            //
            this.ToolStripMenuItem3.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem4,
            this.ToolStripMenuItem5,
            this.ToolStripMenuItem28,
            this.ToolStripMenuItem27,
            this.ToolStripMenuItem6});
            this.ToolStripMenuItem3.MergeIndex = 3;
            this.ToolStripMenuItem3.Name = "ToolStripMenuItem3";
            this.ToolStripMenuItem3.Size = new System.Drawing.Size(40, 20);
            this.ToolStripMenuItem3.Text = "Help";
            //
            //ToolStripMenuItem4
            //
            this.ToolStripMenuItem4.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem4.Image")));
            this.ToolStripMenuItem4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.ToolStripMenuItem4.MergeIndex = 0;
            this.ToolStripMenuItem4.Name = "ToolStripMenuItem4";
            this.ToolStripMenuItem4.ShortcutKeys = System.Windows.Forms.Keys.F1;
            this.ToolStripMenuItem4.Size = new System.Drawing.Size(200, 22);
            this.ToolStripMenuItem4.Text = "Help";
            //
            //ToolStripMenuItem5
            //
            this.ToolStripMenuItem5.MergeIndex = 1;
            this.ToolStripMenuItem5.Name = "ToolStripMenuItem5";
            this.ToolStripMenuItem5.Size = new System.Drawing.Size(197, 6);
            //
            //ToolStripMenuItem28
            //
            this.ToolStripMenuItem28.Checked = true;
            this.ToolStripMenuItem28.CheckOnClick = true;
            this.ToolStripMenuItem28.CheckState = System.Windows.Forms.CheckState.Checked;
            this.ToolStripMenuItem28.Name = "ToolStripMenuItem28";
            this.ToolStripMenuItem28.Size = new System.Drawing.Size(200, 22);
            this.ToolStripMenuItem28.Text = "Show Welcome on Startup";
            //
            //ToolStripMenuItem27
            //
            this.ToolStripMenuItem27.Name = "ToolStripMenuItem27";
            this.ToolStripMenuItem27.Size = new System.Drawing.Size(200, 22);
            this.ToolStripMenuItem27.Text = "XML Converter on Web";
            //
            //ToolStripMenuItem6
            //
            this.ToolStripMenuItem6.Image = ((System.Drawing.Image)(resources.GetObject("ToolStripMenuItem6.Image")));
            this.ToolStripMenuItem6.MergeIndex = 2;
            this.ToolStripMenuItem6.Name = "ToolStripMenuItem6";
            this.ToolStripMenuItem6.Size = new System.Drawing.Size(200, 22);
            this.ToolStripMenuItem6.Text = "About XML Converter";
            //
            //ToolStripMenuItem15
            //
            this.ToolStripMenuItem15.MergeIndex = 4;
            this.ToolStripMenuItem15.Name = "ToolStripMenuItem15";
            this.ToolStripMenuItem15.Size = new System.Drawing.Size(121, 20);
            this.ToolStripMenuItem15.Text = "Identify Secure Code";
            //
            //ToolStripMenuItemOracleView
            //
            this.ToolStripMenuItemOracleView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuCreateTable,
            this.mnuDeleteTable,
            this.ToolStripMenuItem37,
            this.mnuCreateView,
            this.mnuDeleteView,
            this.ToolStripMenuItem40,
            this.mnuCreateProc,
            this.mnuDeleteProc,
            this.ToolStripMenuItem39,
            this.mnuCreateFunction,
            this.mnuDeleteFunction,
            this.ToolStripMenuItem43,
            this.mnuCreatePackage,
            this.mnuDeletePackage,
            this.ToolStripMenuItem46,
            this.mnuCreateTrigger,
            this.mnuDeleteTrigger});
            this.ToolStripMenuItemOracleView.MergeIndex = 5;
            this.ToolStripMenuItemOracleView.Name = "ToolStripMenuItemOracleView";
            this.ToolStripMenuItemOracleView.Size = new System.Drawing.Size(77, 20);
            this.ToolStripMenuItemOracleView.Text = "OracleViews";
            this.ToolStripMenuItemOracleView.Visible = false;
            //
            //mnuCreateTable
            //
            this.mnuCreateTable.MergeIndex = 0;
            this.mnuCreateTable.Name = "mnuCreateTable";
            this.mnuCreateTable.Size = new System.Drawing.Size(159, 22);
            this.mnuCreateTable.Text = "Create Table";
            //
            //mnuDeleteTable
            //
            this.mnuDeleteTable.MergeIndex = 1;
            this.mnuDeleteTable.Name = "mnuDeleteTable";
            this.mnuDeleteTable.Size = new System.Drawing.Size(159, 22);
            this.mnuDeleteTable.Text = "Delete Table";
            //
            //ToolStripMenuItem37
            //
            this.ToolStripMenuItem37.MergeIndex = 2;
            this.ToolStripMenuItem37.Name = "ToolStripMenuItem37";
            this.ToolStripMenuItem37.Size = new System.Drawing.Size(156, 6);
            //
            //mnuCreateView
            //
            this.mnuCreateView.MergeIndex = 3;
            this.mnuCreateView.Name = "mnuCreateView";
            this.mnuCreateView.Size = new System.Drawing.Size(159, 22);
            this.mnuCreateView.Text = "Create View";
            //
            //mnuDeleteView
            //
            this.mnuDeleteView.MergeIndex = 4;
            this.mnuDeleteView.Name = "mnuDeleteView";
            this.mnuDeleteView.Size = new System.Drawing.Size(159, 22);
            this.mnuDeleteView.Text = "Delete View";
            //
            //ToolStripMenuItem40
            //
            this.ToolStripMenuItem40.MergeIndex = 5;
            this.ToolStripMenuItem40.Name = "ToolStripMenuItem40";
            this.ToolStripMenuItem40.Size = new System.Drawing.Size(156, 6);
            //
            //mnuCreateProc
            //
            this.mnuCreateProc.MergeIndex = 6;
            this.mnuCreateProc.Name = "mnuCreateProc";
            this.mnuCreateProc.Size = new System.Drawing.Size(159, 22);
            this.mnuCreateProc.Text = "Create Procedure";
            //
            //mnuDeleteProc
            //
            this.mnuDeleteProc.MergeIndex = 7;
            this.mnuDeleteProc.Name = "mnuDeleteProc";
            this.mnuDeleteProc.Size = new System.Drawing.Size(159, 22);
            this.mnuDeleteProc.Text = "Delete Procedure";
            //
            //ToolStripMenuItem39
            //
            this.ToolStripMenuItem39.MergeIndex = 8;
            this.ToolStripMenuItem39.Name = "ToolStripMenuItem39";
            this.ToolStripMenuItem39.Size = new System.Drawing.Size(156, 6);
            //
            //mnuCreateFunction
            //
            this.mnuCreateFunction.MergeIndex = 9;
            this.mnuCreateFunction.Name = "mnuCreateFunction";
            this.mnuCreateFunction.Size = new System.Drawing.Size(159, 22);
            this.mnuCreateFunction.Text = "Create Function";
            //
            //mnuDeleteFunction
            //
            this.mnuDeleteFunction.MergeIndex = 10;
            this.mnuDeleteFunction.Name = "mnuDeleteFunction";
            this.mnuDeleteFunction.Size = new System.Drawing.Size(159, 22);
            this.mnuDeleteFunction.Text = "Delete Function";
            //
            //ToolStripMenuItem43
            //
            this.ToolStripMenuItem43.MergeIndex = 11;
            this.ToolStripMenuItem43.Name = "ToolStripMenuItem43";
            this.ToolStripMenuItem43.Size = new System.Drawing.Size(156, 6);
            //
            //mnuCreatePackage
            //
            this.mnuCreatePackage.MergeIndex = 12;
            this.mnuCreatePackage.Name = "mnuCreatePackage";
            this.mnuCreatePackage.Size = new System.Drawing.Size(159, 22);
            this.mnuCreatePackage.Text = "Create Package";
            //
            //mnuDeletePackage
            //
            this.mnuDeletePackage.MergeIndex = 13;
            this.mnuDeletePackage.Name = "mnuDeletePackage";
            this.mnuDeletePackage.Size = new System.Drawing.Size(159, 22);
            this.mnuDeletePackage.Text = "Delete Package";
            //
            //ToolStripMenuItem46
            //
            this.ToolStripMenuItem46.MergeIndex = 14;
            this.ToolStripMenuItem46.Name = "ToolStripMenuItem46";
            this.ToolStripMenuItem46.Size = new System.Drawing.Size(156, 6);
            //
            //mnuCreateTrigger
            //
            this.mnuCreateTrigger.MergeIndex = 15;
            this.mnuCreateTrigger.Name = "mnuCreateTrigger";
            this.mnuCreateTrigger.Size = new System.Drawing.Size(159, 22);
            this.mnuCreateTrigger.Text = "Create Trigger";
            //
            //mnuDeleteTrigger
            //
            this.mnuDeleteTrigger.MergeIndex = 16;
            this.mnuDeleteTrigger.Name = "mnuDeleteTrigger";
            this.mnuDeleteTrigger.Size = new System.Drawing.Size(159, 22);
            this.mnuDeleteTrigger.Text = "Delete Trigger";
            //
            //pnlLeft
            //
            this.pnlLeft.Anchor = (AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.pnlLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pnlLeft.Controls.Add(this.lblOpenTable);
            this.pnlLeft.Controls.Add(this.TabControl1);
            this.pnlLeft.Controls.Add(this.Splitter1);
            this.pnlLeft.Controls.Add(this.tvwData);
            this.pnlLeft.Location = new System.Drawing.Point(0, 119);
            this.pnlLeft.Name = "pnlLeft";
            this.pnlLeft.Size = new System.Drawing.Size(585, 265);
            this.pnlLeft.TabIndex = 1;
            //
            //lblOpenTable
            //
            this.lblOpenTable.AutoSize = true;
            this.lblOpenTable.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, (byte)0);
            this.lblOpenTable.ForeColor = System.Drawing.SystemColors.GradientActiveCaption;
            this.lblOpenTable.Location = new System.Drawing.Point(109, 44);
            this.lblOpenTable.Name = "lblOpenTable";
            this.lblOpenTable.Size = new System.Drawing.Size(174, 16);
            this.lblOpenTable.TabIndex = 6;
            this.lblOpenTable.Text = "Table opening. Please wait...";
            this.lblOpenTable.Visible = false;
            //
            //TabControl1
            //
            this.TabControl1.Controls.Add(this.TabPage1);
            this.TabControl1.Controls.Add(this.TabPage2);
            this.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TabControl1.ItemSize = new System.Drawing.Size(20, 12);
            this.TabControl1.Location = new System.Drawing.Point(171, 0);
            this.TabControl1.Name = "TabControl1";
            this.TabControl1.Padding = new System.Drawing.Point(20, 2);
            this.TabControl1.SelectedIndex = 0;
            this.TabControl1.Size = new System.Drawing.Size(410, 261);
            this.TabControl1.TabIndex = 3;
            //
            //TabPage1
            //
            this.TabPage1.Controls.Add(this.BindingNavigator1);
            this.TabPage1.Controls.Add(this.DataGridView1);
            this.TabPage1.Controls.Add(this.DataGrid1);
            this.TabPage1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, (byte)0);
            this.TabPage1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.TabPage1.Location = new System.Drawing.Point(4, 16);
            this.TabPage1.Name = "TabPage1";
            this.TabPage1.Size = new System.Drawing.Size(402, 241);
            this.TabPage1.TabIndex = 0;
            this.TabPage1.Text = "Data";
            //
            //BindingNavigator1
            //
            this.BindingNavigator1.AddNewItem = this.BindingNavigatorAddNewItem;
            this.BindingNavigator1.CountItem = this.BindingNavigatorCountItem;
            this.BindingNavigator1.DeleteItem = this.BindingNavigatorDeleteItem;
            this.BindingNavigator1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.BindingNavigatorMoveFirstItem,
            this.BindingNavigatorMovePreviousItem,
            this.BindingNavigatorSeparator,
            this.BindingNavigatorPositionItem,
            this.BindingNavigatorCountItem,
            this.BindingNavigatorSeparator1,
            this.BindingNavigatorMoveNextItem,
            this.BindingNavigatorMoveLastItem,
            this.BindingNavigatorSeparator2,
            this.BindingNavigatorAddNewItem,
            this.BindingNavigatorDeleteItem,
            this.ToolStripSeparator1,
            this.btnOptions,
            this.btnPrint,
            this.btnFilter,
            this.lblDGVTitle});
            this.BindingNavigator1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
            this.BindingNavigator1.Location = new System.Drawing.Point(0, 0);
            this.BindingNavigator1.MoveFirstItem = this.BindingNavigatorMoveFirstItem;
            this.BindingNavigator1.MoveLastItem = this.BindingNavigatorMoveLastItem;
            this.BindingNavigator1.MoveNextItem = this.BindingNavigatorMoveNextItem;
            this.BindingNavigator1.MovePreviousItem = this.BindingNavigatorMovePreviousItem;
            this.BindingNavigator1.Name = "BindingNavigator1";
            this.BindingNavigator1.PositionItem = this.BindingNavigatorPositionItem;
            this.BindingNavigator1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.BindingNavigator1.Size = new System.Drawing.Size(402, 25);
            this.BindingNavigator1.TabIndex = 5;
            this.BindingNavigator1.Text = "BindingNavigator1";
            //
            //BindingNavigatorAddNewItem
            //
            this.BindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.BindingNavigatorAddNewItem.Image = ((System.Drawing.Image)(resources.GetObject("BindingNavigatorAddNewItem.Image")));
            this.BindingNavigatorAddNewItem.Name = "BindingNavigatorAddNewItem";
            this.BindingNavigatorAddNewItem.RightToLeftAutoMirrorImage = true;
            this.BindingNavigatorAddNewItem.Size = new System.Drawing.Size(23, 22);
            this.BindingNavigatorAddNewItem.Text = "Add new";
            //
            //BindingNavigatorCountItem
            //
            this.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem";
            this.BindingNavigatorCountItem.Size = new System.Drawing.Size(36, 22);
            this.BindingNavigatorCountItem.Text = "of {0}";
            this.BindingNavigatorCountItem.ToolTipText = "Total number of items";
            //
            //BindingNavigatorDeleteItem
            //
            this.BindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.BindingNavigatorDeleteItem.Image = ((System.Drawing.Image)(resources.GetObject("BindingNavigatorDeleteItem.Image")));
            this.BindingNavigatorDeleteItem.Name = "BindingNavigatorDeleteItem";
            this.BindingNavigatorDeleteItem.RightToLeftAutoMirrorImage = true;
            this.BindingNavigatorDeleteItem.Size = new System.Drawing.Size(23, 22);
            this.BindingNavigatorDeleteItem.Text = "Delete";
            //
            //BindingNavigatorMoveFirstItem
            //
            this.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.BindingNavigatorMoveFirstItem.Image = ((System.Drawing.Image)(resources.GetObject("BindingNavigatorMoveFirstItem.Image")));
            this.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem";
            this.BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = true;
            this.BindingNavigatorMoveFirstItem.Size = new System.Drawing.Size(23, 22);
            this.BindingNavigatorMoveFirstItem.Text = "Move first";
            //
            //BindingNavigatorMovePreviousItem
            //
            this.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.BindingNavigatorMovePreviousItem.Image = ((System.Drawing.Image)(resources.GetObject("BindingNavigatorMovePreviousItem.Image")));
            this.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem";
            this.BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = true;
            this.BindingNavigatorMovePreviousItem.Size = new System.Drawing.Size(23, 22);
            this.BindingNavigatorMovePreviousItem.Text = "Move previous";
            //
            //BindingNavigatorSeparator
            //
            this.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator";
            this.BindingNavigatorSeparator.Size = new System.Drawing.Size(6, 25);
            //
            //BindingNavigatorPositionItem
            //
            this.BindingNavigatorPositionItem.AccessibleName = "Position";
            this.BindingNavigatorPositionItem.AutoSize = false;
            this.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem";
            this.BindingNavigatorPositionItem.Size = new System.Drawing.Size(50, 21);
            this.BindingNavigatorPositionItem.Text = "0";
            this.BindingNavigatorPositionItem.ToolTipText = "Current position";
            //
            //BindingNavigatorSeparator1
            //
            this.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1";
            this.BindingNavigatorSeparator1.Size = new System.Drawing.Size(6, 25);
            //
            //BindingNavigatorMoveNextItem
            //
            this.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.BindingNavigatorMoveNextItem.Image = ((System.Drawing.Image)(resources.GetObject("BindingNavigatorMoveNextItem.Image")));
            this.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem";
            this.BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = true;
            this.BindingNavigatorMoveNextItem.Size = new System.Drawing.Size(23, 22);
            this.BindingNavigatorMoveNextItem.Text = "Move next";
            //
            //BindingNavigatorMoveLastItem
            //
            this.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.BindingNavigatorMoveLastItem.Image = ((System.Drawing.Image)(resources.GetObject("BindingNavigatorMoveLastItem.Image")));
            this.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem";
            this.BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = true;
            this.BindingNavigatorMoveLastItem.Size = new System.Drawing.Size(23, 22);
            this.BindingNavigatorMoveLastItem.Text = "Move last";
            //
            //BindingNavigatorSeparator2
            //
            this.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2";
            this.BindingNavigatorSeparator2.Size = new System.Drawing.Size(6, 25);
            //
            //ToolStripSeparator1
            //
            this.ToolStripSeparator1.Name = "ToolStripSeparator1";
            this.ToolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            //
            //btnOptions
            //
            this.btnOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnOptions.Image = (System.Drawing.Image)resources.GetObject("btnOptions.Image");
            this.btnOptions.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnOptions.Name = "btnOptions";
            this.btnOptions.Size = new System.Drawing.Size(23, 22);
            this.btnOptions.Text = "ToolStripButton1";
            this.btnOptions.ToolTipText = "Preferences";
            //
            //btnPrint
            //
            this.btnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnPrint.Image = (System.Drawing.Image)resources.GetObject("btnPrint.Image");
            this.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new System.Drawing.Size(23, 22);
            this.btnPrint.Text = "ToolStripButton1";
            this.btnPrint.ToolTipText = "Print";
            //
            //btnFilter
            //
            this.btnFilter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnFilter.Image = (System.Drawing.Image)resources.GetObject("btnFilter.Image");
            this.btnFilter.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnFilter.Name = "btnFilter";
            this.btnFilter.Size = new System.Drawing.Size(23, 22);
            this.btnFilter.Text = "ToolStripButton1";
            this.btnFilter.ToolTipText = "Filter records";
            //
            //lblDGVTitle
            //
            this.lblDGVTitle.ForeColor = System.Drawing.SystemColors.Highlight;
            this.lblDGVTitle.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline;
            this.lblDGVTitle.Name = "lblDGVTitle";
            this.lblDGVTitle.Size = new System.Drawing.Size(0, 22);
            this.lblDGVTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //DataGridView1
            //
            this.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.DataGridView1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.DataGridView1.Location = new System.Drawing.Point(0, 28);
            this.DataGridView1.Name = "DataGridView1";
            this.DataGridView1.Size = new System.Drawing.Size(402, 213);
            this.DataGridView1.MinimumSize = new System.Drawing.Size(61, 0); // Mono's DataGridView throws painting itself narrower than its row headers (a splitter drag far left)
            this.DataGridView1.TabIndex = 4;
            //
            //DataGrid1
            //
            this.DataGrid1.DataMember = "";
            this.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText;
            this.DataGrid1.Location = new System.Drawing.Point(79, 88);
            this.DataGrid1.Name = "DataGrid1";
            this.DataGrid1.PreferredColumnWidth = 65;
            this.DataGrid1.PreferredRowHeight = 10;
            this.DataGrid1.RowHeaderWidth = 10;
            this.DataGrid1.Size = new System.Drawing.Size(75, 64);
            this.DataGrid1.TabIndex = 3;
            this.DataGrid1.Visible = false;
            //
            //TabPage2
            //
            this.TabPage2.Controls.Add(this.pnlScript);
            this.TabPage2.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, (byte)0);
            this.TabPage2.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.TabPage2.Location = new System.Drawing.Point(4, 16);
            this.TabPage2.Name = "TabPage2";
            this.TabPage2.Size = new System.Drawing.Size(402, 241);
            this.TabPage2.TabIndex = 1;
            this.TabPage2.Text = "Script";
            //
            //pnlScript
            //
            this.pnlScript.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pnlScript.Controls.Add(this.btnScript);
            this.pnlScript.Controls.Add(this.lblScript);
            this.pnlScript.Controls.Add(this.rchScript);
            this.pnlScript.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlScript.Location = new System.Drawing.Point(0, 0);
            this.pnlScript.Name = "pnlScript";
            this.pnlScript.Size = new System.Drawing.Size(402, 241);
            this.pnlScript.TabIndex = 0;
            this.pnlScript.Visible = false;
            //
            //btnScript
            //
            this.btnScript.Anchor = (AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.btnScript.BackColor = System.Drawing.SystemColors.Window;
            this.btnScript.ButtonTipText = "";
            this.btnScript.DialogResult = System.Windows.Forms.DialogResult.None;
            this.btnScript.Image = null;
            this.btnScript.ImageAlign = XPButton.ImageAligns.Left;
            this.btnScript.Location = new System.Drawing.Point(342, 3);
            this.btnScript.Name = "btnScript";
            this.btnScript.Size = new System.Drawing.Size(47, 18);
            this.btnScript.TabIndex = 3;
            this.btnScript.Text = "Save";
            this.btnScript.Visible = false;
            //
            //lblScript
            //
            this.lblScript.BackColor = System.Drawing.Color.SlateBlue;
            this.lblScript.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblScript.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, GraphicsUnit.Point, (byte)0);
            this.lblScript.ForeColor = System.Drawing.Color.LemonChiffon;
            this.lblScript.Location = new System.Drawing.Point(0, 0);
            this.lblScript.Name = "lblScript";
            this.lblScript.Size = new System.Drawing.Size(398, 23);
            this.lblScript.TabIndex = 2;
            this.lblScript.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            //
            //rchScript
            //
            this.rchScript.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.rchScript.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.rchScript.Location = new System.Drawing.Point(0, -17);
            this.rchScript.Name = "rchScript";
            this.rchScript.Size = new System.Drawing.Size(398, 254);
            this.rchScript.TabIndex = 1;
            this.rchScript.Text = "";
            //
            //Splitter1
            //
            this.Splitter1.Location = new System.Drawing.Point(169, 0);
            this.Splitter1.Name = "Splitter1";
            this.Splitter1.Size = new System.Drawing.Size(2, 261);
            this.Splitter1.TabIndex = 2;
            this.Splitter1.TabStop = false;
            //
            //tvwData
            //
            this.tvwData.CheckBoxes = true;
            this.tvwData.Dock = System.Windows.Forms.DockStyle.Left;
            this.tvwData.FullRowSelect = true;
            this.tvwData.ImageIndex = 0;
            this.tvwData.ImageList = this.imgTreeList;
            this.tvwData.Indent = 16;
            this.tvwData.Location = new System.Drawing.Point(0, 0);
            this.tvwData.Name = "tvwData";
            this.tvwData.SelectedImageIndex = 0;
            this.tvwData.Size = new System.Drawing.Size(169, 261);
            this.tvwData.TabIndex = 0;

            this.imgTreeList.ImageStream = (System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgTreeList.ImageStream"));
            this.imgTreeList.TransparentColor = System.Drawing.Color.Transparent;
            //
            //pnlRight
            //
            this.pnlRight.Anchor = (AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.pnlRight.Location = new System.Drawing.Point(589, 110);
            this.pnlRight.Name = "pnlRight";
            this.pnlRight.Size = new System.Drawing.Size(275, 259);
            this.pnlRight.TabIndex = 2;
            //
            //imgList
            //
            this.imgList.ImageStream = (System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgList.ImageStream"));
            this.imgList.TransparentColor = System.Drawing.Color.Transparent;
            //
            //pnlTop
            //
            this.pnlTop.BackColor = System.Drawing.Color.FloralWhite;
            this.pnlTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pnlTop.Controls.Add(this.tlBtnXML2);
            this.pnlTop.Controls.Add(this.tlBtnIE);
            this.pnlTop.Controls.Add(this.tlBtnXML);
            this.pnlTop.Controls.Add(this.tlBtnXSD);
            this.pnlTop.Controls.Add(this.tlBtnDTD);
            this.pnlTop.Controls.Add(this.tlBtnSave);
            this.pnlTop.Controls.Add(this.tlBtnDBOpen);
            this.pnlTop.Controls.Add(this.tlBtnFileOpen);
            this.pnlTop.Controls.Add(this.prgrBar);
            this.pnlTop.Location = new System.Drawing.Point(0, 27);
            this.pnlTop.Name = "pnlTop";
            this.pnlTop.Size = new System.Drawing.Size(723, 45);
            this.pnlTop.TabIndex = 3;
            //
            //tlBtnXML2
            //
            this.tlBtnXML2.BackColor = System.Drawing.SystemColors.Window;
            this.tlBtnXML2.ButtonTipText = "Convert XML to...";
            this.tlBtnXML2.DialogResult = System.Windows.Forms.DialogResult.None;
            this.tlBtnXML2.Image = (System.Drawing.Image)resources.GetObject("tlBtnXML2.Image");
            this.tlBtnXML2.ImageAlign = XPButton.ImageAligns.Left;
            this.tlBtnXML2.Location = new System.Drawing.Point(485, 0);
            this.tlBtnXML2.Name = "tlBtnXML2";
            this.tlBtnXML2.Size = new System.Drawing.Size(41, 40);
            this.tlBtnXML2.TabIndex = 7;
            //
            //tlBtnIE
            //
            this.tlBtnIE.BackColor = System.Drawing.SystemColors.Window;
            this.tlBtnIE.ButtonTipText = "IE result view";
            this.tlBtnIE.DialogResult = System.Windows.Forms.DialogResult.None;
            this.tlBtnIE.Image = (System.Drawing.Image)resources.GetObject("tlBtnIE.Image");
            this.tlBtnIE.ImageAlign = XPButton.ImageAligns.Left;
            this.tlBtnIE.Location = new System.Drawing.Point(445, 0);
            this.tlBtnIE.Name = "tlBtnIE";
            this.tlBtnIE.Size = new System.Drawing.Size(41, 40);
            this.tlBtnIE.TabIndex = 6;
            //
            //tlBtnXML
            //
            this.tlBtnXML.BackColor = System.Drawing.SystemColors.Window;
            this.tlBtnXML.ButtonTipText = "Create XML";
            this.tlBtnXML.DialogResult = System.Windows.Forms.DialogResult.None;
            this.tlBtnXML.Image = (System.Drawing.Image)resources.GetObject("tlBtnXML.Image");
            this.tlBtnXML.ImageAlign = XPButton.ImageAligns.Left;
            this.tlBtnXML.Location = new System.Drawing.Point(406, 0);
            this.tlBtnXML.Name = "tlBtnXML";
            this.tlBtnXML.Size = new System.Drawing.Size(40, 40);
            this.tlBtnXML.TabIndex = 5;
            //
            //tlBtnXSD
            //
            this.tlBtnXSD.BackColor = System.Drawing.SystemColors.Window;
            this.tlBtnXSD.ButtonTipText = "Create XSD Schema";
            this.tlBtnXSD.DialogResult = System.Windows.Forms.DialogResult.None;
            this.tlBtnXSD.Image = (System.Drawing.Image)resources.GetObject("tlBtnXSD.Image");
            this.tlBtnXSD.ImageAlign = XPButton.ImageAligns.Left;
            this.tlBtnXSD.Location = new System.Drawing.Point(367, 0);
            this.tlBtnXSD.Name = "tlBtnXSD";
            this.tlBtnXSD.Size = new System.Drawing.Size(40, 40);
            this.tlBtnXSD.TabIndex = 4;
            //
            //tlBtnDTD
            //
            this.tlBtnDTD.BackColor = System.Drawing.SystemColors.Window;
            this.tlBtnDTD.ButtonTipText = "Create DTD";
            this.tlBtnDTD.DialogResult = System.Windows.Forms.DialogResult.None;
            this.tlBtnDTD.Image = (System.Drawing.Image)resources.GetObject("tlBtnDTD.Image");
            this.tlBtnDTD.ImageAlign = XPButton.ImageAligns.Left;
            this.tlBtnDTD.Location = new System.Drawing.Point(328, 0);
            this.tlBtnDTD.Name = "tlBtnDTD";
            this.tlBtnDTD.Size = new System.Drawing.Size(40, 40);
            this.tlBtnDTD.TabIndex = 3;
            //
            //tlBtnSave
            //
            this.tlBtnSave.BackColor = System.Drawing.SystemColors.Window;
            this.tlBtnSave.ButtonTipText = "";
            this.tlBtnSave.DialogResult = System.Windows.Forms.DialogResult.None;
            this.tlBtnSave.Font = new System.Drawing.Font("Arial", 6.75F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, (byte)0);
            this.tlBtnSave.Image = (System.Drawing.Image)resources.GetObject("tlBtnSave.Image");
            this.tlBtnSave.ImageAlign = XPButton.ImageAligns.Left;
            this.tlBtnSave.Location = new System.Drawing.Point(220, 0);
            this.tlBtnSave.Name = "tlBtnSave";
            this.tlBtnSave.Size = new System.Drawing.Size(109, 40);
            this.tlBtnSave.TabIndex = 2;
            this.tlBtnSave.Text = "Save Target";
            //
            //tlBtnDBOpen
            //
            this.tlBtnDBOpen.BackColor = System.Drawing.SystemColors.Window;
            this.tlBtnDBOpen.ButtonTipText = "";
            this.tlBtnDBOpen.DialogResult = System.Windows.Forms.DialogResult.None;
            this.tlBtnDBOpen.Font = new System.Drawing.Font("Arial", 6.75F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, (byte)0);
            this.tlBtnDBOpen.Image = (System.Drawing.Image)resources.GetObject("tlBtnDBOpen.Image");
            this.tlBtnDBOpen.ImageAlign = XPButton.ImageAligns.Left;
            this.tlBtnDBOpen.Location = new System.Drawing.Point(112, 0);
            this.tlBtnDBOpen.Name = "tlBtnDBOpen";
            this.tlBtnDBOpen.Size = new System.Drawing.Size(109, 40);
            this.tlBtnDBOpen.TabIndex = 1;
            this.tlBtnDBOpen.Text = "Connect DB";
            //
            //tlBtnFileOpen
            //
            this.tlBtnFileOpen.BackColor = System.Drawing.SystemColors.Window;
            this.tlBtnFileOpen.ButtonTipText = "";
            this.tlBtnFileOpen.DialogResult = System.Windows.Forms.DialogResult.None;
            this.tlBtnFileOpen.Font = new System.Drawing.Font("Arial", 6.75F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, (byte)0);
            this.tlBtnFileOpen.Image = (System.Drawing.Image)resources.GetObject("tlBtnFileOpen.Image");
            this.tlBtnFileOpen.ImageAlign = XPButton.ImageAligns.Left;
            this.tlBtnFileOpen.Location = new System.Drawing.Point(0, 0);
            this.tlBtnFileOpen.Name = "tlBtnFileOpen";
            this.tlBtnFileOpen.Size = new System.Drawing.Size(113, 40);
            this.tlBtnFileOpen.TabIndex = 0;
            this.tlBtnFileOpen.Text = "Open Source";
            //
            //prgrBar
            //
            this.prgrBar.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.prgrBar.Location = new System.Drawing.Point(488, 11);
            this.prgrBar.Name = "prgrBar";
            this.prgrBar.Size = new System.Drawing.Size(223, 18);
            this.prgrBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            this.prgrBar.Step = 1;
            this.prgrBar.TabIndex = 1;
            this.prgrBar.Visible = false;
            //
            //dlgSave
            //
            this.dlgSave.FileName = "doc1";
            //
            //lblSource
            //
            this.lblSource.BackColor = System.Drawing.SystemColors.Control;
            this.lblSource.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, GraphicsUnit.Point, (byte)204);
            this.lblSource.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.lblSource.Location = new System.Drawing.Point(4, 72);
            this.lblSource.Name = "lblSource";
            this.lblSource.Size = new System.Drawing.Size(348, 15);
            this.lblSource.TabIndex = 4;
            this.lblSource.Text = "Source";
            this.lblSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //lblTarget
            //
            this.lblTarget.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, GraphicsUnit.Point, (byte)204);
            this.lblTarget.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.lblTarget.Location = new System.Drawing.Point(373, 72);
            this.lblTarget.Name = "lblTarget";
            this.lblTarget.Size = new System.Drawing.Size(320, 16);
            this.lblTarget.TabIndex = 5;
            this.lblTarget.Text = "Target";
            this.lblTarget.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //spltrCenter
            //
            this.spltrCenter.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.spltrCenter.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.spltrCenter.Cursor = System.Windows.Forms.Cursors.VSplit;
            this.spltrCenter.Location = new System.Drawing.Point(439, 109);
            this.spltrCenter.Name = "spltrCenter";
            this.spltrCenter.Size = new System.Drawing.Size(2, 263);
            this.spltrCenter.TabIndex = 6;
            this.spltrCenter.TabStop = false;
            //
            //lblPrg
            //
            this.lblPrg.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.lblPrg.BackColor = System.Drawing.Color.FloralWhite;
            this.lblPrg.Font = new System.Drawing.Font("Arial", 6.75F, System.Drawing.FontStyle.Bold, GraphicsUnit.Point, (byte)204);
            this.lblPrg.ForeColor = System.Drawing.SystemColors.GradientInactiveCaption;
            this.lblPrg.Location = new System.Drawing.Point(660, 40);
            this.lblPrg.Name = "lblPrg";
            this.lblPrg.Size = new System.Drawing.Size(32, 12);
            this.lblPrg.TabIndex = 7;
            this.lblPrg.Visible = false;
            //
            //PrintPreviewDialog1
            //
            this.PrintPreviewDialog1.AutoScrollMargin = new System.Drawing.Size(0, 0);
            this.PrintPreviewDialog1.AutoScrollMinSize = new System.Drawing.Size(0, 0);
            this.PrintPreviewDialog1.ClientSize = new System.Drawing.Size(400, 300);
            this.PrintPreviewDialog1.Document = this.PrintDocument1;
            this.PrintPreviewDialog1.Enabled = true;
            this.PrintPreviewDialog1.Icon = (System.Drawing.Icon)resources.GetObject("PrintPreviewDialog1.Icon");
            this.PrintPreviewDialog1.Name = "PrintPreviewDialog1";
            this.PrintPreviewDialog1.Visible = false;
            //
            //PrintDialog1
            //
            this.PrintDialog1.Document = this.PrintDocument1;
            //
            //PageSetupDialog1
            //
            this.PageSetupDialog1.Document = this.PrintDocument1;
            //
            //StatusStrip1
            //
            this.StatusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.lblStatus });
            this.StatusStrip1.Location = new System.Drawing.Point(0, 362);
            this.StatusStrip1.Name = "StatusStrip1";
            this.StatusStrip1.Size = new System.Drawing.Size(884, 22);
            this.StatusStrip1.TabIndex = 10;
            this.StatusStrip1.Text = "StatusStrip1";
            //
            //lblStatus
            //
            this.lblStatus.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(111, 17);
            this.lblStatus.Text = "ToolStripStatusLabel1";
            //
            //btnSourceTarget
            //
            this.btnSourceTarget.BackColor = System.Drawing.SystemColors.Window;
            this.btnSourceTarget.ButtonTipText = "";
            this.btnSourceTarget.DialogResult = System.Windows.Forms.DialogResult.None;
            this.btnSourceTarget.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, (byte)0);
            this.btnSourceTarget.ForeColor = System.Drawing.SystemColors.ActiveCaption;
            this.btnSourceTarget.Image = (System.Drawing.Image)resources.GetObject("btnSourceTarget.Image");
            this.btnSourceTarget.ImageAlign = XPButton.ImageAligns.Left;
            this.btnSourceTarget.Location = new System.Drawing.Point(0, 338);
            this.btnSourceTarget.Name = "btnSourceTarget";
            this.btnSourceTarget.Size = new System.Drawing.Size(85, 21);
            this.btnSourceTarget.TabIndex = 9;
            this.btnSourceTarget.Text = "Source";
            //
            //btnLeft
            //
            this.btnLeft.BackColor = System.Drawing.SystemColors.Window;
            this.btnLeft.ButtonTipText = "Toggle Source";
            this.btnLeft.DialogResult = System.Windows.Forms.DialogResult.None;
            this.btnLeft.Image = (System.Drawing.Image)resources.GetObject("btnLeft.Image");
            this.btnLeft.ImageAlign = XPButton.ImageAligns.Left;
            this.btnLeft.Location = new System.Drawing.Point(338, 70);
            this.btnLeft.Name = "btnLeft";
            this.btnLeft.Size = new System.Drawing.Size(18, 18);
            this.btnLeft.TabIndex = 8;
            //
            //btnRght
            //
            this.btnRght.BackColor = System.Drawing.SystemColors.Window;
            this.btnRght.ButtonTipText = "Toggle Target";
            this.btnRght.DialogResult = System.Windows.Forms.DialogResult.None;
            this.btnRght.Image = (System.Drawing.Image)resources.GetObject("btnRght.Image");
            this.btnRght.ImageAlign = XPButton.ImageAligns.Left;
            this.btnRght.Location = new System.Drawing.Point(456, 70);
            this.btnRght.Name = "btnRght";
            this.btnRght.Size = new System.Drawing.Size(17, 18);
            this.btnRght.TabIndex = 8;
            //
            //frmMain
            //
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(884, 384);
            this.Controls.Add(this.StatusStrip1);
            this.Controls.Add(this.MainMenu1);
            this.Controls.Add(this.btnSourceTarget);
            this.Controls.Add(this.btnLeft);
            this.Controls.Add(this.btnRght);
            this.Controls.Add(this.lblPrg);
            this.Controls.Add(this.spltrCenter);
            this.Controls.Add(this.lblTarget);
            this.Controls.Add(this.lblSource);
            this.Controls.Add(this.pnlTop);
            this.Controls.Add(this.pnlRight);
            this.Controls.Add(this.pnlLeft);
            this.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, (byte)0);
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.MainMenuStrip = this.MainMenu1;
            this.Name = "frmMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "XML Converter";
            this.MainMenu1.ResumeLayout(false);
            this.MainMenu1.PerformLayout();
            this.pnlLeft.ResumeLayout(false);
            this.pnlLeft.PerformLayout();
            this.TabControl1.ResumeLayout(false);
            this.TabPage1.ResumeLayout(false);
            this.TabPage1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.BindingNavigator1)).EndInit();
            this.BindingNavigator1.ResumeLayout(false);
            this.BindingNavigator1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DataGridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DataGrid1)).EndInit();
            this.TabPage2.ResumeLayout(false);
            this.pnlScript.ResumeLayout(false);
            this.pnlTop.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.spltrCenter)).EndInit();
            this.StatusStrip1.ResumeLayout(false);
            this.StatusStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.BindingSource1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}

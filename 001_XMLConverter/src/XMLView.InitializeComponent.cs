/*
 * Builds the XMLView control tree: a schema tree, toolbars, four tabbed pages, edit menus and a
 * zero-height bottom panel for errors and progress.
 */
namespace XMLConverter
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using System.Diagnostics;
    using System.Drawing;

    /// <summary>
    /// Summary description for XMLView.
    /// </summary>
    public partial class XMLView : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Layout stays suspended while child controls are created, docked and added, then resumes
        /// once at the end.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(XMLView));
            BtnTips = new ToolTip();
            tvSchema = new TreeView();
            openDialog = new OpenFileDialog();
            HidetvSchema = new Label();
            TabXML = new TabControl();
            Tab1 = new TabPage();
            Tab2 = new TabPage();
            Tab3 = new TabPage();
            Tab4 = new TabPage();
            pnlTabXML = new Panel();
            pnlSchemaStat = new Panel();
            TopPanel = new Panel();
            BottomPanel = new Panel();
            btnValidate = new XPButton();
            btnLegend = new XPButton();
            btnListMbrs = new PictureBox();
            btnComplTag = new PictureBox();
            btnDecrIntd = new PictureBox();
            btnIncrIntd = new PictureBox();
            btnCut = new PictureBox();
            btnCopy = new PictureBox();
            btnPaste = new PictureBox();
            btnUndo = new PictureBox();
            btnFind = new PictureBox();
            btnReplace = new PictureBox();
            btnFont = new PictureBox();
            btnAssignFrom = new PictureBox();
            lblColNumber = new Label();
            lblLineNumber = new Label();
            lblAscii = new Label();
            lblRowsCount = new Label();
            lblSchmLine = new Label();
            rchTextBox = new RSRichTextBox();
            Panel1 = new Panel();
            DGXML = new DataGrid();
            spltrCenter = new PictureBox();
            lstbxHints = new ListBox();
            SeprtrA = new Panel();
            SeprtrB = new Panel();
            SeprtrC = new Panel();
            Seprtr1 = new Panel();
            Seprtr2 = new Panel();
            Seprtr3 = new Panel();
            Seprtr4 = new Panel();
            btnTreeCut = new PictureBox();
            btnTreeCopy = new PictureBox();
            btnTreePaste = new PictureBox();
            btnTreeEdit = new PictureBox();
            btnTreeFind = new PictureBox();
            btnTreeReplace = new PictureBox();
            btnTreeFont = new PictureBox();
            Seprtr5 = new Panel();
            Seprtr6 = new Panel();
            Seprtr7 = new Panel();
            Seprtr8 = new Panel();
            Seprtr9 = new Panel();
            Seprtr0 = new Panel();
            MenuItemEdit = new MenuItem();
            MenuEditUndo = new MenuItem();
            MenuEdit_1 = new MenuItem();
            MenuEditCut = new MenuItem();
            MenuEditCopy = new MenuItem();
            MenuEditPaste = new MenuItem();
            MenuEdit_2 = new MenuItem();
            MenuEditFind = new MenuItem();
            MenuEditFindNext = new MenuItem();
            MenuEditReplace = new MenuItem();
            MenuEdit_3 = new MenuItem();
            MenuEditFont = new MenuItem();
            MenuEdit_4 = new MenuItem();
            MenuEditSelectAll = new MenuItem();
            MenuEdit_5 = new MenuItem();
            MenuEditValidate = new MenuItem();
            MenuItemSchm = new MenuItem();
            MenuSchmPrpt = new MenuItem();
            MenuSchm_1 = new MenuItem();
            MenuSchmAdd = new MenuItem();
            MenuSchmAdd1 = new MenuItem();
            MenuSchmAdd2 = new MenuItem();
            MenuSchmAdd3 = new MenuItem();
            MenuSchmAdd4 = new MenuItem();
            MenuSchmAdd5 = new MenuItem();
            MenuSchmAdd6 = new MenuItem();
            MenuSchmAdd7 = new MenuItem();
            MenuSchmAdd8 = new MenuItem();
            MenuSchmAdd9 = new MenuItem();
            MenuSchmAdd10 = new MenuItem();
            MenuSchmAdd11 = new MenuItem();
            MenuSchmAdd12 = new MenuItem();
            MenuSchmAdd13 = new MenuItem();
            MenuSchmAdd14 = new MenuItem();
            MenuSchmAdd15 = new MenuItem();
            MenuSchmAdd16 = new MenuItem();
            MenuSchmAdd17 = new MenuItem();
            MenuSchmAdd18 = new MenuItem();
            MenuSchmAdd19 = new MenuItem();
            MenuSchmAdd20 = new MenuItem();
            MenuSchmAdd21 = new MenuItem();
            MenuSchmAdd22 = new MenuItem();
            MenuSchmAdd23 = new MenuItem();
            MenuSchmAdd24 = new MenuItem();
            MenuSchmAdd25 = new MenuItem();
            MenuSchmAdd26 = new MenuItem();
            MenuSchmAdd27 = new MenuItem();
            MenuSchmAdd28 = new MenuItem();
            MenuSchmAdd29 = new MenuItem();
            MenuSchmAdd30 = new MenuItem();
            MenuSchmAdd31 = new MenuItem();
            MenuSchmAdd32 = new MenuItem();
            MenuSchmAdd_1 = new MenuItem();
            MenuSchm_2 = new MenuItem();
            MenuSchmCut = new MenuItem();
            MenuSchmCopy = new MenuItem();
            MenuSchmPaste = new MenuItem();
            MenuSchmDelete = new MenuItem();
            btnNewXML = new PictureBox();
            btnNewXSD = new PictureBox();
            btnOpen = new PictureBox();
            btnSave = new PictureBox();
            btnPrint = new PictureBox();
            btnSchmCut = new PictureBox();
            btnSchmCopy = new PictureBox();
            btnSchmPaste = new PictureBox();
            btnSchmPrprt = new PictureBox();
            btnOpenTo = new PictureBox();
            btnAssignTo = new PictureBox();
            ErrorListBox = new ListBox();
            OpenProgress = new ProgressBar();
            SchmImgList = new ImageList(); 
            IEXMLBrowser =  new WebBrowser();
            TabXML.SuspendLayout();
            Tab1.SuspendLayout();
            Tab2.SuspendLayout();
            Tab3.SuspendLayout();
            Tab4.SuspendLayout();
            pnlTabXML.SuspendLayout();
            pnlSchemaStat.SuspendLayout();
            TopPanel.SuspendLayout();
            BottomPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(DGXML)).BeginInit();
            SuspendLayout(); 
            // 
            // tvSchema
            // 
            tvSchema.ImageList = SchmImgList;
            tvSchema.ImageIndex = 0;
            tvSchema.Name = "tvSchema";
            tvSchema.SelectedImageIndex = 0;
            tvSchema.Size = new System.Drawing.Size(208, 340);
            tvSchema.TabIndex = 0;
            // 
            // HidetvSchema
            // 
            HidetvSchema.BorderStyle = BorderStyle.Fixed3D;
            HidetvSchema.Name = "HidetvSchema";
            HidetvSchema.Text = "Please wait...";
            HidetvSchema.TextAlign = ContentAlignment.MiddleCenter;
            HidetvSchema.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            HidetvSchema.ForeColor = SystemColors.Highlight;
            HidetvSchema.BackColor = SystemColors.Window;
            HidetvSchema.Visible = false;
            // 
            // SchmImgList
            // 
            SchmImgList.ColorDepth = ColorDepth.Depth8Bit;
            SchmImgList.ImageSize = new System.Drawing.Size(12, 12);
            // No art ships, so the SchGif0..SchGif12 images are not added (adding a null image throws).
            SchmImgList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // TabXML
            // 
            TabXML.Controls.AddRange(new Control[] {
            Tab1,
            Tab2,
            Tab3,
            Tab4});
            TabXML.Dock = DockStyle.Right;
            TabXML.Location = new System.Drawing.Point(216, 0);
            TabXML.Name = "TabXML";
            TabXML.SelectedIndex = 0;
            TabXML.Size = new System.Drawing.Size(312, 340);
            TabXML.ItemSize = new System.Drawing.Size(20, 13);
            TabXML.Padding = new System.Drawing.Point(20, 2);
            TabXML.TabIndex = 4;
            // 
            // Tab1
            // 
            Tab1.Controls.Add(IEXMLBrowser);
            Tab1.Location = new System.Drawing.Point(4, 22);
            Tab1.Name = "Tab1";
            Tab1.Size = new System.Drawing.Size(304, 314);
            Tab1.TabIndex = 0;
            Tab1.Text = "View";
            // 
            // Tab2
            // 
            Tab2.Controls.AddRange(new Control[] {
            Seprtr1,
            Seprtr2,
            Seprtr3,
            btnFont,
            SeprtrC,
            btnAssignFrom,
            btnReplace,
            btnFind,
            btnIncrIntd,
            btnDecrIntd,
            btnComplTag,
            btnListMbrs,
            btnUndo,
            btnPaste,
            btnCopy,
            btnCut,
            lstbxHints,
            pnlTabXML,
            rchTextBox});
            Tab2.Location = new System.Drawing.Point(4, 22);
            Tab2.Name = "Tab2";
            Tab2.Size = new System.Drawing.Size(304, 314);
            Tab2.TabIndex = 1;
            Tab2.Text = "Script";
            // 
            // Tab3
            // 
            Tab3.Controls.AddRange(new Control[] {
            Panel1});
            Tab3.Location = new System.Drawing.Point(4, 22);
            Tab3.Name = "Tab3";
            Tab3.Size = new System.Drawing.Size(304, 314);
            Tab3.TabIndex = 2;
            Tab3.Text = "Tree";
            // 
            // Tab4
            // 
            Tab4.Controls.AddRange(new Control[] {
            DGXML});
            Tab4.Location = new System.Drawing.Point(4, 22);
            Tab4.Name = "Tab4";
            Tab4.Size = new System.Drawing.Size(304, 314);
            Tab4.TabIndex = 3;
            Tab4.Text = "Grid";
            // 
            // pnlTabXML
            // 
            pnlTabXML.BorderStyle = BorderStyle.Fixed3D;
            pnlTabXML.Controls.AddRange(new Control[] {
            btnValidate,
            Seprtr8,
            lblRowsCount,
            Seprtr6,
            lblAscii,
            Seprtr7,
            lblColNumber,
            lblLineNumber});
            pnlTabXML.Dock = DockStyle.Bottom;
            pnlTabXML.Location = new System.Drawing.Point(0, 294);
            pnlTabXML.Name = "pnlTabXML";
            pnlTabXML.Size = new System.Drawing.Size(304, 24);
            pnlTabXML.TabIndex = 5;
            // 
            // BtnTips
            // 
            BtnTips.InitialDelay = 0;
            // 
            // btnValidate
            // 
            btnValidate.Dock = DockStyle.Right;
            btnValidate.Location = new System.Drawing.Point(228, 0);
            btnValidate.Name = "btnValidate";
            btnValidate.Size = new System.Drawing.Size(90, 20);
            btnValidate.TabIndex = 7;
            btnValidate.Image = Images.StringImage(Images.gif0);
            btnValidate.Text = "Validate";
            btnValidate.Enabled = false;
            // 
            // btnTips - btnValidate
            // 
            BtnTips.SetToolTip(btnValidate, "Validate XML");
            // 
            // btnListMbrs
            // 
            btnListMbrs.Location = new System.Drawing.Point(108, 0);
            btnListMbrs.SizeMode = PictureBoxSizeMode.CenterImage;
            btnListMbrs.Name = "btnListMbrs";
            btnListMbrs.Size = new System.Drawing.Size(25, 25);
            btnListMbrs.TabIndex = 6;
            btnListMbrs.Image = Images.StringImage(Images.gif10);
            // 
            // btnTips - btnListMbrs
            // 
            BtnTips.SetToolTip(btnListMbrs, "List Members");
            // 
            // btnComplTag
            // 
            btnComplTag.Location = new System.Drawing.Point(133, 0);
            btnComplTag.SizeMode = PictureBoxSizeMode.CenterImage;
            btnComplTag.Name = "btnComplTag";
            btnComplTag.Size = new System.Drawing.Size(25, 25);
            btnComplTag.TabIndex = 5;
            btnComplTag.Image = Images.StringImage(Images.gif20);
            // 
            // btnTips - btnComplTag
            // 
            BtnTips.SetToolTip(btnComplTag, "Complete Tag");
            // 
            // btnDecrIntd
            // 
            btnDecrIntd.Location = new System.Drawing.Point(158, 0);
            btnDecrIntd.SizeMode = PictureBoxSizeMode.CenterImage;
            btnDecrIntd.Name = "btnDecrIntd";
            btnDecrIntd.Size = new System.Drawing.Size(25, 25);
            btnDecrIntd.TabIndex = 4;
            btnDecrIntd.Image = Images.StringImage(Images.gif30);
            // 
            // btnTips - btnDecrIntd
            // 
            BtnTips.SetToolTip(btnDecrIntd, "Decrease Line Indent");
            // 
            // btnIncrIntd
            // 
            btnIncrIntd.Location = new System.Drawing.Point(183, 0);
            btnIncrIntd.SizeMode = PictureBoxSizeMode.CenterImage;
            btnIncrIntd.Name = "btnIncrIntd";
            btnIncrIntd.Size = new System.Drawing.Size(25, 25);
            btnIncrIntd.TabIndex = 3;
            btnIncrIntd.Image = Images.StringImage(Images.gif40);
            // 
            // btnTips - btnIncrIntd
            // 
            BtnTips.SetToolTip(btnIncrIntd, "Increase Line Indent");
            // 
            // btnCut
            // 
            btnCut.Location = new System.Drawing.Point(0, 0);
            btnCut.SizeMode = PictureBoxSizeMode.CenterImage;
            btnCut.ForeColor = SystemColors.Control;
            btnCut.Name = "btnCut";
            btnCut.Size = new System.Drawing.Size(26, 25);
            btnCut.Image = Images.StringImage(Images.gifCut0);
            // 
            // btnTips - btnCut
            // 
            BtnTips.SetToolTip(btnCut, "Cut");
            // 
            // btnCopy
            // 
            btnCopy.Location = new System.Drawing.Point(26, 0);
            btnCopy.SizeMode = PictureBoxSizeMode.CenterImage;
            btnCopy.Name = "btnCopy";
            btnCopy.Size = new System.Drawing.Size(26, 25);
            btnCopy.Image = Images.StringImage(Images.gifCopy0);
            // 
            // btnTips - btnCopy
            // 
            BtnTips.SetToolTip(btnCopy, "Copy");
            // 
            // btnPaste
            // 
            btnPaste.Location = new System.Drawing.Point(52, 0);
            btnPaste.SizeMode = PictureBoxSizeMode.CenterImage;
            btnPaste.Name = "btnPaste";
            btnPaste.Size = new System.Drawing.Size(26, 25);
            btnPaste.Image = Images.StringImage(Images.gifPaste0);
            // 
            // btnTips - btnPaste
            // 
            BtnTips.SetToolTip(btnPaste, "Paste");
            // 
            // btnUndo
            // 
            btnUndo.Location = new System.Drawing.Point(78, 0);
            btnUndo.SizeMode = PictureBoxSizeMode.CenterImage;
            btnUndo.Name = "btnUndo";
            btnUndo.Size = new System.Drawing.Size(26, 25);
            btnUndo.Image = Images.StringImage(Images.gifUndo0);
            // 
            // btnTips - btnUndo
            // 
            BtnTips.SetToolTip(btnUndo, "Undo");
            // 
            // btnFind
            // 
            btnFind.Location = new System.Drawing.Point(212, 0);
            btnFind.SizeMode = PictureBoxSizeMode.CenterImage;
            btnFind.Name = "btnFind";
            btnFind.Size = new System.Drawing.Size(26, 25);
            btnFind.Image = Images.StringImage(Images.gifFind0);
            // 
            // btnTips - btnFind
            // 
            BtnTips.SetToolTip(btnFind, "Find");
            // 
            // btnReplace
            // 
            btnReplace.Location = new System.Drawing.Point(237, 0);
            btnReplace.SizeMode = PictureBoxSizeMode.CenterImage;
            btnReplace.Name = "btnReplace";
            btnReplace.Size = new System.Drawing.Size(26, 25);
            btnReplace.Image = Images.StringImage(Images.gifReplace0);
            // 
            // btnTips - btnReplace
            // 
            BtnTips.SetToolTip(btnReplace, "Replace");
            // 
            // btnFont
            // 
            btnFont.Location = new System.Drawing.Point(265, 0);
            btnFont.SizeMode = PictureBoxSizeMode.CenterImage;
            btnFont.Name = "btnFont";
            btnFont.Size = new System.Drawing.Size(26, 25);
            btnFont.Image = Images.StringImage(Images.gifFont0);
            // 
            // btnTips - btnFont
            // 
            BtnTips.SetToolTip(btnFont, "Font");
            // 
            // SeprtrC
            // 
            SeprtrC.Location = new System.Drawing.Point(291, 1);
            SeprtrC.Name = "SeprtrC";
            SeprtrC.Size = new System.Drawing.Size(1, 23);
            SeprtrC.BackColor = Color.Silver;
            // 
            // btnAssignFrom
            // 
            btnAssignFrom.Location = new System.Drawing.Point(293, 0);
            btnAssignFrom.SizeMode = PictureBoxSizeMode.CenterImage;
            btnAssignFrom.Name = "btnAssignFrom";
            btnAssignFrom.Size = new System.Drawing.Size(26, 25);
            btnAssignFrom.Image = Images.StringImage(Images.gifAssignFrom);
            // 
            // btnTips - btnAssignFrom
            // 
            BtnTips.SetToolTip(btnAssignFrom, "Assign XSD from file");
            // 
            // Seprtr1
            // 
            Seprtr1.Location = new System.Drawing.Point(105, 1);
            Seprtr1.Name = "Seprtr1";
            Seprtr1.Size = new System.Drawing.Size(1, 23);
            Seprtr1.BackColor = Color.Silver;
            // 
            // Seprtr2
            // 
            Seprtr2.Location = new System.Drawing.Point(210, 1);
            Seprtr2.Name = "Seprtr2";
            Seprtr2.Size = new System.Drawing.Size(1, 23);
            Seprtr2.BackColor = Color.Silver;
            // 
            // Seprtr3
            // 
            Seprtr3.Location = new System.Drawing.Point(263, 1);
            Seprtr3.Name = "Seprtr3";
            Seprtr3.Size = new System.Drawing.Size(1, 23);
            Seprtr3.BackColor = Color.Silver;
            // 
            // btnTreeCut
            // 
            btnTreeCut.Location = new System.Drawing.Point(0, 0);
            btnTreeCut.SizeMode = PictureBoxSizeMode.CenterImage;
            btnTreeCut.ForeColor = SystemColors.Control;
            btnTreeCut.Name = "btnTreeCut";
            btnTreeCut.Size = new System.Drawing.Size(26, 25);
            btnTreeCut.Image = Images.StringImage(Images.gifCut0);
            // 
            // btnTips - btnTreeCut
            // 
            BtnTips.SetToolTip(btnTreeCut, "Cut");
            // 
            // btnTreeCopy
            // 
            btnTreeCopy.Location = new System.Drawing.Point(26, 0);
            btnTreeCopy.SizeMode = PictureBoxSizeMode.CenterImage;
            btnTreeCopy.Name = "btnTreeCopy";
            btnTreeCopy.Size = new System.Drawing.Size(26, 25);
            btnTreeCopy.Image = Images.StringImage(Images.gifCopy0);
            // 
            // btnTips - btnTreeCopy
            // 
            BtnTips.SetToolTip(btnTreeCopy, "Copy");
            // 
            // btnTreePaste
            // 
            btnTreePaste.Location = new System.Drawing.Point(52, 0);
            btnTreePaste.SizeMode = PictureBoxSizeMode.CenterImage;
            btnTreePaste.Name = "btnTreePaste";
            btnTreePaste.Size = new System.Drawing.Size(26, 25);
            btnTreePaste.Image = Images.StringImage(Images.gifPaste0);
            // 
            // btnTips - btnTreePaste
            // 
            BtnTips.SetToolTip(btnTreePaste, "Paste");
            // 
            // btnTreeEdit
            // 
            btnTreeEdit.Location = new System.Drawing.Point(80, 0);
            btnTreeEdit.SizeMode = PictureBoxSizeMode.CenterImage;
            btnTreeEdit.Name = "btnTreeEdit";
            btnTreeEdit.Size = new System.Drawing.Size(26, 25);
            btnTreeEdit.Image = Images.StringImage(Images.TreeEdit);
            // 
            // btnTips - btnTreeEdit
            // 
            BtnTips.SetToolTip(btnTreeEdit, "Edit");
            // 
            // btnTreeFind
            // 
            btnTreeFind.Location = new System.Drawing.Point(110, 0);
            btnTreeFind.SizeMode = PictureBoxSizeMode.CenterImage;
            btnTreeFind.Name = "btnTreeFind";
            btnTreeFind.Size = new System.Drawing.Size(26, 25);
            btnTreeFind.Image = Images.StringImage(Images.gifFind);
            // 
            // btnTips - btnTreeFind
            // 
            BtnTips.SetToolTip(btnTreeFind, "Find");
            // 
            // btnTreeReplace
            // 
            btnTreeReplace.Location = new System.Drawing.Point(136, 0);
            btnTreeReplace.SizeMode = PictureBoxSizeMode.CenterImage;
            btnTreeReplace.Name = "btnTreeReplace";
            btnTreeReplace.Size = new System.Drawing.Size(26, 25);
            btnTreeReplace.Image = Images.StringImage(Images.gifReplace);
            // 
            // btnTips - btnTreeReplace
            // 
            BtnTips.SetToolTip(btnTreeReplace, "Replace");
            // 
            // btnTreeFont
            // 
            btnTreeFont.Location = new System.Drawing.Point(164, 0);
            btnTreeFont.SizeMode = PictureBoxSizeMode.CenterImage;
            btnTreeFont.Name = "btnTreeFont";
            btnTreeFont.Size = new System.Drawing.Size(26, 25);
            btnTreeFont.Image = Images.StringImage(Images.gifFont);
            // 
            // btnTips - btnTreeFont
            // 
            BtnTips.SetToolTip(btnTreeFont, "Font");
            // 
            // Seprtr5
            // 
            Seprtr5.Location = new System.Drawing.Point(78, 1);
            Seprtr5.Name = "Seprtr5";
            Seprtr5.Size = new System.Drawing.Size(1, 23);
            Seprtr5.BackColor = Color.Silver;
            // 
            // Seprtr9
            // 
            Seprtr9.Location = new System.Drawing.Point(108, 1);
            Seprtr9.Name = "Seprtr9";
            Seprtr9.Size = new System.Drawing.Size(1, 23);
            Seprtr9.BackColor = Color.Silver;
            // 
            // Seprtr0
            // 
            Seprtr0.Location = new System.Drawing.Point(162, 1);
            Seprtr0.Name = "Seprtr0";
            Seprtr0.Size = new System.Drawing.Size(1, 23);
            Seprtr0.BackColor = Color.Silver;
            // 
            // lblColNumber
            // 
            lblColNumber.Dock = DockStyle.Left;
            lblColNumber.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            lblColNumber.Location = new System.Drawing.Point(60, 0);
            lblColNumber.Name = "lblColNumber";
            lblColNumber.Size = new System.Drawing.Size(60, 16);
            lblColNumber.TabIndex = 6;
            lblColNumber.Text = "Col";
            lblColNumber.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // lblLineNumber
            // 
            lblLineNumber.Dock = DockStyle.Left;
            lblLineNumber.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            lblLineNumber.Name = "lblLineNumber";
            lblLineNumber.Size = new System.Drawing.Size(80, 16);
            lblLineNumber.TabIndex = 5;
            lblLineNumber.Text = "Ln";
            lblLineNumber.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // Seprtr6
            // 
            Seprtr6.Name = "Seprtr6";
            Seprtr6.Size = new System.Drawing.Size(1, 23);
            Seprtr6.BackColor = Color.Silver;
            // 
            // Seprtr7
            // 
            Seprtr7.Name = "Seprtr6";
            Seprtr7.Size = new System.Drawing.Size(1, 23);
            Seprtr7.BackColor = Color.Silver;
            // 
            // Seprtr8
            // 
            Seprtr8.Name = "Seprtr6";
            Seprtr8.Size = new System.Drawing.Size(1, 23);
            Seprtr8.BackColor = Color.Silver;
            // 
            // lblAscii
            // 
            lblAscii.Dock = DockStyle.Left;
            lblAscii.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            lblAscii.Location = new System.Drawing.Point(120, 0);
            lblAscii.Name = "lblAscii";
            lblAscii.Size = new System.Drawing.Size(120, 16);
            lblAscii.TabIndex = 7;
            lblAscii.Text = "ASCII";
            lblAscii.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // lblRowsCount
            // 
            lblRowsCount.Dock = DockStyle.Left;
            lblRowsCount.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            lblRowsCount.Location = new System.Drawing.Point(180, 0);
            lblRowsCount.Name = "lblRowsCount";
            lblRowsCount.Size = new System.Drawing.Size(120, 16);
            lblRowsCount.Text = "Rows";
            lblRowsCount.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // rchTextBox
            // 
            rchTextBox.Name = "rchTextBox";
            rchTextBox.Size = new System.Drawing.Size(304, 295);
            rchTextBox.TabIndex = 2;
            rchTextBox.Text = "";
            // 
            // Panel1
            // 
            Panel1.Controls.AddRange(new Control[] {
            btnTreeFont,
            Seprtr0,
            btnTreeReplace,
            btnTreeFind,
            Seprtr9,
            btnTreeEdit,
            Seprtr5,
            btnTreePaste,
            btnTreeCopy,
            btnTreeCut});
            Panel1.Dock = DockStyle.Fill;
            Panel1.Name = "Panel1";
            Panel1.Size = new System.Drawing.Size(304, 314);
            Panel1.TabIndex = 4;
            // 
            // DGXML
            // 
            DGXML.DataMember = "";
            DGXML.Dock = DockStyle.Fill;
            DGXML.HeaderForeColor = SystemColors.ControlText;
            DGXML.Name = "DGXML";
            DGXML.Size = new System.Drawing.Size(304, 314);
            DGXML.TabIndex = 0;
            DGXML.Visible = false;
            // 
            // spltrCenter
            // 
            spltrCenter.Anchor = (AnchorStyles.None);
            spltrCenter.BackColor = SystemColors.AppWorkspace;
            spltrCenter.Cursor = Cursors.VSplit;
            spltrCenter.Location = new System.Drawing.Point(210, 0);
            spltrCenter.Name = "spltrCenter";
            spltrCenter.Size = new System.Drawing.Size(2, 200);
            spltrCenter.TabIndex = 5;
            spltrCenter.TabStop = false;
            spltrCenter.Height = this.Height;
            // 
            // lstbxHints
            // 
            lstbxHints.Location = new System.Drawing.Point(10, 10);
            lstbxHints.Name = "lstbxHints";
            lstbxHints.Size = new System.Drawing.Size(180, 80);
            lstbxHints.BackColor = Color.WhiteSmoke;
            lstbxHints.Visible = false;
            // 
            // MenuItemEdit
            // 
            MenuItemEdit.Index = 1;
            MenuItemEdit.MenuItems.AddRange(new MenuItem[] {
            MenuEditUndo,
            MenuEdit_1,
            MenuEditCut,
            MenuEditCopy,
            MenuEditPaste,
            MenuEdit_2,
            MenuEditFind,
            MenuEditFindNext,
            MenuEditReplace,
            MenuEdit_3,
            MenuEditFont,
            MenuEdit_4,
            MenuEditSelectAll,
            MenuEdit_5,
            MenuEditValidate});
            MenuItemEdit.Text = "Edit XML Script";
            // 
            // MenuEditUndo
            // 
            MenuEditUndo.Index = 0;
            MenuEditUndo.Shortcut = Shortcut.CtrlZ;
            MenuEditUndo.Text = "Undo";
            // 
            // MenuEdit_1
            // 
            MenuEdit_1.Index = 1;
            MenuEdit_1.Text = "-";
            // 
            // MenuEditCut
            // 
            MenuEditCut.Index = 2;
            MenuEditCut.Shortcut = Shortcut.CtrlX;
            MenuEditCut.Text = "Cut";
            // 
            // MenuEditCopy
            // 
            MenuEditCopy.Index = 3;
            MenuEditCopy.Shortcut = Shortcut.CtrlC;
            MenuEditCopy.Text = "Copy";
            // 
            // MenuEditPaste
            // 
            MenuEditPaste.Index = 4;
            MenuEditPaste.Shortcut = Shortcut.CtrlV;
            MenuEditPaste.Text = "Paste";
            // 
            // MenuEdit_2
            // 
            MenuEdit_2.Index = 5;
            MenuEdit_2.Text = "-";
            // 
            // MenuEditFind
            // 
            MenuEditFind.Index = 6;
            MenuEditFind.Shortcut = Shortcut.CtrlF;
            MenuEditFind.Text = "Find";
            // 
            // MenuEditFindNext
            // 
            MenuEditFindNext.Index = 7;
            MenuEditFindNext.Shortcut = Shortcut.F3;
            MenuEditFindNext.Text = "Find Next";
            // 
            // MenuEditReplace
            // 
            MenuEditReplace.Index = 8;
            MenuEditReplace.Shortcut = Shortcut.CtrlH;
            MenuEditReplace.Text = "Replace";
            // 
            // MenuEdit_3
            // 
            MenuEdit_3.Index = 9;
            MenuEdit_3.Text = "-";
            // 
            // MenuEditFont
            // 
            MenuEditFont.Index = 10;
            MenuEditFont.Text = "Font";
            // 
            // MenuEdit_4
            // 
            MenuEdit_4.Index = 11;
            MenuEdit_4.Text = "-";
            // 
            // MenuEditSelectAll
            // 
            MenuEditSelectAll.Index = 12;
            MenuEditSelectAll.Shortcut = Shortcut.CtrlA;
            MenuEditSelectAll.Text = "Select All";
            // 
            // MenuEdit_5
            // 
            MenuEdit_5.Index = 13;
            MenuEdit_5.Text = "-";
            // 
            // MenuEditValidate
            // 
            MenuEditValidate.Index = 14;
            MenuEditValidate.Shortcut = Shortcut.F7;
            MenuEditValidate.Text = "Validate XML";
            // 
            // MenuItemSchm
            // 
            MenuItemSchm.MenuItems.AddRange(new MenuItem[] {
            MenuSchmPrpt,
            MenuSchm_1,
            MenuSchmAdd,
            MenuSchm_2,
            MenuSchmCut,
            MenuSchmCopy,
            MenuSchmPaste,
            MenuSchmDelete});
            MenuItemSchm.Text = "Edit Schema";
            // 
            // MenuSchmPrpt
            // 
            MenuSchmPrpt.Shortcut = Shortcut.F4;
            MenuSchmPrpt.Text = "Properties";
            // 
            // MenuSchm_1
            // 
            MenuSchm_1.Index = 1;
            MenuSchm_1.Text = "-";
            // 
            // MenuSchmAdd
            // 
            MenuSchmAdd.MenuItems.AddRange(new MenuItem[] {
            MenuSchmAdd1,
            MenuSchmAdd2,
            MenuSchmAdd3,
            MenuSchmAdd4,
            MenuSchmAdd5,
            MenuSchmAdd6,
            MenuSchmAdd7,
            MenuSchmAdd17,
            MenuSchmAdd18,
            MenuSchmAdd8,
            MenuSchmAdd9,
            MenuSchmAdd10,
            MenuSchmAdd11,
            MenuSchmAdd12,
            MenuSchmAdd13,
            MenuSchmAdd15,
            MenuSchmAdd16,
            MenuSchmAdd19,
            MenuSchmAdd20,
            MenuSchmAdd21,
            MenuSchmAdd22,
            MenuSchmAdd23,
            MenuSchmAdd24,
            MenuSchmAdd25,
            MenuSchmAdd26,
            MenuSchmAdd27,
            MenuSchmAdd28,
            MenuSchmAdd29,
            MenuSchmAdd30,
            MenuSchmAdd31,
            MenuSchmAdd32,
            MenuSchmAdd_1,
            MenuSchmAdd14});
            MenuSchmAdd.Text = "Add";
            // 
            // MenuSchmAdd1
            // 
            MenuSchmAdd1.Text = "New Element";
            // 
            // MenuSchmAdd2
            // 
            MenuSchmAdd2.Text = "New Attribute";
            // 
            // MenuSchmAdd3
            // 
            MenuSchmAdd3.Text = "New ComplexType";
            // 
            // MenuSchmAdd4
            // 
            MenuSchmAdd4.Text = "New SimpleType";
            // 
            // MenuSchmAdd5
            // 
            MenuSchmAdd5.Text = "New Group";
            // 
            // MenuSchmAdd6
            // 
            MenuSchmAdd6.Text = "New AttributeGroup";
            // 
            // MenuSchmAdd7
            // 
            MenuSchmAdd7.Text = "New Facet";
            // 
            // MenuSchmAdd8
            // 
            MenuSchmAdd8.Text = "New Sequence";
            // 
            // MenuSchmAdd9
            // 
            MenuSchmAdd9.Text = "New Choice";
            // 
            // MenuSchmAdd10
            // 
            MenuSchmAdd10.Text = "New All";
            // 
            // MenuSchmAdd11
            // 
            MenuSchmAdd11.Text = "New Restriction";
            // 
            // MenuSchmAdd12
            // 
            MenuSchmAdd12.Text = "New SimpleTypeUnion";
            // 
            // MenuSchmAdd13
            // 
            MenuSchmAdd13.Text = "New SimpleTypeList";
            // 
            // MenuSchmAdd14
            // 
            MenuSchmAdd14.Text = "Annotation";
            // 
            // MenuSchmAdd15
            // 
            MenuSchmAdd15.Text = "Documentation";
            // 
            // MenuSchmAdd16
            // 
            MenuSchmAdd16.Text = "AppInfo";
            // 
            // MenuSchmAdd17
            // 
            MenuSchmAdd17.Text = "New Any";
            // 
            // MenuSchmAdd18
            // 
            MenuSchmAdd18.Text = "New AnyAttribute";
            // 
            // MenuSchmAdd19
            // 
            MenuSchmAdd19.Text = "New SimpleContent";
            // 
            // MenuSchmAdd20
            // 
            MenuSchmAdd20.Text = "New ComplexContent";
            // 
            // MenuSchmAdd21
            // 
            MenuSchmAdd21.Text = "New Extension";
            // 
            // MenuSchmAdd22
            // 
            MenuSchmAdd22.Text = "Group Reference";
            // 
            // MenuSchmAdd23
            // 
            MenuSchmAdd23.Text = "AttributeGroup Reference";
            // 
            // MenuSchmAdd24
            // 
            MenuSchmAdd24.Text = "Import";
            // 
            // MenuSchmAdd25
            // 
            MenuSchmAdd25.Text = "Include";
            // 
            // MenuSchmAdd26
            // 
            MenuSchmAdd26.Text = "New Unique";
            // 
            // MenuSchmAdd27
            // 
            MenuSchmAdd27.Text = "New Key";
            // 
            // MenuSchmAdd28
            // 
            MenuSchmAdd28.Text = "New Key Reference";
            // 
            // MenuSchmAdd29
            // 
            MenuSchmAdd29.Text = "New Field";
            // 
            // MenuSchmAdd30
            // 
            MenuSchmAdd30.Text = "Selector";
            // 
            // MenuSchmAdd31
            // 
            MenuSchmAdd31.Text = "Notation";
            // 
            // MenuSchmAdd32
            // 
            MenuSchmAdd32.Text = "Redefine";
            // 
            // MenuSchmAdd_1
            // 
            MenuSchmAdd_1.Text = "-";
            // 
            // MenuSchm_2
            // 
            MenuSchm_2.Text = "-";
            // 
            // MenuSchmCut
            // 
            MenuSchmCut.Text = "Cut";
            // 
            // MenuSchmCopy
            // 
            MenuSchmCopy.Text = "Copy";
            // 
            // MenuSchmPaste
            // 
            MenuSchmPaste.Text = "Paste";
            // 
            // MenuSchmDelete
            // 
            MenuSchmDelete.Text = "Delete";
            // 
            // btnNewXML
            // 
            btnNewXML.Location = new System.Drawing.Point(0, 0);
            btnNewXML.SizeMode = PictureBoxSizeMode.CenterImage;
            btnNewXML.ForeColor = SystemColors.Control;
            btnNewXML.Name = "btnNewXML";
            btnNewXML.Size = new System.Drawing.Size(26, 25);
            btnNewXML.Image =  Images.StringImage(Images.gifNewXML);
            // 
            // btnTips - btnNewXML
            // 
            BtnTips.SetToolTip(btnNewXML, "New XML");
            // 
            // btnNewXSD
            // 
            btnNewXSD.Location = new System.Drawing.Point(26, 0);
            btnNewXSD.SizeMode = PictureBoxSizeMode.CenterImage;
            btnNewXSD.Name = "btnNewXSD";
            btnNewXSD.Size = new System.Drawing.Size(26, 25);
            btnNewXSD.Image =  Images.StringImage(Images.gifNewXSD);
            // 
            // btnTips - btnNewXSD
            // 
            BtnTips.SetToolTip(btnNewXSD, "New XSD");
            // 
            // btnOpen
            // 
            btnOpen.Location = new System.Drawing.Point(52, 0);
            btnOpen.SizeMode = PictureBoxSizeMode.CenterImage;
            btnOpen.Name = "btnOpen";
            btnOpen.Size = new System.Drawing.Size(26, 25);
            btnOpen.Image =  Images.StringImage(Images.gifOpen);
            // 
            // btnTips - btnOpen
            // 
            BtnTips.SetToolTip(btnOpen, "Open");
            // 
            // btnSave
            // 
            btnSave.Location = new System.Drawing.Point(78, 0);
            btnSave.SizeMode = PictureBoxSizeMode.CenterImage;
            btnSave.Name = "btnSave";
            btnSave.Size = new System.Drawing.Size(26, 25);
            btnSave.Image =  Images.StringImage(Images.gifSave);
            // 
            // btnTips - btnSave
            // 
            BtnTips.SetToolTip(btnSave, "Save");
            // 
            // btnPrint
            // 
            btnPrint.Location = new System.Drawing.Point(104, 0);
            btnPrint.SizeMode = PictureBoxSizeMode.CenterImage;
            btnPrint.Name = "btnPrint";
            btnPrint.Size = new System.Drawing.Size(26, 25);
            btnPrint.Image =  Images.StringImage(Images.gifPrint);
            // 
            // btnTips - btnPrint
            // 
            BtnTips.SetToolTip(btnPrint, "Print");
            // 
            // SeprtrA
            // 
            SeprtrA.Location = new System.Drawing.Point(131, 1);
            SeprtrA.Name = "SeprtrA";
            SeprtrA.Size = new System.Drawing.Size(1, 23);
            SeprtrA.BackColor = Color.Silver;
            // 
            // btnSchmCut
            // 
            btnSchmCut.Location = new System.Drawing.Point(132, 0);
            btnSchmCut.SizeMode = PictureBoxSizeMode.CenterImage;
            btnSchmCut.ForeColor = SystemColors.Control;
            btnSchmCut.Name = "btnSchmCut";
            btnSchmCut.Size = new System.Drawing.Size(26, 25);
            btnSchmCut.Image =  Images.StringImage(Images.gifCut0);
            // 
            // btnTips - btnSchmCut
            // 
            BtnTips.SetToolTip(btnSchmCut, "Cut");
            // 
            // btnSchmCopy
            // 
            btnSchmCopy.Location = new System.Drawing.Point(158, 0);
            btnSchmCopy.SizeMode = PictureBoxSizeMode.CenterImage;
            btnSchmCopy.Name = "btnSchmCopy";
            btnSchmCopy.Size = new System.Drawing.Size(26, 25);
            btnSchmCopy.Image =  Images.StringImage(Images.gifCopy0);
            // 
            // btnTips - btnSchmCopy
            // 
            BtnTips.SetToolTip(btnSchmCopy, "Copy");
            // 
            // btnSchmPaste
            // 
            btnSchmPaste.Location = new System.Drawing.Point(184, 0);
            btnSchmPaste.SizeMode = PictureBoxSizeMode.CenterImage;
            btnSchmPaste.Name = "btnSchmPaste";
            btnSchmPaste.Size = new System.Drawing.Size(26, 25);
            btnSchmPaste.Image =  Images.StringImage(Images.gifPaste0);
            // 
            // btnTips - btnSchmPaste
            // 
            BtnTips.SetToolTip(btnSchmPaste, "Paste");
            // 
            // Seprtr4
            // 
            Seprtr4.Location = new System.Drawing.Point(211, 1);
            Seprtr4.Name = "Seprtr4";
            Seprtr4.Size = new System.Drawing.Size(1, 23);
            Seprtr4.BackColor = Color.Silver;
            // 
            // btnSchmPrprt
            // 
            btnSchmPrprt.Location = new System.Drawing.Point(213, 0);
            btnSchmPrprt.SizeMode = PictureBoxSizeMode.CenterImage;
            btnSchmPrprt.Name = "btnSchmPrprt";
            btnSchmPrprt.Size = new System.Drawing.Size(26, 25);
            btnSchmPrprt.Image = Images.StringImage(Images.PrprtGif0);
            // 
            // btnTips - btnSchmPrprt
            // 
            BtnTips.SetToolTip(btnSchmPrprt, "Properties");
            // 
            // SeprtrB
            // 
            SeprtrB.Location = new System.Drawing.Point(240, 1);
            SeprtrB.Name = "SeprtrB";
            SeprtrB.Size = new System.Drawing.Size(1, 23);
            SeprtrB.BackColor = Color.Silver;
            // 
            // btnOpenTo
            // 
            btnOpenTo.Location = new System.Drawing.Point(242, 0);
            btnOpenTo.SizeMode = PictureBoxSizeMode.CenterImage;
            btnOpenTo.Name = "btnOpenTo";
            btnOpenTo.Size = new System.Drawing.Size(26, 25);
            btnOpenTo.Image =  Images.StringImage(Images.gifOpenTo);
            // 
            // btnTips - btnOpenTo
            // 
            BtnTips.SetToolTip(btnOpenTo, "Open XSD in separate window");
            // 
            // btnAssignTo
            // 
            btnAssignTo.Location = new System.Drawing.Point(268, 0);
            btnAssignTo.SizeMode = PictureBoxSizeMode.CenterImage;
            btnAssignTo.Name = "btnAssignTo";
            btnAssignTo.Size = new System.Drawing.Size(26, 25);
            btnAssignTo.Image =  Images.StringImage(Images.gifAssignTo);
            // 
            // btnTips - btnAssignTo
            // 
            BtnTips.SetToolTip(btnAssignTo, "Assign XSD to XML");
            // 
            // ErrorListBox
            // 
            ErrorListBox.Dock = DockStyle.Fill;
            ErrorListBox.Name = "ErrorListBox";
            ErrorListBox.Size = new System.Drawing.Size(480, 50);
            // 
            // OpenProgress
            // 
            OpenProgress.Dock = DockStyle.Fill;
            OpenProgress.Name = "OpenProgress";
            OpenProgress.Style = ProgressBarStyle.Marquee;
            OpenProgress.Step = 1;
            OpenProgress.Size = new System.Drawing.Size(480, 16);
            OpenProgress.Visible = false;
            // 
            // IEXMLBrowser
            // 
            
            IEXMLBrowser.Dock = DockStyle.Fill;
            IEXMLBrowser.Visible = true;

            // 
            // lblSchmLine
            // 
            lblSchmLine.Dock = DockStyle.Fill;
            lblSchmLine.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            lblSchmLine.Location = new System.Drawing.Point(60, 0);
            lblSchmLine.Name = "lblSchmLine";
            lblSchmLine.Size = new System.Drawing.Size(100, 17);
            lblSchmLine.TabIndex = 6;
            lblSchmLine.Text = "Ln ";
            lblSchmLine.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // pnlSchemaStat
            // 
            pnlSchemaStat.BorderStyle = BorderStyle.Fixed3D;
            pnlSchemaStat.Controls.AddRange(new Control[] {
            btnLegend,
            lblSchmLine});
            pnlSchemaStat.Location = new System.Drawing.Point(0, 294);
            pnlSchemaStat.Name = "pnlSchemaStat";
            pnlSchemaStat.Size = new System.Drawing.Size(304, 25);
            pnlSchemaStat.TabIndex = 5;
            // 
            // btnLegend
            // 
            btnLegend.Dock = DockStyle.Right;
            btnLegend.Location = new System.Drawing.Point(228, 0);
            btnLegend.Image = Images.StringImage(Images.SchGif);
            btnLegend.Name = "btnLegend";
            btnLegend.Size = new System.Drawing.Size(80, 20);
            btnLegend.Text = "Legend";
            // 
            // btnTips - btnLegend
            // 
            BtnTips.SetToolTip(btnLegend, "XSD Schema Legend");
            // 
            // TopPanel
            // 
            TopPanel.BorderStyle = BorderStyle.Fixed3D;
            TopPanel.Controls.AddRange(new Control[] {
            spltrCenter,
            TabXML,
            tvSchema,
            HidetvSchema,
            btnNewXML,
            btnNewXSD,
            btnOpen,
            btnSave,
            btnPrint,
            SeprtrA,
            btnSchmCut,
            btnSchmCopy,
            btnSchmPaste,
            Seprtr4,
            btnSchmPrprt,
            SeprtrB,
            btnOpenTo,
            btnAssignTo,
            pnlSchemaStat});
            TopPanel.Dock = DockStyle.Top;
            TopPanel.Name = "TopPanel";
            // 
            // BottomPanel
            // 
            BottomPanel.BorderStyle = BorderStyle.Fixed3D;
            BottomPanel.Dock = DockStyle.Bottom;
            BottomPanel.Controls.AddRange(new Control[] {
            OpenProgress,
            ErrorListBox});
            BottomPanel.Name = "BottomPanel";
            BottomPanel.Height = 0;
            // 
            // XMLView
            // 
            this.ClientSize = new System.Drawing.Size(528, 340);
            this.Controls.AddRange(new Control[] {
            TopPanel,
            BottomPanel});
            this.Name = "XMLView";
            TabXML.ResumeLayout(false);
            Tab1.ResumeLayout(false);
            Tab2.ResumeLayout(false);
            Tab3.ResumeLayout(false);
            Tab4.ResumeLayout(false);
            pnlTabXML.ResumeLayout(false);
            pnlSchemaStat.ResumeLayout(false);
            TopPanel.ResumeLayout(false);
            BottomPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(DGXML)).EndInit();
            this.Dock = DockStyle.Fill;
            ResumeLayout(false);

        }
    }

}

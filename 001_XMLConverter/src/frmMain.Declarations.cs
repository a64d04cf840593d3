using System;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    /// <summary>
    /// Declarations the other frmMain parts use: backing fields of the control properties,
    /// controls InitializeComponent creates, state fields, and the designer's handler names
    /// joined to the bodies of the same menu items and buttons.
    /// </summary>
    public partial class frmMain : Form
    {
        private XPButton _btnScript;
        private DataGrid _DataGrid1;
        private OpenFileDialog _dlgOpen;
        private SaveFileDialog _dlgSave;
        private ImageList _imgList, _imgTreeList;
        private Label _lblPrg, _lblScript, _lblSource, _lblTarget;
        private MenuStrip _MainMenu1;
        private ToolStripMenuItem _mnuCreateTable, _mnuCreateView;
        private Panel _pnlLeft, _pnlRight, _pnlScript, _pnlTop;
        private ProgressBar _prgrBar;
        private RichTextBox _rchScript;
        private Splitter _Splitter1;
        private PictureBox _spltrCenter;
        private TabControl _TabControl1;
        private TabPage _TabPage1, _TabPage2;
        private ToolStripSeparator _ToolStripMenuItem5, _ToolStripMenuItem13, _ToolStripMenuItem17;
        private ToolStripMenuItem _ToolStripMenuItem1, _ToolStripMenuItem2, _ToolStripMenuItem3, _ToolStripMenuItem4, _ToolStripMenuItem6,
            _ToolStripMenuItem7, _ToolStripMenuItem8, _ToolStripMenuItem9, _ToolStripMenuItem10, _ToolStripMenuItem11, _ToolStripMenuItem12,
            _ToolStripMenuItem14, _ToolStripMenuItem15, _ToolStripMenuItem16, _ToolStripMenuItem18, _ToolStripMenuItem19, _ToolStripMenuItem30,
            _ToolStripMenuItem36, _ToolStripMenuItemOracleView;

        // Controls InitializeComponent creates without a property.
        internal XPButton btnLeft, btnRght, tlBtnFileOpen, tlBtnDBOpen, tlBtnSave, tlBtnDTD, tlBtnXSD, tlBtnXML, tlBtnIE, tlBtnXML2;
        internal ToolStripMenuItem mnuCreateFunction, mnuCreatePackage, mnuCreateProc, mnuCreateTrigger, mnuDeleteFunction, mnuDeletePackage,
            mnuDeleteProc, mnuDeleteTable, mnuDeleteTrigger, mnuDeleteView, ToolStripMenuItem20, ToolStripMenuItem23, ToolStripMenuItem24,
            ToolStripMenuItem25, ToolStripMenuItem26;
        internal ToolStripSeparator ToolStripMenuItem21, ToolStripMenuItem22, ToolStripMenuItem37, ToolStripMenuItem39, ToolStripMenuItem40,
            ToolStripMenuItem43, ToolStripMenuItem46;
        internal PrintDocument PrintDocument1;
        internal PrintPreviewDialog PrintPreviewDialog1;
        internal PrintDialog PrintDialog1;
        internal PageSetupDialog PageSetupDialog1;

        // State kept between events; targetExt is the extension of the output shown (dtd, xsd or xml).
        private int selectedRow, lastColumnIndex, currentRow, currentColumn, editedRow, hiddenPaneWidth, hiddenPane, clickedColumn, editState, headerHeight, splitStart, objectCount, SheetsInWBk;
        private bool isSplitting, allTablesChecked, allViewsChecked, allSynonymsChecked, isTableEmpty, isBusy, isModified;
        private string targetExt, sourceTableName, sourceColName, currentCellValue, dbName;
        private string[] selectedTables;
        private bool[] arrColumnState;
        private DataSet dsSource, scriptData;
        // dbConnection serves the tree's catalog queries; ADODataBase stays open for a table's edits.
        private OleDbConnection ADOAccess, ADODataBase, dbConnection;

        private DBTreeView XMLTrVw => XMLVw.XMLTrVw;

        // The Load handler the constructor subscribes; FrmMain_Load holds the body.
        private void frmMain_Load(object sender, EventArgs e)
        {
            StartPosition = FormStartPosition.Manual; // Mono centres a CenterScreen form after Load, over the saved position
            FrmMain_Load(sender, e);
            frmMain_Resize(sender, e); // the panes at the sizes Load restored
        }

        // Designer handler names, joined to the bodies of the same menu item or button.
        private void ToolStripMenuItem4_Click(object sender, EventArgs e) => mnuHelp_Click(sender, e);
        private void ToolStripMenuItem6_Click(object sender, EventArgs e) => mnuAbout_Click(sender, e);
        private void ToolStripMenuItem7_Click(object sender, EventArgs e) => OpenItem_Click(sender, e);
        private void ToolStripMenuItem8_Click(object sender, EventArgs e) => SaveTargetItem_Click(sender, e);
        private void ToolStripMenuItem9_Click(object sender, EventArgs e) => CreateDtdItem_Click(sender, e);
        private void ToolStripMenuItem10_Click(object sender, EventArgs e) => CreateXsdItem_Click(sender, e);
        private void ToolStripMenuItem11_Click(object sender, EventArgs e) => CreateXmlItem_Click(sender, e);
        private void ToolStripMenuItem12_Click(object sender, EventArgs e) => ShowInBrowserItem_Click(sender, e);
        private void ToolStripMenuItem14_Click(object sender, EventArgs e) => mnuExit_Click(sender, e);
        private void ToolStripMenuItem15_Click(object sender, EventArgs e) => SecureCode_Click(sender, e);
        private void ToolStripMenuItem16_Click(object sender, EventArgs e) => mnuTagSetup_Click(sender, e);
        private void ToolStripMenuItem18_Click(object sender, EventArgs e) => mnuOptions_Click(sender, e);
        private void ToolStripMenuItem28_Click(object sender, EventArgs e) => ShowWelcomeItem_Click(sender, e);
        private void ToolStripMenuItem30_Click(object sender, EventArgs e) => ProcessItem_Click(sender, e);
        private void tsmnConvertXML_Click(object sender, EventArgs e) => OpenInXmlFoxAdvance_Click(sender, e);
        private void btnOptions_Click(object sender, EventArgs e) => mnuOptions_Click(sender, e);
        private void btnScript_Click(object sender, EventArgs e) => RunScript_Click(sender, e);
        private void mnuCreateView_Click(object sender, EventArgs e) => CreateNewView();
        private void menuColumn_Opened(object sender, EventArgs e) => ColumnContextMenu_Opening(sender, e);
        private void menuColumn1_Click(object sender, EventArgs e) => setInvisibleMenu_Click(sender, e);
        private void menuColumn2_Click(object sender, EventArgs e) => moveRightMenu_Click(sender, e);
        private void menuColumn3_Click(object sender, EventArgs e) => moveLeftMenu_Click(sender, e);
        private void menuColumn4_Click(object sender, EventArgs e) => fixSelectColumn_Click(sender, e);
        private void menuColumn5_Click(object sender, EventArgs e) => distinctCountMenu_Click(sender, e);
        private void menuColumn6_Click(object sender, EventArgs e) => uniqueFilterMenu_Click(sender, e);
        // While the column menu is open the pointer may cross other cells (Mono reports them); the menu keeps its column.
        private void DataGridView1_CellMouseEnter(object sender, DataGridViewCellEventArgs e) { if (!menuColumn.Visible) DataGridView1_CellClick(sender, e); }

        /// <summary>
        /// The toolbar buttons and the menu items that InitializeComponent creates without a
        /// property do what their menu twins do.
        /// </summary>
        private void WireUndeclaredControls()
        {
            tlBtnFileOpen.Click += ToolStripMenuItem7_Click;
            tlBtnDBOpen.Click += ToolStripMenuItem30_Click;
            tlBtnSave.Click += ToolStripMenuItem8_Click;
            tlBtnDTD.Click += ToolStripMenuItem9_Click;
            tlBtnXSD.Click += ToolStripMenuItem10_Click;
            tlBtnXML.Click += ToolStripMenuItem11_Click;
            tlBtnIE.Click += ToolStripMenuItem12_Click;
            tlBtnXML2.Click += tsmnConvertXML_Click;
            ToolStripMenuItem20.Click += mnuMicros_Click;
            ToolStripMenuItem26.Click += mnuXmlFox_Click;
            mnuDeleteTable.Click += (sender, e) => DropObject(0);
            mnuDeleteView.Click += (sender, e) => DropObject(1);
            ToolStripMenuItem23.Click += ToolStripMenuItem23_Click;
            ToolStripMenuItem24.Click += ToolStripMenuItem24_Click;
            ToolStripMenuItem25.Click += ToolStripMenuItem25_Click;
            PrintDocument1.PrintPage += PrintDocument1_PrintPage;
            DataGridView1.ColumnHeaderMouseClick += DataGridView1_ColumnHeaderMouseClick;
            btnLeft.Click += btnLeft_Click;
            btnRght.Click += btnRght_Click;
            btnSourceTarget.Click += btnSourceTarget_Click;
        }

        /// <summary>
        /// Lays the panes out between the Source/Target labels and the status bar, and the right
        /// pane and its toggle button against the right edge, as spltrCenter_MouseUp lays them
        /// out. Resize is hooked before InitializeComponent, so early calls meet missing controls
        /// and are skipped.
        /// </summary>
        private void frmMain_Resize(object sender, EventArgs e)
        {
            try
            {
                pnlLeft.Top = pnlRight.Top = spltrCenter.Top = lblSource.Bottom;
                pnlLeft.Height = pnlRight.Height = spltrCenter.Height = checked(StatusStrip1.Top - lblSource.Bottom);
                spltrCenter.Left = checked(pnlLeft.Width + 1);
                pnlRight.Width = checked(Width - pnlLeft.Width - 11);
                pnlRight.Left = checked(pnlLeft.Width + 3);
                lblTarget.Width = pnlRight.Width;
                lblSource.Width = pnlLeft.Width;
                btnLeft.Left = checked(spltrCenter.Left - 15);
                lblTarget.Left = pnlRight.Left;
                XMLVw.cSize = pnlRight.Size;
                btnRght.Left = checked(Width - SystemInformation.BorderSize.Width * 2 - SystemInformation.FrameBorderSize.Width * 2 - 15);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        private void TabPage2_VisibleChanged(object sender, EventArgs e)
        {
            rchScript.Height = checked(pnlScript.Height - 23);
        }

        private void ToolStripMenuItem27_Click(object sender, EventArgs e)
        {
            try
            {
                System.Diagnostics.Process.Start(ModuleAndClass.ModMain.PubLink);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show("Internet connection problem!", "XML Converter", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Applies the grid options LoadSettings has just read (GlobModl.DGV*) to DataGridView1.
        /// </summary>
        private void ApplyGridSettings()
        {
            DataGridView grid = DataGridView1;
            grid.EditMode = (DataGridViewEditMode)Enum.Parse(typeof(DataGridViewEditMode), GlobModl.DGVEditMode);
            grid.AutoSizeRowsMode = (DataGridViewAutoSizeRowsMode)Enum.Parse(typeof(DataGridViewAutoSizeRowsMode), GlobModl.DGVAutoSizeRowsMode);
            grid.CellBorderStyle = (DataGridViewCellBorderStyle)Enum.Parse(typeof(DataGridViewCellBorderStyle), GlobModl.DGVCellBorderStyle);
            grid.AllowUserToResizeRows = GlobModl.DGVAllowUserToResizeRows;
            grid.SelectionMode = (DataGridViewSelectionMode)Enum.Parse(typeof(DataGridViewSelectionMode), GlobModl.DGVSelectionMode);
            grid.DefaultCellStyle.WrapMode = GlobModl.DGVRowsWrapMode ? DataGridViewTriState.True : DataGridViewTriState.False;
            // Mono sizes columns by their cells while a binding is still adding them, and fails
            // there; so the grid binds unsized and each binding's columns are sized once bound.
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None;
            grid.DataBindingComplete -= SizeGridColumns;
            grid.DataBindingComplete += SizeGridColumns;
            grid.AllowUserToResizeColumns = GlobModl.DGVAllowUserToResizeColumns;
            grid.AlternatingRowsDefaultCellStyle.BackColor = GlobModl.AlternateColors ? Color.FromArgb(Conversions.ToInteger(GlobModl.DataGridAltBackColor)) : Color.Empty;
            grid.DefaultCellStyle.Font = new Font(GlobModl.GridFont, Conversions.ToInteger(GlobModl.GridFontSize), XMLTrVw.FontValue(GlobModl.GridFontStyle));
            SizeGridColumns(grid, null);
        }

        private void SizeGridColumns(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            var mode = (DataGridViewAutoSizeColumnsMode)Enum.Parse(typeof(DataGridViewAutoSizeColumnsMode), GlobModl.DGVAutoSizeColumnsMode);
            if (mode == DataGridViewAutoSizeColumnsMode.None || mode == DataGridViewAutoSizeColumnsMode.Fill)
                DataGridView1.AutoSizeColumnsMode = mode;
            else
                DataGridView1.AutoResizeColumns(mode);
        }

        // The actions of RunButton_Click, ExportButton_Click and ExecuteButton_Click, which no
        // control raises, and the column letters of Xls2Mdb's row range have no body; each throws.
        private void Export(int mode) => throw new NotImplementedException();
        private void Execute() => throw new NotImplementedException();
        private void Run() => throw new NotImplementedException();
        private string CellColName(int column) => throw new NotImplementedException();
    }
}

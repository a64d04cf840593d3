/*
 * Holds the main form's state and its references to controls, dialogs, printing objects and
 * database connections, and exposes many of those controls through properties. Some property
 * setters also move an event handler (Click, CellMouseEnter, PrintPage or Opened) off the control
 * previously held and onto the newly assigned one. Assigning through the property is what keeps a
 * handler attached. Writing the backing field directly stores the reference but subscribes
 * nothing. Every setter is synchronized on the form instance, while getters take no lock and
 * simply return the field.
 */
using System.Collections.Concurrent;
using System.Data.OleDb;
using System.Diagnostics;
using System.Drawing.Printing;


namespace XMLConverter
{
	public partial class frmMain : System.Windows.Forms.Form
	{
		/// <summary>
		/// These index, position and count fields start at zero, as int fields do. A stored 0
		/// therefore cannot be told apart from a value that was never assigned, and for the index
		/// fields 0 is also a valid first row or column.
		/// </summary>
		private int _currentColumnIndex;
		private int _currentRowIndex;
		private int _previousColumnIndex;
		private int _previousRowIndex;
		private int _formLeft;
		private int _formTop;
		private int _formWidth;
		private int _formHeight;
		private int _tableCount;
		private int _fileCount;
		/// <summary>
		/// Boolean flags start out false, so any state they track begins as not loading, not
		/// connected, not dirty and not closing until code sets them.
		/// </summary>
		private bool _isLoading;
		private int _selectedIndex;
		/// <summary>
		/// String fields start as null rather than empty. Code that reads a file name, table name
		/// or path before it is assigned must allow for null, for example when calling string
		/// methods or building paths.
		/// </summary>
		private string _currentFileName;
		private string _currentTableName;
		private string _currentPath;
		private string _outputPath;
		private bool _isConnected;
		private bool _isDirty;
		private bool _isClosing;
		private int _mruCount;
		/// <summary>
		/// The array reference is null until an array is created and assigned. Its length is not
		/// tied to any grid's column count by anything in these declarations, so index checks
		/// against it are the reader's responsibility.
		/// </summary>
		private bool[] _columnVisible;
		/// <summary>
		/// Backing field for the mnutvwData property, whose setter only stores the reference and
		/// wires no events.
		/// </summary>
		private System.Windows.Forms.ContextMenuStrip _mnutvwData;
		/// <summary>
		/// Starts as null, and so does every other object field here, until something assigns it.
		/// Readers need a null check before touching tables or rows.
		/// </summary>
		private System.Data.DataSet _dataSet;
		private string[] _fileNames;
		/// <summary>
		/// Two separate OleDb connections can be held at once. OleDbConnection is disposable and
		/// holds a database handle while open, so whoever opens each one is responsible for closing
		/// or disposing it. Replacing the field does not close the old connection.
		/// </summary>
		private OleDbConnection _connection;
		private OleDbConnection _targetConnection;
		/// <summary>
		/// Printing counters and flags; as ints and bools they begin at zero and false, so a new
		/// print run relies on them being reset before pages are produced.
		/// </summary>
		private int _printRowIndex;
		private int _printColumnIndex;
		private int _printPageNumber;
		private int _printPageCount;
		private string _printTitle;
		private bool _printMorePages;
		private int _printStartColumn;
		/// <summary>
		/// Backing fields for the wrapper properties further down. Reading a field gives the same
		/// result as reading its property. Writing a field directly skips the handler detach and
		/// attach that several setters perform.
		/// </summary>
		private System.Windows.Forms.StatusStrip _StatusStrip1;
		private System.Windows.Forms.ToolStripMenuItem _ToolStripMenuItem27;
		/// <summary>
		/// Holds the grid behind the DataGridView1 property. Only assignment through that property
		/// keeps CellMouseEnter subscribed to the grid currently stored here.
		/// </summary>
		private System.Windows.Forms.DataGridView _DataGridView1;
		private System.Windows.Forms.BindingSource _BindingSource1;
		private System.Windows.Forms.BindingNavigator _BindingNavigator1;
		private System.Windows.Forms.ToolStripButton _BindingNavigatorAddNewItem;
		private System.Windows.Forms.ToolStripLabel _BindingNavigatorCountItem;
		private System.Windows.Forms.ToolStripButton _BindingNavigatorDeleteItem;
		private System.Windows.Forms.ToolStripButton _BindingNavigatorMoveFirstItem;
		private System.Windows.Forms.ToolStripButton _BindingNavigatorMovePreviousItem;
		private System.Windows.Forms.ToolStripSeparator _BindingNavigatorSeparator;
		private System.Windows.Forms.ToolStripTextBox _BindingNavigatorPositionItem;
		private System.Windows.Forms.ToolStripSeparator _BindingNavigatorSeparator1;
		private System.Windows.Forms.ToolStripButton _BindingNavigatorMoveNextItem;
		private System.Windows.Forms.ToolStripButton _BindingNavigatorMoveLastItem;
		private System.Windows.Forms.ToolStripSeparator _BindingNavigatorSeparator2;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator1;
		private System.Windows.Forms.ToolStripButton _btnOptions;
		private System.Windows.Forms.ToolStripButton _btnPrint;
		private System.Windows.Forms.ToolStripButton _btnFilter;
		/// <summary>
		/// Holds the print document behind PrintDocument2. Its PrintPage subscription is maintained
		/// only when the property is assigned.
		/// </summary>
		private System.Drawing.Printing.PrintDocument _PrintDocument2;
		/// <summary>
		/// The context menu and its six items are each wrapped by a property below whose setter
		/// wires one event: Opened for the menu, Click for each item.
		/// </summary>
		private System.Windows.Forms.ContextMenuStrip _menuColumn;
		private System.Windows.Forms.ToolStripMenuItem _menuColumn1;
		private System.Windows.Forms.ToolStripMenuItem _menuColumn2;
		private System.Windows.Forms.ToolStripMenuItem _menuColumn3;
		private System.Windows.Forms.ToolStripMenuItem _menuColumn4;
		private System.Windows.Forms.ToolStripMenuItem _menuColumn5;
		private System.Windows.Forms.ToolStripMenuItem _menuColumn6;
		private XMLView _XMLVw;
		private ImagingVariables _imagingVariables;
		private System.Windows.Forms.ToolStripLabel _lblDGVTitle;
		private System.Windows.Forms.ToolStripStatusLabel _lblStatus;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator2;
		private System.Windows.Forms.ToolStripMenuItem _tsmnConvertXML;
		private System.Windows.Forms.Label _lblOpenTable;
		private System.Windows.Forms.ToolStripMenuItem _ToolStripMenuItem28;
		/// <summary>
		/// Starts at zero like the other indices, so column 0 and "no column recorded yet" look the
		/// same.
		/// </summary>
		private int _mouseColumnIndex;

		#region "Windows Form Designer generated code "

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Menu, panel, tree, dialog and label references. Each is null until assigned and is
		/// declared without a wrapping property.
		/// </summary>
		private System.Windows.Forms.MenuStrip _mnuMain;
		private System.Windows.Forms.ToolStripMenuItem _mnuDBFile;
		private System.Windows.Forms.ToolStripMenuItem _mnuDBFileMRUFile;
		private System.Windows.Forms.Panel _pnlTOC;
		private System.Windows.Forms.Panel _pnlData;
		private System.Windows.Forms.ImageList _ImageList1;
		private System.Windows.Forms.Panel _pnlTableName;
		private System.Windows.Forms.ProgressBar _pgbarLoadDocument;
		private System.Windows.Forms.TreeView _tvwData;
		private System.Windows.Forms.OpenFileDialog _dlgOpenDBFile;
		private System.Windows.Forms.SaveFileDialog _dlgSaveFile;
		private System.Windows.Forms.Label _lblViewRelatedTable;
		private System.Windows.Forms.Label __lbl_0;
		private System.Windows.Forms.PictureBox _picMessage;
		private System.Windows.Forms.Splitter _Splitter2;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileAdd;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileNewOBDC;
		private System.Windows.Forms.ToolStripSeparator _mnuDBFileSep2;
		private System.Windows.Forms.ToolStripMenuItem _ConvertSelectedXMLToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileDisconnect;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileExit;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileSaveCurrentTable;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFilePrintTable;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFilePrintQuery;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileCloseTable;
		private System.Windows.Forms.ToolStripSeparator _Separator1;
		private System.Windows.Forms.ToolStripMenuItem _mnuHelp;
		private System.Windows.Forms.ToolStripMenuItem _mnuHelpAbout;
		private System.Windows.Forms.ToolStripMenuItem _mnuHelpLicense;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator6;
		private System.Windows.Forms.ToolStripMenuItem _mnuTools;
		private System.Windows.Forms.ToolStripMenuItem _mnuToolsOptions;
		private System.Windows.Forms.Label _lblLinkToNextRecord;
		private System.Windows.Forms.ToolStripMenuItem _tabsToolStripMenuItem;
		private System.Windows.Forms.ImageList _ImageList2;
		private System.Windows.Forms.TabControl _tabContents;
		private System.Windows.Forms.TabPage _tabWeb;
		private System.Windows.Forms.TabPage _tabXML;
		private System.Windows.Forms.DataGrid _dataGrid1;
		private System.Windows.Forms.Panel _pnlWeb;
		private System.Windows.Forms.RichTextBox _rtbWeb;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuViewWebPage;
		private System.Windows.Forms.Label _lblOpenTitle;
		/// <summary>
		/// Button fields of type XPButton, declared as plain fields with no wrapping property.
		/// </summary>
		private XPButton _cmdLineToFileBrowser_0;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileImportError;
		private System.Windows.Forms.ToolStripMenuItem _mnuFailedImportsShow;
		private System.Windows.Forms.ToolStripMenuItem _keyViolationsToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _ReviewKeysOnTableImportToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator _tsmnuDBFileSep5;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuViewChart;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator16;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator3;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator4;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator5;
		private System.Windows.Forms.ToolStripMenuItem _mnuToolsConvertSelectedTable;
		private System.Windows.Forms.ToolStripMenuItem _dataGridViewMenu;
		private System.Windows.Forms.ToolStripMenuItem _exportToXMLToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _saveSelectedCellToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _showAllColumnsToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileSchema;
		private System.Windows.Forms.ToolStripMenuItem _mnuHelpBugs;
		private System.Windows.Forms.ToolStripMenuItem _OpenInToolStripMenuItem;
		private XPButton _cmdConvertSelectedTable;
		private XPButton _cmdImportCurrentDB;
		private XPButton _cmdSaveCurrentTable;
		private XPButton _cmdShowDesign;
		private XPButton _cmdCloseTable;
		private XPButton _cmdShowSchema;
		private XPButton _cmdShowRelatedTable;
		private XPButton _cmdShowKeyDesign;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileContents;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator7;
		private XPButton _cmdShowQuery;
		private XPButton _cmdShowVBA;
		private XPButton _cmdDeleteTable;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator8;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileDelKeys;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileDelTableData;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileAddKeys;
		/// <summary>
		/// A second print document held separately from _PrintDocument2. Only _PrintDocument2 has a
		/// property whose setter subscribes PrintPage.
		/// </summary>
		private System.Drawing.Printing.PrintDocument _PrintDocument1;
		private System.Windows.Forms.PrintPreviewDialog _PrintPreviewDialog;
		private System.Windows.Forms.PrintDialog _PrintDialog;
		private System.Windows.Forms.PageSetupDialog _PageSetupDialog;
		private System.Windows.Forms.ToolStripMenuItem _tsmnuDBFileCompactDBFile;
		/// <summary>
		/// Null until assigned, like the other string fields, so an empty selection and no
		/// selection are both possible distinct states to check.
		/// </summary>
		private string _selectedXmlFile;
		/// <summary>
		/// Begins at zero. Nothing in these declarations keeps it in step with _columnVisible.
		/// </summary>
		private int _hiddenColumnCount;
		private DataGridViewPrint _gridPrinter;

		/// <summary>
		/// Private pass-through property. Its getter returns the field, and its setter stores the
		/// value without touching any events.
		/// </summary>
		private System.Windows.Forms.ContextMenuStrip mnutvwData
		{
			// DebuggerNonUserCode marks the accessor as non-user code, so the debugger steps over
			// it instead of stopping inside.
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _mnutvwData;
			}
			// Synchronized on an instance member locks the form instance for the length of the
			// setter. Two threads assigning properties are serialized, but getters are unlocked
			// and can read a field while a setter runs.
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_mnutvwData = value;
			}
		}
		/// <summary>
		/// Plain wrapper: the getter returns the field and the setter replaces it with no event
		/// handling.
		/// </summary>
		internal virtual System.Windows.Forms.StatusStrip StatusStrip1
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _StatusStrip1;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_StatusStrip1 = value;
			}
		}
		/// <summary>
		/// The setter keeps Click bound to whichever item is current. Assigning item A and then
		/// item B first leaves A with one handler. The second assignment detaches it from A and
		/// attaches it to B, so A ends with none and B with one. Assigning the same item twice
		/// removes and re-adds the handler, leaving exactly one subscription. Assigning null
		/// detaches from the old item and stores null.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem27
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _ToolStripMenuItem27;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				// The first assignment finds the field null. Without this check, accessing Click
				// on null would throw NullReferenceException.
				if (_ToolStripMenuItem27 != null)
				{
					_ToolStripMenuItem27.Click -= ToolStripMenuItem27_Click;
				}
				// The field must be replaced between the detach and the attach. Swapping the order
				// would unsubscribe from the new item instead of the old one.
				_ToolStripMenuItem27 = value;
				// A null value skips attaching, so clearing the property leaves no item holding
				// the handler.
				if (_ToolStripMenuItem27 != null)
				{
					_ToolStripMenuItem27.Click += ToolStripMenuItem27_Click;
				}
			}
		}
		/// <summary>
		/// Only CellMouseEnter is moved between grids here. Other grid events are not re-subscribed
		/// when the grid is replaced.
		/// </summary>
		internal virtual System.Windows.Forms.DataGridView DataGridView1
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _DataGridView1;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				// Detaching from the outgoing grid stops it from still calling
				// DataGridView1_CellMouseEnter after another grid is assigned.
				if (_DataGridView1 != null)
				{
					_DataGridView1.CellMouseEnter -= DataGridView1_CellMouseEnter;
				}
				_DataGridView1 = value;
				if (_DataGridView1 != null)
				{
					_DataGridView1.CellMouseEnter += DataGridView1_CellMouseEnter;
				}
			}
		}
		/// <summary>
		/// Plain wrapper for the binding source; the setter wires nothing.
		/// </summary>
		internal virtual System.Windows.Forms.BindingSource BindingSource1
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingSource1;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingSource1 = value;
			}
		}
		/// <summary>
		/// The binding navigator and its buttons, labels and separators below are plain wrappers.
		/// Replacing them through these properties attaches no handlers of this form.
		/// </summary>
		internal virtual System.Windows.Forms.BindingNavigator BindingNavigator1
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigator1;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigator1 = value;
			}
		}
		/// <summary>
		/// Plain wrapper for the add-new button; no Click handler of this form is attached by the
		/// setter.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripButton BindingNavigatorAddNewItem
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorAddNewItem;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorAddNewItem = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripLabel BindingNavigatorCountItem
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorCountItem;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorCountItem = value;
			}
		}
		/// <summary>
		/// Plain wrapper for the delete button; the setter subscribes no event.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripButton BindingNavigatorDeleteItem
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorDeleteItem;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorDeleteItem = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton BindingNavigatorMoveFirstItem
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorMoveFirstItem;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorMoveFirstItem = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton BindingNavigatorMovePreviousItem
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorMovePreviousItem;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorMovePreviousItem = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator BindingNavigatorSeparator
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorSeparator;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorSeparator = value;
			}
		}
		/// <summary>
		/// Plain wrapper for the position text box; the setter subscribes no event.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripTextBox BindingNavigatorPositionItem
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorPositionItem;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorPositionItem = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator BindingNavigatorSeparator1
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorSeparator1;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorSeparator1 = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton BindingNavigatorMoveNextItem
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorMoveNextItem;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorMoveNextItem = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripButton BindingNavigatorMoveLastItem
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorMoveLastItem;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorMoveLastItem = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator BindingNavigatorSeparator2
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _BindingNavigatorSeparator2;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_BindingNavigatorSeparator2 = value;
			}
		}
		/// <summary>
		/// Plain wrapper for a toolbar separator.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator1
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _ToolStripSeparator1;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_ToolStripSeparator1 = value;
			}
		}
		/// <summary>
		/// Moves btnOptions_Click from the previously held button to the newly assigned one.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripButton btnOptions
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _btnOptions;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_btnOptions != null)
				{
					_btnOptions.Click -= btnOptions_Click;
				}
				_btnOptions = value;
				if (_btnOptions != null)
				{
					_btnOptions.Click += btnOptions_Click;
				}
			}
		}
		/// <summary>
		/// Moves btnPrint_Click to the new button, using the same detach, assign and attach order
		/// as the other wired setters.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripButton btnPrint
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _btnPrint;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_btnPrint != null)
				{
					_btnPrint.Click -= btnPrint_Click;
				}
				_btnPrint = value;
				if (_btnPrint != null)
				{
					_btnPrint.Click += btnPrint_Click;
				}
			}
		}
		/// <summary>
		/// Moves btnFilter_Click to the new button. Assigning null leaves no button raising it.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripButton btnFilter
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _btnFilter;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_btnFilter != null)
				{
					_btnFilter.Click -= btnFilter_Click;
				}
				_btnFilter = value;
				if (_btnFilter != null)
				{
					_btnFilter.Click += btnFilter_Click;
				}
			}
		}
		/// <summary>
		/// PrintPage is raised by PrintDocument for each page while printing. Keeping the handler
		/// on the currently stored document matters because a document without it produces no page
		/// content.
		/// </summary>
		internal virtual System.Drawing.Printing.PrintDocument PrintDocument2
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _PrintDocument2;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				// Detaching from the old document prevents both documents from calling
				// PrintDocument2_PrintPage after the property is reassigned.
				if (_PrintDocument2 != null)
				{
					_PrintDocument2.PrintPage -= PrintDocument2_PrintPage;
				}
				_PrintDocument2 = value;
				if (_PrintDocument2 != null)
				{
					_PrintDocument2.PrintPage += PrintDocument2_PrintPage;
				}
			}
		}
		/// <summary>
		/// Private wrapper for the column context menu. Its setter moves the Opened handler rather
		/// than a Click handler.
		/// </summary>
		private System.Windows.Forms.ContextMenuStrip menuColumn
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _menuColumn;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_menuColumn != null)
				{
					_menuColumn.Opened -= menuColumn_Opened;
				}
				_menuColumn = value;
				if (_menuColumn != null)
				{
					_menuColumn.Opened += menuColumn_Opened;
				}
			}
		}
		/// <summary>
		/// Each of the six column menu items has its own handler, moved between items by the setter
		/// in the same way.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem menuColumn1
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _menuColumn1;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_menuColumn1 != null)
				{
					_menuColumn1.Click -= menuColumn1_Click;
				}
				_menuColumn1 = value;
				if (_menuColumn1 != null)
				{
					_menuColumn1.Click += menuColumn1_Click;
				}
			}
		}
		/// <summary>
		/// Moves menuColumn2_Click to the new item on assignment.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem menuColumn2
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _menuColumn2;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_menuColumn2 != null)
				{
					_menuColumn2.Click -= menuColumn2_Click;
				}
				_menuColumn2 = value;
				if (_menuColumn2 != null)
				{
					_menuColumn2.Click += menuColumn2_Click;
				}
			}
		}
		/// <summary>
		/// Moves menuColumn3_Click to the new item on assignment.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem menuColumn3
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _menuColumn3;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_menuColumn3 != null)
				{
					_menuColumn3.Click -= menuColumn3_Click;
				}
				_menuColumn3 = value;
				if (_menuColumn3 != null)
				{
					_menuColumn3.Click += menuColumn3_Click;
				}
			}
		}
		/// <summary>
		/// Moves menuColumn4_Click to the new item on assignment.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem menuColumn4
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _menuColumn4;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_menuColumn4 != null)
				{
					_menuColumn4.Click -= menuColumn4_Click;
				}
				_menuColumn4 = value;
				if (_menuColumn4 != null)
				{
					_menuColumn4.Click += menuColumn4_Click;
				}
			}
		}
		/// <summary>
		/// Moves menuColumn5_Click to the new item on assignment.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem menuColumn5
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _menuColumn5;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_menuColumn5 != null)
				{
					_menuColumn5.Click -= menuColumn5_Click;
				}
				_menuColumn5 = value;
				if (_menuColumn5 != null)
				{
					_menuColumn5.Click += menuColumn5_Click;
				}
			}
		}
		/// <summary>
		/// Moves menuColumn6_Click to the new item on assignment.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem menuColumn6
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _menuColumn6;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_menuColumn6 != null)
				{
					_menuColumn6.Click -= menuColumn6_Click;
				}
				_menuColumn6 = value;
				if (_menuColumn6 != null)
				{
					_menuColumn6.Click += menuColumn6_Click;
				}
			}
		}
		/// <summary>
		/// Private plain wrapper; the setter stores the reference and subscribes nothing.
		/// </summary>
		private XMLView XMLVw
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _XMLVw;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_XMLVw = value;
			}
		}
		/// <summary>
		/// Plain wrapper for the toolbar title label.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripLabel lblDGVTitle
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _lblDGVTitle;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblDGVTitle = value;
			}
		}
		/// <summary>
		/// Plain wrapper for the status bar label; assigning it wires no events.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripStatusLabel lblStatus
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _lblStatus;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblStatus = value;
			}
		}
		internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator2
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _ToolStripSeparator2;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_ToolStripSeparator2 = value;
			}
		}
		/// <summary>
		/// Moves tsmnConvertXML_Click to the newly assigned menu item.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem tsmnConvertXML
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _tsmnConvertXML;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_tsmnConvertXML != null)
				{
					_tsmnConvertXML.Click -= tsmnConvertXML_Click;
				}
				_tsmnConvertXML = value;
				if (_tsmnConvertXML != null)
				{
					_tsmnConvertXML.Click += tsmnConvertXML_Click;
				}
			}
		}
		/// <summary>
		/// Plain wrapper for a label; no events are wired.
		/// </summary>
		internal virtual System.Windows.Forms.Label lblOpenTable
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _lblOpenTable;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblOpenTable = value;
			}
		}
		/// <summary>
		/// Moves ToolStripMenuItem28_Click to the newly assigned item, detaching it from any
		/// previous one first.
		/// </summary>
		internal virtual System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem28
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return _ToolStripMenuItem28;
			}
			[System.Diagnostics.DebuggerNonUserCode()]
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (_ToolStripMenuItem28 != null)
				{
					_ToolStripMenuItem28.Click -= ToolStripMenuItem28_Click;
				}
				_ToolStripMenuItem28 = value;
				if (_ToolStripMenuItem28 != null)
				{
					_ToolStripMenuItem28.Click += ToolStripMenuItem28_Click;
				}
			}
		}

		#endregion
	}
}

/*
 * Sets up the form's starting state and exposes its controls through properties whose setters
 * attach this form's event handlers. The constructor first subscribes to the form's own Resize,
 * Closing and Load events and gives the state fields their starting values. It then calls
 * InitializeComponent, and finally WireUndeclaredControls. When a property that carries events is
 * assigned, its setter removes the handlers from the control it held and adds them to the new one,
 * so each handler stays on the stored control only. Properties without a setter body only store
 * the reference and connect no events.
 */
using System.Data;
using System.Runtime.CompilerServices;
using XMLConverter;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;


namespace XMLConverter
{
    public partial class frmMain : System.Windows.Forms.Form
    {

        /// <summary>
        /// Builds the form in a fixed order: subscriptions to the form's own events, then the state
        /// fields, then InitializeComponent, then the remaining wiring. Moving InitializeComponent
        /// earlier would let it run before the fields below are assigned.
        /// </summary>
        public frmMain()
        {
            // These three subscriptions go straight onto the form rather than through a property
            // setter, so they stay attached for the form's whole life. Closing is the older
            // cancelable close event, raised before the form shuts.
            Resize += frmMain_Resize;
            Closing += frmMain_Closing;
            Load += frmMain_Load;
            // Every flag starts false and every counter starts at zero, so the form opens with
            // none of these modes active.
            isSplitting = false;
            splitStart = 0;
            _isLoading = false;
            isBusy = false;
            isModified = false;
            // With 257 elements the valid indexes run from 0 to 256; index 257 throws
            // IndexOutOfRangeException. Each entry starts false because a new bool array is
            // zero-filled.
            arrColumnState = new bool[257];
            mnutvwData = new ContextMenuStrip();
            scriptData = new DataSet();
            // One slot, index 0, holding null rather than an empty array, so reading element 0
            // returns null instead of throwing an index error.
            selectedTables = new string[1];
            currentColumn = 0;
            menuColumn = new ContextMenuStrip();
            // XMLView is created with the argument true, before InitializeComponent, along with
            // the two context menus and the DataSet above.
            XMLVw = new XMLView(true);
            _imagingVariables = new ImagingVariables();
            // Every field above is assigned before this call. If a handler hooked by one of the
            // property setters fires while it runs, the fields that handler reads already hold
            // values instead of null.
            InitializeComponent();
            // Called last, so it runs only after InitializeComponent has returned.
            WireUndeclaredControls();
        }

        //Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            // Only a true disposing, meaning a call through Dispose() rather than from the
            // finalizer, releases the component container. During finalization, other managed
            // objects may already have been collected.
            if (disposing)
            {
                // components can be null, and this check keeps Dispose from throwing a
                // NullReferenceException in that case.
                if ((components != null))
                {
                    components.Dispose();
                }
            }
            // The base call runs whether disposing is true or false, so Form's own cleanup always
            // happens.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Each property in this file follows one pattern. The getter returns the backing field,
        /// and DebuggerStepThrough makes the debugger step over both accessors. The setter is
        /// marked Synchronized, which for an instance member locks on the form itself, so no two
        /// setters run at once on the same form.
        /// </summary>
        internal virtual MenuStrip MainMenu1
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _MainMenu1; }
            // The lock covers only the set accessor, and the getter reads the field without it, so
            // a read can overlap a setter running on another thread.
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _MainMenu1 = value; }
        }
        /// <summary>
        /// No handler is attached in this setter, so assigning a different item only swaps the
        /// reference and carries no events over.
        /// </summary>
        internal virtual ToolStripMenuItem ToolStripMenuItem1
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem1; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _ToolStripMenuItem1 = value; }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem2
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem2; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _ToolStripMenuItem2 = value; }
        }
        internal virtual Panel pnlLeft
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _pnlLeft; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _pnlLeft = value; }
        }
        internal virtual Panel pnlRight
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _pnlRight; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _pnlRight = value; }
        }
        internal virtual ImageList imgList
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _imgList; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _imgList = value; }
        }
        internal virtual Panel pnlTop
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _pnlTop; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _pnlTop = value; }
        }
        internal virtual ProgressBar prgrBar
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _prgrBar; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _prgrBar = value; }
        }
        /// <summary>
        /// Carries the tree's AfterCheck and AfterSelect handlers. Replacing the tree moves both of
        /// them to the new one.
        /// </summary>
        internal virtual TreeView tvwData
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _tvwData; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Detaching from the old tree first matters. Without it, the replaced tree would
                // keep raising events into this form. Assigning the same tree twice would also
                // leave each handler subscribed twice, so it would run twice per check or
                // selection.
                if (_tvwData != null)
                {
                    _tvwData.AfterCheck -= tvwData_AfterCheck;
                    _tvwData.AfterSelect -= tvwData_AfterSelect;
                }
                _tvwData = value;
                // With a null value nothing is hooked, so assigning null only detaches the
                // handlers from the old tree, and the getter then returns null.
                if (_tvwData != null)
                {
                    _tvwData.AfterCheck += tvwData_AfterCheck;
                    _tvwData.AfterSelect += tvwData_AfterSelect;
                }
            }
        }
        /// <summary>
        /// This dialog only stores the reference and attaches no handler, unlike dlgSave below.
        /// </summary>
        internal virtual OpenFileDialog dlgOpen
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _dlgOpen; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _dlgOpen = value; }
        }
        /// <summary>
        /// FileOk is raised when the user confirms a file but before the dialog closes. Its
        /// CancelEventArgs can keep the dialog open, so the hooked handler runs while the choice
        /// can still be refused.
        /// </summary>
        internal virtual SaveFileDialog dlgSave
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _dlgSave; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Same remove-then-add order as the tree view. Example: setting the same dialog
                // twice ends with one FileOk subscription, because the removal here takes away the
                // one added by the first assignment.
                if (_dlgSave != null)
                {
                    _dlgSave.FileOk -= dlgSave_FileOk;
                }
                _dlgSave = value;
                if (_dlgSave != null)
                {
                    _dlgSave.FileOk += dlgSave_FileOk;
                }
            }
        }
        /// <summary>
        /// Labels in this file carry no handlers, so their setters only store the reference.
        /// </summary>
        internal virtual Label lblSource
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _lblSource; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _lblSource = value; }
        }
        internal virtual Label lblTarget
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _lblTarget; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _lblTarget = value; }
        }
        /// <summary>
        /// A PictureBox whose three mouse events are moved as a set. The new box gets the full
        /// down, move and up sequence, and the old box keeps none of them.
        /// </summary>
        internal virtual PictureBox spltrCenter
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _spltrCenter; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // All three handlers are removed before the field changes. Otherwise, a drag that
                // began on the old box could still reach this form after the swap.
                if (_spltrCenter != null)
                {
                    _spltrCenter.MouseUp -= spltrCenter_MouseUp;
                    _spltrCenter.MouseMove -= spltrCenter_MouseMove;
                    _spltrCenter.MouseDown -= spltrCenter_MouseDown;
                }
                _spltrCenter = value;
                // The additions mirror the removals one for one. Adding an event here without also
                // removing it above would stack a duplicate subscription each time the box is
                // reassigned.
                if (_spltrCenter != null)
                {
                    _spltrCenter.MouseUp += spltrCenter_MouseUp;
                    _spltrCenter.MouseMove += spltrCenter_MouseMove;
                    _spltrCenter.MouseDown += spltrCenter_MouseDown;
                }
            }
        }
        /// <summary>
        /// Unlike spltrCenter, this Splitter has no mouse handlers attached by its setter.
        /// </summary>
        internal virtual Splitter Splitter1
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _Splitter1; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _Splitter1 = value; }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem3
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem3; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _ToolStripMenuItem3 = value; }
        }
        /// <summary>
        /// Each menu item property here with a setter body hooks exactly one Click handler, named
        /// after the item, using the same remove-then-add steps as the tree view.
        /// </summary>
        internal virtual ToolStripMenuItem ToolStripMenuItem4
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem4; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // If the setter is given null, Click is only removed from the previous item and
                // nothing is added, so the handler is then attached to no item.
                if (_ToolStripMenuItem4 != null)
                {
                    _ToolStripMenuItem4.Click -= ToolStripMenuItem4_Click;
                }
                _ToolStripMenuItem4 = value;
                if (_ToolStripMenuItem4 != null)
                {
                    _ToolStripMenuItem4.Click += ToolStripMenuItem4_Click;
                }
            }
        }
        /// <summary>
        /// Although named like the menu items, this property is typed as ToolStripSeparator. Its
        /// setter attaches no Click handler and only stores the reference.
        /// </summary>
        internal virtual ToolStripSeparator ToolStripMenuItem5
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem5; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _ToolStripMenuItem5 = value; }
        }
        /// <summary>
        /// Same Click pattern as ToolStripMenuItem4; reassigning the same item still leaves one
        /// subscription.
        /// </summary>
        internal virtual ToolStripMenuItem ToolStripMenuItem6
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem6; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem6 != null)
                {
                    _ToolStripMenuItem6.Click -= ToolStripMenuItem6_Click;
                }
                _ToolStripMenuItem6 = value;
                if (_ToolStripMenuItem6 != null)
                {
                    _ToolStripMenuItem6.Click += ToolStripMenuItem6_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem7
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem7; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem7 != null)
                {
                    _ToolStripMenuItem7.Click -= ToolStripMenuItem7_Click;
                }
                _ToolStripMenuItem7 = value;
                if (_ToolStripMenuItem7 != null)
                {
                    _ToolStripMenuItem7.Click += ToolStripMenuItem7_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem8
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem8; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem8 != null)
                {
                    _ToolStripMenuItem8.Click -= ToolStripMenuItem8_Click;
                }
                _ToolStripMenuItem8 = value;
                if (_ToolStripMenuItem8 != null)
                {
                    _ToolStripMenuItem8.Click += ToolStripMenuItem8_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem9
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem9; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem9 != null)
                {
                    _ToolStripMenuItem9.Click -= ToolStripMenuItem9_Click;
                }
                _ToolStripMenuItem9 = value;
                if (_ToolStripMenuItem9 != null)
                {
                    _ToolStripMenuItem9.Click += ToolStripMenuItem9_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem10
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem10; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem10 != null)
                {
                    _ToolStripMenuItem10.Click -= ToolStripMenuItem10_Click;
                }
                _ToolStripMenuItem10 = value;
                if (_ToolStripMenuItem10 != null)
                {
                    _ToolStripMenuItem10.Click += ToolStripMenuItem10_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem11
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem11; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem11 != null)
                {
                    _ToolStripMenuItem11.Click -= ToolStripMenuItem11_Click;
                }
                _ToolStripMenuItem11 = value;
                if (_ToolStripMenuItem11 != null)
                {
                    _ToolStripMenuItem11.Click += ToolStripMenuItem11_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem12
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem12; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem12 != null)
                {
                    _ToolStripMenuItem12.Click -= ToolStripMenuItem12_Click;
                }
                _ToolStripMenuItem12 = value;
                if (_ToolStripMenuItem12 != null)
                {
                    _ToolStripMenuItem12.Click += ToolStripMenuItem12_Click;
                }
            }
        }
        /// <summary>
        /// Another ToolStripSeparator; its setter stores the reference and attaches no handler.
        /// </summary>
        internal virtual ToolStripSeparator ToolStripMenuItem13
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem13; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _ToolStripMenuItem13 = value; }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem14
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem14; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem14 != null)
                {
                    _ToolStripMenuItem14.Click -= ToolStripMenuItem14_Click;
                }
                _ToolStripMenuItem14 = value;
                if (_ToolStripMenuItem14 != null)
                {
                    _ToolStripMenuItem14.Click += ToolStripMenuItem14_Click;
                }
            }
        }
        /// <summary>
        /// Written across more lines than its neighbours, but it works the same way as the other
        /// Click-carrying items.
        /// </summary>
        internal virtual ToolStripMenuItem ToolStripMenuItem15
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get
            {
                return _ToolStripMenuItem15;
            }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // The handler is removed from the previous item before the field is overwritten.
                // After that, the reference to the old item is gone and it could no longer be
                // unhooked from here.
                if (_ToolStripMenuItem15 != null)
                {
                    _ToolStripMenuItem15.Click -= ToolStripMenuItem15_Click;
                }

                _ToolStripMenuItem15 = value;
                if (_ToolStripMenuItem15 != null)
                {
                    _ToolStripMenuItem15.Click += ToolStripMenuItem15_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem16
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem16; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem16 != null)
                {
                    _ToolStripMenuItem16.Click -= ToolStripMenuItem16_Click;
                }
                _ToolStripMenuItem16 = value;
                if (_ToolStripMenuItem16 != null)
                {
                    _ToolStripMenuItem16.Click += ToolStripMenuItem16_Click;
                }
            }
        }
        /// <summary>
        /// A ToolStripSeparator again, so there is nothing to hook.
        /// </summary>
        internal virtual ToolStripSeparator ToolStripMenuItem17
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem17; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _ToolStripMenuItem17 = value; }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem18
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem18; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem18 != null)
                {
                    _ToolStripMenuItem18.Click -= ToolStripMenuItem18_Click;
                }
                _ToolStripMenuItem18 = value;
                if (_ToolStripMenuItem18 != null)
                {
                    _ToolStripMenuItem18.Click += ToolStripMenuItem18_Click;
                }
            }
        }
        internal virtual ToolStripMenuItem ToolStripMenuItem19
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem19; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem19 != null)
                {
                    _ToolStripMenuItem19.Click -= ToolStripMenuItem19_Click;
                }
                _ToolStripMenuItem19 = value;
                if (_ToolStripMenuItem19 != null)
                {
                    _ToolStripMenuItem19.Click += ToolStripMenuItem19_Click;
                }
            }
        }
        /// <summary>
        /// A plain store like the other labels; nothing is attached when it is replaced.
        /// </summary>
        internal virtual Label lblPrg
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _lblPrg; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _lblPrg = value; }
        }
        /// <summary>
        /// Hooks ToolStripMenuItem30_Click with the same remove-then-add order as the other menu
        /// items.
        /// </summary>
        internal virtual ToolStripMenuItem ToolStripMenuItem30
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem30; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolStripMenuItem30 != null)
                {
                    _ToolStripMenuItem30.Click -= ToolStripMenuItem30_Click;
                }
                _ToolStripMenuItem30 = value;
                if (_ToolStripMenuItem30 != null)
                {
                    _ToolStripMenuItem30.Click += ToolStripMenuItem30_Click;
                }
            }
        }
        /// <summary>
        /// This ImageList is kept separately from imgList above, and its setter only stores the
        /// reference.
        /// </summary>
        internal virtual ImageList imgTreeList
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _imgTreeList; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _imgTreeList = value; }
        }
        /// <summary>
        /// The tab control itself carries no handlers here; only TabPage2 below has an event
        /// attached.
        /// </summary>
        internal virtual TabControl TabControl1
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _TabControl1; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _TabControl1 = value; }
        }
        internal virtual TabPage TabPage1
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _TabPage1; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _TabPage1 = value; }
        }
        /// <summary>
        /// VisibleChanged is raised whenever the page's Visible value flips, which for a tab page
        /// can happen as the selected tab changes. The handler moves with the page when the
        /// property is reassigned.
        /// </summary>
        internal virtual TabPage TabPage2
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _TabPage2; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_TabPage2 != null)
                {
                    _TabPage2.VisibleChanged -= TabPage2_VisibleChanged;
                }
                _TabPage2 = value;
                if (_TabPage2 != null)
                {
                    // Added only when the new page is non-null, so assigning null leaves no page
                    // attached to TabPage2_VisibleChanged.
                    _TabPage2.VisibleChanged += TabPage2_VisibleChanged;
                }
            }
        }
        /// <summary>
        /// MouseDown, Click, KeyDown and CurrentCellChanged all move together. If only some were
        /// moved, the old grid would keep raising the rest into this form.
        /// </summary>
        internal virtual DataGrid DataGrid1
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _DataGrid1; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // The same four handlers are removed here as are added below, so each grid that
                // passes through this property ends with zero or one subscription per event.
                if (_DataGrid1 != null)
                {
                    _DataGrid1.MouseDown -= DataGrid1_MouseDown;
                    _DataGrid1.Click -= DataGrid1_Click;
                    _DataGrid1.KeyDown -= DataGrid1_KeyDown;
                    _DataGrid1.CurrentCellChanged -= DataGrid1_CurrentCellChanged;
                }
                _DataGrid1 = value;
                // Adding after the field is stored means the getter already returns the new grid
                // if one of these events fires.
                if (_DataGrid1 != null)
                {
                    _DataGrid1.MouseDown += DataGrid1_MouseDown;
                    _DataGrid1.Click += DataGrid1_Click;
                    _DataGrid1.KeyDown += DataGrid1_KeyDown;
                    _DataGrid1.CurrentCellChanged += DataGrid1_CurrentCellChanged;
                }
            }
        }
        /// <summary>
        /// The script panel only stores its reference; its contents carry no handlers through this
        /// property.
        /// </summary>
        internal virtual Panel pnlScript
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _pnlScript; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _pnlScript = value; }
        }
        /// <summary>
        /// The rich text box has no handler attached here, so replacing it connects no events.
        /// </summary>
        internal virtual RichTextBox rchScript
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _rchScript; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _rchScript = value; }
        }
        /// <summary>
        /// Plain store with no handler attached by this setter.
        /// </summary>
        internal virtual ToolStripMenuItem ToolStripMenuItemOracleView
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItemOracleView; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _ToolStripMenuItemOracleView = value; }
        }
        internal virtual Label lblScript
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _lblScript; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _lblScript = value; }
        }
        /// <summary>
        /// Hooks btnScript_Click the same way the menu items hook theirs, so it follows the same
        /// remove-then-add rule.
        /// </summary>
        internal virtual XPButton btnScript
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _btnScript; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnScript != null)
                {
                    _btnScript.Click -= btnScript_Click;
                }
                _btnScript = value;
                if (_btnScript != null)
                {
                    _btnScript.Click += btnScript_Click;
                }
            }
        }
        /// <summary>
        /// A menu item with no Click handler attached by its setter.
        /// </summary>
        internal virtual ToolStripMenuItem ToolStripMenuItem36
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _ToolStripMenuItem36; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { _ToolStripMenuItem36 = value; }
        }
        /// <summary>
        /// Carries mnuCreateView_Click. Replacing the item moves the handler, so only the item
        /// currently stored raises it.
        /// </summary>
        internal virtual ToolStripMenuItem mnuCreateView
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _mnuCreateView; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_mnuCreateView != null)
                {
                    _mnuCreateView.Click -= mnuCreateView_Click;
                }
                _mnuCreateView = value;
                if (_mnuCreateView != null)
                {
                    _mnuCreateView.Click += mnuCreateView_Click;
                }
            }
        }
        /// <summary>
        /// Carries mnuCreateTable_Click with the same remove-then-add order. Assigning null leaves
        /// the handler attached to no item.
        /// </summary>
        internal virtual ToolStripMenuItem mnuCreateTable
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return _mnuCreateTable; }
            [System.Diagnostics.DebuggerStepThrough()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_mnuCreateTable != null)
                {
                    _mnuCreateTable.Click -= mnuCreateTable_Click;
                }
                _mnuCreateTable = value;
                if (_mnuCreateTable != null)
                {
                    _mnuCreateTable.Click += mnuCreateTable_Click;
                }
            }
        }
    }

}

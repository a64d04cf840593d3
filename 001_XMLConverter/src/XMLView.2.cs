using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Xml.Schema;
using System.Xml.XPath;

namespace XMLConverter
{
    public partial class XMLView : UserControl
    {
        /// <summary>
        /// Each wrapped control below keeps one rule: its event handlers are attached only to the
        /// control currently held in the backing field. Reassigning the property moves the handlers
        /// to the new control instead of adding more.
        /// </summary>
        internal virtual MenuItem MenuSchmAdd29
        {
            [DebuggerNonUserCode]
            get
            {
                MenuItem mnuSchmAddBlnkRow = this.ᤏᙆ;
                return mnuSchmAddBlnkRow;
            }

            // Synchronized locks on this instance, so two setters on the same view cannot
            // interleave their detach and attach steps. The getters take no lock and may read the
            // field while a setter is running.
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // The delegate is built once and used for both -= and +=. Removal matches by
                // target and method, so a freshly built delegate for the same method would also
                // work; keeping one local just keeps both calls in step.
                EventHandler value2 = mnuSchmAddBlnkRow_Click;
                // Unhook the previous item first. Otherwise a replaced menu item would keep
                // calling this view's handler and keep this view reachable through its Click list.
                bool flag = this.ᤏᙆ != null;
                if (flag)
                {
                    this.ᤏᙆ.Click -= value2;
                }
                // Assigning null is allowed. The old item is unhooked and nothing new is hooked,
                // so the view stops reacting to this menu entry.
                this.ᤏᙆ = value;
                // The null check is repeated after the assignment because the new value, not the
                // old one, decides whether to subscribe.
                flag = (this.ᤏᙆ != null);
                if (flag)
                {
                    // This runs after the field is updated. When the handler later fires, reading
                    // this property returns the new item.
                    this.ᤏᙆ.Click += value2;
                }
            }
        }

        internal virtual MenuItem MenuSchmAdd30
        {
            [DebuggerNonUserCode]
            get
            {
                MenuItem mnuSchmInsertRowsAbove = this.bew;
                return mnuSchmInsertRowsAbove;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // This follows the same detach-then-attach pattern. Assigning the same item again
                // removes the handler and adds it back, so it stays subscribed exactly once.
                EventHandler value2 = mnuSchmInsertRowsAbove_Click;
                bool flag = this.bew != null;
                if (flag)
                {
                    this.bew.Click -= value2;
                }
                this.bew = value;
                flag = (this.bew != null);
                if (flag)
                {
                    this.bew.Click += value2;
                }
            }
        }

        internal virtual MenuItem MenuSchmAdd31
        {
            [DebuggerNonUserCode]
            get
            {
                MenuItem mnuSchmInsertRowsBelow = this.ᤑᙆ;
                return mnuSchmInsertRowsBelow;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same pattern. The Click handler follows whichever item is stored, so swapping
                // items never leaves two handlers attached.
                EventHandler value2 = mnuSchmInsertRowsBelow_Click;
                bool flag = this.ᤑᙆ != null;
                if (flag)
                {
                    this.ᤑᙆ.Click -= value2;
                }
                this.ᤑᙆ = value;
                flag = (this.ᤑᙆ != null);
                if (flag)
                {
                    this.ᤑᙆ.Click += value2;
                }
            }
        }

        internal virtual MenuItem MenuSchmAdd32
        {
            [DebuggerNonUserCode]
            get
            {
                MenuItem mnuSchmAddNode = this.ᤒᙆ;
                return mnuSchmAddNode;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same pattern for this menu entry. A null value only unhooks the item.
                EventHandler value2 = mnuSchmAddNode_Click;
                bool flag = this.ᤒᙆ != null;
                if (flag)
                {
                    this.ᤒᙆ.Click -= value2;
                }
                this.ᤒᙆ = value;
                flag = (this.ᤒᙆ != null);
                if (flag)
                {
                    this.ᤒᙆ.Click += value2;
                }
            }
        }

        internal virtual MenuItem MenuSchmAdd_1
        {
            [DebuggerNonUserCode]
            get
            {
                MenuItem mnuSchmAddChoice = this.ᤓᙆ;
                return mnuSchmAddChoice;
            }

            // This setter only stores the item and wires no Click handler, so any behaviour for
            // this entry has to be attached elsewhere.
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                ᤓᙆ = value;
            }
        }

        internal virtual MenuItem MenuSchm_2
        {
            [DebuggerNonUserCode]
            get
            {
                MenuItem mnuSchmAddAttribute = this.ᤔᙆ;
                return mnuSchmAddAttribute;
            }

            // This also only stores the item. No handler is attached or detached when it is
            // replaced.
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                ᤔᙆ = value;
            }
        }

        internal virtual MenuItem MenuSchmCut
        {
            [DebuggerNonUserCode]
            get
            {
                MenuItem mnuSchmCut = this.ᤕᙆ;
                return mnuSchmCut;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // The clipboard menu entries Cut, Copy, Paste and Delete each keep exactly one
                // Click subscription to their own handler, moved across on reassignment.
                EventHandler value2 = mnuSchmCut_Click;
                bool flag = this.ᤕᙆ != null;
                if (flag)
                {
                    this.ᤕᙆ.Click -= value2;
                }
                this.ᤕᙆ = value;
                flag = (this.ᤕᙆ != null);
                if (flag)
                {
                    this.ᤕᙆ.Click += value2;
                }
            }
        }

        internal virtual MenuItem MenuSchmCopy
        {
            [DebuggerNonUserCode]
            get
            {
                MenuItem mnuSchmCopy = this.ᤖᙆ;
                return mnuSchmCopy;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same detach-then-attach rule as Cut, wired to the copy handler.
                EventHandler value2 = mnuSchmCopy_Click;
                bool flag = this.ᤖᙆ != null;
                if (flag)
                {
                    this.ᤖᙆ.Click -= value2;
                }
                this.ᤖᙆ = value;
                flag = (this.ᤖᙆ != null);
                if (flag)
                {
                    this.ᤖᙆ.Click += value2;
                }
            }
        }

        internal virtual MenuItem MenuSchmPaste
        {
            [DebuggerNonUserCode]
            get
            {
                MenuItem mnuSchmPaste = this.ᤗᙆ;
                return mnuSchmPaste;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same rule, wired to the paste handler.
                EventHandler value2 = mnuSchmPaste_Click;
                bool flag = this.ᤗᙆ != null;
                if (flag)
                {
                    this.ᤗᙆ.Click -= value2;
                }
                this.ᤗᙆ = value;
                flag = (this.ᤗᙆ != null);
                if (flag)
                {
                    this.ᤗᙆ.Click += value2;
                }
            }
        }

        internal virtual MenuItem MenuSchmDelete
        {
            [DebuggerNonUserCode]
            get
            {
                MenuItem mnuSchmDelete = this.ᤀᙆ;
                return mnuSchmDelete;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same rule, wired to the delete handler.
                EventHandler value2 = mnuSchmDelete_Click;
                bool flag = this.ᤀᙆ != null;
                if (flag)
                {
                    this.ᤀᙆ.Click -= value2;
                }
                this.ᤀᙆ = value;
                flag = (this.ᤀᙆ != null);
                if (flag)
                {
                    this.ᤀᙆ.Click += value2;
                }
            }
        }

        /// <summary>
        /// The toolbar buttons are PictureBoxes, so hover feedback comes from MouseEnter and
        /// MouseLeave handlers, and the action comes from Click.
        /// </summary>
        internal virtual PictureBox btnNewXML
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnNewXMLF = this.bex;
                return btnNewXMLF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // All three handlers are removed from the old box and added to the new one
                // together. Moving only some of them would leave hover and click split across two
                // controls.
                EventHandler value2 = btnNewXMLF_Leave;
                EventHandler value3 = btnNewXMLF_Enter;
                EventHandler value4 = btnNewXMLF_Click;
                // When the field is still null, for example on first assignment, there is nothing
                // to detach and only the subscribe step runs.
                bool flag = this.bex != null;
                if (flag)
                {
                    this.bex.MouseLeave -= value2;
                    this.bex.MouseEnter -= value3;
                    this.bex.Click -= value4;
                }
                // The field is replaced between the two blocks, so the old box is never subscribed
                // again and the new box is never subscribed twice.
                this.bex = value;
                flag = (this.bex != null);
                if (flag)
                {
                    this.bex.MouseLeave += value2;
                    this.bex.MouseEnter += value3;
                    this.bex.Click += value4;
                }
            }
        }

        internal virtual PictureBox btnNewXSD
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnNewXSDF = this.ᤚᙆ;
                return btnNewXSDF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same three-handler move for this button: leave, enter and click.
                EventHandler value2 = btnNewXSDF_Leave;
                EventHandler value3 = btnNewXSDF_Enter;
                EventHandler value4 = btnNewXSDF_Click;
                bool flag = this.ᤚᙆ != null;
                if (flag)
                {
                    this.ᤚᙆ.MouseLeave -= value2;
                    this.ᤚᙆ.MouseEnter -= value3;
                    this.ᤚᙆ.Click -= value4;
                }
                this.ᤚᙆ = value;
                flag = (this.ᤚᙆ != null);
                if (flag)
                {
                    this.ᤚᙆ.MouseLeave += value2;
                    this.ᤚᙆ.MouseEnter += value3;
                    this.ᤚᙆ.Click += value4;
                }
            }
        }

        internal virtual PictureBox btnOpen
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnOpenF = this.ᤛᙆ;
                return btnOpenF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same three-handler move. A null value leaves the button with no hover or click
                // behaviour from this view.
                EventHandler value2 = btnOpenF_Leave;
                EventHandler value3 = btnOpenF_Enter;
                EventHandler value4 = btnOpenF_Click;
                bool flag = this.ᤛᙆ != null;
                if (flag)
                {
                    this.ᤛᙆ.MouseLeave -= value2;
                    this.ᤛᙆ.MouseEnter -= value3;
                    this.ᤛᙆ.Click -= value4;
                }
                this.ᤛᙆ = value;
                flag = (this.ᤛᙆ != null);
                if (flag)
                {
                    this.ᤛᙆ.MouseLeave += value2;
                    this.ᤛᙆ.MouseEnter += value3;
                    this.ᤛᙆ.Click += value4;
                }
            }
        }

        internal virtual PictureBox btnSave
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnSaveF = this.ᤙᙆ;
                return btnSaveF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same three-handler move for the save button.
                EventHandler value2 = btnSaveF_Leave;
                EventHandler value3 = btnSaveF_Enter;
                EventHandler value4 = btnSaveF_Click;
                bool flag = this.ᤙᙆ != null;
                if (flag)
                {
                    this.ᤙᙆ.MouseLeave -= value2;
                    this.ᤙᙆ.MouseEnter -= value3;
                    this.ᤙᙆ.Click -= value4;
                }
                this.ᤙᙆ = value;
                flag = (this.ᤙᙆ != null);
                if (flag)
                {
                    this.ᤙᙆ.MouseLeave += value2;
                    this.ᤙᙆ.MouseEnter += value3;
                    this.ᤙᙆ.Click += value4;
                }
            }
        }

        internal virtual PictureBox btnPrint
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnPrintF = this.ᤝᙆ;
                return btnPrintF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // The handlers are listed in a different order here than in the other buttons.
                // Only matching each -= with its += matters, because these are separate events.
                EventHandler value2 = btnPrintF_Click;
                EventHandler value3 = btnPrintF_Leave;
                EventHandler value4 = btnPrintF_Enter;
                bool flag = this.ᤝᙆ != null;
                if (flag)
                {
                    this.ᤝᙆ.Click -= value2;
                    this.ᤝᙆ.MouseLeave -= value3;
                    this.ᤝᙆ.MouseEnter -= value4;
                }
                this.ᤝᙆ = value;
                flag = (this.ᤝᙆ != null);
                if (flag)
                {
                    this.ᤝᙆ.Click += value2;
                    this.ᤝᙆ.MouseLeave += value3;
                    this.ᤝᙆ.MouseEnter += value4;
                }
            }
        }

        internal virtual PictureBox btnSchmCut
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnSchmCutF = this.ᤞᙆ;
                return btnSchmCutF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // The schema toolbar buttons repeat the same three-handler move for their own
                // handlers.
                EventHandler value2 = btnSchmCutF_Leave;
                EventHandler value3 = btnSchmCutF_Enter;
                EventHandler value4 = btnSchmCutF_Click;
                bool flag = this.ᤞᙆ != null;
                if (flag)
                {
                    this.ᤞᙆ.MouseLeave -= value2;
                    this.ᤞᙆ.MouseEnter -= value3;
                    this.ᤞᙆ.Click -= value4;
                }
                this.ᤞᙆ = value;
                flag = (this.ᤞᙆ != null);
                if (flag)
                {
                    this.ᤞᙆ.MouseLeave += value2;
                    this.ᤞᙆ.MouseEnter += value3;
                    this.ᤞᙆ.Click += value4;
                }
            }
        }

        internal virtual PictureBox btnSchmCopy
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnSchmCopyF = this.bey;
                return btnSchmCopyF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same three-handler move for this button.
                EventHandler value2 = btnSchmCopyF_Leave;
                EventHandler value3 = btnSchmCopyF_Enter;
                EventHandler value4 = btnSchmCopyF_Click;
                bool flag = this.bey != null;
                if (flag)
                {
                    this.bey.MouseLeave -= value2;
                    this.bey.MouseEnter -= value3;
                    this.bey.Click -= value4;
                }
                this.bey = value;
                flag = (this.bey != null);
                if (flag)
                {
                    this.bey.MouseLeave += value2;
                    this.bey.MouseEnter += value3;
                    this.bey.Click += value4;
                }
            }
        }

        internal virtual PictureBox btnSchmPaste
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnSchmPasteF = this.bez;
                return btnSchmPasteF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same three-handler move for this button.
                EventHandler value2 = btnSchmPasteF_Leave;
                EventHandler value3 = btnSchmPasteF_Enter;
                EventHandler value4 = btnSchmPasteF_Click;
                bool flag = this.bez != null;
                if (flag)
                {
                    this.bez.MouseLeave -= value2;
                    this.bez.MouseEnter -= value3;
                    this.bez.Click -= value4;
                }
                this.bez = value;
                flag = (this.bez != null);
                if (flag)
                {
                    this.bez.MouseLeave += value2;
                    this.bez.MouseEnter += value3;
                    this.bez.Click += value4;
                }
            }
        }

        internal virtual PictureBox btnSchmPrprt
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnSchmPrprtF = this.bfa;
                return btnSchmPrprtF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same three-handler move for this button.
                EventHandler value2 = btnSchmPrprtF_Leave;
                EventHandler value3 = btnSchmPrprtF_Enter;
                EventHandler value4 = btnSchmPrprtF_Click;
                bool flag = this.bfa != null;
                if (flag)
                {
                    this.bfa.MouseLeave -= value2;
                    this.bfa.MouseEnter -= value3;
                    this.bfa.Click -= value4;
                }
                this.bfa = value;
                flag = (this.bfa != null);
                if (flag)
                {
                    this.bfa.MouseLeave += value2;
                    this.bfa.MouseEnter += value3;
                    this.bfa.Click += value4;
                }
            }
        }

        internal virtual PictureBox btnOpenTo
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnOpenToF = this.bfb;
                return btnOpenToF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same three-handler move for this button.
                EventHandler value2 = btnOpenToF_Leave;
                EventHandler value3 = btnOpenToF_Enter;
                EventHandler value4 = btnOpenToF_Click;
                bool flag = this.bfb != null;
                if (flag)
                {
                    this.bfb.MouseLeave -= value2;
                    this.bfb.MouseEnter -= value3;
                    this.bfb.Click -= value4;
                }
                this.bfb = value;
                flag = (this.bfb != null);
                if (flag)
                {
                    this.bfb.MouseLeave += value2;
                    this.bfb.MouseEnter += value3;
                    this.bfb.Click += value4;
                }
            }
        }

        internal virtual PictureBox btnAssignTo
        {
            [DebuggerNonUserCode]
            get
            {
                PictureBox btnAssignToF = this.bfc;
                return btnAssignToF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same three-handler move for this button.
                EventHandler value2 = btnAssignToF_Leave;
                EventHandler value3 = btnAssignToF_Enter;
                EventHandler value4 = btnAssignToF_Click;
                bool flag = this.bfc != null;
                if (flag)
                {
                    this.bfc.MouseLeave -= value2;
                    this.bfc.MouseEnter -= value3;
                    this.bfc.Click -= value4;
                }
                this.bfc = value;
                flag = (this.bfc != null);
                if (flag)
                {
                    this.bfc.MouseLeave += value2;
                    this.bfc.MouseEnter += value3;
                    this.bfc.Click += value4;
                }
            }
        }

        internal virtual ListBox ErrorListBox
        {
            [DebuggerNonUserCode]
            get
            {
                ListBox errorListBoxF = this.bfd;
                return errorListBoxF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Only DoubleClick is wired for the list, so a single click just selects an entry
                // and triggers nothing from this view.
                EventHandler value2 = ErrorListBoxF_DoubleClick;
                bool flag = this.bfd != null;
                if (flag)
                {
                    // Unhooking before replacement stops a discarded list from calling into this
                    // view.
                    this.bfd.DoubleClick -= value2;
                }
                this.bfd = value;
                flag = (this.bfd != null);
                if (flag)
                {
                    this.bfd.DoubleClick += value2;
                }
            }
        }

        internal virtual ProgressBar OpenProgress
        {
            [DebuggerNonUserCode]
            get
            {
                ProgressBar openProgressF = this.bfe;
                return openProgressF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // The progress bar is only stored. No events are subscribed, so replacing it needs
                // no cleanup here.
                bfe = value;
            }
        }

        internal virtual ImageList SchmImgList
        {
            [DebuggerNonUserCode]
            get
            {
                ImageList schmImgListF = this.bff;
                return schmImgListF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // The image list is stored without any event wiring.
                bff = value;
            }
        }

        internal virtual WebBrowser IEXMLBrowser
        {
            [DebuggerNonUserCode]
            get
            {
                WebBrowser iEXMLBrowserF = this.bfg;
                return iEXMLBrowserF;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // The browser is stored without any event wiring, so navigation events are not
                // handled through this property.
                bfg = value;
            }
        }

        private MenuItem ᤏᙆ, bew, ᤑᙆ, ᤒᙆ, ᤓᙆ, ᤔᙆ, ᤕᙆ, ᤖᙆ, ᤗᙆ, ᤀᙆ;
        private PictureBox bex, ᤚᙆ, ᤛᙆ, ᤙᙆ, ᤝᙆ, ᤞᙆ, bey, bez, bfa, bfb, bfc;
        private ListBox bfd;
        private ProgressBar bfe;
        private ImageList bff;
        private WebBrowser bfg;
    }
}

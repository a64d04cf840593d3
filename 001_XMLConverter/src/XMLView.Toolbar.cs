/*
 * Exposes the toolbar buttons, schema context-menu items, error list, progress bar, image list and
 * browser of the XMLView control as properties over private backing fields. Each wiring setter
 * first detaches its named handlers from the control it held before, then stores the new control,
 * then attaches the same handlers to it. Replacing a control therefore moves its subscriptions
 * with it, and the old instance keeps none. MenuSchmAdd_1, MenuSchm_2, OpenProgress, SchmImgList
 * and IEXMLBrowser only store the value and wire no events. Setters are Synchronized, so they lock
 * on the XMLView instance; getters take no lock.
 */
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
        /// Menu item whose Click event is routed to MenuSchmAdd29_Click whenever a non-null item is
        /// assigned here.
        /// </summary>
        internal virtual MenuItem MenuSchmAdd29
        {
            [DebuggerNonUserCode]
            get
            {
                // Returns the backing field as is, so this is null until the setter has run once.
                return this._MenuSchmAdd29;
            }

            // Synchronized makes the setter hold the lock on this XMLView instance for its whole
            // body, so two assignments cannot interleave their detach, store and attach steps. The
            // getter takes no lock and can read the field while a set is in progress.
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // A fresh delegate is built on each call, but delegate removal matches by target
                // and method, so the -= below still removes the subscription that an earlier set
                // added.
                EventHandler value2 = MenuSchmAdd29_Click;
                // Skipped on the first assignment, when no item is held yet; unsubscribing through
                // a null reference would throw NullReferenceException.
                if (this._MenuSchmAdd29 != null)
                {
                    this._MenuSchmAdd29.Click -= value2;
                }
                // The field is replaced before attaching, so the handler is always bound to the
                // item the getter now returns.
                this._MenuSchmAdd29 = value;
                // Assigning null leaves the field null with nothing attached. Assigning the same
                // item twice detaches and then reattaches it, so it still ends with exactly one
                // Click subscription.
                if (this._MenuSchmAdd29 != null)
                {
                    this._MenuSchmAdd29.Click += value2;
                }
            }
        }

        /// <summary>
        /// Same detach, store and attach sequence as MenuSchmAdd29, with Click routed to
        /// MenuSchmAdd30_Click.
        /// </summary>
        internal virtual MenuItem MenuSchmAdd30
        {
            [DebuggerNonUserCode]
            get
            {
                return this._MenuSchmAdd30;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Removal finds the earlier subscription because it matches the same method on
                // this instance.
                EventHandler value2 = MenuSchmAdd30_Click;
                if (this._MenuSchmAdd30 != null)
                {
                    this._MenuSchmAdd30.Click -= value2;
                }
                // Stored before the new subscription is added, so the old item keeps no handler
                // after a swap.
                this._MenuSchmAdd30 = value;
                if (this._MenuSchmAdd30 != null)
                {
                    this._MenuSchmAdd30.Click += value2;
                }
            }
        }

        /// <summary>
        /// Same pattern with Click routed to MenuSchmAdd31_Click; a null value only clears the
        /// field.
        /// </summary>
        internal virtual MenuItem MenuSchmAdd31
        {
            [DebuggerNonUserCode]
            get
            {
                return this._MenuSchmAdd31;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = MenuSchmAdd31_Click;
                // Guards the first assignment, when there is no previous item to unsubscribe from.
                if (this._MenuSchmAdd31 != null)
                {
                    this._MenuSchmAdd31.Click -= value2;
                }
                this._MenuSchmAdd31 = value;
                if (this._MenuSchmAdd31 != null)
                {
                    this._MenuSchmAdd31.Click += value2;
                }
            }
        }

        /// <summary>
        /// Same pattern with Click routed to MenuSchmAdd32_Click.
        /// </summary>
        internal virtual MenuItem MenuSchmAdd32
        {
            [DebuggerNonUserCode]
            get
            {
                return this._MenuSchmAdd32;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = MenuSchmAdd32_Click;
                if (this._MenuSchmAdd32 != null)
                {
                    this._MenuSchmAdd32.Click -= value2;
                }
                this._MenuSchmAdd32 = value;
                // A null assignment stops here, leaving no subscription at all.
                if (this._MenuSchmAdd32 != null)
                {
                    this._MenuSchmAdd32.Click += value2;
                }
            }
        }

        /// <summary>
        /// Plain store with no event wiring, so clicks on this item are not routed through this
        /// property.
        /// </summary>
        internal virtual MenuItem MenuSchmAdd_1
        {
            [DebuggerNonUserCode]
            get
            {
                return this._MenuSchmAdd_1;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Only the field changes; a handler attached to the previous item elsewhere stays
                // on that item.
                _MenuSchmAdd_1 = value;
            }
        }

        /// <summary>
        /// Plain store like MenuSchmAdd_1; nothing is subscribed or unsubscribed when the item
        /// changes.
        /// </summary>
        internal virtual MenuItem MenuSchm_2
        {
            [DebuggerNonUserCode]
            get
            {
                return this._MenuSchm_2;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _MenuSchm_2 = value;
            }
        }

        /// <summary>
        /// Menu item whose Click is routed to mnuSchmCut_Click; the handler uses the mnu prefix
        /// while the property uses Menu.
        /// </summary>
        internal virtual MenuItem MenuSchmCut
        {
            [DebuggerNonUserCode]
            get
            {
                return this._MenuSchmCut;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Removal works even though this delegate instance is new, because equality is by
                // method and target.
                EventHandler value2 = mnuSchmCut_Click;
                if (this._MenuSchmCut != null)
                {
                    this._MenuSchmCut.Click -= value2;
                }
                this._MenuSchmCut = value;
                if (this._MenuSchmCut != null)
                {
                    this._MenuSchmCut.Click += value2;
                }
            }
        }

        /// <summary>
        /// Same wiring as MenuSchmCut, with Click routed to mnuSchmCopy_Click.
        /// </summary>
        internal virtual MenuItem MenuSchmCopy
        {
            [DebuggerNonUserCode]
            get
            {
                return this._MenuSchmCopy;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = mnuSchmCopy_Click;
                if (this._MenuSchmCopy != null)
                {
                    this._MenuSchmCopy.Click -= value2;
                }
                // Stored between the detach and attach steps, so at most one item is subscribed at
                // a time.
                this._MenuSchmCopy = value;
                if (this._MenuSchmCopy != null)
                {
                    this._MenuSchmCopy.Click += value2;
                }
            }
        }

        /// <summary>
        /// Same wiring, with Click routed to mnuSchmPaste_Click.
        /// </summary>
        internal virtual MenuItem MenuSchmPaste
        {
            [DebuggerNonUserCode]
            get
            {
                return this._MenuSchmPaste;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = mnuSchmPaste_Click;
                if (this._MenuSchmPaste != null)
                {
                    this._MenuSchmPaste.Click -= value2;
                }
                this._MenuSchmPaste = value;
                if (this._MenuSchmPaste != null)
                {
                    this._MenuSchmPaste.Click += value2;
                }
            }
        }

        /// <summary>
        /// Same wiring, with Click routed to mnuSchmDelete_Click.
        /// </summary>
        internal virtual MenuItem MenuSchmDelete
        {
            [DebuggerNonUserCode]
            get
            {
                return this._MenuSchmDelete;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = mnuSchmDelete_Click;
                if (this._MenuSchmDelete != null)
                {
                    this._MenuSchmDelete.Click -= value2;
                }
                this._MenuSchmDelete = value;
                // Null means the menu item is cleared and no delete handler remains attached
                // anywhere through this property.
                if (this._MenuSchmDelete != null)
                {
                    this._MenuSchmDelete.Click += value2;
                }
            }
        }

        /// <summary>
        /// PictureBox used as a button, with three subscriptions: MouseEnter to btnNewXML_Enter,
        /// MouseLeave to btnNewXML_Leave, and Click to btnNewXML_Click.
        /// </summary>
        internal virtual PictureBox btnNewXML
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnNewXML;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // All three delegates are built up front, so the same set is removed from the old
                // box and added to the new one.
                EventHandler value2 = btnNewXML_Leave;
                EventHandler value3 = btnNewXML_Enter;
                EventHandler value4 = btnNewXML_Click;
                if (this._btnNewXML != null)
                {
                    // All three are removed from the old box before the swap; otherwise it would
                    // still fire hover and click handlers after being replaced.
                    this._btnNewXML.MouseLeave -= value2;
                    this._btnNewXML.MouseEnter -= value3;
                    this._btnNewXML.Click -= value4;
                }
                this._btnNewXML = value;
                if (this._btnNewXML != null)
                {
                    // Order among the three += lines has no effect, because each one subscribes to
                    // a different event.
                    this._btnNewXML.MouseLeave += value2;
                    this._btnNewXML.MouseEnter += value3;
                    this._btnNewXML.Click += value4;
                }
            }
        }

        /// <summary>
        /// Same three-event wiring as btnNewXML, routed to the btnNewXSD_Enter, btnNewXSD_Leave and
        /// btnNewXSD_Click handlers.
        /// </summary>
        internal virtual PictureBox btnNewXSD
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnNewXSD;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = btnNewXSD_Leave;
                EventHandler value3 = btnNewXSD_Enter;
                EventHandler value4 = btnNewXSD_Click;
                // Guards the first assignment; only a previously held box is unsubscribed.
                if (this._btnNewXSD != null)
                {
                    this._btnNewXSD.MouseLeave -= value2;
                    this._btnNewXSD.MouseEnter -= value3;
                    this._btnNewXSD.Click -= value4;
                }
                this._btnNewXSD = value;
                if (this._btnNewXSD != null)
                {
                    this._btnNewXSD.MouseLeave += value2;
                    this._btnNewXSD.MouseEnter += value3;
                    this._btnNewXSD.Click += value4;
                }
            }
        }

        /// <summary>
        /// Same three-event wiring, routed to the btnOpen_Enter, btnOpen_Leave and btnOpen_Click
        /// handlers.
        /// </summary>
        internal virtual PictureBox btnOpen
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnOpen;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = btnOpen_Leave;
                EventHandler value3 = btnOpen_Enter;
                EventHandler value4 = btnOpen_Click;
                if (this._btnOpen != null)
                {
                    this._btnOpen.MouseLeave -= value2;
                    this._btnOpen.MouseEnter -= value3;
                    this._btnOpen.Click -= value4;
                }
                // Swapped between detach and attach; assigning the same box again ends with one
                // subscription per event.
                this._btnOpen = value;
                if (this._btnOpen != null)
                {
                    this._btnOpen.MouseLeave += value2;
                    this._btnOpen.MouseEnter += value3;
                    this._btnOpen.Click += value4;
                }
            }
        }

        /// <summary>
        /// Same three-event wiring, routed to the btnSave_Enter, btnSave_Leave and btnSave_Click
        /// handlers.
        /// </summary>
        internal virtual PictureBox btnSave
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnSave;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = btnSave_Leave;
                EventHandler value3 = btnSave_Enter;
                EventHandler value4 = btnSave_Click;
                if (this._btnSave != null)
                {
                    this._btnSave.MouseLeave -= value2;
                    this._btnSave.MouseEnter -= value3;
                    this._btnSave.Click -= value4;
                }
                this._btnSave = value;
                if (this._btnSave != null)
                {
                    this._btnSave.MouseLeave += value2;
                    this._btnSave.MouseEnter += value3;
                    this._btnSave.Click += value4;
                }
            }
        }

        /// <summary>
        /// Same three events, routed to btnPrint_Click, btnPrint_Leave and btnPrint_Enter. Here
        /// Click is listed first, which changes nothing, since the subscriptions go to separate
        /// events.
        /// </summary>
        internal virtual PictureBox btnPrint
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnPrint;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = btnPrint_Click;
                EventHandler value3 = btnPrint_Leave;
                EventHandler value4 = btnPrint_Enter;
                if (this._btnPrint != null)
                {
                    // Each removal targets its own event, so Click, MouseLeave and MouseEnter are
                    // each cleared on the old box.
                    this._btnPrint.Click -= value2;
                    this._btnPrint.MouseLeave -= value3;
                    this._btnPrint.MouseEnter -= value4;
                }
                this._btnPrint = value;
                if (this._btnPrint != null)
                {
                    this._btnPrint.Click += value2;
                    this._btnPrint.MouseLeave += value3;
                    this._btnPrint.MouseEnter += value4;
                }
            }
        }

        /// <summary>
        /// Same three-event wiring for the schema cut button, routed to the btnSchmCut handlers.
        /// </summary>
        internal virtual PictureBox btnSchmCut
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnSchmCut;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = btnSchmCut_Leave;
                EventHandler value3 = btnSchmCut_Enter;
                EventHandler value4 = btnSchmCut_Click;
                if (this._btnSchmCut != null)
                {
                    this._btnSchmCut.MouseLeave -= value2;
                    this._btnSchmCut.MouseEnter -= value3;
                    this._btnSchmCut.Click -= value4;
                }
                // The new box is stored before subscribing, so the getter already returns it by
                // the time its handlers are attached.
                this._btnSchmCut = value;
                if (this._btnSchmCut != null)
                {
                    this._btnSchmCut.MouseLeave += value2;
                    this._btnSchmCut.MouseEnter += value3;
                    this._btnSchmCut.Click += value4;
                }
            }
        }

        /// <summary>
        /// Same three-event wiring for the schema copy button, routed to the btnSchmCopy handlers.
        /// </summary>
        internal virtual PictureBox btnSchmCopy
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnSchmCopy;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = btnSchmCopy_Leave;
                EventHandler value3 = btnSchmCopy_Enter;
                EventHandler value4 = btnSchmCopy_Click;
                if (this._btnSchmCopy != null)
                {
                    this._btnSchmCopy.MouseLeave -= value2;
                    this._btnSchmCopy.MouseEnter -= value3;
                    this._btnSchmCopy.Click -= value4;
                }
                this._btnSchmCopy = value;
                if (this._btnSchmCopy != null)
                {
                    this._btnSchmCopy.MouseLeave += value2;
                    this._btnSchmCopy.MouseEnter += value3;
                    this._btnSchmCopy.Click += value4;
                }
            }
        }

        /// <summary>
        /// Same three-event wiring for the schema paste button, routed to the btnSchmPaste
        /// handlers.
        /// </summary>
        internal virtual PictureBox btnSchmPaste
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnSchmPaste;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = btnSchmPaste_Leave;
                EventHandler value3 = btnSchmPaste_Enter;
                EventHandler value4 = btnSchmPaste_Click;
                if (this._btnSchmPaste != null)
                {
                    this._btnSchmPaste.MouseLeave -= value2;
                    this._btnSchmPaste.MouseEnter -= value3;
                    this._btnSchmPaste.Click -= value4;
                }
                this._btnSchmPaste = value;
                if (this._btnSchmPaste != null)
                {
                    this._btnSchmPaste.MouseLeave += value2;
                    this._btnSchmPaste.MouseEnter += value3;
                    this._btnSchmPaste.Click += value4;
                }
            }
        }

        /// <summary>
        /// Same three-event wiring, routed to the btnSchmPrprt handlers.
        /// </summary>
        internal virtual PictureBox btnSchmPrprt
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnSchmPrprt;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = btnSchmPrprt_Leave;
                EventHandler value3 = btnSchmPrprt_Enter;
                EventHandler value4 = btnSchmPrprt_Click;
                // Skipped on first assignment; a null current box has nothing to remove.
                if (this._btnSchmPrprt != null)
                {
                    this._btnSchmPrprt.MouseLeave -= value2;
                    this._btnSchmPrprt.MouseEnter -= value3;
                    this._btnSchmPrprt.Click -= value4;
                }
                this._btnSchmPrprt = value;
                if (this._btnSchmPrprt != null)
                {
                    this._btnSchmPrprt.MouseLeave += value2;
                    this._btnSchmPrprt.MouseEnter += value3;
                    this._btnSchmPrprt.Click += value4;
                }
            }
        }

        /// <summary>
        /// Same three-event wiring, routed to the btnOpenTo handlers.
        /// </summary>
        internal virtual PictureBox btnOpenTo
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnOpenTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = btnOpenTo_Leave;
                EventHandler value3 = btnOpenTo_Enter;
                EventHandler value4 = btnOpenTo_Click;
                if (this._btnOpenTo != null)
                {
                    this._btnOpenTo.MouseLeave -= value2;
                    this._btnOpenTo.MouseEnter -= value3;
                    this._btnOpenTo.Click -= value4;
                }
                // Replacing the box moves the Enter, Leave and Click subscriptions to the new
                // instance.
                this._btnOpenTo = value;
                if (this._btnOpenTo != null)
                {
                    this._btnOpenTo.MouseLeave += value2;
                    this._btnOpenTo.MouseEnter += value3;
                    this._btnOpenTo.Click += value4;
                }
            }
        }

        /// <summary>
        /// Same three-event wiring, routed to the btnAssignTo handlers.
        /// </summary>
        internal virtual PictureBox btnAssignTo
        {
            [DebuggerNonUserCode]
            get
            {
                return this._btnAssignTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = btnAssignTo_Leave;
                EventHandler value3 = btnAssignTo_Enter;
                EventHandler value4 = btnAssignTo_Click;
                if (this._btnAssignTo != null)
                {
                    this._btnAssignTo.MouseLeave -= value2;
                    this._btnAssignTo.MouseEnter -= value3;
                    this._btnAssignTo.Click -= value4;
                }
                this._btnAssignTo = value;
                // Null leaves the field cleared with no handlers attached.
                if (this._btnAssignTo != null)
                {
                    this._btnAssignTo.MouseLeave += value2;
                    this._btnAssignTo.MouseEnter += value3;
                    this._btnAssignTo.Click += value4;
                }
            }
        }

        /// <summary>
        /// List box whose DoubleClick event is routed to ErrorListBox_DoubleClick; only that one
        /// event is wired here.
        /// </summary>
        internal virtual ListBox ErrorListBox
        {
            [DebuggerNonUserCode]
            get
            {
                return this._ErrorListBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // The delegate matches an earlier one by method and target, so the -= below
                // removes the prior DoubleClick subscription.
                EventHandler value2 = ErrorListBox_DoubleClick;
                if (this._ErrorListBox != null)
                {
                    this._ErrorListBox.DoubleClick -= value2;
                }
                // Stored between detach and attach, so a replaced list no longer reacts to
                // double-clicks.
                this._ErrorListBox = value;
                if (this._ErrorListBox != null)
                {
                    this._ErrorListBox.DoubleClick += value2;
                }
            }
        }

        /// <summary>
        /// Plain store; no events are wired for the progress bar.
        /// </summary>
        internal virtual ProgressBar OpenProgress
        {
            [DebuggerNonUserCode]
            get
            {
                return this._OpenProgress;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Only the reference changes; the bar's value or range is not reset here.
                _OpenProgress = value;
            }
        }

        /// <summary>
        /// Plain store for the image list; nothing is subscribed.
        /// </summary>
        internal virtual ImageList SchmImgList
        {
            [DebuggerNonUserCode]
            get
            {
                return this._SchmImgList;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _SchmImgList = value;
            }
        }

        /// <summary>
        /// Plain store for the embedded WebBrowser; none of its events are wired through this
        /// property.
        /// </summary>
        internal virtual WebBrowser IEXMLBrowser
        {
            [DebuggerNonUserCode]
            get
            {
                return this._IEXMLBrowser;
            }

            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _IEXMLBrowser = value;
            }
        }

        /// <summary>
        /// Backing fields for the menu-item properties; each is null until its property is set.
        /// Writing a field directly skips the handler wiring done by the setter.
        /// </summary>
        private MenuItem _MenuSchmAdd29, _MenuSchmAdd30, _MenuSchmAdd31, _MenuSchmAdd32, _MenuSchmAdd_1, _MenuSchm_2, _MenuSchmCut, _MenuSchmCopy, _MenuSchmPaste, _MenuSchmDelete;
        /// <summary>
        /// Backing fields for the PictureBox buttons. Assign them through their properties so the
        /// Enter, Leave and Click handlers move with each new instance.
        /// </summary>
        private PictureBox _btnNewXML, _btnNewXSD, _btnOpen, _btnSave, _btnPrint, _btnSchmCut, _btnSchmCopy, _btnSchmPaste, _btnSchmPrprt, _btnOpenTo, _btnAssignTo;
        /// <summary>
        /// Backing field for ErrorListBox. Set it through the property, or the DoubleClick handler
        /// is not attached.
        /// </summary>
        private ListBox _ErrorListBox;
        /// <summary>
        /// Backing field for OpenProgress; no wiring depends on it.
        /// </summary>
        private ProgressBar _OpenProgress;
        /// <summary>
        /// Backing field for SchmImgList; no wiring depends on it.
        /// </summary>
        private ImageList _SchmImgList;
        /// <summary>
        /// Backing field for IEXMLBrowser; no wiring depends on it.
        /// </summary>
        private WebBrowser _IEXMLBrowser;
    }
}

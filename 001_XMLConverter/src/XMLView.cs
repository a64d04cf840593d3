/*
 * Holds the edit and schema menu items of the XMLView control, each behind a property whose setter
 * moves the event subscription along with the stored reference. Assigning an item through its
 * property first detaches the handler from the item held before, then stores the new item, then
 * attaches the same handler to it. The handler therefore follows whichever item is current, and a
 * replaced item stops raising it. The schema item is wired through its Popup event, most other
 * items through Click, and a few properties only store their item. Each setter is marked
 * synchronized, so assignments on one instance run one at a time.
 */
using Microsoft.VisualBasic;
using System;
using System.Diagnostics;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Xml.Schema;
namespace XMLConverter
{
	public partial class XMLView : UserControl
	{
		/// <summary>
		/// Backing store for MenuEditCopy. Assigning this field directly skips the detach and
		/// attach steps in the setter, so the item would not be connected to MenuEditCopy_Click;
		/// assign through the property instead.
		/// </summary>
		private MenuItem __MenuEditCopy;
		internal virtual MenuItem MenuEditCopy
		{
			// Marked as non-user code, so the debugger steps over this accessor by default instead
			// of stopping inside it.
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEditCopy;
			}
			// On an instance setter, Synchronized locks this XMLView object for the whole call, so
			// two threads setting menu properties on one control cannot interleave the detach,
			// store and attach steps.
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// A newly created delegate still compares equal to the one added earlier, because
				// delegate equality checks the target object and the method. That is why the -=
				// below removes the earlier subscription even though it is a different delegate
				// object.
				var handler = new EventHandler(MenuEditCopy_Click);
				// On the first assignment no item is held yet, so this check skips the removal
				// instead of dereferencing null.
				if (__MenuEditCopy != null)
				{
					// Detaching before the field changes stops the outgoing item from calling
					// MenuEditCopy_Click after it is replaced; without this step both the old and
					// the new item would raise the handler.
					__MenuEditCopy.Click -= handler;
				}
				__MenuEditCopy = value;
				// Assigning null clears the field and attaches nothing, so afterwards no item is
				// wired to the handler through this property.
				if (__MenuEditCopy != null)
				{
					// Worked case: setting item A and then item B leaves A with no
					// MenuEditCopy_Click subscription from this property and B with one.
					__MenuEditCopy.Click += handler;
				}
			}
		}
		/// <summary>
		/// Backing store for MenuEditPaste; assign through the property so that the Click wiring
		/// follows the item.
		/// </summary>
		private MenuItem __MenuEditPaste;
		internal virtual MenuItem MenuEditPaste
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEditPaste;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Same detach, store, attach sequence as MenuEditCopy, with MenuEditPaste_Click as
				// the handler.
				var handler = new EventHandler(MenuEditPaste_Click);
				if (__MenuEditPaste != null)
				{
					__MenuEditPaste.Click -= handler;
				}
				// Reassigning the item that is already held removes the handler and then adds it
				// back, so that item ends up subscribed once by this property rather than twice.
				__MenuEditPaste = value;
				if (__MenuEditPaste != null)
				{
					__MenuEditPaste.Click += handler;
				}
			}
		}
		/// <summary>
		/// Backing store for MenuEdit_2. Its setter attaches no handler, so this field and property
		/// only keep the reference.
		/// </summary>
		private MenuItem __MenuEdit_2;
		internal virtual MenuItem MenuEdit_2
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEdit_2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Only replaces the reference; the previous item keeps whatever subscriptions it
				// had, because nothing is detached here.
				__MenuEdit_2 = value;
			}
		}
		private MenuItem __MenuEditFind;
		internal virtual MenuItem MenuEditFind
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEditFind;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuEditFind_Click, using the same equal-delegate removal as the
				// properties above.
				var handler = new EventHandler(MenuEditFind_Click);
				if (__MenuEditFind != null)
				{
					__MenuEditFind.Click -= handler;
				}
				// Storing between the removal and the addition means that the instant the field
				// changes, neither item is subscribed twice.
				__MenuEditFind = value;
				if (__MenuEditFind != null)
				{
					__MenuEditFind.Click += handler;
				}
			}
		}
		private MenuItem __MenuEditFindNext;
		internal virtual MenuItem MenuEditFindNext
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEditFindNext;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuEditFindNext_Click through the same detach, store, attach steps.
				var handler = new EventHandler(MenuEditFindNext_Click);
				if (__MenuEditFindNext != null)
				{
					__MenuEditFindNext.Click -= handler;
				}
				__MenuEditFindNext = value;
				if (__MenuEditFindNext != null)
				{
					__MenuEditFindNext.Click += handler;
				}
			}
		}
		private MenuItem __MenuEditReplace;
		internal virtual MenuItem MenuEditReplace
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEditReplace;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuEditReplace_Click. Replacing the item moves the subscription, so only
				// the current item calls it through this property.
				var handler = new EventHandler(MenuEditReplace_Click);
				if (__MenuEditReplace != null)
				{
					__MenuEditReplace.Click -= handler;
				}
				__MenuEditReplace = value;
				if (__MenuEditReplace != null)
				{
					__MenuEditReplace.Click += handler;
				}
			}
		}
		private MenuItem __MenuEdit_3;
		/// <summary>
		/// Like MenuEdit_2, this property attaches no handler and only stores the item.
		/// </summary>
		internal virtual MenuItem MenuEdit_3
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEdit_3;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				__MenuEdit_3 = value;
			}
		}
		private MenuItem __MenuEditFont;
		internal virtual MenuItem MenuEditFont
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEditFont;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuEditFont_Click to the Click event of whatever item is assigned.
				var handler = new EventHandler(MenuEditFont_Click);
				if (__MenuEditFont != null)
				{
					__MenuEditFont.Click -= handler;
				}
				__MenuEditFont = value;
				if (__MenuEditFont != null)
				{
					__MenuEditFont.Click += handler;
				}
			}
		}
		private MenuItem __MenuEdit_4;
		/// <summary>
		/// Plain reference holder. No event is wired for MenuEdit_4 in its setter.
		/// </summary>
		internal virtual MenuItem MenuEdit_4
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEdit_4;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				__MenuEdit_4 = value;
			}
		}
		private MenuItem __MenuEditSelectAll;
		internal virtual MenuItem MenuEditSelectAll
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEditSelectAll;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuEditSelectAll_Click through the same pattern.
				var handler = new EventHandler(MenuEditSelectAll_Click);
				if (__MenuEditSelectAll != null)
				{
					__MenuEditSelectAll.Click -= handler;
				}
				__MenuEditSelectAll = value;
				if (__MenuEditSelectAll != null)
				{
					__MenuEditSelectAll.Click += handler;
				}
			}
		}
		private MenuItem __MenuEdit_5;
		/// <summary>
		/// Plain reference holder for MenuEdit_5. Its setter does no event wiring.
		/// </summary>
		internal virtual MenuItem MenuEdit_5
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEdit_5;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				__MenuEdit_5 = value;
			}
		}
		private MenuItem __MenuEditValidate;
		internal virtual MenuItem MenuEditValidate
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuEditValidate;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuEditValidate_Click to Click, following the same order of removal,
				// storage and addition.
				var handler = new EventHandler(MenuEditValidate_Click);
				if (__MenuEditValidate != null)
				{
					__MenuEditValidate.Click -= handler;
				}
				__MenuEditValidate = value;
				if (__MenuEditValidate != null)
				{
					__MenuEditValidate.Click += handler;
				}
			}
		}
		private MenuItem __MenuItemSchm;
		/// <summary>
		/// Backing property for the schema menu item. Unlike its neighbours it is tied to Popup
		/// rather than Click.
		/// </summary>
		internal virtual MenuItem MenuItemSchm
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuItemSchm;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// MenuItemSchm_Popup is subscribed to Popup, which a MenuItem raises just before
				// its submenu is shown, so the handler runs before the schema entries are
				// displayed.
				var handler = new EventHandler(MenuItemSchm_Popup);
				if (__MenuItemSchm != null)
				{
					// Removal uses Popup as well. Removing from Click instead would leave the old
					// item's Popup subscription in place.
					__MenuItemSchm.Popup -= handler;
				}
				__MenuItemSchm = value;
				if (__MenuItemSchm != null)
				{
					__MenuItemSchm.Popup += handler;
				}
			}
		}
		private MenuItem __MenuSchmPrpt;
		internal virtual MenuItem MenuSchmPrpt
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmPrpt;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmPrpt_Click to Click with the same detach, store, attach order.
				var handler = new EventHandler(MenuSchmPrpt_Click);
				if (__MenuSchmPrpt != null)
				{
					__MenuSchmPrpt.Click -= handler;
				}
				__MenuSchmPrpt = value;
				if (__MenuSchmPrpt != null)
				{
					__MenuSchmPrpt.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchm_1;
		/// <summary>
		/// Plain reference holder. The setter of MenuSchm_1 attaches no handler.
		/// </summary>
		internal virtual MenuItem MenuSchm_1
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchm_1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				__MenuSchm_1 = value;
			}
		}
		private MenuItem __MenuSchmAdd;
		/// <summary>
		/// MenuSchmAdd only stores its item and wires no event of its own here.
		/// </summary>
		internal virtual MenuItem MenuSchmAdd
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				__MenuSchmAdd = value;
			}
		}
		private MenuItem __MenuSchmAdd1;
		internal virtual MenuItem MenuSchmAdd1
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Each numbered MenuSchmAdd property from here on pairs with the handler of
				// matching number, MenuSchmAddN_Click. A further numbered item needs its own
				// field, property and handler following this same pattern.
				var handler = new EventHandler(MenuSchmAdd1_Click);
				if (__MenuSchmAdd1 != null)
				{
					__MenuSchmAdd1.Click -= handler;
				}
				__MenuSchmAdd1 = value;
				if (__MenuSchmAdd1 != null)
				{
					__MenuSchmAdd1.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd2;
		internal virtual MenuItem MenuSchmAdd2
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd2_Click. Equal-delegate removal again lets the freshly created
				// handler detach the earlier one.
				var handler = new EventHandler(MenuSchmAdd2_Click);
				if (__MenuSchmAdd2 != null)
				{
					__MenuSchmAdd2.Click -= handler;
				}
				__MenuSchmAdd2 = value;
				if (__MenuSchmAdd2 != null)
				{
					__MenuSchmAdd2.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd3;
		internal virtual MenuItem MenuSchmAdd3
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd3;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd3_Click through detach, store, attach.
				var handler = new EventHandler(MenuSchmAdd3_Click);
				if (__MenuSchmAdd3 != null)
				{
					__MenuSchmAdd3.Click -= handler;
				}
				__MenuSchmAdd3 = value;
				if (__MenuSchmAdd3 != null)
				{
					__MenuSchmAdd3.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd4;
		internal virtual MenuItem MenuSchmAdd4
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd4;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd4_Click. Setting null just unhooks the current item.
				var handler = new EventHandler(MenuSchmAdd4_Click);
				if (__MenuSchmAdd4 != null)
				{
					__MenuSchmAdd4.Click -= handler;
				}
				__MenuSchmAdd4 = value;
				if (__MenuSchmAdd4 != null)
				{
					__MenuSchmAdd4.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd5;
		internal virtual MenuItem MenuSchmAdd5
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd5;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd5_Click to the item that is current.
				var handler = new EventHandler(MenuSchmAdd5_Click);
				if (__MenuSchmAdd5 != null)
				{
					__MenuSchmAdd5.Click -= handler;
				}
				__MenuSchmAdd5 = value;
				if (__MenuSchmAdd5 != null)
				{
					__MenuSchmAdd5.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd6;
		internal virtual MenuItem MenuSchmAdd6
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd6;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd6_Click using the same steps.
				var handler = new EventHandler(MenuSchmAdd6_Click);
				if (__MenuSchmAdd6 != null)
				{
					__MenuSchmAdd6.Click -= handler;
				}
				__MenuSchmAdd6 = value;
				if (__MenuSchmAdd6 != null)
				{
					__MenuSchmAdd6.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd7;
		internal virtual MenuItem MenuSchmAdd7
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd7;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd7_Click. An outgoing item is detached before the field is
				// overwritten.
				var handler = new EventHandler(MenuSchmAdd7_Click);
				if (__MenuSchmAdd7 != null)
				{
					__MenuSchmAdd7.Click -= handler;
				}
				__MenuSchmAdd7 = value;
				if (__MenuSchmAdd7 != null)
				{
					__MenuSchmAdd7.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd8;
		internal virtual MenuItem MenuSchmAdd8
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd8;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd8_Click through the same sequence.
				var handler = new EventHandler(MenuSchmAdd8_Click);
				if (__MenuSchmAdd8 != null)
				{
					__MenuSchmAdd8.Click -= handler;
				}
				__MenuSchmAdd8 = value;
				if (__MenuSchmAdd8 != null)
				{
					__MenuSchmAdd8.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd9;
		internal virtual MenuItem MenuSchmAdd9
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd9;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd9_Click to the current item's Click.
				var handler = new EventHandler(MenuSchmAdd9_Click);
				if (__MenuSchmAdd9 != null)
				{
					__MenuSchmAdd9.Click -= handler;
				}
				__MenuSchmAdd9 = value;
				if (__MenuSchmAdd9 != null)
				{
					__MenuSchmAdd9.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd10;
		internal virtual MenuItem MenuSchmAdd10
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd10;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd10_Click. Removal must come before the store, or the old
				// reference is lost and cannot be detached.
				var handler = new EventHandler(MenuSchmAdd10_Click);
				if (__MenuSchmAdd10 != null)
				{
					__MenuSchmAdd10.Click -= handler;
				}
				__MenuSchmAdd10 = value;
				if (__MenuSchmAdd10 != null)
				{
					__MenuSchmAdd10.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd11;
		internal virtual MenuItem MenuSchmAdd11
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd11;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd11_Click through the same pattern.
				var handler = new EventHandler(MenuSchmAdd11_Click);
				if (__MenuSchmAdd11 != null)
				{
					__MenuSchmAdd11.Click -= handler;
				}
				__MenuSchmAdd11 = value;
				if (__MenuSchmAdd11 != null)
				{
					__MenuSchmAdd11.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd12;
		internal virtual MenuItem MenuSchmAdd12
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd12;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd12_Click to the assigned item.
				var handler = new EventHandler(MenuSchmAdd12_Click);
				if (__MenuSchmAdd12 != null)
				{
					__MenuSchmAdd12.Click -= handler;
				}
				__MenuSchmAdd12 = value;
				if (__MenuSchmAdd12 != null)
				{
					__MenuSchmAdd12.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd13;
		internal virtual MenuItem MenuSchmAdd13
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd13;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd13_Click, moving the subscription on each assignment.
				var handler = new EventHandler(MenuSchmAdd13_Click);
				if (__MenuSchmAdd13 != null)
				{
					__MenuSchmAdd13.Click -= handler;
				}
				__MenuSchmAdd13 = value;
				if (__MenuSchmAdd13 != null)
				{
					__MenuSchmAdd13.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd14;
		internal virtual MenuItem MenuSchmAdd14
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd14;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd14_Click through detach, store, attach.
				var handler = new EventHandler(MenuSchmAdd14_Click);
				if (__MenuSchmAdd14 != null)
				{
					__MenuSchmAdd14.Click -= handler;
				}
				__MenuSchmAdd14 = value;
				if (__MenuSchmAdd14 != null)
				{
					__MenuSchmAdd14.Click += handler;
				}
			}
		}
		/// <summary>
		/// The backing field for MenuSchmAdd15 carries a different name from its neighbours;
		/// anything that reaches the field directly must use withEventsField_MenuSchmAdd15.
		/// </summary>
		private MenuItem withEventsField_MenuSchmAdd15;
		internal virtual MenuItem MenuSchmAdd15
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return withEventsField_MenuSchmAdd15;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd15_Click; apart from the field name, the steps match the other
				// numbered items.
				var handler = new EventHandler(MenuSchmAdd15_Click);
				if (withEventsField_MenuSchmAdd15 != null)
				{
					withEventsField_MenuSchmAdd15.Click -= handler;
				}
				withEventsField_MenuSchmAdd15 = value;
				if (withEventsField_MenuSchmAdd15 != null)
				{
					withEventsField_MenuSchmAdd15.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd16;
		internal virtual MenuItem MenuSchmAdd16
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd16;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd16_Click through the same pattern.
				var handler = new EventHandler(MenuSchmAdd16_Click);
				if (__MenuSchmAdd16 != null)
				{
					__MenuSchmAdd16.Click -= handler;
				}
				__MenuSchmAdd16 = value;
				if (__MenuSchmAdd16 != null)
				{
					__MenuSchmAdd16.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd17;
		internal virtual MenuItem MenuSchmAdd17
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd17;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd17_Click to the current item.
				var handler = new EventHandler(MenuSchmAdd17_Click);
				if (__MenuSchmAdd17 != null)
				{
					__MenuSchmAdd17.Click -= handler;
				}
				__MenuSchmAdd17 = value;
				if (__MenuSchmAdd17 != null)
				{
					__MenuSchmAdd17.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd18;
		internal virtual MenuItem MenuSchmAdd18
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd18;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd18_Click. Reassigning the same item leaves it subscribed once.
				var handler = new EventHandler(MenuSchmAdd18_Click);
				if (__MenuSchmAdd18 != null)
				{
					__MenuSchmAdd18.Click -= handler;
				}
				__MenuSchmAdd18 = value;
				if (__MenuSchmAdd18 != null)
				{
					__MenuSchmAdd18.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd19;
		internal virtual MenuItem MenuSchmAdd19
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd19;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd19_Click through detach, store, attach.
				var handler = new EventHandler(MenuSchmAdd19_Click);
				if (__MenuSchmAdd19 != null)
				{
					__MenuSchmAdd19.Click -= handler;
				}
				__MenuSchmAdd19 = value;
				if (__MenuSchmAdd19 != null)
				{
					__MenuSchmAdd19.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd20;
		internal virtual MenuItem MenuSchmAdd20
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd20;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd20_Click to the assigned item's Click.
				var handler = new EventHandler(MenuSchmAdd20_Click);
				if (__MenuSchmAdd20 != null)
				{
					__MenuSchmAdd20.Click -= handler;
				}
				__MenuSchmAdd20 = value;
				if (__MenuSchmAdd20 != null)
				{
					__MenuSchmAdd20.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd21;
		internal virtual MenuItem MenuSchmAdd21
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd21;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd21_Click using the same steps.
				var handler = new EventHandler(MenuSchmAdd21_Click);
				if (__MenuSchmAdd21 != null)
				{
					__MenuSchmAdd21.Click -= handler;
				}
				__MenuSchmAdd21 = value;
				if (__MenuSchmAdd21 != null)
				{
					__MenuSchmAdd21.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd22;
		internal virtual MenuItem MenuSchmAdd22
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd22;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd22_Click. A null assignment only unhooks.
				var handler = new EventHandler(MenuSchmAdd22_Click);
				if (__MenuSchmAdd22 != null)
				{
					__MenuSchmAdd22.Click -= handler;
				}
				__MenuSchmAdd22 = value;
				if (__MenuSchmAdd22 != null)
				{
					__MenuSchmAdd22.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd23;
		internal virtual MenuItem MenuSchmAdd23
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd23;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd23_Click through the same pattern.
				var handler = new EventHandler(MenuSchmAdd23_Click);
				if (__MenuSchmAdd23 != null)
				{
					__MenuSchmAdd23.Click -= handler;
				}
				__MenuSchmAdd23 = value;
				if (__MenuSchmAdd23 != null)
				{
					__MenuSchmAdd23.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd24;
		internal virtual MenuItem MenuSchmAdd24
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd24;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd24_Click to the current item.
				var handler = new EventHandler(MenuSchmAdd24_Click);
				if (__MenuSchmAdd24 != null)
				{
					__MenuSchmAdd24.Click -= handler;
				}
				__MenuSchmAdd24 = value;
				if (__MenuSchmAdd24 != null)
				{
					__MenuSchmAdd24.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd25;
		internal virtual MenuItem MenuSchmAdd25
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd25;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd25_Click through detach, store, attach.
				var handler = new EventHandler(MenuSchmAdd25_Click);
				if (__MenuSchmAdd25 != null)
				{
					__MenuSchmAdd25.Click -= handler;
				}
				__MenuSchmAdd25 = value;
				if (__MenuSchmAdd25 != null)
				{
					__MenuSchmAdd25.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd26;
		internal virtual MenuItem MenuSchmAdd26
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd26;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd26_Click using the same sequence.
				var handler = new EventHandler(MenuSchmAdd26_Click);
				if (__MenuSchmAdd26 != null)
				{
					__MenuSchmAdd26.Click -= handler;
				}
				__MenuSchmAdd26 = value;
				if (__MenuSchmAdd26 != null)
				{
					__MenuSchmAdd26.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd27;
		internal virtual MenuItem MenuSchmAdd27
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd27;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd27_Click to the assigned item.
				var handler = new EventHandler(MenuSchmAdd27_Click);
				if (__MenuSchmAdd27 != null)
				{
					__MenuSchmAdd27.Click -= handler;
				}
				__MenuSchmAdd27 = value;
				if (__MenuSchmAdd27 != null)
				{
					__MenuSchmAdd27.Click += handler;
				}
			}
		}
		private MenuItem __MenuSchmAdd28;
		internal virtual MenuItem MenuSchmAdd28
		{
			[System.Diagnostics.DebuggerNonUserCode()]
			get
			{
				return __MenuSchmAdd28;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			[System.Diagnostics.DebuggerNonUserCode()]
			set
			{
				// Wires MenuSchmAdd28_Click, the highest-numbered item here, through the same
				// detach, store, attach order.
				var handler = new EventHandler(MenuSchmAdd28_Click);
				if (__MenuSchmAdd28 != null)
				{
					__MenuSchmAdd28.Click -= handler;
				}
				__MenuSchmAdd28 = value;
				if (__MenuSchmAdd28 != null)
				{
					// After this addition only the newly assigned item raises MenuSchmAdd28_Click
					// through this property; the one it replaced was detached above.
					__MenuSchmAdd28.Click += handler;
				}
			}
		}
	}
}

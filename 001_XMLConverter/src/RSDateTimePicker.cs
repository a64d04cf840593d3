/*
 * Keeps a date picker that records the raw key code of each key message it handles in a public
 * field. Every instance is also added, as a weak reference, to a shared static list that is pruned
 * of dead entries whenever it fills.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;

namespace XMLConverter
{
    public class RSDateTimePicker : DateTimePicker
    {
        public int PreProcessKey;
        /// <summary>
        /// Weak references let listed pickers still be garbage-collected.
        /// </summary>
        private static List<WeakReference> __ENCList = new List<WeakReference>();

        public RSDateTimePicker()
        {
            __ENCAddToList(this);
            PreProcessKey = 0;
        }

        [DebuggerNonUserCode]
        private static void __ENCAddToList(object value)
        {
            List<WeakReference> list = __ENCList;
            // The lock keeps pickers built on different threads from compacting the list at the
            // same time.
            Monitor.Enter(list);
            try
            {
                // Pruning runs only when full. Example: Count 4, Capacity 4, entries 1 and 3 dead:
                // entries 0 and 2 move to slots 0–1, giving num=2, so RemoveRange(2,2) leaves two
                // entries.
                if (__ENCList.Count == __ENCList.Capacity)
                {
                    int num = 0;
                    int num2 = checked(__ENCList.Count - 1);
                    int num3 = 0;
                    while (num3 <= num2)
                    {
                        WeakReference reference = __ENCList[num3];
                        if (reference.IsAlive)
                        {
                            if (num3 != num)
                            {
                                __ENCList[num] = __ENCList[num3];
                            }
                            num = checked(num + 1);
                        }
                        num3 = checked(num3 + 1);
                    }

                    int argIndex = num;
                    int argCount = checked(__ENCList.Count - num);
                    __ENCList.RemoveRange(argIndex, argCount);
                    // Capacity shrinks to the live count, so the following Add must grow the list.
                    __ENCList.Capacity = __ENCList.Count;
                }
                __ENCList.Add(new WeakReference(RuntimeHelpers.GetObjectValue(value)));
            }
            finally
            {
                Monitor.Exit(list);
            }

        }

        protected override bool ProcessKeyMessage(ref Message m)
        {
            bool result = false;
            // Stored before base processing, so key handlers run afterwards can read it.
            PreProcessKey = m.WParam.ToInt32();
            // The message then takes its usual way (key preview, key events).
            result = base.ProcessKeyMessage(ref m);
            return result;
        }

    }
}

using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace XMLConverter
{
    public class RSLabel : Label
    {
        public int PreProcessKey = 0;


        // Information
        // Label, das ProcessKeyMessage ausführt und den Tastencode in der Eigenschaft "PreProcessKey" speichert

        /// <summary> 
        /// Liste der <see cref="WeakReference"/>s auf <see cref="RSLabel"/>-Instanzen
        /// </summary>
        private static List<WeakReference> Instances = new List<WeakReference>();

        public RSLabel()
            : base()
        {
            // Verweis auf Instanz hinzufügen: Obere Liste!
            RegisterInstance(this);

            // Eigene Eigenschaft auf Anfang setzen!
            this.PreProcessKey = 0;
        }

        /// <summary> 
        /// Fügt der Liste einen schwachen Verweis auf die Instanz hinzu und entfernt vorher nicht mehr lebende Verweise.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        private static void RegisterInstance(object instance)
        {
            // The static list is shared by every constructor call, so the check, compaction and
            // Add run under one lock.
            lock (RSLabel.Instances)
            {
                // Eine Prüfung: ist die Liste voll?
                if (RSLabel.Instances.Count == RSLabel.Instances.Capacity)
                {

                    // Verschiebt alle lebenden Instanzen an den Anfang der Liste.
                    int writeIndex = 0;
                    // Live references are copied forward in their original order, and dead ones
                    // are dropped.
                    for (int readIndex = 0; readIndex <= RSLabel.Instances.Count - 1; readIndex++)
                    {
                        WeakReference reference = RSLabel.Instances[readIndex];
                        if (reference.IsAlive)
                        {
                            if (readIndex != writeIndex)
                            {
                                RSLabel.Instances[writeIndex] = RSLabel.Instances[readIndex];
                            }
                            writeIndex += 1;
                        }
                    }

                    // Entfernt die übrigen Elemente.
                    RSLabel.Instances.RemoveRange(writeIndex, RSLabel.Instances.Count - writeIndex);
                    // Shrinking capacity to the live count makes the Add below grow the list
                    // again, so compaction runs only when the list is next full. For example,
                    // capacity 8 with 3 live entries becomes capacity 3, and the Add then grows
                    // it.
                    RSLabel.Instances.Capacity = RSLabel.Instances.Count;
                }


                // Die neue Instanz hinzufügen.
                RSLabel.Instances.Add(new WeakReference(RuntimeHelpers.GetObjectValue(instance)));
            }
        }


        // #############
        // # Ereignis: #
        // #############

        /// <summary> 
        /// Speichert den Tastencode der Meldung in <see cref="PreProcessKey"/>.
        /// </summary>
        /// <param name="m">Die Tastaturmeldung, als Referenz übergeben.</param>
        /// <returns>Immer False.</returns>

        protected override bool ProcessKeyMessage(ref Message m)
        {
            // This overwrites the stored value on every key message received.
            PreProcessKey = m.WParam.ToInt32();

            // False reports that the message was not processed here.
            return false;

        }

    }
}

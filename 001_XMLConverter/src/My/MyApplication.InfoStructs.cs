/*
 * Four private value types share one layout of display-style fields (colours, enabled flag, size
 * and visibility) and differ only in the type of Text. Each constructor clears every field with
 * this = default and then copies its argument into Text, except TableInfo, which leaves Text null.
 */
using System;
using System.Drawing;
using System.Data;
namespace XMLConverter.My {
    partial class MyApplication {
        private struct HandleWinInfo {
            public int Text;
            public ConsoleColor BackColor;
            public ConsoleColor ForeColor;
            public bool Enabled;
            public int Width;
            public int Height;
            public bool Visible;

            public HandleWinInfo(int String1) {
                // Assigning default first gives every other field zero, false or null, so the
                // constructor has to set only Text.
                this = default;
                Text = String1;
            }
        }
        private struct FormMainInfo {
            public string Text;
            public Color BackColor;
            public Color ForeColor;
            public bool Enabled;
            public int Width;
            public int Height;
            public bool Visible;

            public FormMainInfo(string String1) {
                this = default;
                Text = String1;
            }
        }
        private struct TableInfo {
            public DataTable Text;
            public Color BackColor;
            public Color ForeColor;
            public bool Enabled;
            public int Width;
            public int Height;
            public bool Visible;

            /// <summary>
            /// String1 is ignored here, so a new TableInfo always starts with a null Text.
            /// </summary>
            public TableInfo(string String1) {
                this = default;
            }
        }
        private struct NumberInfo {
            public double Text;
            public Color BackColor;
            public Color ForeColor;
            public bool Enabled;
            public int Width;
            public int Height;
            public bool Visible;

            public NumberInfo(double String1) {
                this = default;
                Text = String1;
            }
        }
    }
}

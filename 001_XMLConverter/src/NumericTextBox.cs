using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    /// <summary>
    /// Number input box, the numeric sibling of DateTimeTextBox: only digits, one DelimiterChar
    /// (not with IntegerOnly) and a leading minus (not with PositiveOnly) can be typed. A text
    /// that is no number or lies outside MinValue..MaxValue (checked when MaxValue > MinValue)
    /// is put back to the last good value when the focus leaves. DecimalLength 0 allows any
    /// number of decimals.
    /// </summary>
    public class NumericTextBox : TextBox
    {
        public bool IntegerOnly { get; set; }
        public bool PositiveOnly { get; set; }
        public double MinValue { get; set; }
        public double MaxValue { get; set; }
        public int DecimalLength { get; set; }
        public double DefaultValue { get; set; }
        public string DelimiterChar { get; set; } = ".";
        public bool ErrMessageVisible { get; set; }
        public bool notEmptyOnly { get; set; }
        public Color ProblemColor { get; set; }
        private readonly ToolTip toolTip1 = new ToolTip();
        private string bck = "";

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            bck = Text;
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            string key = e.KeyChar.ToString();
            // The text as it would be after the key replaces the selection.
            string after = Text.Substring(0, SelectionStart) + key + Text.Substring(SelectionStart + SelectionLength);
            if (e.KeyChar == (char)Keys.Back || char.IsControl(e.KeyChar))
                return;
            if (char.IsDigit(e.KeyChar))
            {
                int dlm = Strings.InStr(after, DelimiterChar, CompareMethod.Binary);
                if (DecimalLength > 0 & dlm > 0 && after.Length - dlm - DelimiterChar.Length + 1 > DecimalLength)
                {
                    e.Handled = true;
                    showSystemErr("Not more than " + DecimalLength + " decimals!");
                }
                return;
            }
            if (key == DelimiterChar & !IntegerOnly & Strings.InStr(Text, DelimiterChar, CompareMethod.Binary) == 0)
                return;
            if (key == "-" & !PositiveOnly & SelectionStart == 0 & !Text.StartsWith("-"))
                return;
            e.Handled = true;
            showSystemErr(Conversions.ToString(Interaction.IIf(IntegerOnly, "Please enter whole numbers only", "Please enter numbers and '" + DelimiterChar + "' only")));
        }

        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);
            if (Text.Length == 0)
            {
                if (notEmptyOnly)
                    Text = DefaultValue.ToString(CultureInfo.InvariantCulture).Replace(".", DelimiterChar);
                return;
            }
            double value;
            string problem = "";
            if (!double.TryParse(Text.Replace(DelimiterChar, "."), NumberStyles.Float, CultureInfo.InvariantCulture, out value))
                problem = "This is not a number!";
            else if (IntegerOnly & value != Math.Floor(value))
                problem = "Please enter a whole number!";
            else if (PositiveOnly & value < 0)
                problem = "Please enter a positive number!";
            else if (MaxValue > MinValue & (value < MinValue | value > MaxValue))
                problem = "Please enter a number from " + MinValue + " to " + MaxValue + "!";
            if (problem != "")
            {
                showSystemErr(problem);
                Text = bck;
            }
        }

        /// <summary>
        /// Shows the problem as this box's tooltip, with the pointer moved into the box as
        /// DateTimeTextBox does.
        /// </summary>
        private void showSystemErr(string errmsg)
        {
            if (ErrMessageVisible)
            {
                toolTip1.SetToolTip(this, errmsg);
                Cursor.Position = PointToScreen(new Point(1, Height / 2));
            }
            else
                toolTip1.SetToolTip(this, "");
        }
    }
}

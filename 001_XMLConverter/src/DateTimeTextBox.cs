/*
 * Keeps a WinForms text box in one fixed date or time layout, chosen by Stencil, while the user
 * types. When the handle is created, DatePartsCount is set to the length of a complete value.
 * OnKeyPress sends each key to keypressYYYY, keypressG or keypressTIME. These refuse disallowed
 * keys, pad single digits with zeros and append separators, tracking the caret's place in its part
 * (PartPlace) and the separators before it (dlm). OnKeyUp rewrites separators and shows range
 * messages once the text is full length, and OnLostFocus puts back the text saved on focus (bck)
 * when a check fails; ValidMonthDay serves all of them.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace XMLConverter
{
    /// <summary>
    /// Text box whose content follows Stencil; for the two 12-hour stencils its Parent is cast to
    /// DateTimeBox, whose AMPM control is shown and toggled from this class.
    /// </summary>
    public class DateTimeTextBox : TextBox
    {
        /// <summary>
        /// Layouts the box accepts. Date layouts use two-digit day and month parts and a two- or
        /// four-digit year, for example "12/31/2024" for MMDDYYYY; time layouts use two-digit
        /// parts, for example "09:05:30" for HHMMSS24, and the suffix 12 or 24 sets the hour limit
        /// the checks use.
        /// </summary>
        public enum Stencils
        {
            MMDDYYYY = 0,
            MMDDYY = 1,
            DDMMYYYY = 2,
            DDMMYY = 3,
            YYYYMMDD = 4,
            HHMMSS24 = 5,
            HHMMSS12 = 6,
            HHMM24 = 7,
            HHMM12 = 8
        }
        /// <summary>
        /// Public flag that OnKeyUp resets to false at the start of every key release; nothing else
        /// in this class sets it.
        /// </summary>
        public bool forNavigation = false;

        /// <summary>
        /// Stencil setup is deferred to HandleCreated, so DatePartsCount stays 0 until the handle
        /// exists and then reflects whatever Stencil holds at that moment.
        /// </summary>
        public DateTimeTextBox()
        {
            // InitializeComponent creates toolTip1, which every key, release and message method
            // calls SetToolTip on.
            InitializeComponent();
            HandleCreated += DateTimeTextBox_StencilSetup;
        }
        /// <summary>
        /// Sets DatePartsCount and reveals the parent's AMPM control for 12-hour layouts. Any
        /// exception, such as a Parent that is not a DateTimeBox, is caught and dropped, which ends
        /// the setup at that point.
        /// </summary>
        private void DateTimeTextBox_StencilSetup(object sender, EventArgs e)
        {
            try
            {
                // Four-digit-year dates are 10 characters long ("31/12/2024"); every other layout
                // starts at 8, which fits two-digit-year dates ("31/12/24") and is replaced for
                // times below.
                if (Stencil == Stencils.DDMMYYYY | Stencil == Stencils.MMDDYYYY | Stencil == Stencils.YYYYMMDD)
                    DatePartsCount = 10;
                else
                    DatePartsCount = 8;
                if (Stencil == Stencils.HHMM12 | Stencil == Stencils.HHMMSS12)
                {
                    // This cast throws when Parent is null or of another type, and the catch below
                    // then swallows it.
                    DateTimeBox dtp = (DateTimeBox)Parent;
                    dtp.AMPM.Visible = true;
                }
                // Time layouts: "hh:mm:ss" is 8 characters and "hh:mm" is 5, so for the HHMM
                // stencils this overrides the 8 set above.
                if (Stencil == Stencils.HHMMSS24 | Stencil == Stencils.HHMMSS12)
                    DatePartsCount = 8;
                else if (Stencil == Stencils.HHMM24 | Stencil == Stencils.HHMM12)
                    DatePartsCount = 5;
            }
            catch (Exception ex)
            {
                // SetProjectError and ClearProjectError set and then reset the Visual Basic
                // runtime's Err state; the exception is not rethrown, so handle creation carries
                // on.
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Read by the key, release and lost-focus handlers on every call, but DatePartsCount
        /// follows it only when the handle is created.
        /// </summary>
        public Stencils Stencil { get; set; }
        /// <summary>
        /// Separator between parts. OnKeyPress replaces an empty value with "/" for dates or ":"
        /// for times before handling a key, and OnKeyUp rewrites any other character found at a
        /// separator position of a full-length value to this one.
        /// </summary>
        public string DelimiterChar { get; set; }
        public object DefaultValue { get; set; }
        /// <summary>
        /// When false, showSystemErr clears the tooltip instead of showing a message and leaves the
        /// mouse pointer where it is.
        /// </summary>
        public bool ErrMessageVisible { get; set; }
        /// <summary>
        /// Custom message texts; an empty string selects the built-in English message at the point
        /// of use.
        /// </summary>
        public string ErrMessageNumericOnly = "";
        public string ErrMessageMaxMonths = "";
        public string ErrMessageMaxMinutes = "";
        public string ErrMessageMaxHours = "";
        public string ErrMessageRightDay = "";
        public string ErrMessageYearsStart = "";
        /// <summary>
        /// When true, OnLostFocus also puts back the saved text if the box was left empty.
        /// </summary>
        public bool notEmptyOnly { get; set; }
        public Color ProblemColor { get; set; }
        /// <summary>
        /// Counters rebuilt at the start of each key press: PartPlace.Text holds the caret's
        /// 1-based place within its part and dlm.Text the number of separators before the caret.
        /// </summary>
        private CountLabel PartPlace;
        private CountLabel dlm;
        /// <summary>
        /// Length of a complete value for the current Stencil: 10, 8 or 5 once the handle exists,
        /// and 0 before that.
        /// </summary>
        private int DatePartsCount;

        /// <summary>
        /// Remembers the current text as the last known valid value for the stencil,
        /// so it can be brought back when the focus is lost with an invalid value.
        /// </summary>
        protected override void OnGotFocus(EventArgs e)
        {
            // bck is overwritten on every focus, so a value accepted during one visit becomes the
            // fallback for the next.
            bck = Text;
            base.OnGotFocus(e);
        }

        /// <summary>
        /// This function checks, when the focus on the textbox is gone. We check string length
        /// and make sure parts inside the string are what we expect them to be
        /// </summary>
        protected override void OnLostFocus(EventArgs e)
        {
            // Each rejection writes bck back to Text and returns; a value that passes every check
            // is kept as typed. The checks read fixed character positions, so they rely on the
            // separators sitting where the layout puts them.
            int day = 0, mon = 0, yr = 0;
            try
            {
                // Rejects text that is not empty but shorter than a complete value, for example
                // "12:3" (length 4) in an HHMM24 box that needs 5. & binds tighter than |, so the
                // test is length > 0 | (notEmptyOnly & length == 0); longer text is not caught
                // here.
                if (Text.Length < DatePartsCount & (Text.Length > 0 | notEmptyOnly == true & Text.Length == 0))
                {
                    Text = bck;
                    return;
                }

                // Check hours and minutes
                if (Stencil == Stencils.HHMM12 | Stencil == Stencils.HHMM24 | Stencil == Stencils.HHMMSS12 | Stencil == Stencils.HHMMSS24)
                {
                    // Hours are the first two characters. The limit is 12 for 12-hour layouts and
                    // 24 otherwise, and equal values pass, so "24:00" is kept in a 24-hour box
                    // while "13:00" is put back in a 12-hour one. IIf returns object, hence the
                    // object comparison helper.
                    if (Operators.ConditionalCompareObjectGreater(Conversions.ToInteger(Text.Substring(0, 2)), Interaction.IIf(Stencil == Stencils.HHMM12 | Stencil == Stencils.HHMMSS12, 12, 24), false))
                    {
                        Text = bck;
                        return;
                    }

                    // Minutes sit at index 3 in both time layouts; "12:60" is put back, "12:59"
                    // passes.
                    if (Conversions.ToInteger(Text.Substring(3, 2)) > 59)
                    {
                        Text = bck;
                        return;
                    }
                }

                // Check seconds
                if (Stencil == Stencils.HHMMSS24 | Stencil == Stencils.HHMMSS12)
                {
                    // Seconds follow the second separator at index 6, as in "12:30:45".
                    if (Conversions.ToInteger(Text.Substring(6, 2)) > 59)
                    {
                        Text = bck;
                        return;
                    }
                }

                // Date layouts check the month first: index 0 for MM/DD, 3 for DD/MM and 5 for
                // YYYY/MM/DD. A month of 0 passes this test but is rejected later by
                // ValidMonthDay.
                if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY | Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY | Stencil == Stencils.YYYYMMDD)
                {
                    if (Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY)
                    {
                        if (Conversions.ToInteger(Text.Substring(0, 2)) > 12)
                        {
                            Text = bck;
                            return;
                        }
                    }
                    else if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY)
                    {
                        // DD/MM layouts keep the month after the first separator, as in
                        // "31/12/24".
                        if (Conversions.ToInteger(Text.Substring(3, 2)) > 12)
                        {
                            Text = bck;
                            return;
                        }
                    }
                    else if (Stencil == Stencils.YYYYMMDD)
                    {
                        // YYYY/MM/DD keeps the month between the separators at 4 and 7, as in
                        // "2024/12/31".
                        if (Conversions.ToInteger(Text.Substring(5, 2)) > 12)
                        {
                            Text = bck;
                            return;
                        }
                    }

                    if (Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY)
                    {
                        // The year is everything from index 6, so it may have two or four digits;
                        // ValidMonthDay widens two-digit years.
                        mon = Conversions.ToInteger(Text.Substring(0, 2));
                        day = Conversions.ToInteger(Text.Substring(3, 2));
                        yr = Conversions.ToInteger(Text.Substring(6));
                    }
                    else if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY)
                    {
                        // DD/MM layouts swap the first two parts relative to MM/DD.
                        mon = Conversions.ToInteger(Text.Substring(3, 2));
                        day = Conversions.ToInteger(Text.Substring(0, 2));
                        yr = Conversions.ToInteger(Text.Substring(6));
                    }
                    else if (Stencil == Stencils.YYYYMMDD)
                    {
                        // YYYY/MM/DD takes the year from the first four characters and the day
                        // from index 8.
                        mon = Conversions.ToInteger(Text.Substring(5, 2));
                        day = Conversions.ToInteger(Text.Substring(8, 2));
                        yr = Conversions.ToInteger(Text.Substring(0, 4));
                    }

                    // Worked case: "02/29/23" in MMDDYY gives mon 2, day 29, yr 23; 23 becomes
                    // 2023, whose February has 28 days, so the text is put back. With yr 24 the
                    // same text passes.
                    if (ValidMonthDay(mon, day, yr) == false)
                    {
                        Text = bck;
                        return;
                    }
                }
            }
            catch (Exception ex)
            {
                // A part that fails to parse ends the checks here, and the text is restored.
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                Text = bck;
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Key release runs the full-length checks below. base.OnKeyUp is not called, so this
        /// override does not raise the KeyUp event to handlers attached to this control.
        /// </summary>
        protected override void OnKeyUp(KeyEventArgs e)
        {
            DateTimeTextBox_KeyUp(this, e);
        }

        /// <summary>
        /// Acts only when the text has exactly DatePartsCount characters: it writes DelimiterChar
        /// back at each separator position, then shows a tooltip message for an out-of-range part.
        /// Unlike OnLostFocus it never puts back bck; apart from the separator rewrite the text
        /// stays as typed.
        /// </summary>
        private void DateTimeTextBox_KeyUp(object sender, EventArgs e)
        {
            int day = 0, mon = 0, yr = 0;
            forNavigation = false;
            try
            {
                // Shorter or longer text skips every check, and the tooltip keeps whatever message
                // it already had.
                if (Text.Length == DatePartsCount)
                {
                    // Clears any earlier message so only a problem found in this pass is shown.
                    toolTip1.SetToolTip(this, "");

                    // check for correct delimiter
                    if (Stencil == Stencils.HHMM12 | Stencil == Stencils.HHMM24 | Stencil == Stencils.HHMMSS12 | Stencil == Stencils.HHMMSS24)
                    {
                        // The rewrite keeps the length: "12.30" becomes "12:30" when DelimiterChar
                        // is ":", because the text is rebuilt around index 2.
                        if (Text.Substring(2, 1) != DelimiterChar)
                            Text = Text.Substring(0, 2) + DelimiterChar + Text.Substring(3);
                    }

                    if (Stencil == Stencils.HHMMSS12 | Stencil == Stencils.HHMMSS24)
                    {
                        // The second separator of hh:mm:ss sits at index 5.
                        if (Text.Substring(5, 1) != DelimiterChar)
                            Text = Text.Substring(0, 5) + DelimiterChar + Text.Substring(6);
                    }

                    if (Stencil == Stencils.HHMM12 | Stencil == Stencils.HHMM24 | Stencil == Stencils.HHMMSS12 | Stencil == Stencils.HHMMSS24)
                    {
                        // Same hour limits as OnLostFocus; the default message names the limit,
                        // "Not more than 12!" or "Not more than 24!". These time checks do not
                        // return, so a later failing check replaces the tooltip text.
                        if (Operators.ConditionalCompareObjectGreater(Conversions.ToInteger(Text.Substring(0, 2)), Interaction.IIf(Stencil == Stencils.HHMM12 | Stencil == Stencils.HHMMSS12, 12, 24), false))
                        {
                            showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageMaxHours == "", "Not more than " + Interaction.IIf(Stencil == Stencils.HHMM12 | Stencil == Stencils.HHMMSS12, "12", "24") + "!", ErrMessageMaxHours)));
                        }

                        // Minutes above 59 only show the minutes message; the text is left as it
                        // is.
                        if (Conversions.ToInteger(Text.Substring(3, 2)) > 59)
                        {
                            showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageMaxMinutes == "", "Not more than 59 minutes!", ErrMessageMaxMinutes)));
                        }
                    }

                    if (Stencil == Stencils.HHMMSS24 | Stencil == Stencils.HHMMSS12)
                    {
                        if (Conversions.ToInteger(Text.Substring(6, 2)) > 59)
                        {
                            // The seconds check falls back to ErrMessageMaxMinutes for its custom
                            // text, so setting that field replaces both the minutes and the
                            // seconds message.
                            showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageMaxMinutes == "", "Not more than 59 seconds!", ErrMessageMaxMinutes)));
                        }
                    }

                    if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY | Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY | Stencil == Stencils.YYYYMMDD)
                    {

                        // Date separators sit at index 2 and 5 for the two-digit-first layouts
                        // ("31/12/24") and at 4 and 7 for YYYY/MM/DD ("2024/12/31").
                        if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY | Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY)
                        {
                            if (Text.Substring(2, 1) != DelimiterChar)
                                Text = Text.Substring(0, 2) + DelimiterChar + Text.Substring(3);
                        }
                        else if (Stencil == Stencils.YYYYMMDD)
                        {
                            if (Text.Substring(4, 1) != DelimiterChar)
                                Text = Text.Substring(0, 4) + DelimiterChar + Text.Substring(5);
                        }

                        if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY | Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY)
                        {
                            if (Text.Substring(5, 1) != DelimiterChar)
                                Text = Text.Substring(0, 5) + DelimiterChar + Text.Substring(6);
                        }
                        else if (Stencil == Stencils.YYYYMMDD)
                        {
                            if (Text.Substring(7, 1) != DelimiterChar)
                                Text = Text.Substring(0, 7) + DelimiterChar + Text.Substring(8);
                        }

                        // A month above 12 shows the month message and returns, so the day check
                        // below is skipped for that text.
                        if (Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY)
                        {
                            if (Conversions.ToInteger(Text.Substring(0, 2)) > 12)
                            {
                                showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageMaxMonths == "", "Not more than 12!", ErrMessageMaxMonths)));
                                return;
                            }
                        }
                        else if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY)
                        {
                            if (Conversions.ToInteger(Text.Substring(3, 2)) > 12)
                            {
                                showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageMaxMonths == "", "Not more than 12!", ErrMessageMaxMonths)));
                                return;
                            }
                        }
                        else if (Stencil == Stencils.YYYYMMDD)
                        {
                            if (Conversions.ToInteger(Text.Substring(5, 2)) > 12)
                            {
                                showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageMaxMonths == "", "Not more than 12!", ErrMessageMaxMonths)));
                                return;
                            }
                        }

                        // Parts are parsed again after the separator rewrite, using the same
                        // slices as OnLostFocus.
                        if (Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY)
                        {
                            mon = Conversions.ToInteger(Text.Substring(0, 2));
                            day = Conversions.ToInteger(Text.Substring(3, 2));
                            yr = Conversions.ToInteger(Text.Substring(6));
                        }
                        else if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY)
                        {
                            mon = Conversions.ToInteger(Text.Substring(3, 2));
                            day = Conversions.ToInteger(Text.Substring(0, 2));
                            yr = Conversions.ToInteger(Text.Substring(6));
                        }
                        else if (Stencil == Stencils.YYYYMMDD)
                        {
                            mon = Conversions.ToInteger(Text.Substring(5, 2));
                            day = Conversions.ToInteger(Text.Substring(8, 2));
                            yr = Conversions.ToInteger(Text.Substring(0, 4));
                        }

                        // Worked case: "31/04/2024" in DDMMYYYY gives mon 4 and day 31; April has
                        // 30 days, so the default message reads "Make sure this month has that
                        // day: 31!".
                        if (ValidMonthDay(mon, day, yr) == false)
                        {
                            showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageRightDay == "", "Make sure this month has that day: " + Conversions.ToString(day) + "!", ErrMessageRightDay)));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A part that does not parse, such as a letter, ends the remaining checks without
                // a message.
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Disposes the designer container when one exists, then lets TextBox release its own
        /// resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (!(components == null))
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// The single tooltip that carries every message on this box; an empty string hides it.
        /// </summary>
        private ToolTip toolTip1;
        private System.ComponentModel.Container components = null;
        /// <summary>
        /// Text saved when focus arrives; the value OnLostFocus puts back.
        /// </summary>
        private string bck;
        /// <summary>
        /// Creates toolTip1, which has to exist before any key or release handler runs because they
        /// all call SetToolTip on it.
        /// </summary>
        private void InitializeComponent()
        {
            this.toolTip1 = new System.Windows.Forms.ToolTip();
            this.ResumeLayout();
        }
        /// <summary>
        /// This function checks valid keys only - all are blocked except the number keys and the delimiter char which
        /// is specified by user. Also it checks for day limits inside each month
        /// </summary>
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            // Exceptions from the helpers are swallowed; e.Handled keeps whatever value it had
            // when the throw happened, which is false unless a helper already set it, so the key
            // may still reach the box.
            try
            {
                if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY | Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY | Stencil == Stencils.YYYYMMDD)
                {
                    // An empty DelimiterChar is replaced here and the new value stays in the
                    // property, so the later release and lost-focus checks use it too.
                    if (DelimiterChar == "")
                        DelimiterChar = "/";
                    // YYYY/MM/DD has its own helper because its parts are four, two and two
                    // characters long; the other date layouts start with two-digit parts and share
                    // keypressG.
                    if (Stencil == Stencils.YYYYMMDD)
                        keypressYYYY(e);
                    else
                        keypressG(e);
                }
                // The date and time blocks are separate ifs, but each named Stencil belongs to
                // exactly one of them, so at most one helper runs per key.
                if (Stencil == Stencils.HHMM12 | Stencil == Stencils.HHMM24 | Stencil == Stencils.HHMMSS12 | Stencil == Stencils.HHMMSS24)
                {
                    if (DelimiterChar == "")
                        DelimiterChar = ":";
                    keypressTIME(e);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Wraps a string in a LabelEx coloured and sized like this box; callers read back only its
        /// Text and use it as the source for the next Insert.
        /// </summary>
        private LabelEx tmp(string mtx)
        {
            LabelEx tmp = new LabelEx(mtx);
            tmp.Text = mtx;
            tmp.BackColor = BackColor;
            tmp.ForeColor = ForeColor;
            tmp.Enabled = true;
            tmp.Width = Width;
            tmp.Height = Height;
            tmp.Visible = true;
            return tmp;
        }
        /// <summary>
        /// Handles keys for the four time layouts. For a digit typed at the end of the text it pads
        /// single-digit parts with a zero, appends separators and splits an hour that is too big. A
        /// separator key may pad the current part, backspace passes through, and in 12-hour layouts
        /// any other key toggles the parent's AM/PM text.
        /// </summary>
        private void keypressTIME(KeyPressEventArgs e)
        {
            // lpo is the index of the last separator before the caret, -1 when there is none;
            // unlike the date helpers, which search the whole text, this one looks only left of
            // the caret.
            int txl = Text.Length;
            int lpo = Text.Substring(0, SelectionStart).LastIndexOf(DelimiterChar);
            // PartPlace.Text is the 1-based place the typed key takes within the current part. It
            // is the caret minus the index of the last delimiter before it. An empty box gives
            // 0-(-1)=1, and "12:3" with the caret at the end gives 4-2=2.
            PartPlace.Text = SelectionStart - Text.Substring(0, SelectionStart).LastIndexOf(DelimiterChar);
            // dlm is reset here and counted again below; its Width and Height fields receive txl
            // and lpo.
            dlm.Text = 0;
            dlm.BackColor = BackColor;
            dlm.ForeColor = ForeColor;
            dlm.Enabled = true;
            dlm.Width = txl;
            dlm.Height = lpo;
            dlm.Visible = true;
            // Counts separators left of the caret into dlm.Text: InStr returns a 1-based position
            // in the remaining slice and cnt skips past each match. For "12:34:5" with the caret
            // at the end, a match at 3 sets cnt to 4, a match at 3 in "34:5" sets it to 7, and "5"
            // has none, so dlm.Text is 2.
            var stk = Strings.Mid(Text, 1, SelectionStart);
            int cnt = 1, pos = 0;
            while (true)
            {
                pos = Strings.InStr(Strings.Mid(stk, cnt), DelimiterChar, CompareMethod.Binary);
                if (pos > 0)
                {
                    dlm.Text = dlm.Text + 1;
                    cnt = cnt + pos;
                }
                else
                    break;
            }
            // Typing over a fully selected value clears it and zeroes the counters, so formatting
            // starts from an empty box. An empty box also matches, both strings being empty, so a
            // first key sees PartPlace 0 rather than 1. Letters are left out so the AM/PM toggle
            // below keeps the text.
            if (SelectedText == Text & char.IsLetter(e.KeyChar) == false)
            {
                lpo = -1;
                PartPlace.Text = 0;
                dlm.Text = 0;
                Text = "";
                txl = 0;
            }
            // Digits, the separator and backspace are handled here; any other key toggles AM/PM in
            // 12-hour layouts or is refused with a message in 24-hour ones.
            if (char.IsDigit(e.KeyChar) | Conversions.ToString(e.KeyChar) == DelimiterChar | e.KeyChar == (char)Keys.Back)
            {
                if (e.KeyChar != (char)Keys.Back)
                {
                    if (Conversions.ToString(e.KeyChar) != DelimiterChar)
                    {
                        // A complete value refuses further characters unless the whole text is
                        // selected.
                        if (txl >= DatePartsCount & SelectedText != Text)
                        {
                            // In 12-hour layouts a digit typed into a full box toggles AM/PM when
                            // the caret is one character into a part past index 1. Trace: "11:30"
                            // with the caret after "3" gives lpo 2 and PartPlace 4-2=2.
                            if (lpo > 1 & PartPlace.Text == 2 & (Stencil == Stencils.HHMM12 | Stencil == Stencils.HHMMSS12))
                            {
                                var tmp = (DateTimeBox)Parent;
                                tmp.AMPM.Text = Conversions.ToString(Interaction.IIf(tmp.AMPM.Text == "AM", "PM", "AM"));
                            }
                            e.Handled = true;
                        }
                        else if (SelectionStart == txl)
                        {
                            // Formatting happens only with the caret at the end; a digit typed
                            // elsewhere falls through with Handled false and is inserted as typed.
                            // PartPlace 3 means the part already has two digits, so a separator is
                            // appended first while fewer than two precede the caret.
                            if (PartPlace.Text == 3 & dlm.Text < 2)
                            {
                                if (Conversions.ToString(e.KeyChar) != DelimiterChar)
                                {
                                    dlm.Text = dlm.Text + 1;
                                    AppendText(DelimiterChar);
                                }
                            }
                            // Each digit typed at the end clears the previous message before the
                            // checks that follow.
                            toolTip1.SetToolTip(this, "");
                            // Takes the second digit of a part (PartPlace 2), or in the hour part
                            // a first digit above 2. & binds tighter than |, so dlm.Text == 0
                            // applies only to the digit test.
                            if (PartPlace.Text == 2 | Conversions.ToInteger(e.KeyChar.ToString()) > 2 & dlm.Text == 0)
                            {
                                // nbr is the current part's digits plus the key: the key alone
                                // with no separator, otherwise the text after the last separator,
                                // so "12:3" and "5" give "35".
                                var nbr = Conversions.ToString(Interaction.IIf(lpo == -1, e.KeyChar.ToString(), Text.Substring(lpo + 1) + e.KeyChar.ToString()));
                                if (dlm.Text < 2)
                                {
                                    if (SelectionStart == txl)
                                    {
                                        // PartPlace.Text of 1 means the part is still empty, so a
                                        // leading zero goes in first: "5" in an empty box becomes
                                        // "05" and then "05:".
                                        if (PartPlace.Text == 1)
                                            AppendText("0");
                                        AppendText(e.KeyChar.ToString());
                                    }
                                    // Hour part that is still at most two characters: decides
                                    // whether the hour fits or has to be split.
                                    if (lpo < 0 & Text.Length < 3)
                                    {
                                        // The hour is split when it is over the limit (24 or 12)
                                        // or its first digit is over 2 (24-hour) or 1 (12-hour): a
                                        // zero goes in front and the separator after two
                                        // characters. Trace for 12-hour: "1" then "3" gives "13",
                                        // which is over 12, and becomes "01:3".
                                        if (Conversions.ToBoolean(Operators.AndObject(Operators.OrObject(Operators.CompareObjectGreater(Conversions.ToInteger(Text), Interaction.IIf(Stencil == Stencils.HHMMSS24 | Stencil == Stencils.HHMM24, 24, 12), false), Operators.CompareObjectGreater(Conversions.ToInteger(Text.Substring(0, 1)), Interaction.IIf(Stencil == Stencils.HHMMSS24 | Stencil == Stencils.HHMM24, 2, 1), false)), Text.Length < 3)))
                                        {
                                            var thd = tmp(Text.Insert(0, "0"));
                                            bool isr;
                                            try
                                            {
                                                // isr is true when the second hour digit is above 5;
                                                // with a one-digit hour Substring throws and the
                                                // catch sets isr to false.
                                                isr = Conversions.ToInteger(Text.Substring(1, 1)) > 5 ? true : false;
                                            }
                                            catch (Exception ex)
                                            {
                                                ProjectData.SetProjectError(ex);
                                                Exception exception = ex;
                                                isr = false;
                                                ProjectData.ClearProjectError();
                                            }

                                            // When the hour is over 25 (24-hour) or 15 (12-hour)
                                            // and its second digit is above 5, that digit becomes
                                            // the minutes with a zero in front. Trace for
                                            // HHMMSS24: "2" then "7" gives "27", then "027", then
                                            // "02:07", and a separator is appended for "02:07:". A
                                            // lone "5" takes the else path and gives "05:".
                                            if (Conversions.ToBoolean(Operators.AndObject(Operators.CompareObjectGreater(Conversions.ToInteger(Text), Interaction.IIf(Stencil == Stencils.HHMMSS24 | Stencil == Stencils.HHMM24, 25, 15), false), isr)))
                                            {
                                                Text = thd.Text.Insert(2, DelimiterChar + "0");
                                                dlm.Text = dlm.Text + 1;
                                                if (Stencil == Stencils.HHMMSS24 | Stencil == Stencils.HHMMSS12)
                                                    AppendText(DelimiterChar);
                                            }
                                            else
                                            {
                                                Text = thd.Text.Insert(2, DelimiterChar);
                                                AppendText("");
                                            }

                                            // dlm.Text is only a working count, rebuilt at the
                                            // next key, so the extra increments here do not carry
                                            // over.
                                            dlm.Text = dlm.Text + 1;
                                        }
                                        else
                                        {
                                            // The hour fits, so the separator is appended right
                                            // after it: "1" then "2" gives "12:".
                                            AppendText(DelimiterChar);
                                            dlm.Text = dlm.Text + 1;
                                        }
                                        e.Handled = true;
                                    }
                                    else if (dlm.Text == 1)
                                    {
                                        // Minute part (one separator before the caret). A value
                                        // above 59 gets a zero at index 3: in hh:mm:ss, "12:7"
                                        // then "5" gives "12:75", then "12:075", then "12:07:5". A
                                        // valid minute in hh:mm:ss is followed by the next
                                        // separator, so "12:3" then "5" gives "12:35:"; hh:mm adds
                                        // none.
                                        if (Conversions.ToInteger(nbr) > 59)
                                        {
                                            var padded = tmp(Text.Insert(3, "0"));
                                            if (Stencil == Stencils.HHMMSS24 | Stencil == Stencils.HHMMSS12)
                                                Text = padded.Text.Insert(5, DelimiterChar);
                                            else if (Stencil == Stencils.HHMM24 | Stencil == Stencils.HHMM12)
                                                Text = padded.Text.Insert(5, "");
                                            AppendText("");
                                        }
                                        else if (Stencil == Stencils.HHMMSS24 | Stencil == Stencils.HHMMSS12)
                                            AppendText(DelimiterChar);
                                        dlm.Text = dlm.Text + 1;
                                        e.Handled = true;
                                    }
                                }
                            }
                            else if (PartPlace.Text == 1 & Conversions.ToInteger(e.KeyChar.ToString()) > 5 & dlm.Text < 3)
                            {
                                // A first digit above 5 in the minutes or seconds, which stop at
                                // 59, is padded and, while another part follows, closed with a
                                // separator: "12:" then "7" gives "12:07:" in hh:mm:ss and "12:07"
                                // in hh:mm. After this, an hh:mm value with two separators or a
                                // key at PartPlace above 2 is refused.
                                if (PartPlace.Text == 1)
                                    AppendText("0");
                                AppendText(e.KeyChar.ToString());
                                if (dlm.Text < 2 & (Stencil == Stencils.HHMMSS24 | Stencil == Stencils.HHMMSS12) | dlm.Text < 1 & (Stencil == Stencils.HHMM24 | Stencil == Stencils.HHMM12))
                                    AppendText(DelimiterChar);
                                dlm.Text = dlm.Text + 1;
                                e.Handled = true;
                            }
                            else if (dlm.Text == 2 & (Stencil == Stencils.HHMM24 | Stencil == Stencils.HHMM12))
                                e.Handled = true;
                            else if (PartPlace.Text > 2)
                                e.Handled = true;
                        }
                    }
                    else
                    {
                        // Separator key: both IIf branches yield the whole text. With PartPlace 1
                        // a zero is inserted at lpo+1, where the current part starts, and the
                        // separator appended; otherwise nothing here acts and the TextBox inserts
                        // the separator.
                        var thd = tmp(Conversions.ToString(Interaction.IIf(lpo == -1, Text.Substring(lpo + 1), Text)));
                        if (PartPlace.Text == 1)
                        {
                            Text = thd.Text.Insert(lpo + 1, "0");
                            AppendText(DelimiterChar);
                            dlm.Text = dlm.Text + 1;
                            e.Handled = true;
                        }
                    }
                    // Applies after every branch: any key other than backspace is refused with the
                    // caret at or past DatePartsCount, for example at index 5 in an hh:mm box.
                    if (SelectionStart >= DatePartsCount)
                        e.Handled = true;
                }
                else
                {
                    // Backspace is always let through to the TextBox. PartPlace and dlm are
                    // computed again at the start of the next key.
                    e.Handled = false;
                    // txl - lpo == 1 holds with the caret after a trailing separator, e.g. "12:"
                    // gives 3-2=1, so the character being removed is that separator.
                    if (txl - lpo == 1)
                    {
                        dlm.Text = dlm.Text - 1;
                        if (lpo > -1)
                        {
                            PartPlace.Text = 2;
                        }
                        else
                        {
                            PartPlace.Text = PartPlace.Text - 1;
                        }
                    }
                    else if (lpo > -1)
                    {
                        PartPlace.Text = txl - lpo - 1;
                    }
                    else
                    {
                        PartPlace.Text = txl - 1;
                    }
                }
            }
            else if (!char.IsDigit(e.KeyChar) & (Stencil == Stencils.HHMM12 | Stencil == Stencils.HHMMSS12))
            {
                // Any key that is not a digit, the separator or backspace, letters such as "a" or
                // "p" included, flips the parent's AMPM text between "AM" and "PM" and is not
                // inserted; text other than "AM" becomes "AM".
                var tmp = (DateTimeBox)Parent;
                tmp.AMPM.Text = Conversions.ToString(Interaction.IIf(tmp.AMPM.Text == "AM", "PM", "AM"));
                e.Handled = true;
            }
            else
            {
                // In 24-hour layouts such a key is refused, and the default message quotes the
                // current separator, for example "Please enter numbers and ':' only".
                e.Handled = true;
                showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageNumericOnly == "", "Please enter numbers and '" + DelimiterChar + "' only", ErrMessageNumericOnly)));
            }
        }
        /// <summary>
        /// This function will check valid input for the YYYYMMDD stencil,
        /// we are managing amount of typed chars, total texbox length, inserting
        /// the needed values into the string, blocking non-allowed keys typing
        /// </summary>
        private void keypressYYYY(KeyPressEventArgs e)
        {
            // lpo here is the last separator anywhere in the text, not only left of the caret as
            // in keypressTIME; PartPlace is still measured from the caret.
            int txl = Text.Length;
            int lpo = Text.LastIndexOf(DelimiterChar);
            PartPlace.Text = SelectionStart - Strings.Mid(Text, 1, SelectionStart).LastIndexOf(DelimiterChar);
            dlm.Text = 0;
            dlm.BackColor = BackColor;
            dlm.ForeColor = ForeColor;
            dlm.Enabled = true;
            dlm.Width = txl;
            dlm.Height = lpo;
            dlm.Visible = true;
            // Same separator count as keypressTIME: dlm.Text is 0 in the year, 1 in the month and
            // 2 in the day.
            var stk = Strings.Mid(Text, 1, SelectionStart);
            int cnt = 1, pos = 0;
            while (true)
            {
                pos = Strings.InStr(Strings.Mid(stk, cnt), DelimiterChar, CompareMethod.Binary);
                if (pos > 0)
                {
                    dlm.Text = dlm.Text + 1;
                    cnt = cnt + pos;
                }
                else
                    break;
            }
            // A fully selected value, or an empty box, is cleared and the counters zeroed, so a
            // first key sees PartPlace 0. Unlike keypressTIME no key is exempt.
            if (SelectedText == Text)
            {
                lpo = -1;
                PartPlace.Text = 0;
                dlm.Text = 0;
                Text = "";
                txl = 0;
            }
            // Digits, the separator and backspace are handled; anything else is refused with the
            // numbers-only message.
            if (char.IsDigit(e.KeyChar) | Conversions.ToString(e.KeyChar) == DelimiterChar | e.KeyChar == (char)Keys.Back)
            {
                if (e.KeyChar != (char)Keys.Back)
                {
                    // A complete 10-character value refuses further characters unless it is all
                    // selected.
                    if (txl >= DatePartsCount & SelectedText != Text)
                    {
                        e.Handled = true;
                    }
                    else if (SelectionStart == txl)
                    {
                        // A digit at the end of the text. Year digits pass through unchanged: "2",
                        // "0", "2", "4" each fall past every branch and are inserted.
                        if (Conversions.ToString(e.KeyChar) != DelimiterChar)
                        {
                            // A fifth year digit (PartPlace 5, no separator yet) or a third month
                            // digit (PartPlace 3, one separator) first gets a separator appended.
                            // Trace: "2024" then "1" gives "2024/", and the "1" is then inserted
                            // normally for "2024/1".
                            if (PartPlace.Text == 5 & dlm.Text < 1 | PartPlace.Text == 3 & dlm.Text == 1)
                            {
                                if (Conversions.ToString(e.KeyChar) != DelimiterChar)
                                {
                                    dlm.Text = dlm.Text + 1;
                                    AppendText(DelimiterChar);
                                }
                            }
                            toolTip1.SetToolTip(this, "");
                            // Month or day digit that is either the part's second digit or a first
                            // digit above 1; the parentheses keep the two tests apart because &
                            // binds tighter than |.
                            if ((PartPlace.Text == 2 | Conversions.ToInteger(e.KeyChar.ToString()) > 1) & (dlm.Text == 1 | dlm.Text == 2))
                            {
                                // nbr is the part typed so far plus the key, taken after the last
                                // separator, so "2024/1" and "2" give "12".
                                var nbr = Conversions.ToString(Interaction.IIf(lpo == -1, e.KeyChar.ToString(), Text.Substring(lpo + 1) + e.KeyChar.ToString()));
                                // A first month digit gets a leading zero: "2024/" then "5" gives
                                // "2024/05". In the day part (dlm 2) the digit is only appended.
                                if ((PartPlace.Text == 1 | PartPlace.Text == 5) & dlm.Text < 2)
                                {
                                    AppendText("0");
                                    AppendText(e.KeyChar.ToString());
                                }
                                else
                                {
                                    if (PartPlace.Text < 3)
                                        AppendText(e.KeyChar.ToString());
                                }
                                // Month part, lpo 4 being the separator after the year. A month up
                                // to 12 gets the next separator, so "2024/12" becomes "2024/12/".
                                if (lpo < 0 | lpo == 4)
                                {
                                    // A month above 12 is split and its second digit moves into
                                    // the day. Trace: "2024/1" then "5" gives "2024/15", padded to
                                    // "2024/015", and since 5 is above 3 it becomes "2024/01/05";
                                    // with "3" instead the result is "2024/01/3".
                                    if (Conversions.ToInteger(nbr) > 12)
                                    {
                                        var padded = tmp(Text.Insert(5, "0"));
                                        if (Conversions.ToInteger(nbr.Substring(1, 1)) > 3)
                                        {
                                            Text = padded.Text.Insert(7, DelimiterChar + "0");
                                            dlm.Text = dlm.Text + 1;
                                            AppendText("");
                                        }
                                        else
                                        {
                                            Text = padded.Text.Insert(7, DelimiterChar);
                                            dlm.Text = dlm.Text + 1;
                                            AppendText("");
                                        }
                                    }
                                    else
                                    {
                                        AppendText(DelimiterChar);
                                        dlm.Text = dlm.Text + 1;
                                    }
                                    e.Handled = true;
                                }
                                else if (dlm.Text == 2)
                                {
                                    // Day part. A first day digit above 3 gets a zero in front, so
                                    // "2024/02/" then "5" gives "2024/02/5" and then "2024/02/05".
                                    if (Conversions.ToInteger(Strings.Mid(nbr, 1, 1)) > 3)
                                    {
                                        var mtx = tmp(Text.Insert(8, "0"));
                                        Text = mtx.Text.Insert(8, "");
                                        dlm.Text = dlm.Text + 1;
                                    }
                                    // The month comes from characters 5 and 6 with any separator
                                    // removed, and the year argument -1 makes ValidMonthDay use
                                    // the current year for February. "2024/02/3" then "1" gives
                                    // day 31, which fails, so the message shows and the text stays
                                    // "2024/02/31".
                                    if (!ValidMonthDay(Conversions.ToInteger(Strings.Replace(Text.Substring(5, 2), DelimiterChar, "", 1, -1, CompareMethod.Binary)), Conversions.ToInteger(nbr), -1))
                                    {
                                        showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageRightDay == "", "Make sure this month has that day", ErrMessageRightDay)));
                                    }
                                    else
                                    {
                                        if (PartPlace.Text == 2)
                                            dlm.Text = dlm.Text + 1;
                                    }
                                    e.Handled = true;
                                }
                                else
                                {
                                    AppendText(DelimiterChar);
                                    dlm.Text = dlm.Text + 1;
                                    e.Handled = true;
                                }
                            }
                            else if (PartPlace.Text == 1 & Conversions.ToInteger(e.KeyChar.ToString()) > 1 & (dlm.Text == 1 | dlm.Text == 2))
                            {
                                if (PartPlace.Text == 1)
                                    AppendText("0");
                                AppendText(e.KeyChar.ToString());
                                if (dlm.Text < 2)
                                {
                                    AppendText(DelimiterChar);
                                    dlm.Text = dlm.Text + 1;
                                }
                                e.Handled = true;
                            }
                            else if (PartPlace.Text > 2 & dlm.Text == 3)
                            {
                                e.Handled = true;
                            }
                            else if (PartPlace.Text == 1 & dlm.Text == 3)
                            {
                                if (Conversions.ToInteger(e.KeyChar.ToString()) > 3)
                                {
                                    AppendText("0");
                                    AppendText(e.KeyChar.ToString());
                                    e.Handled = true;
                                }
                            }
                        }
                        else if (dlm.Text == 0)
                        {
                            // A separator typed in the year part widens a short year: "5" gives
                            // "2005/"; "95" gives "1995/" and "24" gives "2024/" by the cut-off at
                            // 29; "995" gives "1995/" and "024" gives "2024/" by the cut-off at
                            // 300. At PartPlace 5 nothing changes and the TextBox inserts the
                            // separator.
                            if (PartPlace.Text > 1 & PartPlace.Text < 5)
                            {
                                var intext = tmp(Conversions.ToString(Interaction.IIf(lpo == -1, Text.Substring(lpo + 1), Text)));
                                if (PartPlace.Text == 2)
                                    Text = intext.Text.Insert(lpo + 1, "200");
                                else if (PartPlace.Text == 3)
                                    Text = intext.Text.Insert(lpo + 1, Conversions.ToString(Interaction.IIf(Conversions.ToInteger(intext.Text) > 29, "19", "20")));
                                else if (PartPlace.Text == 4)
                                    Text = intext.Text.Insert(lpo + 1, Conversions.ToString(Interaction.IIf(Conversions.ToInteger(intext.Text) > 300, "1", "2")));
                                AppendText(DelimiterChar);
                                dlm.Text = dlm.Text + 1;
                                e.Handled = true;
                            }
                        }
                    }
                    // The caret limit applies after all branches, so a key let through above is
                    // still refused at or past DatePartsCount.
                    if (SelectionStart >= DatePartsCount)
                        e.Handled = true;
                }
                else
                {
                    // Backspace always reaches the TextBox. The counter changes below are working
                    // values only, rebuilt from the text at the next key; txl - lpo == 1 means the
                    // text ends in a separator, e.g. "2024/" gives 5-4=1.
                    e.Handled = false;
                    if (txl - lpo == 1)
                    {
                        dlm.Text = dlm.Text - 1;
                        if (lpo > -1)
                        {
                            PartPlace.Text = 2;
                        }
                        else
                        {
                            PartPlace.Text = PartPlace.Text - 1;
                        }
                    }
                    else if (lpo > -1)
                    {
                        PartPlace.Text = txl - lpo - 1;
                    }
                    else
                    {
                        PartPlace.Text = txl - 1;
                    }
                }
            }
            else
            {
                e.Handled = true;
                showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageNumericOnly == "", "Please enter numbers and '" + DelimiterChar + "' only", ErrMessageNumericOnly)));
            }
        }
        /// <summary>
        /// Handles keys for MMDDYY, MMDDYYYY, DDMMYY and DDMMYYYY. It follows keypressYYYY's steps,
        /// but both leading parts are two digits and the checks change with the order: month-first
        /// layouts limit the first part to 12, day-first layouts to 31.
        /// </summary>
        private void keypressG(KeyPressEventArgs e)
        {
            int txl = Text.Length;
            // Searches the whole text for the last separator, as keypressYYYY does.
            int lpo = Text.LastIndexOf(DelimiterChar);
            PartPlace.Text = SelectionStart - Strings.Mid(Text, 1, SelectionStart).LastIndexOf(DelimiterChar);
            dlm.Text = 0;
            dlm.BackColor = BackColor;
            dlm.ForeColor = ForeColor;
            dlm.Enabled = true;
            dlm.Width = txl;
            dlm.Height = lpo;
            dlm.Visible = true;
            // Separator count left of the caret: 0 in the first part, 1 in the second and 2 in the
            // year.
            var stk = Strings.Mid(Text, 1, SelectionStart);
            int cnt = 1, pos = 0;
            while (true)
            {
                pos = Strings.InStr(Strings.Mid(stk, cnt), DelimiterChar, CompareMethod.Binary);
                if (pos > 0)
                {
                    dlm.Text = dlm.Text + 1;
                    cnt = cnt + pos;
                }
                else
                    break;
            }
            // A fully selected value, or an empty box, is cleared and the counters zeroed, so the
            // first key sees PartPlace 0.
            if (SelectedText == Text)
            {
                lpo = -1;
                PartPlace.Text = 0;
                dlm.Text = 0;
                Text = "";
                txl = 0;
            }
            if (char.IsDigit(e.KeyChar) | Conversions.ToString(e.KeyChar) == DelimiterChar | e.KeyChar == (char)Keys.Back)
            {
                if (e.KeyChar != (char)Keys.Back)
                {
                    // A complete value of 8 or 10 characters refuses further characters unless it
                    // is all selected.
                    if (txl >= DatePartsCount & SelectedText != Text)
                    {
                        e.Handled = true;
                    }
                    else if (SelectionStart == txl)
                    {
                        if (Conversions.ToString(e.KeyChar) != DelimiterChar)
                        {
                            // A leading part that already holds two digits gets a separator
                            // appended first, while fewer than two precede the caret.
                            if (PartPlace.Text == 3 & dlm.Text < 2)
                            {
                                if (Conversions.ToString(e.KeyChar) != DelimiterChar)
                                {
                                    dlm.Text = dlm.Text + 1;
                                    AppendText(DelimiterChar);
                                }
                            }
                            toolTip1.SetToolTip(this, "");
                            // Second digit of any part, or a first month digit above 1 in
                            // month-first layouts. Because & binds tighter than |, PartPlace 2
                            // alone picks this branch in every layout, a year part included.
                            if (PartPlace.Text == 2 | Conversions.ToInteger(e.KeyChar.ToString()) > 1 & dlm.Text == 0 & (Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY))
                            {
                                // nbr is the key alone when no separator exists, otherwise the
                                // text after the last one plus the key.
                                var nbr = Conversions.ToString(Interaction.IIf(lpo == -1, e.KeyChar.ToString(), Text.Substring(lpo + 1) + e.KeyChar.ToString()));
                                // Only the first two parts are formatted here; a year digit at
                                // PartPlace 2 falls through and is inserted as typed.
                                if (dlm.Text < 2)
                                {
                                    // A first digit in an empty box arrives with PartPlace 0, so
                                    // no zero is added here; the split below pads it instead.
                                    if (PartPlace.Text == 1)
                                        AppendText("0");
                                    AppendText(e.KeyChar.ToString());
                                    if (lpo < 0 & Text.Length < 3)
                                    {
                                        if (Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY)
                                        {
                                            // Month-first: a first part over 12, or starting above
                                            // 1, is padded and split. Traces: "5" gives "05/"; "1"
                                            // then "3" gives "13" and then "01/3"; "1" then "5"
                                            // gives "01/05/" because 15 is above 13 and 5 is above
                                            // 3. "1" then "2" fits and becomes "12/".
                                            if (Conversions.ToInteger(Text) > 12 | Conversions.ToInteger(Text.Substring(0, 1)) > 1)
                                            {
                                                var thd = tmp(Text.Insert(0, "0"));
                                                bool isr;
                                                try
                                                {
                                                    isr = Conversions.ToInteger(Text.Substring(1, 1)) > 3;
                                                }
                                                catch (Exception ex)
                                                {
                                                    ProjectData.SetProjectError(ex);
                                                    Exception exception = ex;
                                                    isr = false;
                                                    ProjectData.ClearProjectError();
                                                }

                                                if (Conversions.ToInteger(Text) > 13 & isr)
                                                {
                                                    Text = thd.Text.Insert(2, DelimiterChar + "0");
                                                    dlm.Text = dlm.Text + 1;
                                                    AppendText(DelimiterChar);
                                                }
                                                else
                                                {
                                                    Text = thd.Text.Insert(2, DelimiterChar);
                                                    AppendText("");
                                                }

                                                dlm.Text = dlm.Text + 1;
                                            }
                                            else
                                            {
                                                AppendText(DelimiterChar);
                                                dlm.Text = dlm.Text + 1;
                                            }
                                        }
                                        else if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY)
                                        {
                                            // Day-first: a first part over 31, or starting above
                                            // 3, is padded and split the same way: "4" then "5"
                                            // gives "45", then "04/5".
                                            if (Conversions.ToInteger(Text) > 31 | Conversions.ToInteger(Text.Substring(0, 1)) > 3)
                                            {
                                                var padded = tmp(Text.Insert(0, "0"));
                                                Text = padded.Text.Insert(2, DelimiterChar);
                                                AppendText("");
                                                dlm.Text = dlm.Text + 1;
                                            }
                                            else
                                            {
                                                AppendText(DelimiterChar);
                                                dlm.Text = dlm.Text + 1;
                                            }
                                        }
                                        e.Handled = true;
                                    }
                                    else if (dlm.Text == 1)
                                    {
                                        // Second part. Month-first layouts check the day against
                                        // the month in the first part using the current year (-1);
                                        // on failure the message shows and no separator is added,
                                        // so "02/3" then "1" stays "02/31".
                                        if (Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY)
                                        {
                                            if (!ValidMonthDay(Conversions.ToInteger(Text.Substring(0, lpo)), Conversions.ToInteger(nbr), -1))
                                            {
                                                showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageRightDay == "", "Make sure this month has that day", ErrMessageRightDay)));
                                            }
                                            else
                                            {
                                                AppendText(DelimiterChar);
                                                dlm.Text = dlm.Text + 1;
                                            }
                                        }
                                        else if (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY)
                                        {
                                            // Day-first layouts: a month over 12 is split so its
                                            // second digit starts the year: "04/1" then "5" gives
                                            // "04/15", then "04/015", then "04/01/5". Otherwise
                                            // the day in the first part is checked against this
                                            // month.
                                            if (Conversions.ToInteger(nbr) > 12)
                                            {
                                                var mtx = tmp(Text.Insert(3, "0"));
                                                Text = mtx.Text.Insert(5, DelimiterChar);
                                                AppendText("");
                                                dlm.Text = dlm.Text + 1;
                                            }
                                            else if (!ValidMonthDay(Conversions.ToInteger(nbr), Conversions.ToInteger(Text.Substring(0, lpo)), -1))
                                            {
                                                showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageRightDay == "", "Make sure this month has that day", ErrMessageRightDay)));
                                            }
                                            else
                                            {
                                                AppendText(DelimiterChar);
                                                dlm.Text = dlm.Text + 1;
                                            }
                                        }
                                        e.Handled = true;
                                    }
                                }
                            }
                            else if (PartPlace.Text == 1 & Conversions.ToInteger(e.KeyChar.ToString()) > 3 & dlm.Text < 2 & (Stencil == Stencils.MMDDYY | Stencil == Stencils.MMDDYYYY))
                            {
                                // Month-first layouts: a first day digit above 3 becomes a padded
                                // day plus separator, so "02/" then "5" gives "02/05/".
                                if (PartPlace.Text == 1)
                                    AppendText("0");
                                AppendText(e.KeyChar.ToString());
                                AppendText(DelimiterChar);
                                dlm.Text = dlm.Text + 1;
                                e.Handled = true;
                            }
                            else if (PartPlace.Text == 1 & Conversions.ToInteger(e.KeyChar.ToString()) > 3 & dlm.Text < 1 & (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY))
                            {
                                if (PartPlace.Text == 1)
                                    AppendText("0");
                                AppendText(e.KeyChar.ToString());
                                AppendText(DelimiterChar);
                                dlm.Text = dlm.Text + 1;
                                e.Handled = true;
                            }
                            else if (PartPlace.Text == 1 & Conversions.ToInteger(e.KeyChar.ToString()) > 1 & dlm.Text == 1 & (Stencil == Stencils.DDMMYY | Stencil == Stencils.DDMMYYYY))
                            {
                                // Day-first layouts: a first month digit above 1 after the day is
                                // padded and closed, so "04/" then "5" gives "04/05/".
                                if (PartPlace.Text == 1)
                                    AppendText("0");
                                AppendText(e.KeyChar.ToString());
                                AppendText(DelimiterChar);
                                dlm.Text = dlm.Text + 1;
                                e.Handled = true;
                            }
                            else if (Stencil == Stencils.DDMMYYYY | Stencil == Stencils.MMDDYYYY)
                            {
                                // Four-digit years: a first year digit above 2 shows the years
                                // message but the key is not refused; a fifth year digit is
                                // refused.
                                if (PartPlace.Text == 1 & dlm.Text == 2 & Conversions.ToInteger(e.KeyChar.ToString()) > 2)
                                {
                                    showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageYearsStart == "", "Years start with 1 or 2", ErrMessageYearsStart)));
                                }
                                if (PartPlace.Text > 4)
                                    e.Handled = true;
                            }
                            else if (Stencil == Stencils.DDMMYY | Stencil == Stencils.MMDDYY)
                            {
                                // Two-digit years: a third year digit is refused.
                                if (PartPlace.Text > 2)
                                    e.Handled = true;
                            }
                        }
                        else
                        {
                            // Separator key: with PartPlace 1 a zero is inserted where the current
                            // part starts and the separator appended; otherwise the TextBox
                            // inserts the separator as typed.
                            var thd = tmp(Conversions.ToString(Interaction.IIf(lpo == -1, Text.Substring(lpo + 1), Text)));
                            if (PartPlace.Text == 1)
                            {
                                Text = thd.Text.Insert(lpo + 1, "0");
                                AppendText(DelimiterChar);
                                dlm.Text = dlm.Text + 1;
                                e.Handled = true;
                            }
                        }
                    }
                    // Applies after every branch: any key other than backspace is refused once the
                    // caret reaches DatePartsCount.
                    if (SelectionStart >= DatePartsCount)
                        e.Handled = true;
                }
                else
                {
                    e.Handled = false;
                    // Backspace passes through; these counter changes are rebuilt from the text at
                    // the next key.
                    if (txl - lpo == 1)
                    {
                        dlm.Text = dlm.Text - 1;
                        if (lpo > -1)
                        {
                            PartPlace.Text = 2;
                        }
                        else
                        {
                            PartPlace.Text = PartPlace.Text - 1;
                        }
                    }
                    else if (lpo > -1)
                    {
                        PartPlace.Text = txl - lpo - 1;
                    }
                    else
                    {
                        PartPlace.Text = txl - 1;
                    }
                }
            }
            else
            {
                e.Handled = true;
                showSystemErr(Conversions.ToString(Interaction.IIf(ErrMessageNumericOnly == "", "Please enter numbers and '" + DelimiterChar + "' only", ErrMessageNumericOnly)));
            }
        }
        /// <summary>
        /// This function is checking day in month - matches each date one by one with max day in this month
        /// if false gets returned - invalid message gets called
        /// </summary>
        public bool ValidMonthDay(int mon, int day, int yr = -1)
        {
            // Day 0 and any month outside 1 to 12 give false; otherwise the day is compared with
            // the month's length. An exception during the checks makes the result true.
            bool ValidMonthDayRet = default;
            int lastday;
            try
            {
                if (day == 0)
                {
                    ValidMonthDayRet = false;
                    return ValidMonthDayRet;
                }
                switch (mon)
                {
                    // Months with 31 days.
                    case 1:
                    case 3:
                    case 5:
                    case 7:
                    case 8:
                    case 10:
                    case 12:
                        {
                            if (day > 31)
                            {
                                ValidMonthDayRet = false;
                                return ValidMonthDayRet;
                            }

                            break;
                        }

                    // February's length depends on the year.
                    case 2:
                        {
                            // Years below 100 are two-digit: above 29 they fall in the 1900s,
                            // otherwise in the 2000s. The prefix is joined to the two digits, so 95
                            // gives "1995", 24 gives "2024" and 0 gives "2000".
                            if (yr < 100)
                            {
                                // -1 is tested inside the two-digit branch because it is also
                                // below 100; it selects the current year.
                                if (yr == -1)
                                    yr = DateTime.Now.Year;
                                else
                                    yr = Conversions.ToInteger(Operators.AddObject(Interaction.IIf(yr > 29, "19", "20"), yr.ToString("00")));
                            }

                            // A quotient equals its rounded value only when the division is exact,
                            // so the test reads divisible by 4 and (not by 100 or by 400): 2024
                            // and 2000 give 29 days, 1900 and 2023 give 28.
                            lastday = Conversions.ToInteger(Interaction.IIf((Math.Round(yr / 4d) - yr / 4d == 0d & (Math.Round(yr / 100d) - yr / 100d != 0d | Math.Round(yr / 400d) - yr / 400d == 0d)), 29, 28));
                            if (day > lastday)
                            {
                                ValidMonthDayRet = false;
                                return ValidMonthDayRet;
                            }

                            break;
                        }

                    // Months with 30 days.
                    case 4:
                    case 6:
                    case 9:
                    case 11:
                        {
                            if (day > 30)
                            {
                                ValidMonthDayRet = false;
                                return ValidMonthDayRet;
                            }

                            break;
                        }

                    // Month 0 or any value above 12.
                    default:
                        {
                            ValidMonthDayRet = false;
                            return ValidMonthDayRet;
                        }
                }
                ValidMonthDayRet = true;
            }
            catch (Exception ex)
            {
                // Any exception inside the checks sets the result to true.
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                ValidMonthDayRet = true;
                ProjectData.ClearProjectError();
            }

            return ValidMonthDayRet;
        }
        /// <summary>
        /// Custom method for showing the errors to the user
        /// </summary>
        private void showSystemErr(string errmsg)
        {
            // With ErrMessageVisible set, the tooltip gets the message and the mouse pointer is
            // moved onto the box; otherwise the tooltip is cleared.
            if (ErrMessageVisible == true)
            {
                toolTip1.SetToolTip(this, errmsg);
                // The point is one pixel in from the left edge at half the height, in client
                // coordinates, then converted to screen; Height 20 gives (1, 10), and Height 21
                // gives 10.5, which Math.Round's default banker's rounding turns into 10.
                var tmppps = new System.Drawing.Point(1, (int)Math.Round(Height / 2d));
                Cursor.Position = PointToScreen(tmppps);
            }
            else
                toolTip1.SetToolTip(this, "");
        }

        /// <summary>
        /// PartPlace and dlm are struct fields, so they are changed in place. Copying either into a
        /// local and updating the copy would not reach the field.
        /// </summary>
        private struct CountLabel
        {
            /// <summary>
            /// Text carries the number the class works with: a caret place for PartPlace and a
            /// separator count for dlm.
            /// </summary>
            public int Text;
            public Color BackColor;
            public Color ForeColor;
            public bool Enabled;
            public int Width;
            public int Height;
            public bool Visible;

            public CountLabel(int text) : this()
            {
                Text = text;
            }
        }

        /// <summary>
        /// Holder for a string plus display values; tmp fills it and callers read only its Text.
        /// </summary>
        private struct LabelEx
        {
            public string Text;
            public Color BackColor;
            public Color ForeColor;
            public bool Enabled;
            public int Width;
            public int Height;
            public bool Visible;

            public LabelEx(string text) : this()
            {
                Text = text;
            }
        }
    }
}

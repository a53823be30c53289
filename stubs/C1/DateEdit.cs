// Stand-in for the ComponentOne input controls C1TextBox and C1DateEdit (C1.Win.C1Input), which are
// not served here. A WinForms TextBox that shows its Value through CustomFormat (e.g. "HH':'mm"),
// parses what is typed back into a Date, and steps the part under the caret with up/down buttons,
// the arrow keys or the mouse wheel. Only the members that 004's forms and designers set are here.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1Input
{
    public enum FormatTypeEnum { DefaultFormat = 0, CustomFormat = 21 }
    [Flags] public enum DropDownControlButtonFlags { None = 0, UpDown = 1, DropDown = 2 }
    [Flags] public enum FormatInfoInheritFlags { None = 0 }
    [Flags] public enum MaskInfoInheritFlags { None = 0 }
    public enum ShowLiteralsEnum { FreeFormatEntry = 0 }
    [Flags] public enum ParseInfoInheritFlags { None = 0 }
    [Flags] public enum DateTimeStyleFlags { None = 0 }
    [Flags] public enum PostValidationInheritFlags { None = 0 }
    public enum PostValidationTypeEnum { ValuesAndIntervals = 0 }
    [Flags] public enum PreValidationInheritFlags { None = 0 }
    public enum PreValidationTypeEnum { ExactList = 0 }
    [Flags] public enum RegexOptionFlags { None = 0 }

    // Settings the designers carry over from the vendor; they are kept as given.
    public class FormatInfo { public FormatInfoInheritFlags Inherit { get; set; } }
    public class MaskInfo
    {
        public bool AutoTabWhenFilled { get; set; }
        public bool CopyWithLiterals { get; set; }
        public MaskInfoInheritFlags Inherit { get; set; }
        public char PromptChar { get; set; } = '_';
        public ShowLiteralsEnum ShowLiterals { get; set; }
        public char StoredEmptyChar { get; set; } = '_';
    }
    public class ParseInfo
    {
        public DateTimeStyleFlags DateTimeStyle { get; set; }
        public ParseInfoInheritFlags Inherit { get; set; }
    }
    public class PostValidation
    {
        public PostValidationInheritFlags Inherit { get; set; }
        public PostValidationTypeEnum Validation { get; set; }
    }
    public class PreValidation
    {
        public PreValidationInheritFlags Inherit { get; set; }
        public string ItemSeparator { get; set; } = "|";
        public string PatternString { get; set; } = "";
        public RegexOptionFlags RegexOptions { get; set; }
        public PreValidationTypeEnum Validation { get; set; }
    }

    /// <summary>What happens when typed text can't be read as a value.</summary>
    public class ErrorInfo
    {
        public bool BeepOnError { get; set; }
        public string ErrorMessage { get; set; } = "";
        public string ErrorMessageCaption { get; set; } = "";
        public bool ShowErrorMessage { get; set; } = true;
    }

    /// <summary>Look of the drop-down calendar (this stand-in offers the up/down buttons only); kept as given.</summary>
    public class DropDownCalendar
    {
        public string AccessibleDescription { get; set; }
        public string AccessibleName { get; set; }
        public bool AutoScroll { get; set; }
        public Image BackgroundImage { get; set; }
        public ImageLayout BackgroundImageLayout { get; set; }
        public int DayNameLength { get; set; }
        public Day FirstDayOfWeek { get; set; } = Day.Default;
        public Font Font { get; set; }
        public ImeMode ImeMode { get; set; }
        public RightToLeft RightToLeft { get; set; }
        public bool RightToLeftLayout { get; set; }
        public bool ShowWeekNumbers { get; set; }
    }

    /// <summary>A text box bound to a Value, shown through CustomFormat when FormatType is CustomFormat.</summary>
    public class C1TextBox : TextBox, ISupportInitialize
    {
        private object value = DBNull.Value;
        private string customFormat = "";
        private FormatTypeEnum formatType;

        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public FormatInfo EditFormat { get; } = new FormatInfo();
        public ErrorInfo ErrorInfo { get; } = new ErrorInfo();
        public MaskInfo MaskInfo { get; } = new MaskInfo();
        public ParseInfo ParseInfo { get; } = new ParseInfo();
        public PostValidation PostValidation { get; } = new PostValidation();
        public PreValidation PreValidation { get; } = new PreValidation();

        public string CustomFormat { get { return customFormat; } set { customFormat = value ?? ""; ShowValue(); } }
        public FormatTypeEnum FormatType { get { return formatType; } set { formatType = value; ShowValue(); } }

        /// <summary>The value; while text is being typed, the typed text read as a value where it can be.</summary>
        public object Value
        {
            get
            {
                object typed;
                return Focused && TryParse(Text, out typed) ? typed : value;
            }
            set
            {
                object v;
                var s = value as string;
                if (value == null || value is DBNull || (s != null && s.Trim().Length == 0)) v = DBNull.Value;
                else if (s == null) v = Coerce(value);
                else if (!TryParse(s, out v)) throw new FormatException("'" + s + "' is not a valid value.");
                this.value = v;
                ShowValue();
            }
        }

        /// <summary>The value last set or accepted, without regard to text being typed.</summary>
        protected object StoredValue { get { return value; } }

        protected string ActiveFormat { get { return formatType == FormatTypeEnum.CustomFormat && customFormat.Length > 0 ? customFormat : DefaultFormat; } }
        protected virtual string DefaultFormat { get { return ""; } }
        protected virtual object Coerce(object v) { return v; }

        /// <summary>Reads typed text as a value; null text reads as nothing.</summary>
        protected virtual bool TryParse(string text, out object result)
        {
            result = text;
            return text != null;
        }

        protected string FormatValue(object v)
        {
            if (v == null || v is DBNull) return "";
            var f = v as IFormattable;
            return f != null && ActiveFormat.Length > 0 ? f.ToString(ActiveFormat, CultureInfo.CurrentCulture) : Convert.ToString(v);
        }

        protected void ShowValue()
        {
            string text = FormatValue(value);
            if (Text != text) Text = text;
        }

        /// <summary>On leaving, typed text becomes the value; text that can't be read is reported and the last value shown again.</summary>
        protected override void OnValidating(CancelEventArgs e)
        {
            object typed;
            if (Text.Trim().Length == 0) value = DBNull.Value;
            else if (TryParse(Text, out typed)) value = typed;
            else
            {
                if (ErrorInfo.BeepOnError) System.Media.SystemSounds.Beep.Play();
                if (ErrorInfo.ShowErrorMessage && ErrorInfo.ErrorMessage.Length > 0)
                    MessageBox.Show(this, ErrorInfo.ErrorMessage, ErrorInfo.ErrorMessageCaption);
            }
            ShowValue();
            base.OnValidating(e);
        }

        public void BeginInit() { }
        public void EndInit() { ShowValue(); }
    }

    /// <summary>A date/time editor: Value is a Date; with VisibleButtons UpDown it steps the part of the text under the caret.</summary>
    public class C1DateEdit : C1TextBox
    {
        private readonly UpDownButtons buttons;
        private DropDownControlButtonFlags visibleButtons = DropDownControlButtonFlags.UpDown;

        public C1DateEdit()
        {
            buttons = new UpDownButtons(this) { Dock = DockStyle.Right, Width = 16, Cursor = Cursors.Default };
            Controls.Add(buttons);
        }

        public DropDownCalendar Calendar { get; } = new DropDownCalendar();
        public DropDownControlButtonFlags VisibleButtons
        {
            get { return visibleButtons; }
            set { visibleButtons = value; buttons.Visible = (value & DropDownControlButtonFlags.UpDown) != 0; }
        }

        protected override string DefaultFormat { get { return "g"; } }

        protected override object Coerce(object v) { return Convert.ToDateTime(v, CultureInfo.CurrentCulture); }

        /// <summary>Reads the text in the shown format first, then as any date or time; a time alone keeps the current day.</summary>
        protected override bool TryParse(string text, out object result)
        {
            result = null;
            if (text == null) return false;
            DateTime d;
            var culture = CultureInfo.CurrentCulture;
            if (!DateTime.TryParseExact(text.Trim(), ActiveFormat, culture, DateTimeStyles.AllowWhiteSpaces, out d)
                && !DateTime.TryParse(text, culture, DateTimeStyles.NoCurrentDateDefault, out d)
                && !DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.NoCurrentDateDefault, out d)) return false;
            if (!ShowsDate() && CurrentDate() != DateTime.MinValue) d = CurrentDate().Date + d.TimeOfDay;
            result = d;
            return true;
        }

        private bool ShowsDate()
        {
            string f = ActiveFormat;
            return f.Length == 1 || f.IndexOfAny(new[] { 'd', 'M', 'y' }) >= 0;
        }

        private DateTime CurrentDate()
        {
            var v = StoredValue;
            return v is DateTime ? (DateTime)v : DateTime.MinValue;
        }

        /// <summary>Adds one unit of the format part the caret stands in (e.g. hours before the ':' of "HH':'mm").</summary>
        internal void Step(int delta)
        {
            if (!Enabled || ReadOnly) return;
            object cur = Value;
            DateTime d = cur is DateTime ? (DateTime)cur : DateTime.Today;
            char unit = UnitAtCaret();
            switch (unit)
            {
                case 'y': d = d.AddYears(delta); break;
                case 'M': d = d.AddMonths(delta); break;
                case 'd': d = d.AddDays(delta); break;
                case 'H': case 'h': d = d.AddHours(delta); break;
                case 's': d = d.AddSeconds(delta); break;
                default: d = d.AddMinutes(delta); break;
            }
            if (!ShowsDate() && cur is DateTime) d = ((DateTime)cur).Date + d.TimeOfDay;
            int caret = SelectionStart;
            Value = d;
            SelectionStart = Math.Min(caret, Text.Length);
        }

        private char UnitAtCaret()
        {
            // the n-th run of digits in the text stands for the n-th field letter in the format
            string f = ActiveFormat, units = "";
            bool quoted = false;
            for (int i = 0; i < f.Length; i++)
            {
                if (f[i] == '\'') quoted = !quoted;
                else if (!quoted && "yMdHhms".IndexOf(f[i]) >= 0 && (i == 0 || f[i - 1] != f[i])) units += f[i];
            }
            int run = -1;
            bool inDigits = false;
            for (int i = 0; i < Math.Min(SelectionStart, Text.Length); i++)
            {
                bool digit = char.IsDigit(Text[i]);
                if (digit && !inDigits) run++;
                inDigits = digit;
            }
            run = Math.Max(0, run);
            return units.Length == 0 ? 'm' : units[Math.Min(run, units.Length - 1)];
        }

        protected override bool IsInputKey(Keys keyData)
        {
            return (keyData & Keys.KeyCode) == Keys.Up || (keyData & Keys.KeyCode) == Keys.Down || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Up || e.KeyCode == Keys.Down) { Step(e.KeyCode == Keys.Up ? 1 : -1); e.Handled = true; }
            base.OnKeyDown(e);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            if (Focused && e.Delta != 0) Step(e.Delta > 0 ? 1 : -1);
            base.OnMouseWheel(e);
        }

        private class UpDownButtons : Control
        {
            private readonly C1DateEdit owner;
            public UpDownButtons(C1DateEdit owner)
            {
                this.owner = owner;
                SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint, true);
                SetStyle(ControlStyles.Selectable, false);
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                int h = ClientSize.Height / 2;
                var state = owner.Enabled ? ButtonState.Normal : ButtonState.Inactive;
                ControlPaint.DrawScrollButton(e.Graphics, 0, 0, ClientSize.Width, h, ScrollButton.Up, state);
                ControlPaint.DrawScrollButton(e.Graphics, 0, h, ClientSize.Width, ClientSize.Height - h, ScrollButton.Down, state);
            }

            protected override void OnMouseDown(MouseEventArgs e)
            {
                base.OnMouseDown(e);
                if (!owner.Focused) owner.Focus();
                owner.Step(e.Y < ClientSize.Height / 2 ? 1 : -1);
            }
        }
    }
}

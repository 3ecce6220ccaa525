// Stand-in for the AMS.TextBox library's masked text boxes: AlphanumericTextBox refuses its
// InvalidChars, NumericTextBox accepts only numbers within its digit, sign and range limits.
using System;
using System.Globalization;
using System.Windows.Forms;

namespace AMS.TextBox
{
    public class TextBox : System.Windows.Forms.TextBox
    {
        /// <summary>Behaviour flags of the box; 0 is the default behaviour.</summary>
        public int Flags { get; set; }

        /// <summary>Whether the text would be accepted; the base accepts all.</summary>
        protected virtual bool IsValid(string text) { return true; }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (!char.IsControl(e.KeyChar) && !ReadOnly)
            {
                string text = Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, e.KeyChar.ToString());
                if (!IsValid(CharacterCasing == CharacterCasing.Upper ? text.ToUpperInvariant() : text)) e.Handled = true;
            }
            base.OnKeyPress(e);
        }
    }

    public class AlphanumericTextBox : TextBox
    {
        public char[] InvalidChars { get; set; }

        protected override bool IsValid(string text)
        {
            return InvalidChars == null || text.IndexOfAny(InvalidChars) < 0;
        }
    }

    public class NumericTextBox : TextBox
    {
        public NumericTextBox()
        {
            AllowNegative = true;
            MaxWholeDigits = 9;
            MaxDecimalPlaces = 4;
            RangeMin = double.MinValue;
            RangeMax = double.MaxValue;
        }

        public bool AllowNegative { get; set; }
        /// <summary>
        /// Stored only: this stub never groups digits, while the library's box inserts a group
        /// separator every DigitsInGroup whole digits.
        /// </summary>
        public int DigitsInGroup { get; set; }
        public int MaxDecimalPlaces { get; set; }
        public int MaxWholeDigits { get; set; }
        /// <summary>
        /// This stub only skips a prefix the user has typed and never adds it to the text, while
        /// the library's box shows the prefix in front of the value itself.
        /// </summary>
        public string Prefix { get; set; }
        public double RangeMin { get; set; }
        public double RangeMax { get; set; }

        protected override bool IsValid(string text)
        {
            string sep = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
            if (!string.IsNullOrEmpty(Prefix) && text.StartsWith(Prefix)) text = text.Substring(Prefix.Length);
            bool negative = text.StartsWith("-");
            if (negative)
            {
                if (!AllowNegative || RangeMin >= 0) return false;
                text = text.Substring(1);
            }
            string[] parts = text.Split(new[] { sep }, StringSplitOptions.None);
            if (parts.Length > 2 || (parts.Length == 2 && MaxDecimalPlaces <= 0)) return false;
            foreach (string p in parts) foreach (char c in p) if (!char.IsDigit(c)) return false;
            if (parts[0].Length > MaxWholeDigits || (parts.Length == 2 && parts[1].Length > MaxDecimalPlaces)) return false;
            double v;
            if (!double.TryParse("0" + text + (text.EndsWith(sep) ? "0" : ""), NumberStyles.Float, CultureInfo.CurrentCulture, out v)) return true;
            return negative ? -v >= RangeMin : v <= RangeMax;
        }
    }
}

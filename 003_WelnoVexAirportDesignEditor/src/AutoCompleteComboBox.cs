using System.ComponentModel;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor {
    /// <summary>A combo box that completes typed text from its items; with LimitToList only one of its items can be left in it.</summary>
    public class AutoCompleteComboBox : ComboBox {
        public bool LimitToList { get; set; }

        public AutoCompleteComboBox() {
            AutoCompleteMode = AutoCompleteMode.SuggestAppend;
            AutoCompleteSource = AutoCompleteSource.ListItems;
        }

        protected override void OnValidating(CancelEventArgs e) {
            if (LimitToList && Text.Length > 0 && FindStringExact(Text) < 0) e.Cancel = true;
            base.OnValidating(e);
        }
    }
}

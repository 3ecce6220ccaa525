/*
 * Edits a Com's type, name and frequency in a property grid. The outcome is reported through the
 * ComPropertiesChanged event. Save decides whether the entry may be kept, by checking the
 * frequency against the channel list the caller passes. Finish picks the Com to report, copies the
 * edited values onto it only when saved, and raises the event. The event carries that Com, whether
 * it was an add or an edit, and whether it was saved or cancelled.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Forms;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.ObjectProperties {
    public enum ComChangeType { Add, Edit }

    public enum ComChangeStatus { Save, Cancel }

    public class ComChangedEventArgs : EventArgs {
        public ComChangedEventArgs(Com com, ComChangeType addOrEdit, ComChangeStatus saveOrCancel) {
            Com = com;
            AddOrEdit = addOrEdit;
            SaveOrCancel = saveOrCancel;
        }

        public Com Com { get; }
        public ComChangeType AddOrEdit { get; }
        public ComChangeStatus SaveOrCancel { get; }
    }

    public delegate void ComChangedDelegate(ComChangedEventArgs e);

    /// <summary>
    /// Edits a Com's type, name and frequency. Add fills the Com given; Edit hands a new Com with
    /// the edited values, which the caller copies. The frequency must be a channel of the list given.
    /// </summary>
    public class ComProperties : GridDialog {
        private readonly Com com;
        private readonly ComChangeType changeType;
        private readonly List<string> validFrequencies;
        private readonly PropertySubset data;
        public event ComChangedDelegate ComPropertiesChanged;

        /// <summary>
        /// The title is the change type's name plus " Com", for example "Add Com".
        /// </summary>
        public ComProperties(Com com, ComChangeType changeType, List<string> validFrequencies) : base(changeType + " Com") {
            this.com = com;
            this.changeType = changeType;
            this.validFrequencies = validFrequencies;
            // The grid edits this subset of three Com properties. Finish copies them onto the
            // reported Com with ApplyTo.
            data = new PropertySubset(com, "ComType", "ComName", "Frequency");
            Grid.SelectedObject = data;
        }

        protected override bool Save() {
            // The frequency is formatted to three decimals before the lookup, so 122.8 becomes
            // "122.800" and must match a list entry's text exactly. A frequency not in the list
            // shows a warning, and Save returns false.
            var frequency = Convert.ToDouble(data.Values["Frequency"]).ToString("###.000");
            if (validFrequencies.Contains(frequency)) return true;
            MessageBox.Show(frequency + " is not a valid com channel for this simulator.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return false;
        }

        protected override void Finish(bool saved) {
            // Add reports the Com passed in. Edit reports a fresh Com, so the caller's original is
            // not changed. On cancel nothing is applied, and an Edit reports a default Com.
            var result = changeType == ComChangeType.Add ? com : new Com();
            if (saved) data.ApplyTo(result);
            ComPropertiesChanged?.Invoke(new ComChangedEventArgs(result, changeType, saved ? ComChangeStatus.Save : ComChangeStatus.Cancel));
        }
    }
}

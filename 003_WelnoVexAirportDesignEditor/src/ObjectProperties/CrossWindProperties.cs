/*
 * Edits a runway's heading, numbers and designators in a property grid, then reports it through
 * RunwayUpdated with its add-or-edit and save-or-cancel status. The parameterless constructor
 * leaves runway, change type and grid data unset, so LoadData must run before the dialog is used.
 * Otherwise a saved Finish has no data to apply. Only on save does Finish mark the runway
 * crosswind and regenerate its ID.
 */
using System;
using WelnoVex.AirportDesignEditor.Forms;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.ObjectProperties {
    public enum CrossWindRunwayChangeType { Add, Edit }

    public enum CrossWindRunwayChangeStatus { Save, Cancel }

    public class CrossWindRunwayChangedEventArgs : EventArgs {
        public CrossWindRunwayChangedEventArgs(Runway runway, CrossWindRunwayChangeType addOrEdit, CrossWindRunwayChangeStatus saveOrCancel) {
            Runway = runway;
            AddOrEdit = addOrEdit;
            SaveOrCancel = saveOrCancel;
        }

        public Runway Runway { get; }
        public CrossWindRunwayChangeType AddOrEdit { get; }
        public CrossWindRunwayChangeStatus SaveOrCancel { get; }
    }

    public delegate void RunwayUpdatedHandler(CrossWindRunwayChangedEventArgs e);

    /// <summary>
    /// Edits a crosswind runway's heading, numbers and designators. Add fills the runway given and
    /// marks it crosswind; Edit hands a new runway with the edited values, which the caller copies.
    /// </summary>
    public class CrossWindProperties : GridDialog {
        private Runway runway;
        private CrossWindRunwayChangeType changeType;
        private PropertySubset data;
        public event RunwayUpdatedHandler RunwayUpdated;

        public CrossWindProperties() : base("Crosswind Runway") { }

        public void LoadData(Runway runway, double arpLongitude, CrossWindRunwayChangeType changeType) {
            this.runway = runway;
            this.changeType = changeType;
            data = new PropertySubset(runway, "Heading", "PrimaryRunwayNumber", "PrimaryRunwayDesignator", "SecondaryRunwayNumber", "SecondaryRunwayDesignator");
            Grid.SelectedObject = data;
        }

        protected override void Finish(bool saved) {
            // Add reports the runway given to LoadData. Edit reports a new Runway that carries
            // only the edited values, which the caller must copy onto its own runway.
            var result = changeType == CrossWindRunwayChangeType.Add ? runway : new Runway();
            if (saved) {
                data.ApplyTo(result);
                // CrossWind is set and GenerateRunwayID runs after ApplyTo. The ID is therefore
                // built once the edited numbers and designators are in place.
                result.CrossWind = true;
                result.GenerateRunwayID();
            }
            RunwayUpdated?.Invoke(new CrossWindRunwayChangedEventArgs(result, changeType, saved ? CrossWindRunwayChangeStatus.Save : CrossWindRunwayChangeStatus.Cancel));
        }
    }
}

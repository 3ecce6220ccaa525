/*
 * Edits go to a PropertySubset, so Cancel leaves the model as it was. Only a saved close copies
 * both values back before the listeners are told.
 */
using WelnoVex.AirportDesignEditor.Forms;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor.Helpers {
    public delegate void ModelDataEditedHandler(Model model);

    /// <summary>Edits a model's name and comment; OK writes them to the model and raises ModelDataEdited.</summary>
    public class EditModelData : GridDialog {
        private readonly Model model;
        private readonly PropertySubset data;
        public event ModelDataEditedHandler ModelDataEdited;

        public EditModelData(Model model) : base("Model Data") {
            this.model = model;
            // A property the model lacks is simply left out of the grid.
            data = new PropertySubset(model, "Name", "Comment");
            Grid.SelectedObject = data;
        }

        protected override void Finish(bool saved) {
            // The model is updated before ModelDataEdited fires, so handlers see the new values.
            if (!saved) return;
            data.ApplyTo(model);
            ModelDataEdited?.Invoke(model);
        }
    }
}

/*
 * Small dialogs used by the Lister. One is a property grid over a single record. The other is an
 * InputDialog base with one input control, where Save decides whether OK may close the form. A GP
 * layer picker and a taxiway designator adder extend it. Each subclass creates its control in a
 * public constructor and passes it through a private one, so it can keep a reference to the
 * control.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Forms;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.Listers {
    /// <summary>All the data of one object, as the model holds it; read-only on request.</summary>
    public class RawDataView : GridDialog {
        public RawDataView(SceneryBase item, bool readOnly) : base("Raw Data: " + item.Type) {
            Grid.SelectedObject = item;
            // Read-only is done by disabling the whole grid.
            Grid.Enabled = !readOnly;
        }
    }

    /// <summary>A small dialog with one input control, OK and Cancel.</summary>
    public class InputDialog : Form {
        public InputDialog(string title, string prompt, Control input) {
            Text = title;
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(260, 90);
            Controls.Add(new Label { Text = prompt, Location = new Point(8, 10), AutoSize = true });
            input.SetBounds(8, 30, 244, 22);
            Controls.Add(input);
            var ok = new Button { Text = "OK", Location = new Point(96, 60) };
            var cancel = new Button { Text = "Cancel", Location = new Point(177, 60), DialogResult = DialogResult.Cancel };
            // OK has no DialogResult of its own; it closes the dialog only when Save returns true,
            // so a refused entry keeps the dialog open.
            ok.Click += (s, e) => { if (Save()) DialogResult = DialogResult.OK; };
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>
        /// The base accepts any input.
        /// </summary>
        protected virtual bool Save() { return true; }
    }

    /// <summary>Picks the GP layer for the selected ground polygons; LayerUpdated gives -1 when cancelled.</summary>
    public class EditGPLayers : InputDialog {
        public event Action<int> LayerUpdated;

        public EditGPLayers(int currentLayer) : this(new NumericUpDown { Minimum = 0, Maximum = 255 }, currentLayer) { }

        private EditGPLayers(NumericUpDown layer, int currentLayer) : base("GP Layer", "Layer of the selected objects", layer) {
            // Clamped into the control's range, so 300 becomes 255 and -4 becomes 0; NumericUpDown
            // throws for a value outside its range.
            layer.Value = Math.Max(0, Math.Min(255, currentLayer));
            // Fires on every close, including the window's close box, and sends -1 unless OK
            // closed the dialog.
            FormClosed += (s, e) => LayerUpdated?.Invoke(DialogResult == DialogResult.OK ? (int) layer.Value : -1);
        }
    }

    /// <summary>Adds a taxiway designator to the airport's name collection, at the next index.</summary>
    public class AddTaxiName : InputDialog {
        private readonly List<TaxiwayName> names;
        private readonly Airport airport;
        private readonly TextBox name;
        public event AddTaxinameDelegate TaxinameAdded;

        public AddTaxiName(List<TaxiwayName> names, Airport airport) : this(names, airport, new TextBox { MaxLength = 8, CharacterCasing = CharacterCasing.Upper }) { }

        private AddTaxiName(List<TaxiwayName> names, Airport airport, TextBox name) : base("Add Taxi Designator", "Designator", name) {
            this.names = names;
            this.airport = airport;
            this.name = name;
        }

        /// <summary>An empty or repeated designator is refused.</summary>
        protected override bool Save() {
            // Trimmed and upper-cased, so " a1 " is compared as "A1".
            var text = name.Text.Trim().ToUpperInvariant();
            // Duplicates are checked against the names list passed in, not against the airport's
            // collection.
            if (text.Length == 0 || names.Any(n => n.TaxiName == text)) {
                MessageBox.Show("Enter a designator that is not in the list yet.", Text);
                return false;
            }
            // If the airport has no TaxiNameCollection yet, one is created and attached.
            var collection = airport.Items.FirstOrDefault(i => i.Type == SceneryObjectType.TaxiNameCollection);
            if (collection == null) {
                collection = new TaxiNameCollection { Parent = airport };
                airport.Items.Add(collection);
            }
            // The index is the count before adding, so a collection with 3 names gives index 3.
            var taxiwayName = new TaxiwayName { TaxiName = text, Index = collection.Items.Count, Parent = collection };
            collection.Items.Add(taxiwayName);
            // The caller's list is updated too, so the next duplicate check sees the new name.
            names.Add(taxiwayName);
            TaxinameAdded?.Invoke(taxiwayName);
            return true;
        }
    }
}

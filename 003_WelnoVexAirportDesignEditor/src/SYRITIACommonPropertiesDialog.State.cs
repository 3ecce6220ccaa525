/*
 * Sets up the property dialog for scenery objects on the map. The constructor fills each
 * enum-backed combo box with its enum's names and sets how the dialog closes and shows. resetAll
 * returns the shared controls to a start state before a loader adds the tab for the kind of object
 * selected. V, Num and Check turn control values back into model values, and a blank or
 * indeterminate control keeps the old value; this is how a multiple selection saves only the
 * fields shown as shared. EntriesAreValid runs before a save, then ValidateChildren calls the
 * coordinate and waypoint Validating handlers.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using TracerX;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using ShapeType = WelnoVex.AirportDesignEditor.Enumerations.ShapeType;

namespace WelnoVex.AirportDesignEditor {
    /// <summary>Construction, the state the loaders share, the helpers they call and the dialog's own checks.</summary>
    public partial class SYRITIACommonPropertiesDialog {
        private System.ComponentModel.IContainer components;
        private readonly Logger logger = Logger.GetLogger("SYRITIACommonPropertiesDialog");
        private SYRITIAShapeBase currentObject;
        private SceneryBase sceneryObject;
        private ShapeType shapeType;
        private bool newObject, loading, hasGlideSlopeOnLoad, hasDmeOnLoad, taxilinkColorIsDefault;
        private bool sameParkingCodes, sameParkingHeading, sameParkingName, sameParkingRadius, sameParkingType, sameParkingPushbackDirection;
        private bool sameParkingT1, sameParkingT2, sameParkingT3, sameParkingT4;
        private Runway runway;
        private Start primaryRunwayStart, secondaryRunwayStart;
        private double imageAspectRatio;
        private TaxiPathType loadedPathType;
        private readonly List<string> mruList = new List<string>();
        private readonly List<TaxiwayName> taxiNameList = new List<TaxiwayName>();
        /// <summary>
        /// Replaced by resetAll with a new list copied from sceneryObject.Items, so later changes
        /// to the object's items do not alter this snapshot.
        /// </summary>
        private List<SceneryBase> itemsOnLoad = new List<SceneryBase>();
        private string lastFolder = string.Empty;

        /// <summary>Fixed shape poly types (TypeCodeName, tags) and shape vector types (tags).</summary>
        private static readonly Dictionary<string, string[]> polyTypes = new Dictionary<string, string[]> {
            { "Airport Background", new[] { "airportBounds", "Exclude AutoGen", "Flatten", "Flatten and Exclude AutoGen" } },
            { "Exclusion", new[] { "exclusion", "Exclude All", "Exclude AutoGen", "Exclude Roads" } },
            { "Landclass", new[] { "landclassPoly", "Urban", "Grass", "Forest" } },
            { "Water", new[] { "waterPoly", "Lake", "Sea" } } };
        /// <summary>
        /// Unlike polyTypes, every string here is a tag with no leading type code, so
        /// getValidShapeVectorTags adds the whole array while getValidShapePolyTags skips the first
        /// element.
        /// </summary>
        private static readonly Dictionary<string, string[]> vectorTypes = new Dictionary<string, string[]> {
            { "Road", new[] { "Street", "Highway", "Freeway" } }, { "Railway", new[] { "Single Track", "Double Track" } },
            { "PowerLine", new[] { "Power Line" } }, { "Stream", new[] { "Stream", "River" } }, { "FreewayTraffic", new[] { "Traffic" } } };

        public SYRITIACommonPropertiesDialog() {
            InitializeComponent();
            // Fill reads only the member's type: the lambda is never called and exists only so the
            // compiler can infer the enum whose names go into the list.
            Fill(runwayPrimaryNumber, (Runway r) => r.PrimaryRunwayNumber); Fill(runwaySecondaryNumber, (Runway r) => r.SecondaryRunwayNumber);
            Fill(runwayPrimaryDesignator, (Runway r) => r.PrimaryRunwayDesignator); Fill(runwaySecondaryDesignator, (Runway r) => r.SecondaryRunwayDesignator);
            Fill(runwaySurface, (Runway r) => r.RunwaySurface);
            // The four take-off and landing boxes hold the same enum, so one member expression
            // serves for all of them; the same holds for the VASI boxes, the fuel boxes and the
            // image complexity boxes below.
            foreach (var c in new[] { runwayPrimaryTakeoff, runwayPrimaryLanding, runwaySecondaryTakeoff, runwaySecondaryLanding }) Fill(c, (Runway r) => r.PrimaryTakeoff);
            Fill(runwayPrimaryPattern, (Runway r) => r.PrimaryPattern); Fill(runwaySecondaryPattern, (Runway r) => r.SecondaryPattern);
            foreach (var c in new[] { runwayPrimaryLeftVasiType, runwayPrimaryRightVasiType, runwaySecondaryLeftVasiType, runwaySecondaryRightVasiType }) Fill(c, (Runway r) => r.PrimaryLeftVasi.VasiType);
            Fill(runwayEdgeLights, (Runway r) => r.Lighting.EdgeLights); Fill(runwayCenterLights, (Runway r) => r.Lighting.CenterLights);
            Fill(runwayPrimaryApproachLightsType, (Runway r) => r.PrimaryApproachLights.LightType); Fill(runwaySecondaryApproachLightsType, (Runway r) => r.SecondaryApproachLights.LightType);
            Fill(startType, (Start s) => s.StartType); Fill(startRunwayNumber, (Start s) => s.RunwayNumber); Fill(startRunwayDesignator, (Start s) => s.RunwayDesignator);
            Fill(taxipointType, (TaxiwayPoint p) => p.PointType); Fill(taxipointOrientation, (TaxiwayPoint p) => p.Orientation);
            Fill(taxisignSize, (TaxiwaySign s) => s.Size); Fill(taxisignJustification, (TaxiwaySign s) => s.Justification);
            Fill(parkingName, (TaxiwayParking p) => p.ParkingName); Fill(parkingType, (TaxiwayParking p) => p.ParkingType); Fill(parkingPushbackDirection, (TaxiwayParking p) => p.Pushback);
            Fill(taxipathType, (TaxiwayPath p) => p.PathType); Fill(taxipathSurface, (TaxiwayPath p) => p.Surface);
            Fill(taxipathLeftEdgeLine, (TaxiwayPath p) => p.LeftEdge); Fill(taxipathRightEdgeLine, (TaxiwayPath p) => p.RightEdge);
            Fill(apronSurface, (Apron a) => a.Surface); Fill(helipadSurface, (Helipad h) => h.Surface); Fill(helipadType, (Helipad h) => h.HelipadType);
            foreach (var c in new[] { av073, av087, av100, av130, av145, mogas, jet, jeta, jeta1, jetap, jetb, jet4, jet5, fuelTriggerAv073, fuelTriggerAv087,
                fuelTriggerAv100, fuelTriggerAv130, fuelTriggerAv145, fuelTriggerMogas, fuelTriggerJet, fuelTriggerJetA, fuelTriggerJetA1, fuelTriggerJetAP,
                fuelTriggerJetB, fuelTriggerJet4, fuelTriggerJet5 }) Fill(c, (Services s) => s.AV073);
            foreach (var c in new[] { genericBuildingImageComplexity, libraryObjectImageComplexity, fuelTriggerImageComplexity, jetwayImageComplexity,
                effectImageComplexity, beaconImageComplexity, windsockImageComplexity }) Fill(c, (SceneryObject s) => s.ImageComplexity);
            Fill(markerType, (Marker m) => m.MarkerType); Fill(ndbType, (Ndb n) => n.NdbType); Fill(vorType, (Vor v) => v.VorType);
            Fill(waypointType, (Waypoint w) => w.WaypointType); Fill(beaconType, (Beacon b) => b.Beacon_Type); Fill(beaconBaseType, (Beacon b) => b.BeaconBase_Type);
            // The shape type lists show the dictionary keys; the matching tag lists are filled
            // later from the selected key.
            shapePolyType.Items.AddRange(polyTypes.Keys.ToArray());
            shapeVectorType.Items.AddRange(vectorTypes.Keys.ToArray());
            // When the dialog is shown modeless, a user close is cancelled and sent through
            // CloseDialog with Cancel, so it ends the same way as the Cancel path.
            FormClosing += (s, e) => { if (!Modal && e.CloseReason == CloseReason.UserClosing) { e.Cancel = true; CloseDialog(DialogResult.Cancel); } };
            // Mono's ShowDialog disables every open form, this one too once the map has shown it modeless,
            // and leaves it below the forms made since.
            VisibleChanged += (s, e) => { if (Visible && Modal) { Enabled = true; BeginInvoke(new Action(BringToFront)); } };
        }

        protected override void Dispose(bool disposing) {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>Lists the names of the enum that a model member holds, without needing an instance.</summary>
        private static void Fill<TO, T>(ComboBox combo, Func<TO, T> member) {
            // Nothing is added when T is not an enum or when the list already has items, so a
            // repeated call adds no duplicates and lists of strings or numbers are left for other
            // code to fill.
            if (typeof(T).IsEnum && combo.Items.Count == 0) combo.Items.AddRange(Enum.GetNames(typeof(T)));
        }

        /// <summary>Converts a control's value to the type of the member it goes back into; null or blank keeps the old value.</summary>
        private static T V<T>(object value, T old) {
            // A non-string value is turned into text only for the blank test and for the string,
            // enum and Guid cases; numeric targets get the original value, so a decimal from a
            // NumericUpDown goes to ChangeType without passing through text.
            string s = value as string ?? Convert.ToString(value, CultureInfo.CurrentCulture);
            // Convert.ToString gives an empty string for null, so null and whitespace both return
            // old unchanged.
            if (value == null || s.Trim().Length == 0) return old;
            Type t = typeof(T);
            if (t == typeof(string)) return (T)(object)s;
            // Enum names are matched without regard to case, so "runway" gives
            // TaxiPathType.Runway.
            if (t.IsEnum) return (T)Enum.Parse(t, s.Trim(), true);
            if (t == typeof(Guid)) return (T)(object)new Guid(s.Trim());
            // Example: a decimal 3.0 with T int converts to 3, and the string " 0.65 " with T
            // double is trimmed and parsed in the current culture.
            return (T)Convert.ChangeType(value is string ? s.Trim() : value, t, CultureInfo.CurrentCulture);
        }

        /// <summary>The value of a NumericUpDown, or null when it is left blank (a multiple selection that differs).</summary>
        private static object Num(NumericUpDown n) => n.Text.Trim().Length == 0 ? null : (object)n.Value;

        /// <summary>
        /// An indeterminate box, which a multiple selection shows when the objects differ, keeps
        /// the old value; otherwise the box's checked state is used.
        /// </summary>
        private static bool Check(CheckBox c, bool old) => c.CheckState == CheckState.Indeterminate ? old : c.Checked;

        private void CheckForCapsLock() {
            capsLockWarning.Visible = IsKeyLocked(Keys.CapsLock);
        }

        /// <summary>Removes every tab and returns the shared controls to their hidden, read-only start state.</summary>
        private void resetAll() {
            // Tabs are removed here, so each loader must add back the pages its object needs.
            tabControl.TabPages.Clear();
            errorProvider1.Clear();
            foreach (Control c in new Control[] { altitude, altitudeLabel, heading, headingLabel, editIndividualPoints, setParkingPropertiesToFirst,
                setPathPropertiesToFirst }) c.Visible = false;
            foreach (Control c in new Control[] { latitude, latitudeLabel, longitude, longitudeLabel, editPosition, locationGroup, comment, commentsLabel }) c.Visible = true;
            locationGroup.Enabled = altitude.Enabled = heading.Enabled = true;
            altitude.ReadOnly = true;
            editPosition.Checked = excludeAll.Checked = false;
            latitude.ReadOnly = longitude.ReadOnly = true;
            foreach (var c in new[] { runwayPrimaryLandingClosed, runwayPrimaryTakeoffClosed, runwaySecondaryLandingClosed, runwaySecondaryTakeOffClosed }) c.Checked = false;
            foreach (var c in new[] { runwayPrimaryBlastpadSelected, runwayPrimaryOverrunSelected, runwaySecondaryBlastpadSelected, runwaySecondaryOverrunSelected }) c.Checked = false;
            codes.BackColor = Color.White;
            airlines.Items.Clear();
            // The airline choices are reloaded from the settings each time, so edits to the
            // settings show on the next load.
            if (G.AirlineSettings != null) airlines.Items.AddRange(G.AirlineSettings.List.Cast<object>().ToArray());
            blastFenceName.Items.Clear();
            boundaryFenceName.Items.Clear();
            if (G.DefaultBlastFence?.Guid != null) blastFenceName.Items.Add(G.DefaultBlastFence);
            if (G.DefaultBoundaryFence?.Guid != null) boundaryFenceName.Items.Add(G.DefaultBoundaryFence);
            // sceneryObject must be set before this call.
            itemsOnLoad = sceneryObject.Items.ToList();
        }

        private void setLocationProperties(SceneryBase s) {
            latitude.Text = s.Position.Latitude.Value;
            longitude.Text = s.Position.Longitude.Value;
        }

        /// <summary>Selects the opposite end's number: 09 gives 27, N gives S.</summary>
        private void getRunwayReciprocal(int number) {
            runwaySecondaryNumber.SelectedItem = Runway.Reciprocal((RunwayNumber)number).ToString();
        }

        private void getValidShapePolyTags() {
            shapePolyTag.Items.Clear();
            string[] tags;
            // The first element of each polyTypes array is the type code, not a tag, so it is
            // skipped.
            if (shapePolyType.SelectedItem != null && polyTypes.TryGetValue((string)shapePolyType.SelectedItem, out tags)) shapePolyTag.Items.AddRange(tags.Skip(1).ToArray());
        }

        private void getValidShapeVectorTags() {
            shapeVectorTag.Items.Clear();
            string[] tags;
            if (shapeVectorType.SelectedItem != null && vectorTypes.TryGetValue((string)shapeVectorType.SelectedItem, out tags)) shapeVectorTag.Items.AddRange(tags);
        }

        /// <summary>The effect type choices are the names in the effects list.</summary>
        private void loadEffectFixedData() {
            effectType.Items.Clear();
            effectType.Items.AddRange(G.EffectsList.Cast<object>().ToArray());
        }

        /// <summary>
        /// Each named path type has its own colour setting; any other type falls to the taxi
        /// colour.
        /// </summary>
        private static Color DefaultLinkColor(TaxiPathType type) {
            switch (type) {
                case TaxiPathType.Runway: return G.ColorSettings.GetColor(SYRITIAColorType.LINK_RUNWAY);
                case TaxiPathType.Parking: return G.ColorSettings.GetColor(SYRITIAColorType.LINK_PARKING);
                case TaxiPathType.Path: return G.ColorSettings.GetColor(SYRITIAColorType.LINK_PATH);
                case TaxiPathType.Closed: return G.ColorSettings.GetColor(SYRITIAColorType.LINK_CLOSED);
                case TaxiPathType.Vehicle: return G.ColorSettings.GetColor(SYRITIAColorType.LINK_VEHICLE);
                default: return G.ColorSettings.GetColor(SYRITIAColorType.LINK_TAXI);
            }
        }

        /// <summary>
        /// An empty colour counts as default, and colours are compared by ARGB value because Color
        /// equality also compares names, so a named colour and an ARGB colour of the same value
        /// would otherwise differ.
        /// </summary>
        private bool LinkColorIsDefault(TaxiPathType type, Color color) => color.IsEmpty || color.ToArgb() == DefaultLinkColor(type).ToArgb();

        private void SetLinkColorDisplayBoxAccess(TaxiPathType type) {
            // A path with type None has no colour to show or reset, so both controls are disabled.
            linkDisplayColor.Enabled = setDefaultLinkColor.Enabled = type != TaxiPathType.None;
        }

        /// <summary>Shows the controls that apply to the path type; a multiple selection hides the per-path runway choice.</summary>
        private void LoadTaxipathPropertyOptions(TaxiwayPath tp, bool multiple) {
            bool onRunway = tp.PathType == TaxiPathType.Runway;
            // Each path on a runway can name a different runway, so the choice is shown only for a
            // single selection.
            taxipathRunwayID.Visible = taxipathRunwayIDLabel.Visible = onRunway && !multiple;
            taxipathDesignator.Enabled = !onRunway;
        }

        private IEnumerable<TaxiwayPath> SelectedPaths() => G.Selection.Items.Select(i => i.SceneryObject).OfType<TaxiwayPath>();

        /// <summary>Fields where the selected paths differ are left blank or indeterminate, and saving leaves them as they are.</summary>
        private void LoadTaxipathMultiSelected() {
            // Needs at least one selected path; the first one supplies every value shown when all
            // paths agree.
            var paths = SelectedPaths().ToList();
            TaxiwayPath tp = paths[0];
            multipleSelection.Visible = setPathPropertiesToFirst.Visible = true;
            linkDirection.Visible = linkReverseDirection.Visible = false;
            LoadTaxipathPropertyOptions(tp, true);
            SetLinkColorDisplayBoxAccess(tp.PathType);
            // Values are compared with object.Equals after boxing, so enums and numbers compare by
            // value. Example: three paths with widths 20, 20 and 25 leave the width box blank.
            Func<Func<TaxiwayPath, object>, bool> same = f => paths.All(p => Equals(f(p), f(tp)));
            // The combo lists hold enum names from Fill, so the agreed value is selected by its
            // ToString name; a differing value clears the selection, which V then reads as
            // keep-old.
            Action<ComboBox, Func<TaxiwayPath, object>> combo = (c, f) => { if (same(f)) c.SelectedItem = f(tp).ToString(); else c.SelectedIndex = -1; };
            // Example: two paths with left edge lights and one without give an indeterminate box,
            // which Check reads as keep-old for every path.
            Action<CheckBox, Func<TaxiwayPath, bool>> box = (c, f) => c.CheckState = same(p => f(p)) ? (f(tp) ? CheckState.Checked : CheckState.Unchecked) : CheckState.Indeterminate;
            combo(taxipathType, p => p.PathType);
            combo(taxipathSurface, p => p.Surface);
            combo(taxipathLeftEdgeLine, p => p.LeftEdge);
            combo(taxipathRightEdgeLine, p => p.RightEdge);
            SYRITIACommonPropertiesDialogHelper.SetTaxinameSelector(taxipathDesignator, tp);
            // SetTaxinameSelector selects the first path's name, so the selection is cleared again
            // when the paths' name indexes differ.
            if (!same(p => p.TaxiNameIndex)) taxipathDesignator.SelectedIndex = -1;
            taxipathWidth.Text = same(p => p.Width) ? tp.Width.ToString() : string.Empty;
            box(taxipathLeftEdgeLights, p => p.LeftEdgeLighted);
            box(taxipathCenterLine, p => p.CenterLine);
            box(taxipathCenterLights, p => p.CenterLineLighted);
            box(taxipathRightEdgeLights, p => p.RightEdgeLighted);
            box(taxipathDrawSurface, p => p.DrawSurface);
            box(taxipathDrawDetail, p => p.DrawDetail);
            // Flatten and surface query are only loaded for a sloped airport.
            if (FSEnvironment.AirportIsSloped) { combo(taxipathFlatten, p => p.Flatten); combo(taxipathSurfaceQuery, p => p.SurfaceQuery); }
            linkDisplayColor.BackColor = tp.DrawColor;
            // The colour and its default flag are taken from the first path only, even when the
            // selected paths differ.
            taxilinkColorIsDefault = LinkColorIsDefault(tp.PathType, tp.DrawColor);
            loadedPathType = tp.PathType;
        }

        /// <summary>Reads a coordinate typed as decimal degrees or as degrees, minutes and seconds, with a hemisphere letter or sign.</summary>
        internal static bool TryParseCoordinate(string text, char positive, char negative, double limit, out double value) {
            value = 0;
            // Upper-casing lets a lower-case hemisphere letter match the upper-case letters the
            // callers pass.
            string s = (text ?? string.Empty).Trim().ToUpperInvariant();
            if (s.Length == 0) return false;
            int sign = 1;
            // Only a leading sign or letter is read; a letter at the end is left in the text and
            // fails the number parse below.
            if (s[0] == positive || s[0] == negative || s[0] == '-' || s[0] == '+') { if (s[0] == negative || s[0] == '-') sign = -1; s = s.Substring(1); }
            // Degree, minute and second marks and whitespace all separate parts, so "47°30'15\""
            // and "47 30 15" give the same three parts.
            var parts = System.Text.RegularExpressions.Regex.Split(s.Trim(), "[°'\"\\s]+").Where(p => p.Length > 0).ToArray();
            if (parts.Length == 0 || parts.Length > 3) return false;
            double scale = 1;
            foreach (string p in parts) {
                double d;
                // Each part must be a non-negative number, and minutes and seconds must be below
                // 60. Example: "N47 30 00" gives 47 + 30/60 + 0/3600 = 47.5, while "47 75" is
                // refused.
                if (!double.TryParse(p, NumberStyles.Float, CultureInfo.InvariantCulture, out d) || d < 0 || (scale < 1 && d >= 60)) return false;
                value += d * scale;
                scale /= 60;
            }
            value *= sign;
            // The limit is checked after the sign is applied, so "S91" and "91" are both refused
            // for latitude.
            return Math.Abs(value) <= limit;
        }

        /// <summary>
        /// Marks the control and returns false, so "return Refuse(...)" both flags the field and
        /// ends the check.
        /// </summary>
        private bool Refuse(Control c, string message) {
            errorProvider1.SetError(c, message);
            return false;
        }

        private void latitude_Validating(object sender, System.ComponentModel.CancelEventArgs e) {
            double v;
            // The value is only checked when the position can be edited; a read-only or hidden
            // coordinate always passes. Cancel keeps focus in the box.
            e.Cancel = latitude.Visible && editPosition.Checked && !TryParseCoordinate(latitude.Text, 'N', 'S', 90, out v);
            errorProvider1.SetError(latitude, e.Cancel ? "Latitude must be between S90 and N90" : string.Empty);
        }

        private void longitude_Validating(object sender, System.ComponentModel.CancelEventArgs e) {
            double v;
            e.Cancel = longitude.Visible && editPosition.Checked && !TryParseCoordinate(longitude.Text, 'E', 'W', 180, out v);
            errorProvider1.SetError(longitude, e.Cancel ? "Longitude must be between W180 and E180" : string.Empty);
        }

        private void waypointIdent_Validating(object sender, System.ComponentModel.CancelEventArgs e) {
            // The check applies only while a waypoint is being edited, since the field is in the
            // dialog for every object.
            e.Cancel = shapeType == ShapeType.Waypoint && (waypointIdent.Text.Trim().Length == 0 || waypointIdent.Text.Trim().Length > 5);
            errorProvider1.SetError(waypointIdent, e.Cancel ? "The ident needs one to five characters" : string.Empty);
        }

        private void waypointRegion_Validating(object sender, System.ComponentModel.CancelEventArgs e) {
            e.Cancel = shapeType == ShapeType.Waypoint && waypointRegion.Text.Trim().Length != 2;
            errorProvider1.SetError(waypointRegion, e.Cancel ? "The region is two characters" : string.Empty);
        }

        /// <summary>
        /// Refuses the save when a shown number is blank (outside a multiple selection), unreadable or outside its
        /// control's range, when a required ident is empty, or when the ILS frequency is not an ILS channel.
        /// </summary>
        private bool EntriesAreValid() {
            // Errors from an earlier attempt are cleared, so only this run's first failure is
            // marked.
            errorProvider1.Clear();
            // Numbers are collected from every control on every tab, nested group boxes included;
            // heading sits outside the tabs and is added when shown.
            var numbers = tabControl.TabPages.Cast<Control>().SelectMany(Descendants).OfType<NumericUpDown>().Concat(heading.Visible ? new[] { heading } : new NumericUpDown[0]);
            foreach (NumericUpDown n in numbers.Where(n => n.Enabled && !n.ReadOnly)) {
                decimal d;
                string text = n.Text.Trim();
                // A blank number is an error for a single object, but in a multiple selection it
                // means the objects differ and the field is left unchanged.
                if (text.Length == 0) { if (!G.Selection.MultipleSelected) return Refuse(n, "A value is needed"); continue; }
                // The text is parsed directly because NumericUpDown.Value may still hold the last
                // accepted value rather than what was typed; range limits come from the control
                // itself.
                if (!decimal.TryParse(text, NumberStyles.Number, CultureInfo.CurrentCulture, out d) || d < n.Minimum || d > n.Maximum)
                    return Refuse(n, string.Format("Enter a value from {0} to {1}", n.Minimum, n.Maximum));
                n.Value = d; // the typed text becomes the value that the save reads
            }
            double a;
            // Altitude is a text box rather than a NumericUpDown, so it is checked apart, and only
            // when it can be edited.
            if (altitude.Visible && !altitude.ReadOnly && !double.TryParse(altitude.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out a)) return Refuse(altitude, "A value is needed");
            Control ident = null;
            switch (shapeType) {
                case ShapeType.Airport: ident = aptICAO; break;
                case ShapeType.Vor: ident = vorIdent; break;
                case ShapeType.Ndb: ident = ndbIdent; break;
                case ShapeType.Tacan: ident = tacanIdent; break;
                case ShapeType.Waypoint: ident = waypointIdent; break;
                case ShapeType.Marker: ident = markerIdent; break;
                case ShapeType.Ils:
                    ident = ilsIdent;
                    // The frequency must match one of the generated channel strings exactly after
                    // trimming, so a value typed in another format is refused.
                    if (!U.GenerateIlsFrequencies().Contains(ilsFrequency.Text.Trim())) return Refuse(ilsFrequency, "Choose an ILS frequency from the list");
                    break;
                case ShapeType.Taxisign:
                    if (U.ParseTaxisign(taxisignLabel.Text, 0.65).ParseStatus != TaxiSignParseStatus.Ok) return Refuse(taxisignLabel, "The sign label is empty or not valid");
                    break;
            }
            // Each shape type named above needs a non-blank ident; other types leave ident null
            // and skip this check.
            if (ident != null && ident.Text.Trim().Length == 0) return Refuse(ident, "A value is needed");
            // Runs every Validating handler, including the latitude, longitude and waypoint
            // checks, so those only run once the checks above have passed.
            return ValidateChildren();
        }

        /// <summary>
        /// Returns every control beneath c, each one before its own children, walking nested
        /// containers recursively.
        /// </summary>
        private static IEnumerable<Control> Descendants(Control c) => c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(Descendants(x)));
    }

    /// <summary>Combo box helpers the dialog's loaders call.</summary>
    public static class SYRITIACommonPropertiesDialogHelper {
        /// <summary>Selects the item named value, or the fallback item when the list has no such item.</summary>
        public static void Validate(this ComboBox combo, string value, string fallback) {
            // FindStringExact ignores case; when neither value nor fallback is in the list the
            // index is -1 and the selection is cleared.
            int index = combo.FindStringExact(value ?? string.Empty);
            combo.SelectedIndex = index >= 0 ? index : combo.FindStringExact(fallback ?? string.Empty);
        }

        /// <summary>Selects the item at index, or the fallback item when the index is outside the list.</summary>
        public static void Validate(this ComboBox combo, int index, string fallback) {
            // Example: index 7 in a list of five items selects the fallback, or nothing when the
            // fallback is not listed.
            combo.SelectedIndex = index >= 0 && index < combo.Items.Count ? index : combo.FindStringExact(fallback ?? string.Empty);
        }

        /// <summary>Lists the airport's taxiway names in index order and selects the path's name.</summary>
        public static void SetTaxinameSelector(ComboBox combo, TaxiwayPath path) {
            combo.Items.Clear();
            // Names from every taxi-name collection of the current airport are joined in order, so
            // a path's TaxiNameIndex counts positions across the whole joined list.
            foreach (SceneryBase names in FSEnvironment.CurrentAirport.Items.Where(i => i.Type == SceneryObjectType.TaxiNameCollection))
                foreach (TaxiwayName name in names.Items) combo.Items.Add(name.Name);
            // An index outside the list, negative included, leaves no name selected instead of
            // throwing.
            combo.SelectedIndex = path.TaxiNameIndex >= 0 && path.TaxiNameIndex < combo.Items.Count ? path.TaxiNameIndex : -1;
        }
    }
}

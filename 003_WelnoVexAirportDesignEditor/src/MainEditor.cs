/*
 * Builds the main window, with the File menu first; each Initialize* part then adds its own menus
 * through Menu, which finds or creates a top-level menu by its text. Every way of getting a
 * project ends in LoadProject. New, Open, the recent files and the other parts' openers all feed
 * it. LoadProject sets FSEnvironment.SceneryFile and CurrentAirport, clears the dirty flag,
 * updates the title and status and raises ProjectLoaded. ProjectMayBeDropped guards every
 * replacement of the project and the closing of the window. SaveProject writes the file and its
 * project settings, then clears the dirty flag.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>
    /// The editor's main window: the menu bar, the map area and the status bar, and the project
    /// it has open (New, Open, Save, Save As, the recent files).
    /// </summary>
    public partial class MainEditor : Form
    {
        /// <summary>
        /// The single menu bar that Menu searches and adds to.
        /// </summary>
        private readonly MenuStrip menu = new MenuStrip();
        private readonly StatusStrip statusBar = new StatusStrip();
        /// <summary>
        /// Spring lets the label take the whole width of the status bar.
        /// </summary>
        private readonly ToolStripStatusLabel statusLabel = new ToolStripStatusLabel { Spring = true, TextAlign = System.Drawing.ContentAlignment.MiddleLeft };
        private readonly ToolStripMenuItem fileMenu = new ToolStripMenuItem("&File");

        /// <summary>Where the map is shown.</summary>
        protected readonly Panel MapArea = new Panel { Dock = DockStyle.Fill, BackColor = System.Drawing.Color.DarkSeaGreen };

        public MainEditor()
        {
            // The part initialisers below decide the order of the top-level menus, because Menu
            // appends each new menu at the end.
            Text = ProgramTitle;
            Size = new System.Drawing.Size(1024, 720);
            fileMenu.DropDownItems.Add("&New...", null, (s, e) => NewProject());
            fileMenu.DropDownItems.Add("&Open...", null, (s, e) => OpenProject(null));
            fileMenu.DropDownItems.Add("&Save", null, (s, e) => SaveProject(false));
            fileMenu.DropDownItems.Add("Save &As...", null, (s, e) => SaveProject(true));
            // The recent-files entry is made here; it is handed to MruFiles once every part has
            // joined.
            G.MruParentMenuItem = new ToolStripMenuItem("Recent &Files");
            fileMenu.DropDownItems.Add(G.MruParentMenuItem);
            fileMenu.DropDownItems.Add(new ToolStripSeparator());
            fileMenu.DropDownItems.Add("E&xit", null, (s, e) => Close());
            menu.Items.Add(fileMenu);
            statusBar.Items.Add(statusLabel);
            InitializeMap();
            InitializeObjects();
            InitializeTools();
            InitializeCompile();
            InitializePlugins();
            InitializeLists();
            InitializeSceneryFiles();
            InitializeAirportTools();
            // MapArea is added before the status bar and the menu so that, being docked Fill, it
            // gets the space the other two leave.
            Controls.Add(MapArea);
            Controls.Add(statusBar);
            Controls.Add(menu);
            MainMenuStrip = menu;
            // A recent-file click calls OpenProject with its path, so no file dialog is shown.
            G.MruList = new MruFiles(G.MruFileListPath, G.MruParentMenuItem, OpenProject);
            ShowStatus("No project loaded");
        }

        /// <summary>Each part of the window joins it here, in its own MainEditor.*.cs file.</summary>
        partial void InitializeMap();
        partial void InitializeObjects();
        partial void InitializeTools();
        partial void InitializeCompile();
        partial void InitializePlugins();
        partial void InitializeLists();
        partial void InitializeSceneryFiles();
        partial void InitializeAirportTools();

        /// <summary>The top-level menu of that name, made on first use, so that each part adds its entries to it.</summary>
        public ToolStripMenuItem Menu(string text)
        {
            // The match is on the exact text with its ampersand, so "&Tools" and "Tools" would be
            // two menus.
            ToolStripMenuItem item = menu.Items.OfType<ToolStripMenuItem>().FirstOrDefault(m => m.Text == text);
            if (item == null)
            {
                item = new ToolStripMenuItem(text);
                menu.Items.Add(item);
            }
            return item;
        }

        private static string ProgramTitle
        {
            get { return Application.ProductName + " " + Application.ProductVersion + " - " + FSEnvironment.TargetVersion; }
        }

        public void ShowStatus(string text)
        {
            statusLabel.Text = text;
        }

        /// <summary>A project holding one airport, from what the user gives.</summary>
        public void NewProject()
        {
            if (!ProjectMayBeDropped()) return;
            using (var dialog = new NewAirportDialog())
            {
                // The dialog returns OK only after IsValid has passed, so the number properties
                // below parse.
                if (dialog.ShowDialog(this) != DialogResult.OK) return;
                var airport = new Airport { ICAO = dialog.Icao, AirportName = dialog.AirportName, Altitude = dialog.Altitude };
                airport.Latitude = dialog.Latitude;
                airport.Longitude = dialog.Longitude;
                // An unsaved project is named "new" until Save names it after its file (005's ECUtil reads it so).
                var file = new SceneryFile { ProjectName = "new" };
                airport.Parent = file;
                file.Items.Add(airport);
                // A new project starts from the default project settings, as no settings file has
                // been read for it.
                G.CurrentProjectSettings = ProjectSettings.Load(string.Empty, G.DefaultProjectSettings);
                LoadProject(file, ProjectLoadType.NewProject);
                // Set after LoadProject, which clears the flag, so a new project is offered for
                // saving before it is dropped.
                G.ProjectIsDirty = true;
            }
        }

        /// <summary>Opens the project file given, or the one the user picks.</summary>
        public void OpenProject(string fileName)
        {
            // A Cancel at the save question leaves the open project in place.
            if (!ProjectMayBeDropped()) return;
            if (fileName == null)
            {
                GetPathArgs pick = DialogHelper.OpenFile("Open Project", G.DefaultProjectSettings.ProjectFolder, DialogHelper.ProjectFilter);
                if (pick.Result != DialogResult.OK) return;
                fileName = pick.SelectedPath;
            }
            SceneryFile file = SceneryFile.Open(fileName);
            FSEnvironment.SceneryFile = file;
            G.CurrentProjectSettings = ProjectSettings.Load(G.ProjectSettingsFilePath, G.DefaultProjectSettings);
            LoadProject(file, ProjectLoadType.ExistingProject);
            // The opened file is added to the recent files only after it has loaded.
            G.MruList.Add(file.Filename);
        }

        /// <summary>Writes the project file and its project settings; asks for a name where needed.</summary>
        public bool SaveProject(bool askForName)
        {
            SceneryFile file = FSEnvironment.SceneryFile;
            // With no project open there is nothing to save, and the result is false.
            if (file == null) return false;
            string fileName = file.Filename;
            // Save As always asks for a name; Save asks only when the project has no file name
            // yet.
            if (askForName || string.IsNullOrEmpty(fileName))
            {
                // An unsaved new project for airport ABCD suggests "ABCD.ad4"; any other project
                // suggests its project name.
                string suggested = file.ProjectName == "new" && FSEnvironment.CurrentAirport != null ? FSEnvironment.CurrentAirport.ICAO : file.ProjectName;
                GetPathArgs pick = DialogHelper.SaveFile("Save Project", G.CurrentProjectSettings.ProjectFolder,
                    suggested + ".ad4", DialogHelper.ProjectFilter);
                if (pick.Result != DialogResult.OK) return false;
                fileName = pick.SelectedPath;
            }
            file.Save(fileName);
            G.CurrentProjectSettings.ProjectName = file.ProjectName;
            // The folder of the saved file becomes the project folder that the next Save As dialog
            // opens in.
            G.CurrentProjectSettings.ProjectFolder = file.FileInfo.DirectoryName;
            G.CurrentProjectSettings.Save(G.ProjectSettingsFilePath);
            G.ProjectIsDirty = false;
            G.MruList.Add(file.Filename);
            Text = ProgramTitle + " - " + file.Filename;
            ShowStatus("Saved " + file.Filename);
            return true;
        }

        /// <summary>Asks before unsaved edits are dropped: Yes saves, No discards, Cancel keeps the project.</summary>
        private bool ProjectMayBeDropped()
        {
            // With no project, or no unsaved edits, nothing is asked.
            if (!G.ProjectIsDirty || FSEnvironment.SceneryFile == null) return true;
            DialogResult answer = MessageBox.Show(this, "Save the changes to the project?", Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
            // Yes returns what SaveProject returns, so cancelling the file dialog also keeps the
            // project; No returns true and Cancel returns false.
            return answer == DialogResult.Yes ? SaveProject(false) : answer == DialogResult.No;
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // A cancel already set by others is kept; otherwise closing stops when the user keeps
            // the project.
            e.Cancel = e.Cancel || !ProjectMayBeDropped();
            base.OnFormClosing(e);
        }

        /// <summary>Raised when a project has been made, opened or read into the window.</summary>
        public event EventHandler ProjectLoaded;

        private void LoadProject(SceneryFile file, ProjectLoadType loadType)
        {
            FSEnvironment.SceneryFile = file;
            // The first airport in the file becomes the current one, or null when the file has
            // none.
            FSEnvironment.CurrentAirport = file.Items.OfType<Airport>().FirstOrDefault();
            G.ProjectLoadType = loadType;
            // Cleared on every load; callers that want the project marked dirty set it afterwards.
            G.ProjectIsDirty = false;
            Airport airport = FSEnvironment.CurrentAirport;
            if (airport != null)
            {
                // The airport's altitude and magnetic variation are only set when there is an
                // airport; otherwise the last values are kept.
                SYRITIAEnvironment.AirportAltitude = airport.Altitude;
                SYRITIAEnvironment.AirportMagVar = airport.MagVar;
            }
            // An unsaved project shows its project name in place of a file name.
            Text = ProgramTitle + " - " + (file.Filename ?? file.ProjectName);
            // For latitude 51.5, longitude -0.25 and altitude 12.34 the position reads "51.500000
            // -0.250000  12.3".
            ShowStatus(airport == null ? "Project has no airport" :
                string.Format(CultureInfo.InvariantCulture, "{0} {1}  {2:0.000000} {3:0.000000}  {4:0.#}",
                    airport.ICAO, airport.AirportName, airport.Latitude, airport.Longitude, airport.Altitude));
            if (ProjectLoaded != null) ProjectLoaded(this, EventArgs.Empty);
        }
    }

    /// <summary>Asks for the new airport's ICAO, name, position and altitude.</summary>
    public class NewAirportDialog : Form
    {
        /// <summary>
        /// Altitude starts at "0"; the other boxes start empty.
        /// </summary>
        private readonly TextBox icao = new TextBox(), name = new TextBox(), latitude = new TextBox(), longitude = new TextBox(), altitude = new TextBox { Text = "0" };

        public NewAirportDialog()
        {
            Text = "New Project";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ClientSize = new System.Drawing.Size(300, 190);
            int y = 10;
            // Five label and box rows, 28 pixels apart, starting at 10; the buttons go just below
            // the last row.
            foreach (var row in new[] { Tuple.Create("ICAO", icao), Tuple.Create("Name", name), Tuple.Create("Latitude", latitude), Tuple.Create("Longitude", longitude), Tuple.Create("Altitude", altitude) })
            {
                Controls.Add(new Label { Text = row.Item1, Left = 10, Top = y + 3, Width = 80 });
                row.Item2.SetBounds(95, y, 190, 20);
                Controls.Add(row.Item2);
                y += 28;
            }
            var ok = new Button { Text = "OK", Left = 130, Top = y + 5 };
            var cancel = new Button { Text = "Cancel", Left = 210, Top = y + 5, DialogResult = DialogResult.Cancel };
            // OK closes only when the input is valid; a failed check leaves the dialog open after
            // its message.
            ok.Click += (s, e) => { if (IsValid()) DialogResult = DialogResult.OK; };
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>
        /// Trimmed and upper-cased, so " abcd " gives "ABCD".
        /// </summary>
        public string Icao { get { return icao.Text.Trim().ToUpperInvariant(); } }
        public string AirportName { get { return name.Text.Trim(); } }
        public double Latitude { get { return Number(latitude); } }
        public double Longitude { get { return Number(longitude); } }
        public double Altitude { get { return Number(altitude); } }

        private static double Number(TextBox box)
        {
            // Uses the invariant culture, as IsValid does, so the decimal point is always '.'.
            return double.Parse(box.Text, CultureInfo.InvariantCulture);
        }

        /// <summary>An ICAO of up to four letters or digits, and a position on the earth.</summary>
        private bool IsValid()
        {
            double value;
            // Parses in the invariant culture and checks the size of the value; "-91" fails the
            // latitude limit of 90, and "12,5" fails because ',' is not a decimal point there.
            Func<TextBox, double, bool> inRange = (box, limit) =>
                double.TryParse(box.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out value) && Math.Abs(value) <= limit;
            // The checks run in order and the first failure gives the message; the altitude must
            // parse and lie within ±20000.
            string error = Icao.Length == 0 || Icao.Length > 4 || !Icao.All(char.IsLetterOrDigit) ? "The ICAO must be one to four letters or digits."
                : !inRange(latitude, 90) ? "The latitude must be a number of degrees from -90 to 90."
                : !inRange(longitude, 180) ? "The longitude must be a number of degrees from -180 to 180."
                : !inRange(altitude, 20000) ? "The altitude must be a number." : null;
            if (error != null) MessageBox.Show(this, error, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return error == null;
        }
    }
}

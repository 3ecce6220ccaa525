/*
 * Lets the user choose how a loaded scenery project is split into compiled bgl files, runs the
 * matching sequence of ECUtil build steps, and then closes itself shortly afterwards. The
 * constructor fills ECUtil's static state (settings files, compiler path, input file, first
 * airport, base name), which every later ECUtil call reads, so it must run first. The split choice
 * is stored per project under its base name in the plugin settings and restored when the form
 * opens. The combo box handler sets splitResult, compileClick dispatches on it, and a one-shot
 * timer closes the form.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Enumerations;
using System.IO;

namespace ExtendedCompile
{
    public partial class ExtendedCompileForm : Form
    {
        /// <summary>
        /// Index of the chosen split mode, 0 to 3. Only the combo box handler sets it, and it
        /// selects which compileSplit method runs.
        /// </summary>
        private int splitResult;
        
        public ExtendedCompileForm(WelnoVex.Flightsim.Scenery.SceneryFile.SceneryFile pSceneryFile)
        {
            InitializeComponent();

            // initialisation of form
            progressBar1.Visible = false;
            label1.Visible = false;
            StartPosition = FormStartPosition.CenterParent;

            // get input file project name
            if (pSceneryFile == null)
            {
                // With no project, compile and split are disabled, so ECUtil's static state is
                // never filled and the combo box keeps index -1.
                description.Text = "NO PROJECT LOADED";
                compile.Enabled = false;
                this.splitOption.Enabled = false;
            }
            else
            {
                // initialisation of static form variables
                ECUtil.SYRITIASettings = new AMS.Profile.Ini(FSEnvironment.VersionFolder + @"\Settings.ini");
                ECUtil.ECSettings = new AMS.Profile.Ini(Application.StartupPath + @"\plugins\ECSettings.ini");
                ECUtil.FS9CompilerPath = Application.StartupPath + @"\FS9\";
                ECUtil.InputFile = pSceneryFile;
                
                // search for airport item
                foreach (SceneryBase base3 in ECUtil.InputFile.Items.Where( item => item.Type == SceneryObjectType.Airport))
                {
                    // Only the first airport item is used, because the break stops the loop there.
                    // If the file has no airport, InputAirport keeps whatever it held before.
                    ECUtil.InputAirport = (Airport)base3;
                    break;
                }
                // get name of project file
                if (ECUtil.InputFile.Name.ToLower() != "new")
                {
                    FileInfo info = new FileInfo(ECUtil.InputFile.Filename);
                    ECUtil.BaseName = Path.GetFileNameWithoutExtension(info.Name);
                }

                // get split option that was last used
                int split = ECUtil.ECSettings.GetValue("PROJECT", ECUtil.BaseName, 0);

                // Setting the index raises SelectedIndexChanged, which sets splitResult and writes
                // the same value back to the settings. A stored value outside 0 to 3 makes this
                // setter throw ArgumentOutOfRangeException.
                splitOption.SelectedIndex = split;

                ECUtil.PreCompileChecks();
            }
        }

        private void compileClick(object sender, EventArgs e)
        {
            // If either check fails, the compile stops with no progress shown and the form left
            // open.
            if (!ECUtil.SetFileLocation()) return;

            if (!ECUtil.CheckModelFiles()) return;

            progressBar1.Visible = true;

            // An index outside 0 to 3 runs no steps, but the timer below still closes the form.
            switch (splitResult)
            {
                case 0:
                    compileSplit0();
                    break;
                case 1:
                    compileSplit1();
                    break;

                case 2:
                    compileSplit2();
                    break;

                case 3:
                    compileSplit3();
                    break;

                default:
                    break;
            }

            // Closes the form once, after 2.5 seconds, so the full progress bar can be seen.
            // timer1Tick disables the timer before closing.
            timer1.Interval = 2500;
            timer1.Enabled = true;
            timer1.Start();
        }

        private void cancelClick(object sender, EventArgs e)
        {
            Close();
        }

        private void compileSplit0()
        {
            // Maximum equals the step count, so the bar is full after the last step; for example,
            // 3 steps give values 1, 2 and 3. The altitude step advances the bar even when
            // RevisedAltitude is false and nothing is built.
            progressBar1.Maximum = 3;
            progressBar1.Value = 0;
            ECUtil.CreateAllBgl();
            progressBar1.Value = progressBar1.Value + 1;
            if (ECUtil.InputFile.RevisedAltitude) ECUtil.CreateAltitudeBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.PostProcessApronEdgeLightProperties();
            progressBar1.Value = progressBar1.Value + 1;
        }

        private void compileSplit1()
        {
            // Same pattern as compileSplit0, but the airport and the objects are built as separate
            // files: four steps, so Maximum is 4.
            progressBar1.Maximum = 4;
            progressBar1.Value = 0;
            ECUtil.CreateAirportBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.CreateObjectsBgl();
            progressBar1.Value = progressBar1.Value + 1;
            if (ECUtil.InputFile.RevisedAltitude) ECUtil.CreateAltitudeBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.PostProcessApronEdgeLightProperties();
            progressBar1.Value = progressBar1.Value + 1;
        }

        private void compileSplit2()
        {
            // Six steps: an airport file matching AFCAD output, plus separate approach, sign and
            // object files, then altitude and apron edge lights.
            progressBar1.Maximum = 6;
            progressBar1.Value = 0;
            ECUtil.CreateAfcadBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.CreateApproachesBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.CreateSignsBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.CreateObjectsBgl();
            progressBar1.Value = progressBar1.Value + 1;
            if (ECUtil.InputFile.RevisedAltitude) ECUtil.CreateAltitudeBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.PostProcessApronEdgeLightProperties();
            progressBar1.Value = progressBar1.Value + 1;
        }

        private void compileSplit3()
        {
            // Eight steps. Approaches, signs, aprons and network each get their own file, and the
            // stripped airport file keeps the remaining airport elements.
            progressBar1.Maximum = 8;
            progressBar1.Value = 0;
            ECUtil.CreateStrippedAirportBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.CreateApproachesBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.CreateSignsBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.CreateApronsBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.CreateNetworkBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.CreateObjectsBgl();
            progressBar1.Value = progressBar1.Value + 1;
            if (ECUtil.InputFile.RevisedAltitude) ECUtil.CreateAltitudeBgl();
            progressBar1.Value = progressBar1.Value + 1;
            ECUtil.PostProcessApronEdgeLightProperties();
            progressBar1.Value = progressBar1.Value + 1;
        }

        private void timer1Tick(object sender, EventArgs e)
        {
            // Disabling the timer first stops a second tick from calling Close again.
            timer1.Enabled = false;
            Close();        
        }

        private void onSplitOptionSelectedIndexChanged(object sender, EventArgs e)
        {
            switch (splitOption.SelectedIndex)
            {
                case 0:
                    description.Text = "Compiles a single bgl file for all elements.";
                    splitResult = 0;
                    break;
                case 1:
                    description.Text = "Split the airport and scenery elements into separate bgl files";
                    splitResult = 1;
                    break;
                case 2:
                    description.Text = "Create separate bgl files: scenery elements, Airport elements to match AFCAD output, Approaches and Taxi signs";
                    splitResult = 2;
                    break;
                case 3:
                    description.Text = "Use this option if you get BglCompiler silent failures or overflow errors. Separate bgl files will be created for scenery elements, approaches, taxisigns, aprons and taxiways. the final bgl file will contain the remaining airport elements.  This should help to keep each bglfile inside the internal buffer limit";
                    splitResult = 3;
                    break;
            }
            // The choice is saved on every change, so the constructor restores it the next time
            // this project is opened. An index of -1 matches no case and saves the previous
            // splitResult.
            ECUtil.ECSettings.SetValue("PROJECT", ECUtil.BaseName, splitResult);
            // Keeps focus on the combo box after the change.
            this.ActiveControl = this.splitOption;
        }

    }
}

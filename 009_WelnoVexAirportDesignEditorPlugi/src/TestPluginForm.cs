/*
 * Modal form that reads a loaded scenery project and shows a plain-text summary of how many
 * objects of each kind it contains. The constructor builds the controls and immediately runs
 * generateStats. That method writes a header from the saved file's details, then getCounts tallies
 * the top-level items and, through processAirport, the contents of each compiled airport into the
 * per-category counter fields. constructReport then sums those counters and appends one aligned
 * line per non-zero category to the shared output buffer, which is finally copied into the text
 * box. The counters and the buffer start empty for each new form and nothing resets them.
 */
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using System.IO;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.AirportDesignEditor.Plugins
{
    public partial class TestPluginForm : Form
    {
        /// <summary>
        /// The project being reported on; null is accepted and produces a message instead of
        /// statistics.
        /// </summary>
        SceneryFile sceneryFile;
        /// <summary>
        /// The report text builds up here from the header lines and constructReport before it is
        /// copied into the text box.
        /// </summary>
        [NonSerialized()]
        private StringBuilder output = new StringBuilder();

        #region private properties
        /// <summary>
        /// Sum of every category counter, set only by constructReport after getCounts has run.
        /// </summary>
        private int totalCount;
        /// <summary>
        /// Per-category tallies. Several object types share one counter, and taxi collection types
        /// add their element count, so a counter does not always mean one per scenery item.
        /// </summary>
        private int guideCount = 0;
        private int posMarkerCount = 0;
        private int terrainPolyCount = 0;
        private int helperShapeCount = 0;
        private int navaidCount = 0;
        private int waypointCount = 0;
        private int imageCount = 0;
        private int excRectCount = 0;
        private int libObjCount = 0;
        private int triggerCount = 0;
        private int windsockCount = 0;
        private int gnbCount = 0;
        private int modelCount = 0;
        private int terrainVectorCount = 0;      
        private int beaconCount = 0;
        private int effectCount = 0;
        private int approachCount = 0;
        private int apronCount = 0;
        private int blastFenceCount = 0;
        private int boundaryFenceCount = 0;
        private int comCount = 0;
        private int helipadCount = 0;
        private int ilsCount = 0;
        private int jetwayCount = 0;
        private int runwayCount = 0;
        private int startCount = 0;
        private int taxinameCount = 0;
        private int taxilinkCount = 0;
        private int taxipointCount = 0;
        private int parkingCount = 0;
        private int signCount = 0;
        private int airportCount = 0;
        private int customGPPolyCount = 0;
        private int customGPLIneCount = 0;

        #endregion

        /// <summary>
        /// Stats are generated inside the constructor after InitializeComponent, because
        /// generateStats writes to textBox1 and sets ActiveControl, and both controls must already
        /// exist.
        /// </summary>
        public TestPluginForm(SceneryFile pSceneryFile)
        {
            InitializeComponent();

            sceneryFile = pSceneryFile;

            generateStats();
            

        }

        private void generateStats()
        {
            // There are three outcomes: no project, a project whose file is not on disk, or a full
            // report. When FileInfo is null the ?. operator yields null and File.Exists(null)
            // returns false, so a project that was never saved takes the "Please Save" branch
            // rather than throwing.
            if (sceneryFile == null)
                textBox1.Text = "There is no project loaded.";

            else if (!File.Exists(sceneryFile.FileInfo?.FullName))
                textBox1.Text = "Please Save this project before checking statistics";            
            else
            {

                // The header is written before counting so it appears at the top of the report.
                output.AppendLine("Project Name:   " + sceneryFile.FileInfo.Name);
                output.AppendLine("Project Folder: " + sceneryFile.FileInfo.DirectoryName);
                // Integer division truncates, so a 1,500-byte file shows 1Kb and anything under
                // 1,024 bytes shows 0Kb.
                output.AppendLine("File Size:      " + (sceneryFile.FileInfo.Length/1024) + "Kb") ;
                output.AppendLine("");

                //count everything!!!
                getCounts();

                //print it out
                constructReport();

                // Only this branch uses output; the other two branches write their message
                // straight into the text box.
                textBox1.Text = output.ToString();
                
            }


            // Runs on every branch, so keyboard focus starts on the Close button whichever message
            // is shown.
            ActiveControl = close;

        }

        /// <summary>
        /// Walks only the direct children of the scenery file. Types with no case, and children of
        /// non-airport items, are not counted. GenericBuildingANC, GenericBuildingGROUND,
        /// GenericBuildingGROUND2, GenericBuilding, GenericBuildingX, LibraryBuilding and
        /// LibraryBuildingX all feed gnbCount. Trigger, Trigger2 and Trigger3 feed triggerCount,
        /// and Ils, Marker, Dme, Vor and Tacan at this level feed navaidCount.
        /// </summary>
        private void getCounts()
        {
            foreach (SceneryBase item in sceneryFile.Items)
            {
                switch(item.Type)
                {
                    case SceneryObjectType.Beacon:
                        beaconCount++;
                        break;
                    case SceneryObjectType.CustomGroundLine:
                        customGPLIneCount++;
                        break;
                    case SceneryObjectType.CustomGroundPoly:
                        customGPPolyCount++;
                        break;
                    case SceneryObjectType.Effect:
                        effectCount++;
                        break;
                    case SceneryObjectType.ExclusionRectangle:
                        excRectCount++;
                        break;
                    case SceneryObjectType.GenericBuildingANC:
                        gnbCount++;
                        break;
                    case SceneryObjectType.Trigger:
                        triggerCount++;
                        break;
                    case SceneryObjectType.GenericBuildingGROUND:
                        gnbCount++;
                        break;
                    case SceneryObjectType.GuideLine:
                        guideCount++;
                        break;
                    case SceneryObjectType.HelperShape:
                        helperShapeCount++;
                        break;
                    // A top-level Ils counts as a navaid, whereas an Ils inside an airport goes to
                    // ilsCount in processAirport.
                    case SceneryObjectType.Ils:
                        navaidCount++;
                        break;
                    case SceneryObjectType.Image:
                        imageCount++;
                        break;
                    case SceneryObjectType.LibraryObject:
                        libObjCount++;
                        break;
                    case SceneryObjectType.Marker:
                        navaidCount++;
                        break;
                    case SceneryObjectType.Model:
                        modelCount++;
                        break;
                    case SceneryObjectType.LibraryBuildingX:
                        gnbCount++;
                        break;
                    case SceneryObjectType.Dme:
                        navaidCount++;
                        break;
                    case SceneryObjectType.Vor:
                        navaidCount++;
                        break;
                    case SceneryObjectType.LibraryBuilding:
                        gnbCount++;
                        break;
                    case SceneryObjectType.PositionMarker:
                        posMarkerCount++;
                        break;
                    case SceneryObjectType.GenericBuilding:
                        gnbCount++;
                        break;
                    case SceneryObjectType.GenericBuildingX:
                        gnbCount++;
                        break;
                    case SceneryObjectType.TerrainPoly:
                        terrainPolyCount++;
                        break;
                    case SceneryObjectType.TerrainVector:
                        terrainVectorCount++;
                        break;
                    case SceneryObjectType.GenericBuildingGROUND2:
                        gnbCount++;
                        break;
                    case SceneryObjectType.Trigger2:
                        triggerCount++;
                        break;
                    case SceneryObjectType.Tacan:
                        navaidCount++;
                        break;
                    case SceneryObjectType.Waypoint:
                        waypointCount++;
                        break;
                    case SceneryObjectType.Trigger3:
                        triggerCount++;
                        break;
                    case SceneryObjectType.Windsock:
                        windsockCount++;
                        break;
                    case SceneryObjectType.Airport:
                        // Airports flagged SkipCompile are left out entirely: neither the airport
                        // nor anything inside it is counted.
                        if (!item.SkipCompile)
                        {
                            airportCount++;
                            processAirport(item);
                        }
                        break;

                }
            }

        }

        /// <summary>
        /// Looks one level into an airport. Collection types add the number of elements they hold
        /// rather than one, so a TaxiwayPointCollection with 12 points adds 12 to taxipointCount
        /// and nothing for the collection itself. Start and StartNew share startCount. Vor, Ndb and
        /// Tacan share navaidCount with the top-level navaids, and Waypoint shares waypointCount
        /// with top-level waypoints.
        /// </summary>
        private void processAirport(SceneryBase airport)
        {

            foreach (SceneryBase obj in airport.Items)
            {
                switch(obj.Type)
                {

                    case SceneryObjectType.Approach:
                        approachCount++;
                        break;

                    case SceneryObjectType.Apron:
                        apronCount++;
                        break;

                    case SceneryObjectType.FenceBlast:
                        blastFenceCount++;
                        break;

                    case SceneryObjectType.Fence:
                        boundaryFenceCount++;
                        break;

                    case SceneryObjectType.Com:
                        comCount++;
                        break;

                    case SceneryObjectType.Helipad:
                        helipadCount++;
                        break;

                    case SceneryObjectType.Ils:
                        ilsCount++;
                        break;

                    case SceneryObjectType.Jetway:
                        jetwayCount++;
                        break;

                    case SceneryObjectType.Vor:
                        navaidCount++;
                        break;

                    case SceneryObjectType.Runway:
                        runwayCount++;
                        break;

                    case SceneryObjectType.Start:
                        startCount++;
                        break;
                    case SceneryObjectType.StartNew:
                        startCount++;
                        break;
                    case SceneryObjectType.TaxiNameCollection:
                        // obj.Items.Count is added directly, so an empty collection adds 0.
                        taxinameCount += obj.Items.Count;
                        break;
                    case SceneryObjectType.TaxiwayParkingCollection:
                        parkingCount += obj.Items.Count;
                        break;
                    case SceneryObjectType.TaxiwayPathCollection:
                        taxilinkCount += obj.Items.Count;
                        break;
                    case SceneryObjectType.TaxiwayPointCollection:
                        taxipointCount += obj.Items.Count;
                        break;
                    case SceneryObjectType.TaxiwaySignCollection:
                        signCount += obj.Items.Count;
                        break;
                    case SceneryObjectType.Ndb:
                        navaidCount++;
                        break;
                    case SceneryObjectType.Tacan:
                        navaidCount++;
                        break;
                    case SceneryObjectType.Waypoint:
                        waypointCount++;
                        break;
                }
            }
        }

        /// <summary>
        /// Must run after getCounts, since it only reads the counters. The total adds every
        /// counter, so an airport contributes one for itself plus its counted contents, and each
        /// collection contributes its element count.
        /// </summary>
        private void constructReport()
        {
            totalCount = this.airportCount + this.approachCount + this.apronCount + this.imageCount + this.beaconCount +
                this.blastFenceCount + this.boundaryFenceCount + this.comCount + this.customGPLIneCount + this.customGPPolyCount + this.effectCount +
                this.excRectCount + this.gnbCount + this.guideCount + this.helipadCount + this.helperShapeCount +
                this.ilsCount + this.jetwayCount + this.libObjCount + this.modelCount + this.navaidCount + this.parkingCount +
                this.posMarkerCount + this.runwayCount + this.startCount + this.taxinameCount + this.taxilinkCount +
                this.taxipointCount + this.signCount + this.terrainPolyCount + this.terrainVectorCount + this.triggerCount +
                this.waypointCount + this.windsockCount;


            // The custom format "#####" prints no digits for zero, so an empty project shows the
            // label with nothing after it. Values longer than five digits still print in full, so
            // 123456 stays 123456.
            output.AppendLine(String.Format("Total Count:        {0}", totalCount.ToString("#####")));
            output.AppendLine("");

            // Each category line is written only when its count is non-zero, so the blank-zero
            // case of "#####" can only affect the total line. Labels are padded to a fixed width
            // so every number starts at the same character position.
            if (airportCount > 0)
            {
                output.AppendLine(String.Format("Airports:           {0}", airportCount.ToString("#####")));
            }
            if (approachCount > 0)
            {
                output.AppendLine(String.Format("Approaches:         {0}", approachCount.ToString("#####")));
            }
            if (apronCount > 0)
            {
                output.AppendLine(String.Format("Aprons:             {0}", apronCount.ToString("#####")));
            }
            if (imageCount > 0)
            {
                output.AppendLine(String.Format("Background Images:  {0}", imageCount.ToString("#####")));
            }
            if (beaconCount > 0)
            {
                output.AppendLine(String.Format("Beacons:            {0}", beaconCount.ToString("#####")));
            }
            if (blastFenceCount > 0)
            {
                output.AppendLine(String.Format("Blast Fences:       {0}", blastFenceCount.ToString("#####")));
            }
            if (boundaryFenceCount > 0)
            {
                output.AppendLine(String.Format("Boundary Fences:    {0}", boundaryFenceCount.ToString("#####")));
            }
            if (comCount > 0)
            {
                output.AppendLine(String.Format("Comms:              {0}", comCount.ToString("#####")));
            }
            if (customGPLIneCount > 0)
            {
                output.AppendLine(String.Format("Custom GP Lines:    {0}", customGPLIneCount.ToString("#####")));
            }
            if (customGPPolyCount > 0)
            {
                output.AppendLine(String.Format("Custom GP Polys:    {0}", customGPPolyCount.ToString("#####")));
            }
            if (effectCount > 0)
            {
                output.AppendLine(String.Format("Effects:            {0}", effectCount.ToString("#####")));
            }
            if (excRectCount > 0)
            {
                output.AppendLine(String.Format("Exc Rectangles:     {0}", excRectCount.ToString("#####")));
            }
            if (gnbCount > 0)
            {
                // gnbCount merges seven building types, so this line covers library buildings as
                // well as generic ones.
                output.AppendLine(String.Format("Generic Buildings:  {0}", gnbCount.ToString("#####")));
            }
            if (guideCount > 0)
            {
                output.AppendLine(String.Format("Guidelines:         {0}", guideCount.ToString("#####")));
            }
            if (helipadCount > 0)
            {
                output.AppendLine(String.Format("Helipads:           {0}", helipadCount.ToString("#####")));
            }
            if (helperShapeCount > 0)
            {
                output.AppendLine(String.Format("Helper Shapes:      {0}", helperShapeCount.ToString("#####")));
            }
            if (ilsCount > 0)
            {
                // ilsCount holds only ILS found inside airports; top-level ILS are included in the
                // Navaids line instead.
                output.AppendLine(String.Format("ILS:                {0}", ilsCount.ToString("#####")));
            }
            if (jetwayCount > 0)
            {
                output.AppendLine(String.Format("Jetways:            {0}", jetwayCount.ToString("#####")));
            }
            if (libObjCount > 0)
            {
                output.AppendLine(String.Format("Library Objects:    {0}", libObjCount.ToString("#####")));
            }
            if (modelCount > 0)
            {
                output.AppendLine(String.Format("Models:             {0}", modelCount.ToString("#####")));
            }
            if (navaidCount > 0)
            {
                output.AppendLine(String.Format("Navaids:            {0}", navaidCount.ToString("#####")));
            }
            if (parkingCount > 0)
            {
                // Parking, taxi name, link, point and sign figures come from collection sizes, not
                // from counting objects one by one.
                output.AppendLine(String.Format("Parking Spots:      {0}", parkingCount.ToString("#####")));
            }
            if (posMarkerCount > 0)
            {
                output.AppendLine(String.Format("Position Markers:   {0}", posMarkerCount.ToString("#####")));
            }
            if (runwayCount > 0)
            {
                output.AppendLine(String.Format("Runways:            {0}", runwayCount.ToString("#####")));
            }
            if (startCount > 0)
            {
                output.AppendLine(String.Format("Starts:             {0}", startCount.ToString("#####")));
            }
            if (taxinameCount > 0)
            {
                output.AppendLine(String.Format("Taxi Names:         {0}", taxinameCount.ToString("#####")));
            }
            if (taxilinkCount > 0)
            {
                output.AppendLine(String.Format("Taxi Links:         {0}", taxilinkCount.ToString("#####")));
            }
            if (taxipointCount > 0)
            {
                output.AppendLine(String.Format("Taxi Points:        {0}", taxipointCount.ToString("#####")));
            }
            if (signCount > 0)
            {
                output.AppendLine(String.Format("Taxi Signs:         {0}", signCount.ToString("#####")));
            }
            if (terrainPolyCount > 0)
            {
                output.AppendLine(String.Format("Terrain Polys:      {0}", terrainPolyCount.ToString("#####")));
            }
            if (terrainVectorCount > 0)
            {
                output.AppendLine(String.Format("Terrain Vectors:    {0}", terrainVectorCount.ToString("#####")));
            }
            if (triggerCount > 0)
            {
                // triggerCount merges the three trigger types counted in getCounts.
                output.AppendLine(String.Format("Triggers:           {0}", triggerCount.ToString("#####")));
            }
            if (waypointCount > 0)
            {
                output.AppendLine(String.Format("Waypoints:          {0}", waypointCount.ToString("#####")));
            }
            if (windsockCount > 0)
            {
                output.AppendLine(String.Format("Windsocks:          {0}", windsockCount.ToString("#####")));
            }

        }

        /// <summary>
        /// Closing the form ends the modal ShowDialog call in the plugin's Execute, which then
        /// returns NoAction.
        /// </summary>
        private void close_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}

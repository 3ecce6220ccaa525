using AMS.Profile;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.ObjectProperties;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.NetworkInformation;
using System.Reflection;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using UMD.HCIL.Piccolo;
using apocryph.BitmapManip;
using WelnoVex.General;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    /// Provides a simple class for sharing data.
    /// </summary>
    public static partial class U
    {
        /// <summary>
        /// Whether taxi links are drawn with an arrow.
        /// </summary>
        public static bool LinkShowArrow;
        /// <summary>
        /// The line width used to draw taxi links.
        /// </summary>
        public static float LinkLineWidth;
        /// <summary>
        /// Whether taxi links are drawn with their surface.
        /// </summary>
        public static bool LinkShowSurface;

        /// <summary>
        /// Gets the bounding radius of an airport from the centre of the airport.
        /// </summary>
        /// <remarks>For an airport with runways the farthest end of runway is projected and the greatest distance is used.</remarks>
        /// <remarks>Where there are no runways, the <see cref="SceneryObject.Position"/> is used.</remarks>
        /// <param name="airport"><para>The <see cref="Airport"/> be examined.</para></param>
        /// <returns>
        /// The radius in meters of the airport.
        /// </returns>
        public static double AirportBoundingRadius(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "AirportBoundingRadius", LogLevel.Method);

            double airportRadius = 0.0d;
            double minimumRunwayHalfLength = 25;
            if (DefinedUnits.Dimension == DimensionUnits.Meters) minimumRunwayHalfLength = minimumRunwayHalfLength / 3.2808399000448F;
            // Cycle thru the SceneryObjects (should be Runways) and find the range to the farthest end of each runway.
            // Only check runways with half-lengths greater than 'minimumRunwayHalfLength'.
            foreach (SceneryBase sceneryItem in airport.Items)
            {
                if (sceneryItem.Type == SceneryObjectType.Runway)
                {
                    Runway sceneryRunway = (Runway)sceneryItem;
                    double halfLength = sceneryRunway.Length / 2;
                    // User preference may be meters
                    if (DefinedUnits.Dimension == DimensionUnits.Meters) halfLength = halfLength / 3.2808399000448F;
                    // if half-length of the runway is greater than 'minimumRunwayHalfLength'
                    if (halfLength > minimumRunwayHalfLength)
                    {
                        FSPoint runwayEnd = FSMath.TerminalCoordinates(sceneryRunway.Position, halfLength, sceneryRunway.Heading);
                        double distance = FSMath.Distance(airport.Position, runwayEnd);
                        if (distance > airportRadius) airportRadius = distance;
                        // second end of runway
                        runwayEnd = FSMath.TerminalCoordinates(sceneryRunway.Position, halfLength, FSMath.BoxBearing(sceneryRunway.Heading + 180));
                        distance = FSMath.Distance(airport.Position, runwayEnd);
                        if (distance > airportRadius) airportRadius = distance;
                    }
                }
            }
            airportRadius += 2000.0f;
            return airportRadius;

        }
        /// <summary>
        /// Gets the angle in degrees between the specified paths.
        /// </summary>
        /// <remarks><para>The function returns -1 if the two paths do not have a common node.</para>
        /// <para>Paths with a common node will yield an angle between 1.00 and 359.99.</para></remarks>
        /// <param name="syritiaPath1"><para>The first <see cref="SYRITIATaxipath"/> for the comparison.</para></param>
        /// <param name="syritiaPath2"><para>The second <see cref="SYRITIATaxipath"/> for the comparison.</para></param>
        /// <returns>A <see cref="System.Double"/> value representing the angle between the two paths.
        /// </returns>
        public static double AngleBetweenPaths(SYRITIATaxipath syritiaPath1, SYRITIATaxipath syritiaPath2)
        {
            SDELog.LogMethod("SYRITIAUtil", "AngleBetweenPaths", LogLevel.Diagnostic);
			
            // find the common node between the two paths
            SceneryBase commonNode = CommonNode(syritiaPath1, syritiaPath2);
            // paths are not connected
            if (commonNode == null) return -1.0d;
			
            // now get the three coordinates 
            double heading;
			
            FSPoint commonNodePosition = commonNode.Position;
            FSPoint syritiaPath1startPos = ((SceneryBase)((PNode)syritiaPath1.StartNode).Tag).Position;
            FSPoint syritiaPath1endPos = ((SceneryBase)((PNode)syritiaPath1.EndNode).Tag).Position;
			
            FSPoint syritiaPath2startPos = ((SceneryBase)((PNode)syritiaPath2.StartNode).Tag).Position;
            FSPoint syritiaPath2endPos = ((SceneryBase)((PNode)syritiaPath2.EndNode).Tag).Position;
			
            double heading1 = SamePoint(commonNodePosition, syritiaPath1startPos) ? FSMath.Bearing(commonNodePosition, syritiaPath1endPos) : FSMath.Bearing(commonNodePosition, syritiaPath1startPos);
            double heading2 = SamePoint(commonNodePosition, syritiaPath2startPos) ? FSMath.Bearing(commonNodePosition, syritiaPath2endPos) : FSMath.Bearing(commonNodePosition, syritiaPath2startPos);
			
            if (heading2 >= heading1) heading = heading2 - heading1;
            else heading = (heading2 + 360d) - heading1;

            return heading;
        }
        /// <summary>
        /// Checks the runway link data.
        /// </summary>
        /// <remarks>Used after loading airport file to add and orphaned Runway Turn-offs </remarks>
        /// <param name="localPathCollection"><para>The <see cref="TaxiPathCollection"/> of the airport being checked.</para></param>
        /// <param name="airport"><para>The <see cref="Airport"/> being checked.</para></param>
        public static void CheckRunwayLinkData(TaxiPathCollection localPathCollection, Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "CheckRunwayLinkSurfaces", LogLevel.Method);

            int pCount = localPathCollection.Items.Count;
            if (pCount == 0) return;
            for (int index = 0; index < pCount; index++)
            {
                TaxiwayPath path = (TaxiwayPath)localPathCollection.Items[index];
                if (path.PathType == TaxiPathType.Runway)
                {
                    SYRITIATaxipath syritiaPath = (SYRITIATaxipath)path.Tag;
                    Runway runway = PathOnRunway(airport, syritiaPath);
                    if (runway != null)
                    {
                        path.Surface = runway.RunwaySurface;
                        path.RunwayNumber = runway.PrimaryRunwayNumber;
                        path.RunwayDesignator = runway.PrimaryRunwayDesignator;
                    }
                }
            }
        }
        /// <summary>
        /// Checks the taxi designators.
        /// </summary>
        /// <remarks>Taxi taxiways need Ident be in the Group field.
        /// If the Group field is -1, reset it to 0.</remarks>
        /// <param name="pathList"><para>The <see cref="TaxiPathCollection"/> to be checked</para></param>
        public static void CheckTaxiDesignators(TaxiPathCollection pathList)
        {
            SDELog.LogMethod("SYRITIAUtil", "CheckTaxiDesignators", LogLevel.Method);
            // make sure taxi designators are correct.
            int cnt = pathList.Items.Count;
            for (int index = 0; index < cnt; index++)
            {
                TaxiwayPath twPath = (TaxiwayPath)pathList.Items[index];
                if (twPath.PathType != TaxiPathType.Runway && twPath.TaxiNameIndex == -1) twPath.TaxiNameIndex = 0;
            }
        }
        /// <summary>
        /// Cleans the aprons.
        /// </summary>
        /// <remarks>An apron requires at least three points to be an apron.
        /// If there are corss linked strips with three points, this routine will remove them from the FsxObject.</remarks>
        /// <param name="airport"><para>The <see cref="Airport"/> to be cleaned.</para></param>
        public static void CleanAprons(Airport airport)
        {
            // Quick bail if no objects.                       
            if (airport.Items == null) return;
            // Clean as you go.   Not exactly fast but this shouldn't happen often.
            SDELog.LogMethod("SYRITIAUtil", "CleanAprons", LogLevel.Method);
            int cnt = airport.Items.Count;
            // So, do it in reverse order.
            for (int index = cnt - 1; index >= 0; index--)
            {
                SceneryBase sceneryBase = airport.Items[index];
                if (sceneryBase.Type == SceneryObjectType.Apron)
                {
                    Apron sceneryApron = (Apron)sceneryBase;
                    if (sceneryApron.Items.Count < 3)
                    {
                        airport.Items.RemoveAt(index);
                    }
                }
            }
        }
        /// <summary>
        /// Cleans the apron edge lights.
        /// </summary>
        /// <remarks>SYRITIA draws edge lights as polylines. FS models edge lights using pairs of lights- a red and a green light at the ends of a spindle.
        /// Since there are two lights per spindle, port and starboard, a single polyline results in one lightposition being redundant. i.e. the lights
        /// not closest tothe base line of a lightpole.
        /// This method removes the unwanted light positions to leave a valid 'clean' collection of light poles.</remarks>
        /// <param name="lightCollection"><para>The <see cref="ApronEdgeLightCollection"/> object to be cleaned </para></param>
        public static void CleanEdgeLights(ApronEdgeLightCollection lightCollection)
        {
            // Quick bail.
            if (lightCollection.Items == null) return;
            SDELog.LogMethod("SYRITIAUtil", "CleanEdgeLights", LogLevel.Method);
            int pCount = lightCollection.Items.Count;
            for (int index = pCount - 1; index >= 0; index--)
            {
                EdgeLights edgeLights = (EdgeLights)lightCollection.Items[index];
                if (edgeLights.Items.Count < 2)
                {
                    lightCollection.Items.RemoveAt(index);
                }
            }
        }
        /// <summary>
        /// Cleans the fences.
        /// </summary>
        /// <remarks>Removes any fences that have less than two nodes. There must be at least two nodes to have a a FenceLength.</remarks>
        /// <param name="airport"><para>The <see cref="Airport"/> to be cleaned.</para></param>
        public static void CleanFences(Airport airport)
        {
            if (airport == null) return;
            // Quick bail if no objects.                       
            if (airport.Items == null) return;
            // Clean as you go.   Not exactly fast but this shouldn't happen often.
            SDELog.LogMethod("SYRITIAUtil", "CleanFences", LogLevel.Method);
            int cnt = airport.Items.Count;
            // So, do it in reverse order.
            for (int index = cnt - 1; index >= 0; index--)
            {
                SceneryBase sceneryBase = airport.Items[index];
                if (sceneryBase.Type == SceneryObjectType.Fence || sceneryBase.Type == SceneryObjectType.TaxiwayLineFence)
                {
                    Fence sceneryFence = (Fence)sceneryBase;
                    if (sceneryFence.Items.Count < 2)
                    {
                        airport.Items.RemoveAt(index);
                    }
                }
            }
        }
        /// <summary>
        /// Finds a common node in between two SYRITIATaxiPath items.
        /// </summary>
        /// <param name="syritiaPath1"><para>The first node.</para></param>
        /// <param name="syritiaPath2"><para>The second node.</para></param>
        /// <returns>
        /// A <see cref="SceneryBase"/> object that is common between the two <see cref="SYRITIATaxipath"/> objects.
        /// <para>Returns the common node or <see langword="null"/> if the specified paths have no common node.</para>
        /// <para>Note that paths cannot have more than one node in common.</para>
        /// </returns>
        public static SceneryBase CommonNode(SYRITIATaxipath syritiaPath1, SYRITIATaxipath syritiaPath2)
        {
            // if the first path's start node is the same as either of the second paths's nodes
            // then the common node is the first path's start node and this point can be returned
            // as the common node.
            if (SamePoint(syritiaPath1.StartNode, syritiaPath2.StartNode) || SamePoint(syritiaPath1.StartNode, syritiaPath2.EndNode)) return (SceneryBase)((PNode)syritiaPath1.StartNode).Tag;

            // otherwise, if the first path's end node is the same as either of the second paths's nodes
            // then the common node is the first path's end node and this point can be returned
            // as the common node.
            if (SamePoint(syritiaPath1.EndNode, syritiaPath2.StartNode) || SamePoint(syritiaPath1.EndNode, syritiaPath2.EndNode)) return (SceneryBase)((PNode)syritiaPath1.EndNode).Tag;

            // no common node found.
            return null;
        }
        /// <summary>
        /// Creates the orphans runway.
        /// </summary>
        /// <remarks>Orphan ILS at an airport require a runway insert orphan statement.
        /// This method creates the required object.</remarks>
        /// <param name="position"><para>The <see cref="FSPoint"/> position which is the ILS position.</para></param>
        /// <returns>
        /// A <see cref="WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord.Runway" />
        /// object.
        /// </returns>
        public static Runway CreateOrphansRunway(FSPoint position)
        {
            Runway orphanRwy = new Runway
            {
                Heading = 0.0d,
                IsOrphanRunway = true,
                PrimaryRunwayDesignator = RunwayDesignator.None,
                PrimaryRunwayNumber = RunwayNumber.RWY36,
                RunwaySurface = RunwaySurface.Water,
                SecondaryRunwayDesignator = RunwayDesignator.None,
                SecondaryRunwayNumber = RunwayNumber.RWY18,
                Comment = "Rwy For Orphan ILS"
            };

            // Orphaned ILS 
            if (DefinedUnits.Dimension == DimensionUnits.Feet)
            {
                orphanRwy.Width = 3.0d;
                orphanRwy.Length = 3.0d;
            }
            else
            {
                orphanRwy.Width = 10d;
                orphanRwy.Length = 10d;
            }
            orphanRwy.Altitude = 0.0d;
            orphanRwy.PrimaryTakeoff = YesNo.YES;
            orphanRwy.PrimaryLanding = YesNo.YES;
            orphanRwy.SecondaryTakeoff = YesNo.YES;
            orphanRwy.SecondaryLanding = YesNo.YES;
            // Beyond FS airport so that it doesn't interfere with taxinode collision check
            FSPoint newPosition = FSMath.TerminalCoordinates(position, 5000.0d, 0.0d);
            orphanRwy.Position = newPosition;
            orphanRwy.IsOrphanRunway = true;
            orphanRwy.GenerateRunwayID();
            return orphanRwy;
        }
        /// <summary>
        /// Draws the junctions.
        /// </summary>
        /// <remarks>When a node is change, the surfaces connected to the node need to be redrawn</remarks>
        /// <param name="shape"><para>The <see cref="SYRITIAShapeBase"/> which has been changed.</para></param>
        public static void DrawJunctions(SYRITIAShapeBase shape)
        {
            SDELog.LogMethod("MainForm", "processErrors", LogLevel.Diagnostic);
			
            SYRITIATaxiPoint taxipoint = (SYRITIATaxiPoint)shape;
            taxipoint.Surface.Draw(DrawType.Normal);
            foreach (SYRITIATaxipath path in taxipoint.Items)
            {
                if (path.StartNode != taxipoint)
                {
                    SYRITIATaxiPoint startToPath = (SYRITIATaxiPoint)path.StartNode;
                    startToPath.Surface.Draw(DrawType.Normal);
                    continue;
                }
                else if (path.EndNode.ShapeType == ShapeType.TaxiPoint)
                {
                    SYRITIATaxiPoint endToPath = (SYRITIATaxiPoint)path.EndNode;
                    endToPath.Surface.Draw(DrawType.Normal);
                }
            }
        }
        /// <summary>
        /// Draws the start end junctions.
        /// </summary>
        /// <remarks>When a node is change, the surfaces connected to the node need to be redrawn</remarks>
        /// <param name="syritiaPath"><para>An <see cref="SYRITIATaxipath"/> object which has had its points changed.</para></param>

        public static void DrawStartEndJunctions(SYRITIATaxipath syritiaPath)
        {
            SDELog.LogMethod("SYRITIAUtil", "DrawJunctions", LogLevel.Diagnostic);
			
            SYRITIATaxiPoint startTaxiPoint = (SYRITIATaxiPoint)syritiaPath.StartNode;
            startTaxiPoint.Surface.Draw(DrawType.Normal);

            // redraw end if shape is a taxipoint
            if (syritiaPath.EndNode.ShapeType == ShapeType.TaxiPoint)
            {
                SYRITIATaxiPoint endTaxiPoint = (SYRITIATaxiPoint)syritiaPath.EndNode;
                endTaxiPoint.Surface.Draw(DrawType.Normal);
            }
        }
        /// <summary>
        /// Edges the marking pen that is used to draw dash and dotted lines on the taxilanes.
        /// </summary>
        /// <remarks>The <see cref="TaxiwayPath"/> object determines the colour scheme and the <see cref="TaxiPathLine"/> determines the scheme.</remarks>
        /// <param name="pathType"><para>The <see cref="TaxiPathType"/> enumeration for the taxipath.</para></param>
        /// <param name="markingType"><para>The <see cref="TaxiPathLine"/> enumeration for the marking required.</para></param>
        /// <returns>
        /// A <see cref="Pen"/> object which contains the settings for drawing the marking.
        /// </returns>
        public static Pen EdgeMarkingPen(TaxiPathType pathType, TaxiPathLine markingType)
        {
            SDELog.LogMethod("SYRITIAUtil", "EdgeMarkingPen", LogLevel.Diagnostic);
			
            float[] dashValues ={
            10f, 10f
        };
            Pen dashedPen;

            dashedPen = new Pen(Brushes.Yellow, 0.45f);
            if (pathType == TaxiPathType.Taxilane) dashedPen = new Pen(Brushes.White, 0.45f);

            switch (markingType)
            {
                case TaxiPathLine.BrokenBrokenCenter:
					
                    dashedPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom;
                    dashedPen.DashPattern = dashValues;
					
                    break;
                case TaxiPathLine.BrokenSolidCenter:
					
                    break;
                case TaxiPathLine.NoCenter:
					
                    dashedPen.Color = Color.Transparent;
					
                    break;
                case TaxiPathLine.SolidSolidCenter:
					
                    dashedPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;
					
                    break;
            }
            return dashedPen;
        }
        /// <summary>
        /// Fulls the ident exists.
        /// </summary>
        /// <param name="region">The FS region.</param>
        /// <param name="ident">The Ident.</param>
        /// <returns>
        ///   <c>true</c> if the specified ident exists; otherwise, <c>false</c>.
        /// </returns>
        public static bool FullIdentExists(string region, string ident)
        {
            string compositeKey = region + ident;
            bool waypointFound = StockWaypointList.ContainsKey(compositeKey);
            bool navaidFound = StockNavaidList.ContainsKey(compositeKey);
            if (waypointFound || navaidFound) return true;
            return false;
        }
        /// <summary>
        /// Generates the ils frequencies.
        /// </summary>
        /// <returns></returns>
        public static List<string> GenerateIlsFrequencies()
        {
            SDELog.LogMethod("SYRITIAUtil", "GenerateIlsFrequencies");
            double start = 108.1f;
            bool startPattern = false;
            List<string> ilsFrequencyList = new List<string>();
            while (start < 112)
            {
                ilsFrequencyList.Add(start.ToString("###.00"));
                if (startPattern)
                {
                    start += 0.15f;
                }
                else
                {
                    start += 0.05f;
                }
                startPattern = !startPattern;
            }

            return ilsFrequencyList;
        }
        /// <summary>
        /// Gets the node list.
        /// </summary>
        /// <param name="source">The <see cref="SceneryBase"/> source of the <see cref="SceneryObject"/> items.</param>
        /// <returns></returns>
        public static List<SYRITIAShapeBase> GetSyritiaNodeList(SceneryBase source)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetNodeList");
            List<SYRITIAShapeBase> shapes = new List<SYRITIAShapeBase>();
            if (source == null) return shapes;
            foreach (SceneryBase sceneryItem in source.Items)
            {
                if (sceneryItem.Type == SceneryObjectType.Airport)
                {
                    if (sceneryItem.Tag != null)
                    {
                        shapes.Add((SYRITIAShapeBase)sceneryItem.Tag);
                    }
                    foreach (SceneryBase node in sceneryItem.Items)
                    {
                        switch (node.Type)
                        {
                            case SceneryObjectType.Com:
                            case SceneryObjectType.DeleteAirport:
                            case SceneryObjectType.TaxiNameCollection:
                                continue;
                            case SceneryObjectType.Runway:
                                if (node.Tag != null)
                                {
                                    shapes.Add((SYRITIAShapeBase)node.Tag);
                                }
                                foreach (SceneryBase item in node.Items)
                                {
                                    if (item.Tag != null)
                                    {
                                        shapes.Add((SYRITIAShapeBase)item.Tag);
                                    }
                                    if (item.Type == SceneryObjectType.Vor42)
                                    {
                                        Vor vor = (Vor)item;
                                        if (vor.GlideslopePresent)
                                        {
                                            if (vor.Glideslope.Tag != null)
                                            {
                                                shapes.Add((SYRITIAShapeBase)vor.Glideslope.Tag);
                                            }
                                        }
                                        if (vor.DmePresent)
                                        {
                                            if (vor.Dme.Tag != null)
                                            {
                                                shapes.Add((SYRITIAShapeBase)vor.Dme.Tag);
                                            }
                                        }
                                    }
                                }
                                continue;
                            case SceneryObjectType.TaxiwayPointCollection:
                                foreach (SceneryBase item in node.Items)
                                {
                                    if (item.Tag != null)
                                    {
                                        shapes.Add((SYRITIAShapeBase)item.Tag);
                                    }
                                }
                                continue;
                            case SceneryObjectType.TaxiwayParkingCollection:
                                foreach (SceneryBase item in node.Items)
                                {
                                    if (item.Tag != null)
                                    {
                                        shapes.Add((SYRITIAShapeBase)item.Tag);
                                    }
                                }
                                continue;
                            case SceneryObjectType.TaxiwayPathCollection:
                                foreach (SceneryBase item in node.Items)
                                {
                                    if (item.Tag != null)
                                    {
                                        shapes.Add((SYRITIAShapeBase)item.Tag);
                                    }
                                }
                                continue;
                            case SceneryObjectType.TaxiwaySignCollection:
                                foreach (SceneryBase item in node.Items)
                                {
                                    if (item.Tag != null)
                                    {
                                        shapes.Add((SYRITIAShapeBase)item.Tag);
                                    }
                                }
                                continue;

                            case SceneryObjectType.ApronLightCollection:
                                foreach (SceneryBase item in node.Items)
                                {
                                    if (item.Tag != null)
                                    {
                                        shapes.Add((SYRITIAShapeBase)item.Tag);
                                    }
                                }
                                continue;
                            default:
                                if (node.Tag != null)
                                {
                                    shapes.Add((SYRITIAShapeBase)node.Tag);
                                }
                                continue;
                        }
                    }
                    continue;
                }
                if (sceneryItem.Tag != null)
                {
                    shapes.Add((SYRITIAShapeBase)sceneryItem.Tag);
                }
            }
            return shapes;
        }
        /// <summary>
        /// Gets the file info.
        /// </summary>
        /// <param name="airport">The <see cref="SceneryBase"/> airport.</param>
        /// <returns></returns>
        public static System.IO.FileInfo GetAirportFileInfo(Airport airport)
        {
            foreach (FSNameRecord nameRecord in SYRITIAEnvironment.StockAirportList)
            {
                if (nameRecord.Icao == airport.ICAO)
                {
                    return nameRecord.FileData;
                }
            }
            return null;
        }
        /// <summary>
        /// Gets the altitude above airport.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> for the height above.</param>
        /// <param name="heightAgl">The height above airport level in FS units..</param>
        /// <param name="round">if set to <see langword="true"/> to round the the nearest 100ft up.</param>
        /// <returns>The height in relation to the height of the airport</returns>
        public static double GetAltitudeAboveAirport(Airport airport, double heightAgl, bool round)
        {
            double airportAltitude = airport.Altitude;
            if (DefinedUnits.Altitude == AltitudeUnits.Feet)
            {
                airportAltitude = airportAltitude * 3.2808399000448F;
            }
            double altitudeAboveAirport = airportAltitude + heightAgl;
            if (round)
            {
                double roundUp = 100d - (altitudeAboveAirport % 100);
                altitudeAboveAirport += roundUp;
                altitudeAboveAirport = Math.Floor(altitudeAboveAirport);
            }
            if (DefinedUnits.Altitude == AltitudeUnits.Feet)
            {
                altitudeAboveAirport = altitudeAboveAirport / 3.2808399000448F;
            }
            return altitudeAboveAirport;
        }
        /// <summary>
        /// Gets the approach list.
        /// </summary>
        /// <param name="airport">The <see cref="SceneryBase"/> airport.</param>
        /// <returns></returns>
        public static List<Approach> GetApproachList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetApproachList", LogLevel.Diagnostic);
            if (airport == null) return new List<Approach>();
            List<Approach> list = new List<Approach>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Approach)
                {
                    list.Add((Approach)item);
                }
            }
            return list;
        }
        /// <summary>
        /// Gets the apron edge lights.
        /// </summary>
        /// <param name="airport">The <see cref="SceneryBase"/> airport.</param>
        /// <returns></returns>
        public static ApronEdgeLightCollection GetApronEdgeLights(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetApronEdgeLights", LogLevel.Diagnostic);
            if (airport == null) return null;
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.ApronLightCollection)
                {
                    return (ApronEdgeLightCollection)item;
                }
            }
            return null;
        }
        /// <summary>
        /// Gets the apron list.
        /// </summary>
        /// <param name="airport">The <see cref="SceneryBase"/> airport.</param>
        /// <returns></returns>
        public static List<Apron> GetApronList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetApronList", LogLevel.Diagnostic);
            if (airport == null) return new List<Apron>();
            List<Apron> list = new List<Apron>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Apron)
                {
                    list.Add((Apron)item);
                }
            }
            return list;
        }
        /// <summary>
        /// Gets the fence list.
        /// </summary>
        /// <param name="airport">The <see cref="SceneryBase"/> airport.</param>
        /// <returns></returns>
        public static List<Fence> GetFenceList(Airport airport)
        {
            if (airport == null) return new List<Fence>();
            SDELog.LogMethod("SYRITIAUtil", "GetFenceList", LogLevel.Diagnostic);
            List<Fence> fenceList = new List<Fence>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Fence || item.Type == SceneryObjectType.TaxiwayLineFence)
                {
                    fenceList.Add((Fence)item);
                }
            }
            return fenceList;
        }
        /// <summary>
        /// Gets the fix list.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <returns></returns>
        public static List<FSFix> GetFixList(Airport airport)
        {
            List<FSFix> fixList = new List<FSFix>();
            List<Waypoint> waypointList = GetWaypointList(airport);
            FSFix fix;
            foreach (Waypoint waypoint in waypointList)
            {
                fix = new FSFix();
                fix.Type = waypoint.OnAirport ? FixType.TerminalWaypoint : FixType.EnrouteWaypoint;
                fix.Ident = waypoint.WaypointIdent;
                fix.Name = waypoint.Name;
                fix.Region = waypoint.Region;
                fixList.Add(fix);
            }
            List<SceneryBase> navaidList = GetNavaidList(airport);
            foreach (SceneryBase navaid in navaidList)
            {
                fix = new FSFix();
                switch (navaid.Type)
                {
                        // NDB
                    case SceneryObjectType.Ndb:
                        Ndb ndb = (Ndb)navaid;
                        fix.Type = ndb.OnAirport ? FixType.TerminalNdb : FixType.EnrouteNdb;
                        fix.Ident = ndb.Ident;
                        fix.Name = ndb.NdbName;
                        fix.Region = ndb.Region;
                        break;
                    // VOR without valid AirportID
                    case SceneryObjectType.Vor:
                        Vor vor = (Vor)navaid;
                        fix.Type = FixType.EnrouteVor;
                        fix.DmePresent = vor.DmePresent;
                        fix.Ident = vor.Ident;
                        fix.Name = vor.VorName;
                        fix.Region = vor.RegionID;
                        break;
                    // VOR on airport or as part of RWY ILS
                    case SceneryObjectType.Vor42:
                        Vor landingVor = (Vor)navaid;
                        if (landingVor.AirportID == airport.ICAO)
                        {
                            fix.Type = FixType.LandingVor;
                            fix.Ident = landingVor.Ident;
                            fix.Name = landingVor.Name;
                            fix.Region = landingVor.RegionID;
                            break;
                        }
                        continue;
                    default:
                        continue;
                }
                fixList.Add(fix);
            }
            return fixList;
        }
        /// <summary>
        /// Gets the position of the fix from the airport by checking for a waypoint without an Ident or a Region.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns></returns>
        public static FSPoint GetFixPosition(Airport airport, Leg leg)
        {
            string fix = leg.FixIdent.ToUpper();
            if (U.UseRecommendedFix(leg)) fix = leg.RecommendedIdent.ToUpper();
            foreach (Waypoint waypoint in U.GetWaypointList(airport))
            {
                if (waypoint.WaypointIdent.ToUpper() == fix.ToUpper())
                {
                    return waypoint.Position;
                }
            }

            foreach (SceneryBase navaid in U.GetNavaidList(airport))
            {
                switch (navaid.Type)
                {
                    // VOR 32bit - from version 4 sceneries
                    case SceneryObjectType.Vor42:

                        Vor v42 = (Vor)navaid;
                        if (v42.Ident.ToUpper() == fix)
                        {
                            return v42.Position;
                        }
                        break;

                    // VOR 24bit
                    case SceneryObjectType.Vor:
                        Vor v80 = (Vor)navaid;
                        if (v80.Ident.ToUpper() == fix)
                        {
                            return v80.Position;
                        }
                        break;
                    // NDB
                    case SceneryObjectType.Ndb:
                        Ndb ndb = (Ndb)navaid;
                        if (ndb.Ident.ToUpper() == fix)
                        {
                            return ndb.Position;
                        }
                        break;
                }
            }
            if (leg.FixType == FixType.LandingRunway)
            {
                foreach (RunwayData runwayData in GetRunwayList(airport))
                {
                    if (fix == runwayData.RunwayID)
                    {
                        return runwayData.Position;
                    }
                    string runwayAlt = "RW" + runwayData.RunwayID;
                    if (fix == runwayAlt)
                    {
                        return runwayData.Position;
                    }
                }
            }
            // return position 0,0,0 if no fix found
            return new FSPoint();
        }
        /// <summary>
        /// Gets the position of the fix from the airport by checking for a waypoint without an Ident or a Region.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <param name="fix">The fix to be found.</param>
        /// <returns></returns>
        public static FSPoint GetFixPosition(Airport airport, string fix)
        {
            fix = fix.ToUpper();
            foreach (Waypoint waypoint in U.GetWaypointList(airport))
            {
                if (waypoint.WaypointIdent.ToUpper() == fix.ToUpper())
                {
                    return waypoint.Position;
                }
            }

            foreach (SceneryBase navaid in U.GetNavaidList(airport))
            {
                switch (navaid.Type)
                {
                    // VOR 32bit - from version 4 sceneries
                    case SceneryObjectType.Vor42:

                        Vor v42 = (Vor)navaid;
                        if (v42.Ident.ToUpper() == fix)
                        {
                            return v42.Position;
                        }
                        break;

                    // VOR 24bit
                    case SceneryObjectType.Vor:
                        Vor v80 = (Vor)navaid;
                        if (v80.Ident.ToUpper() == fix)
                        {
                            return v80.Position;
                        }
                        break;
                    // NDB
                    case SceneryObjectType.Ndb:
                        Ndb ndb = (Ndb)navaid;
                        if (ndb.Ident.ToUpper() == fix)
                        {
                            return ndb.Position;
                        }
                        break;
                }
            }
            foreach (RunwayData runwayData in GetRunwayList(airport))
            {
                string runwayAlt = "RW" + runwayData.RunwayID;
                if (fix == runwayAlt)
                {
                    return runwayData.Position;
                }
            }
            // return position 0,0,0 if no fix found
            return new FSPoint();
        }
        /// <summary>
        /// Gets the position of the fix from the airport by checking for a waypoint without an Ident or a Region.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <param name="approach">The <see cref="Approach"/> approach.</param>
        /// <returns></returns>
        public static FSPoint GetFixPosition(Airport airport, Approach approach)
        {
            string fix = approach.FixIdent.ToUpper();
            foreach (Waypoint waypoint in U.GetWaypointList(airport))
            {
                if (waypoint.WaypointIdent.ToUpper() == fix.ToUpper())
                {
                    return waypoint.Position;
                }
            }

            foreach (SceneryBase navaid in U.GetNavaidList(airport))
            {
                switch (navaid.Type)
                {
                    // VOR 32bit - from version 4 sceneries
                    case SceneryObjectType.Vor42:

                        Vor v42 = (Vor)navaid;
                        if (v42.Ident.ToUpper() == fix)
                        {
                            return v42.Position;
                        }
                        break;

                    // VOR 24bit
                    case SceneryObjectType.Vor:
                        Vor v80 = (Vor)navaid;
                        if (v80.Ident.ToUpper() == fix)
                        {
                            return v80.Position;
                        }
                        break;
                    // NDB
                    case SceneryObjectType.Ndb:
                        Ndb ndb = (Ndb)navaid;
                        if (ndb.Ident.ToUpper() == fix)
                        {
                            return ndb.Position;
                        }
                        break;
                }
            }
            // return position 0,0,0 if no fix found
            return new FSPoint();
        }
        /// <summary>
        /// Gets the gnb file.
        /// </summary>
        /// <remarks>GNB files can have two formats:
        /// SceneryObject, LibraryObject and Model with the GNB name when the file wasn't renamed by SYRITIA (Not sure why these were created).
        /// SceneryObject with Databse name when the file has been save by SYRITIA.
        /// This routine captures the underlying Database name in the file.</remarks>
        /// <param name="buildingID"><para>The building ID represented by the GNB.</para> </param>
        /// <returns>Return with the database structure name.</returns>
        public static string GetGnbDatabaseName(string buildingID)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetGnbDatabaseName", LogLevel.Method);
            if (buildingID == null || buildingID.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
            {
                return string.Empty;
            }
            string docPath = FSEnvironment.VersionFolder + "\\GenericBuildings\\{" + buildingID + "}.gnb";
            if (File.Exists(docPath))
            {
                SceneryObject sceneryObject;
                using (FileStream fileStream = File.OpenRead(docPath))
                {
                    BinaryFormatter binaryFormatter = new BinaryFormatter();
                    sceneryObject = (SceneryObject)binaryFormatter.Deserialize(fileStream);
                }
                return sceneryObject.DatabaseName;
            }
            else
            {
                return string.Empty;
            }
        }
        /// <summary>
        /// Gets the jetway list.
        /// </summary>
        /// <param name="airport">The <see cref="SceneryBase"/> airport.</param>
        /// <returns></returns>
        public static List<Jetway> GetJetwayList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetJetwayList", LogLevel.Diagnostic);
            if (airport == null) return new List<Jetway>();
            List<Jetway> list = new List<Jetway>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Jetway)
                {
                    list.Add((Jetway)item);
                }
            }
            return list;
        }
        /// <summary>
        /// Gets the library object list.
        /// </summary>
        /// <param name="source">The <see cref="SceneryBase"/> source.</param>
        /// <returns></returns>
        public static List<SceneryObject> GetLibraryObjectList(SceneryBase source)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetLibraryObjectList", LogLevel.Diagnostic);
            if (source == null) return new List<SceneryObject>();
            List<SceneryObject> list = new List<SceneryObject>();
            foreach (SceneryBase item in source.Items)
            {
                if (item.Type == SceneryObjectType.LibraryObject && item.LockStatus != LockStatus.Deleted)
                {
                    list.Add((SceneryObject)item);
                }
            }

            return list;
        }
        /// <summary>
        /// Gets the magnetic variation for the position supplied.
        /// </summary>
        /// <param name="point">The <see cref="FSPoint"/> for which the magnetic variation is required.</param>
        /// <returns>A <see cref="System.Double"/> value representing the magnetic variation for the supplied position.</returns>
        public static double GetMagVar(FSPoint point)
        {
            double mag = 0.0d;
            double minDist = 999999999;

            FSPoint fsPoint = new FSPoint();
            FSMagVar fsMag = new FSMagVar();

            foreach (byte[] bytes in StockFixList)
            {
                int recordType = BitConverter.ToInt16(bytes, 0);
                if (recordType == (int)FsAirRecord.Waypoint)
                {
                    fsPoint.Longitude.Bgl = BitConverter.ToInt32(bytes, 8);
                    fsPoint.Latitude.Bgl = BitConverter.ToInt32(bytes, 12);
                    fsMag.Bgl = BitConverter.ToSingle(bytes, 16);

                    double dist = FSMath.Distance(fsPoint, point);
                    if (dist < 5000)
                    {
                        return fsMag.Degrees;
                    }
                    if (dist < minDist)
                    {
                        minDist = dist;
                        mag = fsMag.Degrees;
                    }
                }
            }
            return mag;
        }

        /// <summary>
        /// Gets the model list.
        /// </summary>
        /// <param name="airport">The <see cref="SceneryBase"/> airport.</param>
        public static List<Model> GetModelList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetModelList", LogLevel.Diagnostic);
            if (airport == null) return new List<Model>();
            List<Model> list = new List<Model>();
            foreach (SceneryBase item in airport.Parent.Items)
            {
                if (item.Type == SceneryObjectType.Model)
                {
                    list.Add((Model)item);
                }
            }
            return list;
        }
        /// <summary>
        /// Gets the navaid list from sceneries with a matching AirportID.
        /// </summary>
        /// <param name="airport">The <see cref="SceneryBase"/> airport.</param>
        /// <value>The navaid list.</value>

        public static List<SceneryBase> GetNavaidList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetNavaidList", LogLevel.Method);
			
            // return an empty list if no airport
            if (airport == null || airport.Parent == null) return new List<SceneryBase>();
			
            List<SceneryBase> localList = new List<SceneryBase>();
			
            SceneryBase parent = airport.Parent;
			
            foreach (SceneryBase item in parent.Items)
            {
                switch (item.Type)
                {
                    case SceneryObjectType.LocalizerGlideslope:
						
                        localList.Add(item);
						
                        break;
                    case SceneryObjectType.Vor42:
						
                        localList.Add(item);
						
                        break;
                    case SceneryObjectType.Dme:
						
                        localList.Add(item);
						
                        break;
                    case SceneryObjectType.Ndb:
						
                        localList.Add(item);
						
                        break;
                    case SceneryObjectType.Vor:
						
                        localList.Add(item);
						
                        break;
                    case SceneryObjectType.Glideslope:
						
                        break;
                    case SceneryObjectType.Marker:
						
                        break;
                }
            }
			
            foreach (SceneryBase item in airport.Items)
            {
                switch (item.Type)
                {
                    case SceneryObjectType.LocalizerGlideslope:
						
                        localList.Add(item);
						
                        break;
                    case SceneryObjectType.Vor42:
						
                        localList.Add(item);
						
                        break;
                    case SceneryObjectType.Dme:
						
                        localList.Add(item);
						
                        break;
                    case SceneryObjectType.Ndb:
						
                        localList.Add(item);
						
                        break;
                    case SceneryObjectType.Vor:
						
                        localList.Add(item);
						
                        break;
                    // orphan ILS as part of Runway
                    case SceneryObjectType.Runway:
						
                        foreach (SceneryBase rwyItem in item.Items)
                        {
                            if (rwyItem.Type == SceneryObjectType.Vor42)
                            {
                                localList.Add(rwyItem);
                            }
                        }
						
                        break;
                    case SceneryObjectType.Glideslope:
						
                        break;
                    case SceneryObjectType.Marker:
						
                        break;
                }
            }
            return localList;
        }
        /// <summary>
        /// Gets the orphan runway.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <returns></returns>
        public static Runway GetOrphanRunway(Airport airport)
        {
            List<RunwayData> runways = GetRunwayList(airport);
            double maxLength = 10;
            if (DefinedUnits.Dimension == DimensionUnits.Meters) maxLength = maxLength * 3.2808399000448F;

            foreach (RunwayData data in runways)
            {
                Runway runway = data.Runway;
                if (runway.Length < maxLength && runway.Width < maxLength && runway.SecondaryRunwayNumber == RunwayNumber.RWY18 && runway.RunwaySurface == RunwaySurface.Water)
                {
                    if (runway.SecondaryRunwayDesignator == RunwayDesignator.DASH || runway.SecondaryRunwayDesignator == RunwayDesignator.None)
                    {
                        // we have an orphaned ILS runway
                        return data.Runway;
                    }
                }
            }

            // if we didn't find an runway of the correct type, create one
            Runway orphanRunway = CreateOrphansRunway(airport.Position);
            orphanRunway.Parent = airport;
            airport.Items.Add(orphanRunway);
            return orphanRunway;

        }
        /// <summary>
        /// Gets a random number between two parameters.
        /// </summary>
        /// <param name="min"><para>Minimum value</para></param>
        /// <param name="max"><para>Maximum value</para></param>
        /// <returns>
        /// A random number
        /// </returns>
        public static int GetRandom(int min, int max)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetRandom", LogLevel.Diagnostic);
            Random rnd = new Random();
            return rnd.Next(min, max);
        }
        /// <summary>
        /// Gets the required fix idents from the instrument approaches of the selected airport.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <returns></returns>
        public static List<FSFixIdent> GetRequiredFixList(Airport airport)
        {
            List<FSFixIdent> identList = new List<FSFixIdent>();
            FSFixIdent fixIdent = new FSFixIdent();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Approach)
                {
                    Approach approach = (Approach)item;
                    fixIdent.Region = approach.Region;
                    fixIdent.Ident = approach.FixIdent;
                    addFixIdent2List(fixIdent, identList);
                    foreach (SceneryBase pItem in approach.Items)
                    {
                        switch (pItem.Type)
                        {
                            case SceneryObjectType.FinalLeg:
								
                                Leg approachLeg1 = (Leg)pItem;
                                processLeg(fixIdent, identList, approachLeg1);
								
                                break;
                            case SceneryObjectType.MissedLeg:
								
                                Leg approachLeg2 = (Leg)pItem;
                                processLeg(fixIdent, identList, approachLeg2);
								
                                break;
                            case SceneryObjectType.Transition:
								
                                Transition transition = (Transition)pItem;
								
                                foreach (SceneryBase transitionLeg in transition.Items)
                                {
                                    switch (transitionLeg.Type)
                                    {
                                        case SceneryObjectType.DmeArc:
											
                                            DMEArc dmeArc = (DMEArc)transitionLeg;
                                            fixIdent.Ident = dmeArc.Ident;
                                            fixIdent.Region = dmeArc.Region;
                                            addFixIdent2List(fixIdent, identList);
											
                                            break;
                                        case SceneryObjectType.Leg:
											
                                            Leg transitionProcessLeg = (Leg)transitionLeg;
                                            processLeg(fixIdent, identList, transitionProcessLeg);
											
                                            break;
                                    }
                                }
								
                                break;
                        }
                    }
                }
            }
            return identList;
        }
        /// <summary>
        /// Gets the magnetic heading of a specified runway at a selected airport.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <param name="number">The number.</param>
        /// <param name="designator">The designator.</param>
        /// <returns></returns>
        public static double GetRunwayHeading(Airport airport, RunwayNumber number, RunwayDesignator designator)
        {
            List<RunwayData> runways = GetRunwayList(airport);
            foreach (RunwayData runway in runways)
            {
                if (runway.RunwayNumber == number && runway.RunwayDesignator == designator)
                {
                    return Math.Round(runway.Heading, 6);
                }
            }
            return 0.0d;
        }
        /// <summary>
        /// Gets the runway list.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <returns></returns>
        public static List<RunwayData> GetRunwayList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetRunwayList", LogLevel.Diagnostic);
            List<RunwayData> runways = new List<RunwayData>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Runway)
                {
                    Runway runway = (Runway)item;
                    double distanceInFeet = runway.Length / 2;
                    if (DefinedUnits.Dimension == DimensionUnits.Meters)
                        distanceInFeet = distanceInFeet / 3.2808399000448F;
                    RunwayData rd = new RunwayData
                    {
                        RunwayID = runway.PrimaryRunwayID,
                        RunwayDesignator = runway.PrimaryRunwayDesignator,
                        RunwayNumber = runway.PrimaryRunwayNumber,
                        RunwayEnd = RunwayEnd.Primary,
                        Heading = runway.Heading,
                        Length = { Value = runway.Length },
                        Position = FSMath.TerminalCoordinates(runway.Position, distanceInFeet, FSMath.BoxBearing(runway.Heading + 180)),
                        Runway = runway,
                        RunwayClosed = runway.PrimaryTakeoff == YesNo.CLOSED
                    };
                    if (rd.RunwayClosed)
                    {
                        rd.RunwayClosed = true;
                    }
                    else
                    {
                        rd.RunwayClosed = false;
                    }
                    runways.Add(rd);
                    RunwayData rd2 = new RunwayData
                    {
                        RunwayID = runway.SecondaryRunwayID,
                        RunwayDesignator = runway.SecondaryRunwayDesignator,
                        RunwayNumber = runway.SecondaryRunwayNumber,
                        RunwayEnd = RunwayEnd.Secondary,
                        Heading = runway.Heading - 180,
                    };

                    if (rd2.Heading < 0)
                    {
                        rd2.Heading += 360;
                    }
                    rd2.Length.Value = runway.Length;
                    rd2.Position = FSMath.TerminalCoordinates(runway.Position, distanceInFeet, runway.Heading);
                    rd2.Runway = runway;
                    if (runway.SecondaryTakeoff == YesNo.CLOSED)
                    {
                        rd2.RunwayClosed = true;
                    }
                    else
                    {
                        rd2.RunwayClosed = false;
                    }
                    runways.Add(rd2);
                }
            }
            return runways;
        }
        /// <summary>
        /// Gets the scenery object list.
        /// </summary>
        /// <remarks>This routine is a convenience function to return scenery objects from a <see cref="SceneryObject"/> entry. </remarks>
        /// <param name="source">The <see cref="SceneryBase"/> source.</param>
        /// <returns>Returns a <see cref="List{SceneryObject}"/> list are sub-objects of the source.</returns>
        public static List<SceneryObject> GetSceneryObjectList(SceneryBase source)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetSceneryObjectList", LogLevel.Diagnostic);
            if (source == null) return new List<SceneryObject>();
            List<SceneryObject> list = new List<SceneryObject>();
            foreach (SceneryBase sb in source.Items)
            {
                if (sb.Type == SceneryObjectType.LibraryObject || sb.Type == SceneryObjectType.Windsock || sb.Type == SceneryObjectType.Gnb || sb.Type == SceneryObjectType.Tnb || sb.Type == SceneryObjectType.Anb || sb.Type == SceneryObjectType.Wnb)
                {
                    if (sb.LockStatus != LockStatus.Deleted)
                    {
                        list.Add((SceneryObject)sb);
                    }
                }
            }

            return list;
        }
        /// <summary>
        /// Gets the start list.
        /// </summary>
        /// <remarks>This routine is a convenience function to return start objects from an <see cref="Airport"/> entry. </remarks>
        /// <param name="airport">The <see cref="SceneryBase"/> parent object.</param>
        /// <returns></returns>
        public static List<Start> GetStartList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetStartList", LogLevel.Diagnostic);
            if (airport == null) return new List<Start>();
            List<Start> list = new List<Start>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Start)
                {
                    list.Add((Start)item);
                }
            }
            return list;
        }
        /// <summary>
        /// Gets the stock fixes (Waypoints, NDBs, VORs etc</summary>
        /// <param name="testAirport">The parent of the flat-file fix. This object provides its Lat/Lon and allows the flat-file entry to be positioned on the airport.</param>
        /// <returns>A complete <see cref="System.Collections.Generic.List{SceneryBase}"/> of the flat-file definitions of navaids and waypoints.</returns>
        public static Dictionary<string, SceneryBase> GetStockFixes(Airport testAirport)
        {
            // Note that this method requires a parent object prior to construction.

            Dictionary<string, SceneryBase> localList = new Dictionary<string, SceneryBase>();

            FSPoint fsPoint = new FSPoint();
            string stockAirportFile = string.Empty;

            foreach (FSNameRecord nameRecord in SYRITIAEnvironment.StockAirportList)
            {
                if (nameRecord.Icao == testAirport.ICAO)
                {
                    stockAirportFile = nameRecord.FileData.FullName;
                    break;
                }
            }
            Airport sourceAirport;
            if (stockAirportFile != string.Empty)
            {
                SceneryFile sceneryFile = new SceneryFile(stockAirportFile, FileType.FSX);
                sceneryFile.Decompile(DecompileType.Full);
                sourceAirport = sceneryFile.GetSingleAirport(testAirport.ICAO);
            }
            else
            {
                sourceAirport = testAirport;
            }

            foreach (byte[] bytes in StockFixList)
            {
                int recordType = BitConverter.ToInt16(bytes, 0);
                switch (recordType)
                {
                    case (int)FsAirRecord.Vor:

                        fsPoint.Longitude.Bgl = BitConverter.ToInt32(bytes, 8);
                        fsPoint.Latitude.Bgl = BitConverter.ToInt32(bytes, 12);
                        double dist = FSMath.Distance(fsPoint, sourceAirport.Position);
                        if (dist <= 111120)
                        {
                            Vor vor = new Vor();
                            vor.Decompile(bytes);
                            if (vor.StockLocation == null) vor.StockLocation = new FSPoint();
                            vor.StockLocation.Latitude.Decimal = fsPoint.Latitude.Decimal;
                            vor.StockLocation.Longitude.Decimal = fsPoint.Longitude.Decimal;
                            if (vor.VorType == VorType.NAV)
                            {
                                if (dist <= 46300) // Only within 46300 meters of the airport- for ILS subsitution
                                {
                                    // only  add if not a duplicate
                                    if (!localList.ContainsKey(vor.Key))
                                    {
                                        vor.IsStock = true;
                                        vor.Type = SceneryObjectType.Vor42;
                                        vor.LockStatus = LockStatus.Locked;
                                        localList.Add(vor.Key, vor);
                                    }
                                }
                            }
                            else
                            {
                                // only  add if not a duplicate
                                if (!localList.ContainsKey(vor.Key))
                                {
                                    vor.IsStock = true;
                                    vor.Type = SceneryObjectType.Vor;
                                    vor.LockStatus = LockStatus.Locked;
                                    localList.Add(vor.Key, vor);
                                }
                            }
                        }
                        break;

                    case (int)FsAirRecord.Ndb:

                        fsPoint.Longitude.Bgl = BitConverter.ToInt32(bytes, 12);
                        fsPoint.Latitude.Bgl = BitConverter.ToInt32(bytes, 16);
                        dist = FSMath.Distance(fsPoint, sourceAirport.Position);
                        if (dist <= 111120)
                        {
                            Ndb ndb = new Ndb();
                            ndb.Decompile(bytes);
                            if (ndb.StockLocation == null) ndb.StockLocation = new FSPoint();
                            ndb.StockLocation.Latitude.Decimal = fsPoint.Latitude.Decimal;
                            ndb.StockLocation.Longitude.Decimal = fsPoint.Longitude.Decimal;
                            // only  add if not a duplicate
                            if (!localList.ContainsKey(ndb.Key))
                            {
                                ndb.IsStock = true;
                                ndb.LockStatus = LockStatus.Locked;
                                localList.Add(ndb.Key, ndb);
                            }
                        }
                        break;

                    case (int)FsAirRecord.Marker:

                        fsPoint.Longitude.Bgl = BitConverter.ToInt32(bytes, 8);
                        fsPoint.Latitude.Bgl = BitConverter.ToInt32(bytes, 12);
                        dist = FSMath.Distance(fsPoint, sourceAirport.Position);
                        if (dist <= 18200) // Only within 18200 meters of the airport position
                        {
                            Marker marker = new Marker();
                            marker.Decompile(bytes);
                            // only  add if not a duplicate
                            if (!localList.ContainsKey(marker.Key))
                            {
                                marker.IsStock = true;
                                marker.LockStatus = LockStatus.Locked;
                                localList.Add(marker.Key, marker);
                            }
                        }
                        break;
                    case (int)FsAirRecord.Waypoint:
                        fsPoint.Longitude.Bgl = BitConverter.ToInt32(bytes, 8);
                        fsPoint.Latitude.Bgl = BitConverter.ToInt32(bytes, 12);
                        dist = FSMath.Distance(fsPoint, sourceAirport.Position);
                        if (dist <= 111120)
                        {
                            Waypoint wpt = new Waypoint();
                            wpt.Decompile(bytes);
                            if (wpt.StockLocation == null) wpt.StockLocation = new FSPoint();
                            wpt.StockLocation.Latitude.Decimal = fsPoint.Latitude.Decimal;
                            wpt.StockLocation.Longitude.Decimal = fsPoint.Longitude.Decimal;
                            // only  add if not a duplicate
                            if (!localList.ContainsKey(wpt.Key))
                            {
                                wpt.IsStock = true;
                                wpt.Name = "Route Waypoint";
                                wpt.Comment = "Route Waypoint";
                                wpt.LockStatus = LockStatus.Locked;
                                localList.Add(wpt.Key, wpt);
                            }
                        }
                        break;
                }
            }
            // check for flat-file/airport duplicates
            foreach (SceneryBase betterBase in sourceAirport.Items)
            {
                if (betterBase.Type == SceneryObjectType.Runway)
                {
                    foreach (SceneryBase staticBase in betterBase.Items)
                    {
                        if (staticBase.Type == SceneryObjectType.Vor42)
                        {
                            Vor vor = (Vor)staticBase;
                            if (!localList.ContainsKey(vor.Key))
                            {
                                staticBase.IsStock = true;
                                staticBase.LockStatus = LockStatus.Locked;
                                localList.Add(vor.Key, staticBase);
                            }
                        }
                    }
                }

                if (betterBase.Type == SceneryObjectType.Ndb)
                {
                    Ndb ndb = (Ndb)betterBase;
                    if (!localList.ContainsKey(ndb.Key))
                    {
                        betterBase.IsStock = true;
                        betterBase.LockStatus = LockStatus.Locked;
                        localList.Add(ndb.Key, betterBase);
                    }
                }

                if (betterBase.Type == SceneryObjectType.Vor)
                {
                    Vor vor = (Vor)betterBase;
                    if (!localList.ContainsKey(vor.Key))
                    {
                        betterBase.IsStock = true;
                        betterBase.LockStatus = LockStatus.Locked;
                        localList.Add(vor.Key, betterBase);
                    }
                }
                // Terminal Waypoints
                if (betterBase.Type == SceneryObjectType.Waypoint)
                {
                    Waypoint waypoint = (Waypoint)betterBase;
                    if (!localList.ContainsKey(waypoint.Key))
                    {
                        betterBase.IsStock = true;
                        betterBase.LockStatus = LockStatus.Locked;
                        betterBase.Name = "Terminal Waypoint";
                        betterBase.Comment = "Terminal Waypoint";
                        localList.Add(waypoint.Key, betterBase);
                    }
                }
            }
            
            return localList;

        }
        public static List<TaxiwaySign> GetTaxiSignList(Airport airport)
        {
            if (airport == null) return new List<TaxiwaySign>();
            List<TaxiwaySign> list = new List<TaxiwaySign>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.TaxiwaySignCollection)
                {
                    foreach (SceneryBase newSign in item.Items)
                    {
                        var sign = (TaxiwaySign)newSign;
                        bool signExists = false;
                        foreach (TaxiwaySign existingSign in list)
                        {
                            if (existingSign.IsDuplicateOf(sign))
                            {
                                signExists = true;
                                break;
                            }
                        }
                        if (!signExists) list.Add((TaxiwaySign)newSign);
                    }
                    return list;
                }
            }
            return list;
        }



        /// <summary>
        /// Gets the terminal NDB list.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <returns></returns>
        public static List<Ndb> GetTerminalNdbList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetTerminalNdbList", LogLevel.Diagnostic);
            if (airport == null) return new List<Ndb>();
            List<Ndb> list = new List<Ndb>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Ndb)
                {
                    list.Add((Ndb)item);
                }
            }
            return list;
        }
        /// <summary>
        /// Gets the terminal VOR list.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <returns></returns>
        public static List<Vor> GetTerminalVorList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetTerminalVorList", LogLevel.Diagnostic);
            if (airport == null) return new List<Vor>();
            List<Vor> list = new List<Vor>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Vor)
                {
                    list.Add((Vor)item);
                }
            }
            return list;
        }
        /// <summary>
        /// Gets the terminal waypoint list.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <returns></returns>
        public static List<Waypoint> GetTerminalWaypointList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetTerminalWaypointList", LogLevel.Diagnostic);
            if (airport == null) return new List<Waypoint>();
            List<Waypoint> list = new List<Waypoint>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Waypoint)
                {
                    list.Add((Waypoint)item);
                }
            }
            return list;
        }
        /// <summary>
        /// Gets the user model list.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        public static void GetUserModelList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetUserModelList");

            List<FSLibraryObjectRecord> list = new List<FSLibraryObjectRecord>();
            foreach (Model model in GetModelList(airport))
            {
                FSLibraryObjectRecord libraryObjectRecord = new FSLibraryObjectRecord
                {
                    Category = "User Model",
                    GUID = model.Guid,
                    Library = "User Model",
                    LibraryObjectType = LibraryObjectType.Default,
                    Name = model.Name,
                    X = (double)model.X,
                    Y = (double)model.Y
                };
                list.Add(libraryObjectRecord);
            }
            userModelList = list;
        }

        /// <summary>
        /// Gets the waypoint list.
        /// </summary>
        /// <param name="airport">The <see cref="Airport"/> airport.</param>
        /// <returns></returns>
        public static List<Waypoint> GetWaypointList(Airport airport)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetWaypointList", LogLevel.Diagnostic);
            if (airport == null) return new List<Waypoint>();
            List<Waypoint> list = new List<Waypoint>();
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Waypoint)
                {
                    list.Add((Waypoint)item);
                }
            }
            // added to accommodate FSX and v5 SBuilt waypoints posisioned in the scenery
            // and not necessarily in the Airport object.
            foreach (SceneryBase item in airport.Parent.Items)
            {
                if (item.Type == SceneryObjectType.Waypoint)
                {
                    list.Add((Waypoint)item);
                }
            }
            return list;
        }
        /// <summary>
        /// Gets the windsock list.
        /// </summary>
        /// <param name="source">The source <see cref="SceneryBase"/> source.</param>
        /// <returns></returns>
        public static List<SceneryObject> GetWindsockList(SceneryBase source)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetWindsockList", LogLevel.Diagnostic);
            if (source == null) return new List<SceneryObject>();
            List<SceneryObject> list = new List<SceneryObject>();
            foreach (SceneryBase item in source.Items)
            {
                if (item.Type == SceneryObjectType.Windsock && item.LockStatus != LockStatus.Deleted)
                {
                    list.Add((SceneryObject)item);
                }
            }
            return list;
        }
        /// <summary>
        /// Gnbs the in database.
        /// </summary>
        /// <param name="buildingID">The building ID represented by the GNB.</param>
        /// <returns></returns>
        public static bool GnbInDatabase(string buildingID)
        {
            SDELog.LogMethod("SYRITIAUtil", "GnbInDatabase", LogLevel.Method);
            string docPath = FSEnvironment.VersionFolder + "\\GenericBuildings\\{" + buildingID + "}.gnb";
            return File.Exists(docPath);
        }
        /// <summary>
        /// Halds the short limit error.
        /// </summary>
        /// <param name="point">The <see cref="TaxiwayPoint"/> point.</param>
        /// <param name="runway">The <see cref="Runway"/> runway.</param>
        /// <returns></returns>
        public static bool HoldShortLimitError(TaxiwayPoint point, Runway runway)
        {
            SDELog.LogMethod("SYRITIAUtil", "HoldShortLimitError", LogLevel.Diagnostic);
            double runwayWidth = runway.Width / 2;
            double lengthInFeet = runway.Length / 2;
            // Turn into meters
            if (DefinedUnits.Dimension == DimensionUnits.Meters)
            {
                lengthInFeet = lengthInFeet / 3.2808399000448F;
                runwayWidth = runwayWidth / 3.2808399000448F;
            }
            runwayWidth = runwayWidth + 68.6f;
            double reverseHeading = runway.Heading - 180;
            if (reverseHeading < 0) reverseHeading = reverseHeading + 360;
            FSPoint startPoint = FSMath.TerminalCoordinates(runway.Position, lengthInFeet, reverseHeading);
            FSPoint endPoint = FSMath.TerminalCoordinates(runway.Position, lengthInFeet, runway.Heading);

            FSDimension distance = point.Distance(startPoint);
            double dist1 = distance.Meters;
            double bearing1 = FSMath.Bearing(startPoint, point.Position);
            double angle1 = Math.Abs(runway.Heading - bearing1);
            if (angle1 > 180) angle1 = 360 - angle1;
            // not worried about the near 90 as it will be hidden by lighting.
            if (angle1 >= 90)
            {
                FSDimension distance3 = point.Distance(startPoint);

                double dist3 = distance3.Meters;
                return dist3 > (runwayWidth);
            }
            angle1 = FSConvert.DegreesToRadians(angle1);
            if ((dist1 * Math.Cos(angle1)) > (lengthInFeet * 2))
            {
                return point.Distance(endPoint).Meters > runwayWidth;
            }
            double dist2 = dist1 * Math.Sin(angle1);
            return dist2 > runwayWidth;
        }
        /// <summary>
        /// Inserts the point in path.
        /// </summary>
        /// <param name="point">The <see cref="SYRITIATaxiPoint"/> point.</param>
        /// <param name="path">The <see cref="SYRITIATaxipath"/> path.</param>
        /// <param name="allowedOffset">The allowed offset.</param>
        /// <returns></returns>
        public static FSPoint InsertPointInPath(SYRITIATaxiPoint point, SYRITIATaxipath path, double allowedOffset)
        {
            SDELog.LogMethod("SYRITIAUtil", "InsertPointInPath", LogLevel.Method);
            SceneryBase pathStart = path.StartNode.SceneryObject;
            SceneryBase pathEnd = path.EndNode.SceneryObject;
            SceneryBase testPoint = point.SceneryObject;

            // compute the distance from the start node to the third node using spherical law of cosines
            FSDimension fsDistance = pathStart.Distance(testPoint.Position);
            double distance = fsDistance.Meters;

            // find bearing between path start and end points
            double pathBearing1 = FSMath.Bearing(pathStart.Position, pathEnd.Position);

            // find angle from path to 3rd point
            double angle = Math.Abs(FSMath.AngleBetweenVectors(testPoint.Position, pathStart.Position, pathEnd.Position));
            if (angle > 90) return null;

            // convert angle to radians for computation
            angle = FSConvert.DegreesToRadians(angle);

            double pathDistance = pathStart.Distance(pathEnd.Position).Meters;

            double distanceX = distance * Math.Sin(angle);
            double distanceY = distance * Math.Cos(angle);

            // if distance is greater than path distance, don't both with calcs.
            if (pathDistance < distanceY || distanceX > allowedOffset) return null;
            // right angled triangle calcs
            FSPoint insertPoint = FSMath.TerminalCoordinates(pathStart.Position, distanceY, pathBearing1);
            return insertPoint;
        }
        /// <summary>
        /// Captures the molded jetways which do not have positions stored aganist a valid TaxiwayParking parkingNumber in an <see cref="Airport"/> items arguement.
        /// </summary>
        /// <param name="jetway"><para>The <see cref="Jetway"/> object to be tested</para></param>
        /// <returns>Returns <see langword="true"/> if the jetway positions cannot be paired to a parking position.
        /// <para>Returns <see langword="false"/> if the jetway can be paired to a parking position.</para></returns>
        public static bool IsOrphanJetway(Jetway jetway)
        {
            bool retVal = true;

            // First test if the jetway is linked to a valid parking number
            Airport parentAirport = (Airport)jetway.Parent;
            TaxiParkingCollection parkingCollection = new TaxiParkingCollection();
            foreach (SceneryBase item in parentAirport.Items)
            {
                if (item.Type == SceneryObjectType.TaxiwayParkingCollection)
                {
                    parkingCollection = (TaxiParkingCollection)item;
                }
            }
            foreach (TaxiwayParking parking in parkingCollection.Items)
            {
                if (jetway.ParkingNumber == parking.Number && jetway.GateName == parking.ParkingName)
                {
                    retVal = false;
                }
            }

            return retVal;
        }
        /// <summary>
        /// Determines whether the specified leg terminates by fix as determined by the leg type.
        /// </summary>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if ends with fix; otherwise, <c>false</c>.
        /// </returns>
        public static bool LegEndsOnFix(Leg leg)
        {
            if (leg == null) return false;
            return "IF-TF-CF-DF-RF-AF-HM-HF-HA".Contains(leg.LegType.ToString());
        }
        /// <summary>
        /// Determines whether the specified leg has calculated course.
        /// </summary>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if leg has calculated course; otherwise, <c>false</c>.
        /// </returns>
        public static bool LegHasCalculatedCourse(Leg leg)
        {
            if (leg == null) return false;
            return "DF-IF-TF".Contains(leg.LegType.ToString());
        }
        /// <summary>
        /// Determines whether the specified leg has fix as determined by the leg type.
        /// </summary>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if has fix; otherwise, <c>false</c>.
        /// </returns>
        public static bool LegHasFix(Leg leg)
        {
            if (leg == null) return false;
            return "AF-CF-DF-FA-FC-FD-FM-HA-HF-HM-IF-PI-RF-TF".Contains(leg.LegType.ToString());
        }
        /// <summary>
        /// Determines whether the specified leg has no fix as determined by the leg type.
        /// </summary>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if the specified leg has no fix;); otherwise, <c>false</c>.
        /// </returns>
        public static bool LegHasNoFix(Leg leg)
        {
            return "CA-CD-CI-CR-VA-VI-VR".Contains(leg.LegType.ToString());
        }
        /// <summary>
        /// Determines whether the specified leg has recommended fix as determined by the leg type.
        /// </summary>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if the specified leg has recommended fix; otherwise, <c>false</c>.
        /// </returns>
        public static bool LegHasRecFix(Leg leg)
        {
            if (leg == null) return false;
            return "AF-CD-CR-FA-FC-FD-FM-PI-RF-VD-VR".Contains(leg.LegType.ToString());
        }
        /// <summary>
        /// Determines whether the specified leg is holding pattern as determined by the leg type.
        /// </summary>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if the specified leg is holding pattern; otherwise, <c>false</c>.
        /// </returns>
        public static bool LegIsHoldingPattern(Leg leg)
        {
            if (leg == null) return false;
            return "HA-HF-HM".Contains(leg.LegType.ToString());
        }
        /// <summary>
        /// Determines whether the specified leg requires course as determined by the leg type.
        /// </summary>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if the specified leg requires course; otherwise, <c>false</c>.
        /// </returns>
        public static bool LegRequiresCourse(Leg leg)
        {
            if (leg == null) return false;
            return !LegHasCalculatedCourse(leg);
        }
        /// <summary>
        /// Determines whether the specified leg starts with fix as determined by the leg type.
        /// </summary>
        /// <param name="leg"><see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if the specified leg starts on fix; otherwise, <c>false</c>.
        /// </returns>
        public static bool LegStartsOnFix(Leg leg)
        {
            if (leg == null) return false;
            return "IF-TF-FA-FC-FD-FM-RF-VM-PI-HM-HF-HA".Contains(leg.LegType.ToString());
        }
        /// <summary>
        /// Determines whether the specified leg terminates by altitude as determined by the leg type.
        /// </summary>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if the leg terminates by altitude; otherwise, <c>false</c>.
        /// </returns>
        public static bool LegTerminatesByAltitude(Leg leg)
        {
            return "CA-FA-VA".Contains(leg.LegType.ToString());
        }
        /// <summary>
        /// Determines whether the specified leg terminates in fix as determined by the leg type.
        /// </summary>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if terminates in fix; otherwise, <c>false</c>.
        /// </returns>
        public static bool LegTerminatesInFix(Leg leg)
        {
            if (leg == null) return false;
            return "CF-DF-TF".Contains(leg.LegType.ToString());
        }
        /// <summary>
        /// Determines if the selection of links are using the in-line drawing method and that conform to the in-line definition.
        /// </summary>
        /// <remarks>True when the selection of links are in line with each other.</remarks>
        /// <param name="selection"><para>An <see cref="SYRITIASelection"/> object.</para></param>
        /// <returns>
        /// A <see langword="bool"/> value
        /// </returns>
        public static bool LinksInLine(SYRITIASelection selection)
        {
            SDELog.LogMethod("SYRITIAUtil", "LinksInLine", LogLevel.Method);

            if (selection.FirstSelected.ShapeType != ShapeType.Taxipath) return false;

            int numOfSelections = selection.Count;
            if (numOfSelections < 2) return false;
            for (int index = 0; index < numOfSelections - 1; index++)
            {
                SYRITIATaxipath path1 = (SYRITIATaxipath)selection.Items[index];
                SYRITIATaxipath path2 = (SYRITIATaxipath)selection.Items[index + 1];
                if (CommonNode(path1, path2) == null) return false;
                double angle = AngleBetweenPaths(path1, path2);
                if (angle < 169 || angle > 191)
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Determines if the selection of links are using the in-line drawing method and that conform to the in-line definition.
        /// </summary>
        /// <remarks>True when the selection of links are in line with each other.</remarks>
        /// <param name="link1Bearing"><para>The first link's bearing.</para></param>
        /// <param name="link2Bearing"><para>The second link's bearing.</para></param>
        /// <returns>
        /// A <see langword="bool"/> value
        /// </returns>
        public static bool LinksInLine(double link1Bearing, double link2Bearing)
        {
            if (link1Bearing == -1 || link2Bearing == -1) return false;
            return (Math.Abs(Math.Abs(link1Bearing - link2Bearing) - 180) < 0.5);
        }

        /// <summary>
        /// Moves the airport to a new position.
        /// </summary>
        /// <param name="pAirport">The <see cref="Airport"/> airport.</param>
        /// <param name="newReferencePoint">The new reference point.</param>
        public static void MoveAirport(Airport pAirport, FSPoint newReferencePoint)
        {
            // Each placed object keeps its east and north offset in metres from the reference point.
            FSPoint oldReferencePoint = new FSPoint(pAirport.Latitude, pAirport.Longitude);
            foreach (SceneryBase item in placedItems(pAirport))
                item.Position = FSCoordMath.IncrementCoordinatesByOffsetXY(newReferencePoint, new PointD {
                    X = FSCoordMath.XOffsetBetweenTwoLongitudes(oldReferencePoint, item.Position, FSEnvironment.CoordMathMethod),
                    Y = FSCoordMath.YOffsetBetweenTwoLatitudes(oldReferencePoint, item.Position, FSEnvironment.CoordMathMethod) }, FSEnvironment.CoordMathMethod);
            pAirport.Position = new FSPoint(newReferencePoint.Latitude.Decimal, newReferencePoint.Longitude.Decimal);
        }

        /// <summary>The node's descendants that are placed on the earth (an unset position is 0, 0).</summary>
        private static IEnumerable<SceneryBase> placedItems(SceneryBase node)
        {
            foreach (SceneryBase item in node.Items)
            {
                if (item.Position.Latitude.Decimal != 0 || item.Position.Longitude.Decimal != 0) yield return item;
                foreach (SceneryBase child in placedItems(item)) yield return child;
            }
        }
        /// <summary>
        /// Stocks the position by navaid key.
        /// </summary>
        /// <param name="key">The find key.</param>
        /// <returns></returns>
        public static FSPoint NavaidStockPosition(string key)
        {
            FSPoint retPoint = new FSPoint();
            if (StockNavaidList.ContainsKey(key))
            {
                retPoint.Latitude.Decimal = StockNavaidList[key].Position.Latitude.Decimal;
                retPoint.Longitude.Decimal = StockNavaidList[key].Position.Longitude.Decimal;
            }
            return retPoint;
        }
        /// <summary>
        /// Returns the last value for 'parkingNumber' +1.
        /// </summary>
        /// <remarks>Used to aggregate parking numbers if required when moving airports between FS vesions.</remarks>
        /// <param name="parkingList"><para>The <see cref="TaxiParkingCollection"/> object to be searched.</para></param>
        /// <returns>Returns the parkingNumber</returns>

        public static int NextGateParkingNumber(TaxiParkingCollection parkingList)
        {
            SDELog.LogMethod("SYRITIAUtil", "NextGateParkingNumber", LogLevel.Diagnostic);
            int parkingNum = 0;
            foreach (TaxiwayParking parking in parkingList.Items)
            {
                if (parking.ParkingType.ToString().Contains("GATE") && parking.Number > parkingNum)
                {
                    parkingNum = parking.Number;
                }
            }
            return (parkingNum + 1);
        }
        /// <summary>
        /// Returns the last value for 'parkingNumber' +1.
        /// </summary>
        /// <remarks>Used to aggregate parking numbers if required when moving airports between FS vesions.</remarks>
        /// <param name="parkingList"><para>The <see cref="TaxiParkingCollection"/> object to be searched.</para></param>
        /// <returns>Returns the parkingNumber</returns>
        public static int NextRampParkingNumber(TaxiParkingCollection parkingList)
        {
            SDELog.LogMethod("SYRITIAUtil", "NextRampParkingNumber", LogLevel.Diagnostic);
            int parkingNum = 0;
            foreach (TaxiwayParking parking in parkingList.Items)
            {
                if (!parking.ParkingType.ToString().Contains("GATE") && parking.Number > parkingNum)
                {
                    parkingNum = parking.Number;
                }
            }
            return (parkingNum + 1);
        }
        /// <summary>
        /// Will determine if a SceneryObject is the start node of a path.
        /// </summary>
        /// <param name="syritiaPath">The Node <see cref="SYRITIATaxipath"/> the syritia path.</param>
        /// <param name="syritiaPoint"><para>The Test <see cref="SYRITIATaxiPoint"/> the syritia point.</para></param>
        /// <returns><para><see langword="true"/> if the taxipoint is to be the start node of the path.</para>
        /// <para>Returns <see langword="false"/> if the taxipoint is to be the end node of the path.</para></returns>
        public static bool NodeIsStart(SYRITIATaxipath syritiaPath, SYRITIATaxiPoint syritiaPoint)
        {
            SDELog.LogMethod("SYRITIAUtil", "NodeIsStart", LogLevel.Diagnostic);
			
            TaxiwayPath twPath = (TaxiwayPath)syritiaPath.Tag;
            TaxiwayPoint twPoint = (TaxiwayPoint)syritiaPoint.Tag;
            return NodeIsStart(twPath, twPoint);
        }
        /// <summary>
        /// Will determine if a SceneryObject is the start node of a path.
        /// </summary>
        /// <param name="path"><para>The Node <see cref="SYRITIATaxipath"/> the syritia path.</para></param>
        /// <param name="point"><para>The Test <see cref="SYRITIATaxiPoint"/> the syritia point.</para></param>
        /// <returns><para><see langword="true"/> if the taxipoint is to be the start node of the path.</para>
        /// <para>Returns <see langword="false"/> if the taxipoint is to be the end node of the path.</para></returns>

        public static bool NodeIsStart(TaxiwayPath path, TaxiwayPoint point)
        {
            SDELog.LogMethod("SYRITIAUtil", "NodeIsStart", LogLevel.Diagnostic);
            return path.PathStart == point.Index;
        }
        /// <summary>
        /// Gets the object count by global unique identifier.
        /// </summary>
        /// <param name="sceneryFile">The <see cref="SceneryFile"/> containing the object.</param>
        /// <param name="guid">The Global Unique identifier.</param>
        /// <returns>The number of occurences of the object within the file.</returns>
        public static int ObjectCountByGuid(SceneryFile sceneryFile, Guid guid)
        {
            SDELog.LogMethod("SYRITIAUtil", "ObjectCountbyGuid", LogLevel.Diagnostic);
            int num = 0;
            foreach (SceneryBase item in sceneryFile.Items)
            {
                if (item.Type == SceneryObjectType.LibraryObject)
                {
                    foreach (SceneryBase item2 in item.Items)
                    {
                        if (item2.Type == SceneryObjectType.LibraryObject)
                        {
                            LibraryObject libraryObject = (LibraryObject)item2;
                            if (libraryObject.GUID == guid)
                            {
                                num++;
                            }
                        }
                    }
                }
            }
            return num;
        }
        /// <summary>
        /// Determines whether the two links are parallel based on the heading and the tolerance.
        /// </summary>
        /// <param name="path1"><para>The first <see cref="SYRITIATaxipath"/> to be tested.</para></param>
        /// <param name="path2"><para>The second <see cref="SYRITIATaxipath"/> to be tested.</para></param>
        /// <param name="tolerance"><para>The tolerance in degrees for the comparison.</para></param>
        /// <returns>
        /// A <see cref="System.Boolean"/> indicating whether the two links are parallel.
        /// </returns>

        public static bool ParallelPaths(SYRITIATaxipath path1, SYRITIATaxipath path2, double tolerance)
        {
            // get the diference in headings
            double hdgDiff = Math.Abs(path1.Heading - path2.Heading);
            // if different is less than tolerance, return true
            if (hdgDiff < tolerance) return true;
            // if diffrence in headings is within tolerance of 180, return true
            if (Math.Abs(180 - hdgDiff) < tolerance) return true;

            return false;
        }
        /// <summary>
        /// Parses the taxisign.
        /// </summary>
        /// <param name="label">The label.</param>
        /// <param name="scale">The scale.</param>
        /// <returns></returns>
        public static TaxiSignArgs ParseTaxisign(string label, double scale)
        {
            SDELog.LogMethod("SYRITIAUtil", "ParseTaxiSign", LogLevel.Method);
            TaxiSignArgs tsa = new TaxiSignArgs();
            Bitmap symbols = null;
            int length = label.Length;
            string first = string.Empty;
            if (length == 0)
            {
                tsa.ParseStatus = TaxiSignParseStatus.Empty;
                tsa.Label = label;
                tsa.Symbols = symbols;
                return tsa;
            }
            string firstChar = label.Substring(0, 1);
            if (!"lmidru".Contains(firstChar))
            {
                tsa.ParseStatus = TaxiSignParseStatus.InitialCodeError;
                tsa.Label = label;
                tsa.Symbols = symbols;
                return tsa;
            }
            int badCharCount = 0;
            int numOfValidChars = 0;
            Bitmap[] bitmaps = new Bitmap[length];
            for (int i = 0; i < length; i++)
            {
                string str = label.Substring(i, 1);
                if ("abcefghjknopqstwyz".Contains(str))
                {
                    str = str.ToUpper();
                }
                if ("lmidru".Contains(str))
                {
                    first = str;
                }
                else if ("lmidru_ ->^'<v`/\\[]x#=.|ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789".Contains(str))
                {
                    string key = first + str;
                    if (SYRITIAEnvironment.SignDataList.ContainsKey(key))
                    {
                        FSSignData dataSet;
                        SYRITIAEnvironment.SignDataList.TryGetValue(key, out dataSet);
                        bitmaps[numOfValidChars] = dataSet.Symbol;
                        numOfValidChars++;
                    }
                }
                else
                {
                    badCharCount++;
                }
            }
            if (numOfValidChars > 0)
            {
                int imgWidth = 0;
                int imgHeight = bitmaps[0].Height;
                int symbolIndex;
                for (symbolIndex = 0; symbolIndex < numOfValidChars; symbolIndex++)
                {
                    imgWidth += bitmaps[symbolIndex].Width;
                }
                symbols = new Bitmap(imgWidth, imgHeight);
                imgWidth = 0;
                Graphics graphic = Graphics.FromImage(symbols);
                for (int j = 0; j < numOfValidChars; j++)
                {
                    graphic.DrawImage(bitmaps[j], imgWidth, 0);
                    imgWidth += bitmaps[j].Width;
                }
                tsa.Symbols = BitmapManipulator.ScaleBitmap(symbols, scale);
            }
            if (badCharCount > 0)
            {
                tsa.ParseStatus = TaxiSignParseStatus.BadChar;
                return tsa;
            }
            TaxiSignParseStatus status = numOfValidChars != 0 ? TaxiSignParseStatus.Ok : TaxiSignParseStatus.Empty;
            tsa.ParseStatus = status;
            return tsa;
        }
        /// <summary>
        /// Gets the runway that the path traverses.
        /// </summary>
        /// <param name="airport"><para>The <see cref="Airport"/> to be searched/</para></param>
        /// <param name="syritiaPath"><para>The <see cref="SYRITIATaxipath"/> to be tested</para></param>
        /// <returns>
        /// A <see cref="Runway"/> object or <see langword="null"/> if the path is not on a runway.
        /// </returns>
        public static Runway PathOnRunway(Airport airport, SYRITIATaxipath syritiaPath)
        {
            SDELog.LogMethod("SYRITIAUtil", "PathOnRunway", LogLevel.Diagnostic);
            Runway runway = null;
            foreach (SceneryBase sceneryItem in airport.Items)
            {
                if (sceneryItem.Type == SceneryObjectType.Runway && sceneryItem.Tag != null)
                {
                    SYRITIARunway syritiaRunway = (SYRITIARunway)sceneryItem.Tag;

                    runway = syritiaRunway.PathOnRunway(syritiaPath);

                    if (runway != null)
                    {
                        break;
                    }
                }
            }
            return runway;
        }
        /// <summary>
        /// Determines whether a point is within 'radius' of the supplied reference point.
        /// </summary>
        /// <param name="point"><para>The <see cref="FSPoint"/> to be checked</para></param>
        /// <param name="referencePoint"><para>The <see cref="FSPoint"/> reference point</para></param>
        /// <param name="radius">The radius.</param>
        /// <returns><c>true</c> if the point is inside the circle; otherwise, <c>false</c>.</returns>
        public static bool PointInCircle(FSPoint point, FSPoint referencePoint, double radius)
        {
            SDELog.LogMethod("SYRITIAUtil", "PointInCircle", LogLevel.Method);
            return FSMath.Distance(point, referencePoint) < radius;
        }
        /// <summary>
        /// Checks if Taxiway point is on an apron.
        /// </summary>
        /// <param name="point"><para>The <see cref="TaxiwayPoint"/> to be tested</para></param>
        /// <param name="apronList"><para>The list of <see cref="Apron"/> objects.</para></param>
        /// <returns>Returns <see langword="true"/> if the point is within the bounds of any apron of the list.
        /// Otherwise, <see langword="false"/>.
        /// </returns>
        public static bool PointOnApron(TaxiwayPoint point, List<Apron> apronList)
        {
            SDELog.LogMethod("SYRITIAUtil", "PointOnApron", LogLevel.Method);
            if (apronList.Count == 0)
            {
                return false;
            }
            foreach (Apron apron in apronList)
            {
                if (apron.Items.Count > 2)
                {
                    FSPoint[] points = new FSPoint[apron.Items.Count];
                    int index = 0;
                    foreach (Vertex vertex in apron.Items)
                    {
                        points[index] = vertex.Position;
                        index++;
                    }
                    if (FSMath.PointInsidePoly(point.Position, points))
                    {
                        return true;
                    }
                }
            }
            // not found
            return false;
        }
        ///<summary>
        /// Tests whether a given <see cref="Flightsim.Types.FSPoint"/> is on a supplied <see cref="SYRITIATaxipath"/>.
        /// </summary>
        /// <param name="point"><para>The <see cref="SYRITIATaxiPoint"/> to be tested</para></param>
        /// <param name="path"><para>The <see cref="SYRITIATaxipath"/> to be tested</para></param>
        /// <param name="testOffset"><para>The offset to be tested for</para></param>
        /// <returns>
        /// <para>Returns a <see cref="bool"/> value indicating if the supplied point lays from
        /// the supplied path by the test value.</para>
        /// </returns>
        public static bool PointOnPath(SYRITIATaxiPoint point, SYRITIATaxipath path, double testOffset)
        {
            SceneryBase pathStart = path.StartNode.SceneryObject;
            SceneryBase pathEnd = path.EndNode.SceneryObject;
            SceneryBase testPoint = point.SceneryObject;

            // compute the distance from the start node to the third node using spherical law of cosines
            FSDimension fsDistance = pathStart.Distance(testPoint.Position);
            double distance = fsDistance.Meters;

            // find angle from path to 3rd point
            double angle = Math.Abs(FSMath.AngleBetweenVectors(testPoint.Position, pathStart.Position, pathEnd.Position));
            if (angle > 90) return false;

            // convert angle to radians for computation
            angle = FSConvert.DegreesToRadians(angle);

            double pathDistance = pathStart.Distance(pathEnd.Position).Meters;
            if (pathDistance < (distance * Math.Cos(angle))) return false;
            double distanceX = distance * Math.Sin(angle);
            return distanceX < testOffset;
        }
        /// <summary>
        /// Checks if a <see cref="Flightsim.Scenery.SceneryObject.AirportRecord.TaxiwayPoint"/> is on a runway.
        /// </summary>
        /// <param name="airport"><para>The <see cref="Airport"/> to be checked</para></param>
        /// <param name="point"><para>The <see cref="TaxiwayPoint"/> to be checked</para></param>
        /// <returns>
        /// <para>Returns <see langword="true"/> if the point is within the bounds of any runway of the airport.</para>
        /// Otherwise, <see langword="false"/>.</returns>
        public static bool PointOnRunway(Airport airport, TaxiwayPoint point)
        {
            SDELog.LogMethod("SYRITIAUtil", "PointOnRunway", LogLevel.Diagnostic);

            foreach (SceneryBase sceneryItem in airport.Items)
            {
                if (sceneryItem.Type == SceneryObjectType.Runway && sceneryItem.Tag != null)
                {
                    Runway sceneryRunway = (Runway)sceneryItem;
                    if (sceneryRunway.PointOnRunway(point.Position))
                    {
                        return true;
                    }
                }
            }

            // not found
            return false;
        }
        /// <summary>
        /// Determines the area of a polygon.
        /// </summary>
        /// <param name="n">The n bumber of points in the polygon.</param>
        /// <param name="points">The points.</param>
        /// <returns></returns>
        public static double PolygonArea(int n, PointF[] points)
        {
            SDELog.LogMethod("SYRITIAUtil", "Polygon Area", LogLevel.Method);
            double area = 0.0d;
            for (int idx = 0; idx < n; idx++)
            {
                int idx2 = (idx + 1) % n;
                area += (points[idx].X * points[idx2].Y - points[idx2].X * points[idx].Y);
            }
            return Math.Abs(area) / 2.0d;
        }
        /// <summary>
        /// Randomizes the list that can be implemented with the Enumerable interface.
        /// </summary>
        /// <param name="list">The list.</param>
        public static void RandomizeList(IList list)
        {
            SDELog.LogMethod("SYRITIAUtil", "RandomizeList");
            Random rnd = new Random();
            for (int i = list.Count - 1; i > 0; i--)
            {
                int index = rnd.Next(i + 1);
                if (index != i)
                {
                    object n = list[index];
                    list[index] = list[i];
                    list[i] = n;
                }
            }
        }
        /// <summary>
        /// Reindexes the parking PathStart and PathEnd for those <see cref="Airport"/> the ID has been appended to for an aggregated airport.
        /// </summary>
        /// <remarks><para>Routine used when the parking indexes have been altered during the consolidating of neighbouring airports.</para></remarks>
        /// <param name="parkingCollection"><para>The <see cref="TaxiParkingCollection"/> to be checked</para></param>
        public static TaxiParkingCollection ReIndexParking(TaxiParkingCollection parkingCollection)
        {
            SDELog.LogMethod("SYRITIAUtil", "ReIndexParking");
            TaxiParkingCollection retVal = new TaxiParkingCollection();
            int pCount = parkingCollection.Items.Count;
            if (pCount == 0) return retVal;
            for (int index = 0; index < pCount; index++)
            {
                TaxiwayParking tParking = (TaxiwayParking)parkingCollection.Items[index];
                tParking.Index = index;
                SYRITIAParking syritiaParking = (SYRITIAParking)tParking.Tag;
                int cnt = syritiaParking.Items.Count;
                for (int loop = 0; loop < cnt; loop++)
                {
                    SYRITIATaxipath startNode = (SYRITIATaxipath)syritiaParking.Items[loop];
                    TaxiwayPath twPath = (TaxiwayPath)startNode.Tag;
                    twPath.PathEnd = index;
                }
                retVal.Items.Add(tParking);
            }
            return retVal;
        }
        /// <summary>
        /// Removes the invalid jetways having no parking position.
        /// </summary>
        /// <remarks>Check parentAiport's jetways against its parking collection to identify that the parking position exists.
        /// If not then delete the jetway.</remarks>
        /// <param name="airport"><para>The <see cref="Airport"/> job.</para></param>
        /// <returns>
        /// The <see cref="Airport"/>
        /// </returns>
        public static Airport RemoveInvalidJetways(Airport airport)
        {
            int index = airport.Items.Count - 1;
            for (int pSceneryChild = index; pSceneryChild >= 0; pSceneryChild--)
            {
                SceneryBase sceneryItem = airport.Items[pSceneryChild];
                if (sceneryItem.Type == SceneryObjectType.Jetway)
                {
                    Jetway sceneryJetway = (Jetway)sceneryItem;
                    bool isOrphan = U.IsOrphanJetway(sceneryJetway);
                    if (isOrphan)
                    {
                        airport.Items.RemoveAt(pSceneryChild);
                    }
                }
            }
            return airport;
        }
        /// <summary>
        /// Rotates the airport by the angle supplied about the specified point.
        /// </summary>
        /// <param name="pSceneryFile"><para>The <see cref="SceneryFile"/> object containing the object to be rotated</para></param>
        /// <param name="angle"><para>The angle to rotate the supplied file</para></param>
        /// <param name="rotationPoint"><para>The point about which the file should be rotated</para></param>
        public static void RotateAirport(SceneryFile pSceneryFile, double angle, FSPoint rotationPoint)
        {
            // Positions turn clockwise about the point; headings turn with them, vertices have none.
            foreach (SceneryBase item in placedItems(pSceneryFile))
            {
                item.Position = FSCoordMath.TerminalCoordinatesByBearingOffset(rotationPoint, item.Position, angle, FSEnvironment.CoordMathMethod);
                if (!(item is Vertex)) item.Heading = FSMath.BoxBearing(item.Heading + angle);
            }
        }
        /// <summary>
        /// Determines whether [has ils] [the specified airport].
        /// </summary>
        /// <param name="runway"><para>The <see cref="Runway"/> to be tested</para></param>
        /// <returns>
        /// <c>true</c> if [has ils] [the specified airport]; otherwise, <c>false</c>.
        /// </returns>
        public static bool RunwayHasStockIls(Runway runway)
        {
            SDELog.LogMethod("SYRITIAUtil", "RunwayHasStockIls", LogLevel.Diagnostic);
            bool locked = false;
            foreach (SceneryBase sceneryItem in runway.Items)
            {
                if (sceneryItem.Type == SceneryObjectType.Vor42)
                {
                    if (sceneryItem.LockStatus == LockStatus.Locked)
                        locked = true;
                }
            }
            //  true if runway has a locked Ils else false
            return locked;

        }
        /// <summary>
        /// Determines whether [has ils] [the specified runway].
        /// </summary>
        /// <param name="runway"><para>The <see cref="Runway"/> to be tested</para></param>
        /// <returns>
        /// The number of user ILS on the runway.
        /// </returns>
        public static int RunwayHasUserIls(Runway runway)
        {
            SDELog.LogMethod("SYRITIAUtil", "RunwayHasStockIls", LogLevel.Diagnostic);
            int result = 0;
            foreach (SceneryBase sceneryItem in runway.Items)
            {
                if (sceneryItem.Type == SceneryObjectType.Vor42)
                {
                    if (sceneryItem.LockStatus == LockStatus.Unlocked || sceneryItem.LockStatus == LockStatus.Hidden)
                        result++;
                }
            }
            return result;
        }
        /// <summary>
        /// Determines whether the specified object's position is the same as another.
        /// </summary>
        /// <param name="point1"><para>The first <see cref="FSPoint">FSPoint's</see> to be tested.</para></param>
        /// <param name="point2"><para>The second <see cref="FSPoint">FSPoint</see> to be tested.</para></param>
        /// <returns>
        /// <c>true</c> if both specified points occupy the same position; otherwise, <c>false</c>.
        /// </returns>
        public static bool SamePoint(FSPoint point1, FSPoint point2)
        {
            return (
                (point1.Latitude.Decimal == point2.Latitude.Decimal)
                && (point1.Longitude.Decimal == point2.Longitude.Decimal));
        }
        /// <summary>
        /// Determines whether the specified object's position is the same as another.
        /// </summary>
        /// <param name="item1"><para>The first <see cref="SceneryBase">SceneryBase</see> to be tested.</para></param>
        /// <param name="item2"><para>The second <see cref="SceneryBase">SceneryBase</see> to be tested.</para></param>
        /// <returns>
        /// <c>true</c> if both specified items occupy the same position; otherwise, <c>false</c>.
        /// </returns>
        public static bool SamePoint(SceneryBase item1, SceneryBase item2)
        {
            return (
                (item1.Position.Latitude.Decimal == item2.Position.Latitude.Decimal)
                && (item1.Position.Longitude.Decimal == item2.Position.Longitude.Decimal));
        }
        /// <summary>
        /// Determines whether the specified object's position is the same as another.
        /// </summary>
        /// <remarks>Two <see cref="SYRITIAShapeBase">SceneryBase</see> items are considered the same when they have the same Lat/Long position.</remarks>
        /// <param name="syritiaItem1"><para>The first <see cref="SYRITIAShapeBase">SYRITIAShapeBase</see> to be tested.</para></param>
        /// <param name="syritiaItem2"><para>The second <see cref="SYRITIAShapeBase">SYRITIAShapeBase</see> to be tested.</para></param>
        /// <returns>
        /// <c>true</c> if both specified items occupy the same position; otherwise, <c>false</c>.
        /// </returns>
        public static bool SamePoint(SYRITIAShapeBase syritiaItem1, SYRITIAShapeBase syritiaItem2)
        {
            SceneryBase item1 = (SceneryBase)syritiaItem1.Tag;
            SceneryBase item2 = (SceneryBase)syritiaItem2.Tag;

            return (
                (item1.Position.Latitude.Decimal == item2.Position.Latitude.Decimal)
                && (item1.Position.Longitude.Decimal == item2.Position.Longitude.Decimal));
        }
        /// <summary>
        /// Determines whether the specified scenery file has FSX or newer features.
        /// </summary>
        /// <param name="testFile">The test <see cref="SceneryFile">scenery file.</see></param>
        /// <returns>
        /// <c>true</c> if is FSX; otherwise, <c>false</c>.
        /// </returns>
        public static bool SceneryIsFsx(SceneryFile testFile)
        {
            foreach (SceneryBase item in testFile.Items)
            {
                switch (item.Type)
                {
                    case SceneryObjectType.Lod:
                        return true;

                    case SceneryObjectType.Fsv510:
                        return true;

                    case SceneryObjectType.Airport:
                        foreach (SceneryBase pItem in item.Items)
                        {
                            switch (pItem.Type)
                            {
                                case SceneryObjectType.Fence:
                                    return true;

                                case SceneryObjectType.TaxiwayLineFence:
                                    return true;

                                case SceneryObjectType.Jetway:
                                    return true;

                                case SceneryObjectType.TaxiwayParkingCollection:
                                    foreach (SceneryBase sItem in pItem.Items)
                                    {
                                        TaxiwayParking tp = (TaxiwayParking)sItem;
                                        if ((int)tp.ParkingType == -4 || (int)tp.ParkingType == -3)
                                        {
                                            return true;
                                        }
                                    }
                                    break;

                                case SceneryObjectType.TaxiwayPathCollection:
                                    foreach (SceneryBase sItem in pItem.Items)
                                    {
                                        TaxiwayPath tp = (TaxiwayPath)sItem;
                                        if (tp.PathType == TaxiPathType.Taxilane)
                                        {
                                            return true;
                                        }
                                    }
                                    break;
                            }
                        }
                        break;
                }
            }
            // Scenery Files aren't
            return false;
        }
        /// <summary>
        /// Used to test whether the editor is in a mode that creates taxinetwork items.
        /// </summary>
        /// <remarks>This is used when deciding whether to delete an object on a 'Save' or a 'Move'.</remarks>
        /// <param name="currentMode"><para>The <see cref="ModeType"/></para> current mode</param>
        /// <returns>
        /// <c>true</c> if [current mode is taxi network]; otherwise, <c>false</c>.
        /// </returns>
        public static bool TaxiNetworkMode(ModeType currentMode)
        {
            SDELog.LogMethod("SYRITIAUtil", "TaxiNetworkMode", LogLevel.Diagnostic);
            switch (currentMode)
            {
                case ModeType.Pointer:
                    return false;
                case ModeType.AddParking:
                    return false;
                case ModeType.EdgeLights:
                    return false;
                case ModeType.AddApron:
                    return false;
                case ModeType.AddFence:
                    return false;
                case ModeType.Measure:
                    return false;
                case ModeType.Lists:
                    return false;
                default:
                    return true;
            }
        }
        /// <summary>
        /// Tries the update.
        /// </summary>
        /// <param name="updaterFilename">The updater filename.</param>
        /// <param name="manual">if set to <c>true</c> [manual].</param>
        /// <returns><c>false</c> if the user decides to download the new version; otherwise, <c>true</c></returns>
        public static bool TryUpdate(string updaterFilename, bool manual)
        {
            SDELog.PushMethod("SYRITIAUtil", "TryUpdate");

            // check that the update server can be reached
            Ping testPing = new Ping();
            bool pingable;
            try
            {
                PingReply pingReply = testPing.Send(SYRITIAEnvironment.GlobalSettings.GetValue("UPDATER", "ServerHost", "www.update-server.example"));
                pingable = (pingReply != null) && (pingReply.Status == IPStatus.Success);
            }
            catch (Exception ex)
            {
                SDELog.LogException("SYRITIAUtil", "TryUpdate", ex);
                const string message2 = "SYRITIA cannot connect to the SYRITIA server. Either you are not connected \r\nto the Internet or the SYRITIA servers are down.  SYRITIA will not \r\ncheck for updates during this startup. Uncheck the Autocheck \r\nUpdates box in SYRITIA Settings to turn off update checks on starting SYRITIA.";
                MessageBox.Show(message2);
                pingable = false;
            }
            if (!pingable)
            {
                return true;
            }
            System.Version assVer = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version;
            int assMajor = assVer.Major;
            int assMinor = assVer.Minor;
            int assBuild = assVer.Build;

            int updateMajor;
            int updateMinor;
            int updateBuild;

            string updateFileName;
            string updaterFile;
            string message;

            WebClient updaterFileReader = new WebClient();
            Stream updaterFilestream;
            StreamReader updaterStreamReader;
            try
            {
                updaterFilestream = updaterFileReader.OpenRead(updaterFilename);

                updaterStreamReader = new StreamReader(updaterFilestream);
                updateMajor = int.Parse(updaterStreamReader.ReadLine());
                updateMinor = int.Parse(updaterStreamReader.ReadLine());
                updateBuild = int.Parse(updaterStreamReader.ReadLine());
                updateFileName = updaterStreamReader.ReadLine();
                updaterFile = updaterStreamReader.ReadLine();
                message = updaterStreamReader.ReadLine();
                updaterStreamReader.Close();
                updaterStreamReader.Dispose();
                updaterFilestream.Close();
                updaterFilestream.Dispose();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("Failed to read Updater File {0}. {1}", "Airport Design Editor", ex.Message));
                SDELog.LogException("SYRITIAUtil", "TryUpdate", ex);
                SDELog.PopMethod();
                return true;
            }
            double updateVer = updateMajor + (updateMinor / 100.0d) + (updateBuild / 10000.0d);
            double assemblyVersion = assMajor + (assMinor / 100.0d) + (assBuild / 10000.0d);

            bool isNewVersion = updateVer > assemblyVersion;
            if (isNewVersion)
            {
                SDELog.LogInfo("Update Available");
                message = message + "\r\n\r\nUpdate Now?";
                if (MessageBox.Show(message, "There is an Update Available", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    try
                    {
                        string safeUpdaterFile = (updaterFile ?? string.Empty).Replace("\"", string.Empty);
                        string safeUpdateFileName = (updateFileName ?? string.Empty).Replace("\"", string.Empty);
                        ProcessStartInfo startInfo = new ProcessStartInfo(Path.Combine(Application.StartupPath, "SYRITIADownloader.exe"))
                        {
                            Arguments =
                                '"' + safeUpdaterFile + '"' + " " + '"' + safeUpdateFileName + '"' + " " + '"' + updateVer + '"'
                        };
                        Process process = new Process
                        {
                            StartInfo = startInfo
                        };
                        process.Start();
                        SDELog.LogInfo("User Accepted");
                        SDELog.PopMethod();
                        return false;
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show("Failed to load Downloader\r\n" + ex.Message);
                        SDELog.LogException("SYRITIAUtil", "TypUpdate", ex);
                        SDELog.PopMethod();
                        return true;
                    }
                }
                SDELog.LogInfo("User Declined");
                SDELog.PopMethod();
                return true;
            }
            SDELog.LogInfo("No Update Available");
            if (manual)
            {
                MessageBox.Show("You have the latest version", "Update Check",
                                MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            SDELog.PopMethod();
            return true;
        }
        /// <summary>
        /// Determines whether the leg terminates on the specifed fix or not.
        /// </summary>
        /// <param name="leg">The <see cref="Leg"/> leg.</param>
        /// <returns>
        /// <c>true</c> if [use recommended fix] [the specified leg]; otherwise, <c>false</c>.
        /// </returns>
        public static bool UseRecommendedFix(Leg leg)
        {
            if (leg == null) return false;
            return "AF-CD-CR-FD-VD-VR".Contains(leg.LegType.ToString());
        }
        /// <summary>
        /// Determines if a <see cref="WelnoVex.Flightsim.Scenery.SceneryObject.Waypoint"/> already exists in the <see cref="WelnoVex.Flightsim.Scenery.SceneryObject.Airport"/> object.
        /// </summary>
        /// <param name="waypoint"><para>The <see cref="Waypoint"/> to be tested</para></param>
        /// <param name="airport"><para>The <see cref="Airport"/> to be tested</para></param>
        /// <returns>
        /// <c>true</c> if the waypoint exists; otherwise, <c>false</c>.
        /// </returns>
        public static bool WaypointExists(Waypoint waypoint, Airport airport)
        {
            bool exists = false;
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Waypoint)
                {
                    Waypoint newWaypoint = (Waypoint)item;

                    if (newWaypoint.WaypointIdent == waypoint.WaypointIdent && newWaypoint.Region == waypoint.Region && newWaypoint != waypoint)
                    {
                        exists = true;
                        break;
                    }
                }
            }

            return exists;
        }
        /// <summary>
        /// Waies the point stock position.
        /// </summary>
        /// <param name="key">The key.</param>
        /// <returns></returns>
        public static FSPoint WayPointStockPosition(string key)
        {
            FSPoint retPoint = new FSPoint();
            if (StockWaypointList.ContainsKey(key))
            {
                retPoint.Latitude.Decimal = StockWaypointList[key].Position.Latitude.Decimal;
                retPoint.Longitude.Decimal = StockWaypointList[key].Position.Longitude.Decimal;
            }
            return retPoint;
        }

        private static void addFixIdent2List(FSFixIdent fixIdent, List<FSFixIdent> fixList)
        {
            if (!fixList.Contains(fixIdent))
            {
                fixList.Add(fixIdent);
            }
        }

        private static void processLeg(FSFixIdent fixIdent, List<FSFixIdent> fixList, Leg leg)
        {
            if (leg.FixType == FixType.LandingRunway || leg.FixType == FixType.LandingVor)
            {
                return;
            }
            if (leg.RecommendedType == FixType.LandingRunway || leg.RecommendedType == FixType.LandingVor)
            {
                return;
            }
            if (leg.Region != string.Empty)
            {
                fixIdent.Region = leg.Region;
            }
            if (leg.FixIdent != string.Empty)
            {
                fixIdent.Ident = leg.FixIdent;
            }
            addFixIdent2List(fixIdent, fixList);
            if (leg.RecommendedRegion != string.Empty)
            {
                fixIdent.Region = leg.RecommendedRegion;
            }
            if (leg.RecommendedIdent != string.Empty)
            {
                fixIdent.Ident = leg.RecommendedIdent;
            }
            addFixIdent2List(fixIdent, fixList);
        }



        #region "Query Transitions"
        /// <summary>
        /// Gets the link draw properties.
        /// </summary>
        public static void GetTaxiLinkDrawProperties()
        {
            LinkShowArrow = Settings.GetValue("TAXIPATHDRAWPROPERTIES", "showArrow", true);
            LinkLineWidth = (float)Settings.GetValue("TAXIPATHDRAWPROPERTIES", "lineWidth", 1.0d);
            LinkShowSurface = Settings.GetValue("TAXIPATHDRAWPROPERTIES", "showSurface", true);
        }
        /// <summary>
        /// Gets the ID of the first waypoint on the supplied <see cref="Airport"/>.
        /// </summary>
        /// <param name="airport"><para>The <see cref="Airport"/> to be searched.</para></param>
        /// <returns>A <see cref="string"/> object representing the first wayppoint.</returns>
        public static string GetRegionID(Airport airport)
        {
            foreach (SceneryBase item in airport.Items)
            {
                if (item.Type == SceneryObjectType.Waypoint)
                {
                    Waypoint waypoint = (Waypoint)item;
                    if (waypoint.Region != string.Empty)
                    {
                        return waypoint.Region;
                    }
                }
            }
            FSPoint position = airport.Position;
            return GetRegionID(position);
        }
        /// <summary>
        /// Gets the ID of the region close to the supplied position.
        /// </summary>
        /// <param name="targetPosition"><para>The <see cref="FSPoint"/> determiing the position</para></param>
        /// <returns>A <see cref="string"/> object representing the region ID.</returns>
        public static string GetRegionID(FSPoint targetPosition)
        {
            string regionID = string.Empty;
            double minDist = 999999999;

            FSPoint fsPoint = new FSPoint();
            FSRegion fsRegion = new FSRegion();

            foreach (byte[] bytes in StockFixList)
            {
                int recordType = BitConverter.ToInt16(bytes, 0);
                if (recordType == (int)FsAirRecord.Waypoint)
                {
                    fsPoint.Longitude.Bgl = BitConverter.ToInt32(bytes, 8);
                    fsPoint.Latitude.Bgl = BitConverter.ToInt32(bytes, 12);
                    fsRegion.Bgl = (int)BitMath.Unpack(BitConverter.ToUInt32(bytes, 24), 0, 10);

                    double dist = FSMath.Distance(fsPoint, targetPosition);
                    if (dist < 5000)
                    {
                        return fsRegion.ID;
                    }
                    if (dist < minDist)
                    {
                        minDist = dist;
                        regionID = fsRegion.ID;
                    }
                }
            }
            return regionID;
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets the user model list.
        /// </summary>
        /// <value>The user model list.</value>
        public static List<FSLibraryObjectRecord> UserModelList
        {
            get { return userModelList; }
        }
        /// <summary>
        /// Gets or sets the thumbnail index.
        /// </summary>
        /// <value>The thumbnail index takes the form GUID, FILEPATH.</value>
        public static Dictionary<Guid, string> ThumbnailIndex
        {
            get { return thumbnailIndex; }
            set { thumbnailIndex = value; }
        }
        /// <summary>
        /// Gets or sets the syritia object list.
        /// </summary>
        /// <value>The syritia object list.</value>

        public static Dictionary<Guid, FSLibraryObjectRecord> SyritiaObjectList
        {
            get { return syritiaObjectList; }
            set { syritiaObjectList = value; }
        }
        /// <summary>
        /// Gets or sets the stock object list.
        /// </summary>
        /// <value>The stock object list.</value>
        public static Dictionary<Guid, FSLibraryObjectRecord> StockObjectList
        {
            get { return stockObjectList; }
            set { stockObjectList = value; }
        }

        #endregion
        /// <summary>
        /// Get Library Object attributes
        /// </summary>
        /// <remarks>Uses the GUID as the key to locate the record of the library record.
        /// If the library record cannot be found in the SYRITIAObjectList or the StockLibraryList, a default record is returned with an X,Y of 25 and a facing of 0, indicating a common object.</remarks>
        /// <param name="guid"><para>The Library Object Guid</para></param>
        /// <returns>
        /// <see cref="FSLibraryObjectRecord"/> object
        /// </returns>
        public static FSLibraryObjectRecord GetLibraryObjectRecord(Guid guid)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetLibraryObjectRecord", LogLevel.Diagnostic);

            FSLibraryObjectRecord libraryRecord = new FSLibraryObjectRecord();
            if (syritiaObjectList.ContainsKey(guid))
            {
                syritiaObjectList.TryGetValue(guid, out libraryRecord);
                libraryRecord.LibraryObjectType = LibraryObjectType.Default;
                return libraryRecord;
            }
            if (stockObjectList.ContainsKey(guid))
            {
                stockObjectList.TryGetValue(guid, out libraryRecord);
                libraryRecord.LibraryObjectType = LibraryObjectType.Stock;
                return libraryRecord;
            }
            if (UserModelList.Count > 0)
            {
                foreach (FSLibraryObjectRecord recordData in UserModelList)
                {
                    if (recordData.GUID == guid)
                    {
                        libraryRecord = recordData;
                        libraryRecord.LibraryObjectType = LibraryObjectType.Default;
                        return libraryRecord;
                    }
                }
            }
            libraryRecord.Category = "Unknown";
            libraryRecord.GUID = guid;
            libraryRecord.Library = "Unknown";
            libraryRecord.Name = guid.ToString();
            libraryRecord.LibraryObjectType = LibraryObjectType.Common;
            libraryRecord.Facing = 0.0d;
            libraryRecord.X = 25.0d;
            libraryRecord.Y = 25.0d;
            if (DefinedUnits.Dimension == DimensionUnits.Meters)
            {
                libraryRecord.X *= 3.2808399000448F;
                libraryRecord.Y *= 3.2808399000448F;
            }
            return libraryRecord;
        }

        /// <summary>
        /// Creates a system Image object using the path stored in the index for the guid specified.
        /// </summary>
        /// <param name="guid">The global unique identifier of the item.</param>
        /// <returns>The image for the specified guid.</returns>
        public static Bitmap GetLibraryObjectImage(Guid guid)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetLibraryObjectImage", LogLevel.Diagnostic);
            string imagePath = GetLibraryObjectImagePath(guid);
            return imagePath != string.Empty ? (Bitmap)Image.FromFile(imagePath) : (Bitmap)Image.FromFile(Path.Combine(Application.StartupPath, "na.bmp"));
        }
        /// <summary>
        /// Creates a string object using the path stored in the index.
        /// </summary>
        /// <param name="guid">The global unique identifier.</param>
        /// <returns>An <see cref="string"/>representing the file nameneme.</returns>
        public static string GetLibraryObjectImagePath(Guid guid)
        {
            SDELog.LogMethod("SYRITIAUtil", "GetLibraryObjectImagePath", LogLevel.Diagnostic);

            string tmb;
            if (thumbnailIndex.TryGetValue(guid, out tmb))
            {
                if (File.Exists(tmb))
                {
                    return tmb;
                }
                thumbnailIndex.Remove(guid);
            }
            string thumbFile = string.Format("*{0}*.jpg", guid);

            Ini ini = new Ini(FSEnvironment.VersionFolder + "\\Settings.ini");

            string thumSource = ini.GetValue("PATHS", "ThumbnailPath",
                                             FSEnvironment.VersionFolder + "\\Thumbs\\");

            if (!Directory.Exists(thumSource))
            {
                thumSource = FSEnvironment.VersionFolder + "\\Thumbs\\";
                ini.SetValue("PATHS", "ThumbnailPath", thumSource);
            }

            string[] x = Directory.GetFiles(thumSource, thumbFile, SearchOption.AllDirectories);

            if (x.Length > 0)
            {
                thumbnailIndex.Add(guid, x[0]);
                return x[0];
            }
            return string.Empty;
        }

        /// <summary>
        /// Creates a new image.
        /// </summary>
        /// <param name="originalImage">The original image.</param>
        /// <returns>The resultant <see cref="Bitmap"/> image.</returns>
        /// <remarks>Ensures a stream lives longer than the image needs to.</remarks>
        public static Bitmap CreateNewImage(Image originalImage)
        {
            SDELog.LogMethod("SYRITIAUtil", "CreateNewImage", LogLevel.Diagnostic);
            Bitmap bitmap = new Bitmap(originalImage.Width, originalImage.Height);
            Graphics graphics = Graphics.FromImage(bitmap);
            graphics.DrawImage(originalImage, 0, 0, originalImage.Width, originalImage.Height);
            graphics.Dispose();
            originalImage.Dispose();
            return bitmap;
        }
        /// <summary>
        /// Gets the LibraryObject dimensions in the form of a <see cref="string"/> that contains the X.XX*X.XX and the selected units.
        /// </summary>
        /// <param name="libraryObject">the <see cref="LibraryObject"/> to be treated.</param>
        /// <param name="scale">The scale.</param>
        /// <returns></returns>
        public static string LibraryObjectDimensions(LibraryObject libraryObject, double scale)
        {
            SDELog.LogMethod("SYRITIAUtil", "LibraryObjectDimensions", LogLevel.Diagnostic);
            double editorWidth = libraryObject.Width * scale;
            double editorLength = libraryObject.Length * scale;

            return string.Format("{0} x {1}{2}", editorWidth.ToString("####0.00"), editorLength.ToString("####0.00 "), DefinedUnits.Dimension);
        }
        /// <summary>
        /// Gets the LibraryObject dimensions in the form of a <see cref="string"/> that contains the X.XX*X.XX and the selected units.
        /// </summary>
        /// <param name="libraryObjectRecord">the <see cref="FSLibraryObjectRecord"/> to be treated.</param>
        /// <param name="scale">The scale.</param>
        /// <returns></returns>
        public static string LibraryObjectDimensions(FSLibraryObjectRecord libraryObjectRecord, double scale)
        {
            SDELog.LogMethod("SYRITIAUtil", "LibraryObjectDimensions", LogLevel.Diagnostic);
            double editorWidth = libraryObjectRecord.X * scale;
            double editorLength = libraryObjectRecord.Y * scale;

            if (DefinedUnits.Dimension == DimensionUnits.Meters)
            {
                editorWidth = editorWidth * 3.2808399000448F;
                editorLength = editorLength * 3.2808399000448F;
            }
            return string.Format("{0} x {1}{2}", editorWidth.ToString("####0.00"), editorLength.ToString("####0.00 "), DefinedUnits.Dimension);
        }

        /// <summary>
        /// Loads the thumbnail index.
        /// </summary>
        public static void LoadThumbnailIndex()
        {
            SDELog.LogMethod("SYRITIAUtil", "LoadThumbnailIndex");
            thumbnailIndex.Clear();
            string docPath = FSEnvironment.VersionFolder + "\\thumbnail.idx";
            if (File.Exists(docPath))
            {
                foreach (string line in File.ReadAllLines(docPath))
                {
                    int separator = line.IndexOf('|');
                    if (separator <= 0) continue;
                    Guid guid;
                    if (!Guid.TryParse(line.Substring(0, separator), out guid)) continue;
                    if (!thumbnailIndex.ContainsKey(guid))
                    {
                        thumbnailIndex.Add(guid, line.Substring(separator + 1));
                    }
                }
            }
        }
        /// <summary>
        /// Saves the thumbnail index.
        /// </summary>
        public static void SaveThumbnailIndex()
        {
            SDELog.LogMethod("SYRITIAUtil", "SaveThumbnailIndex");
            string docPath = FSEnvironment.VersionFolder + "\\thumbnail.idx";
            try
            {
                File.Copy(docPath, docPath + ".bak", true);
            }
            catch
            {
            }
            using (StreamWriter streamWriter = new StreamWriter(docPath))
            {
                foreach (KeyValuePair<Guid, string> entry in thumbnailIndex)
                {
                    streamWriter.WriteLine(entry.Key + "|" + entry.Value);
                }
            }
        }
        /// <summary>
        /// Loads the syritia object list.
        /// </summary>
        public static void LoadSyritiaObjectList()
        {
            SDELog.LogMethod("SYRITIAUtil", "LoadSyritiaObjectList");
            syritiaObjectList.Clear();
            string filePath = FSEnvironment.VersionFolder + "\\syritiaObjectList.dat";
            if (File.Exists(filePath))
            {
                foreach (string line in File.ReadAllLines(filePath))
                {
                    FSLibraryObjectRecord objectRecord = new FSLibraryObjectRecord(line);
                    if (!syritiaObjectList.ContainsKey(objectRecord.GUID))
                    {
                        syritiaObjectList.Add(objectRecord.GUID, objectRecord);
                    }
                }
            }
        }
        /// <summary>
        /// Loads the stock object list.
        /// </summary>
        public static void LoadStockObjectList()
        {
            SDELog.LogMethod("SYRITIAUtil", "LoadStockObjectList");
            stockObjectList.Clear();
            string filePath = FSEnvironment.VersionFolder + "\\modelList.dat";
            if (File.Exists(filePath))
            {
                foreach (string line in File.ReadAllLines(filePath))
                {
                    FSLibraryObjectRecord objectRecord = new FSLibraryObjectRecord(line);
                    if (!stockObjectList.ContainsKey(objectRecord.GUID))
                    {
                        stockObjectList.Add(objectRecord.GUID, objectRecord);
                    }
                }
            }
        }
        /// <summary>
        /// Loads the stock com list.
        /// </summary>
        public static void LoadStockComList()
        {
            SDELog.LogMethod("SYRITIAUtil", "LoadStockComList");
            StockComList.Clear();
            string filePath = FSEnvironment.VersionFolder + "\\comList.dat";
            if (File.Exists(filePath))
            {
                foreach (string line in File.ReadAllLines(filePath))
                {
                    FSComRecord comRecord = new FSComRecord(line);
                    StockComList.Add(comRecord);
                }
            }
        }


        /// <summary>
        /// Saves the syritia object list.
        /// </summary>
        public static void SaveSyritiaObjectList()
        {
            SDELog.LogMethod("SYRITIAUtil", "SaveSyritiaObjectList");
            string docPath = FSEnvironment.VersionFolder + "\\syritiaObjectList.dat";

            // If the file exists, make a backup.
            if (File.Exists(docPath))
            {
                // remove old back if exists
                string docPathBackup = docPath + ".bak";
                if (File.Exists(docPathBackup))
                {
                    File.Delete(docPathBackup);
                }
                File.Move(docPath, docPath + ".bak");
            }
            using (StreamWriter streamWriter = new StreamWriter(docPath))
            {
                foreach (KeyValuePair<Guid, FSLibraryObjectRecord> keyValuePair in syritiaObjectList)
                {
                    if (keyValuePair.Value.Name.ToUpper() != "*DELETE*")
                    {
                        streamWriter.WriteLine(keyValuePair.Value.Serialize());
                    }
                }
            }
        }
        /// <summary>
        /// Saves the stock object list.
        /// </summary>
        public static void SaveStockObjectList()
        {
            SDELog.LogMethod("SYRITIAUtil", "SaveStockObjectList");
            string docPath = FSEnvironment.VersionFolder + "\\modelList.dat";

            // If the file exists, make a backup.
            if (File.Exists(docPath))
            {
                // remove old back if exists
                string docPathBackup = docPath + ".bak";
                if (File.Exists(docPathBackup))
                {
                    File.Delete(docPathBackup);
                }
                File.Move(docPath, docPath + ".bak");
            }
            using (StreamWriter streamWriter = new StreamWriter(docPath))
            {
                foreach (KeyValuePair<Guid, FSLibraryObjectRecord> keyValuePair in stockObjectList)
                {
                    if (keyValuePair.Value.Name.ToUpper() != "*DELETE*")
                    {
                        streamWriter.WriteLine(keyValuePair.Value.Serialize());
                    }
                }
            }
        }
        /// <summary>
        /// Updates the state of the caps lock.
        /// </summary>
        public static void UpdateCapsLock()
        {
            SYRITIANativeMethods.GetKeyState(20);
        }

        /// <summary>
        /// Simulates a key press.
        /// </summary>
        public static void SimulateKeyPress(Keys keyCode)
        {
            SYRITIANativeMethods.keybd_event((Byte)keyCode, 0x45, 1, (UIntPtr)0);
            SYRITIANativeMethods.keybd_event((Byte)keyCode, 0x45, 1 | 2, (UIntPtr)0);
        }

        /// <summary>
        /// The shared node items list.
        /// </summary>

        public static List<SYRITIAShapeBase> NodeList = new List<SYRITIAShapeBase>();
        /// <summary>
        /// The shared Ini settings object.
        /// </summary>

        public static Ini Settings = new Ini();
        /// <summary>
        /// The stock airport list item.
        /// </summary>

        public static Dictionary<string, FSNameRecord> StockAirportList = new Dictionary<string, FSNameRecord>();

        /// <summary>
        /// The stock fully parsed list of com records.
        /// </summary>

        public static List<FSComRecord> StockComList = new List<FSComRecord>();
        /// <summary>
        /// The stock fix list item.
        /// </summary>

        public static List<byte[]> StockFixList = new List<byte[]>();
        /// <summary>
        /// The stock navigation list item.
        /// </summary>
        public static Dictionary<string, FSNavRecord> StockNavaidList = new Dictionary<string, FSNavRecord>();
        /// <summary>
        /// The stock waypoint list item.
        /// </summary>

        public static Dictionary<string, FSWaypointRecord> StockWaypointList = new Dictionary<string, FSWaypointRecord>();
        /// <summary>
        /// The SYRITIA object list item.
        /// </summary>
        private static Dictionary<Guid, FSLibraryObjectRecord> syritiaObjectList = G.SyritiaObjectDictionary;
        /// <summary>
        /// The stock library list item.
        /// </summary>
        private static Dictionary<Guid, FSLibraryObjectRecord> stockObjectList = FSGlobal.StockObjectList;

        /// <summary>
        /// The thumbnail index.
        /// </summary>
        private static Dictionary<Guid, string> thumbnailIndex = new Dictionary<Guid, string>();

        private static List<FSLibraryObjectRecord> userModelList = new List<FSLibraryObjectRecord>();


    }
}

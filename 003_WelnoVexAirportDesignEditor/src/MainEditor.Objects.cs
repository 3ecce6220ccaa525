using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Nodes;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.EventHandlers;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Interfaces;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.AirportDesignEditor.UndoRedo;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>
    /// Adding objects on the map. The Objects menu, and the add modes that ModeType names, choose
    /// a kind: a click places a point object at the pointer; runways and guides take two clicks
    /// (one end, then the other); taxiways, aprons, edge lights and custom ground polygons are
    /// drawn point by point and ended with a double click; fences are drawn by the fence handler.
    /// Each object goes into the open airport (or the project, for navaids and placed objects),
    /// is drawn by its shape through DrawingServices and is added as one undo step.
    /// </summary>
    public partial class MainEditor
    {
        /// <summary>The kinds that one click places, each making its record at the point given.</summary>
        public static readonly Dictionary<string, Func<FSPoint, SceneryBase>> PointKinds = new Dictionary<string, Func<FSPoint, SceneryBase>>
        {
            { "Parking", p => new TaxiwayParking { Position = p } },
            { "Taxi Sign", p => new TaxiwaySign { Position = p, Label = "l1A" } },
            { "Jetway", p => new Jetway { Position = p } },
            { "Start", p => new Start { Position = p } },
            { "Helipad", p => new Helipad { Position = p } },
            { "Tower", p => new Tower { Position = p } },
            { "Windsock", p => new Windsock { Position = p } },
            { "VOR/DME", p => new Vor { Position = p, Ident = "VOR", VorName = "VOR", Frequency = 113.0, DmePresent = true } },
            { "ILS", p => newIls(p) },
            { "NDB", p => new Ndb { Position = p } },
            { "TACAN", p => new Tacan { Position = p } },
            { "Marker", p => new Marker { Position = p } },
            { "Waypoint", p => new Waypoint { Position = p } },
            { "Approach", p => newApproach(p) },
            { "Generic Building", p => placed(SceneryObjectType.GenericBuilding, p, new FlatRoofBuilding()) },
            { "Effect", p => placed(SceneryObjectType.Effect, p, new Effect { EffectName = "fx_beacon" }) },
            { "Trigger", p => placed(SceneryObjectType.Trigger, p, newTrigger()) },
            { "Comment", p => new Comment { Position = p, Text = "Comment" } },
            { "Helper Shape", p => new HelperShape { Position = p } },
            { "Position Marker", p => new PositionMarker { Position = p } },
        };

        /// <summary>The kinds drawn point by point: the number of points that ends one, 0 for a double click.</summary>
        public static readonly Dictionary<string, int> DrawnKinds = new Dictionary<string, int>
        {
            { "Runway", 2 }, { "Guide", 2 }, { "Taxiway", 0 }, { "Apron", 0 }, { "Edge Lights", 0 }, { "Custom Ground Polygon", 0 }, { "Custom Ground Line", 0 },
        };

        private string addKind;
        private Func<FSPoint, SceneryBase> addLibraryObject;
        private readonly List<FSPoint> drawnPoints = new List<FSPoint>();
        private SceneryBase lastTaxiNode;
        private PPath drawnLine;
        private FenceHandler fenceHandler;
        private SceneryObjectType fenceType = SceneryObjectType.FenceNoClamp;
        private ExcludeHandler excludeHandler;

        partial void InitializeObjects()
        {
            ToolStripMenuItem objects = Menu("&Objects");
            foreach (string kind in DrawnKinds.Keys.Concat(PointKinds.Keys).Concat(new[] { "Boundary Fence", "Blast Fence", "Exclusion Rectangle", "Background Image..." }))
            {
                string value = kind;
                objects.DropDownItems.Add(value, null, (s, e) => startAdding(value));
            }
            var library = new ToolStripMenuItem("&Library Object");
            objects.DropDownItems.Add(library);
            // The library objects loaded at start: the editor's list, then the stock models.
            EventHandler fill = (s, e) =>
            {
                library.DropDownItems.Clear();
                foreach (FSLibraryObjectRecord record in G.SyritiaObjectDictionary.Values.Concat(FSGlobal.StockObjectList.Values).Distinct().Take(40))
                {
                    FSLibraryObjectRecord chosen = record;
                    library.DropDownItems.Add(string.IsNullOrEmpty(record.Name) ? record.GUID.ToString() : record.Name, null,
                        (s2, e2) => { startAdding("Library Object"); addLibraryObject = p => NewLibraryObject(chosen, p); });
                }
            };
            fill(null, EventArgs.Empty);
            library.DropDownOpening += fill;
            Canvas.AddInputEventListener(new AddInputHandler(this));
            // The grid at G.GridSpacing, under the airport; drawn again for each project loaded.
            var grid = new ToolStripMenuItem("&Grid") { CheckOnClick = true };
            grid.CheckedChanged += (s, e) => showGrid(grid.Checked);
            Menu("&View").DropDownItems.Add(grid);
            ProjectLoaded += (s, e) =>
            {
                startFenceHandler();
                showGrid(grid.Checked);
            };
        }

        private static void showGrid(bool show)
        {
            if (G.Layers == null) return;
            if (show) G.Grid.DrawGrid();
            else G.Layers.RemoveShapeFromLayer(G.Grid);
        }

        private void startAdding(string kind)
        {
            stopDrawing();
            addKind = kind;
            addLibraryObject = null;
            switch (kind)
            {
                case "Boundary Fence": case "Blast Fence":
                    // The fence handler draws the kind its type stands for: no clamp a boundary fence, else a blast fence.
                    fenceType = kind == "Blast Fence" ? SceneryObjectType.FenceBlast : SceneryObjectType.FenceNoClamp;
                    startFenceHandler();
                    G.CurrentMode = ModeType.AddFence;
                    break;
                case "Apron": G.CurrentMode = ModeType.AddApron; break;
                case "Edge Lights": G.CurrentMode = ModeType.EdgeLights; break;
                case "Parking": G.CurrentMode = ModeType.AddParking; break;
                default: G.CurrentMode = ModeType.Pointer; break;
            }
            ShowStatus("Add " + kind + ": " + (kind == "Exclusion Rectangle" ? "drag a rectangle on the map" : DrawnKinds.ContainsKey(kind) || kind.EndsWith("Fence")
                ? "click each point on the map" + (kind == "Runway" || kind == "Guide" ? " (two ends)" : ", double-click to finish") : "click on the map"));
        }

        /// <summary>The kind the current mode adds where the Objects menu chose none.</summary>
        private string currentKind()
        {
            switch (G.CurrentMode)
            {
                case ModeType.AddApron: return "Apron";
                case ModeType.EdgeLights: return "Edge Lights";
                case ModeType.AddParking: return "Parking";
                case ModeType.Pointer: return addKind;
                default: return null;
            }
        }

        private void stopDrawing()
        {
            drawnPoints.Clear();
            lastTaxiNode = null;
            if (drawnLine != null) Canvas.Layer.RemoveChild(drawnLine);
            drawnLine = null;
        }

        private void onMapClick(PInputEventArgs e)
        {
            string kind = currentKind();
            if (kind == null || kind == "Exclusion Rectangle" || FSEnvironment.CurrentAirport == null) return;
            // While adding, a press selects nothing, so that the double click that ends a drawing
            // does not open the properties of what lies under it.
            G.Selection.ClearAll();
            FSPoint at = U.GetCurrentMouseCoordinates(e);
            G.Group = new StateGroup();
            if (kind == "Background Image...")
            {
                GetPathArgs pick = DialogHelper.OpenFile("Background Image", G.DefaultProjectSettings.ProjectFolder, "Images|*.png;*.jpg;*.jpeg;*.bmp;*.gif");
                if (pick.Result == DialogResult.OK) AddObject(NewBackgroundImage(pick.SelectedPath, at));
                doneAdding(kind);
            }
            else if (kind == "Taxiway")
            {
                // A press on the last point (the second of a double click) adds nothing.
                SceneryBase node = taxiNodeAt(e);
                if (node != null && node == lastTaxiNode) return;
                node = node ?? AddObject(new TaxiwayPoint { Position = at });
                if (lastTaxiNode != null) AddObject(NewTaxiPath(lastTaxiNode, node));
                lastTaxiNode = node;
            }
            else if (DrawnKinds.ContainsKey(kind))
            {
                FSPoint last = drawnPoints.LastOrDefault();
                if (last != null && last.Latitude.Decimal == at.Latitude.Decimal && last.Longitude.Decimal == at.Longitude.Decimal) return;
                drawnPoints.Add(at);
                if (drawnLine == null) Canvas.Layer.AddChild(drawnLine = new PPath { Pen = new Pen(Color.Black, 0), Brush = null, Pickable = false });
                drawnLine.Reset();
                PointF[] line = drawnPoints.Select(p => CoordinateTransforms.CoordinatesToOffsetXY(p, FSEnvironment.CoordMathMethod)).ToArray();
                for (int i = 1; i < line.Length; i++) drawnLine.AddLine(line[i - 1].X, line[i - 1].Y, line[i].X, line[i].Y);
                if (drawnPoints.Count == DrawnKinds[kind]) finishDrawing(kind);
            }
            else
            {
                Func<FSPoint, SceneryBase> make = addLibraryObject;
                if (make == null && PointKinds.ContainsKey(kind)) make = PointKinds[kind];
                if (make != null) AddObject(make(at));
                if (G.CurrentMode == ModeType.Pointer) doneAdding(kind);
            }
            finishAdd();
        }

        private void onMapDoubleClick()
        {
            string kind = currentKind();
            if (kind == null || G.CurrentMode == ModeType.AddFence) return;
            G.Group = new StateGroup();
            if (kind != "Taxiway" && DrawnKinds.ContainsKey(kind)) finishDrawing(kind);
            else
            {
                stopDrawing();
                doneAdding(kind);
            }
            finishAdd();
        }

        private void finishDrawing(string kind)
        {
            SceneryBase item = NewDrawnObject(kind, drawnPoints);
            stopDrawing();
            if (item == null) return;
            doneAdding(kind);
            AddObject(item);
            var ground = item.Tag as ICustomGroundShape;
            // A new ground polygon or line is made in part 001's editor; left unconfirmed, it is not kept.
            if (ground != null && !ground.EditProperties())
            {
                ((SYRITIAShapeBase)ground).CleanUp();
                item.Parent.RemoveItem(item);
                G.Group = new StateGroup();
                ShowStatus(kind + " cancelled");
            }
            // Confirmed, it is drawn selected: the selection holds it.
            else if (ground != null) G.Selection.Click((SYRITIAShapeBase)ground, false);
        }

        private void doneAdding(string kind)
        {
            addKind = null;
            G.CurrentMode = ModeType.Pointer;
            ShowStatus(kind.TrimEnd('.') + " added");
        }

        private void finishAdd()
        {
            if (G.Group.Items.Count == 0) return;
            G.UndoRedoManager.Do(G.Group);
            G.Group = new StateGroup();
            G.ProjectIsDirty = true;
        }

        /// <summary>
        /// The taxi point or parking spot under the pointer (within 8 pixels, or the spot's
        /// radius), which a taxiway links to rather than making a new point.
        /// </summary>
        private static SceneryBase taxiNodeAt(PInputEventArgs e)
        {
            float near = 8 / Math.Max(G.CurrentZoom, 0.001f);
            var nodes = U.GetTaxiPointList().Cast<SceneryBase>().Concat(FSEnvironment.CurrentAirport.Items
                .Where(c => c.Type == SceneryObjectType.TaxiwayParkingCollection).SelectMany(c => c.Items));
            return nodes.Select(n => new { n, p = CoordinateTransforms.CoordinatesToOffsetXY(n, FSEnvironment.CoordMathMethod) })
                .Select(x => new { x.n, d = Math.Sqrt((x.p.X - e.Position.X) * (x.p.X - e.Position.X) + (x.p.Y - e.Position.Y) * (x.p.Y - e.Position.Y)) })
                .Where(x => x.d <= near + ((x.n as TaxiwayParking)?.Radius ?? 0)).OrderBy(x => x.d).Select(x => x.n).FirstOrDefault();
        }

        #region The records

        /// <summary>
        /// Puts the new object where the project keeps its kind, draws it and its items through
        /// their shapes, and adds it to the undo group G.Group.
        /// </summary>
        public static SceneryBase AddObject(SceneryBase item)
        {
            Airport airport = FSEnvironment.CurrentAirport;
            SceneryBase parent = ParentFor(item, airport);
            var parking = item as TaxiwayParking;
            if (parking != null)
            {
                parking.Index = parent.Items.Count;
                parking.Number = parking.ParkingType.ToString().Contains("GATE")
                    ? U.NextGateParkingNumber((TaxiParkingCollection)parent) : U.NextRampParkingNumber((TaxiParkingCollection)parent);
            }
            var point = item as TaxiwayPoint;
            if (point != null)
            {
                TaxiPointIndexer.BuildIndex();
                point.Index = TaxiPointIndexer.GetIndex();
            }
            item.Parent = parent;
            parent.Items.Add(item);
            var jetway = item as Jetway;
            if (jetway != null)
            {
                // A jetway serves the nearest parking spot.
                jetway.Parking = collection(airport, SceneryObjectType.TaxiwayParkingCollection).Items.OfType<TaxiwayParking>()
                    .OrderBy(p => FSMath.Distance(p.Position, item.Position)).FirstOrDefault();
                if (jetway.Parking != null)
                {
                    jetway.ParkingNumber = jetway.Parking.Number;
                    jetway.GateName = jetway.Parking.ParkingName;
                }
            }
            drawTree(item);
            if (item.Tag is SYRITIAShapeBase) G.Group.AddItem(new ObjectState((SYRITIAShapeBase)item.Tag, SYRITIAStateType.Add));
            return item;
        }

        private static void drawTree(SceneryBase item)
        {
            DrawingServices.CreateShape(item);
            // A vertex-drawn shape has made its vertices' shapes itself, as when a project is opened.
            if (item is TaxiwayParking || item.Tag is IVertexBasedShape) return;
            foreach (SceneryBase child in item.Items) drawTree(child);
        }

        /// <summary>Where the project keeps a new object of this kind.</summary>
        public static SceneryBase ParentFor(SceneryBase item, Airport airport)
        {
            switch (item.Type)
            {
                case SceneryObjectType.TaxiwayPoint: return collection(airport, SceneryObjectType.TaxiwayPointCollection);
                case SceneryObjectType.TaxiwayParking: return collection(airport, SceneryObjectType.TaxiwayParkingCollection);
                case SceneryObjectType.TaxiwayPath: return collection(airport, SceneryObjectType.TaxiwayPathCollection);
                case SceneryObjectType.TaxiwaySign: return collection(airport, SceneryObjectType.TaxiwaySignCollection);
                case SceneryObjectType.ApronEdgeLights: return collection(airport, SceneryObjectType.ApronLightCollection);
                case SceneryObjectType.Ils:
                    // An ILS belongs to the runway whose end it stands nearest to.
                    return airport.Items.OfType<Runway>().OrderBy(r => endDistance(r, item.Position)).FirstOrDefault() ?? (SceneryBase)airport;
                case SceneryObjectType.Runway: case SceneryObjectType.Start: case SceneryObjectType.Helipad:
                case SceneryObjectType.ControlTower: case SceneryObjectType.Windsock: case SceneryObjectType.Jetway:
                case SceneryObjectType.Apron: case SceneryObjectType.Approach: case SceneryObjectType.Fence:
                case SceneryObjectType.FenceBlast: case SceneryObjectType.FenceClamp: case SceneryObjectType.FenceNoClamp:
                    return airport;
                default: return airport.Parent;
            }
        }

        /// <summary>
        /// The airport's collection of that type, made where it has none; the taxi points and
        /// parking spots come before the paths, whose shapes join theirs.
        /// </summary>
        private static SceneryBase collection(Airport airport, SceneryObjectType type)
        {
            SceneryBase found = airport.Items.FirstOrDefault(i => i.Type == type);
            if (found != null) return found;
            if (type == SceneryObjectType.TaxiwayPathCollection)
            {
                collection(airport, SceneryObjectType.TaxiwayPointCollection);
                collection(airport, SceneryObjectType.TaxiwayParkingCollection);
            }
            switch (type)
            {
                case SceneryObjectType.TaxiwayParkingCollection: found = new TaxiParkingCollection(); break;
                case SceneryObjectType.TaxiwayPathCollection: found = new TaxiPathCollection(); break;
                case SceneryObjectType.ApronLightCollection: found = new ApronEdgeLightCollection(); break;
                default: found = new SceneryObject { Type = type }; break;
            }
            found.Parent = airport;
            airport.Items.Add(found);
            return found;
        }

        /// <summary>A taxi path from one taxi point to another, or to a parking spot.</summary>
        public static TaxiwayPath NewTaxiPath(SceneryBase from, SceneryBase to)
        {
            if (from is TaxiwayParking) { SceneryBase swap = from; from = to; to = swap; }
            var parking = to as TaxiwayParking;
            return new TaxiwayPath
            {
                PathStart = ((TaxiwayPoint)from).Index,
                PathEnd = parking?.Index ?? ((TaxiwayPoint)to).Index,
                PathType = parking != null ? TaxiPathType.Parking : TaxiPathType.Taxi,
                Position = new FSPoint(from.Position.Latitude.Decimal, from.Position.Longitude.Decimal),
            };
        }

        /// <summary>An object drawn through the points given, or null when they are too few for it.</summary>
        public static SceneryBase NewDrawnObject(string kind, IList<FSPoint> points)
        {
            SceneryBase item;
            switch (kind)
            {
                case "Runway":
                    if (points.Count < 2) return null;
                    // The runway lies between the two ends clicked; its heading names its ends.
                    var runway = new Runway { Parent = FSEnvironment.CurrentAirport, Length = mapDistance(points[0], points[1]) };
                    runway.Position = new FSPoint((points[0].Latitude.Decimal + points[1].Latitude.Decimal) / 2, (points[0].Longitude.Decimal + points[1].Longitude.Decimal) / 2);
                    runway.Heading = mapBearing(points[0], points[1]);
                    return runway;
                case "Guide":
                    if (points.Count < 2) return null;
                    var args = new NewGuideEventArgs { Location = points[0], Length = new FSDimension(mapDistance(points[0], points[1])), Heading = mapBearing(points[0], points[1]) };
                    // The guide keeps its length in the units the editor shows.
                    return new Guide { Position = args.Location, Length = args.Length.Value, Heading = args.Heading };
                case "Apron": item = new Apron(); break;
                case "Edge Lights": item = new EdgeLights(); break;
                case "Custom Ground Polygon": item = new CustomGroundPoly(); break;
                case "Custom Ground Line": item = new CustomGroundLine(); break;
                default: return null;
            }
            if (points.Count < (kind == "Edge Lights" || kind == "Custom Ground Line" ? 2 : 3)) return null;
            foreach (FSPoint p in points)
                item.AddItem("Vertex").Position = new FSPoint(p.Latitude.Decimal, p.Longitude.Decimal);
            item.Centroid();
            return item;
        }

        /// <summary>Metres on the map from the point to the nearer end of the runway.</summary>
        private static double endDistance(Runway runway, FSPoint at)
        {
            PointF c = CoordinateTransforms.CoordinatesToOffsetXY(runway, FSEnvironment.CoordMathMethod), p = CoordinateTransforms.CoordinatesToOffsetXY(at, FSEnvironment.CoordMathMethod);
            double h = runway.Heading * Math.PI / 180, dx = Math.Sin(h) * runway.Length / 2, dy = -Math.Cos(h) * runway.Length / 2;
            return Math.Min(Math.Sqrt(Math.Pow(p.X - c.X - dx, 2) + Math.Pow(p.Y - c.Y - dy, 2)), Math.Sqrt(Math.Pow(p.X - c.X + dx, 2) + Math.Pow(p.Y - c.Y + dy, 2)));
        }

        /// <summary>Metres between two points as the map places them.</summary>
        private static double mapDistance(FSPoint a, FSPoint b)
        {
            PointF p = CoordinateTransforms.CoordinatesToOffsetXY(a, FSEnvironment.CoordMathMethod), q = CoordinateTransforms.CoordinatesToOffsetXY(b, FSEnvironment.CoordMathMethod);
            return Math.Sqrt((q.X - p.X) * (q.X - p.X) + (q.Y - p.Y) * (q.Y - p.Y));
        }

        /// <summary>Degrees true from a to b on the map (north up, map Y grows southward).</summary>
        private static double mapBearing(FSPoint a, FSPoint b)
        {
            PointF p = CoordinateTransforms.CoordinatesToOffsetXY(a, FSEnvironment.CoordMathMethod), q = CoordinateTransforms.CoordinatesToOffsetXY(b, FSEnvironment.CoordMathMethod);
            return FSMath.BoxBearing(Math.Atan2(q.X - p.X, p.Y - q.Y) * 180 / Math.PI);
        }

        private static Vor newIls(FSPoint at)
        {
            var ils = new Vor { Type = SceneryObjectType.Ils, Position = at, Ident = "IXX", VorName = "ILS", Frequency = 110.1, DmePresent = true, GlideslopePresent = true };
            ils.Dme = new DME { Position = new FSPoint(at.Latitude.Decimal, at.Longitude.Decimal) };
            ils.Glideslope = new GlideSlope { Position = new FSPoint(at.Latitude.Decimal, at.Longitude.Decimal) };
            return ils;
        }

        /// <summary>A fuel trigger over a square of 60 feet about its place.</summary>
        private static Trigger newTrigger()
        {
            var fuel = new FuelTrigger();
            foreach (var corner in new[] { new PointF(-30, -30), new PointF(30, -30), new PointF(30, 30), new PointF(-30, 30) })
                fuel.Items.Add(new BiasVertex { BiasX = corner.X, BiasZ = corner.Y, Parent = fuel });
            var trigger = new Trigger();
            fuel.Parent = trigger;
            trigger.Items.Add(fuel);
            return trigger;
        }

        /// <summary>
        /// An approach from the place clicked to the airport: its legs, the first an initial fix, fly
        /// to IAF (there), FAF (half way) and MAP (the airport reference point), added as waypoints;
        /// the fixes of a later approach are numbered after it (IAF2, ...).
        /// </summary>
        private static Approach newApproach(FSPoint at)
        {
            Airport airport = FSEnvironment.CurrentAirport;
            int count = airport.Items.OfType<Approach>().Count();
            string[] fixes = new[] { "IAF", "FAF", "MAP" }.Select(f => count == 0 ? f : f + (count + 1)).ToArray();
            var approach = new Approach { Position = at, FixIdent = fixes[1] };
            for (int i = 0; i < fixes.Length; i++)
            {
                AddObject(new Waypoint { WaypointIdent = fixes[i], Position = new FSPoint(at.Latitude.Decimal + (airport.Latitude - at.Latitude.Decimal) * i / 2,
                    at.Longitude.Decimal + (airport.Longitude - at.Longitude.Decimal) * i / 2) });
                approach.Items.Add(new Leg { LegType = i == 0 ? LegType.IF : LegType.TF, FixIdent = fixes[i], Parent = approach });
            }
            return approach;
        }

        private static SceneryObject placed(SceneryObjectType type, FSPoint at, SceneryBase content)
        {
            var item = new SceneryObject { Type = type, Position = at };
            content.Parent = item;
            item.Items.Add(content);
            return item;
        }

        /// <summary>A placed library object showing the model of the record chosen from the loaded list.</summary>
        public static SceneryObject NewLibraryObject(FSLibraryObjectRecord record, FSPoint at)
        {
            return placed(SceneryObjectType.LibraryObject, at, new LibraryObject { GUID = record.GUID, Name = record.Name });
        }

        /// <summary>An exclusion rectangle between the two corners dragged, north up, in the metres its record keeps.</summary>
        public static ExclusionRectangle NewExclusionRectangle(FSPoint start, FSPoint end)
        {
            var exclude = new ExclusionRectangle { Position = new FSPoint((start.Latitude.Decimal + end.Latitude.Decimal) / 2, (start.Longitude.Decimal + end.Longitude.Decimal) / 2) };
            exclude.ExcludeHeight = Math.Abs(start.Latitude.Decimal - end.Latitude.Decimal) * 111120.0;
            exclude.ExcludeWidth = Math.Abs(start.Longitude.Decimal - end.Longitude.Decimal) * 111120.0 * Math.Cos(exclude.Position.Latitude.Radians);
            return exclude;
        }

        /// <summary>A background image of the picture file, its middle where the user clicked.</summary>
        public static BackGroundImage NewBackgroundImage(string file, FSPoint at)
        {
            return new BackGroundImage { Position = at, Filename = file };
        }

        #endregion

        #region Input

        /// <summary>Draws fences with the first commit's handler while the mode is AddFence.</summary>
        private class FenceHandler : SYRITIANewFenceHandler
        {
            public FenceHandler(PLayer lineLayer, PLayer drawLayer, SceneryObjectType type, Airport airport)
                : base(lineLayer, drawLayer, lineLayer, type, airport, G.ReferencePoint, G.ReferenceOffset,
                       G.ColorSettings, G.UndoRedoManager, G.Group)
            {
                // The profiles the properties dialog offers by default; none loaded, the empty GUID.
                BoundaryGuid = G.DefaultBoundaryFence.Guid ?? Guid.Empty.ToString();
                BlastGuid = G.DefaultBlastFence.Guid ?? Guid.Empty.ToString();
            }

            public override bool DoesAcceptEvent(PInputEventArgs e)
            {
                return G.CurrentMode == ModeType.AddFence && base.DoesAcceptEvent(e);
            }

            public override void OnDoubleClick(object sender, PInputEventArgs e)
            {
                base.OnDoubleClick(sender, e);
                G.ProjectIsDirty = true;
            }
        }

        private void startFenceHandler()
        {
            if (fenceHandler != null) Canvas.RemoveInputEventListener(fenceHandler);
            if (excludeHandler != null) Canvas.RemoveInputEventListener(excludeHandler);
            fenceHandler = null;
            excludeHandler = null;
            stopDrawing();
            if (FSEnvironment.CurrentAirport == null) return;
            fenceHandler = new FenceHandler(Canvas.Layer, G.Layers.GetLayer(new SYRITIAShapeBase { ShapeType = ShapeType.Fence }), fenceType, FSEnvironment.CurrentAirport);
            Canvas.AddInputEventListener(fenceHandler);
            excludeHandler = new ExcludeHandler(this, Canvas.Layer);
            excludeHandler.NewExclude += (start, end) =>
            {
                G.Group = new StateGroup();
                AddObject(NewExclusionRectangle(start, end));
                doneAdding("Exclusion Rectangle");
                finishAdd();
            };
            Canvas.AddInputEventListener(excludeHandler);
        }

        /// <summary>Drags exclusion rectangles with the first commit's shape handler while Exclusion Rectangle is being added.</summary>
        private class ExcludeHandler : SYRITIANewShapeHandler
        {
            private readonly MainEditor editor;

            public ExcludeHandler(MainEditor editor, PLayer layer) : base(layer, G.ReferencePoint, G.ReferenceOffset, true)
            {
                this.editor = editor;
            }

            public override bool DoesAcceptEvent(PInputEventArgs e)
            {
                return editor.addKind == "Exclusion Rectangle" && base.DoesAcceptEvent(e);
            }
        }

        private class AddInputHandler : PBasicInputEventHandler
        {
            private readonly MainEditor editor;

            public AddInputHandler(MainEditor editor)
            {
                this.editor = editor;
            }

            public override void OnMouseDown(object sender, PInputEventArgs e)
            {
                if (e.Button == MouseButtons.Left) editor.onMapClick(e);
                else if (editor.addKind != null || G.CurrentMode != ModeType.Pointer) editor.onMapDoubleClick();
            }

            public override void OnDoubleClick(object sender, PInputEventArgs e)
            {
                editor.onMapDoubleClick();
            }

            /// <summary>
            /// After the map has moved the selection, the taxi links of each moved taxi point or
            /// parking spot are drawn anew between their ends (the points draw their links only on
            /// every TaxiLinkDragFactor-th step of a drag).
            /// </summary>
            public override void OnMouseUp(object sender, PInputEventArgs e)
            {
                foreach (SYRITIAShapeBase node in G.Selection.Items.Where(s => s.ShapeType == ShapeType.TaxiPoint || s.ShapeType == ShapeType.Parking).ToList())
                {
                    foreach (SYRITIAShapeBase link in node.Items.OfType<SYRITIATaxipath>()) link.Draw(DrawType.Normal);
                    if (node is SYRITIATaxiPoint) U.DrawJunctions(node);
                }
            }
        }

        #endregion
    }
}

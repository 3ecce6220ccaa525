using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Listers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>
    /// The Lists menu: one entry per list type opens the Lister (G.List, mode Lists) on it; the
    /// Lister's events act on the map: select and centre, delete as one undo step, redraw, dirty.
    /// </summary>
    public partial class MainEditor
    {
        private ToolStripMenuItem listsMenu;

        partial void InitializeLists()
        {
            listsMenu = Menu("&Lists");
            foreach (ListType type in Enum.GetValues(typeof(ListType)))
            {
                if (type == ListType.SceneryBase || type == ListType.NotSet) continue;
                ListType value = type;
                listsMenu.DropDownItems.Add(new ToolStripMenuItem(value.GetDescription(), null, (s, e) => ShowList(value)) { Tag = value });
            }
            listsMenu.DropDownOpening += (s, e) =>
            {
                foreach (ToolStripMenuItem item in listsMenu.DropDownItems)
                {
                    item.Enabled = FSEnvironment.CurrentAirport != null;
                    item.Checked = G.List != null && (ListType)item.Tag == G.CurrentListType;
                }
            };
            ProjectLoaded += (s, e) =>
            {
                G.List?.Close();
                // The taxi point index that the Lister's re-index reports from.
                TaxiPointIndexer.BuildIndex();
            };
        }

        /// <summary>Opens the Lister on the list type, or shows that list in the open one.</summary>
        public Lister ShowList(ListType listType)
        {
            if (G.List != null)
            {
                G.List.LoadList(listType);
                G.List.Activate();
                return G.List;
            }
            var lister = G.List = new Lister(listType);
            lister.ListSelectionChanged += (shape, zoom, useZoom) =>
            {
                if (shape == null) return;
                G.Selection.Click(shape, false);
                CenterOn(shape, useZoom ? zoom / 100f : G.CurrentZoom);
            };
            lister.DeleteObject += shapes =>
            {
                G.Selection.ClearAll();
                foreach (SYRITIAShapeBase shape in shapes) G.Selection.Add(shape);
                DeleteSelection();
            };
            lister.ListIsDirty += () => G.ProjectIsDirty = true;
            lister.ComChanged += () => G.ProjectIsDirty = true;
            lister.TaxiDesignatorChanged += names =>
            {
                // The links' colours follow their designator index, which the delete renumbered.
                foreach (SYRITIAShapeBase shape in U.GetSyritiaNodeList(FSEnvironment.SceneryFile).Where(p => p.SceneryObject?.Type == SceneryObjectType.TaxiwayPath))
                    shape.Draw(DrawType.Normal);
                G.ProjectIsDirty = true;
            };
            lister.TaxinameChanged += name =>
            {
                // A designator picked in the list selects the links that carry it.
                G.Selection.ClearAll();
                foreach (SYRITIAShapeBase shape in U.GetSyritiaNodeList(FSEnvironment.SceneryFile))
                    if ((shape.SceneryObject as TaxiwayPath)?.TaxiNameIndex == name.Index) G.Selection.Add(shape);
                ShowStatus("Taxiway " + name.Name + ": " + G.Selection.Count + " links");
            };
            lister.OpenApproach += approach =>
            {
                G.ApproachInEditor = approach?.Name;
                EditApproach(approach);
            };
            lister.ListTypeChanged += (from, to) => ShowStatus("List: " + to.GetDescription());
            lister.FormClosed += (s, e) =>
            {
                G.List = null;
                G.CurrentMode = ModeType.Pointer;
            };
            G.CurrentMode = ModeType.Lists;
            lister.Show(this);
            return lister;
        }

        /// <summary>Approach editing, where it is joined; a null approach clears the editor.</summary>
        partial void EditApproach(Approach approach);

        /// <summary>Puts the middle of the shape in the middle of the map at the zoom given.</summary>
        private void CenterOn(SYRITIAShapeBase shape, float zoom)
        {
            RectangleF bounds = shape.GlobalBounds;
            PointF centre = bounds.IsEmpty ? CoordinateTransforms.CoordinatesToOffsetXY(shape.SceneryObject, FSEnvironment.CoordMathMethod)
                : new PointF(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2);
            Canvas.Camera.ViewMatrix = new System.Drawing.Drawing2D.Matrix(zoom, 0, 0, zoom,
                Canvas.Width / 2f - zoom * centre.X, Canvas.Height / 2f - zoom * centre.Y);
            zoomChanged();
        }
    }
}

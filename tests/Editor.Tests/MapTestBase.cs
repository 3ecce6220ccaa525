using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using UMD.HCIL.Piccolo;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryFile;

namespace Editor.Tests
{
    /// <summary>
    /// A project saved for the test and opened in the main window, shown at one pixel per metre
    /// with the airport reference point in the middle, in Pointer mode; the mouse and the menus
    /// as the window reports them.
    /// </summary>
    public abstract class MapTestBase : IDisposable
    {
        protected MainEditor main;

        protected void open(SceneryFile project, string file)
        {
            project.Save(file);
            main = new MainEditor();
            main.Show();
            main.OpenProject(file);
            main.CenterMap(1f);
            G.CurrentMode = ModeType.Pointer;
            Application.DoEvents();
        }

        public virtual void Dispose()
        {
            G.ProjectIsDirty = false;
            main.Close();
        }

        protected PCanvas canvas => main.Canvas;

        /// <summary>The canvas pixel dx metres east and dy metres south of the reference point.</summary>
        protected Point at(int dx, int dy) => new Point(canvas.Width / 2 + dx, canvas.Height / 2 + dy);

        protected void mouse(string what, Point p, MouseButtons button = MouseButtons.Left, int wheel = 0)
        {
            typeof(PCanvas).GetMethod("On" + what, BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(canvas, new object[] { new MouseEventArgs(button, what == "MouseDoubleClick" ? 2 : 1, p.X, p.Y, wheel) });
        }

        protected void click(Point p)
        {
            mouse("MouseDown", p);
            mouse("MouseUp", p);
        }

        /// <summary>As the window reports a double click: press, release, press, double click, release.</summary>
        protected void doubleClick(Point p)
        {
            click(p);
            mouse("MouseDown", p);
            mouse("MouseDoubleClick", p);
            mouse("MouseUp", p);
        }

        /// <summary>Picks the entry of one of the main menus.</summary>
        protected void menu(string name, string entry)
        {
            main.MainMenuStrip.Items.OfType<ToolStripMenuItem>().Single(i => i.Text == name).DropDownItems
                .OfType<ToolStripMenuItem>().Single(i => i.Text == entry).PerformClick();
        }
    }
}

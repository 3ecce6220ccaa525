/*
 * Reads the saved plug-in list, then scans the plugins folder's DLLs for public, concrete IPlugin
 * classes and makes one instance of each, sets itself as the instance's host, initialises it and
 * runs Refusal on it. Accepted plug-ins that load at start go through Hook(1), which builds menu
 * entries from the plug-in's Menu and subscribes to its ProcessObject event. Menu clicks run
 * through RunPlugin, which reacts to the return code, and ProcessObject events run through
 * processObject, which puts the object into the project. hookedItems is the shared record of what
 * is hooked, and on closing the window each hooked plug-in is unhooked.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using LanneDex;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.AirportDesignEditor.UndoRedo;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>
    /// The plug-in host. At start each IPlugin type in the plugins folder's assemblies is made,
    /// wrapped in an AvailablePlugin and checked: Initialize, CheckRegistered, CheckHostVersion,
    /// the versions it supports against the target and its need of the Pro key. Those that pass
    /// and load at start are hooked into the menus; plugins.dat in the version folder keeps each
    /// plug-in's line (GUID and load-on-start flag).
    /// </summary>
    public partial class MainEditor : IPluginHost
    {
        /// <summary>The add-in manager plug-in, whose entry shows this host's list of plug-ins.</summary>
        private static readonly Guid AddinManagerGuid = new Guid("{5FFFD0E5-17D5-41be-B596-B4CF78725845}");

        private readonly TracerX.Logger pluginLogger = TracerX.Logger.GetLogger("Plugins");
        private readonly AvailablePlugins availablePlugins = new AvailablePlugins();
        /// <summary>
        /// A key here means the plug-in is hooked; the value holds the menu entries Hook(1) added,
        /// so Hook(0) can take exactly those away.
        /// </summary>
        private readonly Dictionary<AvailablePlugin, List<ToolStripItem>> hookedItems = new Dictionary<AvailablePlugin, List<ToolStripItem>>();
        /// <summary>
        /// Holds reasons only for plug-ins whose Refusal was not null; PluginState reads it only
        /// for plug-ins that are not Available.
        /// </summary>
        private readonly Dictionary<AvailablePlugin, string> refusals = new Dictionary<AvailablePlugin, string>();
        /// <summary>
        /// Entries read from plugins.dat; LoadPlugins reuses the entry whose GUID matches, so a
        /// saved load-on-start flag survives a restart.
        /// </summary>
        private readonly List<AvailablePlugin> savedPlugins = new List<AvailablePlugin>();

        public static string PluginFolder => Path.Combine(Application.StartupPath, "plugins");

        public static string PluginListPath => Path.Combine(FSEnvironment.VersionFolder, "plugins.dat");

        public AvailablePlugins AvailablePlugins => availablePlugins;

        /// <summary>
        /// The scenery object of the first selected shape, or null when nothing is selected.
        /// </summary>
        public SceneryBase SelectedObject => G.Selection.FirstSelected?.SceneryObject;

        public Version Version()
        {
            // The host's assembly version, which Refusal hands to each plug-in's CheckHostVersion.
            return typeof(MainEditor).Assembly.GetName().Version;
        }

        partial void InitializePlugins()
        {
            // Blank or whitespace-only lines are skipped; each other line becomes one
            // AvailablePlugin.
            if (File.Exists(PluginListPath))
                savedPlugins.AddRange(File.ReadAllLines(PluginListPath).Where(l => l.Trim().Length > 0).Select(l => new AvailablePlugin(l)));
            // Runs after the saved list is read so that found plug-ins pick up their saved
            // entries.
            LoadPlugins(PluginFolder);
            // The keys are copied with ToList because Hook(0) removes entries from hookedItems,
            // and changing a dictionary while enumerating it throws.
            FormClosed += (s, e) => { foreach (AvailablePlugin plugin in hookedItems.Keys.ToList()) Hook(0, plugin); };
        }

        /// <summary>Makes, checks and (where they load at start) hooks the plug-ins of the folder's assemblies.</summary>
        public void LoadPlugins(string folder)
        {
            // With no plugins folder nothing is loaded and plugins.dat is not rewritten.
            if (!Directory.Exists(folder)) return;
            foreach (string file in Directory.GetFiles(folder, "*.dll"))
            {
                foreach (Type type in pluginTypes(file))
                {
                    // Needs a public parameterless constructor on the plug-in class.
                    var instance = (IPlugin)Activator.CreateInstance(type);
                    string guid = instance.GUID.ToString();
                    // A GUID already loaded from an earlier DLL or an earlier call is skipped;
                    // this second instance gets no host and no Initialize.
                    if (availablePlugins.Any(p => p.GUID == guid)) continue;
                    // A saved entry with load-on-start off keeps the plug-in unhooked; a GUID not
                    // in the saved list loads at start by default.
                    AvailablePlugin plugin = savedPlugins.FirstOrDefault(p => p.GUID == guid) ?? new AvailablePlugin { GUID = guid, LoadOnStartup = true };
                    plugin.Instance = instance;
                    plugin.AssemblyPath = file;
                    // The host is set before Initialize so that Initialize can already call back
                    // into the host.
                    instance.Host = this;
                    instance.Initialize();
                    string refusal = Refusal(instance);
                    plugin.Available = refusal == null;
                    if (refusal != null) refusals[plugin] = refusal;
                    availablePlugins.Add(plugin);
                    pluginLogger.Info("Plug-in ", instance.Name, " ", instance.Version, ": ", refusal ?? "accepted");
                    // Only plug-ins that passed every check and are flagged to load at start are
                    // hooked here; the rest wait for the add-in manager.
                    if (plugin.Available && plugin.LoadOnStartup) Hook(1, plugin);
                }
            }
            // Rewrites the list after each call, adding any plug-ins that are new this time.
            SavePluginList();
        }

        private static IEnumerable<Type> pluginTypes(string file)
        {
            Type[] types;
            try
            {
                types = Assembly.LoadFrom(file).GetTypes();
            }
            catch (BadImageFormatException)
            {
                // A DLL that is not a .NET assembly throws BadImageFormatException and yields no
                // plug-in types.
                return new Type[0];
            }
            catch (ReflectionTypeLoadException ex)
            {
                // When only some types fail to load, the ones that did load are kept; the failed
                // ones come back as null.
                types = ex.Types.Where(t => t != null).ToArray();
            }
            return types.Where(t => t.IsClass && t.IsPublic && !t.IsAbstract && typeof(IPlugin).IsAssignableFrom(t));
        }

        /// <summary>Why the plug-in may not be hooked, or null where its checks pass.</summary>
        public string Refusal(IPlugin plugin)
        {
            // The checks run in this order and the first to fail gives the reason, so a plug-in
            // that is both unregistered and too new for the host is reported as not registered.
            if (!plugin.CheckRegistered()) return "not registered";
            if (!plugin.CheckHostVersion(Version())) return "needs host version " + plugin.HostVersion;
            if (!supportsTarget(plugin.VersionsSupported)) return "does not support " + FSEnvironment.TargetVersion;
            if (plugin.RequiresProKey && !G.ProKeyActive) return "needs the Pro key";
            return null;
        }

        /// <summary>FS9 scenery loads in FS9 and in the simulators built on FSX; FSX scenery only in those.</summary>
        private static bool supportsTarget(FSVersionsSupported versions)
        {
            switch (versions)
            {
                case FSVersionsSupported.Both: return true;
                // An FS9 plug-in passes on an FSX-based target or on FS9 itself; an FSX plug-in
                // passes only on an FSX-based target.
                case FSVersionsSupported.FS9: return FSEnvironment.FsxBased || FSEnvironment.TargetVersion == FSVersion.FS9;
                case FSVersionsSupported.FSX: return FSEnvironment.FsxBased;
                // Any other value is refused.
                default: return false;
            }
        }

        public string PluginState(AvailablePlugin plugin)
        {
            // Hooked wins over the other states; an accepted plug-in that is not hooked is shown
            // as not loaded.
            return hookedItems.ContainsKey(plugin) ? "hooked" : plugin.Available ? "not loaded" : "refused: " + refusals[plugin];
        }

        /// <summary>Writes each plug-in's line, those not found this time included.</summary>
        public void SavePluginList()
        {
            // Saved entries whose GUID matches no loaded plug-in, so plug-ins missing this time
            // keep their lines.
            IEnumerable<AvailablePlugin> absent = savedPlugins.Where(s => availablePlugins.All(p => p.GUID != s.GUID));
            // Loaded plug-ins come first, then the absent ones; the whole file is overwritten.
            File.WriteAllLines(PluginListPath, availablePlugins.Concat(absent).Select(p => p.Serialize()));
        }

        /// <summary>Hook 1 adds the plug-in's menu items where they belong and takes its ProcessObject events; 0 takes them away and disposes it.</summary>
        public void Hook(int hook, AvailablePlugin plugin)
        {
            List<ToolStripItem> items;
            if (hook == 0)
            {
                // Unhooking a plug-in that is not hooked does nothing.
                if (!hookedItems.TryGetValue(plugin, out items)) return;
                // Each entry is removed from whatever collection now owns it, which may be a main
                // menu or a parent entry's drop-down.
                foreach (ToolStripItem item in items) item.Owner?.Items.Remove(item);
                plugin.Instance.ProcessObject -= processObject;
                hookedItems.Remove(plugin);
                plugin.Instance.Dispose();
                return;
            }
            // Any value other than 0 hooks; refused or already hooked plug-ins are left alone, so
            // entries are never added twice.
            if (!plugin.Available || hookedItems.ContainsKey(plugin)) return;
            items = new List<ToolStripItem>();
            // A null Menu is treated as no entries; the plug-in is still hooked for its
            // ProcessObject events.
            foreach (PluginMenuItem item in plugin.Instance.Menu ?? new List<PluginMenuItem>())
            {
                ToolStripItemCollection at = menuItemsAt(item.HostLocation);
                // MenuLocation.None gives no entry.
                if (at == null) continue;
                ToolStripMenuItem entry = menuItemFor(plugin, item);
                insert(at, entry, item.Index);
                items.Add(entry);
            }
            plugin.Instance.ProcessObject += processObject;
            hookedItems[plugin] = items;
        }

        private ToolStripItemCollection menuItemsAt(MenuLocation location)
        {
            switch (location)
            {
                case MenuLocation.Main: return menu.Items;
                case MenuLocation.None: return null;
                case MenuLocation.Plugin: return Menu("&Plugins").DropDownItems;
                // Other locations use the top-level menu named after the enum value; for example,
                // Tools gives "&Tools", which is the menu other parts of the window fill, and Menu
                // creates it if it is missing.
                default: return Menu("&" + location).DropDownItems;
            }
        }

        private ToolStripMenuItem menuItemFor(AvailablePlugin plugin, PluginMenuItem item)
        {
            var entry = new ToolStripMenuItem(item.Name) { Checked = item.IsChecked, Tag = plugin };
            // An entry with sub-items only opens them; only leaf entries run the plug-in when
            // clicked.
            if (item.MenuItems != null && item.MenuItems.Count > 0)
                foreach (PluginMenuItem sub in item.MenuItems) insert(entry.DropDownItems, menuItemFor(plugin, sub), sub.Index);
            else
                entry.Click += (s, e) => RunPlugin(plugin, item);
            return entry;
        }

        private static void insert(ToolStripItemCollection items, ToolStripItem entry, int index)
        {
            // A negative or too-large index appends; with three items, index 5 adds the entry at
            // the end.
            if (index >= 0 && index < items.Count) items.Insert(index, entry);
            else items.Add(entry);
        }

        /// <summary>A menu item's click: the plug-in gets the open project and runs the item's function (its Index).</summary>
        public ReturnArgs RunPlugin(AvailablePlugin plugin, PluginMenuItem item)
        {
            IPlugin instance = plugin.Instance;
            // The plug-in is given the open project before Execute, and the item's Index is passed
            // as an invariant-culture string naming the function.
            instance.SceneryFile = FSEnvironment.SceneryFile;
            ReturnArgs result = instance.Execute(item.Index.ToString(CultureInfo.InvariantCulture), FSEnvironment.SceneryFile);
            // After the add-in manager's own entry has run, the host shows its list of plug-ins.
            if (instance.GUID == AddinManagerGuid)
                using (var list = new AvailablePluginsDialog(this)) list.ShowDialog(this);
            // A null result shows nothing and leaves the project as it is.
            if (result == null) return null;
            switch (result.ReturnCode)
            {
                case Result.Add:
                case Result.Modify:
                // Add, Modify and Delete mark the project dirty and redraw it; the draw codes only
                // redraw.
                case Result.Delete:
                    G.ProjectIsDirty = true;
                    ShowAirport();
                    break;
                case Result.DrawAirport:
                case Result.DrawApproach:
                    ShowAirport();
                    break;
                case Result.NoData:
                case Result.UnknownError:
                    MessageBox.Show(this, result.ReturnDescription, instance.Name, MessageBoxButtons.OK,
                        result.ReturnCode == Result.NoData ? MessageBoxIcon.Information : MessageBoxIcon.Error);
                    // Errors and no-data results go to a message box and return before any status
                    // line is shown.
                    return result;
            }
            // Other results, and the ones handled above, show the description in the status bar
            // unless the plug-in is Silent or the description is empty.
            if (!instance.Silent && !string.IsNullOrEmpty(result.ReturnDescription)) ShowStatus(instance.Name + ": " + result.ReturnDescription);
            return result;
        }

        /// <summary>An object the plug-in added, changed or deleted, put into the project and the map as the map's own edits are.</summary>
        private void processObject(SceneryBase item, Result action)
        {
            // Each handled event starts with a fresh G.Group and ends in finishAction; any other
            // action returns before either of them and before the project is marked dirty.
            G.Group = new StateGroup();
            switch (action)
            {
                case Result.Add:
                    if (item.Parent == null)
                    {
                        // An object with no parent is handed to AddObject to be placed in the
                        // project.
                        AddObject(item);
                        break;
                    }
                    // The Contains check stops the object being listed twice when the plug-in has
                    // already put it in its parent's list.
                    if (!item.Parent.Items.Contains(item)) item.Parent.Items.Add(item);
                    DrawingServices.CreateShape(item);
                    createShapes(item);
                    break;
                case Result.Modify:
                    DrawingServices.CreateShape(item);
                    createShapes(item);
                    break;
                case Result.Delete:
                    var shape = item.Tag as SYRITIAShapeBase;
                    G.Selection.ClearAll();
                    // When the object's Tag holds its map shape, the shape is deleted through
                    // shapeUtilities; otherwise the object is only taken out of its parent's list.
                    if (shape != null) shapeUtilities.DeleteObject(shape);
                    else item.Parent?.Items.Remove(item);
                    break;
                default:
                    return;
            }
            finishAction();
            G.ProjectIsDirty = true;
        }
    }

    /// <summary>
    /// The host's list of plug-ins, as the add-in manager's entry shows it: each with its version,
    /// author and state. Its check is the load-on-start flag, and hooks or unhooks it now where its
    /// checks let it.
    /// </summary>
    public class AvailablePluginsDialog : Form
    {
        public readonly ListView List = new ListView { Dock = DockStyle.Fill, View = View.Details, CheckBoxes = true, FullRowSelect = true, ShowItemToolTips = true };

        public AvailablePluginsDialog(MainEditor host)
        {
            Text = "Available Add-ins";
            ClientSize = new System.Drawing.Size(560, 200);
            StartPosition = FormStartPosition.CenterParent;
            foreach (string column in new[] { "Name", "Version", "Author", "State" }) List.Columns.Add(column, column == "Version" ? 70 : 150);
            foreach (AvailablePlugin plugin in host.AvailablePlugins)
                List.Items.Add(new ListViewItem(new[] { plugin.ToString(), plugin.Instance.Version, plugin.Instance.Author, host.PluginState(plugin) })
                    { Checked = plugin.LoadOnStartup, Tag = plugin, ToolTipText = plugin.Instance.Description });
            // Ticking a row turns load-on-start on and hooks the plug-in at once, while unticking
            // turns it off and unhooks it; the state text is refreshed and plugins.dat is
            // rewritten on each change.
            List.ItemChecked += (s, e) =>
            {
                var plugin = (AvailablePlugin)e.Item.Tag;
                plugin.LoadOnStartup = e.Item.Checked;
                host.Hook(e.Item.Checked ? 1 : 0, plugin);
                e.Item.SubItems[3].Text = host.PluginState(plugin);
                host.SavePluginList();
            };
            var close = new Button { Text = "Close", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            Controls.Add(List);
            Controls.Add(close);
            // The Close button answers to both Enter and Esc.
            AcceptButton = CancelButton = close;
        }
    }
}
